' Serves a page for managing roles and the permissions granted to each role, and only users
' holding SECURITY_MANAGE may open it. Every request rebuilds the role list and the grouped
' permission checkboxes in Init, before postback data is applied. The hidden field hfRoleId
' carries the selected role between postbacks, and the save handlers read it. LoadRole and
' ResetRoleForm refill the form and the checkboxes from the service or clear them. Permissions are
' sorted into display groups by the prefix of their key.
Imports System.Globalization
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Partial Class Security_Roles
    Inherits AuthenticatedPage
    Implements IRequiresSessionState

    ''' <summary>
    ''' Every read goes through this service, so the role and permission lists are fetched again
    ''' each time rather than cached on the page.
    ''' </summary>
    Private ReadOnly _securityService As New SecurityService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys() As IEnumerable(Of String)
        Get
            Return {"SECURITY_MANAGE"}
        End Get
    End Property

    ''' <summary>
    ''' Holds the display data for one group key, as produced by GetPermissionGroupMetadata.
    ''' </summary>
    Private Class PermissionGroupMetadata
        Public Property Title As String
        Public Property Description As String
        Public Property SortOrder As Integer
    End Class

    Private Class PermissionGroupViewModel
        Public Property GroupKey As String
        ''' <summary>
        ''' Computed again from GroupKey on each read, so it cannot drift from the metadata table.
        ''' </summary>
        Public ReadOnly Property SortOrder As Integer
            Get
                Return GetPermissionGroupMetadata(GroupKey).SortOrder
            End Get
        End Property
        Public Property Title As String
        Public Property Description As String
        Public Property Permissions As List(Of AppPermissionRecord)
    End Class

    ''' <summary>
    ''' The controls are rebuilt here, not in Load, so the repeater items exist before view state
    ''' and posted checkbox values are restored into them.
    ''' </summary>
    Protected Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        BindRoles()
        BindPermissionGroups()
    End Sub

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Title = "Role Permissions"

        ' Fills the empty form only on the first request, so postbacks keep what the user typed
        ' and ticked.
        If Not IsPostBack Then
            ResetRoleForm()
        End If
    End Sub

    Protected Sub bltRoles_Click(sender As Object, e As BulletedListEventArgs)
        ' Guards against an index outside the current item list, which would otherwise throw.
        If e.Index < 0 OrElse e.Index >= bltRoles.Items.Count Then
            Return
        End If

        ' The index points into the list as rendered, which view state restores over the one built in Init.
        Dim selectedRoleId = bltRoles.Items(e.Index).Value
        hfRoleId.Value = selectedRoleId
        LoadRole(ParseInt(selectedRoleId))
    End Sub

    Protected Sub btnSaveRole_Click(sender As Object, e As EventArgs)
        Dim errorMessage As String = String.Empty
        ' When no role is loaded, hfRoleId is empty and ParseInt passes 0. Any result of zero or
        ' less is treated as a failure, with the reason in errorMessage.
        Dim roleId = _securityService.SaveRole(ParseInt(hfRoleId.Value), txtRoleName.Text, chkRoleActive.Checked, errorMessage)

        If roleId <= 0 Then
            ShowMessage(errorMessage, True)
            Return
        End If

        ' Rebinds so a renamed or deactivated role shows its new label, then reloads the form from
        ' stored data.
        BindRoles()
        LoadRole(roleId)
        ShowMessage("Role saved successfully.", False)
    End Sub

    Protected Sub btnNewRole_Click(sender As Object, e As EventArgs)
        ResetRoleForm()
        ShowMessage(String.Empty, False)
    End Sub

    Protected Sub btnSavePermissions_Click(sender As Object, e As EventArgs)
        Dim roleId = ParseInt(hfRoleId.Value)
        ' The role id may be 0 when no role is loaded, and the service is left to reject that
        ' through its false result.
        Dim selectedPermissionIds = ReadSelectedPermissionIds()
        Dim errorMessage As String = String.Empty
        If Not _securityService.SaveRolePermissions(roleId, selectedPermissionIds, errorMessage) Then
            ShowMessage(errorMessage, True)
            Return
        End If

        ' Reloads from storage so the checkboxes show what was actually saved.
        LoadRole(roleId)
        ShowMessage("Role permissions saved successfully.", False)
    End Sub

    Private Sub BindRoles()
        bltRoles.Items.Clear()
        For Each role In _securityService.GetRoles().OrderBy(Function(item) item.RoleName)
            ' Inactive roles stay listed, with a suffix. For example, an inactive role named Clerk
            ' shows as "Clerk (Inactive)".
            Dim roleLabel As String = role.RoleName & If(role.IsActive, String.Empty, " (Inactive)")
            ' The value uses the invariant culture so ParseInt can read it back on postback.
            bltRoles.Items.Add(New ListItem(roleLabel, role.RoleId.ToString(CultureInfo.InvariantCulture)))
        Next
    End Sub

    Private Sub BindPermissionGroups()
        Dim groupedPermissions = _securityService.GetPermissions() _
        .GroupBy(Function(permission) GetPermissionGroupKey(permission.PermissionKey)) _
        .Select(Function(groupItem)
                    Dim metadata = GetPermissionGroupMetadata(groupItem.Key)
                    Return New PermissionGroupViewModel() With {
                            .GroupKey = groupItem.Key,
                            .Title = metadata.Title,
                            .Description = metadata.Description,
                            .Permissions = groupItem.OrderBy(Function(permission) permission.PermissionName).ToList()
                        }
                End Function) _
            .OrderBy(Function(groupItem) groupItem.SortOrder) _
            .ThenBy(Function(groupItem) groupItem.Title) _
            .ToList()

        rptPermissionGroups.DataSource = groupedPermissions
        rptPermissionGroups.DataBind()
    End Sub

    Private Sub LoadRole(roleId As Integer)
        ' Looks the role up in the full list, and an id that is no longer found clears the form.
        Dim role = _securityService.GetRoles().FirstOrDefault(Function(item) item.RoleId = roleId)
        If role Is Nothing Then
            ResetRoleForm()
            Return
        End If

        hfRoleId.Value = roleId.ToString(CultureInfo.InvariantCulture)
        ' Encoded because the label writes its text straight into the markup.
        lblSelectedRole.Text = Server.HtmlEncode(role.RoleName)
        txtRoleName.Text = role.RoleName
        chkRoleActive.Checked = role.IsActive
        ' Only permissions flagged IsAssigned are ticked, and every other checkbox is cleared.
        ApplySelectedPermissions(_securityService.GetPermissionsForRole(roleId).Where(Function(permission) permission.IsAssigned).Select(Function(permission) permission.PermissionId))
    End Sub

    Private Sub ResetRoleForm()
        hfRoleId.Value = String.Empty
        lblSelectedRole.Text = "Select a role"
        txtRoleName.Text = String.Empty
        chkRoleActive.Checked = True
        ApplySelectedPermissions(Enumerable.Empty(Of Integer)())
    End Sub

    ''' <summary>
    ''' Returns 0 when parsing fails, whether the text is empty, non-numeric or out of range.
    ''' Callers treat 0 as no role or no permission.
    ''' </summary>
    Private Shared Function ParseInt(value As String) As Integer
        Dim parsedValue As Integer
        Integer.TryParse(value, parsedValue)
        Return parsedValue
    End Function

    ''' <summary>
    ''' Walks each group repeater and then its inner permission repeater, and collects the ids of
    ''' ticked boxes.
    ''' </summary>
    Private Function ReadSelectedPermissionIds() As List(Of Integer)
        Dim permissionIds As New List(Of Integer)()

        For Each groupItem As RepeaterItem In rptPermissionGroups.Items
            Dim permissionRepeater = TryCast(groupItem.FindControl("rptPermissions"), Repeater)
            If permissionRepeater Is Nothing Then
                Continue For
            End If

            For Each permissionItem As RepeaterItem In permissionRepeater.Items
                Dim chkPermission = TryCast(permissionItem.FindControl("chkPermission"), CheckBox)
                Dim hidPermissionId = TryCast(permissionItem.FindControl("hidPermissionId"), HiddenField)
                If chkPermission Is Nothing OrElse hidPermissionId Is Nothing OrElse Not chkPermission.Checked Then
                    Continue For
                End If

                Dim permissionId = ParseInt(hidPermissionId.Value)
                ' Drops ids that failed to parse or are not positive.
                If permissionId > 0 Then
                    permissionIds.Add(permissionId)
                End If
            Next
        Next

        ' Distinct keeps a permission that appears in two places from being sent twice.
        Return permissionIds.Distinct().ToList()
    End Function

    Private Sub ApplySelectedPermissions(permissionIds As IEnumerable(Of Integer))
        ' A null argument is treated as an empty set, which unticks every box.
        Dim assignedPermissionIds As New HashSet(Of Integer)(If(permissionIds, Enumerable.Empty(Of Integer)()))

        For Each groupItem As RepeaterItem In rptPermissionGroups.Items
            Dim permissionRepeater = TryCast(groupItem.FindControl("rptPermissions"), Repeater)
            If permissionRepeater Is Nothing Then
                Continue For
            End If

            For Each permissionItem As RepeaterItem In permissionRepeater.Items
                Dim chkPermission = TryCast(permissionItem.FindControl("chkPermission"), CheckBox)
                Dim hidPermissionId = TryCast(permissionItem.FindControl("hidPermissionId"), HiddenField)
                If chkPermission Is Nothing OrElse hidPermissionId Is Nothing Then
                    Continue For
                End If

                ' Assigns every box instead of only ticking matches, so ticks left from a
                ' previously loaded role are cleared.
                chkPermission.Checked = assignedPermissionIds.Contains(ParseInt(hidPermissionId.Value))
            Next
        Next
    End Sub

    Private Shared Function GetPermissionGroupKey(permissionKey As String) As String
        ' Trims and upper-cases the key, so " user_edit " becomes USER_EDIT and falls under
        ' SECURITY. A null key becomes empty and falls through to GENERAL.
        Dim normalizedKey = If(permissionKey, String.Empty).Trim().ToUpperInvariant()

        If normalizedKey.StartsWith("USER_") OrElse normalizedKey.StartsWith("SECURITY_") OrElse normalizedKey.StartsWith("PASSWORD_") Then
            Return "SECURITY"
        End If

        ' The order of these checks decides the result. This more specific block runs before the
        ' broader prefixes below, so CUSTOMER_ANALYTICS_VIEW goes to REPORTS and not SALES, and
        ' INVENTORY_MOVEMENT_X goes to REPORTS and not INVENTORY.
        If normalizedKey.StartsWith("CUSTOMER_ANALYTICS_") OrElse normalizedKey.StartsWith("SALES_SUMMARY_") OrElse normalizedKey.StartsWith("SALES_FORECAST_") OrElse normalizedKey.StartsWith("INVENTORY_MOVEMENT_") OrElse normalizedKey.StartsWith("PAYMENT_METHOD_") Then
            Return "REPORTS"
        End If

        ' This runs before the CUSTOMER_ check, so CUSTOMER_INVESTMENT_ keys land in PROGRAMS.
        If normalizedKey.StartsWith("LOYALTY_") OrElse normalizedKey.StartsWith("BONUS_") OrElse normalizedKey.StartsWith("CUSTOMER_INVESTMENT_") Then
            Return "PROGRAMS"
        End If

        ' SALES_ needs the underscore, so a key such as SALESPERSON_X misses here and reaches the
        ' REPORTS block further down.
        If normalizedKey.StartsWith("CUSTOMER_") OrElse normalizedKey.StartsWith("FOLLOWUP_") OrElse normalizedKey.StartsWith("SALES_") Then
            Return "SALES"
        End If

        If normalizedKey.StartsWith("PURCHASE_") OrElse normalizedKey.StartsWith("SUPPLIER_") Then
            Return "PURCHASE"
        End If

        If normalizedKey.StartsWith("PRODUCT_") OrElse normalizedKey.StartsWith("INVENTORY_") OrElse normalizedKey.StartsWith("BARCODE_") OrElse normalizedKey.StartsWith("DAMAGE_") OrElse normalizedKey.StartsWith("SLOW_") OrElse normalizedKey.StartsWith("TOP_") Then
            Return "INVENTORY"
        End If

        ' PROFIT has no underscore, so any key starting with those letters matches. CASH_ does not
        ' match CASHIER_ keys, which continue on to REPORTS.
        If normalizedKey.StartsWith("PAYMENT_") OrElse normalizedKey.StartsWith("CASH_") OrElse normalizedKey.StartsWith("EXPENSE_") OrElse normalizedKey.StartsWith("PAYROLL_") OrElse normalizedKey.StartsWith("PROFIT") OrElse normalizedKey.StartsWith("INVESTOR_") Then
            Return "FINANCE"
        End If

        If normalizedKey.StartsWith("AUDIT_") OrElse normalizedKey.StartsWith("SYSTEM_ERROR_") OrElse normalizedKey.StartsWith("REPORTS_") OrElse normalizedKey.StartsWith("HOURLY_") OrElse normalizedKey.StartsWith("CATEGORY_") OrElse normalizedKey.StartsWith("CUSTOMER_ANALYTICS_") OrElse normalizedKey.StartsWith("SALES_SUMMARY_") OrElse normalizedKey.StartsWith("SALES_FORECAST_") OrElse normalizedKey.StartsWith("INVENTORY_MOVEMENT_") OrElse normalizedKey.StartsWith("CASHIER_") OrElse normalizedKey.StartsWith("SALESPERSON_") OrElse normalizedKey.StartsWith("PAYMENT_METHOD_") Then
            Return "REPORTS"
        End If

        ' A key that matches none of the prefixes above lands here.
        Return "GENERAL"
    End Function

    ''' <summary>
    ''' Any key not listed, GENERAL included, gets the General entry with the highest sort value,
    ''' 80, so it is shown last.
    ''' </summary>
    Private Shared Function GetPermissionGroupMetadata(groupKey As String) As PermissionGroupMetadata
        Select Case groupKey
            Case "SECURITY"
                Return New PermissionGroupMetadata() With {.Title = "Security & Access", .Description = "Users, roles, passwords, and administrative control.", .SortOrder = 10}
            Case "SALES"
                Return New PermissionGroupMetadata() With {.Title = "Sales & Customer Operations", .Description = "Sales workflow, returns, customer access, and follow-up.", .SortOrder = 20}
            Case "PURCHASE"
                Return New PermissionGroupMetadata() With {.Title = "Purchase & Supplier Operations", .Description = "Purchasing workflow and supplier-facing actions.", .SortOrder = 30}
            Case "INVENTORY"
                Return New PermissionGroupMetadata() With {.Title = "Inventory & Products", .Description = "Products, inventory movement, barcode, and stock controls.", .SortOrder = 40}
            Case "FINANCE"
                Return New PermissionGroupMetadata() With {.Title = "Finance & Cash", .Description = "Payments, expenses, cash sessions, payroll, and profitability.", .SortOrder = 50}
            Case "PROGRAMS"
                Return New PermissionGroupMetadata() With {.Title = "Customer Programs", .Description = "Loyalty, bonus, and customer investment features.", .SortOrder = 60}
            Case "REPORTS"
                Return New PermissionGroupMetadata() With {.Title = "Reports & Diagnostics", .Description = "Reporting, analytics, audit trail, and system monitoring.", .SortOrder = 70}
            Case Else
                Return New PermissionGroupMetadata() With {.Title = "General", .Description = "Additional operational access rights.", .SortOrder = 80}
        End Select
    End Function

    Private Sub ShowMessage(message As String, isError As Boolean)
        lblRoleMessage.Text = message
        ' A blank message gets only the base class, which hides the success and error styling.
        lblRoleMessage.CssClass = If(String.IsNullOrWhiteSpace(message), "status-message", If(isError, "status-message status-error", "status-message status-success"))
    End Sub
End Class
