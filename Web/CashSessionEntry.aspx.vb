' Lets a user open, edit, fund with deposits and close a cash session, with each action going
' through CashSessionService. On a first GET the lookup lists are bound, ClearForm resets the form
' to the new-session state, and LoadSession fills it when the query string carries a positive Id.
' The session id is carried across postbacks in a hidden field. Each successful button handler
' redirects back to this page with Id and status in the query string, so the page rebuilds from
' stored data and a browser refresh repeats a GET rather than the post.
Imports System
Imports System.Globalization
Imports System.Web
Imports System.Web.UI.WebControls

Public Class CashSessionEntryPage
    Inherits AuthenticatedPage

    Protected WithEvents hidSessionId As HiddenField
    Protected WithEvents litHeading As Literal
    Protected WithEvents litSubheading As Literal
    Protected WithEvents lnkBackToList As HyperLink
    Protected WithEvents lblMessage As Label
    Protected WithEvents lblAssignedUserAudit As Label
    Protected WithEvents lblOpenedAudit As Label
    Protected WithEvents lblModifiedAudit As Label
    Protected WithEvents lblClosedAudit As Label
    Protected WithEvents lblSessionStatus As Label
    Protected WithEvents pnlAudit As Panel
    Protected WithEvents txtSessionDate As TextBox
    Protected WithEvents ddlCashAccount As DropDownList
    Protected WithEvents ddlAssignedUser As DropDownList
    Protected WithEvents txtOpeningAmount As TextBox
    Protected WithEvents txtOpeningRemarks As TextBox
    Protected WithEvents btnSaveSession As Button
    Protected WithEvents btnClear As Button
    Protected WithEvents lblSummaryOpening As Label
    Protected WithEvents lblSummarySales As Label
    Protected WithEvents lblSummaryReceipts As Label
    Protected WithEvents lblSummaryPayments As Label
    Protected WithEvents lblSummaryDeposits As Label
    Protected WithEvents lblSummaryExpected As Label
    Protected WithEvents lblSummaryActual As Label
    Protected WithEvents lblSummaryDifference As Label
    Protected WithEvents pnlSummary As Panel
    Protected WithEvents txtDepositDate As TextBox
    Protected WithEvents ddlDepositToCategory As DropDownList
    Protected WithEvents ddlDepositToAccount As DropDownList
    Protected WithEvents txtDepositAmount As TextBox
    Protected WithEvents txtDepositRemarks As TextBox
    Protected WithEvents btnAddDeposit As Button
    Protected WithEvents gvDeposits As GridView
    Protected WithEvents pnlDeposits As Panel
    Protected WithEvents lblExpectedClosingDisplay As Label
    Protected WithEvents txtActualClosingAmount As TextBox
    Protected WithEvents txtClosingRemarks As TextBox
    Protected WithEvents btnCloseSession As Button
    Protected WithEvents pnlClosing As Panel

    ''' <summary>
    ''' Both services are created per page instance, and every call below fetches the current user
    ''' again instead of caching it in a field.
    ''' </summary>
    Private ReadOnly _service As New CashSessionService()
    Private ReadOnly _currentUserService As New CurrentUserService()

    ''' <summary>
    ''' Only the view permission is needed to reach the page; rights to edit, deposit or close are
    ''' decided later by CanManageSessions and CanAddDeposits.
    ''' </summary>
    Protected Overrides ReadOnly Property RequiredPermissionKeys() As IEnumerable(Of String)
        Get
            Return New String() {"CASH_SESSION_VIEW"}
        End Get
    End Property

    ''' <summary>
    ''' TryParse leaves 0 when Id is missing or not an integer, so a value such as "abc" is treated
    ''' as no session and the page shows the new-session form.
    ''' </summary>
    Private ReadOnly Property RequestedSessionId() As Integer
        Get
            Dim value As Integer
            Integer.TryParse(Request.QueryString("Id"), value)
            Return value
        End Get
    End Property

    ''' <summary>
    ''' Postback handlers read the id from this hidden field, not the query string. The setter
    ''' writes invariant digits so the getter parses them back, and an empty or non-numeric value
    ''' reads as 0, meaning a new session.
    ''' </summary>
    Private Property CurrentSessionId() As Integer
        Get
            Dim value As Integer
            Integer.TryParse(hidSessionId.Value, value)
            Return value
        End Get
        Set(ByVal value As Integer)
            hidSessionId.Value = value.ToString(CultureInfo.InvariantCulture)
        End Set
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Me.Title = "Cash Session"
        ' These headers tell the browser and proxies not to reuse a stored copy, so amounts are
        ' fetched fresh on every visit.
        Response.Cache.SetCacheability(HttpCacheability.NoCache)
        Response.Cache.SetNoStore()
        Response.Cache.SetExpires(DateTime.UtcNow.AddMinutes(-1))

        ' Only runs on the first request; on postbacks the lists and fields come from view state.
        ' The order matters: lists must be bound before ClearForm selects index 0 and before
        ' LoadSession selects saved values by id.
        If Not IsPostBack Then
            BindCashAccounts()
            BindAssignableUsers()
            BindDepositCategories()
            ClearForm()

            ' ClearForm has just set the id to 0; it is replaced here only if the query string has
            ' one.
            CurrentSessionId = RequestedSessionId
            If CurrentSessionId > 0 Then
                LoadSession()
            End If

            ' Runs after LoadSession, so a recognised status code replaces any message LoadSession
            ' set.
            ShowStatusMessage()
        End If
    End Sub

    ''' <summary>
    ''' Changing the category discards the chosen account and reloads the account list for the new
    ''' category, with the placeholder selected.
    ''' </summary>
    Protected Sub ddlDepositToCategory_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ddlDepositToCategory.SelectedIndexChanged
        BindDepositTargets()
    End Sub

    ''' <summary>
    ''' Unparsable fields become 0 or today's date, and the placeholder lists give 0; the service
    ''' decides whether such values are acceptable. A SessionId of 0 asks the service to create a
    ''' session, and the resulting id comes back through savedSessionId.
    ''' </summary>
    Protected Sub btnSaveSession_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSaveSession.Click
        Dim savedSessionId As Integer = 0
        Dim message As String = Nothing
        Dim cashSession As New CashSessionRecord()
        cashSession.SessionId = CurrentSessionId
        cashSession.SessionDate = ParseDate(txtSessionDate.Text, Date.Today)
        cashSession.CashAccountId = ParseInteger(ddlCashAccount.SelectedValue)
        cashSession.AssignedLoginId = ParseInteger(ddlAssignedUser.SelectedValue)
        cashSession.OpeningAmount = ParseDecimal(txtOpeningAmount.Text)
        cashSession.OpeningRemarks = txtOpeningRemarks.Text

        If Not _service.SaveSession(_currentUserService.GetCurrentUser(), cashSession, savedSessionId, message) Then
            ShowMessage(message, True)
            Return
        End If

        ' The status is chosen from the id before the save: 0 gives "opened", while an existing id
        ' such as 7 gives "updated".
        Dim statusCode As String = If(CurrentSessionId > 0, "updated", "opened")
        ' Passing False avoids aborting the thread; CompleteRequest then skips the remaining
        ' pipeline events so the redirect is sent without further processing.
        Response.Redirect("~/CashSessionEntry.aspx?Id=" & savedSessionId.ToString(CultureInfo.InvariantCulture) & "&status=" & statusCode, False)
        Context.ApplicationInstance.CompleteRequest()
    End Sub

    ''' <summary>
    ''' The deposit is tied to the session held in the hidden field. The category key is passed as
    ''' the raw dropdown value, and the placeholder account becomes 0.
    ''' </summary>
    Protected Sub btnAddDeposit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAddDeposit.Click
        Dim message As String = Nothing
        Dim deposit As New CashSessionDepositRecord()
        deposit.SessionId = CurrentSessionId
        deposit.DepositDate = ParseDate(txtDepositDate.Text, Date.Today)
        deposit.DepositToCategoryKey = ddlDepositToCategory.SelectedValue
        deposit.DepositToAccountId = ParseInteger(ddlDepositToAccount.SelectedValue)
        deposit.Amount = ParseDecimal(txtDepositAmount.Text)
        deposit.Remarks = txtDepositRemarks.Text

        If Not _service.AddDeposit(_currentUserService.GetCurrentUser(), deposit, message) Then
            ShowMessage(message, True)
            Return
        End If

        Response.Redirect("~/CashSessionEntry.aspx?Id=" & CurrentSessionId.ToString(CultureInfo.InvariantCulture) & "&status=deposit", False)
        Context.ApplicationInstance.CompleteRequest()
    End Sub

    ''' <summary>
    ''' The actual amount goes through ParseDecimal, so a blank box closes the session with 0 unless
    ''' the service rejects it.
    ''' </summary>
    Protected Sub btnCloseSession_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCloseSession.Click
        Dim message As String = Nothing

        If Not _service.CloseSession(_currentUserService.GetCurrentUser(), CurrentSessionId, ParseDecimal(txtActualClosingAmount.Text), txtClosingRemarks.Text, message) Then
            ShowMessage(message, True)
            Return
        End If

        Response.Redirect("~/CashSessionEntry.aspx?Id=" & CurrentSessionId.ToString(CultureInfo.InvariantCulture) & "&status=closed", False)
        Context.ApplicationInstance.CompleteRequest()
    End Sub

    ''' <summary>
    ''' Redirecting to the bare URL makes the next load a non-postback with no Id, which rebuilds an
    ''' empty new-session form.
    ''' </summary>
    Protected Sub btnClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClear.Click
        Response.Redirect("~/CashSessionEntry.aspx", False)
        Context.ApplicationInstance.CompleteRequest()
    End Sub

    ''' <summary>
    ''' Fills the form from stored data and then sets which controls the current user may use. If
    ''' the service returns Nothing, the id is reset to 0, so the form stays in the state ClearForm
    ''' left it and a later save creates a new session.
    ''' </summary>
    Private Sub LoadSession()
        Dim cashSession As CashSessionRecord = _service.GetSession(_currentUserService.GetCurrentUser(), CurrentSessionId)
        If cashSession Is Nothing Then
            CurrentSessionId = 0
            ShowMessage("Cash session was not found.", True)
            Return
        End If

        ' The id from the returned record is kept, which BindDeposits below reads.
        CurrentSessionId = cashSession.SessionId

        litHeading.Text = If(cashSession.IsClosed, "Closed Cash Session", "Cash Session")
        litSubheading.Text = "Managers assign sessions to a specific user, while the assigned user can post deposits during the shift."
        btnSaveSession.Text = "Update Opening Cash"

        ' Written as yyyy-MM-dd so the date box round-trips through ParseDate on the next save.
        txtSessionDate.Text = cashSession.SessionDate.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        ' If the stored account or user is not in the bound options, the dropdown keeps the
        ' placeholder that ClearForm selected.
        SetDropDownValue(ddlCashAccount, cashSession.CashAccountId.ToString(CultureInfo.InvariantCulture))
        SetDropDownValue(ddlAssignedUser, cashSession.AssignedLoginId.ToString(CultureInfo.InvariantCulture))
        txtOpeningAmount.Text = cashSession.OpeningAmount.ToString("0.00", CultureInfo.InvariantCulture)
        txtOpeningRemarks.Text = cashSession.OpeningRemarks

        lblAssignedUserAudit.Text = If(String.IsNullOrWhiteSpace(cashSession.AssignedLoginName), "Not assigned", cashSession.AssignedLoginName)
        lblOpenedAudit.Text = BuildAuditText(cashSession.OpenedByName, cashSession.OpenedTime, cashSession.OpenedByLoginId)
        lblModifiedAudit.Text = BuildAuditText(cashSession.ModifiedByName, cashSession.ModifiedTime, cashSession.ModifiedByLoginId)
        lblClosedAudit.Text = If(cashSession.IsClosed, BuildAuditText(cashSession.ClosedByName, cashSession.ClosedTime, cashSession.ClosedByLoginId), "Still open")
        lblSessionStatus.Text = If(cashSession.IsClosed, "Closed", "Open")

        pnlAudit.Visible = True
        pnlSummary.Visible = True

        lblSummaryOpening.Text = cashSession.OpeningAmount.ToString("N2", CultureInfo.InvariantCulture)
        lblSummarySales.Text = cashSession.SalesAmount.ToString("N2", CultureInfo.InvariantCulture)
        lblSummaryReceipts.Text = cashSession.ReceiptAmount.ToString("N2", CultureInfo.InvariantCulture)
        lblSummaryPayments.Text = cashSession.PaymentVoucherAmount.ToString("N2", CultureInfo.InvariantCulture)
        lblSummaryDeposits.Text = cashSession.DepositAmount.ToString("N2", CultureInfo.InvariantCulture)
        lblSummaryExpected.Text = cashSession.ExpectedClosingAmount.ToString("N2", CultureInfo.InvariantCulture)
        ' A session with no recorded actual amount shows "-" instead of a number.
        lblSummaryActual.Text = If(cashSession.ActualClosingAmount.HasValue, cashSession.ActualClosingAmount.Value.ToString("N2", CultureInfo.InvariantCulture), "-")
        lblSummaryDifference.Text = cashSession.DifferenceAmount.ToString("N2", CultureInfo.InvariantCulture)

        lblExpectedClosingDisplay.Text = cashSession.ExpectedClosingAmount.ToString("N2", CultureInfo.InvariantCulture)
        ' When no actual amount is recorded, the box is pre-filled with the expected amount, so
        ' submitting it unchanged closes at the expected figure.
        txtActualClosingAmount.Text = If(cashSession.ActualClosingAmount.HasValue, cashSession.ActualClosingAmount.Value.ToString("0.00", CultureInfo.InvariantCulture), cashSession.ExpectedClosingAmount.ToString("0.00", CultureInfo.InvariantCulture))
        txtClosingRemarks.Text = cashSession.ClosingRemarks

        ' Managers control the opening fields and closing, while the deposit right is decided per
        ' session by the service. Once a session is closed, every edit control and action button
        ' below is off, whatever the user's rights.
        Dim currentUser As UserIdentity = _currentUserService.GetCurrentUser()
        Dim canManageSessions As Boolean = _service.CanManageSessions(currentUser)
        Dim canAddDeposits As Boolean = _service.CanAddDeposits(currentUser, cashSession)

        pnlDeposits.Visible = (canAddDeposits AndAlso Not cashSession.IsClosed)
        pnlClosing.Visible = (canManageSessions AndAlso Not cashSession.IsClosed)
        btnSaveSession.Visible = (canManageSessions AndAlso Not cashSession.IsClosed)
        btnAddDeposit.Visible = (canAddDeposits AndAlso Not cashSession.IsClosed)
        btnCloseSession.Visible = (canManageSessions AndAlso Not cashSession.IsClosed)
        txtOpeningAmount.Enabled = (canManageSessions AndAlso Not cashSession.IsClosed)
        txtOpeningRemarks.Enabled = (canManageSessions AndAlso Not cashSession.IsClosed)
        txtSessionDate.Enabled = (canManageSessions AndAlso Not cashSession.IsClosed)
        ddlCashAccount.Enabled = (canManageSessions AndAlso Not cashSession.IsClosed)
        ddlAssignedUser.Enabled = (canManageSessions AndAlso Not cashSession.IsClosed)
        txtDepositDate.Enabled = (canAddDeposits AndAlso Not cashSession.IsClosed)
        ddlDepositToCategory.Enabled = (canAddDeposits AndAlso Not cashSession.IsClosed)
        ddlDepositToAccount.Enabled = (canAddDeposits AndAlso Not cashSession.IsClosed)
        txtDepositAmount.Enabled = (canAddDeposits AndAlso Not cashSession.IsClosed)
        txtDepositRemarks.Enabled = (canAddDeposits AndAlso Not cashSession.IsClosed)
        txtActualClosingAmount.Enabled = (canManageSessions AndAlso Not cashSession.IsClosed)
        txtClosingRemarks.Enabled = (canManageSessions AndAlso Not cashSession.IsClosed)

        ' Must follow the CurrentSessionId assignment above, because the grid is loaded for that
        ' id.
        BindDeposits()
    End Sub

    ''' <summary>
    ''' The placeholder has value "0", which ParseInteger turns into 0 when nothing is chosen.
    ''' </summary>
    Private Sub BindCashAccounts()
        ddlCashAccount.Items.Clear()
        ddlCashAccount.Items.Add(New ListItem("Select cash account", "0"))

        For Each item As LookupItemRecord In _service.GetCashAccountOptions(_currentUserService.GetCurrentUser())
            ddlCashAccount.Items.Add(New ListItem(item.Name, item.Id.ToString(CultureInfo.InvariantCulture)))
        Next
    End Sub

    Private Sub BindAssignableUsers()
        ddlAssignedUser.Items.Clear()
        ddlAssignedUser.Items.Add(New ListItem("Select user", "0"))

        For Each item As LookupItemRecord In _service.GetCashierOptions(_currentUserService.GetCurrentUser())
            ddlAssignedUser.Items.Add(New ListItem(item.Name, item.Id.ToString(CultureInfo.InvariantCulture)))
        Next
    End Sub

    ''' <summary>
    ''' No placeholder is added, so the first category starts selected and BindDepositTargets loads
    ''' its accounts. The call must come after the items are added.
    ''' </summary>
    Private Sub BindDepositCategories()
        ddlDepositToCategory.Items.Clear()

        For Each item As ListItem In _service.GetDepositTargetCategories()
            ddlDepositToCategory.Items.Add(New ListItem(item.Text, item.Value))
        Next

        BindDepositTargets()
    End Sub

    ''' <summary>
    ''' Reads the category's SelectedValue, which is an empty string when the category list has no
    ''' items.
    ''' </summary>
    Private Sub BindDepositTargets()
        ddlDepositToAccount.Items.Clear()
        ddlDepositToAccount.Items.Add(New ListItem("Select deposit account", "0"))

        For Each item As LookupItemRecord In _service.GetDepositTargetOptions(_currentUserService.GetCurrentUser(), ddlDepositToCategory.SelectedValue)
            ddlDepositToAccount.Items.Add(New ListItem(item.Name, item.Id.ToString(CultureInfo.InvariantCulture)))
        Next
    End Sub

    ''' <summary>
    ''' Called only from LoadSession, after the session id is known.
    ''' </summary>
    Private Sub BindDeposits()
        gvDeposits.DataSource = _service.GetDeposits(_currentUserService.GetCurrentUser(), CurrentSessionId)
        gvDeposits.DataBind()
    End Sub

    ''' <summary>
    ''' Puts the page in the new-session state: only the opening fields can be used, and only by
    ''' managers. Deposit and closing controls and all summary panels stay off because no session
    ''' exists yet.
    ''' </summary>
    Private Sub ClearForm()
        Dim currentUser As UserIdentity = _currentUserService.GetCurrentUser()
        Dim canManageSessions As Boolean = _service.CanManageSessions(currentUser)

        CurrentSessionId = 0
        litHeading.Text = "New Opening Cash"
        litSubheading.Text = "Managers open a cash session for a selected user, and that user can later post deposits into the same session."
        btnSaveSession.Text = "Save Opening Cash"

        txtSessionDate.Text = Date.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        ' The bind methods always add a placeholder, so index 0 is the "Select ..." entry; the
        ' count check keeps SelectedIndex from being set on an empty list.
        If ddlCashAccount.Items.Count > 0 Then
            ddlCashAccount.SelectedIndex = 0
        End If
        If ddlAssignedUser.Items.Count > 0 Then
            ddlAssignedUser.SelectedIndex = 0
        End If
        txtOpeningAmount.Text = "0.00"
        txtOpeningRemarks.Text = String.Empty

        txtDepositDate.Text = Date.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        txtDepositAmount.Text = "0.00"
        txtDepositRemarks.Text = String.Empty
        txtActualClosingAmount.Text = "0.00"
        txtClosingRemarks.Text = String.Empty

        ddlCashAccount.Enabled = canManageSessions
        ddlAssignedUser.Enabled = canManageSessions
        txtSessionDate.Enabled = canManageSessions
        txtOpeningAmount.Enabled = canManageSessions
        txtOpeningRemarks.Enabled = canManageSessions
        btnSaveSession.Visible = canManageSessions
        btnCloseSession.Visible = False
        btnAddDeposit.Visible = False
        txtActualClosingAmount.Enabled = False
        txtClosingRemarks.Enabled = False
        txtDepositDate.Enabled = False
        ddlDepositToCategory.Enabled = False
        ddlDepositToAccount.Enabled = False
        txtDepositAmount.Enabled = False
        txtDepositRemarks.Enabled = False
        pnlAudit.Visible = False
        pnlSummary.Visible = False
        pnlDeposits.Visible = False
        pnlClosing.Visible = False

        ' Binding Nothing empties the deposit grid.
        gvDeposits.DataSource = Nothing
        gvDeposits.DataBind()

        ShowMessage(String.Empty, False)
    End Sub

    ''' <summary>
    ''' The comparison ignores case. A missing or unrecognised status leaves the current message
    ''' unchanged.
    ''' </summary>
    Private Sub ShowStatusMessage()
        Dim statusCode As String = Request.QueryString("status")

        If String.Equals(statusCode, "opened", StringComparison.OrdinalIgnoreCase) Then
            ShowMessage("Opening cash saved successfully.", False)
        ElseIf String.Equals(statusCode, "updated", StringComparison.OrdinalIgnoreCase) Then
            ShowMessage("Cash session updated successfully.", False)
        ElseIf String.Equals(statusCode, "deposit", StringComparison.OrdinalIgnoreCase) Then
            ShowMessage("Deposit recorded successfully.", False)
        ElseIf String.Equals(statusCode, "closed", StringComparison.OrdinalIgnoreCase) Then
            ShowMessage("Cash session closed successfully.", False)
        End If
    End Sub

    ''' <summary>
    ''' An empty or whitespace message gets only the base class, so no success or error styling
    ''' shows.
    ''' </summary>
    Private Sub ShowMessage(ByVal message As String, ByVal isError As Boolean)
        lblMessage.Text = message
        lblMessage.CssClass = If(String.IsNullOrWhiteSpace(message), "status-message", If(isError, "status-message status-error", "status-message status-success"))
    End Sub

    ''' <summary>
    ''' Null, empty or non-numeric text gives 0, the same value the placeholder items carry.
    ''' </summary>
    Private Function ParseInteger(ByVal value As String) As Integer
        Dim result As Integer
        Integer.TryParse(value, result)
        Return result
    End Function

    ''' <summary>
    ''' Invariant rules are tried first and win whenever they accept the text. The current culture
    ''' is only tried when they reject it. The invariant attempt accepts no group separators, so
    ''' "12,50" falls to the current culture. NumberStyles.Any accepts currency symbols, group
    ''' separators and parentheses, so "(5.00)" gives -5. Text that parses under neither culture,
    ''' including an empty string, gives 0.
    ''' </summary>
    Private Function ParseDecimal(ByVal value As String) As Decimal
        Dim result As Decimal
        If Decimal.TryParse(value, NumberStyles.Any And Not NumberStyles.AllowThousands, CultureInfo.InvariantCulture, result) Then
            Return result
        End If

        ' The return value is ignored because TryParse sets result to 0 when it fails.
        Decimal.TryParse(value, NumberStyles.Any, CultureInfo.CurrentCulture, result)
        Return result
    End Function

    ''' <summary>
    ''' Parses with the current culture. Blank or invalid text returns the fallback, which both
    ''' callers pass as today's date.
    ''' </summary>
    Private Function ParseDate(ByVal value As String, ByVal fallbackValue As Date) As Date
        Dim result As Date
        If Date.TryParse(value, result) Then
            Return result
        End If

        Return fallbackValue
    End Function

    ''' <summary>
    ''' A value not in the list leaves the current selection untouched. ClearSelection is needed
    ''' because a DropDownList throws when more than one item is marked selected.
    ''' </summary>
    Private Sub SetDropDownValue(ByVal control As DropDownList, ByVal value As String)
        Dim item As ListItem = control.Items.FindByValue(value)
        If item Is Nothing Then
            Return
        End If

        control.ClearSelection()
        item.Selected = True
    End Sub

    ''' <summary>
    ''' Returns "Not available" only when the name, id and time are all missing. A blank name with
    ''' id 12 and no time gives "Login #12". When a time is present, " on " and the time in
    ''' month/day/year 12-hour format are appended. A blank name with id 0 but a time still produces
    ''' "Login #0 on ...".
    ''' </summary>
    Private Function BuildAuditText(ByVal loginName As String, ByVal auditTime As Date?, ByVal loginId As Integer) As String
        If String.IsNullOrWhiteSpace(loginName) AndAlso loginId <= 0 AndAlso Not auditTime.HasValue Then
            Return "Not available"
        End If

        Dim resultText As String = If(String.IsNullOrWhiteSpace(loginName), "Login #" & loginId.ToString(CultureInfo.InvariantCulture), loginName)
        If auditTime.HasValue Then
            Return resultText & " on " & auditTime.Value.ToString("MM/dd/yyyy hh:mm tt", CultureInfo.InvariantCulture)
        End If

        Return resultText
    End Function
End Class
