Imports System.Data.SqlClient
Imports System.Globalization

''' <summary>
''' Reads and writes roles, permissions, menu settings and logins for the web application. Each
''' public call opens its own connection from DatabaseFactory. The multi-step saves (SaveUser,
''' SaveRolePermissions, SaveMenuConfigurations) run in one SqlTransaction and roll back and rethrow
''' on any error. The private Shared helpers take the caller's connection and transaction so their
''' statements join that unit of work.
''' </summary>
Public Class SecurityRepository

    ''' <summary>
    ''' Returns every role, active or not, sorted by name. Other methods also use it as the role
    ''' catalogue: GetRolesForUser matches default role names against it, NormalizeBranchAssignments
    ''' builds a lookup from it, and ResolveLegacyCategoryId maps role ids to names through it.
    ''' </summary>
    Public Function GetRoles() As List(Of AppRoleRecord)
        ' If the roles table has not been created, this yields an empty list instead of a SQL
        ' error. Callers then see "no roles" and fall through to their name-based defaults.
        If Not TableExists("dbo.AppRoles") Then
            Return New List(Of AppRoleRecord)()
        End If

        Dim result As New List(Of AppRoleRecord)()

        Using conn As SqlConnection = DatabaseFactory.CreateConnection()
            Using cmd As New SqlCommand("SELECT RoleId, RoleName, IsActive FROM AppRoles ORDER BY RoleName", conn)
                conn.Open()
                Using reader As SqlDataReader = cmd.ExecuteReader()
                    While reader.Read()
                        ' Convert.ToBoolean with a bit column gives True or False directly. A NULL
                        ' in any column would throw here, unlike the SafeInt-style helpers used
                        ' elsewhere.
                        result.Add(New AppRoleRecord With {
                            .RoleId = Convert.ToInt32(reader("RoleId"), CultureInfo.InvariantCulture),
                            .RoleName = Convert.ToString(reader("RoleName"), CultureInfo.InvariantCulture),
                            .IsActive = Convert.ToBoolean(reader("IsActive"), CultureInfo.InvariantCulture)
                        })
                    End While
                End Using
            End Using
        End Using

        Return result
    End Function

    ''' <summary>
    ''' Returns the full permission catalogue ordered by display name. IsAssigned is left at its
    ''' default because no role is involved. GetPermissionsForRole is the variant that fills that
    ''' flag.
    ''' </summary>
    Public Function GetPermissions() As List(Of AppPermissionRecord)
        ' Same guard as GetRoles: a missing permissions table gives an empty list rather than an
        ' exception.
        If Not TableExists("dbo.AppPermissions") Then
            Return New List(Of AppPermissionRecord)()
        End If

        Dim result As New List(Of AppPermissionRecord)()

        Using conn As SqlConnection = DatabaseFactory.CreateConnection()
            Using cmd As New SqlCommand("SELECT PermissionId, PermissionKey, PermissionName FROM AppPermissions ORDER BY PermissionName", conn)
                conn.Open()
                Using reader As SqlDataReader = cmd.ExecuteReader()
                    While reader.Read()
                        result.Add(New AppPermissionRecord With {
                            .PermissionId = Convert.ToInt32(reader("PermissionId"), CultureInfo.InvariantCulture),
                            .PermissionKey = Convert.ToString(reader("PermissionKey"), CultureInfo.InvariantCulture),
                            .PermissionName = Convert.ToString(reader("PermissionName"), CultureInfo.InvariantCulture)
                        })
                    End While
                End Using
            End Using
        End Using

        Return result
    End Function

    ''' <summary>
    ''' Asks SQL Server whether a user table with the given name exists. OBJECT_ID with type 'U'
    ''' returns NULL for a missing name, and the CASE turns that into a bit. It uses a separate
    ''' connection, so each guarded read costs one extra round trip.
    ''' </summary>
    Private Function TableExists(tableName As String) As Boolean
        Using conn As SqlConnection = DatabaseFactory.CreateConnection()
            Using cmd As New SqlCommand("SELECT CASE WHEN OBJECT_ID(@TableName, 'U') IS NULL THEN CAST(0 AS bit) ELSE CAST(1 AS bit) END", conn)
                cmd.Parameters.AddWithValue("@TableName", tableName)
                conn.Open()
                Return Convert.ToBoolean(cmd.ExecuteScalar(), CultureInfo.InvariantCulture)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Lists every permission with an IsAssigned flag for one role, which a checkbox-style editor
    ''' can bind directly. A role id with no links, or one that does not exist, still returns the
    ''' whole catalogue with every flag False.
    ''' </summary>
    Public Function GetPermissionsForRole(roleId As Integer) As List(Of AppPermissionRecord)
        Dim result As New List(Of AppPermissionRecord)()

        Using conn As SqlConnection = DatabaseFactory.CreateConnection()
            ' The role filter sits in the LEFT JOIN's ON clause, not in a WHERE. That keeps
            ' permissions the role lacks, with rp.RoleId NULL, so IsAssigned becomes 0. Moving the
            ' condition to WHERE would drop those rows and return only assigned permissions.
            Using cmd As New SqlCommand(
                "SELECT p.PermissionId, p.PermissionKey, p.PermissionName, CASE WHEN rp.RoleId IS NULL THEN CAST(0 AS bit) ELSE CAST(1 AS bit) END AS IsAssigned " &
                "FROM AppPermissions p " &
                "LEFT JOIN AppRolePermissions rp ON rp.PermissionId = p.PermissionId AND rp.RoleId = @RoleId " &
                "ORDER BY p.PermissionName",
                conn)
                cmd.Parameters.AddWithValue("@RoleId", roleId)
                conn.Open()
                Using reader As SqlDataReader = cmd.ExecuteReader()
                    While reader.Read()
                        result.Add(New AppPermissionRecord With {
                            .PermissionId = Convert.ToInt32(reader("PermissionId"), CultureInfo.InvariantCulture),
                            .PermissionKey = Convert.ToString(reader("PermissionKey"), CultureInfo.InvariantCulture),
                            .PermissionName = Convert.ToString(reader("PermissionName"), CultureInfo.InvariantCulture),
                            .IsAssigned = Convert.ToBoolean(reader("IsAssigned"), CultureInfo.InvariantCulture)
                        })
                    End While
                End Using
            End Using
        End Using

        Return result
    End Function

    ''' <summary>
    ''' Creates or updates a role and returns its id. A positive roleId means update; zero or
    ''' negative means insert.
    ''' </summary>
    Public Function SaveRole(roleId As Integer, roleName As String, isActive As Boolean) As Integer
        Using conn As SqlConnection = DatabaseFactory.CreateConnection()
            conn.Open()

            ' The update path returns the id it was given even when no row matched, so a stale id
            ' yields no error and no new row.
            If roleId > 0 Then
                Using cmd As New SqlCommand("UPDATE AppRoles SET RoleName=@RoleName, IsActive=@IsActive WHERE RoleId=@RoleId", conn)
                    cmd.Parameters.AddWithValue("@RoleId", roleId)
                    ' The name is trimmed before storing, so "  Admin " is saved as "Admin". A
                    ' Nothing roleName throws at Trim before any SQL runs.
                    cmd.Parameters.AddWithValue("@RoleName", roleName.Trim())
                    cmd.Parameters.AddWithValue("@IsActive", isActive)
                    cmd.ExecuteNonQuery()
                End Using

                Return roleId
            End If

            ' The insert and the SCOPE_IDENTITY read run in one batch on the same connection. That
            ' returns the identity generated by this insert rather than one from another session
            ' or a trigger. For example, an insert given id 12 by the identity column returns 12.
            Using cmd As New SqlCommand("INSERT INTO AppRoles (RoleName, IsActive) VALUES (@RoleName, @IsActive); SELECT CAST(SCOPE_IDENTITY() AS int);", conn)
                cmd.Parameters.AddWithValue("@RoleName", roleName.Trim())
                cmd.Parameters.AddWithValue("@IsActive", isActive)
                Return Convert.ToInt32(cmd.ExecuteScalar(), CultureInfo.InvariantCulture)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Returns menu entries ordered by SortOrder, with MenuTitle breaking ties. A NULL
    ''' PermissionKey column is read through Convert.ToString and becomes an empty string.
    ''' </summary>
    Public Function GetMenuConfigurations() As List(Of AppMenuConfigurationRecord)
        Dim result As New List(Of AppMenuConfigurationRecord)()

        Using conn As SqlConnection = DatabaseFactory.CreateConnection()
            Using cmd As New SqlCommand("SELECT MenuKey, MenuTitle, MenuUrl, PermissionKey, IsEnabled, SortOrder FROM AppMenuConfigurations ORDER BY SortOrder, MenuTitle", conn)
                conn.Open()
                Using reader As SqlDataReader = cmd.ExecuteReader()
                    While reader.Read()
                        result.Add(New AppMenuConfigurationRecord With {
                            .MenuKey = Convert.ToString(reader("MenuKey"), CultureInfo.InvariantCulture),
                            .MenuTitle = Convert.ToString(reader("MenuTitle"), CultureInfo.InvariantCulture),
                            .MenuUrl = Convert.ToString(reader("MenuUrl"), CultureInfo.InvariantCulture),
                            .PermissionKey = Convert.ToString(reader("PermissionKey"), CultureInfo.InvariantCulture),
                            .IsEnabled = Convert.ToBoolean(reader("IsEnabled"), CultureInfo.InvariantCulture),
                            .SortOrder = Convert.ToInt32(reader("SortOrder"), CultureInfo.InvariantCulture)
                        })
                    End While
                End Using
            End Using
        End Using

        Return result
    End Function

    ''' <summary>
    ''' Applies permission and enabled changes to existing menu entries by MenuKey, all in one
    ''' transaction. Title, URL and sort order are never written here. A MenuKey with no matching
    ''' row updates nothing and raises no error.
    ''' </summary>
    Public Sub SaveMenuConfigurations(configurations As IEnumerable(Of AppMenuConfigurationRecord))
        Using conn As SqlConnection = DatabaseFactory.CreateConnection()
            conn.Open()

            Using tran As SqlTransaction = conn.BeginTransaction()
                Try
                    For Each configuration As AppMenuConfigurationRecord In configurations
                        Using cmd As New SqlCommand("UPDATE AppMenuConfigurations SET PermissionKey=@PermissionKey, IsEnabled=@IsEnabled WHERE MenuKey=@MenuKey", conn, tran)
                            cmd.Parameters.AddWithValue("@MenuKey", configuration.MenuKey)
                            ' Blank or whitespace keys are stored as NULL, the same state
                            ' GetMenuConfigurations reads back as an empty string. The CType to
                            ' Object lets the If operator return either DBNull or the string.
                            cmd.Parameters.AddWithValue("@PermissionKey", If(String.IsNullOrWhiteSpace(configuration.PermissionKey), DBNull.Value, CType(configuration.PermissionKey, Object)))
                            cmd.Parameters.AddWithValue("@IsEnabled", configuration.IsEnabled)
                            cmd.ExecuteNonQuery()
                        End Using
                    Next

                    ' The commit happens only after every row is updated. Any failure goes to the
                    ' Catch, which undoes all earlier rows in this call, so the menu set is never
                    ' left half-saved.
                    tran.Commit()
                Catch
                    tran.Rollback()
                    Throw
                End Try
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Resolves a user's roles through a chain of fallbacks. First come explicit roles for the
    ''' given branch. Then come the user's global roles, but only if the user has no branch roles
    ''' anywhere. Then come catalogue roles whose name equals the default for legacyCategoryId. Last
    ''' comes a synthetic role with RoleId 0. The first step that yields anything wins.
    ''' </summary>
    Public Function GetRolesForUser(userId As Integer, legacyCategoryId As Integer, Optional branchId As Integer = 0) As List(Of AppRoleRecord)
        Dim roles As List(Of AppRoleRecord) = GetExplicitRolesForUser(userId, branchId)
        ' The global list is consulted only for users with no branch assignments at all. Example:
        ' branchId 3, no roles at branch 3, but a role at branch 5. HasAnyBranchRoles is True, so
        ' the global AppUserRoles list is skipped and the default-name path is used instead.
        If roles.Count = 0 AndAlso branchId > 0 AndAlso Not HasAnyBranchRoles(userId) Then
            roles = GetExplicitRolesForUser(userId, 0)
        End If

        If roles.Count > 0 Then
            Return roles
        End If

        Dim defaultRoleName As String = GetDefaultRoleName(legacyCategoryId)
        If String.IsNullOrWhiteSpace(defaultRoleName) Then
            Return roles
        End If

        ' The match is case-insensitive and runs against all roles, including inactive ones,
        ' because GetRoles does not filter on IsActive. Several roles sharing the name would all
        ' be returned.
        Dim matchedRoles = GetRoles().Where(Function(item) String.Equals(item.RoleName, defaultRoleName, StringComparison.OrdinalIgnoreCase)).ToList()
        If matchedRoles.Count > 0 Then
            Return matchedRoles
        End If

        ' When the catalogue has no role with the default name, a role with RoleId 0 is
        ' fabricated. GetPermissionKeysForUser recognises id 0 and falls back to the hard-coded
        ' keys for that name.
        roles.Add(New AppRoleRecord With {
            .RoleId = 0,
            .RoleName = defaultRoleName,
            .IsActive = True
        })

        Return roles
    End Function

    ''' <summary>
    ''' Produces the distinct permission keys for a user by resolving roles with GetRolesForUser and
    ''' then reading the role-permission links for the real role ids.
    ''' </summary>
    Public Function GetPermissionKeysForUser(userId As Integer, legacyCategoryId As Integer, Optional branchId As Integer = 0) As List(Of String)
        Dim roles = GetRolesForUser(userId, legacyCategoryId, branchId)
        If roles.Count = 0 Then
            Return New List(Of String)()
        End If

        ' Only ids above zero can appear in the link table, so synthetic roles are dropped here.
        ' When nothing remains, which is the synthetic-role case, permissions come from the
        ' name-based defaults instead of the database.
        Dim roleIds As List(Of Integer) = roles.Where(Function(item) item.RoleId > 0).Select(Function(item) item.RoleId).Distinct().ToList()
        If roleIds.Count = 0 Then
            Return GetDefaultPermissionKeys(roles.Select(Function(item) item.RoleName))
        End If

        ' Builds one named parameter per role id so the IN list stays parameterised. For role ids
        ' {4, 7} the clause becomes IN (@RoleId0,@RoleId1), with @RoleId0=4 and @RoleId1=7.
        ' roleIds is never empty here, so IN () is never produced.
        Dim parameterNames As New List(Of String)()
        For index As Integer = 0 To roleIds.Count - 1
            parameterNames.Add("@RoleId" & index.ToString(CultureInfo.InvariantCulture))
        Next

        ' DISTINCT collapses a key granted by several of the user's roles into one entry.
        Dim sql As String = "SELECT DISTINCT p.PermissionKey FROM AppPermissions p INNER JOIN AppRolePermissions rp ON rp.PermissionId = p.PermissionId WHERE rp.RoleId IN (" & String.Join(",", parameterNames.ToArray()) & ")"
        Dim items As New List(Of String)()

        Using conn As SqlConnection = DatabaseFactory.CreateConnection()
            Using cmd As New SqlCommand(sql, conn)
                For index As Integer = 0 To roleIds.Count - 1
                    cmd.Parameters.AddWithValue(parameterNames(index), roleIds(index))
                Next

                conn.Open()
                Using reader As SqlDataReader = cmd.ExecuteReader()
                    While reader.Read()
                        items.Add(Convert.ToString(reader("PermissionKey"), CultureInfo.InvariantCulture))
                    End While
                End Using
            End Using
        End Using

        Return items
    End Function

    ''' <summary>
    ''' Lists all non-deleted logins with account display name, status name, branch assignments and
    ''' role names. For each login row it runs further queries on separate connections while this
    ''' reader stays open, so the work grows with the number of logins.
    ''' </summary>
    Public Function GetUsers() As List(Of ManagedLoginRecord)
        Dim result As New List(Of ManagedLoginRecord)()

        Using conn As SqlConnection = DatabaseFactory.CreateConnection()
            ' ISNULL defaults the discount and bonus flags to 0, and DisplayName falls back to the
            ' login name when no account row matches. The LEFT JOINs keep logins whose account or
            ' status is missing.
            Using cmd As New SqlCommand(
                "SELECT l.LoginId, l.LoginName, l.EnterpriseId, l.BranchId, l.AccountId, l.LoginCategory, l.OTPVerification, l.Status, l.Deleted, ISNULL(l.MaxSalesDiscountPercent, 0) AS MaxSalesDiscountPercent, ISNULL(l.AllowBonusItems, 0) AS AllowBonusItems, ISNULL(a.Name, l.LoginName) AS DisplayName, ISNULL(s.Name, '') AS StatusName " &
                "FROM Logins l " &
                "LEFT JOIN Accounts a ON a.Id = l.AccountId " &
                "LEFT JOIN LoginStatusList s ON s.Id = l.Status " &
                "WHERE l.Deleted = 0 " &
                "ORDER BY l.LoginName",
                conn)
                conn.Open()
                Using reader As SqlDataReader = cmd.ExecuteReader()
                    While reader.Read()
                        Dim loginId As Integer = Convert.ToInt32(reader("LoginId"), CultureInfo.InvariantCulture)
                        Dim legacyCategoryId As Integer = SafeInt(reader("LoginCategory"))
                        ' Passing the login's own EnterpriseId and BranchId lets
                        ' GetBranchAssignments synthesise a default-branch entry for logins with
                        ' no stored branch roles.
                        Dim branchAssignments = GetBranchAssignments(loginId, SafeInt(reader("EnterpriseId")), SafeInt(reader("BranchId")), legacyCategoryId)
                        ' Role names are shown per branch, for example "Main - Cashier". Only when
                        ' there are no branch assignments does the list fall back to plain role
                        ' names from GetRolesForUser.
                        Dim roleNames = branchAssignments.Select(Function(item) item.BranchName & " - " & item.RoleName).Distinct().ToList()
                        If roleNames.Count = 0 Then
                            roleNames = GetRolesForUser(loginId, legacyCategoryId).Select(Function(item) item.RoleName).Distinct().ToList()
                        End If

                        result.Add(New ManagedLoginRecord With {
                            .LoginId = loginId,
                            .LoginName = Convert.ToString(reader("LoginName"), CultureInfo.InvariantCulture),
                            .DisplayName = Convert.ToString(reader("DisplayName"), CultureInfo.InvariantCulture),
                            .EnterpriseId = SafeInt(reader("EnterpriseId")),
                            .BranchId = SafeInt(reader("BranchId")),
                            .AccountId = SafeInt(reader("AccountId")),
                            .LoginCategoryId = legacyCategoryId,
                            .StatusId = SafeInt(reader("Status")),
                            .StatusName = Convert.ToString(reader("StatusName"), CultureInfo.InvariantCulture),
                            .RequiresOtp = SafeBool(reader("OTPVerification")),
                            .MaxSalesDiscountPercent = SafeDecimal(reader("MaxSalesDiscountPercent")),
                            .AllowBonusItems = SafeBool(reader("AllowBonusItems")),
                            .Deleted = SafeBool(reader("Deleted")),
                            .RoleIds = branchAssignments.Select(Function(item) item.RoleId).Distinct().Where(Function(id) id > 0).ToList(),
                            .RoleNames = roleNames,
                            .BranchAssignments = branchAssignments
                        })
                    End While
                End Using
            End Using
        End Using

        Return result
    End Function

    ''' <summary>
    ''' Builds the whole user list and picks one entry. Deleted logins and unknown ids both give
    ''' Nothing, because GetUsers excludes Deleted rows.
    ''' </summary>
    Public Function GetUserById(loginId As Integer) As ManagedLoginRecord
        Return GetUsers().FirstOrDefault(Function(item) item.LoginId = loginId)
    End Function

    ''' <summary>
    ''' Merges accounts and expense categories into one lookup. Expense ids are negated so they
    ''' cannot clash with account ids: expense category 12 appears as -12, labelled "Expense: " plus
    ''' its name. The ORDER BY sorts the combined result by name.
    ''' </summary>
    Public Function GetAccounts() As List(Of LookupItemRecord)
        Return GetLookup("SELECT Id, [Name] FROM Accounts WHERE Deleted = 0 AND Inactive = 0 UNION ALL SELECT -Id AS Id, 'Expense: ' + [Name] AS [Name] FROM ExpenseCategories WHERE Deleted = 0 ORDER BY [Name]", "Id", "Name")
    End Function

    ''' <summary>
    ''' Statuses are ordered by Id rather than name, so the lookup keeps the table's numeric order.
    ''' </summary>
    Public Function GetLoginStatuses() As List(Of LookupItemRecord)
        Return GetLookup("SELECT Id, [Name] FROM LoginStatusList WHERE Deleted = 0 ORDER BY Id", "Id", "Name")
    End Function

    ''' <summary>
    ''' Lists the non-deleted branches of one enterprise as id/name pairs. An enterprise with no
    ''' branches gives an empty list, and callers then label branches as "Branch " plus the id.
    ''' </summary>
    Public Function GetBranchOptions(enterpriseId As Integer) As List(Of LookupItemRecord)
        Dim result As New List(Of LookupItemRecord)()

        Using conn As SqlConnection = DatabaseFactory.CreateConnection()
            Using cmd As New SqlCommand("SELECT BranchId, BranchName FROM AppBranches WHERE Deleted = 0 AND EnterpriseId = @EnterpriseId ORDER BY BranchName", conn)
                cmd.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                conn.Open()
                Using reader As SqlDataReader = cmd.ExecuteReader()
                    While reader.Read()
                        result.Add(New LookupItemRecord With {
                            .Id = Convert.ToInt32(reader("BranchId"), CultureInfo.InvariantCulture),
                            .Name = Convert.ToString(reader("BranchName"), CultureInfo.InvariantCulture)
                        })
                    End While
                End Using
            End Using
        End Using

        Return result
    End Function

    ''' <summary>
    ''' Returns the branches a user may work in, ordered by branch name. When GetBranchAssignments
    ''' returns nothing it builds one entry for defaultBranchId.
    ''' </summary>
    Public Function GetAccessibleBranchesForUser(userId As Integer, enterpriseId As Integer, defaultBranchId As Integer, legacyCategoryId As Integer) As List(Of BranchAccessRecord)
        Dim assignments = GetBranchAssignments(userId, enterpriseId, defaultBranchId, legacyCategoryId)
        ' OrderBy uses BranchName, which GetBranchAssignments has already filled for every entry,
        ' so no entry sorts as Nothing.
        If assignments.Count > 0 Then
            Return assignments.OrderBy(Function(item) item.BranchName).ToList()
        End If

        ' Reached only when GetBranchAssignments found no rows and defaultBranchId is not
        ' positive, because for a positive id it adds its own fallback entry. The entry then
        ' carries that id, for example BranchId 0 named "Branch 0".
        Dim branchOption = GetBranchOptions(enterpriseId).FirstOrDefault(Function(item) item.Id = defaultBranchId)
        Dim role = GetRolesForUser(userId, legacyCategoryId).FirstOrDefault()
        assignments.Add(New BranchAccessRecord With {
            .EnterpriseId = enterpriseId,
            .BranchId = defaultBranchId,
            .BranchName = If(branchOption Is Nothing, "Branch " & defaultBranchId.ToString(CultureInfo.InvariantCulture), branchOption.Name),
            .RoleId = If(role Is Nothing, 0, role.RoleId),
            .RoleName = If(role Is Nothing, GetDefaultRoleName(legacyCategoryId), role.RoleName)
        })
        Return assignments
    End Function

    ''' <summary>
    ''' Inserts a login when record.LoginId is zero or less, otherwise updates it. It then syncs the
    ''' AppUsers row, global roles and branch roles, all in one transaction, and returns the login
    ''' id. The record is modified in place: BranchAssignments, RoleIds, RoleNames and possibly
    ''' BranchId are replaced with normalised values.
    ''' </summary>
    Public Function SaveUser(record As ManagedLoginRecord, performedBy As UserIdentity) As Integer
        If record Is Nothing Then
            Throw New ArgumentNullException(NameOf(record))
        End If

        Using conn As SqlConnection = DatabaseFactory.CreateConnection()
            conn.Open()
            Using tran As SqlTransaction = conn.BeginTransaction()
                Try
                    Dim loginId As Integer = record.LoginId
                    ' Normalisation must come first. It fills record.RoleIds and, when missing,
                    ' record.BranchId, and both ResolveLegacyCategoryId and the insert parameters
                    ' read those values. The role and branch lookups inside it use their own
                    ' connections, outside this transaction.
                    Dim normalizedAssignments = NormalizeBranchAssignments(record, conn, tran)
                    record.BranchAssignments = normalizedAssignments
                    Dim legacyCategoryId As Integer = ResolveLegacyCategoryId(record, normalizedAssignments, conn, tran)

                    If loginId <= 0 Then
                        ' The UPDLOCK, HOLDLOCK read in GetNextLoginId keeps its locks until this
                        ' transaction ends. A concurrent SaveUser computing the next id waits
                        ' rather than reading the same maximum.
                        loginId = GetNextLoginId(conn, tran)

                        Using insertCommand As New SqlCommand(
                            "INSERT INTO Logins (EnterpriseId, BranchId, LoginId, LoginName, [Password], LoginCategory, AccountId, EntryBackDaysLimit, OTPVerification, [Status], MaxSalesDiscountPercent, AllowBonusItems, EntryTime, ModifiedTime, Deleted) " &
                            "VALUES (@EnterpriseId, @BranchId, @LoginId, @LoginName, @Password, @LoginCategory, @AccountId, @EntryBackDaysLimit, @OTPVerification, @Status, @MaxSalesDiscountPercent, @AllowBonusItems, @EntryTime, @ModifiedTime, 0)",
                            conn,
                            tran)
                            FillUserParameters(insertCommand, record, performedBy, loginId, legacyCategoryId, True)
                            insertCommand.ExecuteNonQuery()
                        End Using
                    Else
                        ' The update never touches EnterpriseId, BranchId, EntryBackDaysLimit or
                        ' EntryTime. Those are set only on insert.
                        Dim sql As String = "UPDATE Logins SET LoginName=@LoginName, LoginCategory=@LoginCategory, AccountId=@AccountId, OTPVerification=@OTPVerification, [Status]=@Status, MaxSalesDiscountPercent=@MaxSalesDiscountPercent, AllowBonusItems=@AllowBonusItems, ModifiedTime=@ModifiedTime"
                        ' A blank password leaves the stored one unchanged on update. The SET
                        ' clause gains the column only when a value was supplied.
                        If Not String.IsNullOrWhiteSpace(record.Password) Then
                            sql &= ", [Password]=@Password"
                        End If
                        sql &= " WHERE LoginId=@LoginId"

                        Using updateCommand As New SqlCommand(sql, conn, tran)
                            FillUserParameters(updateCommand, record, performedBy, loginId, legacyCategoryId, False)
                            updateCommand.ExecuteNonQuery()
                        End Using
                    End If

                    ' Runs after the Logins write and before the role tables are rewritten, all
                    ' inside the transaction. A failure in any step rolls back the login change
                    ' too.
                    EnsureAppUserMirror(conn, tran, loginId, record)
                    ' Global roles are derived from the normalised branch assignments. A user
                    ' saved with no valid assignments ends up with no global roles either.
                    SaveUserRoles(conn, tran, loginId, normalizedAssignments.Select(Function(item) item.RoleId))
                    ' Branch roles are replaced only within one enterprise. That enterprise is the
                    ' record's, else the acting user's, else 1, the same order FillUserParameters
                    ' uses for the inserted EnterpriseId.
                    SaveUserBranchRoles(conn, tran, loginId, If(record.EnterpriseId > 0, record.EnterpriseId, If(performedBy Is Nothing, 1, performedBy.EnterpriseId)), normalizedAssignments)
                    tran.Commit()
                    Return loginId
                Catch
                    tran.Rollback()
                    Throw
                End Try
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Replaces a role's permission set. Every existing link is deleted, then one row per given id
    ''' is inserted, all in one transaction. A Nothing or empty sequence leaves the role with no
    ''' permissions.
    ''' </summary>
    Public Sub SaveRolePermissions(roleId As Integer, permissionIds As IEnumerable(Of Integer))
        Using conn As SqlConnection = DatabaseFactory.CreateConnection()
            conn.Open()

            Using tran As SqlTransaction = conn.BeginTransaction()
                Try
                    Using deleteCommand As New SqlCommand("DELETE FROM AppRolePermissions WHERE RoleId = @RoleId", conn, tran)
                        deleteCommand.Parameters.AddWithValue("@RoleId", roleId)
                        deleteCommand.ExecuteNonQuery()
                    End Using

                    ' Ids are not de-duplicated here, so each id is inserted as many times as it
                    ' appears in the sequence.
                    For Each permissionId As Integer In If(permissionIds, Enumerable.Empty(Of Integer)())
                        Using insertCommand As New SqlCommand("INSERT INTO AppRolePermissions (RoleId, PermissionId) VALUES (@RoleId, @PermissionId)", conn, tran)
                            insertCommand.Parameters.AddWithValue("@RoleId", roleId)
                            insertCommand.Parameters.AddWithValue("@PermissionId", permissionId)
                            insertCommand.ExecuteNonQuery()
                        End Using
                    Next

                    tran.Commit()
                Catch
                    tran.Rollback()
                    Throw
                End Try
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Overwrites the password of a non-deleted login without checking the old one. False means no
    ''' row matched, meaning the id is unknown or the login is deleted.
    ''' </summary>
    Public Function ResetPassword(loginId As Integer, newPassword As String) As Boolean
        Using conn As SqlConnection = DatabaseFactory.CreateConnection()
            Using cmd As New SqlCommand("UPDATE Logins SET [Password]=@Password, ModifiedTime=@ModifiedTime WHERE LoginId=@LoginId AND Deleted=0", conn)
                cmd.Parameters.AddWithValue("@Password", newPassword)
                cmd.Parameters.AddWithValue("@ModifiedTime", DateTime.Now)
                cmd.Parameters.AddWithValue("@LoginId", loginId)
                conn.Open()
                Return cmd.ExecuteNonQuery() > 0
            End Using
        End Using
    End Function

    ''' <summary>
    ''' The current password is part of the WHERE, so the update applies only when it matches the
    ''' stored value exactly. False covers a wrong current password, an unknown id and a deleted
    ''' login alike, and the caller cannot tell them apart.
    ''' </summary>
    Public Function ChangeOwnPassword(loginId As Integer, currentPassword As String, newPassword As String) As Boolean
        Using conn As SqlConnection = DatabaseFactory.CreateConnection()
            Using cmd As New SqlCommand("UPDATE Logins SET [Password]=@NewPassword, ModifiedTime=@ModifiedTime WHERE LoginId=@LoginId AND [Password]=@CurrentPassword AND Deleted=0", conn)
                cmd.Parameters.AddWithValue("@NewPassword", newPassword)
                cmd.Parameters.AddWithValue("@ModifiedTime", DateTime.Now)
                cmd.Parameters.AddWithValue("@LoginId", loginId)
                cmd.Parameters.AddWithValue("@CurrentPassword", currentPassword)
                conn.Open()
                Return cmd.ExecuteNonQuery() > 0
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Runs the given SQL text as-is and maps two named columns to id/name pairs. Callers in this
    ''' class pass fixed SQL strings only.
    ''' </summary>
    Private Function GetLookup(sql As String, idField As String, nameField As String) As List(Of LookupItemRecord)
        Dim result As New List(Of LookupItemRecord)()

        Using conn As SqlConnection = DatabaseFactory.CreateConnection()
            Using cmd As New SqlCommand(sql, conn)
                conn.Open()
                Using reader As SqlDataReader = cmd.ExecuteReader()
                    While reader.Read()
                        result.Add(New LookupItemRecord With {
                            .Id = Convert.ToInt32(reader(idField), CultureInfo.InvariantCulture),
                            .Name = Convert.ToString(reader(nameField), CultureInfo.InvariantCulture)
                        })
                    End While
                End Using
            End Using
        End Using

        Return result
    End Function

    ''' <summary>
    ''' Reads the active roles a user holds explicitly. A positive branchId reads branch-scoped
    ''' links from AppUserBranchRoles for that branch in any enterprise. Otherwise it reads the
    ''' global AppUserRoles links. Inactive roles are excluded in both cases.
    ''' </summary>
    Private Function GetExplicitRolesForUser(userId As Integer, branchId As Integer) As List(Of AppRoleRecord)
        Dim sql As String
        If branchId > 0 Then
            sql = "SELECT r.RoleId, r.RoleName, r.IsActive FROM AppRoles r INNER JOIN AppUserBranchRoles ur ON ur.RoleId = r.RoleId WHERE ur.UserId=@UserId AND ur.BranchId=@BranchId AND r.IsActive=1 ORDER BY r.RoleName"
        Else
            sql = "SELECT r.RoleId, r.RoleName, r.IsActive FROM AppRoles r INNER JOIN AppUserRoles ur ON ur.RoleId = r.RoleId WHERE ur.UserId=@UserId AND r.IsActive=1 ORDER BY r.RoleName"
        End If

        Dim items As New List(Of AppRoleRecord)()

        Using conn As SqlConnection = DatabaseFactory.CreateConnection()
            Using cmd As New SqlCommand(sql, conn)
                cmd.Parameters.AddWithValue("@UserId", userId)
                ' The @BranchId parameter is added only for the branch query, matching the SQL
                ' text chosen above.
                If branchId > 0 Then
                    cmd.Parameters.AddWithValue("@BranchId", branchId)
                End If
                conn.Open()
                Using reader As SqlDataReader = cmd.ExecuteReader()
                    While reader.Read()
                        items.Add(New AppRoleRecord With {
                            .RoleId = Convert.ToInt32(reader("RoleId"), CultureInfo.InvariantCulture),
                            .RoleName = Convert.ToString(reader("RoleName"), CultureInfo.InvariantCulture),
                            .IsActive = Convert.ToBoolean(reader("IsActive"), CultureInfo.InvariantCulture)
                        })
                    End While
                End Using
            End Using
        End Using

        Return items
    End Function

    ''' <summary>
    ''' Checks whether the user has a branch-role row in any enterprise or branch. ExecuteScalar
    ''' returns Nothing when the query yields no row, which becomes False.
    ''' </summary>
    Private Function HasAnyBranchRoles(userId As Integer) As Boolean
        Using conn As SqlConnection = DatabaseFactory.CreateConnection()
            Using cmd As New SqlCommand("SELECT TOP 1 1 FROM AppUserBranchRoles WHERE UserId=@UserId", conn)
                cmd.Parameters.AddWithValue("@UserId", userId)
                conn.Open()
                Return cmd.ExecuteScalar() IsNot Nothing
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Maps a login category number to a role name: 1 and 2 give Admin, 3 and 4 give Manager, 5
    ''' gives Cashier, and any other value, including 0, gives Manager.
    ''' </summary>
    Private Function GetDefaultRoleName(legacyCategoryId As Integer) As String
        Select Case legacyCategoryId
            Case 1, 2
                Return "Admin"
            Case 3, 4
                Return "Manager"
            Case 5
                Return "Cashier"
            Case Else
                Return "Manager"
        End Select
    End Function

    ''' <summary>
    ''' Builds permission keys from role names alone, for users whose roles are not stored in the
    ''' database. The HashSet ignores case and duplicates, so ["cashier", "Manager"] yields the
    ''' Manager keys once, with the shared keys such as DASHBOARD_VIEW appearing a single time.
    ''' Unknown names add nothing, and a Nothing sequence gives an empty list.
    ''' </summary>
    Friend Function GetDefaultPermissionKeys(roleNames As IEnumerable(Of String)) As List(Of String)
        Dim permissionKeys As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

        For Each roleName As String In If(roleNames, Enumerable.Empty(Of String)())
            ' Admin receives every key SecurityBootstrapService lists, so this branch widens
            ' whenever that list grows.
            If String.Equals(roleName, "Admin", StringComparison.OrdinalIgnoreCase) Then
                For Each permissionKey As String In SecurityBootstrapService.AllPermissionKeys
                    permissionKeys.Add(permissionKey)
                Next
            ElseIf String.Equals(roleName, "Manager", StringComparison.OrdinalIgnoreCase) Then
                For Each permissionKey As String In {
                    "DASHBOARD_VIEW", "CUSTOMER_VIEW", "SUPPLIER_VIEW", "EMPLOYEE_VIEW",
                    "PRODUCT_VIEW", "PURCHASE_VIEW", "PURCHASE_REPORT_VIEW", "SALES_VIEW",
                    "SALES_HISTORY_VIEW", "SALES_RETURN_VIEW", "REPORTS_VIEW",
                    "PRODUCT_EDIT", "PURCHASE_POST", "PASSWORD_RESET"
                }
                    permissionKeys.Add(permissionKey)
                Next
            ElseIf String.Equals(roleName, "Cashier", StringComparison.OrdinalIgnoreCase) Then
                For Each permissionKey As String In {
                    "DASHBOARD_VIEW", "SALES_VIEW", "SALES_HISTORY_VIEW",
                    "SALES_RETURN_VIEW", "PASSWORD_RESET"
                }
                    permissionKeys.Add(permissionKey)
                Next
            ElseIf String.Equals(roleName, "Inventory", StringComparison.OrdinalIgnoreCase) Then
                For Each permissionKey As String In {
                    "DASHBOARD_VIEW", "SUPPLIER_VIEW", "PRODUCT_VIEW", "PURCHASE_VIEW",
                    "PURCHASE_REPORT_VIEW", "REPORTS_VIEW", "PRODUCT_EDIT", "PURCHASE_POST",
                    "PASSWORD_RESET"
                }
                    permissionKeys.Add(permissionKey)
                Next
            End If
        Next

        Return permissionKeys.ToList()
    End Function

    ''' <summary>
    ''' Derives the numeric LoginCategory stored on Logins from the user's roles. The first match in
    ''' the order Admin, Manager, Inventory, Cashier decides, giving 1, 3, 4 or 5. Example: roles
    ''' Cashier and Manager give 3.
    ''' </summary>
    Private Function ResolveLegacyCategoryId(record As ManagedLoginRecord, branchAssignments As IEnumerable(Of BranchAccessRecord), connection As SqlConnection, transaction As SqlTransaction) As Integer
        Dim roleIds As List(Of Integer) = record.RoleIds
        ' Assignment role ids take precedence over record.RoleIds when any assignments exist.
        ' Assignments with role 0 are dropped.
        If branchAssignments IsNot Nothing AndAlso branchAssignments.Any() Then
            roleIds = branchAssignments.Select(Function(item) item.RoleId).Where(Function(id) id > 0).Distinct().ToList()
        End If

        ' Names are looked up in the full catalogue, so an inactive role still counts toward the
        ' category.
        Dim roleNames As List(Of String) = GetRoles().Where(Function(item) roleIds.Contains(item.RoleId)).Select(Function(item) item.RoleName).ToList()

        If roleNames.Any(Function(name) String.Equals(name, "Admin", StringComparison.OrdinalIgnoreCase)) Then
            Return 1
        End If

        If roleNames.Any(Function(name) String.Equals(name, "Manager", StringComparison.OrdinalIgnoreCase)) Then
            Return 3
        End If

        If roleNames.Any(Function(name) String.Equals(name, "Inventory", StringComparison.OrdinalIgnoreCase)) Then
            Return 4
        End If

        If roleNames.Any(Function(name) String.Equals(name, "Cashier", StringComparison.OrdinalIgnoreCase)) Then
            Return 5
        End If

        ' With no recognised role name, an existing login keeps its stored category. A new login,
        ' or one whose stored category is NULL, falls through to 5.
        If record.LoginId > 0 Then
            Using cmd As New SqlCommand("SELECT TOP 1 LoginCategory FROM Logins WHERE LoginId=@LoginId", connection, transaction)
                cmd.Parameters.AddWithValue("@LoginId", record.LoginId)
                Dim value As Object = cmd.ExecuteScalar()
                If value IsNot Nothing AndAlso value IsNot DBNull.Value Then
                    Return Convert.ToInt32(value, CultureInfo.InvariantCulture)
                End If
            End Using
        End If

        Return 5
    End Function

    ''' <summary>
    ''' Reads the user's stored branch-role rows for one enterprise, ordered by branch and then
    ''' role. The INNER JOIN drops rows whose role no longer exists. The LEFT JOIN keeps rows whose
    ''' branch is missing, with a NULL name that Convert.ToString turns into an empty string.
    ''' </summary>
    Private Function GetBranchAssignments(userId As Integer, enterpriseId As Integer, defaultBranchId As Integer, legacyCategoryId As Integer) As List(Of BranchAccessRecord)
        Dim result As New List(Of BranchAccessRecord)()

        Using conn As SqlConnection = DatabaseFactory.CreateConnection()
            Using cmd As New SqlCommand(
                "SELECT ubr.EnterpriseId, ubr.BranchId, b.BranchName, ubr.RoleId, r.RoleName " &
                "FROM AppUserBranchRoles ubr " &
                "INNER JOIN AppRoles r ON r.RoleId = ubr.RoleId " &
                "LEFT JOIN AppBranches b ON b.EnterpriseId = ubr.EnterpriseId AND b.BranchId = ubr.BranchId " &
                "WHERE ubr.UserId = @UserId AND ubr.EnterpriseId = @EnterpriseId " &
                "ORDER BY b.BranchName, r.RoleName",
                conn)
                cmd.Parameters.AddWithValue("@UserId", userId)
                cmd.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                conn.Open()
                Using reader As SqlDataReader = cmd.ExecuteReader()
                    While reader.Read()
                        result.Add(New BranchAccessRecord With {
                            .EnterpriseId = SafeInt(reader("EnterpriseId")),
                            .BranchId = SafeInt(reader("BranchId")),
                            .BranchName = Convert.ToString(reader("BranchName"), CultureInfo.InvariantCulture),
                            .RoleId = SafeInt(reader("RoleId")),
                            .RoleName = Convert.ToString(reader("RoleName"), CultureInfo.InvariantCulture)
                        })
                    End While
                End Using
            End Using
        End Using

        ' With no stored rows and a positive default branch, one entry is synthesised from the
        ' user's first resolved role, or from the default role name with RoleId 0. Because of
        ' this, callers only see an empty list when defaultBranchId is zero or less.
        If result.Count = 0 AndAlso defaultBranchId > 0 Then
            Dim branchOption = GetBranchOptions(enterpriseId).FirstOrDefault(Function(item) item.Id = defaultBranchId)
            Dim role = GetRolesForUser(userId, legacyCategoryId).FirstOrDefault()
            result.Add(New BranchAccessRecord With {
                .EnterpriseId = enterpriseId,
                .BranchId = defaultBranchId,
                .BranchName = If(branchOption Is Nothing, Nothing, branchOption.Name),
                .RoleId = If(role Is Nothing, 0, role.RoleId),
                .RoleName = If(role Is Nothing, GetDefaultRoleName(legacyCategoryId), role.RoleName)
            })
        End If

        ' Any branch without a name, from the LEFT JOIN or from a default branch missing in
        ' AppBranches, is labelled by id. For example, branch 7 becomes "Branch 7".
        For Each assignment In result
            If String.IsNullOrWhiteSpace(assignment.BranchName) Then
                assignment.BranchName = "Branch " & assignment.BranchId.ToString(CultureInfo.InvariantCulture)
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' Cleans the record's branch assignments before saving. It drops null entries and entries
    ''' whose branch or role is not positive, keeps the first entry per branch, and stamps
    ''' enterprise, branch name and role name onto each. It then rewrites record.RoleIds,
    ''' record.RoleNames and, when unset, record.BranchId from the result.
    ''' </summary>
    Private Function NormalizeBranchAssignments(record As ManagedLoginRecord, connection As SqlConnection, transaction As SqlTransaction) As List(Of BranchAccessRecord)
        Dim branchOptions As List(Of LookupItemRecord) = GetBranchOptions(If(record.EnterpriseId > 0, record.EnterpriseId, 1))
        ' ToDictionary throws if the catalogue returns two roles with the same RoleId. That
        ' exception surfaces inside SaveUser's Try and rolls the save back.
        Dim roleLookup As Dictionary(Of Integer, AppRoleRecord) = GetRoles().ToDictionary(Function(item) item.RoleId)

        ' Group By keeps only the first assignment per branch. Example: (branch 2, role 5),
        ' (branch 2, role 6), (branch 3, role 0) reduces to just (branch 2, role 5).
        Dim assignments As List(Of BranchAccessRecord) = (From item In If(record.BranchAssignments, New List(Of BranchAccessRecord)())
                                                          Where item IsNot Nothing AndAlso item.BranchId > 0 AndAlso item.RoleId > 0
                                                          Group By item.BranchId Into Group
                                                          Select Group.First()).ToList()

        For Each assignment In assignments
            assignment.EnterpriseId = If(record.EnterpriseId > 0, record.EnterpriseId, 1)
            Dim branchOption = branchOptions.FirstOrDefault(Function(item) item.Id = assignment.BranchId)
            assignment.BranchName = If(branchOption Is Nothing, "Branch " & assignment.BranchId.ToString(CultureInfo.InvariantCulture), branchOption.Name)
            ' A role id not in the catalogue keeps whatever RoleName the caller supplied, but its
            ' id is still saved.
            If roleLookup.ContainsKey(assignment.RoleId) Then
                assignment.RoleName = roleLookup(assignment.RoleId).RoleName
            End If
        Next

        ' With no usable assignments, the record's own BranchId and first RoleId form a single
        ' assignment. When that role id is not positive, nothing is added and the user is saved
        ' with no roles.
        If assignments.Count = 0 AndAlso record.BranchId > 0 Then
            Dim defaultRoleId As Integer = record.RoleIds.FirstOrDefault()
            Dim branchOption = branchOptions.FirstOrDefault(Function(item) item.Id = record.BranchId)
            If defaultRoleId > 0 Then
                assignments.Add(New BranchAccessRecord With {
                    .EnterpriseId = If(record.EnterpriseId > 0, record.EnterpriseId, 1),
                    .BranchId = record.BranchId,
                    .BranchName = If(branchOption Is Nothing, Nothing, branchOption.Name),
                    .RoleId = defaultRoleId,
                    .RoleName = If(roleLookup.ContainsKey(defaultRoleId), roleLookup(defaultRoleId).RoleName, String.Empty)
                })
            End If
        End If

        ' RoleIds and RoleNames now reflect the normalised assignments only. Any previous values
        ' on the record are replaced, and blank names are dropped.
        record.RoleIds = assignments.Select(Function(item) item.RoleId).Distinct().Where(Function(id) id > 0).ToList()
        record.RoleNames = assignments.Select(Function(item) item.RoleName).Distinct().Where(Function(name) Not String.IsNullOrWhiteSpace(name)).ToList()

        ' A record without a branch takes the branch of its first assignment, so the inserted
        ' BranchId matches an assigned branch.
        If record.BranchId <= 0 AndAlso assignments.Count > 0 Then
            record.BranchId = assignments(0).BranchId
        End If

        Return assignments
    End Function

    ''' <summary>
    ''' Converts a column value to Integer, treating DBNull or Nothing as 0.
    ''' </summary>
    Private Shared Function SafeInt(value As Object) As Integer
        If value Is Nothing OrElse value Is DBNull.Value Then
            Return 0
        End If
        Return Convert.ToInt32(value, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Converts a column value to Boolean, treating DBNull or Nothing as False.
    ''' </summary>
    Private Shared Function SafeBool(value As Object) As Boolean
        If value Is Nothing OrElse value Is DBNull.Value Then
            Return False
        End If
        Return Convert.ToBoolean(value, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Converts a column value to Decimal, treating DBNull or Nothing as 0.
    ''' </summary>
    Private Shared Function SafeDecimal(value As Object) As Decimal
        If value Is Nothing OrElse value Is DBNull.Value Then
            Return 0D
        End If
        Return Convert.ToDecimal(value, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Keeps an AppUsers row whose UserId equals the login id. An existing row is updated;
    ''' otherwise one is inserted with that explicit id. It runs on the caller's connection and
    ''' transaction, so it commits or rolls back with the login save.
    ''' </summary>
    Private Shared Sub EnsureAppUserMirror(connection As SqlConnection, transaction As SqlTransaction, loginId As Integer, record As ManagedLoginRecord)
        Dim existingCount As Integer
        Using cmd As New SqlCommand("SELECT COUNT(1) FROM AppUsers WHERE UserId = @UserId", connection, transaction)
            cmd.Parameters.AddWithValue("@UserId", loginId)
            existingCount = Convert.ToInt32(cmd.ExecuteScalar(), CultureInfo.InvariantCulture)
        End Using

        Dim displayName As String = If(String.IsNullOrWhiteSpace(record.DisplayName), record.LoginName, record.DisplayName)
        ' The mirror is active unless the status equals LegacyLoginStatus.Blocked or the record is
        ' flagged deleted.
        Dim isActive As Boolean = record.StatusId <> LegacyLoginStatus.Blocked AndAlso Not record.Deleted

        If existingCount > 0 Then
            Using cmd As New SqlCommand("UPDATE AppUsers SET UserName = @UserName, DisplayName = @DisplayName, IsActive = @IsActive WHERE UserId = @UserId", connection, transaction)
                cmd.Parameters.AddWithValue("@UserId", loginId)
                cmd.Parameters.AddWithValue("@UserName", record.LoginName)
                ' A blank display name is stored as NULL. displayName has already fallen back to
                ' LoginName, so this happens only when both are blank.
                cmd.Parameters.AddWithValue("@DisplayName", If(String.IsNullOrWhiteSpace(displayName), CType(DBNull.Value, Object), CType(displayName, Object)))
                cmd.Parameters.AddWithValue("@IsActive", isActive)
                cmd.ExecuteNonQuery()
            End Using
            Return
        End If

        ' When UserId is an identity column, SQL Server rejects explicit values unless
        ' IDENTITY_INSERT is on for the table. Turning it on is what lets the mirror reuse the
        ' login id.
        Dim allowIdentityInsert As Boolean = AppUsersHasIdentityKey(connection, transaction)
        If allowIdentityInsert Then
            Using identityCmd As New SqlCommand("SET IDENTITY_INSERT AppUsers ON;", connection, transaction)
                identityCmd.ExecuteNonQuery()
            End Using
        End If

        ' The Finally switches IDENTITY_INSERT off even when the insert fails. The setting lasts
        ' for the session and only one table per session may have it on, so leaving it on could
        ' make later identity inserts on another table fail.
        Try
            Using cmd As New SqlCommand("INSERT INTO AppUsers (UserId, UserName, DisplayName, PasswordHash, PasswordSalt, IsActive, CreatedOn, LastLoginOn) VALUES (@UserId, @UserName, @DisplayName, @PasswordHash, @PasswordSalt, @IsActive, @CreatedOn, @LastLoginOn)", connection, transaction)
                cmd.Parameters.AddWithValue("@UserId", loginId)
                cmd.Parameters.AddWithValue("@UserName", record.LoginName)
                cmd.Parameters.AddWithValue("@DisplayName", If(String.IsNullOrWhiteSpace(displayName), CType(DBNull.Value, Object), CType(displayName, Object)))
                ' Both binary columns receive zero-length values with an explicit VarBinary type
                ' rather than being left out of the insert.
                cmd.Parameters.Add("@PasswordHash", SqlDbType.VarBinary, 32).Value = New Byte(-1) {}
                cmd.Parameters.Add("@PasswordSalt", SqlDbType.VarBinary, 32).Value = New Byte(-1) {}
                cmd.Parameters.AddWithValue("@IsActive", isActive)
                cmd.Parameters.AddWithValue("@CreatedOn", DateTime.Now)
                cmd.Parameters.AddWithValue("@LastLoginOn", DBNull.Value)
                cmd.ExecuteNonQuery()
            End Using
        Finally
            If allowIdentityInsert Then
                Using identityCmd As New SqlCommand("SET IDENTITY_INSERT AppUsers OFF;", connection, transaction)
                    identityCmd.ExecuteNonQuery()
                End Using
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Reports whether AppUsers.UserId is an identity column. COLUMNPROPERTY returns NULL when the
    ''' table or column does not exist, and that case becomes False.
    ''' </summary>
    Private Shared Function AppUsersHasIdentityKey(connection As SqlConnection, transaction As SqlTransaction) As Boolean
        Using cmd As New SqlCommand("SELECT CONVERT(bit, COLUMNPROPERTY(OBJECT_ID('dbo.AppUsers'), 'UserId', 'IsIdentity'))", connection, transaction)
            Dim value As Object = cmd.ExecuteScalar()
            If value Is Nothing OrElse value Is DBNull.Value Then
                Return False
            End If

            Return Convert.ToBoolean(value, CultureInfo.InvariantCulture)
        End Using
    End Function

    ''' <summary>
    ''' Replaces the user's global role links: a delete, then one insert per distinct role id.
    ''' Distinct stops a role shared by two branch assignments from producing a duplicate row. A
    ''' Nothing sequence leaves the user with none.
    ''' </summary>
    Private Shared Sub SaveUserRoles(connection As SqlConnection, transaction As SqlTransaction, loginId As Integer, roleIds As IEnumerable(Of Integer))
        Using deleteCommand As New SqlCommand("DELETE FROM AppUserRoles WHERE UserId=@UserId", connection, transaction)
            deleteCommand.Parameters.AddWithValue("@UserId", loginId)
            deleteCommand.ExecuteNonQuery()
        End Using

        For Each roleId As Integer In If(roleIds, Enumerable.Empty(Of Integer)()).Distinct()
            Using insertCommand As New SqlCommand("INSERT INTO AppUserRoles (UserId, RoleId) VALUES (@UserId, @RoleId)", connection, transaction)
                insertCommand.Parameters.AddWithValue("@UserId", loginId)
                insertCommand.Parameters.AddWithValue("@RoleId", roleId)
                insertCommand.ExecuteNonQuery()
            End Using
        Next
    End Sub

    ''' <summary>
    ''' Replaces the user's branch roles within one enterprise only, so rows the user holds under
    ''' other enterprises are kept.
    ''' </summary>
    Private Shared Sub SaveUserBranchRoles(connection As SqlConnection, transaction As SqlTransaction, loginId As Integer, enterpriseId As Integer, branchAssignments As IEnumerable(Of BranchAccessRecord))
        Using deleteCommand As New SqlCommand("DELETE FROM AppUserBranchRoles WHERE UserId=@UserId AND EnterpriseId=@EnterpriseId", connection, transaction)
            deleteCommand.Parameters.AddWithValue("@UserId", loginId)
            deleteCommand.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
            deleteCommand.ExecuteNonQuery()
        End Using

        ' Applies the same filter and first-per-branch grouping as NormalizeBranchAssignments, so
        ' each branch gets at least one row with positive ids, even when callers pass raw
        ' assignments.
        For Each assignment In (From item In If(branchAssignments, Enumerable.Empty(Of BranchAccessRecord)())
                                Where item IsNot Nothing AndAlso item.BranchId > 0 AndAlso item.RoleId > 0
                                Group By item.BranchId Into Group
                                Select Group.First())
            Using insertCommand As New SqlCommand("INSERT INTO AppUserBranchRoles (EnterpriseId, UserId, BranchId, RoleId, EntryTime, ModifiedTime) VALUES (@EnterpriseId, @UserId, @BranchId, @RoleId, @EntryTime, @ModifiedTime)", connection, transaction)
                insertCommand.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                insertCommand.Parameters.AddWithValue("@UserId", loginId)
                insertCommand.Parameters.AddWithValue("@BranchId", assignment.BranchId)
                insertCommand.Parameters.AddWithValue("@RoleId", assignment.RoleId)
                insertCommand.Parameters.AddWithValue("@EntryTime", DateTime.Now)
                insertCommand.Parameters.AddWithValue("@ModifiedTime", DateTime.Now)
                insertCommand.ExecuteNonQuery()
            End Using
        Next
    End Sub

    ''' <summary>
    ''' Returns one more than the highest existing LoginId, or 1 when Logins is empty. For example,
    ''' a maximum of 41 gives 42. The lock hints only take effect because the command runs inside
    ''' the caller's transaction.
    ''' </summary>
    Private Shared Function GetNextLoginId(connection As SqlConnection, transaction As SqlTransaction) As Integer
        Using cmd As New SqlCommand("SELECT ISNULL(MAX(LoginId), 0) + 1 FROM Logins WITH (UPDLOCK, HOLDLOCK)", connection, transaction)
            Return Convert.ToInt32(cmd.ExecuteScalar(), CultureInfo.InvariantCulture)
        End Using
    End Function

    Private Shared Sub FillUserParameters(command As SqlCommand, record As ManagedLoginRecord, performedBy As UserIdentity, loginId As Integer, legacyCategory As Integer, isInsert As Boolean)
        command.Parameters.AddWithValue("@LoginId", loginId)
        command.Parameters.AddWithValue("@LoginName", record.LoginName)
        ' A blank password is sent as an empty string, never NULL. For updates the column is only
        ' assigned when a password was supplied.
        command.Parameters.AddWithValue("@Password", If(String.IsNullOrWhiteSpace(record.Password), String.Empty, record.Password))
        command.Parameters.AddWithValue("@LoginCategory", legacyCategory)
        ' An account id of zero or less is stored as NULL, meaning no linked account.
        command.Parameters.AddWithValue("@AccountId", If(record.AccountId <= 0, DBNull.Value, CType(record.AccountId, Object)))
        command.Parameters.AddWithValue("@OTPVerification", record.RequiresOtp)
        command.Parameters.AddWithValue("@Status", record.StatusId)
        ' Negative discounts are clamped to zero, so -5 is stored as 0. Positive values pass
        ' through unchanged.
        command.Parameters.AddWithValue("@MaxSalesDiscountPercent", Math.Max(record.MaxSalesDiscountPercent, 0D))
        command.Parameters.AddWithValue("@AllowBonusItems", record.AllowBonusItems)
        command.Parameters.AddWithValue("@ModifiedTime", DateTime.Now)

        ' Insert-only values fall back from the record, to the acting user, to 1. For example, a
        ' record with BranchId 0 saved by a user at branch 4 is inserted at branch 4, or at branch
        ' 1 when no acting user is given.
        If isInsert Then
            command.Parameters.AddWithValue("@EnterpriseId", If(record.EnterpriseId > 0, record.EnterpriseId, If(performedBy Is Nothing, 1, performedBy.EnterpriseId)))
            command.Parameters.AddWithValue("@BranchId", If(record.BranchId > 0, record.BranchId, If(performedBy Is Nothing, 1, performedBy.BranchId)))
            command.Parameters.AddWithValue("@EntryBackDaysLimit", 0)
            command.Parameters.AddWithValue("@EntryTime", DateTime.Now)
        End If
    End Sub
End Class
