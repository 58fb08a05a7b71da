' Runs a purchase-invoice entry page whose lines live in a server-side draft, keyed by an id kept
' in a hidden field and the URL, rather than in page state. Each request first resolves or creates
' that draft, and a first visit without a draft id is redirected to a URL that carries one.
' Handlers that change lines read the grid's edited values back into the draft, apply their
' change, save through a merge step that collapses equivalent lines, and rebind. PreRender then
' binds the grid and totals from the stored draft again. Saving hands the lines to the invoice
' service, finalizes and clears the draft, and redirects so the print window can open.
Imports System.Globalization
Imports System.Text
Imports System.Web
Imports System.Web.Script.Serialization
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class PurchaseInvoiceEntry
    Inherits AuthenticatedPage

    ''' <summary>
    ''' Transaction type passed on every draft-service call, so drafts of this page are kept apart
    ''' from other transaction types.
    ''' </summary>
    Private Const DraftTxnType As String = "PURCHASE_INVOICE"

    Private ReadOnly _serializer As New JavaScriptSerializer()
    Private ReadOnly _service As New PurchaseInvoiceService()
    Private ReadOnly _currentUserService As New CurrentUserService()
    Private ReadOnly _draftService As New TransactionDraftService()

    ''' <summary>
    ''' Missing or non-numeric Id parses to 0, which the page treats as entering a new invoice
    ''' rather than editing one.
    ''' </summary>
    Private ReadOnly Property EditInvoiceId As Integer
        Get
            Dim parsedId As Integer
            Integer.TryParse(Request.QueryString("Id"), parsedId)
            Return parsedId
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Title = If(EditInvoiceId > 0, "Edit Purchase Invoice", "Purchase Invoice")

        ' No-cache and no-store headers with a past expiry make the browser request the page
        ' again, so a back navigation does not show a form whose draft has since changed.
        Response.Cache.SetCacheability(HttpCacheability.NoCache)
        Response.Cache.SetNoStore()
        Response.Cache.SetExpires(DateTime.UtcNow.AddMinutes(-1))

        ' Returns False when there is no user or when a redirect to the draft URL has been issued;
        ' the rest of the load must not run in either case.
        If Not EnsureDraftIdAndUrl() Then
            Return
        End If

        LogDraftEvent("Page_Load_Start", GetDraftLines().Count, GetDraftLines().Count, "IsPostBack=" & IsPostBack.ToString())

        If Not IsPostBack Then
            ' Suppliers are bound before an edit load, because that load selects the invoice's
            ' supplier by value and only succeeds if the item already exists.
            BindSuppliers()
            ClearSearchResults()

            If EditInvoiceId > 0 Then
                litPurchaseHeading.Text = "Edit purchase invoice"
                LoadInvoiceForEdit()
            Else
                litPurchaseHeading.Text = "Purchase invoice"
                txtInvoiceDate.Text = DateTime.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
                BindDraft()
            End If

            txtBarcodeEntry.Focus()
            ' Shows the saved message and opens the print window after the post-save redirect has
            ' arrived back here with a draft id.
            HandleStatusActions()
        End If
    End Sub

    ''' <summary>
    ''' Rebinds from the stored draft on every request, after all event handlers have run, so the
    ''' grid and totals reflect what the handlers saved. Payment fields are reconciled first so the
    ''' balance uses the settled payment value.
    ''' </summary>
    Protected Overrides Sub OnPreRender(e As EventArgs)
        SyncPaymentFields()

        Dim lines = GetDraftLines()
        gvInvoiceLines.DataSource = lines
        gvInvoiceLines.DataBind()

        UpdateTotals(lines)
        txtPaymentBottom.Text = txtPayment.Text

        MyBase.OnPreRender(e)
    End Sub

    Protected Sub txtBarcodeEntry_TextChanged(sender As Object, e As EventArgs) Handles txtBarcodeEntry.TextChanged
        Dim user = _currentUserService.GetCurrentUser()
        Dim product = _service.FindProductByBarcode(user, txtBarcodeEntry.Text)

        If product Is Nothing Then
            ShowMessage("Barcode was not found.", True)
            txtBarcodeEntry.Text = String.Empty
            Return
        End If

        ' Grid edits not yet saved are read into the draft first, because AddProductToDraft
        ' reloads lines from the draft store and would otherwise drop them.
        SyncDraftFromGridIfPresent()
        AddProductToDraft(product, Nothing, Nothing)
        txtBarcodeEntry.Text = String.Empty
        txtProductSearch.Text = String.Empty
        ClearSearchResults()
    End Sub

    Protected Sub btnSearchProducts_Click(sender As Object, e As EventArgs) Handles btnSearchProducts.Click
        gvSearchProducts.DataSource = _service.SearchProducts(_currentUserService.GetCurrentUser(), txtProductSearch.Text)
        gvSearchProducts.DataBind()
    End Sub

    Protected Sub gvSearchProducts_RowCommand(sender As Object, e As GridViewCommandEventArgs) Handles gvSearchProducts.RowCommand
        If Not String.Equals(e.CommandName, "AddProduct", StringComparison.OrdinalIgnoreCase) Then
            Return
        End If

        Dim rowIndex As Integer
        ' CommandArgument is taken as the row index; values that do not parse or fall outside
        ' DataKeys end the handler silently.
        If Not Integer.TryParse(Convert.ToString(e.CommandArgument, CultureInfo.InvariantCulture), rowIndex) OrElse rowIndex < 0 OrElse rowIndex >= gvSearchProducts.DataKeys.Count Then
            Return
        End If

        Dim product = _service.GetProduct(_currentUserService.GetCurrentUser(), Convert.ToInt32(gvSearchProducts.DataKeys(rowIndex).Value, CultureInfo.InvariantCulture))
        If product Is Nothing Then
            ShowMessage("Selected product was not found.", True)
            Return
        End If

        SyncDraftFromGridIfPresent()

        ' Batch and expiry typed into the search row override the product's own values; a blank
        ' batch or an unparsable date falls back to the product's.
        Dim row = gvSearchProducts.Rows(rowIndex)
        Dim enteredBatchNo As String = String.Empty
        Dim enteredExpiryDate As DateTime? = Nothing
        If row IsNot Nothing Then
            Dim batchTextBox = TryCast(row.FindControl("txtSearchBatchNo"), TextBox)
            Dim expiryTextBox = TryCast(row.FindControl("txtSearchExpiryDate"), TextBox)

            enteredBatchNo = If(batchTextBox Is Nothing, String.Empty, batchTextBox.Text)
            enteredExpiryDate = ParseDate(If(expiryTextBox Is Nothing, String.Empty, expiryTextBox.Text))
        End If

        AddProductToDraft(product, enteredBatchNo, enteredExpiryDate)
    End Sub

    Protected Sub gvSearchProducts_RowDataBound(sender As Object, e As GridViewRowEventArgs) Handles gvSearchProducts.RowDataBound
        If e.Row.RowType <> DataControlRowType.DataRow Then
            Return
        End If

        Dim addButton = TryCast(e.Row.FindControl("btnAddProduct"), LinkButton)
        If addButton Is Nothing Then
            Return
        End If

        ' Makes the whole row add the product on click. The script walks up from the clicked
        ' element to the row and returns early if it meets an input, button, select, textarea,
        ' link or SVG element, so typing into the row's batch or expiry boxes does not add.
        e.Row.CssClass = (e.Row.CssClass & " clickable-grid-row").Trim()
        e.Row.Attributes("onclick") = "var t=event?event.target:null;while(t&&t!==this){var n=t.tagName?t.tagName.toUpperCase():'';if(n==='INPUT'||n==='BUTTON'||n==='SELECT'||n==='TEXTAREA'||n==='A'||n==='SVG'||n==='PATH'){return;}t=t.parentNode;}document.getElementById('" & addButton.ClientID & "').click();"
        e.Row.Attributes("title") = "Add product"
        e.Row.Style("cursor") = "pointer"
    End Sub

    Protected Sub gvInvoiceLines_RowDeleting(sender As Object, e As GridViewDeleteEventArgs) Handles gvInvoiceLines.RowDeleting
        ' Syncing first keeps the grid's row index aligned with the list index, since the grid is
        ' bound from the same merged draft list.
        Dim lines = SyncDraftFromGridIfPresent()

        If e.RowIndex >= 0 AndAlso e.RowIndex < lines.Count Then
            Dim itemCountBeforeRemove As Integer = lines.Count
            lines.RemoveAt(e.RowIndex)
            SaveDraftLines(lines)
            BindDraft()
            LogDraftEvent("RemoveItem", itemCountBeforeRemove, lines.Count, "RowIndex=" & e.RowIndex.ToString(CultureInfo.InvariantCulture))
        End If
    End Sub

    Protected Sub InvoiceLineChanged(sender As Object, e As EventArgs)
        RecalculateDraftTotals()
    End Sub

    Protected Sub PaymentChanged(sender As Object, e As EventArgs)
        SyncPaymentFields()
        RecalculateDraftTotals()
    End Sub

    ''' <summary>
    ''' Reads grid values directly, without the sync log entry, and stores them so the draft matches
    ''' what is submitted.
    ''' </summary>
    Protected Sub btnSaveInvoice_Click(sender As Object, e As EventArgs) Handles btnSaveInvoice.Click
        Dim lines = ReadLinesFromGrid()
        SaveDraftLines(lines)
        SyncPaymentFields()

        Dim savedInvoiceId As Integer = 0
        Dim errorMessage As String = Nothing
        ' savedInvoiceId and errorMessage are read back after the call; EditInvoiceId is 0 for a
        ' new invoice. A supplier still on the placeholder parses to 0.
        If Not _service.SaveInvoice(
            _currentUserService.GetCurrentUser(),
            ParseInteger(ddlSupplier.SelectedValue),
            ParseDate(txtInvoiceDate.Text),
            txtManualInvoiceNo.Text,
            txtRemarks.Text,
            ParseDecimal(txtPayment.Text),
            lines,
            savedInvoiceId,
            errorMessage,
            EditInvoiceId) Then
            ShowMessage(errorMessage, True)
            ' On failure the draft is kept and rebound, so the user can correct it and save again.
            BindDraft()
            Return
        End If

        _draftService.FinalizeDraftIntoTransaction(GetDraftId(), DraftTxnType, CurrentUser.UserId, Nothing, Nothing)
        LogDraftEvent("SaveTransaction", lines.Count, 0, "SavedInvoiceId=" & savedInvoiceId.ToString(CultureInfo.InvariantCulture))

        ClearDraftLines()
        ' Redirecting after a save means a browser refresh does not post the save again. Passing
        ' False and then calling CompleteRequest ends the request without the thread abort that a
        ' plain Redirect raises.
        Response.Redirect("~/PurchaseInvoiceEntry.aspx?status=saved&printId=" & savedInvoiceId.ToString(CultureInfo.InvariantCulture), False)
        Context.ApplicationInstance.CompleteRequest()
    End Sub

    Protected Sub btnClearInvoice_Click(sender As Object, e As EventArgs) Handles btnClearInvoice.Click
        LogDraftEvent("CancelTransaction", GetDraftLines().Count, 0, "Clear draft requested")
        ClearDraftLines()
        txtManualInvoiceNo.Text = String.Empty
        txtRemarks.Text = String.Empty
        txtPayment.Text = "0.00"
        txtPaymentBottom.Text = "0.00"
        txtInvoiceDate.Text = DateTime.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        ' Index 0 is the "Select supplier" placeholder added by BindSuppliers.
        ddlSupplier.SelectedIndex = 0
        ClearSearchResults()
        BindDraft()
    End Sub

    Private Sub BindSuppliers()
        Dim user = _currentUserService.GetCurrentUser()
        ddlSupplier.Items.Clear()
        ' Placeholder value "0" means ParseInteger yields 0 when no supplier has been chosen.
        ddlSupplier.Items.Add(New ListItem("Select supplier", "0"))

        For Each supplier In _service.GetSuppliers(user)
            ddlSupplier.Items.Add(New ListItem(supplier.Name, supplier.AccountId.ToString(CultureInfo.InvariantCulture)))
        Next
    End Sub

    Private Sub LoadInvoiceForEdit()
        Dim supplierId As Integer = 0
        Dim manualInvoiceNo As String = String.Empty
        Dim remarks As String = String.Empty
        Dim invoiceDate As DateTime? = Nothing

        ' The service fills the four variables declared above; its lines are written into the
        ' draft so later postbacks work from the draft, not from the saved invoice.
        Dim invoiceLines = _service.LoadInvoiceForEdit(_currentUserService.GetCurrentUser(), EditInvoiceId, supplierId, manualInvoiceNo, remarks, invoiceDate)

        SaveDraftLines(invoiceLines)

        ' The supplier is selected only when it is in the current list; otherwise the placeholder
        ' stays selected.
        If supplierId > 0 AndAlso ddlSupplier.Items.FindByValue(supplierId.ToString(CultureInfo.InvariantCulture)) IsNot Nothing Then
            ddlSupplier.SelectedValue = supplierId.ToString(CultureInfo.InvariantCulture)
        End If

        txtInvoiceDate.Text = If(invoiceDate Is Nothing, DateTime.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture), invoiceDate.Value.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture))
        txtManualInvoiceNo.Text = manualInvoiceNo
        txtRemarks.Text = remarks
        BindDraft()
        ShowMessage("Editing purchase invoice #" & EditInvoiceId.ToString(CultureInfo.InvariantCulture), False)
    End Sub

    Private Sub BindDraft()
        Dim lines = GetDraftLines()
        gvInvoiceLines.DataSource = lines
        gvInvoiceLines.DataBind()
        UpdateTotals(lines)
        txtPaymentBottom.Text = txtPayment.Text
    End Sub

    ''' <summary>
    ''' Balance is clamped at zero, so overpayment shows 0.00. Example: grand total 500 and payment
    ''' 600 give a balance of 0.00 rather than -100.00.
    ''' </summary>
    Private Sub UpdateTotals(lines As List(Of SalesInvoiceLineRecord))
        Dim totalQty = lines.Sum(Function(item) item.TotalStockQty)
        Dim totalGross = lines.Sum(Function(item) item.GrossAmount)
        Dim totalDiscount = lines.Sum(Function(item) item.TotalDiscount)
        Dim grandTotal = lines.Sum(Function(item) item.Amount)
        Dim paidAmount = ParseDecimal(txtPayment.Text)

        lblQtyTotal.Text = totalQty.ToString("N2", CultureInfo.InvariantCulture)
        lblGrossAmount.Text = totalGross.ToString("N2", CultureInfo.InvariantCulture)
        lblLineDiscount.Text = totalDiscount.ToString("N2", CultureInfo.InvariantCulture)
        lblGrandTotal.Text = grandTotal.ToString("N2", CultureInfo.InvariantCulture)
        lblBalance.Text = Math.Max(grandTotal - paidAmount, 0D).ToString("N2", CultureInfo.InvariantCulture)
    End Sub

    ''' <summary>
    ''' Copies quantity, rate and discount from each grid row onto the draft line at the same
    ''' position. Negative or unparsable input becomes 0; for example, a quantity of "-3" is stored
    ''' as 0. Grid rows beyond the draft's count are ignored, and PurchasePrice always mirrors Rate.
    ''' </summary>
    Private Function ReadLinesFromGrid() As List(Of SalesInvoiceLineRecord)
        Dim lines = GetDraftLines()
        If gvInvoiceLines.Rows.Count = 0 Then
            Return lines
        End If

        For rowIndex As Integer = 0 To gvInvoiceLines.Rows.Count - 1
            If rowIndex >= lines.Count Then
                Exit For
            End If

            Dim row = gvInvoiceLines.Rows(rowIndex)
            Dim qty = CType(row.FindControl("txtLineQty"), TextBox)
            Dim rate = CType(row.FindControl("txtLineRate"), TextBox)
            Dim discount = CType(row.FindControl("txtLineDiscount"), TextBox)

            lines(rowIndex).Qty = Math.Max(ParseDecimal(qty.Text), 0D)
            lines(rowIndex).Rate = Math.Max(ParseDecimal(rate.Text), 0D)
            lines(rowIndex).DiscountPerUnit = Math.Max(ParseDecimal(discount.Text), 0D)
            lines(rowIndex).PurchasePrice = lines(rowIndex).Rate
        Next

        Return lines
    End Function

    Private Function SyncDraftFromGridIfPresent() As List(Of SalesInvoiceLineRecord)
        ' With no grid rows there is nothing to read, and the stored draft is saved back as it is.
        Dim currentLines = If(gvInvoiceLines.Rows.Count > 0, ReadLinesFromGrid(), GetDraftLines())
        SaveDraftLines(currentLines)
        LogDraftEvent("SyncFromGrid", currentLines.Count, currentLines.Count, "Rows=" & gvInvoiceLines.Rows.Count.ToString(CultureInfo.InvariantCulture))
        Return currentLines
    End Function

    Private Function GetDraftLines() As List(Of SalesInvoiceLineRecord)
        ' Merging on every load means duplicate lines stored by any path come back as one line.
        Return MergeEquivalentLines(_draftService.LoadDraftItems(Of SalesInvoiceLineRecord)(GetDraftId()))
    End Function

    Private Sub SaveDraftLines(lines As List(Of SalesInvoiceLineRecord))
        ' A null list is stored as an empty draft, and lines are merged before storage as well as
        ' after loading.
        _draftService.SaveDraftItems(GetDraftId(), DraftTxnType, CurrentUser.UserId, MergeEquivalentLines(If(lines, New List(Of SalesInvoiceLineRecord))))
    End Sub

    Private Sub ClearDraftLines()
        _draftService.ClearDraft(GetDraftId())
    End Sub

    Private Sub ClearSearchResults()
        gvSearchProducts.DataSource = Nothing
        gvSearchProducts.DataBind()
    End Sub

    Private Sub AddProductToDraft(product As SalesProductRecord, Optional enteredBatchNo As String = Nothing, Optional enteredExpiryDate As DateTime? = Nothing)
        Dim lines = GetDraftLines()
        Dim beforeCount As Integer = lines.Count
        ' A blank or whitespace batch counts as not entered, while an expiry counts as entered
        ' whenever it has a value.
        Dim batchNoToUse As String = If(String.IsNullOrWhiteSpace(enteredBatchNo), product.BatchNo, enteredBatchNo)
        Dim expiryToUse As DateTime? = enteredExpiryDate
        If Not expiryToUse.HasValue Then
            expiryToUse = product.ExpiryDate
        End If
        ' The list is saved straight after this call, so whatever the service changed in it is
        ' what gets stored.
        _service.AddOrIncrementLine(lines, product, batchNoToUse, expiryToUse)
        SaveDraftLines(lines)
        BindDraft()
        LogDraftEvent("AddItem", beforeCount, lines.Count, "ProductId=" & product.ProductId.ToString(CultureInfo.InvariantCulture))
        ShowMessage("Product added to purchase invoice.", False)
    End Sub

    ''' <summary>
    ''' Collapses lines that share product, trimmed batch (compared without case) and expiry date
    ''' (time ignored) into the first such line, adding only Qty; later lines' rate and discount are
    ''' dropped. Example: product 7 with batch " b1" qty 2 and batch "B1 " qty 3 on the same date
    ''' become one line, batch "b1", qty 5. Kept lines are changed in place, with batch trimmed and
    ''' expiry cut to a date.
    ''' </summary>
    Private Function MergeEquivalentLines(lines As List(Of SalesInvoiceLineRecord)) As List(Of SalesInvoiceLineRecord)
        Dim mergedLines As New List(Of SalesInvoiceLineRecord)()

        If lines Is Nothing Then
            Return mergedLines
        End If

        For Each sourceLine In lines
            If sourceLine Is Nothing Then
                Continue For
            End If

            Dim normalizedBatchNo As String = If(sourceLine.BatchNo, String.Empty).Trim()
            Dim normalizedExpiry As DateTime? = If(sourceLine.ExpiryDate.HasValue, sourceLine.ExpiryDate.Value.Date, CType(Nothing, DateTime?))
            Dim existingLine = mergedLines.FirstOrDefault(Function(item) item.ProductId = sourceLine.ProductId AndAlso String.Equals(If(item.BatchNo, String.Empty).Trim(), normalizedBatchNo, StringComparison.OrdinalIgnoreCase) AndAlso Nullable.Equals(If(item.ExpiryDate.HasValue, item.ExpiryDate.Value.Date, CType(Nothing, DateTime?)), normalizedExpiry))

            If existingLine Is Nothing Then
                sourceLine.BatchNo = normalizedBatchNo
                sourceLine.ExpiryDate = normalizedExpiry
                mergedLines.Add(sourceLine)
            Else
                existingLine.Qty += sourceLine.Qty
            End If
        Next

        Return mergedLines
    End Function

    ''' <summary>
    ''' A non-blank bottom payment box that was changed since the last render overrides the top
    ''' one; otherwise a changed top value is copied down. A blank one leaves the top value as it
    ''' is.
    ''' </summary>
    Private Sub SyncPaymentFields()
        ' ViewState holds the top value as of the last sync. Example: last sync 100, top changed
        ' to 150 and bottom still 100, so the bottom matches the stored value and is updated to
        ' 150.
        Dim lastPayment As String = TryCast(ViewState("SyncedPayment"), String)
        If Not String.IsNullOrWhiteSpace(txtPaymentBottom.Text) AndAlso Not String.Equals(txtPaymentBottom.Text, txtPayment.Text, StringComparison.Ordinal) Then
            If String.Equals(txtPaymentBottom.Text, lastPayment, StringComparison.Ordinal) Then
                txtPaymentBottom.Text = txtPayment.Text
            Else
                txtPayment.Text = txtPaymentBottom.Text
            End If
        End If
        ViewState("SyncedPayment") = txtPayment.Text
    End Sub

    Private Function ParseInteger(value As String) As Integer
        Dim parsed As Integer
        Integer.TryParse(value, parsed)
        Return parsed
    End Function

    ''' <summary>
    ''' The invariant culture is tried first and wins whenever it parses; only then is the current
    ''' culture tried. Text that neither culture accepts yields 0.
    ''' </summary>
    Private Function ParseDecimal(value As String) As Decimal
        Dim parsed As Decimal
        If Decimal.TryParse(value, NumberStyles.Any, CultureInfo.InvariantCulture, parsed) Then
            Return parsed
        End If

        Decimal.TryParse(value, NumberStyles.Any, CultureInfo.CurrentCulture, parsed)
        Return parsed
    End Function

    Private Sub RecalculateDraftTotals()
        SyncPaymentFields()
        ' The count is taken before the sync so the log records the count before and after
        ' merging.
        Dim beforeCount = GetDraftLines().Count
        Dim lines = SyncDraftFromGridIfPresent()
        gvInvoiceLines.DataSource = lines
        gvInvoiceLines.DataBind()
        UpdateTotals(lines)
        ' The bottom box is set after totals so both payment boxes agree on the next postback.
        txtPaymentBottom.Text = txtPayment.Text
        LogDraftEvent("QtyUpdate", beforeCount, lines.Count, "Recalculate totals")
    End Sub

    Private Function ParseDate(value As String) As DateTime?
        Dim parsed As DateTime
        ' Parses with the current culture and drops the time part; unparsable or empty text gives
        ' Nothing.
        If DateTime.TryParse(value, parsed) Then
            Return parsed.Date
        End If

        Return Nothing
    End Function

    Private Sub ShowMessage(message As String, isError As Boolean)
        lblInvoiceMessage.Text = message
        ' An empty message gets the neutral class with no success or error styling.
        lblInvoiceMessage.CssClass = If(String.IsNullOrWhiteSpace(message), "status-message", If(isError, "status-message status-error", "status-message status-success"))
    End Sub

    Private Sub HandleStatusActions()
        Dim statusKey As String = Request.QueryString("status")
        Dim invoiceId As Integer = ParseInteger(Request.QueryString("printId"))

        ' Acts only on status=saved with a positive printId, the URL shape that
        ' btnSaveInvoice_Click redirects to.
        If Not String.Equals(statusKey, "saved", StringComparison.OrdinalIgnoreCase) OrElse invoiceId <= 0 Then
            Return
        End If

        ShowMessage("Purchase invoice saved successfully. Invoice #" & invoiceId.ToString(CultureInfo.InvariantCulture), False)
        ClientScript.RegisterStartupScript(Me.GetType(), "purchase-print", "window.open('" & ResolveClientUrl("~/printPurchaseInvoice.aspx?Id=" & invoiceId.ToString(CultureInfo.InvariantCulture)) & "', '_blank');", True)
    End Sub

    ''' <summary>
    ''' The hidden field is set by EnsureDraftIdAndUrl at the start of Page_Load; any draft call
    ''' made before that would use an empty id.
    ''' </summary>
    Private Function GetDraftId() As String
        Return hfDraftId.Value
    End Function

    Private Function EnsureDraftIdAndUrl() As Boolean
        If CurrentUser Is Nothing Then
            Return False
        End If

        ' The hidden field takes priority over the query string, so a postback keeps its draft
        ' even if the URL changes. The service either returns the requested draft or makes a new
        ' one.
        Dim requestedDraftId As String = If(Not String.IsNullOrWhiteSpace(hfDraftId.Value), hfDraftId.Value, Request.QueryString("draft"))
        Dim resolvedDraftId = _draftService.GetOrCreateDraft(DraftTxnType, CurrentUser.UserId, requestedDraftId)
        hfDraftId.Value = resolvedDraftId

        ' Only a first GET without a draft parameter is redirected. Example: after a save the page
        ' arrives at ?status=saved&printId=12, is sent to ?draft=X&status=saved&printId=12, and
        ' that second request shows the message.
        If Not IsPostBack AndAlso String.IsNullOrWhiteSpace(Request.QueryString("draft")) Then
            Response.Redirect(BuildDraftUrl(resolvedDraftId), False)
            Context.ApplicationInstance.CompleteRequest()
            Return False
        End If

        Return True
    End Function

    Private Function BuildDraftUrl(draftId As String) As String
        ' Every other parameter, such as Id for editing or the save status, is carried over so the
        ' redirect keeps the page's mode.
        Dim keys = Request.QueryString.AllKeys.Where(AddressOf IsReusableQueryKey).ToList()
        Dim builder As New StringBuilder(VirtualPathUtility.ToAbsolute("~/PurchaseInvoiceEntry.aspx"))
        builder.Append("?draft=").Append(HttpUtility.UrlEncode(draftId))

        For Each key In keys
            builder.Append("&").Append(HttpUtility.UrlEncode(key)).Append("=").Append(HttpUtility.UrlEncode(Request.QueryString(key)))
        Next

        Return builder.ToString()
    End Function

    Private Sub LogDraftEvent(eventName As String, itemCountBefore As Integer, itemCountAfter As Integer, extraInfo As String)
        ' Nothing is logged before a user and a draft id exist.
        If CurrentUser Is Nothing OrElse String.IsNullOrWhiteSpace(GetDraftId()) Then
            Return
        End If

        Try
            Dim eventTarget As String = Convert.ToString(Request("__EVENTTARGET"), CultureInfo.InvariantCulture)
            Dim infoText As String = extraInfo
            If Not String.IsNullOrWhiteSpace(eventTarget) Then
                ' The postback's event target is appended to the details so each log entry shows
                ' which control caused it.
                infoText = infoText & If(String.IsNullOrWhiteSpace(infoText), String.Empty, " | ") & "Target=" & eventTarget
            End If

            _draftService.LogDraftEvent(GetDraftId(), DraftTxnType, CurrentUser.UserId, eventName, itemCountBefore, itemCountAfter, infoText, "PurchaseInvoiceEntry.aspx", Session.SessionID, IsPostBack)
        Catch
        End Try
    End Sub

    Private Shared Function IsReusableQueryKey(key As String) As Boolean
        ' Null or blank keys and the draft key itself are skipped, so BuildDraftUrl writes draft
        ' only once.
        Return Not String.IsNullOrWhiteSpace(key) AndAlso Not String.Equals(key, "draft", StringComparison.OrdinalIgnoreCase)
    End Function
End Class
