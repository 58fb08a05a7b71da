' Drives a sales-return entry screen where a user loads an original sales invoice, picks returned
' items from its lines, optionally adds replacement items sold in the same step, and posts the
' result. The return lines, the replacement lines and the loaded source invoice are kept in two
' server-side drafts, whose ids travel in hidden fields and in the query string, so work survives
' postbacks and reloads. Most event handlers first copy typed grid values into the draft, change
' the draft, save it and rebind. OnPreRender then rebinds both grids and the totals from the
' stored drafts. Saving posts either a plain return or a return plus replacement sale, finalizes
' the drafts and redirects back with status keys that ShowStatusMessage turns into a confirmation.
Imports System.Collections.Generic
Imports System.Globalization
Imports System.Linq
Imports System.Text
Imports System.Web
Imports System.Web.Script.Serialization
Imports System.Web.UI.WebControls

Partial Public Class SalesReturnEntry
    Inherits AuthenticatedPage
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Transaction type for the draft that holds return lines and the loaded source invoice; it is
    ''' passed with every save, finalize and log call for that draft.
    ''' </summary>
    Private Const DraftTxnType As String = "SALES_RETURN"
    ''' <summary>
    ''' Transaction type for the second draft, which holds only the replacement-sale lines.
    ''' </summary>
    Private Const ReplacementDraftTxnType As String = "SALES_RETURN_EXCHANGE"
    Private ReadOnly _serializer As New JavaScriptSerializer()
    Private ReadOnly _service As New SalesInvoiceService()
    Private ReadOnly _currentUserService As New CurrentUserService()
    Private ReadOnly _branchSettingsService As New BranchSettingsService()
    Private ReadOnly _discountPolicyService As New SalesDiscountPolicyService()
    Private ReadOnly _draftService As New TransactionDraftService()

    ''' <summary>
    ''' Return id from the "Id" query value; a missing or non-numeric value gives 0, which the page
    ''' treats as a new return.
    ''' </summary>
    Private ReadOnly Property RequestedReturnInvoiceId() As Integer
        Get
            Dim returnInvoiceId As Integer
            Integer.TryParse(Request.QueryString("Id"), returnInvoiceId)
            Return returnInvoiceId
        End Get
    End Property

    ''' <summary>
    ''' Return being edited, kept in a hidden field so it survives postbacks independently of the
    ''' URL; 0 means a new return, and ClearForm sets it back to 0.
    ''' </summary>
    Private Property CurrentReturnInvoiceId() As Integer
        Get
            Dim returnInvoiceId As Integer
            Integer.TryParse(hidReturnInvoiceId.Value, returnInvoiceId)
            Return returnInvoiceId
        End Get
        Set(value As Integer)
            hidReturnInvoiceId.Value = value.ToString(CultureInfo.InvariantCulture)
        End Set
    End Property

    ''' <summary>
    ''' Sets up drafts, then on the first request rebuilds the form from what the drafts already
    ''' hold or from an existing return.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Title = "Sales Return"
        ' These headers stop browsers from caching the page, so navigating back re-requests it and
        ' shows the current draft rather than a stale copy.
        Response.Cache.SetCacheability(HttpCacheability.NoCache)
        Response.Cache.SetNoStore()
        Response.Cache.SetExpires(DateTime.UtcNow.AddMinutes(-1))

        ' EnsureDraftIdsAndUrl returns False when there is no user or when it has issued a
        ' redirect to add draft ids to the URL; nothing else should run in either case.
        If Not EnsureDraftIdsAndUrl() Then
            Return
        End If

        LogDraftEvent(DraftTxnType, GetDraftId(), "Page_Load_Start", GetDraftLines().Count, GetDraftLines().Count, "IsPostBack=" & IsPostBack.ToString())

        ' Runs on every request, including postbacks, so GST visibility follows the current branch
        ' settings.
        BindBranchSettings()

        If Not IsPostBack Then
            ' The drafts are read before ClearForm because ClearForm empties both drafts and the
            ' stored source invoice; they are written back afterwards so a reload with the same
            ' draft ids keeps its work.
            Dim savedReturnLines As List(Of SalesInvoiceLineRecord) = GetDraftLines()
            Dim savedReplacementLines As List(Of SalesInvoiceLineRecord) = GetReplacementDraftLines()
            Dim savedSourceInvoice As SalesReturnSourceInvoiceRecord = GetLoadedSourceInvoice()
            ClearSearchResults()
            ClearForm()
            BindPaymentMethods()
            BindSalesPersons()
            ' On a first request the hidden field is seeded from the query string; on later
            ' postbacks the hidden field alone decides which return is edited.
            CurrentReturnInvoiceId = RequestedReturnInvoiceId
            If CurrentReturnInvoiceId > 0 Then
                ' Editing an existing return replaces the saved draft lines with the stored
                ' return's lines, so the values read above are not reused on this path.
                LoadExistingReturn()
            Else
                If savedSourceInvoice IsNot Nothing Then
                    ShowLoadedSourceInvoice(savedSourceInvoice)
                End If
                SaveDraftLines(savedReturnLines)
                SaveReplacementDraftLines(savedReplacementLines)
                BindDraft()
                BindReplacementDraft()
            End If
            txtSourceInvoiceNo.Focus()
            ShowStatusMessage()
        End If
    End Sub

    ''' <summary>
    ''' Rebinds both grids from storage after every event handler has run, so the grid rows always
    ''' match the stored draft order that ReadLinesFromGrid relies on when mapping row index to
    ''' line.
    ''' </summary>
    Protected Overrides Sub OnPreRender(e As EventArgs)
        Dim draftLines As List(Of SalesInvoiceLineRecord) = GetDraftLines()
        Dim replacementLines As List(Of SalesInvoiceLineRecord) = GetReplacementDraftLines()
        gvInvoiceLines.DataSource = draftLines
        gvInvoiceLines.DataBind()
        gvReplacementLines.DataSource = replacementLines
        gvReplacementLines.DataBind()
        UpdateTotals(draftLines)
        MyBase.OnPreRender(e)
    End Sub

    ''' <summary>
    ''' Looks up the typed invoice number through the service; a null result carries an optional
    ''' reason in validationMessage, with a generic fallback text when it is blank.
    ''' </summary>
    Protected Sub btnLoadSaleInvoice_Click(sender As Object, e As EventArgs) Handles btnLoadSaleInvoice.Click
        Dim currentUser As UserIdentity = _currentUserService.GetCurrentUser()
        Dim validationMessage As String = Nothing
        Dim invoice As SalesReturnSourceInvoiceRecord =
            _service.GetSalesInvoiceForReturn(currentUser, txtSourceInvoiceNo.Text, CurrentReturnInvoiceId, validationMessage)
        If invoice Is Nothing Then
            ClearLoadedSourceInvoice()
            ShowMessage(If(String.IsNullOrWhiteSpace(validationMessage), "Sales invoice was not found.", validationMessage), True)
            Return
        End If

        ' Both drafts are emptied once a new invoice loads, because lines picked from a previous
        ' invoice would not belong to it.
        ResetReturnDraft()
        ResetReplacementDraft()
        ShowLoadedSourceInvoice(invoice)

        BindDraft()
        BindReplacementDraft()
        ShowMessage(String.Empty, False)
    End Sub

    ''' <summary>
    ''' Adds one unit of a source-invoice line to the return when a row's add button is used.
    ''' </summary>
    Protected Sub gvSearchProducts_RowCommand(sender As Object, e As GridViewCommandEventArgs) Handles gvSearchProducts.RowCommand
        If Not String.Equals(e.CommandName, "AddProduct", StringComparison.OrdinalIgnoreCase) Then
            Return
        End If

        Dim rowIndex As Integer
        ' CommandArgument is expected to hold the row index; any value that fails to parse or
        ' falls outside DataKeys is rejected before DataKeys is indexed.
        If Not Integer.TryParse(Convert.ToString(e.CommandArgument, CultureInfo.InvariantCulture), rowIndex) OrElse rowIndex < 0 OrElse rowIndex >= gvSearchProducts.DataKeys.Count Then
            ShowMessage("Unable to add the selected product.", True)
            Return
        End If

        Dim productId As Integer = Convert.ToInt32(gvSearchProducts.DataKeys(rowIndex).Value, CultureInfo.InvariantCulture)
        Dim sourceInvoice As SalesReturnSourceInvoiceRecord = GetLoadedSourceInvoice()
        ' The product is looked up among the stored source invoice's lines, not the product
        ' catalog, so only items from the loaded sale can be returned and the line's ReturnableQty
        ' comes with it.
        Dim sourceLine As SalesInvoiceLineRecord = If(sourceInvoice Is Nothing, Nothing, sourceInvoice.Lines.FirstOrDefault(Function(item) item.ProductId = productId))
        If sourceLine Is Nothing Then
            ShowMessage("Selected product was not found.", True)
            Return
        End If

        ' Typed quantity and rate edits are saved first, because AddProductToDraft reloads lines
        ' from storage and would otherwise discard them on rebind.
        SyncDraftFromGridIfPresent()
        AddProductToDraft(sourceLine)
    End Sub

    ''' <summary>
    ''' Makes each search-result row clickable so a click anywhere on the row acts like its add
    ''' button.
    ''' </summary>
    Protected Sub gvSearchProducts_RowDataBound(sender As Object, e As GridViewRowEventArgs) Handles gvSearchProducts.RowDataBound
        If e.Row.RowType <> DataControlRowType.DataRow Then
            Return
        End If

        Dim addButton As LinkButton = TryCast(e.Row.FindControl("btnAddProduct"), LinkButton)
        If addButton Is Nothing Then
            Return
        End If

        e.Row.CssClass = (e.Row.CssClass & " clickable-grid-row").Trim()
        ' The script walks from the clicked element up to the row and stops if it meets an input,
        ' button, select, textarea, link or SVG element, so clicks on real controls keep their own
        ' behavior; otherwise it clicks the row's add button by its client id.
        e.Row.Attributes("onclick") =
            "var t=event?event.target:null;while(t&&t!==this){var n=t.tagName?t.tagName.toUpperCase():'';if(n==='INPUT'||n==='BUTTON'||n==='SELECT'||n==='TEXTAREA'||n==='A'||n==='SVG'||n==='PATH'){return;}t=t.parentNode;}document.getElementById('" &
            addButton.ClientID &
            "').click();"
        e.Row.Attributes("title") = "Add return item"
        e.Row.Style("cursor") = "pointer"
    End Sub

    Protected Sub gvInvoiceLines_RowDataBound(sender As Object, e As GridViewRowEventArgs) Handles gvInvoiceLines.RowDataBound
        If e.Row.RowType <> DataControlRowType.DataRow Then
            Return
        End If

        Dim lineItem As SalesInvoiceLineRecord = TryCast(e.Row.DataItem, SalesInvoiceLineRecord)
        If lineItem Is Nothing Then
            Return
        End If

        ' Exposes each line's purchase price to client script as an invariant two-decimal string,
        ' for example 12.5 becomes "12.50".
        e.Row.Attributes("data-purchase-price") = lineItem.PurchasePrice.ToString("0.00", CultureInfo.InvariantCulture)
    End Sub

    Protected Sub gvInvoiceLines_RowDeleting(sender As Object, e As GridViewDeleteEventArgs) Handles gvInvoiceLines.RowDeleting
        ' Syncing first keeps edits on the other rows; the returned list is in grid order, so
        ' e.RowIndex identifies the same line in both.
        Dim draftLines As List(Of SalesInvoiceLineRecord) = SyncDraftFromGridIfPresent()
        ' An index outside the list is ignored without any message.
        If e.RowIndex < 0 OrElse e.RowIndex >= draftLines.Count Then
            Return
        End If

        Dim beforeCount As Integer = draftLines.Count
        draftLines.RemoveAt(e.RowIndex)
        SaveDraftLines(draftLines)
        BindDraft()
        LogDraftEvent(DraftTxnType, GetDraftId(), "RemoveItem", beforeCount, draftLines.Count, "RowIndex=" & e.RowIndex.ToString(CultureInfo.InvariantCulture))
        ShowMessage("Product removed from return.", False)
    End Sub

    ''' <summary>
    ''' Any edit in a return line recalculates both drafts and the totals together.
    ''' </summary>
    Protected Sub InvoiceLineChanged(sender As Object, e As EventArgs)
        RecalculateDraftTotals()
    End Sub

    ''' <summary>
    ''' Barcode entry: an unknown barcode clears the box and shows an error; a found product is
    ''' added, then the barcode box, search text and search results are cleared for the next scan.
    ''' </summary>
    Protected Sub txtReplacementBarcodeEntry_TextChanged(sender As Object, e As EventArgs) Handles txtReplacementBarcodeEntry.TextChanged
        Dim currentUser As UserIdentity = _currentUserService.GetCurrentUser()
        Dim product As SalesProductRecord = _service.FindProductByBarcode(currentUser, txtReplacementBarcodeEntry.Text)
        If product Is Nothing Then
            ShowMessage("Replacement item barcode was not found.", True)
            txtReplacementBarcodeEntry.Text = String.Empty
            Return
        End If

        ' Replacement grid edits are saved before adding, for the same reason as on the return
        ' grid.
        SyncReplacementDraftFromGridIfPresent()
        AddReplacementProductToDraft(product)
        txtReplacementBarcodeEntry.Text = String.Empty
        txtReplacementProductSearch.Text = String.Empty
        ClearReplacementSearchResults()
    End Sub

    ''' <summary>
    ''' Fills the replacement search grid from the product catalog using the typed text; the result
    ''' is not kept and disappears after the next postback that does not rebind it.
    ''' </summary>
    Protected Sub btnSearchReplacementProducts_Click(sender As Object, e As EventArgs) Handles btnSearchReplacementProducts.Click
        Dim currentUser As UserIdentity = _currentUserService.GetCurrentUser()
        gvReplacementSearchProducts.DataSource = _service.SearchProducts(currentUser, txtReplacementProductSearch.Text)
        gvReplacementSearchProducts.DataBind()
        ShowMessage(String.Empty, False)
    End Sub

    Protected Sub gvReplacementSearchProducts_RowCommand(sender As Object, e As GridViewCommandEventArgs) Handles gvReplacementSearchProducts.RowCommand
        If Not String.Equals(e.CommandName, "AddProduct", StringComparison.OrdinalIgnoreCase) Then
            Return
        End If

        Dim rowIndex As Integer
        If Not Integer.TryParse(Convert.ToString(e.CommandArgument, CultureInfo.InvariantCulture), rowIndex) OrElse rowIndex < 0 OrElse rowIndex >= gvReplacementSearchProducts.DataKeys.Count Then
            ShowMessage("Unable to add the selected replacement item.", True)
            Return
        End If

        Dim currentUser As UserIdentity = _currentUserService.GetCurrentUser()
        Dim productId As Integer = Convert.ToInt32(gvReplacementSearchProducts.DataKeys(rowIndex).Value, CultureInfo.InvariantCulture)
        ' Unlike return items, replacement items are fetched from the product catalog by id, so
        ' any catalog product can be sold as a replacement.
        Dim product As SalesProductRecord = _service.GetProduct(currentUser, productId)
        If product Is Nothing Then
            ShowMessage("Selected replacement item was not found.", True)
            Return
        End If

        SyncReplacementDraftFromGridIfPresent()
        AddReplacementProductToDraft(product)
    End Sub

    Protected Sub gvReplacementSearchProducts_RowDataBound(sender As Object, e As GridViewRowEventArgs) Handles gvReplacementSearchProducts.RowDataBound
        If e.Row.RowType <> DataControlRowType.DataRow Then
            Return
        End If

        Dim addButton As LinkButton = TryCast(e.Row.FindControl("btnAddReplacementProduct"), LinkButton)
        If addButton Is Nothing Then
            Return
        End If

        e.Row.CssClass = (e.Row.CssClass & " clickable-grid-row").Trim()
        e.Row.Attributes("onclick") =
            "var t=event?event.target:null;while(t&&t!==this){var n=t.tagName?t.tagName.toUpperCase():'';if(n==='INPUT'||n==='BUTTON'||n==='SELECT'||n==='TEXTAREA'||n==='A'||n==='SVG'||n==='PATH'){return;}t=t.parentNode;}document.getElementById('" &
            addButton.ClientID &
            "').click();"
        e.Row.Attributes("title") = "Add replacement item"
        e.Row.Style("cursor") = "pointer"
    End Sub

    Protected Sub gvReplacementLines_RowDataBound(sender As Object, e As GridViewRowEventArgs) Handles gvReplacementLines.RowDataBound
        If e.Row.RowType <> DataControlRowType.DataRow Then
            Return
        End If

        Dim lineItem As SalesInvoiceLineRecord = TryCast(e.Row.DataItem, SalesInvoiceLineRecord)
        If lineItem Is Nothing Then
            Return
        End If

        e.Row.Attributes("data-purchase-price") = lineItem.PurchasePrice.ToString("0.00", CultureInfo.InvariantCulture)
    End Sub

    ''' <summary>
    ''' Mirrors the return-line delete: sync, remove by grid index, save, rebind and log against the
    ''' replacement draft.
    ''' </summary>
    Protected Sub gvReplacementLines_RowDeleting(sender As Object, e As GridViewDeleteEventArgs) Handles gvReplacementLines.RowDeleting
        Dim draftLines As List(Of SalesInvoiceLineRecord) = SyncReplacementDraftFromGridIfPresent()
        If e.RowIndex < 0 OrElse e.RowIndex >= draftLines.Count Then
            Return
        End If

        Dim beforeCount As Integer = draftLines.Count
        draftLines.RemoveAt(e.RowIndex)
        SaveReplacementDraftLines(draftLines)
        BindReplacementDraft()
        LogDraftEvent(ReplacementDraftTxnType, GetReplacementDraftId(), "RemoveItem", beforeCount, draftLines.Count, "RowIndex=" & e.RowIndex.ToString(CultureInfo.InvariantCulture))
        ShowMessage("Replacement item removed.", False)
    End Sub

    ''' <summary>
    ''' Replacement edits go through the same recalculation as return edits because the settlement
    ''' figures depend on both drafts.
    ''' </summary>
    Protected Sub ReplacementLineChanged(sender As Object, e As EventArgs)
        RecalculateDraftTotals()
    End Sub

    ''' <summary>
    ''' Posts the return, or the return plus a replacement sale, and redirects to the saved return;
    ''' every failure path rebinds and re-enables the button.
    ''' </summary>
    Protected Sub btnSaveInvoice_Click(sender As Object, e As EventArgs) Handles btnSaveInvoice.Click
        ' Disabled at once and re-enabled only on failure paths, so a successful save leaves the
        ' button disabled until the redirect.
        btnSaveInvoice.Enabled = False

        ' Grid values are read and saved to the drafts before validation, so a rejected save still
        ' keeps the user's edits.
        Dim returnLines As List(Of SalesInvoiceLineRecord) = ReadLinesFromGrid()
        SaveDraftLines(returnLines)
        Dim replacementLines As List(Of SalesInvoiceLineRecord) = ReadReplacementLinesFromGrid()
        SaveReplacementDraftLines(replacementLines)
        Dim currentUser As UserIdentity = _currentUserService.GetCurrentUser()
        Dim savedReturnId As Integer = 0
        Dim savedSaleId As Integer = 0
        Dim validationMessage As String = Nothing
        Dim sourceInvoiceId As Integer = ParseInteger(hidSourceInvoiceId.Value)
        Dim sourceInvoice As SalesReturnSourceInvoiceRecord = GetLoadedSourceInvoice()
        ' The customer account comes from the stored source invoice, not from the form; with no
        ' loaded invoice it is 0.
        Dim sourceAccountId As Integer = If(sourceInvoice Is Nothing, 0, sourceInvoice.AccountId)

        ' Replacement items are accepted only for a new return; when editing, any replacement
        ' lines block the save and the drafts stay as they are.
        If CurrentReturnInvoiceId > 0 AndAlso replacementLines.Count > 0 Then
            ShowMessage("Replacement sale can only be posted while creating a new sales return.", True)
            BindDraft()
            BindReplacementDraft()
            btnSaveInvoice.Enabled = True
            Return
        End If

        If replacementLines.Count > 0 Then
            ' The exchange save returns two ids through its ByRef arguments, one for the return
            ' and one for the replacement sale, plus a validation message on failure.
            If Not _service.SaveSalesReturnExchange(currentUser, sourceInvoiceId, sourceAccountId, txtRemarks.Text, returnLines, ParseInteger(ddlReplacementPaymentMethod.SelectedValue), ParseInteger(ddlReplacementSalesPerson.SelectedValue), txtReplacementRemarks.Text, ParseDecimal(txtReplacementCashReceived.Text), replacementLines, savedReturnId, savedSaleId, validationMessage) Then
                ShowMessage(validationMessage, True)
                BindDraft()
                BindReplacementDraft()
                btnSaveInvoice.Enabled = True
                Return
            End If

            ' Serial numbers are fetched for the redirect message; ShowStatusMessage falls back to
            ' internal ids when a serial is not above 0.
            Dim savedReturnSerialId As Integer = _service.GetInvoiceSerialId(currentUser, savedReturnId)
            Dim savedSaleSerialId As Integer = _service.GetInvoiceSerialId(currentUser, savedSaleId)
            ' Both drafts are finalized and logged under their own ids before being cleared, so
            ' the log entries still reference the draft that produced the transaction.
            _draftService.FinalizeDraftIntoTransaction(GetDraftId(), DraftTxnType, currentUser.UserId, Nothing, Nothing)
            _draftService.FinalizeDraftIntoTransaction(GetReplacementDraftId(), ReplacementDraftTxnType, currentUser.UserId, Nothing, Nothing)
            LogDraftEvent(DraftTxnType, GetDraftId(), "SaveTransaction", returnLines.Count, 0, "SavedReturnId=" & savedReturnId.ToString(CultureInfo.InvariantCulture))
            LogDraftEvent(ReplacementDraftTxnType, GetReplacementDraftId(), "SaveTransaction", replacementLines.Count, 0, "SavedSaleId=" & savedSaleId.ToString(CultureInfo.InvariantCulture))
            ClearDraftLines()
            ResetReplacementDraft()
            ClearLoadedSourceInvoice()
            ' Redirect with False does not abort the request thread; CompleteRequest then makes
            ' ASP.NET skip the remaining pipeline events. The query carries the return id, status
            ' "exchange", the sale id and both serials.
            Response.Redirect("~/SalesReturnEntry.aspx?Id=" & savedReturnId.ToString(CultureInfo.InvariantCulture) & "&status=exchange&saleId=" & savedSaleId.ToString(CultureInfo.InvariantCulture) & "&returnSerial=" & savedReturnSerialId.ToString(CultureInfo.InvariantCulture) & "&saleSerial=" & savedSaleSerialId.ToString(CultureInfo.InvariantCulture), False)
            Context.ApplicationInstance.CompleteRequest()
            Return
        End If

        ' Plain return path: the current return id is passed so the service updates an existing
        ' return when it is above 0 and creates one when it is 0.
        If Not _service.SaveSalesReturn(currentUser, CurrentReturnInvoiceId, sourceInvoiceId, sourceAccountId, String.Empty, txtRemarks.Text, returnLines, savedReturnId, validationMessage) Then
            ShowMessage(validationMessage, True)
            BindDraft()
            btnSaveInvoice.Enabled = True
            Return
        End If

        Dim savedSerialId As Integer = _service.GetInvoiceSerialId(currentUser, savedReturnId)
        _draftService.FinalizeDraftIntoTransaction(GetDraftId(), DraftTxnType, currentUser.UserId, Nothing, Nothing)
        LogDraftEvent(DraftTxnType, GetDraftId(), "SaveTransaction", returnLines.Count, 0, "SavedReturnId=" & savedReturnId.ToString(CultureInfo.InvariantCulture))
        ClearDraftLines()
        ResetReplacementDraft()
        ClearLoadedSourceInvoice()
        ' CurrentReturnInvoiceId is unchanged here because ClearForm is not called, so an edited
        ' return redirects with "updated" and a new one with "created".
        Dim statusKey As String = If(CurrentReturnInvoiceId > 0, "updated", "created")
        Response.Redirect("~/SalesReturnEntry.aspx?Id=" & savedReturnId.ToString(CultureInfo.InvariantCulture) & "&status=" & statusKey & "&returnSerial=" & savedSerialId.ToString(CultureInfo.InvariantCulture), False)
        Context.ApplicationInstance.CompleteRequest()
    End Sub

    ''' <summary>
    ''' Logs both drafts as cancelled with their line counts before ClearForm empties them, so the
    ''' log keeps the counts that were discarded.
    ''' </summary>
    Protected Sub btnClearInvoice_Click(sender As Object, e As EventArgs) Handles btnClearInvoice.Click
        LogDraftEvent(DraftTxnType, GetDraftId(), "CancelTransaction", GetDraftLines().Count, 0, "Clear draft requested")
        LogDraftEvent(ReplacementDraftTxnType, GetReplacementDraftId(), "CancelTransaction", GetReplacementDraftLines().Count, 0, "Clear replacement draft requested")
        ' ClearForm also resets CurrentReturnInvoiceId to 0, so a later save after clearing
        ' creates a new return even if the URL still carries an Id.
        ClearForm()
        BindDraft()
        BindReplacementDraft()
        ShowMessage(String.Empty, False)
    End Sub

    ''' <summary>
    ''' Soft-deletes the return being edited after checking that one is loaded and that the user
    ''' holds the delete permission.
    ''' </summary>
    Protected Sub btnDeleteReturn_Click(sender As Object, e As EventArgs) Handles btnDeleteReturn.Click
        If CurrentReturnInvoiceId <= 0 Then
            ShowMessage("Sales return was not found.", True)
            Return
        End If

        If Not CanDeleteReturn() Then
            ShowMessage("You do not have permission to delete returns.", True)
            Return
        End If

        ' The typed delete reason goes to the service, and a False result is reported to the user
        ' as a missing reason.
        If Not _service.SoftDeleteReturnInvoice(_currentUserService.GetCurrentUser(), CurrentReturnInvoiceId, txtDeleteReason.Text, True) Then
            ShowMessage("Delete reason is required.", True)
            Return
        End If

        Response.Redirect("~/SalesReturns.aspx", False)
        Context.ApplicationInstance.CompleteRequest()
    End Sub

    ''' <summary>
    ''' Binds the return grid from storage and refreshes all totals.
    ''' </summary>
    Private Sub BindDraft()
        Dim draftLines As List(Of SalesInvoiceLineRecord) = GetDraftLines()
        gvInvoiceLines.DataSource = draftLines
        gvInvoiceLines.DataBind()
        UpdateTotals(draftLines)
    End Sub

    Private Sub BindReplacementDraft()
        Dim replacementLines As List(Of SalesInvoiceLineRecord) = GetReplacementDraftLines()
        gvReplacementLines.DataSource = replacementLines
        gvReplacementLines.DataBind()
        ' Totals need the return lines as well as the replacement lines, so the return draft is
        ' reloaded here.
        UpdateTotals(GetDraftLines())
    End Sub

    ''' <summary>
    ''' Computes return and replacement totals and the settlement between them, and labels the
    ''' settlement as a payment or a refund.
    ''' </summary>
    Private Sub UpdateTotals(ByVal lines As List(Of SalesInvoiceLineRecord))
        Dim replacementLines As List(Of SalesInvoiceLineRecord) = GetReplacementDraftLines()
        Dim policyMessage As String = Nothing
        ' The discount cap is applied to freshly loaded replacement lines so the totals use capped
        ' discounts; these lines are not saved here and the policy message is discarded.
        ApplyReplacementDiscountPolicy(replacementLines, policyMessage)
        Dim grossAmount As Decimal = lines.Sum(Function(item) item.GrossAmount)
        Dim lineDiscount As Decimal = lines.Sum(Function(item) item.TotalDiscount)
        Dim subTotal As Decimal = lines.Sum(Function(item) item.Amount)
        Dim returnGstAmount As Decimal = lines.Sum(Function(item) item.TaxAmount)
        ' Return total is line amount plus line tax summed, then rounded to two decimals; for
        ' example 84.30 + 15.20 gives 99.50.
        Dim returnTotal As Decimal = Math.Round(subTotal + returnGstAmount, 2)
        Dim replacementTotal As Decimal = Math.Round(replacementLines.Sum(Function(item) item.Amount + item.TaxAmount), 2)
        ' The difference is kept positive; the branch below decides whether it is owed by the
        ' customer or refunded.
        Dim netSettlement As Decimal = Math.Abs(returnTotal - replacementTotal)
        ' Blank, unparsable or negative cash received counts as 0.
        Dim replacementCashReceived As Decimal = Math.Max(ParseDecimal(txtReplacementCashReceived.Text), 0D)
        Dim settlementResult As Decimal = 0D

        lblGrossAmount.Text = grossAmount.ToString("N2", CultureInfo.InvariantCulture)
        lblLineDiscount.Text = lineDiscount.ToString("N2", CultureInfo.InvariantCulture)
        lblReturnGstAmount.Text = returnGstAmount.ToString("N2", CultureInfo.InvariantCulture)
        lblGrandTotal.Text = returnTotal.ToString("N2", CultureInfo.InvariantCulture)
        lblReplacementSaleTotal.Text = replacementTotal.ToString("N2", CultureInfo.InvariantCulture)
        lblNetSettlement.Text = netSettlement.ToString("N2", CultureInfo.InvariantCulture)
        lblReplacementCashReceived.Text = replacementCashReceived.ToString("N2", CultureInfo.InvariantCulture)
        ' Customer pays the difference: with return 100 and replacement 150, net payable is 50;
        ' cash 60 shows change 10, while cash 40 shows remaining due 10.
        If replacementTotal > returnTotal Then
            litNetSettlementHeader.Text = "Net Payable"

            If replacementCashReceived >= netSettlement Then
                litSettlementResultHeader.Text = "Change Return"
                settlementResult = replacementCashReceived - netSettlement
            Else
                litSettlementResultHeader.Text = "Remaining Due"
                settlementResult = netSettlement - replacementCashReceived
            End If
        Else
            ' Return covers the replacement: with return 100 and replacement 30 the refund is 70,
            ' and cash received plays no part.
            litNetSettlementHeader.Text = "Net Refundable"
            litSettlementResultHeader.Text = "Change Return"

            settlementResult = Math.Max(returnTotal - replacementTotal, 0D)
        End If

        lblSettlementResult.Text = settlementResult.ToString("N2", CultureInfo.InvariantCulture)
    End Sub

    ''' <summary>
    ''' Copies typed values from the return grid into the stored lines by row index and clamps them.
    ''' </summary>
    Private Function ReadLinesFromGrid() As List(Of SalesInvoiceLineRecord)
        Dim draftLines As List(Of SalesInvoiceLineRecord) = GetDraftLines()
        ' With no rendered rows there is nothing to read, so the stored lines are returned as they
        ' are.
        If gvInvoiceLines.Rows.Count = 0 Then
            Return draftLines
        End If

        For index As Integer = 0 To gvInvoiceLines.Rows.Count - 1
            ' Rows beyond the stored list are ignored, so a grid that is longer than storage
            ' cannot index past the list.
            If index >= draftLines.Count Then
                Exit For
            End If

            Dim row As GridViewRow = gvInvoiceLines.Rows(index)
            ' Quantity is clamped between 0 and the line's returnable quantity; with ReturnableQty
            ' 5, typing 7 gives 5 and typing -2 gives 0. A row without this TextBox would fail the
            ' DirectCast here.
            draftLines(index).Qty = Math.Min(Math.Max(ParseDecimal(DirectCast(row.FindControl("txtLineQty"), TextBox).Text), 0D), draftLines(index).ReturnableQty)
            ' Rate and per-unit discount are only floored at 0; they have no upper limit here.
            draftLines(index).Rate = Math.Max(ParseDecimal(DirectCast(row.FindControl("txtLineRate"), TextBox).Text), 0D)
            draftLines(index).DiscountPerUnit = Math.Max(ParseDecimal(DirectCast(row.FindControl("txtLineDiscount"), TextBox).Text), 0D)
        Next

        Return draftLines
    End Function

    ''' <summary>
    ''' Reads the grid when it has rows, otherwise takes storage, then saves and logs the result and
    ''' hands the list back to the caller.
    ''' </summary>
    Private Function SyncDraftFromGridIfPresent() As List(Of SalesInvoiceLineRecord)
        Dim draftLines As List(Of SalesInvoiceLineRecord) = If(gvInvoiceLines.Rows.Count > 0, ReadLinesFromGrid(), GetDraftLines())
        SaveDraftLines(draftLines)
        LogDraftEvent(DraftTxnType, GetDraftId(), "SyncFromGrid", draftLines.Count, draftLines.Count, "Rows=" & gvInvoiceLines.Rows.Count.ToString(CultureInfo.InvariantCulture))
        Return draftLines
    End Function

    ''' <summary>
    ''' Copies typed quantity, bonus and discount percent from the replacement grid, then applies
    ''' the discount policy.
    ''' </summary>
    Private Function ReadReplacementLinesFromGrid() As List(Of SalesInvoiceLineRecord)
        Dim replacementLines As List(Of SalesInvoiceLineRecord) = GetReplacementDraftLines()
        If gvReplacementLines.Rows.Count = 0 Then
            Return replacementLines
        End If

        For index As Integer = 0 To gvReplacementLines.Rows.Count - 1
            If index >= replacementLines.Count Then
                Exit For
            End If

            Dim row As GridViewRow = gvReplacementLines.Rows(index)
            replacementLines(index).Qty = Math.Max(ParseDecimal(DirectCast(row.FindControl("txtLineQty"), TextBox).Text), 0D)
            ' Display quantities are set equal to the base quantities, so any unit conversion is
            ' not applied to typed values here.
            replacementLines(index).DisplayQty = replacementLines(index).Qty
            replacementLines(index).BonusQty = Math.Max(ParseDecimal(DirectCast(row.FindControl("txtLineBonusQty"), TextBox).Text), 0D)
            replacementLines(index).BonusDisplayQty = replacementLines(index).BonusQty
            replacementLines(index).DiscountPercent = Math.Max(ParseDecimal(DirectCast(row.FindControl("txtLineDiscountPercent"), TextBox).Text), 0D)
        Next

        Dim validationMessage As String = Nothing
        ' The cap and the per-unit discount are recomputed before the lines are returned, so
        ' callers save policy-conforming values; the message is not shown.
        ApplyReplacementDiscountPolicy(replacementLines, validationMessage)

        Return replacementLines
    End Function

    ''' <summary>
    ''' Replacement counterpart of SyncDraftFromGridIfPresent, with the same read-or-load, save and
    ''' log steps.
    ''' </summary>
    Private Function SyncReplacementDraftFromGridIfPresent() As List(Of SalesInvoiceLineRecord)
        Dim replacementLines As List(Of SalesInvoiceLineRecord) = If(gvReplacementLines.Rows.Count > 0, ReadReplacementLinesFromGrid(), GetReplacementDraftLines())
        SaveReplacementDraftLines(replacementLines)
        LogDraftEvent(ReplacementDraftTxnType, GetReplacementDraftId(), "SyncFromGrid", replacementLines.Count, replacementLines.Count, "Rows=" & gvReplacementLines.Rows.Count.ToString(CultureInfo.InvariantCulture))
        Return replacementLines
    End Function

    ''' <summary>
    ''' Every load merges lines by product and caps them at the returnable quantity.
    ''' </summary>
    Private Function GetDraftLines() As List(Of SalesInvoiceLineRecord)
        Return MergeEquivalentLines(_draftService.LoadDraftItems(Of SalesInvoiceLineRecord)(GetDraftId()), True)
    End Function

    Private Function GetReplacementDraftLines() As List(Of SalesInvoiceLineRecord)
        ' Replacement lines are merged by product but not capped, since they are new sales rather
        ' than returns.
        Return MergeEquivalentLines(_draftService.LoadDraftItems(Of SalesInvoiceLineRecord)(GetReplacementDraftId()), False)
    End Function

    Private Sub SaveDraftLines(ByVal lines As List(Of SalesInvoiceLineRecord))
        ' A null list is saved as an empty one, and lines are merged before saving, so saves from
        ' this page hold one line per product.
        _draftService.SaveDraftItems(GetDraftId(), DraftTxnType, CurrentUser.UserId, MergeEquivalentLines(If(lines, New List(Of SalesInvoiceLineRecord)()), True))
    End Sub

    Private Sub SaveReplacementDraftLines(ByVal lines As List(Of SalesInvoiceLineRecord))
        _draftService.SaveDraftItems(GetReplacementDraftId(), ReplacementDraftTxnType, CurrentUser.UserId, MergeEquivalentLines(If(lines, New List(Of SalesInvoiceLineRecord)()), False))
    End Sub

    ''' <summary>
    ''' Clears the return draft through the draft service, while ResetReturnDraft keeps the draft
    ''' and saves an empty line list to it.
    ''' </summary>
    Private Sub ClearDraftLines()
        _draftService.ClearDraft(GetDraftId())
    End Sub

    Private Sub ClearReplacementDraftLines()
        _draftService.ClearDraft(GetReplacementDraftId())
    End Sub

    Private Sub ResetReturnDraft()
        SaveDraftLines(New List(Of SalesInvoiceLineRecord)())
    End Sub

    Private Sub ResetReplacementDraft()
        SaveReplacementDraftLines(New List(Of SalesInvoiceLineRecord)())
    End Sub

    ''' <summary>
    ''' Empties the source-invoice line grid and resets the loaded-invoice label to its neutral text
    ''' and style.
    ''' </summary>
    Private Sub ClearSearchResults()
        gvSearchProducts.DataSource = Nothing
        gvSearchProducts.DataBind()
        lblLoadedSaleInfo.Text = "No sale invoice loaded."
        lblLoadedSaleInfo.CssClass = "status-message"
    End Sub

    Private Sub ClearReplacementSearchResults()
        gvReplacementSearchProducts.DataSource = Nothing
        gvReplacementSearchProducts.DataBind()
    End Sub

    ''' <summary>
    ''' Returns 0 for null, blank or non-numeric text, which callers treat as "none selected".
    ''' </summary>
    Private Function ParseInteger(ByVal value As String) As Integer
        Dim parsed As Integer
        Integer.TryParse(value, parsed)
        Return parsed
    End Function

    ''' <summary>
    ''' Tries invariant culture first so "1234.50" parses the same everywhere, then the server
    ''' culture; if both fail the result is 0.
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
    ''' Adds one unit of a source line to the return draft, or raises an existing line for that
    ''' product by one.
    ''' </summary>
    Private Sub AddProductToDraft(ByVal sourceLine As SalesInvoiceLineRecord)
        Dim draftLines As List(Of SalesInvoiceLineRecord) = GetDraftLines()
        Dim beforeCount As Integer = draftLines.Count
        Dim existingLine As SalesInvoiceLineRecord = draftLines.FirstOrDefault(Function(item) item.ProductId = sourceLine.ProductId)

        If existingLine IsNot Nothing Then
            ' The increment never exceeds ReturnableQty; with Qty 3 and ReturnableQty 3 the
            ' quantity stays at 3.
            existingLine.Qty = Math.Min(existingLine.Qty + 1D, existingLine.ReturnableQty)
        Else
            draftLines.Add(New SalesInvoiceLineRecord() With {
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
                .PurchasePrice = sourceLine.PurchasePrice,
                .TaxPercent = sourceLine.TaxPercent
            })
        End If

        SaveDraftLines(draftLines)
        BindDraft()
        LogDraftEvent(DraftTxnType, GetDraftId(), "AddItem", beforeCount, draftLines.Count, "ProductId=" & sourceLine.ProductId.ToString(CultureInfo.InvariantCulture))
        ShowMessage("Product added to return.", False)
    End Sub

    ''' <summary>
    ''' Delegates adding or incrementing to the service, then caps discounts before saving,
    ''' rebinding and logging the change in line count.
    ''' </summary>
    Private Sub AddReplacementProductToDraft(ByVal product As SalesProductRecord)
        Dim replacementLines As List(Of SalesInvoiceLineRecord) = GetReplacementDraftLines()
        Dim beforeCount As Integer = replacementLines.Count
        _service.AddOrIncrementLine(replacementLines, product)
        Dim validationMessage As String = Nothing
        ApplyReplacementDiscountPolicy(replacementLines, validationMessage)
        SaveReplacementDraftLines(replacementLines)
        BindReplacementDraft()
        LogDraftEvent(ReplacementDraftTxnType, GetReplacementDraftId(), "AddItem", beforeCount, replacementLines.Count, "ProductId=" & product.ProductId.ToString(CultureInfo.InvariantCulture))
        ShowMessage("Replacement item added.", False)
    End Sub

    ''' <summary>
    ''' Combines lines that share a ProductId into the first such line, keeping first-seen order;
    ''' batch, expiry and unit are normalized only on that first line, and the list holds the same
    ''' objects that were passed in.
    ''' </summary>
    Private Function MergeEquivalentLines(ByVal lines As List(Of SalesInvoiceLineRecord), ByVal limitToReturnable As Boolean) As List(Of SalesInvoiceLineRecord)
        Dim mergedLines As New List(Of SalesInvoiceLineRecord)()
        ' A null list gives an empty list, and null items are skipped.
        If lines Is Nothing Then
            Return mergedLines
        End If

        For Each lineItem In lines
            If lineItem Is Nothing Then
                Continue For
            End If

            Dim batchNo As String = If(lineItem.BatchNo, String.Empty).Trim()
            ' Expiry is cut to its date part, dropping any time of day.
            Dim expiryDate As Date? = If(lineItem.ExpiryDate.HasValue, CType(lineItem.ExpiryDate.Value.Date, Date?), Nothing)
            Dim saleUnitName As String = If(lineItem.SaleUnitName, String.Empty).Trim()
            ' Unit name falls back to the base unit, then to "Unit" when both are blank.
            If String.IsNullOrWhiteSpace(saleUnitName) Then
                saleUnitName = If(lineItem.BaseUnitOfMeasure, String.Empty).Trim()
                If String.IsNullOrWhiteSpace(saleUnitName) Then
                    saleUnitName = "Unit"
                End If
            End If

            Dim existingLine As SalesInvoiceLineRecord = mergedLines.FirstOrDefault(Function(item) item.ProductId = lineItem.ProductId)
            If existingLine Is Nothing Then
                lineItem.BatchNo = batchNo
                lineItem.ExpiryDate = expiryDate
                lineItem.SaleUnitName = saleUnitName
                mergedLines.Add(lineItem)
            Else
                ' Quantities add up, while the returnable limit takes the larger of the two values
                ' rather than their sum.
                existingLine.Qty += lineItem.Qty
                existingLine.DisplayQty += lineItem.DisplayQty
                existingLine.BonusQty += lineItem.BonusQty
                existingLine.BonusDisplayQty += lineItem.BonusDisplayQty
                existingLine.ReturnableQty = Math.Max(existingLine.ReturnableQty, lineItem.ReturnableQty)
            End If

            ' For return drafts the merged quantity is capped. Example: two lines for one product
            ' with Qty 2 and 3 and ReturnableQty 4 merge to 5, are cut to 4, and with
            ' SaleUnitFactor 2 the DisplayQty becomes 2.00 and both bonus quantities are zeroed.
            If limitToReturnable Then
                Dim currentMergedLine As SalesInvoiceLineRecord = If(existingLine, lineItem)
                Dim returnableQty As Decimal = Math.Max(currentMergedLine.ReturnableQty, 0D)
                ' A returnable quantity of 0 or less leaves the quantity uncapped.
                If returnableQty > 0D AndAlso currentMergedLine.Qty > returnableQty Then
                    currentMergedLine.Qty = returnableQty
                    currentMergedLine.DisplayQty = If(currentMergedLine.SaleUnitFactor <= 0D, currentMergedLine.Qty, Math.Round(currentMergedLine.Qty / Math.Max(currentMergedLine.SaleUnitFactor, 1D), 2))
                    currentMergedLine.BonusQty = 0D
                    currentMergedLine.BonusDisplayQty = 0D
                End If
            End If
        Next

        Return mergedLines
    End Function

    ''' <summary>
    ''' Counts are taken from storage before syncing so the log records the counts before and after
    ''' merging, for example two stored lines for one product log 2 and then 1.
    ''' </summary>
    Private Sub RecalculateDraftTotals()
        Dim returnBeforeCount As Integer = GetDraftLines().Count
        Dim replacementBeforeCount As Integer = GetReplacementDraftLines().Count
        Dim draftLines As List(Of SalesInvoiceLineRecord) = SyncDraftFromGridIfPresent()
        Dim replacementLines As List(Of SalesInvoiceLineRecord) = SyncReplacementDraftFromGridIfPresent()
        ' Grids are rebound from the synced lists so merged or clamped values show immediately.
        gvInvoiceLines.DataSource = draftLines
        gvInvoiceLines.DataBind()
        gvReplacementLines.DataSource = replacementLines
        gvReplacementLines.DataBind()
        UpdateTotals(draftLines)
        LogDraftEvent(DraftTxnType, GetDraftId(), "QtyUpdate", returnBeforeCount, draftLines.Count, "Recalculate totals")
        LogDraftEvent(ReplacementDraftTxnType, GetReplacementDraftId(), "QtyUpdate", replacementBeforeCount, replacementLines.Count, "Recalculate totals")
    End Sub

    Private Sub ShowMessage(ByVal message As String, ByVal isError As Boolean)
        lblInvoiceMessage.Text = message
        ' A blank message gets the neutral style; otherwise the style shows error or success.
        lblInvoiceMessage.CssClass = If(String.IsNullOrWhiteSpace(message), "status-message", If(isError, "status-message status-error", "status-message status-success"))
    End Sub

    ''' <summary>
    ''' The loaded source invoice is stored as context on the return draft, so it outlives postbacks
    ''' and reloads that use the same draft id.
    ''' </summary>
    Private Function GetLoadedSourceInvoice() As SalesReturnSourceInvoiceRecord
        Return _draftService.LoadDraftContext(Of SalesReturnSourceInvoiceRecord)(GetDraftId())
    End Function

    Private Sub SaveLoadedSourceInvoice(ByVal sourceInvoice As SalesReturnSourceInvoiceRecord)
        _draftService.SaveDraftContext(Of SalesReturnSourceInvoiceRecord)(GetDraftId(), DraftTxnType, CurrentUser.UserId, sourceInvoice)
    End Sub

    ''' <summary>
    ''' Stores the source invoice, records its id for the save, and lists its lines as the items
    ''' that can be returned.
    ''' </summary>
    Private Sub ShowLoadedSourceInvoice(ByVal sourceInvoice As SalesReturnSourceInvoiceRecord)
        SaveLoadedSourceInvoice(sourceInvoice)
        hidSourceInvoiceId.Value = sourceInvoice.InvoiceId.ToString(CultureInfo.InvariantCulture)
        txtSourceInvoiceNo.Text = sourceInvoice.SerialId.ToString(CultureInfo.InvariantCulture)
        lblLoadedSaleInfo.Text = BuildLoadedInvoiceText(sourceInvoice)
        lblLoadedSaleInfo.CssClass = "status-message status-success"
        gvSearchProducts.DataSource = sourceInvoice.Lines
        gvSearchProducts.DataBind()
    End Sub

    Private Sub ClearLoadedSourceInvoice()
        ' The guard skips the storage write when there is no user or no draft id, for example
        ' before EnsureDraftIdsAndUrl has set one; the form fields are still reset.
        If CurrentUser IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(GetDraftId()) Then
            _draftService.SaveDraftContext(Of SalesReturnSourceInvoiceRecord)(GetDraftId(), DraftTxnType, CurrentUser.UserId, Nothing)
        End If

        ' "0" makes ParseInteger yield 0 when the save reads the source invoice id.
        hidSourceInvoiceId.Value = "0"
        lblLoadedSaleInfo.Text = "No sale invoice loaded."
        lblLoadedSaleInfo.CssClass = "status-message"
    End Sub

    Private Function BuildLoadedInvoiceText(ByVal sourceInvoice As SalesReturnSourceInvoiceRecord) As String
        Dim customerName As String = If(String.IsNullOrWhiteSpace(sourceInvoice.CustomerName), "Walk-in customer", sourceInvoice.CustomerName)
        ' The customer name is HTML-encoded because Label text is written into the page without
        ' encoding.
        Return "Loaded sale #" & sourceInvoice.SerialId.ToString(CultureInfo.InvariantCulture) & " for " & Server.HtmlEncode(customerName)
    End Function

    ''' <summary>
    ''' Resets both drafts, the stored source invoice and every input to the new-return state, with
    ''' the replacement panel shown and the delete panel hidden.
    ''' </summary>
    Private Sub ClearForm()
        CurrentReturnInvoiceId = 0
        ClearDraftLines()
        ResetReplacementDraft()
        ClearLoadedSourceInvoice()
        txtRemarks.Text = String.Empty
        txtReplacementRemarks.Text = String.Empty
        txtReplacementCashReceived.Text = "0.00"
        txtReplacementBarcodeEntry.Text = String.Empty
        txtReplacementProductSearch.Text = String.Empty
        txtDeleteReason.Text = String.Empty
        txtSourceInvoiceNo.Text = String.Empty
        litReturnHeading.Text = "New Sales Return"
        litReturnSubheading.Text = "Load an original sales invoice, pick the returned items, and save the return document."
        btnSaveInvoice.Text = "Save return"
        pnlReturnAudit.Visible = False
        lblCreatedAudit.Text = String.Empty
        lblModifiedAudit.Text = String.Empty
        pnlDeleteReturn.Visible = False
        pnlReplacementWorkflow.Visible = True
        ClearReplacementSearchResults()
    End Sub

    ''' <summary>
    ''' Loads a saved return into the form, restores its source invoice and switches the page to
    ''' edit mode.
    ''' </summary>
    Private Sub LoadExistingReturn()
        Dim currentUser As UserIdentity = _currentUserService.GetCurrentUser()
        Dim invoice As SalesReturnInvoiceRecord = _service.GetReturnInvoiceById(currentUser, CurrentReturnInvoiceId, CanDeleteReturn())
        If invoice Is Nothing Then
            ShowMessage("Sales return was not found.", True)
            Return
        End If

        ' The id is taken from the loaded record so the hidden field matches what the service
        ' returned.
        CurrentReturnInvoiceId = invoice.InvoiceId
        hidSourceInvoiceId.Value = invoice.SourceInvoiceId.ToString(CultureInfo.InvariantCulture)
        ' The source is looked up by serial number when one exists, and by internal id otherwise.
        txtSourceInvoiceNo.Text = If(invoice.SourceInvoiceSerialId > 0, invoice.SourceInvoiceSerialId.ToString(CultureInfo.InvariantCulture), invoice.SourceInvoiceId.ToString(CultureInfo.InvariantCulture))
        txtRemarks.Text = invoice.Remarks

        Dim validationMessage As String = Nothing
        ' The current return id is passed to the source lookup; if that lookup fails, the return
        ' still loads but no items can be picked from the sale.
        Dim sourceInvoice As SalesReturnSourceInvoiceRecord = _service.GetSalesInvoiceForReturn(currentUser, txtSourceInvoiceNo.Text, CurrentReturnInvoiceId, validationMessage)
        If sourceInvoice IsNot Nothing Then
            SaveLoadedSourceInvoice(sourceInvoice)
            lblLoadedSaleInfo.Text = BuildLoadedInvoiceText(sourceInvoice)
            lblLoadedSaleInfo.CssClass = "status-message status-success"
            gvSearchProducts.DataSource = sourceInvoice.Lines
            gvSearchProducts.DataBind()
        Else
            ClearSearchResults()
        End If

        ' The stored return lines replace the draft, going through the merge and returnable cap in
        ' SaveDraftLines.
        SaveDraftLines(invoice.Lines)
        BindDraft()
        ResetReplacementDraft()
        BindReplacementDraft()
        litReturnHeading.Text = "Edit Sales Return"
        litReturnSubheading.Text = "Update the return items and save the changes."
        btnSaveInvoice.Text = "Update return"
        pnlReturnAudit.Visible = True
        lblCreatedAudit.Text = BuildAuditText(invoice.CreatedByName, invoice.CreatedOn, invoice.CreatedByLoginId)
        lblModifiedAudit.Text = BuildAuditText(invoice.ModifiedByName, invoice.ModifiedOn, invoice.ModifiedByLoginId)
        pnlDeleteReturn.Visible = CanDeleteReturn()
        ' Replacement sales are hidden when editing, matching the save rule that rejects
        ' replacement lines on an existing return.
        pnlReplacementWorkflow.Visible = False
    End Sub

    ''' <summary>
    ''' Deleting returns requires the "SALES_VOID" permission; with no current user the result is
    ''' False.
    ''' </summary>
    Private Function CanDeleteReturn() As Boolean
        Return CurrentUser IsNot Nothing AndAlso CurrentUser.HasPermission("SALES_VOID")
    End Function

    ''' <summary>
    ''' Builds an audit label such as "name on MM/dd/yyyy hh:mm tt" in invariant format.
    ''' </summary>
    Private Function BuildAuditText(ByVal loginName As String, ByVal auditTime As DateTime?, ByVal loginId As Integer) As String
        ' All three values empty gives "Not available"; a blank name with login id 7 falls back to
        ' "Login #7".
        If String.IsNullOrWhiteSpace(loginName) AndAlso loginId <= 0 AndAlso Not auditTime.HasValue Then
            Return "Not available"
        End If

        Dim userLabel As String = If(String.IsNullOrWhiteSpace(loginName), "Login #" & loginId.ToString(CultureInfo.InvariantCulture), loginName)
        If auditTime.HasValue Then
            Return userLabel & " on " & auditTime.Value.ToString("MM/dd/yyyy hh:mm tt", CultureInfo.InvariantCulture)
        End If

        Return userLabel
    End Function

    ''' <summary>
    ''' Turns the status keys set by the save redirect into a confirmation message; a missing or
    ''' unknown status shows nothing.
    ''' </summary>
    Private Sub ShowStatusMessage()
        Dim statusKey As String = Request.QueryString("status")
        Dim returnSerialId As Integer = ParseInteger(Request.QueryString("returnSerial"))
        ' When the URL has no usable serial, the serial is looked up from the return id, and the
        ' message falls back to the internal id if that also gives 0.
        If returnSerialId <= 0 AndAlso CurrentReturnInvoiceId > 0 Then
            returnSerialId = _service.GetInvoiceSerialId(_currentUserService.GetCurrentUser(), CurrentReturnInvoiceId)
        End If
        If String.Equals(statusKey, "created", StringComparison.OrdinalIgnoreCase) AndAlso CurrentReturnInvoiceId > 0 Then
            ShowMessage("Sales return saved successfully. Return #" & If(returnSerialId > 0, returnSerialId, CurrentReturnInvoiceId).ToString(CultureInfo.InvariantCulture), False)
        ElseIf String.Equals(statusKey, "updated", StringComparison.OrdinalIgnoreCase) AndAlso CurrentReturnInvoiceId > 0 Then
            ShowMessage("Sales return updated successfully. Return #" & If(returnSerialId > 0, returnSerialId, CurrentReturnInvoiceId).ToString(CultureInfo.InvariantCulture), False)
        ElseIf String.Equals(statusKey, "exchange", StringComparison.OrdinalIgnoreCase) AndAlso CurrentReturnInvoiceId > 0 Then
            Dim saleSerialId As Integer = ParseInteger(Request.QueryString("saleSerial"))
            Dim displayReturnSerialId As Integer = If(returnSerialId > 0, returnSerialId, CurrentReturnInvoiceId)
            ' The sale number shown prefers the serial and falls back to the raw sale id from the
            ' URL.
            Dim displaySaleId As Integer = If(saleSerialId > 0, saleSerialId, ParseInteger(Request.QueryString("saleId")))
            ShowMessage("Return and replacement sale saved successfully. Return #" & displayReturnSerialId.ToString(CultureInfo.InvariantCulture) & " | Sale #" & displaySaleId.ToString(CultureInfo.InvariantCulture), False)
        End If
    End Sub

    ''' <summary>
    ''' Derives the return GST rate from branch settings and shows or hides the GST column to match.
    ''' </summary>
    Private Sub BindBranchSettings()
        Dim settings As BranchSettingsRecord = _branchSettingsService.GetCurrentBranchSettings(_currentUserService.GetCurrentUser())
        ' The rate is 0 when settings are missing or GST on returns is switched off.
        Dim returnGstPercent As Decimal = If(settings Is Nothing OrElse Not settings.IncludeGstOnSalesReturnAmount, 0D, settings.GSTPercentage)
        hfReturnGstPercent.Value = returnGstPercent.ToString("0.00", CultureInfo.InvariantCulture)
        thReturnGstHeader.Visible = returnGstPercent > 0D
        tdReturnGstAmount.Visible = returnGstPercent > 0D
        ' "0.##" trims trailing zeros, so 18.00 shows as "GST 18%" and 17.5 as "GST 17.5%".
        litReturnGstHeader.Text = If(returnGstPercent > 0D, "GST " & returnGstPercent.ToString("0.##", CultureInfo.InvariantCulture) & "%", "GST")
    End Sub

    ''' <summary>
    ''' Fills the replacement payment list with cash accounts after a "0" placeholder.
    ''' </summary>
    Private Sub BindPaymentMethods()
        Dim currentUser As UserIdentity = _currentUserService.GetCurrentUser()
        Dim cashAccounts As List(Of CustomerRecord) = _service.GetCashAccounts(currentUser)

        ddlReplacementPaymentMethod.Items.Clear()
        ddlReplacementPaymentMethod.Items.Add(New ListItem("Select payment method", "0"))

        For Each account In cashAccounts
            ddlReplacementPaymentMethod.Items.Add(New ListItem(account.Name, account.AccountId.ToString(CultureInfo.InvariantCulture)))
        Next

        ' The first real account is preselected whenever at least one exists.
        If ddlReplacementPaymentMethod.Items.Count > 1 Then
            ddlReplacementPaymentMethod.SelectedIndex = 1
        End If
    End Sub

    ''' <summary>
    ''' Fills the sales-person list after a "0" placeholder; unlike payment methods, nothing is
    ''' preselected.
    ''' </summary>
    Private Sub BindSalesPersons()
        Dim currentUser As UserIdentity = _currentUserService.GetCurrentUser()
        Dim salesPersons As List(Of LookupItemRecord) = _service.GetSalesPersons(currentUser)

        ddlReplacementSalesPerson.Items.Clear()
        ddlReplacementSalesPerson.Items.Add(New ListItem("Select sales person", "0"))

        For Each salesPerson In salesPersons
            ddlReplacementSalesPerson.Items.Add(New ListItem(salesPerson.Name, salesPerson.Id.ToString(CultureInfo.InvariantCulture)))
        Next
    End Sub

    ''' <summary>
    ''' Caps each line's discount percent at the allowed maximum and recomputes the per-unit
    ''' discount from it.
    ''' </summary>
    Private Sub ApplyReplacementDiscountPolicy(ByVal lines As List(Of SalesInvoiceLineRecord), ByRef validationMessage As String)
        Dim currentUser As UserIdentity = _currentUserService.GetCurrentUser()
        Dim policyRecord As SalesDiscountPolicyRecord = _discountPolicyService.GetPolicy()
        validationMessage = Nothing

        For Each lineItem In lines
            If lineItem Is Nothing Then
                Continue For
            End If

            Dim allowedDiscountPercent As Decimal = GetAllowedDiscountPercent(lineItem, currentUser.MaxSalesDiscountPercent, policyRecord.MinimumMarginPercent)
            If lineItem.DiscountPercent > allowedDiscountPercent Then
                lineItem.DiscountPercent = allowedDiscountPercent
                ' The message is set when any line was capped; it is not cleared by later lines.
                validationMessage = "Discount higher than cost."
            End If

            ' Per-unit discount is the rate times the percent, rounded to cents; rate 250 at 12%
            ' gives 30.00.
            lineItem.DiscountPerUnit = Math.Round(lineItem.Rate * (lineItem.DiscountPercent / 100D), 2)
        Next
    End Sub

    ''' <summary>
    ''' Allowed discount keeps the price above cost plus the minimum margin. Example: rate 100,
    ''' purchase 70, margin 10% gives a minimum price of 77 and a cap of 23%; with a default of 5%
    ''' the remaining room is 18%; a user limit of 10% gives 10, so the result is 15%.
    ''' </summary>
    Private Shared Function GetAllowedDiscountPercent(ByVal line As SalesInvoiceLineRecord, ByVal userMaxDiscountPercent As Decimal, ByVal minimumMarginPercent As Decimal) As Decimal
        ' A missing line or a rate of 0 or less allows no discount.
        If line Is Nothing OrElse line.Rate <= 0D Then
            Return 0D
        End If

        Dim minimumSellingPrice As Decimal = line.PurchasePrice * (1D + (minimumMarginPercent / 100D))
        Dim maxDiscountAmount As Decimal = Math.Max(line.Rate - minimumSellingPrice, 0D)
        Dim maxDiscountPercent As Decimal = If(line.Rate <= 0D, 0D, (maxDiscountAmount / line.Rate) * 100D)
        Dim remainingDiscountPercent As Decimal = Math.Max(maxDiscountPercent - line.DefaultDiscountPercent, 0D)
        ' The user's own limit applies only on top of the default discount, and neither part goes
        ' below 0.
        Dim enteredDiscountPercent As Decimal = Math.Max(Math.Min(userMaxDiscountPercent, remainingDiscountPercent), 0D)
        Return Math.Round(line.DefaultDiscountPercent + enteredDiscountPercent, 2)
    End Function

    ''' <summary>
    ''' Draft ids live in hidden fields set by EnsureDraftIdsAndUrl, so they are empty until it has
    ''' run.
    ''' </summary>
    Private Function GetDraftId() As String
        Return hfDraftId.Value
    End Function

    Private Function GetReplacementDraftId() As String
        Return hfReplacementDraftId.Value
    End Function

    ''' <summary>
    ''' Makes sure both drafts exist and that their ids appear in the URL, so refreshing or
    ''' bookmarking the page reopens the same drafts.
    ''' </summary>
    Private Function EnsureDraftIdsAndUrl() As Boolean
        If CurrentUser Is Nothing Then
            Return False
        End If

        ' Hidden fields win over the query string, so after the first request the ids stay fixed
        ' even if the URL changes.
        Dim requestedDraftId As String = If(String.IsNullOrWhiteSpace(hfDraftId.Value), Request.QueryString("draft"), hfDraftId.Value)
        Dim requestedReplacementDraftId As String = If(String.IsNullOrWhiteSpace(hfReplacementDraftId.Value), Request.QueryString("replacementDraft"), hfReplacementDraftId.Value)
        Dim draftId As String = _draftService.GetOrCreateDraft(DraftTxnType, CurrentUser.UserId, requestedDraftId)
        Dim replacementDraftId As String = _draftService.GetOrCreateDraft(ReplacementDraftTxnType, CurrentUser.UserId, requestedReplacementDraftId)
        hfDraftId.Value = draftId
        hfReplacementDraftId.Value = replacementDraftId

        ' A first request missing either id is redirected to the same page with both ids added;
        ' returning False makes Page_Load stop.
        If Not IsPostBack AndAlso
           (String.IsNullOrWhiteSpace(Request.QueryString("draft")) OrElse String.IsNullOrWhiteSpace(Request.QueryString("replacementDraft"))) Then
            Response.Redirect(BuildDraftUrl(draftId, replacementDraftId), False)
            Context.ApplicationInstance.CompleteRequest()
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Builds the page URL with both draft ids first and every other existing query value appended,
    ''' so "Id=12&amp;status=created" is kept after the two draft values.
    ''' </summary>
    Private Function BuildDraftUrl(ByVal draftId As String, ByVal replacementDraftId As String) As String
        Dim parts As List(Of String) = Request.QueryString.AllKeys.Where(Function(key) Not String.IsNullOrWhiteSpace(key) AndAlso
                                                                                      Not String.Equals(key, "draft", StringComparison.OrdinalIgnoreCase) AndAlso
                                                                                      Not String.Equals(key, "replacementDraft", StringComparison.OrdinalIgnoreCase)).ToList()
        Dim urlBuilder As New StringBuilder(VirtualPathUtility.ToAbsolute("~/SalesReturnEntry.aspx"))
        urlBuilder.Append("?draft=").Append(HttpUtility.UrlEncode(draftId))
        urlBuilder.Append("&replacementDraft=").Append(HttpUtility.UrlEncode(replacementDraftId))
        For Each key In parts
            urlBuilder.Append("&").Append(HttpUtility.UrlEncode(key)).Append("=").Append(HttpUtility.UrlEncode(Request.QueryString(key)))
        Next
        Return urlBuilder.ToString()
    End Function

    ''' <summary>
    ''' Records a draft event with item counts before and after, plus extra text.
    ''' </summary>
    Private Sub LogDraftEvent(ByVal txnType As String, ByVal draftId As String, ByVal eventName As String, ByVal itemCountBefore As Integer, ByVal itemCountAfter As Integer, ByVal extraInfo As String)
        ' Nothing is logged without a user or a draft id.
        If CurrentUser Is Nothing OrElse String.IsNullOrWhiteSpace(draftId) Then
            Return
        End If

        Try
            ' The control that caused the postback is appended, for example "RowIndex=2 | Target="
            ' followed by that control's name.
            Dim eventTarget As String = Convert.ToString(Request("__EVENTTARGET"), CultureInfo.InvariantCulture)
            Dim logInfo As String = extraInfo
            If Not String.IsNullOrWhiteSpace(eventTarget) Then
                logInfo &= If(String.IsNullOrWhiteSpace(logInfo), String.Empty, " | ") & "Target=" & eventTarget
            End If

            ' Any exception while logging is swallowed so a logging failure does not stop the page
            ' action.
            _draftService.LogDraftEvent(
                draftId,
                txnType,
                CurrentUser.UserId,
                eventName,
                itemCountBefore,
                itemCountAfter,
                logInfo,
                "SalesReturnEntry.aspx",
                Session.SessionID,
                IsPostBack
            )
        Catch
        End Try
    End Sub

End Class
