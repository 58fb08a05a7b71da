' Implements the page for entering, editing and soft-deleting an inventory transfer from the
' user's current branch to a chosen destination branch. Transfer lines live in a server-side draft
' whose id travels in the URL and a hidden field. Each line-editing handler loads the draft,
' changes it, saves it back and rebinds the grid, and OnPreRender rebinds once more from the
' stored draft. The destination branch is kept in ViewState, a hidden field and posted form values
' so the dropdown choice survives postbacks and rebinding. Saving hands header and lines to the
' transfer service, finalizes and clears the draft, then redirects with a status flag that the
' next load turns into a message.
Imports System.Globalization
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class InventoryTransferEntry
    Inherits AuthenticatedPage

    Protected WithEvents hfDraftId As HiddenField
    Protected WithEvents lblMessage As Label
    Protected WithEvents hidTransferId As HiddenField
    Protected WithEvents hidSelectedToBranch As HiddenField
    Protected WithEvents txtBarcodeEntry As TextBox
    Protected WithEvents btnSearchProducts As Button
    Protected WithEvents txtProductSearch As TextBox
    Protected WithEvents gvSearchProducts As GridView
    Protected WithEvents gvTransferLines As GridView
    Protected WithEvents litHeading As Literal
    Protected WithEvents lblCreatedAudit As Label
    Protected WithEvents lblModifiedAudit As Label
    Protected WithEvents pnlAudit As Panel
    Protected WithEvents lblFromBranch As Label
    Protected WithEvents ddlToBranch As DropDownList
    Protected WithEvents txtTransferDate As TextBox
    Protected WithEvents txtRemarks As TextBox
    Protected WithEvents lblQtyTotal As Label
    Protected WithEvents lblGrandTotal As Label
    Protected WithEvents btnSaveTransfer As Button
    Protected WithEvents btnClearTransfer As Button
    Protected WithEvents txtDeleteReason As TextBox
    Protected WithEvents btnDeleteTransfer As Button
    Protected WithEvents pnlDeleteTransfer As Panel

    ''' <summary>
    ''' Passed as the transaction type to the draft service whenever a draft is created, saved,
    ''' finalized or logged.
    ''' </summary>
    Private Const DraftTxnType As String = "INVENTORY_TRANSFER"

    Private ReadOnly _service As New InventoryTransferService()
    Private ReadOnly _currentUserService As New CurrentUserService()
    Private ReadOnly _branchSettingsService As New BranchSettingsService()
    Private ReadOnly _draftService As New TransactionDraftService()

    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

    ''' <summary>
    ''' Overrides the base page's required permissions with the single view key.
    ''' </summary>
    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return New String() {"INVENTORY_TRANSFER_VIEW"}
        End Get
    End Property

    ''' <summary>
    ''' Reads ViewState first and then the hidden field, falling back to "0", the value of the
    ''' "Select branch" placeholder. The setter writes both stores, so either can recover the value
    ''' later; setting an empty string stores "0".
    ''' </summary>
    Private Property PersistedSelectedToBranch As String
        Get
            Dim value As String = TryCast(ViewState("InventoryTransferSelectedToBranch"), String)

            If String.IsNullOrWhiteSpace(value) Then
                value = hidSelectedToBranch.Value
            End If

            Return If(String.IsNullOrWhiteSpace(value), "0", value)
        End Get
        Set(value As String)
            Dim normalizedValue = If(String.IsNullOrWhiteSpace(value), "0", value)
            ViewState("InventoryTransferSelectedToBranch") = normalizedValue
            hidSelectedToBranch.Value = normalizedValue
        End Set
    End Property

    ''' <summary>
    ''' A missing or non-numeric Id query value yields 0, which every caller treats as new-transfer
    ''' mode.
    ''' </summary>
    Private ReadOnly Property EditTransferId As Integer
        Get
            Dim id As Integer
            Integer.TryParse(Request.QueryString("Id"), id)
            Return id
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Title = If(EditTransferId > 0, "Edit Inventory Transfer", "Inventory Transfer")
        ' Disables caching and backdates expiry so the browser fetches the page again instead of
        ' showing a stored copy.
        Response.Cache.SetCacheability(HttpCacheability.NoCache)
        Response.Cache.SetNoStore()
        Response.Cache.SetExpires(DateTime.UtcNow.AddMinutes(-1))

        ' A False result means there is no user, or a redirect adding the draft parameter has been
        ' issued; the rest of the load is skipped either way.
        If Not EnsureDraftIdAndUrl() Then
            Return
        End If

        LogDraftEvent("Page_Load_Start", GetDraftLines().Count, GetDraftLines().Count, "IsPostBack=" & IsPostBack.ToString())
        If Page.Form IsNot Nothing Then
            ' Every submit runs the client-side sync function first, and its return value decides
            ' whether the form posts.
            Page.Form.Attributes("onsubmit") = "return syncTransferBranchSelection();"
        End If

        ' On postback the posted branch is captured before any control event handler runs; the
        ' list is only built on the first load, and ViewState keeps it afterwards.
        If IsPostBack Then
            PersistedSelectedToBranch = ResolveSelectedBranchValue()
        Else
            BindBranches()
        End If

        If Not IsPostBack Then
            ClearSearchResults()
            ' ClearForm sets the transfer id to "0", so the edit id must be written after it.
            ClearForm()
            hidTransferId.Value = EditTransferId.ToString(CultureInfo.InvariantCulture)

            If EditTransferId > 0 Then
                LoadTransferForEdit()
            Else
                BindDraft()
            End If

            txtBarcodeEntry.Focus()
            ShowStatusMessage()
        End If
    End Sub

    Protected Overrides Sub OnPreRender(e As EventArgs)
        ' Runs after all event handlers, so the grid and totals always show the draft as last
        ' saved during this request. The branch is then reselected on the server and again by a
        ' startup script on the client.
        Dim draftLines = GetDraftLines()
        gvTransferLines.DataSource = draftLines
        gvTransferLines.DataBind()
        UpdateTotals(draftLines)
        RestoreSelectedBranchSelection()
        PersistedSelectedToBranch = ResolveSelectedBranchValue()
        ClientScript.RegisterStartupScript(Me.GetType(), "inventoryTransferRestoreBranch", "restoreTransferBranchSelection();", True)

        MyBase.OnPreRender(e)
    End Sub

    ''' <summary>
    ''' An unknown barcode clears the box and reports an error. A match is added to the draft, and
    ''' both the barcode and the search inputs are reset.
    ''' </summary>
    Protected Sub txtBarcodeEntry_TextChanged(sender As Object, e As EventArgs) Handles txtBarcodeEntry.TextChanged
        CaptureSelectedBranch()

        Dim product = _service.FindProductByBarcode(_currentUserService.GetCurrentUser(), txtBarcodeEntry.Text)
        If product Is Nothing Then
            ShowMessage("Barcode was not found.", True)
            txtBarcodeEntry.Text = String.Empty
            Return
        End If

        AddProductToDraft(product)
        txtBarcodeEntry.Text = String.Empty
        txtProductSearch.Text = String.Empty
        ClearSearchResults()
    End Sub

    Protected Sub btnSearchProducts_Click(sender As Object, e As EventArgs) Handles btnSearchProducts.Click
        CaptureSelectedBranch()

        gvSearchProducts.DataSource = _service.SearchProducts(_currentUserService.GetCurrentUser(), txtProductSearch.Text)
        gvSearchProducts.DataBind()
        RestoreSelectedBranchSelection()
    End Sub

    ''' <summary>
    ''' CommandArgument carries the row index, which is checked against DataKeys before use. The
    ''' product is fetched again by its key rather than taken from the grid row.
    ''' </summary>
    Protected Sub gvSearchProducts_RowCommand(sender As Object, e As GridViewCommandEventArgs) Handles gvSearchProducts.RowCommand
        CaptureSelectedBranch()

        If Not String.Equals(e.CommandName, "AddProduct", StringComparison.OrdinalIgnoreCase) Then
            Return
        End If

        Dim rowIndex As Integer
        If Not Integer.TryParse(Convert.ToString(e.CommandArgument, CultureInfo.InvariantCulture), rowIndex) OrElse rowIndex < 0 OrElse rowIndex >= gvSearchProducts.DataKeys.Count Then
            Return
        End If

        Dim productId = Convert.ToInt32(gvSearchProducts.DataKeys(rowIndex).Value, CultureInfo.InvariantCulture)
        Dim product = _service.GetProduct(_currentUserService.GetCurrentUser(), productId)
        If product Is Nothing Then
            ShowMessage("Selected product was not found.", True)
            Return
        End If

        AddProductToDraft(product)
    End Sub

    Protected Sub gvSearchProducts_RowDataBound(sender As Object, e As GridViewRowEventArgs) Handles gvSearchProducts.RowDataBound
        If e.Row.RowType <> DataControlRowType.DataRow Then
            Return
        End If

        Dim btnAddProduct = TryCast(e.Row.FindControl("btnAddProduct"), LinkButton)
        If btnAddProduct Is Nothing Then
            Return
        End If

        e.Row.CssClass = (e.Row.CssClass & " clickable-grid-row").Trim()
        ' Makes the whole row act as the Add button. The script walks up from the clicked element
        ' to the row, and returns early when it meets an input, button, select, textarea, link or
        ' SVG element, so those keep their own behaviour.
        e.Row.Attributes("onclick") = "var t=event?event.target:null;while(t&&t!==this){var n=t.tagName?t.tagName.toUpperCase():'';if(n==='INPUT'||n==='BUTTON'||n==='SELECT'||n==='TEXTAREA'||n==='A'||n==='SVG'||n==='PATH'){return;}t=t.parentNode;}document.getElementById('" & btnAddProduct.ClientID & "').click();"
        e.Row.Attributes("title") = "Add transfer item"
        e.Row.Style("cursor") = "pointer"
    End Sub

    Protected Sub gvTransferLines_RowDeleting(sender As Object, e As GridViewDeleteEventArgs) Handles gvTransferLines.RowDeleting
        CaptureSelectedBranch()

        ' The grid is bound to the draft list in the same order, so the row index is also the
        ' draft line index. An index outside the list is ignored.
        Dim lines = GetDraftLines()
        If e.RowIndex < 0 OrElse e.RowIndex >= lines.Count Then
            Return
        End If

        Dim beforeCount = lines.Count
        lines.RemoveAt(e.RowIndex)
        SaveDraftLines(lines)
        BindDraft()
        LogDraftEvent("RemoveItem", beforeCount, lines.Count, "RowIndex=" & e.RowIndex.ToString(CultureInfo.InvariantCulture))
    End Sub

    ''' <summary>
    ''' Reads the edited quantities from the grid into the draft and refreshes the totals.
    ''' </summary>
    Protected Sub LineChanged(sender As Object, e As EventArgs)
        CaptureSelectedBranch()
        RecalculateDraftTotals()
    End Sub

    Protected Sub btnSaveTransfer_Click(sender As Object, e As EventArgs) Handles btnSaveTransfer.Click
        ' Grid quantities are stored in the draft before the save is attempted, so edits survive a
        ' failed save.
        Dim lines = ReadLinesFromGrid()
        SaveDraftLines(lines)

        Dim transferId As Integer
        Dim errorMessage As String = Nothing

        Dim toBranchId = ParseInteger(ResolveSelectedBranchValue())
        PersistedSelectedToBranch = toBranchId.ToString(CultureInfo.InvariantCulture)
        RestoreSelectedBranchSelection()

        ' SaveTransfer returns False with an error message on failure; the message is shown and
        ' the draft grid is rebound.
        If Not _service.SaveTransfer(_currentUserService.GetCurrentUser(), ParseInteger(hidTransferId.Value), ParseDate(txtTransferDate.Text), toBranchId, txtRemarks.Text, lines, transferId, errorMessage) Then
            ShowMessage(errorMessage, True)
            BindDraft()
            Return
        End If

        _draftService.FinalizeDraftIntoTransaction(GetDraftId(), DraftTxnType, CurrentUser.UserId, Nothing, Nothing)
        LogDraftEvent("SaveTransaction", lines.Count, 0, "SavedTransferId=" & transferId.ToString(CultureInfo.InvariantCulture))
        ClearDraftLines()

        ' The status depends on the id held before the save: "0" with a new id of 57 gives
        ' ?Id=57&status=created. That URL has no draft parameter, so the next load redirects again
        ' and adds one. Passing False to Redirect and calling CompleteRequest ends the request
        ' without a thread abort.
        Response.Redirect("~/InventoryTransferEntry.aspx?Id=" & transferId.ToString(CultureInfo.InvariantCulture) & "&status=" & If(ParseInteger(hidTransferId.Value) > 0, "updated", "created"), False)
        Context.ApplicationInstance.CompleteRequest()
    End Sub

    Protected Sub btnClearTransfer_Click(sender As Object, e As EventArgs) Handles btnClearTransfer.Click
        ' Empties the draft and resets the header fields. A loaded transfer id is also reset to
        ' "0".
        LogDraftEvent("CancelTransaction", GetDraftLines().Count, 0, "Clear draft requested")
        ClearDraftLines()
        ClearForm()
        BindDraft()
    End Sub

    Protected Sub btnDeleteTransfer_Click(sender As Object, e As EventArgs) Handles btnDeleteTransfer.Click
        Dim errorMessage As String = Nothing
        ' The reason text and the current transfer id are passed to the service. On success the
        ' user is sent to the transfer list.
        If Not _service.SoftDeleteTransfer(_currentUserService.GetCurrentUser(), ParseInteger(hidTransferId.Value), txtDeleteReason.Text, errorMessage) Then
            ShowMessage(errorMessage, True)
            Return
        End If

        Response.Redirect("~/InventoryTransfers.aspx", False)
        Context.ApplicationInstance.CompleteRequest()
    End Sub

    ''' <summary>
    ''' Starts with the "0" placeholder and adds the user's destination branches. The previous
    ''' choice is reselected if it is still offered. Storing SelectedValue afterwards turns a
    ''' vanished choice into "0", because the first item is then selected.
    ''' </summary>
    Private Sub BindBranches()
        Dim user = _currentUserService.GetCurrentUser()
        lblFromBranch.Text = If(user Is Nothing, String.Empty, user.CurrentBranchName)

        Dim selectedToBranch = PersistedSelectedToBranch
        ddlToBranch.Items.Clear()
        ddlToBranch.Items.Add(New ListItem("Select branch", "0"))
        For Each branch In _service.GetDestinationBranches(user)
            ddlToBranch.Items.Add(New ListItem(branch.Name, branch.Id.ToString(CultureInfo.InvariantCulture)))
        Next

        Dim selectedToBranchItem = ddlToBranch.Items.FindByValue(selectedToBranch)
        If selectedToBranchItem IsNot Nothing Then
            ddlToBranch.ClearSelection()
            selectedToBranchItem.Selected = True
        End If
        PersistedSelectedToBranch = ddlToBranch.SelectedValue
    End Sub

    ''' <summary>
    ''' Looks in this order: posted dropdown value, posted hidden field, the hidden field's current
    ''' value, ViewState, the dropdown's selection, and finally "0". The result is never blank.
    ''' </summary>
    Private Function ResolveSelectedBranchValue() As String
        Dim value = Request.Form(ddlToBranch.UniqueID)

        If String.IsNullOrWhiteSpace(value) Then
            value = Request.Form(hidSelectedToBranch.UniqueID)
        End If

        If String.IsNullOrWhiteSpace(value) Then
            value = hidSelectedToBranch.Value
        End If

        If String.IsNullOrWhiteSpace(value) Then
            value = TryCast(ViewState("InventoryTransferSelectedToBranch"), String)
        End If

        If String.IsNullOrWhiteSpace(value) Then
            value = ddlToBranch.SelectedValue
        End If

        Return If(String.IsNullOrWhiteSpace(value), "0", value)
    End Function

    ''' <summary>
    ''' If the transfer is not found, the form stays cleared and only an error is shown. Otherwise
    ''' the stored lines replace the draft contents. The delete panel is shown only when the
    ''' settings service reports an administrator.
    ''' </summary>
    Private Sub LoadTransferForEdit()
        Dim header = _service.GetTransferById(_currentUserService.GetCurrentUser(), EditTransferId)
        If header Is Nothing Then
            ShowMessage("Inventory transfer was not found.", True)
            Return
        End If

        hidTransferId.Value = header.TransferId.ToString(CultureInfo.InvariantCulture)
        litHeading.Text = "Edit inventory transfer"
        txtTransferDate.Text = header.TransferDate.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        ' The saved destination is selected only if the current user's branch list still contains
        ' it.
        If ddlToBranch.Items.FindByValue(header.ToBranchId.ToString(CultureInfo.InvariantCulture)) IsNot Nothing Then
            ddlToBranch.SelectedValue = header.ToBranchId.ToString(CultureInfo.InvariantCulture)
        End If
        PersistedSelectedToBranch = ddlToBranch.SelectedValue
        txtRemarks.Text = header.Remarks
        SaveDraftLines(header.Lines)

        pnlAudit.Visible = True
        lblCreatedAudit.Text = BuildAuditText(header.LoginName, header.EntryTime, header.LoginId)
        lblModifiedAudit.Text = BuildAuditText(header.ModifiedByName, header.ModifiedTime, header.ModifiedByLoginId)
        pnlDeleteTransfer.Visible = _branchSettingsService.IsAdministrator(CurrentUser)

        BindDraft()
    End Sub

    Private Sub BindDraft()
        Dim lines = GetDraftLines()
        gvTransferLines.DataSource = lines
        gvTransferLines.DataBind()
        UpdateTotals(lines)
    End Sub

    Private Sub UpdateTotals(lines As List(Of InventoryTransferLineRecord))
        ' Formats with invariant "N2", so a sum of 1234.5 displays as "1,234.50".
        lblQtyTotal.Text = lines.Sum(Function(item) item.Qty).ToString("N2", CultureInfo.InvariantCulture)
        lblGrandTotal.Text = lines.Sum(Function(item) item.Amount).ToString("N2", CultureInfo.InvariantCulture)
    End Sub

    Private Function GetDraftLines() As List(Of InventoryTransferLineRecord)
        Return _draftService.LoadDraftItems(Of InventoryTransferLineRecord)(GetDraftId())
    End Function

    Private Sub SaveDraftLines(lines As List(Of InventoryTransferLineRecord))
        _draftService.SaveDraftItems(GetDraftId(), DraftTxnType, CurrentUser.UserId, If(lines, New List(Of InventoryTransferLineRecord)()))
    End Sub

    Private Sub ClearDraftLines()
        _draftService.ClearDraft(GetDraftId())
    End Sub

    ''' <summary>
    ''' Pairs grid row i with draft line i and stops at whichever list is shorter. Only Qty is taken
    ''' from the grid; other line fields keep their draft values. Negative or unparseable quantities
    ''' become 0.
    ''' </summary>
    Private Function ReadLinesFromGrid() As List(Of InventoryTransferLineRecord)
        Dim lines = GetDraftLines()
        For i = 0 To gvTransferLines.Rows.Count - 1
            If i >= lines.Count Then
                Exit For
            End If

            Dim row = gvTransferLines.Rows(i)
            lines(i).Qty = Math.Max(ParseDecimal(DirectCast(row.FindControl("txtLineQty"), TextBox).Text), 0D)
        Next

        Return lines
    End Function

    ''' <summary>
    ''' The service changes the loaded list in place. The list is then saved, rebound and logged
    ''' with its before and after counts.
    ''' </summary>
    Private Sub AddProductToDraft(product As SalesProductRecord)
        Dim lines = GetDraftLines()
        Dim beforeCount = lines.Count
        _service.AddOrIncrementLine(lines, product)
        SaveDraftLines(lines)
        BindDraft()
        LogDraftEvent("AddItem", beforeCount, lines.Count, "ProductId=" & product.ProductId.ToString(CultureInfo.InvariantCulture))
        ShowMessage("Product added to transfer.", False)
    End Sub

    ''' <summary>
    ''' Invariant parsing with NumberStyles.Any is tried first, so the current culture is used only
    ''' when that fails. If both fail, the result is 0.
    ''' </summary>
    Private Function ParseDecimal(value As String) As Decimal
        Dim parsedValue As Decimal
        If Decimal.TryParse(value, NumberStyles.Any, CultureInfo.InvariantCulture, parsedValue) Then
            Return parsedValue
        End If

        Decimal.TryParse(value, NumberStyles.Any, CultureInfo.CurrentCulture, parsedValue)
        Return parsedValue
    End Function

    ''' <summary>
    ''' Returns 0 for blank or non-numeric input, which callers read as "no transfer" or "no
    ''' branch".
    ''' </summary>
    Private Function ParseInteger(value As String) As Integer
        Dim id As Integer
        Integer.TryParse(value, id)
        Return id
    End Function

    ''' <summary>
    ''' Parses with the current culture and drops the time part. Blank or invalid text gives today's
    ''' date.
    ''' </summary>
    Private Function ParseDate(value As String) As Date
        Dim dateValue As Date
        If Date.TryParse(value, dateValue) Then
            Return dateValue.Date
        End If

        Return Date.Today
    End Function

    Private Sub RecalculateDraftTotals()
        ' The before count comes from the stored draft, ahead of the grid read and save.
        Dim beforeCount = GetDraftLines().Count
        Dim lines = ReadLinesFromGrid()
        SaveDraftLines(lines)
        gvTransferLines.DataSource = lines
        gvTransferLines.DataBind()
        UpdateTotals(lines)
        LogDraftEvent("QtyUpdate", beforeCount, lines.Count, "Recalculate totals")
    End Sub

    Private Sub ClearSearchResults()
        gvSearchProducts.DataSource = Nothing
        gvSearchProducts.DataBind()
    End Sub

    ''' <summary>
    ''' Resets only the header inputs and panels; the draft lines are left untouched.
    ''' </summary>
    Private Sub ClearForm()
        hidTransferId.Value = "0"
        txtTransferDate.Text = DateTime.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        txtRemarks.Text = String.Empty
        txtDeleteReason.Text = String.Empty
        txtBarcodeEntry.Text = String.Empty
        txtProductSearch.Text = String.Empty
        If ddlToBranch.Items.Count > 0 Then
            ddlToBranch.SelectedIndex = 0
        End If
        PersistedSelectedToBranch = "0"
        lblQtyTotal.Text = "0.00"
        pnlAudit.Visible = False
        pnlDeleteTransfer.Visible = False
    End Sub

    ''' <summary>
    ''' A stored value missing from the list leaves the current selection and the hidden field
    ''' unchanged.
    ''' </summary>
    Private Sub RestoreSelectedBranchSelection()
        Dim selectedValue = PersistedSelectedToBranch
        Dim listItem = ddlToBranch.Items.FindByValue(selectedValue)
        If listItem Is Nothing Then
            Return
        End If

        ddlToBranch.ClearSelection()
        listItem.Selected = True
        hidSelectedToBranch.Value = selectedValue
    End Sub

    ''' <summary>
    ''' Called first by each line-editing handler, so the chosen branch is reapplied after the grid
    ''' has been rebound.
    ''' </summary>
    Private Sub CaptureSelectedBranch()
        Dim selectedValue = ResolveSelectedBranchValue()
        If String.IsNullOrWhiteSpace(selectedValue) Then
            Return
        End If

        PersistedSelectedToBranch = selectedValue
        RestoreSelectedBranchSelection()
    End Sub

    Private Sub ShowMessage(message As String, isError As Boolean)
        lblMessage.Text = message
        ' A blank message falls back to the neutral CSS class.
        lblMessage.CssClass = If(String.IsNullOrWhiteSpace(message), "status-message", If(isError, "status-message status-error", "status-message status-success"))
    End Sub

    ''' <summary>
    ''' Returns "Not available" only when name, id and time are all missing. A blank name with id 12
    ''' gives "Login #12". A time, if present, is appended after " on " in invariant month/day/year
    ''' 12-hour format.
    ''' </summary>
    Private Function BuildAuditText(loginName As String, auditTime As Nullable(Of DateTime), loginId As Integer) As String
        If String.IsNullOrWhiteSpace(loginName) AndAlso loginId <= 0 AndAlso Not auditTime.HasValue Then
            Return "Not available"
        End If

        Dim actor = If(String.IsNullOrWhiteSpace(loginName), "Login #" & loginId.ToString(CultureInfo.InvariantCulture), loginName)
        If auditTime.HasValue Then
            Return actor & " on " & auditTime.Value.ToString("MM/dd/yyyy hh:mm tt", CultureInfo.InvariantCulture)
        End If

        Return actor
    End Function

    Private Sub ShowStatusMessage()
        Dim status As String = Request.QueryString("status")
        ' A status flag with no loaded transfer id shows no message.
        Dim transferId = ParseInteger(hidTransferId.Value)
        If String.Equals(status, "created", StringComparison.OrdinalIgnoreCase) AndAlso transferId > 0 Then
            ShowMessage("Inventory transfer saved successfully. Transfer #" & transferId.ToString(CultureInfo.InvariantCulture), False)
        ElseIf String.Equals(status, "updated", StringComparison.OrdinalIgnoreCase) AndAlso transferId > 0 Then
            ShowMessage("Inventory transfer updated successfully. Transfer #" & transferId.ToString(CultureInfo.InvariantCulture), False)
        End If
    End Sub

    ''' <summary>
    ''' The hidden field is filled by EnsureDraftIdAndUrl before any other draft call in the
    ''' request.
    ''' </summary>
    Private Function GetDraftId() As String
        Return hfDraftId.Value
    End Function

    Private Function EnsureDraftIdAndUrl() As Boolean
        If CurrentUser Is Nothing Then
            Return False
        End If

        ' On postback the hidden field is used in preference to the query string. The service
        ' returns the id that is actually in use, which is written back.
        Dim incomingDraftId = If(Not String.IsNullOrWhiteSpace(hfDraftId.Value), hfDraftId.Value, Request.QueryString("draft"))
        Dim draftId = _draftService.GetOrCreateDraft(DraftTxnType, CurrentUser.UserId, incomingDraftId)
        hfDraftId.Value = draftId

        ' On a first GET with no draft parameter, the page redirects to itself with one, and
        ' returning False stops the caller.
        If Not IsPostBack AndAlso String.IsNullOrWhiteSpace(Request.QueryString("draft")) Then
            Response.Redirect(BuildDraftUrl(draftId), False)
            Context.ApplicationInstance.CompleteRequest()
            Return False
        End If

        Return True
    End Function

    Private Function BuildDraftUrl(draftId As String) As String
        ' Puts the draft first and copies every other non-blank key URL-encoded; for example,
        ' ?Id=57&status=created becomes ?draft=…&Id=57&status=created.
        Dim passthroughKeys = Request.QueryString.AllKeys.Where(Function(key) Not String.IsNullOrWhiteSpace(key) AndAlso Not String.Equals(key, "draft", StringComparison.OrdinalIgnoreCase)).ToList()
        Dim urlBuilder As New Text.StringBuilder(VirtualPathUtility.ToAbsolute("~/InventoryTransferEntry.aspx"))
        urlBuilder.Append("?draft=").Append(HttpUtility.UrlEncode(draftId))
        For Each key In passthroughKeys
            urlBuilder.Append("&").Append(HttpUtility.UrlEncode(key)).Append("=").Append(HttpUtility.UrlEncode(Request.QueryString(key)))
        Next
        Return urlBuilder.ToString()
    End Function

    Private Sub LogDraftEvent(eventName As String, itemCountBefore As Integer, itemCountAfter As Integer, extraInfo As String)
        ' Logging is skipped when there is no user or no draft id yet.
        If CurrentUser Is Nothing OrElse String.IsNullOrWhiteSpace(GetDraftId()) Then
            Return
        End If

        Try
            ' Appends the posted event target, if there is one, so the log shows which control
            ' caused the postback.
            Dim eventTarget = Convert.ToString(Request("__EVENTTARGET"), CultureInfo.InvariantCulture)
            Dim infoText = extraInfo
            If Not String.IsNullOrWhiteSpace(eventTarget) Then
                infoText = infoText & If(String.IsNullOrWhiteSpace(infoText), String.Empty, " | ") & "Target=" & eventTarget
            End If

            ' Any exception from logging is caught and ignored, so a logging failure never
            ' interrupts the page.
            _draftService.LogDraftEvent(GetDraftId(), DraftTxnType, CurrentUser.UserId, eventName, itemCountBefore, itemCountAfter, infoText, "InventoryTransferEntry.aspx", Session.SessionID, IsPostBack)
        Catch
        End Try
    End Sub

End Class
