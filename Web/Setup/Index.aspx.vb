' Builds the Setup landing page as titled groups of navigation tiles, showing only the tiles the
' signed-in user may open. On the first request, BindTiles loads all menu configurations once into
' a dictionary keyed by menu key. It then creates each group and offers it candidate tiles through
' AddTileIfVisible, which asks IsTileVisible whether the configuration and the user's permissions
' allow each one. AddGroupIfAny drops groups that end up with no tiles, and the surviving list is
' bound to the repeater. Postbacks do not rebuild the list.
Imports System.Web.UI.WebControls

Partial Public Class Setup_IndexPage
    Inherits AuthenticatedPage

    Protected WithEvents rptGroups As Repeater

    Private ReadOnly _securityService As New SecurityService()

    ''' <summary>
    ''' Returns no keys, so the page itself names no permission here; each destination is instead
    ''' filtered tile by tile in IsTileVisible.
    ''' </summary>
    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return Enumerable.Empty(Of String)()
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Title = "Setup"

        ' Tiles are built only on the first request; on a postback the repeater keeps whatever it
        ' already rendered and the configurations are not read again.
        If Not IsPostBack Then
            BindTiles()
        End If
    End Sub

    Private Sub BindTiles()
        ' Keys compare ignoring case, so a tile asking for "SecurityUsers" finds a configuration
        ' stored as "securityusers". Two configurations whose keys match ignoring case, or a
        ' Nothing key, make ToDictionary throw.
        Dim configs = _securityService.GetMenuConfigurations().ToDictionary(Function(item) item.MenuKey, StringComparer.OrdinalIgnoreCase)
        Dim groups As New List(Of NavigationTileGroupRecord)

        Dim usersAndAccessGroup = CreateGroup(
            "Users & Access",
            "User accounts, roles, and menu permission control."
        )
        ' Arguments are the menu key, the fallback permission, then the tile's title, description
        ' and URL. Call order within a group is the display order.
        AddTileIfVisible(usersAndAccessGroup.Tiles, configs, "SecurityUsers", "USER_MANAGE", "Users", "Create users, assign roles, and reset passwords.", "~/Security/Users.aspx")
        AddTileIfVisible(usersAndAccessGroup.Tiles, configs, "SecurityRoles", "SECURITY_MANAGE", "Roles", "Create roles and assign permissions.", "~/Security/Roles.aspx")
        AddTileIfVisible(usersAndAccessGroup.Tiles, configs, "MenuConfiguration", "SECURITY_MANAGE", "Menu Setup", "Configure menu visibility and permissions.", "~/Security/MenuConfiguration.aspx")
        ' A group is added only after all its tiles are offered, so the emptiness check sees the
        ' final tile count.
        AddGroupIfAny(groups, usersAndAccessGroup)

        Dim organizationGroup = CreateGroup(
            "Organization & Policy",
            "Branch profile, enterprise settings, and control policies."
        )
        AddTileIfVisible(organizationGroup.Tiles, configs, "SetupBranches", "SECURITY_MANAGE", "Branches", "Create branches and manage GST, logo, and invoice terms.", "~/Setup/Branches.aspx")
        AddTileIfVisible(organizationGroup.Tiles, configs, "EnterpriseInformation", "SECURITY_MANAGE", "Enterprise Information", "Edit enterprise profile details.", "~/Setup/EnterpriseInformation.aspx")
        AddTileIfVisible(organizationGroup.Tiles, configs, "SalesDiscountPolicy", "SECURITY_MANAGE", "Sales Discount Setup", "Control minimum sale margin and discount policy.", "~/Setup/SalesDiscountPolicy.aspx")
        AddTileIfVisible(organizationGroup.Tiles, configs, "CustomerFollowUpPolicy", "SECURITY_MANAGE", "Customer Follow Up Setup", "Control default follow-up timing after customer invoices.", "~/Setup/CustomerFollowUpPolicy.aspx")
        AddGroupIfAny(groups, organizationGroup)

        Dim categoriesAndProductsGroup = CreateGroup(
            "Categories & Products",
            "Product and account classification structures."
        )
        ' Unlike most tiles here, which fall back to SECURITY_MANAGE, this one falls back to its
        ' own view permission.
        AddTileIfVisible(categoriesAndProductsGroup.Tiles, configs, "AccountCategorySetup", "ACCOUNT_CATEGORY_SETUP_VIEW", "Account Categories", "Create shared categories for customers, suppliers, and employees.", "~/Setup/AccountCategories.aspx")
        AddTileIfVisible(categoriesAndProductsGroup.Tiles, configs, "MenuSetupProductGroups", "SECURITY_MANAGE", "Product Groups", "Maintain primary product groups.", "~/MenuSetup/ProductGroups.aspx")
        AddTileIfVisible(categoriesAndProductsGroup.Tiles, configs, "MenuSetupProductSubGroups", "SECURITY_MANAGE", "Product Sub Groups", "Maintain product subgroup structure.", "~/MenuSetup/ProductSubGroups.aspx")
        AddTileIfVisible(categoriesAndProductsGroup.Tiles, configs, "MenuSetupExpenseCategories", "SECURITY_MANAGE", "Expense Categories", "Maintain expense category structure.", "~/MenuSetup/ExpenseCategories.aspx")
        AddTileIfVisible(categoriesAndProductsGroup.Tiles, configs, "MenuSetupMiscellaneousCategories", "SECURITY_MANAGE", "Miscellaneous Categories", "Maintain miscellaneous account categories.", "~/MenuSetup/MiscellaneousCategories.aspx")
        AddGroupIfAny(groups, categoriesAndProductsGroup)

        Dim accountsAndFinancialMasters = CreateGroup(
            "Accounts & Financial Masters",
            "Financial control masters and operational account lists."
        )
        AddTileIfVisible(accountsAndFinancialMasters.Tiles, configs, "MenuSetupCashAccounts", "SECURITY_MANAGE", "Cash Accounts", "Maintain cash account masters.", "~/MenuSetup/CashAccounts.aspx")
        AddTileIfVisible(accountsAndFinancialMasters.Tiles, configs, "MenuSetupBankAccounts", "SECURITY_MANAGE", "Bank Account", "Maintain bank account masters.", "~/MenuSetup/BankAccounts.aspx")
        AddTileIfVisible(accountsAndFinancialMasters.Tiles, configs, "MenuSetupExpenses", "SECURITY_MANAGE", "Expenses", "Maintain expense accounts and mappings.", "~/MenuSetup/Expenses.aspx")
        AddTileIfVisible(accountsAndFinancialMasters.Tiles, configs, "MenuSetupPLAccounts", "SECURITY_MANAGE", "P/L Account", "Maintain profit and loss account masters.", "~/MenuSetup/PLAccounts.aspx")
        AddTileIfVisible(accountsAndFinancialMasters.Tiles, configs, "MenuSetupInvestors", "SECURITY_MANAGE", "Investors", "Maintain investor records and live ownership share percentages.", "~/MenuSetup/Investors.aspx")
        AddTileIfVisible(accountsAndFinancialMasters.Tiles, configs, "MenuSetupFixedAssets", "SECURITY_MANAGE", "Fixed Assets", "Create and maintain fixed asset records.", "~/FixedAssetsRegister.aspx")
        AddGroupIfAny(groups, accountsAndFinancialMasters)

        Dim growthAndEngagementGroup = CreateGroup(
            "Growth & Engagement",
            "Customer loyalty, bonus, and investment setup."
        )
        AddTileIfVisible(growthAndEngagementGroup.Tiles, configs, "BonusRuleSetup", "BONUS_RULE_SETUP_VIEW", "Bonus Rule Setup", "Configure flat, threshold, retroactive, and target-based bonus rules.", "~/Setup/BonusRuleSetup.aspx")
        AddTileIfVisible(growthAndEngagementGroup.Tiles, configs, "BonusTargetSetup", "BONUS_TARGET_SETUP_VIEW", "Bonus Target Setup", "Set period-based bonus targets globally or per salesman.", "~/Setup/BonusTargetSetup.aspx")
        AddTileIfVisible(growthAndEngagementGroup.Tiles, configs, "LoyaltyRuleSetup", "LOYALTY_RULE_SETUP_VIEW", "Loyalty Rule Setup", "Configure customer points earning, redemption, expiry, and tier benefits.", "~/Setup/LoyaltyRuleSetup.aspx")
        AddTileIfVisible(growthAndEngagementGroup.Tiles, configs, "CustomerInvestmentBenchmarkSetup", "CUSTOMER_INVESTMENT_BENCHMARK_VIEW", "Customer Investment Benchmark", "Define target sales multiples for invested customers.", "~/Setup/CustomerInvestmentBenchmark.aspx")
        AddTileIfVisible(growthAndEngagementGroup.Tiles, configs, "CustomerInvestments", "CUSTOMER_INVESTMENT_VIEW", "Customer Investments", "Record customer investments and review customer-wise investment ledger history.", "~/CustomerInvestments.aspx")
        AddGroupIfAny(groups, growthAndEngagementGroup)

        Dim otherMastersGroup = CreateGroup(
            "Other Masters",
            "Additional setup lists used across operations."
        )
        ' With a single candidate tile, this group appears only when that one tile is visible.
        AddTileIfVisible(otherMastersGroup.Tiles, configs, "MenuSetupCompanies", "SECURITY_MANAGE", "Companies", "Maintain companies and product ownership.", "~/MenuSetup/Companies.aspx")
        AddGroupIfAny(groups, otherMastersGroup)

        ' Every bound group holds at least one tile; if nothing is visible the repeater gets an
        ' empty list.
        rptGroups.DataSource = groups
        rptGroups.DataBind()
    End Sub

    ''' <summary>
    ''' Tiles starts as an empty list so AddTileIfVisible can append to it without a null check.
    ''' </summary>
    Private Shared Function CreateGroup(ByVal title As String, ByVal description As String) As NavigationTileGroupRecord
        Return New NavigationTileGroupRecord() With {
            .Title = title,
            .Description = description,
            .Tiles = New List(Of NavigationTileRecord)()
        }
    End Function

    Private Shared Sub AddGroupIfAny(ByVal groups As List(Of NavigationTileGroupRecord), ByVal group As NavigationTileGroupRecord)
        ' Skips a missing group, a Nothing tile list or an empty one, so no heading is rendered
        ' without tiles under it.
        If group Is Nothing OrElse group.Tiles Is Nothing OrElse group.Tiles.Count = 0 Then
            Return
        End If

        groups.Add(group)
    End Sub

    ''' <summary>
    ''' Adds one tile record when IsTileVisible allows it; otherwise the list is left unchanged. The
    ''' title, description and URL are copied into the record as given.
    ''' </summary>
    Private Sub AddTileIfVisible(ByVal tiles As List(Of NavigationTileRecord), ByVal configs As Dictionary(Of String, AppMenuConfigurationRecord), ByVal menuKey As String, ByVal defaultPermissionKey As String, ByVal title As String, ByVal description As String, ByVal navigateUrl As String)
        If Not IsTileVisible(configs, menuKey, defaultPermissionKey) Then
            Return
        End If

        tiles.Add(New NavigationTileRecord() With {
            .Title = title,
            .Description = description,
            .NavigateUrl = navigateUrl
        })
    End Sub

    ''' <summary>
    ''' Checks run in order: no current user, then disabled configuration, then permission. For
    ''' example, an enabled "SecurityRoles" configuration with a blank PermissionKey falls back to
    ''' SECURITY_MANAGE, so the tile shows only if the user holds that permission.
    ''' </summary>
    Private Function IsTileVisible(ByVal configs As Dictionary(Of String, AppMenuConfigurationRecord), ByVal menuKey As String, ByVal defaultPermissionKey As String) As Boolean
        ' Without a signed-in user every tile is hidden, so the permission checks below never run
        ' against Nothing.
        If CurrentUser Is Nothing Then
            Return False
        End If

        If configs.ContainsKey(menuKey) Then
            Dim config = configs(menuKey)
            ' A disabled configuration hides the tile even when the user holds the permission.
            If Not config.IsEnabled Then
                Return False
            End If

            ' A configured key overrides the fallback; a blank or whitespace key means the
            ' fallback applies.
            Dim permissionKey = If(String.IsNullOrWhiteSpace(config.PermissionKey), defaultPermissionKey, config.PermissionKey)
            ' When both the configured and fallback keys are blank, the tile shows to any
            ' signed-in user.
            Return String.IsNullOrWhiteSpace(permissionKey) OrElse CurrentUser.HasPermission(permissionKey)
        End If

        ' With no configuration for this key there is no enabled flag to check, so only the
        ' fallback permission decides.
        Return CurrentUser.HasPermission(defaultPermissionKey)
    End Function

End Class
