' Lets a user with the SECURITY_MANAGE permission give each application menu a permission key and
' an enabled flag. Menu records from SecurityService are sorted into fixed groups by keyword
' matching on their key and URL. They are bound to an outer repeater of groups with a nested
' repeater of menus, and each menu's dropdown is filled with the permissions as its row binds. On
' save, every nested row is read back into a record and all records go to the service in one call.
Imports System.Web.UI.WebControls

Partial Class Security_MenuConfiguration
    Inherits AuthenticatedPage

    Private ReadOnly _securityService As New SecurityService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys() As IEnumerable(Of String)
        Get
            Return {"SECURITY_MANAGE"}
        End Get
    End Property

    ''' <summary>
    ''' Binding on every request, postbacks included, recreates the repeater rows before ASP.NET
    ''' applies posted form values, so the click handler reads what the user submitted.
    ''' </summary>
    Protected Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        BindMenus()
    End Sub

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Title = "Menu Configuration"
    End Sub

    Protected Sub btnSaveMenus_Click(sender As Object, e As EventArgs)
        Dim configurations As New List(Of AppMenuConfigurationRecord)()

        ' Walks each outer group row and then that group's nested rptMenus rows; a group row
        ' without that repeater is skipped.
        For Each groupItem As RepeaterItem In rptMenuGroups.Items
            Dim rptMenus = TryCast(groupItem.FindControl("rptMenus"), Repeater)
            If rptMenus Is Nothing Then
                Continue For
            End If

            For Each menuItem As RepeaterItem In rptMenus.Items
                Dim hidMenuKey = TryCast(menuItem.FindControl("hidMenuKey"), HiddenField)
                Dim ddlPermission = TryCast(menuItem.FindControl("ddlPermissionKey"), DropDownList)
                Dim chkEnabled = TryCast(menuItem.FindControl("chkIsEnabled"), CheckBox)

                If hidMenuKey Is Nothing Then
                    Continue For
                End If

                ' Only rows with a hidden menu key are saved; a row without the dropdown saves an
                ' empty permission key, and one without the checkbox saves as disabled.
                configurations.Add(New AppMenuConfigurationRecord() With {
                    .MenuKey = hidMenuKey.Value,
                    .PermissionKey = If(ddlPermission Is Nothing, String.Empty, ddlPermission.SelectedValue),
                    .IsEnabled = chkEnabled IsNot Nothing AndAlso chkEnabled.Checked
                })
            Next
        Next

        Dim errorMessage As String = String.Empty
        ' On failure the handler returns without rebinding, so the user's unsaved selections stay
        ' on screen beside the error.
        If Not _securityService.SaveMenuConfigurations(configurations, errorMessage) Then
            ShowMessage(errorMessage, isError:=True)
            Return
        End If

        ' Rebinding reloads the stored configuration so the page shows what was saved.
        BindMenus()
        ShowMessage("Menu configuration saved successfully.")
    End Sub

    Private Sub BindMenus()
        ' The same name-sorted permission list is attached to every group, so every menu's
        ' dropdown offers identical options.
        Dim permissions = _securityService.GetPermissions().OrderBy(Function(item) item.PermissionName).ToList()
        ' GroupBy only yields groups that have at least one menu, so a group with no matching
        ' menus is never shown. Groups sort by their metadata SortOrder (10 to 70) and then by
        ' title, and menus within a group by SortOrder and then MenuTitle.
        Dim grouped = _securityService.GetMenuConfigurations() _
            .GroupBy(Function(item) GetMenuGroupKey(item)) _
            .Select(Function(groupItem)
                        Dim metadata = GetMenuGroupMetadata(groupItem.Key)
                        Return New MenuConfigurationGroupViewModel With {
                            .GroupKey = groupItem.Key,
                            .Title = metadata.Title,
                            .Description = metadata.Description,
                            .Menus = groupItem.OrderBy(Function(item) item.SortOrder).ThenBy(Function(item) item.MenuTitle).ToList(),
                            .Permissions = permissions
                        }
                    End Function) _
            .OrderBy(Function(item) item.SortOrder) _
            .ThenBy(Function(item) item.Title) _
            .ToList()

        rptMenuGroups.DataSource = grouped
        rptMenuGroups.DataBind()
    End Sub

    Private Sub ShowMessage(message As String, Optional isError As Boolean = False)
        lblMenuMessage.Text = message
        ' A blank or whitespace message gets only the base class, so neither success nor error
        ' styling shows.
        lblMenuMessage.CssClass = If(String.IsNullOrWhiteSpace(message), "status-message", If(isError, "status-message status-error", "status-message status-success"))
    End Sub

    ''' <summary>
    ''' Runs for each nested menu row during binding, while DataItem is still set, which is why the
    ''' dropdown is filled here rather than at save time.
    ''' </summary>
    Protected Sub rptMenus_ItemDataBound(sender As Object, e As RepeaterItemEventArgs)
        ' Header, footer and separator rows carry no menu record and are skipped.
        If e.Item.ItemType <> ListItemType.Item AndAlso e.Item.ItemType <> ListItemType.AlternatingItem Then
            Return
        End If

        Dim menu = TryCast(e.Item.DataItem, AppMenuConfigurationRecord)
        Dim ddlPermission = TryCast(e.Item.FindControl("ddlPermissionKey"), DropDownList)
        ' The row's parent is the nested repeater, and that repeater's parent is the outer group
        ' row, whose view model carries the permission list.
        Dim groupItem = TryCast(e.Item.Parent.Parent, RepeaterItem)
        Dim group = If(groupItem Is Nothing, Nothing, TryCast(groupItem.DataItem, MenuConfigurationGroupViewModel))

        If menu Is Nothing OrElse ddlPermission Is Nothing OrElse group Is Nothing Then
            Return
        End If

        ddlPermission.Items.Clear()
        ddlPermission.Items.Add(New ListItem("No permission", String.Empty))
        For Each permission In group.Permissions
            ddlPermission.Items.Add(New ListItem(permission.PermissionName & " (" & permission.PermissionKey & ")", permission.PermissionKey))
        Next

        ' If the stored key matches no listed permission, the selection is left alone and the
        ' first entry, "No permission", shows.
        Dim selectedItem As ListItem = ddlPermission.Items.FindByValue(menu.PermissionKey)
        If selectedItem IsNot Nothing Then
            ddlPermission.ClearSelection()
            selectedItem.Selected = True
        End If
    End Sub

    ''' <summary>
    ''' Rules are tried in order and the first match wins. URL tests are case-insensitive through
    ''' lowercasing, key tests use OrdinalIgnoreCase, and a null key or URL counts as empty. For
    ''' example, key "SupplierReport" contains "report", so it lands in REPORTS before the PURCHASE
    ''' rule is reached. "InvestmentPayment" lands in PROGRAMS before FINANCE. A key matching
    ''' nothing falls to OPERATIONS.
    ''' </summary>
    Private Shared Function GetMenuGroupKey(record As AppMenuConfigurationRecord) As String
        Dim menuKey As String = If(record.MenuKey, String.Empty)
        Dim menuUrl As String = If(record.MenuUrl, String.Empty).ToLowerInvariant()

        If menuUrl.Contains("/security/") OrElse menuUrl.Contains("/setup/") OrElse menuKey.IndexOf("setup", StringComparison.OrdinalIgnoreCase) >= 0 OrElse menuKey.IndexOf("security", StringComparison.OrdinalIgnoreCase) >= 0 Then
            Return "SECURITY"
        End If

        If menuUrl.Contains("/reports/") OrElse menuKey.IndexOf("report", StringComparison.OrdinalIgnoreCase) >= 0 OrElse menuKey.IndexOf("ledger", StringComparison.OrdinalIgnoreCase) >= 0 Then
            Return "REPORTS"
        End If

        If menuKey.IndexOf("loyalty", StringComparison.OrdinalIgnoreCase) >= 0 OrElse menuKey.IndexOf("bonus", StringComparison.OrdinalIgnoreCase) >= 0 OrElse menuKey.IndexOf("investment", StringComparison.OrdinalIgnoreCase) >= 0 Then
            Return "PROGRAMS"
        End If

        If menuKey.IndexOf("payment", StringComparison.OrdinalIgnoreCase) >= 0 OrElse menuKey.IndexOf("cash", StringComparison.OrdinalIgnoreCase) >= 0 OrElse menuKey.IndexOf("investor", StringComparison.OrdinalIgnoreCase) >= 0 Then
            Return "FINANCE"
        End If

        If menuKey.IndexOf("purchase", StringComparison.OrdinalIgnoreCase) >= 0 OrElse menuKey.IndexOf("supplier", StringComparison.OrdinalIgnoreCase) >= 0 Then
            Return "PURCHASE"
        End If

        If menuKey.IndexOf("product", StringComparison.OrdinalIgnoreCase) >= 0 OrElse menuKey.IndexOf("inventory", StringComparison.OrdinalIgnoreCase) >= 0 OrElse menuKey.IndexOf("barcode", StringComparison.OrdinalIgnoreCase) >= 0 OrElse menuKey.IndexOf("damage", StringComparison.OrdinalIgnoreCase) >= 0 Then
            Return "INVENTORY"
        End If

        Return "OPERATIONS"
    End Function

    Private Shared Function GetMenuGroupMetadata(groupKey As String) As MenuGroupMetadata
        ' REPORTS has no Case of its own and takes the Case Else entry, as would any unknown key.
        Select Case groupKey
            Case "SECURITY"
                Return New MenuGroupMetadata() With {.Title = "Security & Setup", .Description = "Access control, enterprise settings, and setup masters.", .SortOrder = 10}
            Case "OPERATIONS"
                Return New MenuGroupMetadata() With {.Title = "Core Operations", .Description = "Main day-to-day transaction screens.", .SortOrder = 20}
            Case "PURCHASE"
                Return New MenuGroupMetadata() With {.Title = "Purchase & Supplier Flow", .Description = "Purchase transactions, supplier pages, and returns.", .SortOrder = 30}
            Case "INVENTORY"
                Return New MenuGroupMetadata() With {.Title = "Inventory & Products", .Description = "Product maintenance, transfer, barcode, and stock controls.", .SortOrder = 40}
            Case "FINANCE"
                Return New MenuGroupMetadata() With {.Title = "Finance & Cash", .Description = "Cash sessions, receipts, vouchers, and account-linked screens.", .SortOrder = 50}
            Case "PROGRAMS"
                Return New MenuGroupMetadata() With {.Title = "Customer Programs", .Description = "Loyalty, bonus, and customer investment menus.", .SortOrder = 60}
            Case Else
                Return New MenuGroupMetadata() With {.Title = "Reports & Insights", .Description = "Reporting, diagnostics, and analytics menus.", .SortOrder = 70}
        End Select
    End Function

    Private Class MenuConfigurationGroupViewModel
        Public Property GroupKey As String
        Public Property Title As String
        Public Property Description As String
        Public Property Menus As List(Of AppMenuConfigurationRecord)
        Public Property Permissions As List(Of AppPermissionRecord)
        ''' <summary>
        ''' Computed from GroupKey on each read, so it always agrees with GetMenuGroupMetadata;
        ''' BindMenus orders the groups by it.
        ''' </summary>
        Public ReadOnly Property SortOrder As Integer
            Get
                Dim metadata = GetMenuGroupMetadata(GroupKey)
                Return metadata.SortOrder
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Fixed display data for a group key, built anew on each GetMenuGroupMetadata call.
    ''' </summary>
    Private Class MenuGroupMetadata
        Public Property Title As String
        Public Property Description As String
        Public Property SortOrder As Integer
    End Class
End Class
