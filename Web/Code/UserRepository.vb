Imports System.Data.SqlClient
Imports System.Globalization

''' <summary>
''' Looks up and authenticates users either from the in-memory DemoUsers list or, when legacy SQL
''' authentication is requested, from the Logins table. Legacy users are then given branches, roles,
''' permissions and a display name.
''' </summary>
Public Class UserRepository

    ''' <summary>
    ''' Supplies the accessible branches, roles and permission keys that MapLegacyUser attaches to
    ''' each legacy user.
    ''' </summary>
    Private ReadOnly _securityRepository As SecurityRepository

    ''' <summary>
    ''' Used only when legacy SQL authentication is off. The first entry takes every key from
    ''' SecurityBootstrapService.AllPermissionKeys and the second a fixed subset; neither
    ''' initializer sets EnterpriseId, BranchId or AccessibleBranches.
    ''' </summary>
    Private Shared ReadOnly DemoUsers As IReadOnlyList(Of UserIdentity) = New List(Of UserIdentity) From {
        New UserIdentity With {
            .UserId = 1,
            .UserName = "admin",
            .DisplayName = "System Administrator",
            .RoleName = "Admin",
            .LegacyCategoryId = 2,
            .StatusId = LegacyLoginStatus.Active,
            .MaxSalesDiscountPercent = 100D,
            .AllowBonusItems = True,
            .Roles = New List(Of AppRoleRecord) From {
                New AppRoleRecord With {.RoleId = 1, .RoleName = "Admin", .IsActive = True}
            },
            .PermissionKeys = SecurityBootstrapService.AllPermissionKeys.ToList()
        },
        New UserIdentity With {
            .UserId = 2,
            .UserName = "manager",
            .DisplayName = "General Manager",
            .RoleName = "Manager",
            .LegacyCategoryId = 3,
            .StatusId = LegacyLoginStatus.Active,
            .MaxSalesDiscountPercent = 10D,
            .AllowBonusItems = False,
            .Roles = New List(Of AppRoleRecord) From {
                New AppRoleRecord With {.RoleId = 2, .RoleName = "Manager", .IsActive = True}
            },
            .PermissionKeys = New List(Of String) From {
                "DASHBOARD_VIEW",
                "CUSTOMER_VIEW",
                "SUPPLIER_VIEW",
                "EMPLOYEE_VIEW",
                "PRODUCT_VIEW",
                "PURCHASE_VIEW",
                "PURCHASE_REPORT_VIEW",
                "SALES_VIEW",
                "SALES_HISTORY_VIEW",
                "SALES_RETURN_VIEW",
                "REPORTS_VIEW",
                "PRODUCT_EDIT",
                "PURCHASE_POST",
                "PASSWORD_RESET"
            }
        }
    }

    Public Sub New()
        _securityRepository = New SecurityRepository()
    End Sub

    ''' <summary>
    ''' useLegacySqlAuth chooses the source. selectedBranchId matters only on the legacy path, where
    ''' 0 or a branch the user cannot access leaves the choice to ResolveActiveBranchId's fallbacks.
    ''' </summary>
    Public Function FindByUserName(userName As String, useLegacySqlAuth As Boolean, Optional selectedBranchId As Integer = 0) As UserIdentity
        If useLegacySqlAuth Then
            Return FindLegacyUserByUserName(userName, selectedBranchId)
        End If

        ' The name match is ordinal and ignores case. Nothing is returned when no demo user
        ' matches.
        Return DemoUsers.FirstOrDefault(Function(user) user.UserName.Equals(userName, StringComparison.OrdinalIgnoreCase))
    End Function

    Public Function FindByUserId(userId As Integer, useLegacySqlAuth As Boolean, Optional selectedBranchId As Integer = 0) As UserIdentity
        If useLegacySqlAuth Then
            Return FindLegacyUserById(userId, selectedBranchId)
        End If

        Return DemoUsers.FirstOrDefault(Function(user) user.UserId = userId)
    End Function

    Public Function ValidateCredentials(userName As String, password As String, useLegacySqlAuth As Boolean) As UserIdentity
        ' A blank or whitespace-only name or password is rejected before any lookup or query.
        If String.IsNullOrWhiteSpace(userName) OrElse String.IsNullOrWhiteSpace(password) Then
            Return Nothing
        End If

        If useLegacySqlAuth Then
            Return ValidateLegacyCredentials(userName, password)
        End If

        ' Outside legacy mode, a login passes only for a demo user name, matched without regard to
        ' case, together with the single fixed password compared below, which is case-sensitive.
        Dim user As UserIdentity = FindByUserName(userName, False, 0)
        If user Is Nothing OrElse password <> "admin123" Then
            Return Nothing
        End If

        Return user
    End Function

    ''' <summary>
    ''' Matches name and password in one query over rows not marked deleted. The row is mapped with
    ''' branch 0, so the active branch falls back to the stored branch or the first accessible one.
    ''' </summary>
    Private Function ValidateLegacyCredentials(userName As String, password As String) As UserIdentity
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT TOP 1 LoginId, LoginName, EnterpriseId, BranchId, AccountId, LoginCategory, OTPVerification, Status, ISNULL(MaxSalesDiscountPercent, 0) AS MaxSalesDiscountPercent, ISNULL(AllowBonusItems, 0) AS AllowBonusItems FROM Logins WHERE LoginName = @LoginName AND [Password] = @Password AND Deleted = 0", connection)
                command.Parameters.AddWithValue("@LoginName", userName)
                command.Parameters.AddWithValue("@Password", password)
                connection.Open()

                Using reader As SqlDataReader = command.ExecuteReader()
                    If Not reader.Read() Then
                        Return Nothing
                    End If

                    Dim user As UserIdentity = MapLegacyUser(reader, 0)
                    ' Only the Blocked status is rejected here; any other status value lets the
                    ' user through.
                    If user.StatusId = LegacyLoginStatus.Blocked Then
                        Return Nothing
                    End If

                    Return user
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Uses the same column list as the credential query but matches by name alone, so no password
    ''' is checked.
    ''' </summary>
    Private Function FindLegacyUserByUserName(userName As String, selectedBranchId As Integer) As UserIdentity
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT TOP 1 LoginId, LoginName, EnterpriseId, BranchId, AccountId, LoginCategory, OTPVerification, Status, ISNULL(MaxSalesDiscountPercent, 0) AS MaxSalesDiscountPercent, ISNULL(AllowBonusItems, 0) AS AllowBonusItems FROM Logins WHERE LoginName = @LoginName AND Deleted = 0", connection)
                command.Parameters.AddWithValue("@LoginName", userName)
                connection.Open()

                Using reader As SqlDataReader = command.ExecuteReader()
                    If Not reader.Read() Then
                        Return Nothing
                    End If

                    Return MapLegacyUser(reader, selectedBranchId)
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Runs the same query keyed by LoginId instead of by name.
    ''' </summary>
    Private Function FindLegacyUserById(userId As Integer, selectedBranchId As Integer) As UserIdentity
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT TOP 1 LoginId, LoginName, EnterpriseId, BranchId, AccountId, LoginCategory, OTPVerification, Status, ISNULL(MaxSalesDiscountPercent, 0) AS MaxSalesDiscountPercent, ISNULL(AllowBonusItems, 0) AS AllowBonusItems FROM Logins WHERE LoginId = @LoginId AND Deleted = 0", connection)
                command.Parameters.AddWithValue("@LoginId", userId)
                connection.Open()

                Using reader As SqlDataReader = command.ExecuteReader()
                    If Not reader.Read() Then
                        Return Nothing
                    End If

                    Return MapLegacyUser(reader, selectedBranchId)
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Builds a UserIdentity from the current reader row and then adds data from further queries.
    ''' The order matters: the accessible branches must be loaded before the active branch is
    ''' chosen, and roles and permissions are fetched for the chosen branch, not the stored one.
    ''' </summary>
    Private Function MapLegacyUser(reader As SqlDataReader, selectedBranchId As Integer) As UserIdentity
        Dim user As New UserIdentity()
        user.UserId = Convert.ToInt32(reader("LoginId"), CultureInfo.InvariantCulture)
        user.UserName = Convert.ToString(reader("LoginName"), CultureInfo.InvariantCulture)
        user.EnterpriseId = SafeInt(reader("EnterpriseId"))
        user.BranchId = SafeInt(reader("BranchId"))
        user.AccountId = SafeInt(reader("AccountId"))
        user.RequiresOtp = SafeBool(reader("OTPVerification"))
        user.LegacyCategoryId = SafeInt(reader("LoginCategory"))
        user.StatusId = SafeInt(reader("Status"))
        user.MaxSalesDiscountPercent = SafeDecimal(reader("MaxSalesDiscountPercent"))
        user.AllowBonusItems = SafeBool(reader("AllowBonusItems"))

        ' Passes the stored BranchId, before any branch selection overrides it.
        user.AccessibleBranches = _securityRepository.GetAccessibleBranchesForUser(user.UserId, user.EnterpriseId, user.BranchId, user.LegacyCategoryId)

        ' A result of 0 keeps the stored BranchId unchanged.
        Dim activeBranchId As Integer = ResolveActiveBranchId(user, selectedBranchId)
        If activeBranchId > 0 Then
            user.BranchId = activeBranchId
        End If

        ' The display name comes from Accounts for a positive AccountId and from ExpenseCategories
        ' for a negative one. For zero it is the login name.
        user.DisplayName = ResolveDisplayName(user.AccountId, user.UserName)
        user.Roles = _securityRepository.GetRolesForUser(user.UserId, user.LegacyCategoryId, user.BranchId)
        user.PermissionKeys = _securityRepository.GetPermissionKeysForUser(user.UserId, user.LegacyCategoryId, user.BranchId)
        ' The first role's name becomes RoleName. With no roles, or a blank name, it falls back to
        ' Manager below.
        user.RoleName = user.Roles.Select(Function(item) item.RoleName).FirstOrDefault()

        If String.IsNullOrWhiteSpace(user.RoleName) Then
            user.RoleName = "Manager"
        End If

        ' If the active branch is not among the accessible ones, or its name is blank, the name
        ' becomes "Branch" plus the id, for example "Branch 3".
        Dim currentBranch As BranchAccessRecord = user.AccessibleBranches.FirstOrDefault(Function(item) item.BranchId = user.BranchId)
        If currentBranch IsNot Nothing Then
            user.CurrentBranchName = currentBranch.BranchName
        End If

        If String.IsNullOrWhiteSpace(user.CurrentBranchName) Then
            user.CurrentBranchName = "Branch " & user.BranchId.ToString(CultureInfo.InvariantCulture)
        End If

        Return user
    End Function

    ''' <summary>
    ''' Picks the requested branch if accessible, else the stored branch if accessible, else the
    ''' first accessible branch, else the stored branch. Example with stored branch 3: accessible
    ''' {3, 5} and selected 5 gives 5, and selected 7 gives 3. Accessible {5, 6} gives 5, and no
    ''' accessible branches gives 3.
    ''' </summary>
    Private Shared Function ResolveActiveBranchId(user As UserIdentity, selectedBranchId As Integer) As Integer
        If user Is Nothing Then
            Return 0
        End If

        If selectedBranchId > 0 AndAlso user.AccessibleBranches.Any(Function(item) item.BranchId = selectedBranchId) Then
            Return selectedBranchId
        End If

        If user.AccessibleBranches.Any(Function(item) item.BranchId = user.BranchId) Then
            Return user.BranchId
        End If

        Dim firstBranch As BranchAccessRecord = user.AccessibleBranches.FirstOrDefault()
        If firstBranch IsNot Nothing Then
            Return firstBranch.BranchId
        End If

        Return user.BranchId
    End Function

    ''' <summary>
    ''' Each lookup here opens its own connection, separate from the one whose reader MapLegacyUser
    ''' still holds open.
    ''' </summary>
    Private Function ResolveDisplayName(accountId As Integer, fallbackUserName As String) As String
        If accountId <= 0 Then
            If accountId < 0 Then
                ' A negative AccountId refers to an expense category by its absolute value; for
                ' example, -4 reads ExpenseCategories row 4.
                Return ResolveExpenseCategoryName(Math.Abs(accountId), fallbackUserName)
            End If

            Return fallbackUserName
        End If

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT TOP 1 [Name] FROM Accounts WHERE Id = @AccountId AND Deleted = 0", connection)
                command.Parameters.AddWithValue("@AccountId", accountId)
                connection.Open()

                Dim value As Object = command.ExecuteScalar()
                ' ExecuteScalar yields Nothing when no row matches and DBNull when Name is NULL.
                ' Both, like a blank name, fall back to the login name.
                If value Is Nothing OrElse value Is DBNull.Value Then
                    Return fallbackUserName
                End If

                Dim name As String = Convert.ToString(value, CultureInfo.InvariantCulture)
                If String.IsNullOrWhiteSpace(name) Then
                    Return fallbackUserName
                End If

                Return name
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Mirrors the Accounts lookup in ResolveDisplayName, with the same three fallbacks to the
    ''' login name.
    ''' </summary>
    Private Function ResolveExpenseCategoryName(expenseCategoryId As Integer, fallbackUserName As String) As String
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT TOP 1 [Name] FROM ExpenseCategories WHERE Id = @Id AND Deleted = 0", connection)
                command.Parameters.AddWithValue("@Id", expenseCategoryId)
                connection.Open()

                Dim value As Object = command.ExecuteScalar()
                If value Is Nothing OrElse value Is DBNull.Value Then
                    Return fallbackUserName
                End If

                Dim name As String = Convert.ToString(value, CultureInfo.InvariantCulture)
                If String.IsNullOrWhiteSpace(name) Then
                    Return fallbackUserName
                End If

                Return name
            End Using
        End Using
    End Function

    ''' <summary>
    ''' NULL columns map to 0, False or zero in these helpers. Other values are converted with the
    ''' invariant culture, and a value that cannot be converted still throws.
    ''' </summary>
    Private Shared Function SafeInt(value As Object) As Integer
        If value Is Nothing OrElse value Is DBNull.Value Then
            Return 0
        End If

        Return Convert.ToInt32(value, CultureInfo.InvariantCulture)
    End Function

    Private Shared Function SafeBool(value As Object) As Boolean
        If value Is Nothing OrElse value Is DBNull.Value Then
            Return False
        End If

        Return Convert.ToBoolean(value, CultureInfo.InvariantCulture)
    End Function

    Private Shared Function SafeDecimal(value As Object) As Decimal
        If value Is Nothing OrElse value Is DBNull.Value Then
            Return Decimal.Zero
        End If

        Return Convert.ToDecimal(value, CultureInfo.InvariantCulture)
    End Function

End Class
