' Runs the purchase-return entry screen: the user loads an original purchase invoice, picks its
' lines into a return draft, edits quantity, rate and discount, then saves, clears or deletes the
' return. Draft lines and the loaded source invoice are stored through TransactionDraftService
' under a draft id kept in hfDraftId and in the "draft" query value. EnsureDraftIdAndUrl must run
' first on every request, and it redirects once on a first GET so the id is in the URL. Handlers
' copy grid edits into the draft before changing it, and OnPreRender rebinds the grid and totals
' from the stored draft. A successful save finalizes the draft and redirects to the Id URL with a
' status that ShowStatusMessage turns into a banner.
Imports System.Globalization
Imports System.Text
Imports System.Web
Imports System.Web.Script.Serialization
Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' Session state is required because LogDraftEvent sends Session.SessionID with every logged draft
''' event.
''' </summary>
Public Class PurchaseReturnEntry
    Inherits AuthenticatedPage
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Holds the resolved draft id across postbacks; GetDraftId reads it, and every draft load,
    ''' save and log call is keyed by it, so EnsureDraftIdAndUrl must fill it before any of those
    ''' run.
    ''' </summary>
    Protected WithEvents hfDraftId As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents hfDraftLinesSnapshot As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents hfSourceInvoiceSnapshot As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents lblInvoiceMessage As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Source purchase invoice id sent to the save call; ClearLoadedSourceInvoice resets it to "0",
    ''' and ParseInteger turns a blank or invalid value into 0.
    ''' </summary>
    Protected WithEvents hidSourceInvoiceId As Global.System.Web.UI.WebControls.HiddenField
    ''' <summary>
    ''' Backing store for CurrentReturnInvoiceId, so the id of the return being edited survives
    ''' postbacks; 0 means a new return.
    ''' </summary>
    Protected WithEvents hidReturnInvoiceId As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents gvSearchProducts As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents gvInvoiceLines As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents litReturnHeading As Global.System.Web.UI.WebControls.Literal
    Protected WithEvents litReturnSubheading As Global.System.Web.UI.WebControls.Literal
    Protected WithEvents lblCreatedAudit As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblModifiedAudit As Global.System.Web.UI.WebControls.Label
    Protected WithEvents pnlReturnAudit As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents txtSourceInvoiceNo As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents btnLoadPurchaseInvoice As Global.System.Web.UI.WebControls.Button
    Protected WithEvents txtRemarks As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblLoadedPurchaseInfo As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblGrossAmount As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblLineDiscount As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblGrandTotal As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btnSaveInvoice As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnClearInvoice As Global.System.Web.UI.WebControls.Button
    Protected WithEvents txtDeleteReason As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents btnDeleteReturn As Global.System.Web.UI.WebControls.Button
    Protected WithEvents pnlDeleteReturn As Global.System.Web.UI.WebControls.Panel

    ''' <summary>
    ''' Passed as the transaction type to each draft service call that takes one, so saving, logging
    ''' and finalizing all use the same type.
    ''' </summary>
    Private Const DraftTxnType As String = "PURCHASE_RETURN"
    Private ReadOnly _serializer As New JavaScriptSerializer()
    Private ReadOnly _service As New PurchaseReturnService()
    Private ReadOnly _currentUserService As New CurrentUserService()
    Private ReadOnly _branchSettingsService As New BranchSettingsService()
    Private ReadOnly _draftService As New TransactionDraftService()

    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

    ''' <summary>
    ''' Exposes the page's permission key to the AuthenticatedPage base through this override.
    ''' </summary>
    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return New String() {"PURCHASE_RETURN_VIEW"}
        End Get
    End Property

    ''' <summary>
    ''' A missing or non-numeric Id gives 0, which Page_Load treats as a new return.
    ''' </summary>
    Private ReadOnly Property RequestedReturnInvoiceId As Integer
        Get
            Dim invoiceId As Integer
            Integer.TryParse(Request.QueryString("Id"), invoiceId)
            Return invoiceId
        End Get
    End Property

    ''' <summary>
    ''' Written and read with the invariant culture so the value round-trips; an empty or invalid
    ''' hidden value reads back as 0.
    ''' </summary>
    Private Property CurrentReturnInvoiceId As Integer
        Get
            Dim invoiceId As Integer
            Integer.TryParse(hidReturnInvoiceId.Value, invoiceId)
            Return invoiceId
        End Get
        Set(value As Integer)
            hidReturnInvoiceId.Value = value.ToString(CultureInfo.InvariantCulture)
        End Set
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Title = "Purchase Return"
        ' Caching is turned off so the browser fetches the page again instead of reusing a copy
        ' whose hidden draft id and grid could differ from the stored draft.
        Response.Cache.SetCacheability(HttpCacheability.NoCache)
        Response.Cache.SetNoStore()
        Response.Cache.SetExpires(DateTime.UtcNow.AddMinutes(-1))
        ' False means either there is no current user or a redirect to the draft URL was issued;
        ' in both cases nothing else may run on this request.
        If Not EnsureDraftIdAndUrl() Then
            Return
        End If
        LogDraftEvent("Page_Load_Start", GetDraftLines().Count, GetDraftLines().Count, "IsPostBack=" & IsPostBack.ToString())

        ' On postbacks the state comes from the stored draft and the event handlers, so the setup
        ' below runs only on the first GET.
        If IsPostBack Then
            Return
        End If

        ' ClearForm saves an empty draft and clears the source context, so a first GET always
        ' starts empty; it also zeroes CurrentReturnInvoiceId, which is why the requested id is
        ' assigned afterwards.
        ClearSearchResults()
        ClearForm()
        CurrentReturnInvoiceId = RequestedReturnInvoiceId
        If CurrentReturnInvoiceId > 0 Then
            LoadExistingReturn()
        Else
            BindDraft()
        End If
        ' ShowStatusMessage runs last because it needs CurrentReturnInvoiceId, which is set by the
        ' lines above.
        txtSourceInvoiceNo.Focus()
        ShowStatusMessage()
    End Sub

    ''' <summary>
    ''' The grid and totals are rebuilt from the stored draft on every request, so text box edits
    ''' survive only if a handler synced them into the draft earlier in the same request.
    ''' </summary>
    Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
        Dim lines As List(Of SalesInvoiceLineRecord) = GetDraftLines()
        gvInvoiceLines.DataSource = lines
        gvInvoiceLines.DataBind()
        UpdateTotals(lines)
        MyBase.OnPreRender(e)
    End Sub

    Protected Sub btnLoadPurchaseInvoice_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnLoadPurchaseInvoice.Click
        Dim message As String = Nothing
        ' The typed invoice number and the current return id go to the service; message receives
        ' its reason when no invoice comes back.
        Dim sourceInvoice As PurchaseReturnSourceInvoiceRecord = _service.GetPurchaseInvoiceForReturn(_currentUserService.GetCurrentUser(), txtSourceInvoiceNo.Text, CurrentReturnInvoiceId, message)

        ' On failure the source context is cleared but the draft lines are kept, and a default
        ' text is shown if the service gave no message.
        If sourceInvoice Is Nothing Then
            ClearLoadedSourceInvoice()
            ShowMessage(If(String.IsNullOrWhiteSpace(message), "Purchase invoice was not found.", message), True)
            Return
        End If

        ' The draft is emptied before the new source is stored, so lines taken from an earlier
        ' invoice never mix with this one.
        ResetReturnDraft()
        SaveLoadedSourceInvoice(sourceInvoice)
        hidSourceInvoiceId.Value = sourceInvoice.InvoiceId.ToString(CultureInfo.InvariantCulture)
        ' The typed text is replaced with the invoice's serial id, so LoadExistingReturn and later
        ' lookups use the same form.
        txtSourceInvoiceNo.Text = sourceInvoice.SerialId.ToString(CultureInfo.InvariantCulture)
        lblLoadedPurchaseInfo.Text = BuildLoadedInvoiceText(sourceInvoice)
        lblLoadedPurchaseInfo.CssClass = "status-message status-success"
        ' gvSearchProducts_RowCommand reads the DataKeys value of a row as the product id.
        gvSearchProducts.DataSource = sourceInvoice.Lines
        gvSearchProducts.DataBind()
        BindDraft()

        ShowMessage(String.Empty, False)
    End Sub

    Protected Sub gvSearchProducts_RowCommand(ByVal sender As Object, ByVal e As GridViewCommandEventArgs) Handles gvSearchProducts.RowCommand
        If Not String.Equals(e.CommandName, "AddProduct", StringComparison.OrdinalIgnoreCase) Then
            Return
        End If

        Dim rowIndex As Integer
        ' CommandArgument must be a row index inside DataKeys; anything unparsable or out of range
        ' is refused with a message.
        If Not Integer.TryParse(Convert.ToString(e.CommandArgument, CultureInfo.InvariantCulture), rowIndex) OrElse rowIndex < 0 OrElse rowIndex >= gvSearchProducts.DataKeys.Count Then
            ShowMessage("Unable to add the selected product.", True)
            Return
        End If

        Dim productId As Integer = Convert.ToInt32(gvSearchProducts.DataKeys(rowIndex).Value, CultureInfo.InvariantCulture)
        Dim sourceInvoice As PurchaseReturnSourceInvoiceRecord = GetLoadedSourceInvoice()
        ' The line comes from the stored source context, not from the grid, so ReturnableQty and
        ' prices come from server data; if the invoice has several lines for the product, the
        ' first one is used.
        Dim sourceLine As SalesInvoiceLineRecord = If(sourceInvoice Is Nothing, Nothing, sourceInvoice.Lines.FirstOrDefault(Function(item) item.ProductId = productId))

        If sourceLine Is Nothing Then
            ShowMessage("Selected product was not found.", True)
            Return
        End If

        ' Unsaved grid edits are written to the draft first, because AddProductToDraft reloads the
        ' draft and would otherwise drop them.
        SyncDraftFromGridIfPresent()
        AddProductToDraft(sourceLine)
    End Sub

    Protected Sub gvSearchProducts_RowDataBound(ByVal sender As Object, ByVal e As GridViewRowEventArgs) Handles gvSearchProducts.RowDataBound
        If e.Row.RowType <> DataControlRowType.DataRow Then
            Return
        End If

        Dim addButton As LinkButton = TryCast(e.Row.FindControl("btnAddProduct"), LinkButton)
        If addButton Is Nothing Then
            Return
        End If

        ' Trim keeps a leading space out of the class when the row had no CssClass.
        e.Row.CssClass = (e.Row.CssClass & " clickable-grid-row").Trim()
        ' The script walks up from the clicked element to the row and stops at inputs, buttons,
        ' selects, text areas, links or SVG parts; a click anywhere else in the row clicks the
        ' hidden add button.
        e.Row.Attributes("onclick") = "var t=event?event.target:null;while(t&&t!==this){var n=t.tagName?t.tagName.toUpperCase():'';if(n==='INPUT'||n==='BUTTON'||n==='SELECT'||n==='TEXTAREA'||n==='A'||n==='SVG'||n==='PATH'){return;}t=t.parentNode;}document.getElementById('" & addButton.ClientID & "').click();"
        e.Row.Attributes("title") = "Add return item"
        e.Row.Style("cursor") = "pointer"
    End Sub

    Protected Sub gvInvoiceLines_RowDeleting(ByVal sender As Object, ByVal e As GridViewDeleteEventArgs) Handles gvInvoiceLines.RowDeleting
        ' Syncing first keeps the list in the same order the grid was bound from, so RowIndex
        ' points at the matching draft line; an index out of range does nothing.
        Dim items As List(Of SalesInvoiceLineRecord) = SyncDraftFromGridIfPresent()
        If e.RowIndex < 0 OrElse e.RowIndex >= items.Count Then
            Return
        End If

        Dim beforeCount As Integer = items.Count
        items.RemoveAt(e.RowIndex)
        SaveDraftLines(items)
        BindDraft()
        LogDraftEvent("RemoveItem", beforeCount, items.Count, "RowIndex=" & e.RowIndex.ToString(CultureInfo.InvariantCulture))
        ShowMessage("Product removed from return.", False)
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only when the markup attaches it to a line control's
    ''' change event.
    ''' </summary>
    Protected Sub InvoiceLineChanged(ByVal sender As Object, ByVal e As EventArgs)
        RecalculateDraftTotals()
    End Sub

    Protected Sub btnSaveInvoice_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSaveInvoice.Click
        ' The button is disabled for the rest of this request and enabled again only when the save
        ' fails; on success the page redirects.
        btnSaveInvoice.Enabled = False
        ' Grid values are clamped and saved to the draft before the service call, so a failed save
        ' still shows the edited lines.
        Dim lines As List(Of SalesInvoiceLineRecord) = ReadLinesFromGrid()
        SaveDraftLines(lines)
        Dim returnInvoiceId As Integer = 0
        Dim errorMessage As String = Nothing
        Dim sourceInvoiceId As Integer = ParseInteger(hidSourceInvoiceId.Value)
        Dim sourceInvoice As PurchaseReturnSourceInvoiceRecord = GetLoadedSourceInvoice()
        ' When no source context is stored, 0 is sent as the account id.
        Dim accountId As Integer = If(sourceInvoice Is Nothing, 0, sourceInvoice.AccountId)

        Dim success As Boolean = _service.SavePurchaseReturn(
            _currentUserService.GetCurrentUser(),
            CurrentReturnInvoiceId,
            sourceInvoiceId,
            accountId,
            String.Empty,
            txtRemarks.Text,
            lines,
            returnInvoiceId,
            errorMessage)

        If Not success Then
            ' Save failed – leave the draft intact so lines remain visible.
            ShowMessage(errorMessage, True)
            BindDraft()
            btnSaveInvoice.Enabled = True
            Return
        End If

        ' Save succeeded.  Fetch the human-readable serial number, then
        ' finalise and discard the draft.
        Dim returnSerialId As Integer = _service.GetReturnSerialId(_currentUserService.GetCurrentUser(), returnInvoiceId)
        ' The draft is finalized only after the save succeeded and the serial id was fetched.
        _draftService.FinalizeDraftIntoTransaction(GetDraftId(), DraftTxnType, CurrentUser.UserId, Nothing, Nothing)
        LogDraftEvent("SaveTransaction", lines.Count, 0, "SavedReturnId=" & returnInvoiceId.ToString(CultureInfo.InvariantCulture))
        ResetReturnDraft()
        ClearLoadedSourceInvoice()
        ' ResetReturnDraft and ClearLoadedSourceInvoice leave CurrentReturnInvoiceId alone, so it
        ' still holds the pre-save id: above 0 means an existing return was edited.
        Dim saveStatus As String = If(CurrentReturnInvoiceId > 0, "updated", "created")
        ' Redirecting with False and then calling CompleteRequest ends the request without
        ' aborting the thread. The target has no draft value, so EnsureDraftIdAndUrl redirects
        ' once more on that GET and carries Id, status and returnSerial along.
        Response.Redirect("~/PurchaseReturnEntry.aspx?Id=" & returnInvoiceId.ToString(CultureInfo.InvariantCulture) & "&status=" & saveStatus & "&returnSerial=" & returnSerialId.ToString(CultureInfo.InvariantCulture), False)
        Context.ApplicationInstance.CompleteRequest()
    End Sub

    Protected Sub btnClearInvoice_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClearInvoice.Click
        ' The line count is logged before ClearForm empties the draft. ClearForm also zeroes
        ' CurrentReturnInvoiceId, so clearing while editing switches the page to new-return mode.
        LogDraftEvent("CancelTransaction", GetDraftLines().Count, 0, "Clear draft requested")
        ClearForm()
        BindDraft()
        ShowMessage(String.Empty, False)
    End Sub

    ''' <summary>
    ''' Both checks run on the server, even though pnlDeleteReturn is only shown to users allowed to
    ''' delete.
    ''' </summary>
    Protected Sub btnDeleteReturn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDeleteReturn.Click
        If CurrentReturnInvoiceId <= 0 Then
            ShowMessage("Purchase return was not found.", True)
            Return
        End If
        If Not CanDeleteReturn() Then
            ShowMessage("You do not have permission to delete returns.", True)
            Return
        End If

        Dim errorMessage As String = Nothing
        ' On success the user goes to the returns list; on failure the service's message is shown
        ' and the page stays as it is.
        If _service.SoftDeleteReturnInvoice(_currentUserService.GetCurrentUser(), CurrentReturnInvoiceId, txtDeleteReason.Text, True, errorMessage) Then
            Response.Redirect("~/PurchaseReturns.aspx", False)
            Context.ApplicationInstance.CompleteRequest()
            Return
        End If

        ShowMessage(errorMessage, True)
    End Sub

    ''' <summary>
    ''' Reading through GetDraftLines means the grid shows merged lines, one per product.
    ''' </summary>
    Private Sub BindDraft()
        Dim items As List(Of SalesInvoiceLineRecord) = GetDraftLines()
        gvInvoiceLines.DataSource = items
        gvInvoiceLines.DataBind()
        UpdateTotals(items)
    End Sub

    ''' <summary>
    ''' Sums the records' own GrossAmount, TotalDiscount and Amount; an empty draft shows 0.00 three
    ''' times, and 1234.5 shows as "1,234.50" under the invariant culture.
    ''' </summary>
    Private Sub UpdateTotals(ByVal lines As List(Of SalesInvoiceLineRecord))
        Dim totalGross As Decimal = lines.Sum(Function(item) item.GrossAmount)
        Dim totalDiscount As Decimal = lines.Sum(Function(item) item.TotalDiscount)
        Dim netAmount As Decimal = lines.Sum(Function(item) item.Amount)

        lblGrossAmount.Text = totalGross.ToString("N2", CultureInfo.InvariantCulture)
        lblLineDiscount.Text = totalDiscount.ToString("N2", CultureInfo.InvariantCulture)
        lblGrandTotal.Text = netAmount.ToString("N2", CultureInfo.InvariantCulture)
    End Sub

    ''' <summary>
    ''' Expects grid rows in draft order, each holding txtLineQty, txtLineRate and txtLineDiscount
    ''' text boxes; rows past the end of the draft are ignored, and other fields keep their stored
    ''' values.
    ''' </summary>
    Private Function ReadLinesFromGrid() As List(Of SalesInvoiceLineRecord)
        Dim lines As List(Of SalesInvoiceLineRecord) = GetDraftLines()
        ' With no rendered rows the stored lines come back unchanged.
        If gvInvoiceLines.Rows.Count = 0 Then
            Return lines
        End If

        For rowIndex As Integer = 0 To gvInvoiceLines.Rows.Count - 1
            If rowIndex >= lines.Count Then
                Exit For
            End If

            Dim row As GridViewRow = gvInvoiceLines.Rows(rowIndex)
            ' Quantity is held between 0 and ReturnableQty: with 5 returnable, typing 8 gives 5,
            ' typing -2 gives 0, and text that does not parse gives 0.
            lines(rowIndex).Qty = Math.Min(Math.Max(ParseDecimal(CType(row.FindControl("txtLineQty"), TextBox).Text), 0D), lines(rowIndex).ReturnableQty)
            ' Rate and per-unit discount are floored at 0 but have no upper bound.
            lines(rowIndex).Rate = Math.Max(ParseDecimal(CType(row.FindControl("txtLineRate"), TextBox).Text), 0D)
            lines(rowIndex).DiscountPerUnit = Math.Max(ParseDecimal(CType(row.FindControl("txtLineDiscount"), TextBox).Text), 0D)
        Next
        Return lines
    End Function

    ''' <summary>
    ''' Whichever source is used, the result is saved back so the draft matches what the grid
    ''' showed; the list returned is the one that was saved.
    ''' </summary>
    Private Function SyncDraftFromGridIfPresent() As List(Of SalesInvoiceLineRecord)
        Dim lines As List(Of SalesInvoiceLineRecord)
        If gvInvoiceLines.Rows.Count > 0 Then
            lines = ReadLinesFromGrid()
        Else
            lines = GetDraftLines()
        End If
        SaveDraftLines(lines)
        LogDraftEvent("SyncFromGrid", lines.Count, lines.Count, "Rows=" & gvInvoiceLines.Rows.Count.ToString(CultureInfo.InvariantCulture))
        Return lines
    End Function

    Private Function GetDraftLines() As List(Of SalesInvoiceLineRecord)
        ' Lines are merged on every read, so duplicates by product collapse even if the store held
        ' more than one.
        Return MergeEquivalentLines(_draftService.LoadDraftItems(Of SalesInvoiceLineRecord)(GetDraftId()))
    End Function

    Private Sub SaveDraftLines(ByVal lines As List(Of SalesInvoiceLineRecord))
        ' A null list is saved as an empty one, and lines are merged before saving.
        _draftService.SaveDraftItems(GetDraftId(), DraftTxnType, CurrentUser.UserId, MergeEquivalentLines(If(lines, New List(Of SalesInvoiceLineRecord))))
    End Sub

    Private Sub ClearDraftLines()
        _draftService.ClearDraft(GetDraftId())
    End Sub

    Private Sub ResetReturnDraft()
        SaveDraftLines(New List(Of SalesInvoiceLineRecord))
    End Sub

    Private Sub ClearSearchResults()
        gvSearchProducts.DataSource = Nothing
        gvSearchProducts.DataBind()
        lblLoadedPurchaseInfo.Text = "No purchase invoice loaded."
        lblLoadedPurchaseInfo.CssClass = "status-message"
    End Sub

    ''' <summary>
    ''' Returns 0 for null, empty or non-numeric text.
    ''' </summary>
    Private Function ParseInteger(ByVal value As String) As Integer
        Dim parsed As Integer
        Integer.TryParse(value, parsed)
        Return parsed
    End Function

    ''' <summary>
    ''' Tries the invariant culture first and the current culture second, and returns 0 if both
    ''' fail; NumberStyles.Any also accepts currency symbols, group separators, exponents and
    ''' parenthesized negatives such as "(3)" for -3.
    ''' </summary>
    Private Function ParseDecimal(ByVal value As String) As Decimal
        Dim parsed As Decimal
        If Decimal.TryParse(value, NumberStyles.Any, CultureInfo.InvariantCulture, parsed) Then
            Return parsed
        End If

        Decimal.TryParse(value, NumberStyles.Any, CultureInfo.CurrentCulture, parsed)
        Return parsed
    End Function

    ''' <summary>
    ''' Adding a product already in the draft raises its quantity by one up to ReturnableQty: with 2
    ''' of 3 it becomes 3, and a further add leaves it at 3.
    ''' </summary>
    Private Sub AddProductToDraft(ByVal sourceLine As SalesInvoiceLineRecord)
        Dim beforeCount As Integer
        Dim items = GetDraftLines()
        beforeCount = items.Count
        Dim existingLine = items.FirstOrDefault(Function(item) item.ProductId = sourceLine.ProductId)

        If existingLine IsNot Nothing Then
            existingLine.Qty = Math.Min(existingLine.Qty + 1D, existingLine.ReturnableQty)
        Else
            items.Add(New SalesInvoiceLineRecord() With {
                .ProductId = sourceLine.ProductId,
                .ProductName = sourceLine.ProductName,
                .Barcode = sourceLine.Barcode,
                .BatchNo = sourceLine.BatchNo,
                .ExpiryDate = sourceLine.ExpiryDate,
                .Qty = If(sourceLine.ReturnableQty >= 1D, 1D, sourceLine.ReturnableQty),
                .ReturnableQty = sourceLine.ReturnableQty,
                .Rate = sourceLine.Rate,
                .DiscountPercent = sourceLine.DiscountPercent,
                .DiscountPerUnit = sourceLine.DiscountPerUnit,
                .MarketSalePrice = sourceLine.MarketSalePrice,
                .PurchasePrice = sourceLine.PurchasePrice
            })
        End If

        SaveDraftLines(items)
        BindDraft()
        LogDraftEvent("AddItem", beforeCount, items.Count, "ProductId=" & sourceLine.ProductId.ToString(CultureInfo.InvariantCulture))
        ShowMessage("Product added to return.", False)
    End Sub

    ''' <summary>
    ''' Groups only by ProductId and keeps the first line's rate, discount and other details; null
    ''' lists and null items are dropped, and the input line objects are changed in place.
    ''' </summary>
    Private Function MergeEquivalentLines(ByVal lines As List(Of SalesInvoiceLineRecord)) As List(Of SalesInvoiceLineRecord)
        Dim mergedLines As New List(Of SalesInvoiceLineRecord)()
        If lines Is Nothing Then
            Return mergedLines
        End If

        For Each line In lines
            If line Is Nothing Then
                Continue For
            End If

            ' Batch number and expiry are normalized only on the first line kept for a product:
            ' the batch is trimmed, a null batch becomes empty, and the expiry loses its time of
            ' day.
            Dim normalizedBatchNo As String = If(line.BatchNo, String.Empty).Trim()
            Dim normalizedExpiry As Date? = If(line.ExpiryDate.HasValue, line.ExpiryDate.Value.Date, CType(Nothing, Date?))
            Dim existingLine As SalesInvoiceLineRecord = mergedLines.FirstOrDefault(Function(item) item.ProductId = line.ProductId)

            If existingLine Is Nothing Then
                line.BatchNo = normalizedBatchNo
                line.ExpiryDate = normalizedExpiry
                mergedLines.Add(line)
            Else
                ' Later lines add their quantity and raise the cap to the larger ReturnableQty;
                ' quantities 2 and 3 with a cap of 4 give 4. A cap of 0 or less is not applied, so
                ' those quantities are left as summed.
                existingLine.Qty += line.Qty
                existingLine.ReturnableQty = Math.Max(existingLine.ReturnableQty, line.ReturnableQty)
                If existingLine.Qty > existingLine.ReturnableQty AndAlso existingLine.ReturnableQty > 0D Then
                    existingLine.Qty = existingLine.ReturnableQty
                End If
            End If
        Next

        Return mergedLines
    End Function

    Private Sub RecalculateDraftTotals()
        ' The count is read before syncing, so the log records the stored count against the count
        ' after the grid edits were merged.
        Dim beforeCount As Integer = GetDraftLines().Count
        Dim items As List(Of SalesInvoiceLineRecord) = SyncDraftFromGridIfPresent()
        gvInvoiceLines.DataSource = items
        gvInvoiceLines.DataBind()
        UpdateTotals(items)
        LogDraftEvent("QtyUpdate", beforeCount, items.Count, "Recalculate totals")
    End Sub

    Private Sub ShowMessage(ByVal message As String, ByVal isError As Boolean)
        lblInvoiceMessage.Text = message
        ' Blank text gets the plain class, so no success or error styling shows.
        lblInvoiceMessage.CssClass = If(String.IsNullOrWhiteSpace(message), "status-message", If(isError, "status-message status-error", "status-message status-success"))
    End Sub

    Private Function GetLoadedSourceInvoice() As PurchaseReturnSourceInvoiceRecord
        ' The source invoice is stored as draft context, so it survives postbacks without
        ' round-tripping through the page.
        Return _draftService.LoadDraftContext(Of PurchaseReturnSourceInvoiceRecord)(GetDraftId())
    End Function

    Private Sub SaveLoadedSourceInvoice(ByVal sourceInvoice As PurchaseReturnSourceInvoiceRecord)
        _draftService.SaveDraftContext(Of PurchaseReturnSourceInvoiceRecord)(GetDraftId(), DraftTxnType, CurrentUser.UserId, sourceInvoice)
    End Sub

    Private Sub ClearLoadedSourceInvoice()
        ' The stored context is cleared only when there is a user and a draft id; the hidden id
        ' and the label are reset in every case.
        If CurrentUser IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(GetDraftId()) Then
            _draftService.SaveDraftContext(Of PurchaseReturnSourceInvoiceRecord)(GetDraftId(), DraftTxnType, CurrentUser.UserId, Nothing)
        End If
        hidSourceInvoiceId.Value = "0"
        lblLoadedPurchaseInfo.Text = "No purchase invoice loaded."
        lblLoadedPurchaseInfo.CssClass = "status-message"
    End Sub

    Private Function BuildLoadedInvoiceText(ByVal sourceInvoice As PurchaseReturnSourceInvoiceRecord) As String
        ' Falls back to "Supplier" when the supplier name is blank.
        Dim supplierLabel As String = If(String.IsNullOrWhiteSpace(sourceInvoice.SupplierName), "Supplier", sourceInvoice.SupplierName)
        Return "Loaded purchase #" & sourceInvoice.SerialId.ToString(CultureInfo.InvariantCulture) & " for " & supplierLabel
    End Function

    Private Sub ClearForm()
        ' CurrentReturnInvoiceId is zeroed here, and the hidden source id and source context are
        ' cleared through ClearLoadedSourceInvoice.
        CurrentReturnInvoiceId = 0
        ResetReturnDraft()
        ClearLoadedSourceInvoice()
        txtRemarks.Text = String.Empty
        txtDeleteReason.Text = String.Empty
        txtSourceInvoiceNo.Text = String.Empty
        litReturnHeading.Text = "New Purchase Return"
        litReturnSubheading.Text = "Load an original purchase invoice, pick the items to return, and save the supplier return."
        btnSaveInvoice.Text = "Save return"
        pnlReturnAudit.Visible = False
        lblCreatedAudit.Text = String.Empty
        lblModifiedAudit.Text = String.Empty
        pnlDeleteReturn.Visible = False
    End Sub

    Private Sub LoadExistingReturn()
        ' CanDeleteReturn is passed in as a flag to the lookup, and the same check decides below
        ' whether the delete panel is shown.
        Dim record As SalesReturnInvoiceRecord = _service.GetReturnInvoiceById(_currentUserService.GetCurrentUser(), CurrentReturnInvoiceId, CanDeleteReturn())
        If record Is Nothing Then
            ShowMessage("Purchase return was not found.", True)
            Return
        End If

        CurrentReturnInvoiceId = record.InvoiceId
        hidSourceInvoiceId.Value = record.SourceInvoiceId.ToString(CultureInfo.InvariantCulture)
        ' Shows the source serial when it is above 0 and the raw source id otherwise; that text is
        ' then used for the same lookup as a manual load.
        txtSourceInvoiceNo.Text = If(record.SourceInvoiceSerialId > 0, record.SourceInvoiceSerialId.ToString(CultureInfo.InvariantCulture), record.SourceInvoiceId.ToString(CultureInfo.InvariantCulture))
        txtRemarks.Text = record.Remarks
        Dim message As String = Nothing
        Dim sourceInvoice As PurchaseReturnSourceInvoiceRecord = _service.GetPurchaseInvoiceForReturn(_currentUserService.GetCurrentUser(), txtSourceInvoiceNo.Text, CurrentReturnInvoiceId, message)
        ' If the source invoice cannot be loaded, the search grid is emptied, so no further items
        ' can be added, but the saved return lines still load below.
        If sourceInvoice IsNot Nothing Then
            SaveLoadedSourceInvoice(sourceInvoice)
            lblLoadedPurchaseInfo.Text = BuildLoadedInvoiceText(sourceInvoice)
            lblLoadedPurchaseInfo.CssClass = "status-message status-success"
            gvSearchProducts.DataSource = sourceInvoice.Lines
            gvSearchProducts.DataBind()
        Else
            ClearSearchResults()
        End If
        ' The saved lines are stored after the source context, so the draft holds exactly the
        ' return's lines, merged by product.
        SaveDraftLines(record.Lines)
        BindDraft()
        litReturnHeading.Text = "Edit Purchase Return"
        litReturnSubheading.Text = "Update the returned items and save the changes."
        btnSaveInvoice.Text = "Update return"
        pnlReturnAudit.Visible = True
        lblCreatedAudit.Text = BuildAuditText(record.CreatedByName, record.CreatedOn, record.CreatedByLoginId)
        lblModifiedAudit.Text = BuildAuditText(record.ModifiedByName, record.ModifiedOn, record.ModifiedByLoginId)
        pnlDeleteReturn.Visible = CanDeleteReturn()
    End Sub

    Private Function CanDeleteReturn() As Boolean
        ' False when there is no current user; otherwise the user must hold the SALES_VOID
        ' permission.
        Return CurrentUser IsNot Nothing AndAlso CurrentUser.HasPermission("SALES_VOID")
    End Function

    Private Function BuildAuditText(ByVal loginName As String, ByVal auditTime As Date?, ByVal loginId As Integer) As String
        ' Returns "Not available" only when name, id and time are all missing. A blank name with
        ' id 12 and no time gives "Login #12"; a time is added as "MM/dd/yyyy hh:mm tt", a 12-hour
        ' clock with AM or PM.
        If String.IsNullOrWhiteSpace(loginName) AndAlso loginId <= 0 AndAlso Not auditTime.HasValue Then
            Return "Not available"
        End If

        Dim actor As String = If(String.IsNullOrWhiteSpace(loginName), "Login #" & loginId.ToString(CultureInfo.InvariantCulture), loginName)
        If auditTime.HasValue Then
            Return actor & " on " & auditTime.Value.ToString("MM/dd/yyyy hh:mm tt", CultureInfo.InvariantCulture)
        End If

        Return actor
    End Function

    Private Sub ShowStatusMessage()
        Dim statusKey As String = Request.QueryString("status")
        ' Uses the serial from the query when it is above 0, asks the service otherwise, and shows
        ' the internal return id if no serial is found; any status other than created or updated
        ' shows nothing.
        Dim returnSerialId As Integer = ParseInteger(Request.QueryString("returnSerial"))
        If returnSerialId <= 0 AndAlso CurrentReturnInvoiceId > 0 Then
            returnSerialId = _service.GetReturnSerialId(_currentUserService.GetCurrentUser(), CurrentReturnInvoiceId)
        End If

        If String.Equals(statusKey, "created", StringComparison.OrdinalIgnoreCase) AndAlso CurrentReturnInvoiceId > 0 Then
            ShowMessage("Purchase return saved successfully. Return #" & If(returnSerialId > 0, returnSerialId, CurrentReturnInvoiceId).ToString(CultureInfo.InvariantCulture), False)
        ElseIf String.Equals(statusKey, "updated", StringComparison.OrdinalIgnoreCase) AndAlso CurrentReturnInvoiceId > 0 Then
            ShowMessage("Purchase return updated successfully. Return #" & If(returnSerialId > 0, returnSerialId, CurrentReturnInvoiceId).ToString(CultureInfo.InvariantCulture), False)
        End If
    End Sub

    Private Function GetDraftId() As String
        Return hfDraftId.Value
    End Function

    Private Function EnsureDraftIdAndUrl() As Boolean
        ' Without a current user no draft is resolved and Page_Load stops.
        If CurrentUser Is Nothing Then
            Return False
        End If

        ' The hidden field wins over the query value, so a postback keeps the draft it started
        ' with; the service returns the id to use, which may be a new draft.
        Dim draftId As String = If(Not String.IsNullOrWhiteSpace(hfDraftId.Value), hfDraftId.Value, Request.QueryString("draft"))
        Dim resolvedDraftId As String = _draftService.GetOrCreateDraft(DraftTxnType, CurrentUser.UserId, draftId)
        hfDraftId.Value = resolvedDraftId
        ' Only a first GET without a draft value redirects, and the false result stops Page_Load;
        ' postbacks never redirect here.
        If Not IsPostBack AndAlso String.IsNullOrWhiteSpace(Request.QueryString("draft")) Then
            Response.Redirect(BuildDraftUrl(resolvedDraftId), False)
            Context.ApplicationInstance.CompleteRequest()
            Return False
        End If
        Return True
    End Function

    Private Function BuildDraftUrl(ByVal draftId As String) As String
        ' Copies every other query key after the new draft value and drops any existing draft key
        ' and keys that are null or blank; with "?Id=5" the result is the page path, then
        ' "?draft=", the encoded id and "&Id=5".
        Dim queryKeys As List(Of String) = Request.QueryString.AllKeys.Where(Function(key) Not String.IsNullOrWhiteSpace(key) AndAlso Not String.Equals(key, "draft", StringComparison.OrdinalIgnoreCase)).ToList()
        Dim builder As New StringBuilder(VirtualPathUtility.ToAbsolute("~/PurchaseReturnEntry.aspx"))
        builder.Append("?draft=").Append(HttpUtility.UrlEncode(draftId))
        For Each key In queryKeys
            builder.Append("&").Append(HttpUtility.UrlEncode(key)).Append("=").Append(HttpUtility.UrlEncode(Request.QueryString(key)))
        Next
        Return builder.ToString()
    End Function

    Private Sub LogDraftEvent(ByVal eventName As String, ByVal itemCountBefore As Integer, ByVal itemCountAfter As Integer, ByVal extraInfo As String)
        If CurrentUser Is Nothing OrElse String.IsNullOrWhiteSpace(GetDraftId()) Then
            Return
        End If

        Try
            ' The postback target control id, when the request has one, is added to the details as
            ' "Target=".
            Dim eventTarget As String = Convert.ToString(Request("__EVENTTARGET"), CultureInfo.InvariantCulture)
            Dim details As String = extraInfo
            If Not String.IsNullOrWhiteSpace(eventTarget) Then
                details &= If(String.IsNullOrWhiteSpace(details), String.Empty, " | ") & "Target=" & eventTarget
            End If
            ' Any exception from the logging call is caught and ignored, so a logging failure does
            ' not interrupt the page.
            _draftService.LogDraftEvent(GetDraftId(), DraftTxnType, CurrentUser.UserId, eventName, itemCountBefore, itemCountAfter, details, "PurchaseReturnEntry.aspx", Session.SessionID, IsPostBack)
        Catch ex As Exception
        End Try
    End Sub
End Class
