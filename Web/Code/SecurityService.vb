''' <summary>
''' Validates user, role, permission and password changes before passing them to SecurityRepository,
''' while the read methods pass straight through. Save methods first set the ByRef validationMessage
''' to an empty string. If a check fails they fill it and return 0 or False without calling the
''' repository. Otherwise they return the repository's result or True. Login and role names are
''' checked for uniqueness here, without regard to case, against the full lists from GetUsers and
''' GetRoles.
''' </summary>
Public Class SecurityService
    Private ReadOnly _repository As New SecurityRepository()

    Public Function GetRoles() As List(Of AppRoleRecord)
        Return _repository.GetRoles()
    End Function

    Public Function GetPermissions() As List(Of AppPermissionRecord)
        Return _repository.GetPermissions()
    End Function

    Public Function GetPermissionsForRole(roleId As Integer) As List(Of AppPermissionRecord)
        Return _repository.GetPermissionsForRole(roleId)
    End Function

    Public Function GetUsers() As List(Of ManagedLoginRecord)
        Return _repository.GetUsers()
    End Function

    Public Function GetUserById(loginId As Integer) As ManagedLoginRecord
        Return _repository.GetUserById(loginId)
    End Function

    Public Function GetAccounts() As List(Of LookupItemRecord)
        Return _repository.GetAccounts()
    End Function

    Public Function GetLoginStatuses() As List(Of LookupItemRecord)
        Return _repository.GetLoginStatuses()
    End Function

    Public Function GetBranchOptions(enterpriseId As Integer) As List(Of LookupItemRecord)
        Return _repository.GetBranchOptions(enterpriseId)
    End Function

    Public Function GetMenuConfigurations() As List(Of AppMenuConfigurationRecord)
        Return _repository.GetMenuConfigurations()
    End Function

    ''' <summary>
    ''' The first failed check wins. A password is required only for a new login, meaning a LoginId
    ''' of zero or less. For an existing login a blank password passes, and a non-blank one must be
    ''' at least four characters after trimming.
    ''' </summary>
    Public Function SaveUser(record As ManagedLoginRecord, performedBy As UserIdentity, ByRef validationMessage As String) As Integer
        validationMessage = String.Empty

        If record Is Nothing Then
            validationMessage = "User details are required."
            Return 0
        End If

        If String.IsNullOrWhiteSpace(record.LoginName) Then
            validationMessage = "Username is required."
            Return 0
        End If

        If record.AccountId <= 0 Then
            validationMessage = "Linked account is required."
            Return 0
        End If

        If record.LoginId <= 0 AndAlso String.IsNullOrWhiteSpace(record.Password) Then
            validationMessage = "Password is required for a new login."
            Return 0
        End If

        If Not String.IsNullOrWhiteSpace(record.Password) AndAlso record.Password.Trim().Length < 4 Then
            validationMessage = "Password must be at least 4 characters."
            Return 0
        End If

        If record.StatusId <= 0 Then
            validationMessage = "Status is required."
            Return 0
        End If

        If record.BranchAssignments Is Nothing OrElse record.BranchAssignments.Count = 0 Then
            validationMessage = "Assign at least one branch role."
            Return 0
        End If

        If record.MaxSalesDiscountPercent < 0 Then
            validationMessage = "Max sales discount percent cannot be negative."
            Return 0
        End If

        ' Leaving out the record's own LoginId lets a user be saved under its unchanged name. The
        ' name is compared as entered, without trimming.
        Dim duplicateUser As ManagedLoginRecord = GetUsers().
            FirstOrDefault(Function(item) String.Equals(item.LoginName, record.LoginName, StringComparison.OrdinalIgnoreCase) AndAlso item.LoginId <> record.LoginId)
        If duplicateUser IsNot Nothing Then
            validationMessage = "This username already exists."
            Return 0
        End If

        Return _repository.SaveUser(record, performedBy)
    End Function

    Public Function SaveRole(roleId As Integer, roleName As String, isActive As Boolean, ByRef validationMessage As String) As Integer
        validationMessage = String.Empty

        If String.IsNullOrWhiteSpace(roleName) Then
            validationMessage = "Role name is required."
            Return 0
        End If

        ' The name is trimmed both for this check and for saving, so " Admin " clashes with an
        ' existing "admin".
        Dim duplicateRole As AppRoleRecord = GetRoles().
            FirstOrDefault(Function(item) String.Equals(item.RoleName, roleName.Trim(), StringComparison.OrdinalIgnoreCase) AndAlso item.RoleId <> roleId)
        If duplicateRole IsNot Nothing Then
            validationMessage = "This role name already exists."
            Return 0
        End If

        Return _repository.SaveRole(roleId, roleName.Trim(), isActive)
    End Function

    Public Function SaveRolePermissions(roleId As Integer, permissionIds As IEnumerable(Of Integer), ByRef validationMessage As String) As Boolean
        validationMessage = String.Empty

        If roleId <= 0 Then
            validationMessage = "Select a role first."
            Return False
        End If

        ' The permission ids are passed on without any checks.
        _repository.SaveRolePermissions(roleId, permissionIds)
        Return True
    End Function

    Public Function SaveMenuConfigurations(configurations As IEnumerable(Of AppMenuConfigurationRecord), ByRef validationMessage As String) As Boolean
        validationMessage = String.Empty
        ' Nothing is validated here, so this always returns True with an empty message.
        _repository.SaveMenuConfigurations(configurations)
        Return True
    End Function

    Public Function ResetPassword(loginId As Integer, newPassword As String, ByRef validationMessage As String) As Boolean
        validationMessage = String.Empty

        If loginId <= 0 Then
            validationMessage = "Select a user first."
            Return False
        End If

        If String.IsNullOrWhiteSpace(newPassword) OrElse newPassword.Trim().Length < 4 Then
            validationMessage = "Password must be at least 4 characters."
            Return False
        End If

        ' The trimmed password is stored, and a False from the repository becomes a generic
        ' message.
        If Not _repository.ResetPassword(loginId, newPassword.Trim()) Then
            validationMessage = "Unable to reset password."
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' The checks run in this order: session, current password, new length, confirmation, then that
    ''' the password actually changes. Only the length check trims. The comparisons and the
    ''' repository call use the values as entered, compared ordinally and so case-sensitively.
    ''' </summary>
    Public Function ChangeOwnPassword(currentUser As UserIdentity, currentPassword As String, newPassword As String, confirmPassword As String, ByRef validationMessage As String) As Boolean
        validationMessage = String.Empty

        If currentUser Is Nothing Then
            validationMessage = "Your session expired. Please sign in again."
            Return False
        End If

        If String.IsNullOrWhiteSpace(currentPassword) Then
            validationMessage = "Current password is required."
            Return False
        End If

        If String.IsNullOrWhiteSpace(newPassword) OrElse newPassword.Trim().Length < 4 Then
            validationMessage = "New password must be at least 4 characters."
            Return False
        End If

        If Not String.Equals(newPassword, confirmPassword, StringComparison.Ordinal) Then
            validationMessage = "New password and confirm password do not match."
            Return False
        End If

        If String.Equals(currentPassword, newPassword, StringComparison.Ordinal) Then
            validationMessage = "New password must be different from the current password."
            Return False
        End If

        ' A False from the repository is reported as a wrong current password.
        If Not _repository.ChangeOwnPassword(currentUser.UserId, currentPassword, newPassword) Then
            validationMessage = "Current password is incorrect."
            Return False
        End If

        Return True
    End Function
End Class
