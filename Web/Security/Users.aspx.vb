' An ASP.NET Web Forms page for managing logins. It lists users in a grid, loads one into an edit
' form, saves it through SecurityService and resets passwords. A repeater gives each branch a
' checkbox and a role drop-down. Those rows are rebuilt from data on every request, so Page_Init
' rebinds them and then copies the posted checkbox and role values back before any click handler
' reads them. After an edit, save or new action, the lookups and the grid are rebound, and the
' enterprise id falls back to 1 when there is no current user or its id is not positive.
Imports System.Globalization

Partial Public Class Security_Users
    Inherits AuthenticatedPage

    ''' <summary>
    ''' A new service instance is created with each page instance, so each request gets its own.
    ''' </summary>
    Private ReadOnly _securityService As New SecurityService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return {"USER_MANAGE"}
        End Get
    End Property

    ''' <summary>
    ''' Binding in Init runs on every request, including postbacks, so the branch rows and their
    ''' role lists exist before postback event handlers read them.
    ''' </summary>
    Protected Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        BindBranchAssignments()

        If IsPostBack Then
            ' Posted checkbox and role values are applied here so that ReadBranchAssignments in
            ' btnSaveUser_Click sees what the user submitted.
            RestorePostedBranchAssignments()
        End If
    End Sub

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Title = "User Security"

        ' On postback the grid and drop-downs are not rebound here; each handler rebinds what it
        ' needs.
        If IsPostBack Then
            Return
        End If

        BindLookups()
        BindUsers()
        ResetForm()
    End Sub

    Protected Sub gvUsers_RowCommand(sender As Object, e As GridViewCommandEventArgs)
        ' Only the EditUser command is handled, matched without regard to case; every other grid
        ' command is ignored.
        If Not String.Equals(e.CommandName, "EditUser", StringComparison.OrdinalIgnoreCase) Then
            Return
        End If

        Dim loginId As Integer
        If Not Integer.TryParse(Convert.ToString(e.CommandArgument), loginId) Then
            ShowMessage("Invalid user selection.", True)
            Return
        End If

        ' Lookups are rebound before LoadUser so that SelectDropDownValue can find the stored
        ' account and status values.
        BindLookups()
        BindUsers()
        LoadUser(loginId)
    End Sub

    Protected Sub btnSaveUser_Click(sender As Object, e As EventArgs)
        Dim errorMessage = String.Empty
        ' An empty hidden login id parses to 0, and the password is passed untrimmed while the
        ' login name is trimmed.
        Dim model As New ManagedLoginRecord With {
            .LoginId = ParseInt(hfLoginId.Value),
            .LoginName = txtLoginName.Text.Trim(),
            .Password = txtPassword.Text,
            .EnterpriseId = If(CurrentUser Is Nothing OrElse CurrentUser.EnterpriseId <= 0, 1, CurrentUser.EnterpriseId),
            .AccountId = ParseInt(ddlAccount.SelectedValue),
            .StatusId = ParseInt(ddlStatus.SelectedValue),
            .RequiresOtp = chkOtp.Checked,
            .MaxSalesDiscountPercent = ParseDecimal(txtMaxSalesDiscountPercent.Text),
            .AllowBonusItems = chkAllowBonusItems.Checked,
            .BranchAssignments = ReadBranchAssignments()
        }

        ' SaveUser returns the saved login id; a value of 0 or less is treated as failure, and
        ' errorMessage is shown.
        Dim loginId = _securityService.SaveUser(model, CurrentUser, errorMessage)
        If loginId <= 0 Then
            ShowMessage(errorMessage, True)
            Return
        End If

        BindLookups()
        BindUsers()
        ' The form is reloaded from the stored record so it shows what was saved, with the
        ' password box cleared.
        LoadUser(loginId)
        txtPassword.Text = String.Empty
        ShowMessage("Login saved successfully.", False)
    End Sub

    Protected Sub btnNewUser_Click(sender As Object, e As EventArgs)
        BindLookups()
        BindUsers()
        ResetForm()
        ShowMessage(String.Empty, False)
    End Sub

    Protected Sub btnResetPassword_Click(sender As Object, e As EventArgs)
        ' With no user loaded, the hidden field is empty and loginId is 0, which is passed to
        ' ResetPassword unchanged.
        Dim loginId = ParseInt(hfLoginId.Value)
        Dim errorMessage = String.Empty

        If Not _securityService.ResetPassword(loginId, txtResetPassword.Text, errorMessage) Then
            ShowMessage(errorMessage, True)
            Return
        End If

        txtResetPassword.Text = String.Empty
        ShowMessage("Password reset successfully.", False)
    End Sub

    Private Sub BindLookups()
        BindDropDown(ddlAccount, _securityService.GetAccounts(), "Select account")
        BindDropDown(ddlStatus, _securityService.GetLoginStatuses(), "Select status")
    End Sub

    Private Sub BindUsers()
        gvUsers.DataSource = _securityService.GetUsers()
        gvUsers.DataBind()
    End Sub

    ''' <summary>
    ''' When the id is not found, only the message is shown and the form fields keep their current
    ''' values.
    ''' </summary>
    Private Sub LoadUser(loginId As Integer)
        Dim user = _securityService.GetUserById(loginId)
        If user Is Nothing Then
            ShowMessage("User not found.", True)
            Return
        End If

        hfLoginId.Value = user.LoginId.ToString(CultureInfo.InvariantCulture)
        txtLoginName.Text = user.LoginName
        txtPassword.Text = String.Empty
        txtResetPassword.Text = String.Empty
        SelectDropDownValue(ddlAccount, user.AccountId)
        SelectDropDownValue(ddlStatus, user.StatusId)
        chkOtp.Checked = user.RequiresOtp
        chkAllowBonusItems.Checked = user.AllowBonusItems
        ' The value is written with invariant two-decimal formatting, so 12.5 shows as "12.50",
        ' which ParseDecimal reads back on its first invariant attempt.
        txtMaxSalesDiscountPercent.Text = user.MaxSalesDiscountPercent.ToString("0.00", CultureInfo.InvariantCulture)
        BindBranchAssignments(user.BranchAssignments)
    End Sub

    Private Sub ResetForm()
        hfLoginId.Value = String.Empty
        txtLoginName.Text = String.Empty
        txtPassword.Text = String.Empty
        txtResetPassword.Text = String.Empty

        If ddlAccount.Items.Count > 0 Then
            ddlAccount.SelectedIndex = 0
        End If

        ' Index 1 is the first real status after the prompt item, while the account is left on its
        ' prompt at index 0.
        If ddlStatus.Items.Count > 1 Then
            ddlStatus.SelectedIndex = 1
        End If

        chkOtp.Checked = False
        chkAllowBonusItems.Checked = False
        txtMaxSalesDiscountPercent.Text = "0.00"
        BindBranchAssignments()
    End Sub

    ''' <summary>
    ''' The branch rows come from the service for the enterprise, and each row's role list is
    ''' rebuilt as a prompt followed by the roles sorted by name. A row is checked, and its role
    ''' selected, only when an assignment has the same BranchId; with no assignments passed in, no
    ''' row is checked or given a role.
    ''' </summary>
    Private Sub BindBranchAssignments(Optional selectedAssignments As List(Of BranchAccessRecord) = Nothing)
        Dim enterpriseId = If(CurrentUser Is Nothing OrElse CurrentUser.EnterpriseId <= 0, 1, CurrentUser.EnterpriseId)
        Dim branchOptions = _securityService.GetBranchOptions(enterpriseId)
        rptBranchRoles.DataSource = branchOptions
        rptBranchRoles.DataBind()

        Dim roles = _securityService.GetRoles().OrderBy(Function(item) item.RoleName).ToList()
        Dim assignments = If(selectedAssignments, New List(Of BranchAccessRecord)())

        For Each item As RepeaterItem In rptBranchRoles.Items
            Dim branchIdHidden = CType(item.FindControl("hidBranchId"), HiddenField)
            Dim branchCheckbox = CType(item.FindControl("chkBranchEnabled"), CheckBox)
            Dim roleDropDown = CType(item.FindControl("ddlBranchRole"), DropDownList)
            Dim branchId = ParseInt(branchIdHidden.Value)

            roleDropDown.Items.Clear()
            roleDropDown.Items.Add(New ListItem("Select role", String.Empty))

            For Each role In roles
                roleDropDown.Items.Add(New ListItem(role.RoleName, role.RoleId.ToString(CultureInfo.InvariantCulture)))
            Next

            ' If two assignments share a branch, the first one decides the role.
            Dim assignment = assignments.FirstOrDefault(Function(entry) entry.BranchId = branchId)
            If assignment IsNot Nothing Then
                branchCheckbox.Checked = True
                SelectDropDownValue(roleDropDown, assignment.RoleId)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Unchecked rows are skipped, and so are rows whose branch or role parses to 0 or less. For
    ''' example, a checked branch left on "Select role" posts an empty value, parses to 0 and is
    ''' dropped without a message.
    ''' </summary>
    Private Function ReadBranchAssignments() As List(Of BranchAccessRecord)
        Dim enterpriseId = If(CurrentUser Is Nothing OrElse CurrentUser.EnterpriseId <= 0, 1, CurrentUser.EnterpriseId)
        ' ToDictionary throws if two roles share a RoleId, and a role id missing from the lookup
        ' gets an empty RoleName.
        Dim roleLookup = _securityService.GetRoles().ToDictionary(Function(item) item.RoleId)
        Dim assignments As New List(Of BranchAccessRecord)()

        For Each item As RepeaterItem In rptBranchRoles.Items
            Dim branchIdHidden = CType(item.FindControl("hidBranchId"), HiddenField)
            Dim branchCheckbox = CType(item.FindControl("chkBranchEnabled"), CheckBox)
            Dim roleDropDown = CType(item.FindControl("ddlBranchRole"), DropDownList)

            If Not branchCheckbox.Checked Then
                Continue For
            End If

            Dim branchId = ParseInt(branchIdHidden.Value)
            Dim roleId = ParseInt(roleDropDown.SelectedValue)

            If branchId <= 0 OrElse roleId <= 0 Then
                Continue For
            End If

            Dim roleName = If(roleLookup.ContainsKey(roleId), roleLookup(roleId).RoleName, String.Empty)
            assignments.Add(New BranchAccessRecord With {
                .EnterpriseId = enterpriseId,
                .BranchId = branchId,
                .RoleId = roleId,
                .RoleName = roleName
            })
        Next

        Return assignments
    End Function

    Private Sub RestorePostedBranchAssignments()
        For Each item As RepeaterItem In rptBranchRoles.Items
            Dim branchCheckbox = CType(item.FindControl("chkBranchEnabled"), CheckBox)
            Dim roleDropDown = CType(item.FindControl("ddlBranchRole"), DropDownList)
            Dim checkboxValue = Me.Request.Form(branchCheckbox.UniqueID)

            ' A checked box posts "on" or "true"; an unchecked box posts nothing, so a null or
            ' blank value means unchecked.
            branchCheckbox.Checked = Not String.IsNullOrWhiteSpace(checkboxValue) AndAlso (String.Equals(checkboxValue, "on", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(checkboxValue, "true", StringComparison.OrdinalIgnoreCase))

            Dim roleValue = Me.Request.Form(roleDropDown.UniqueID)
            ' An empty posted role value (the prompt) leaves the freshly rebound list on its
            ' prompt item.
            If Not String.IsNullOrWhiteSpace(roleValue) Then
                SelectDropDownValue(roleDropDown, ParseInt(roleValue))
            End If
        Next
    End Sub

    ''' <summary>
    ''' The prompt item has an empty value, which ParseInt turns into 0, and later code treats 0 as
    ''' no selection.
    ''' </summary>
    Private Shared Sub BindDropDown(dropDown As DropDownList, items As IEnumerable(Of LookupItemRecord), prompt As String)
        dropDown.Items.Clear()
        dropDown.Items.Add(New ListItem(prompt, String.Empty))
        For Each item In items
            dropDown.Items.Add(New ListItem(item.Name, item.Id.ToString(CultureInfo.InvariantCulture)))
        Next
    End Sub

    ''' <summary>
    ''' A value not present in the list falls back to index 0, the prompt item in every list this
    ''' page builds.
    ''' </summary>
    Private Shared Sub SelectDropDownValue(dropDown As DropDownList, value As Integer)
        Dim item = dropDown.Items.FindByValue(value.ToString(CultureInfo.InvariantCulture))
        If item Is Nothing Then
            dropDown.SelectedIndex = 0
            Return
        End If

        ' Clearing first stops two items from being selected at once, which a DropDownList
        ' rejects.
        dropDown.ClearSelection()
        item.Selected = True
    End Sub

    Private Shared Function ParseInt(value As String) As Integer
        Dim result As Integer
        ' If the parse fails, result stays 0, so empty or invalid text gives 0.
        Integer.TryParse(value, result)
        Return result
    End Function

    Private Shared Function ParseDecimal(value As String) As Decimal
        Dim result As Decimal
        ' The invariant parse without thousands separators reads "12.50" as 12.5, while "12,50"
        ' fails it. On a zero result, failed or truly zero, the current culture is tried next, so
        ' "12,50" gives 12.5 in a comma-decimal culture.
        Decimal.TryParse(value, NumberStyles.Any And Not NumberStyles.AllowThousands, CultureInfo.InvariantCulture, result)
        If result = Decimal.Zero Then
            Decimal.TryParse(value, NumberStyles.Any, CultureInfo.CurrentCulture, result)
        End If

        Return result
    End Function

    Private Sub ShowMessage(message As String, isError As Boolean)
        lblUsersMessage.Text = message
        ' An empty message gets only the base class, so neither the error nor the success style is
        ' shown.
        lblUsersMessage.CssClass = If(String.IsNullOrWhiteSpace(message), "status-message", If(isError, "status-message status-error", "status-message status-success"))
        lblUsersFormMessage.Text = message
        ' Both labels always carry the same text and style.
        lblUsersFormMessage.CssClass = lblUsersMessage.CssClass
    End Sub
End Class
