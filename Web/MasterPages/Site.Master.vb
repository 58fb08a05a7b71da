' Builds the shared shell around every content page for a signed-in or guest user: the header name
' and initial, branch switcher, navigation menu, quick-action shortcuts, global search box,
' branded titles, report print header and breadcrumb bar. Init fills the branch list so postback
' events can be matched against it. Load then fetches the current user and enterprise profile once
' and hands them to the private binders. Menu links take their URL and visibility from stored menu
' configurations, falling back to hard-coded defaults and permission keys. Breadcrumb back links
' rely on two session values that record the current and previous tracked page.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class SiteMaster
    Inherits MasterPage

    ''' <summary>
    ''' Session keys for a two-slot page history: the last tracked page and the one before it.
    ''' RememberBreadcrumbPage writes both slots, and GetRememberedBreadcrumbBackUrl reads the
    ''' previous one.
    ''' </summary>
    Private Const BreadcrumbCurrentUrlKey As String = "BreadcrumbCurrentUrl"
    Private Const BreadcrumbPreviousUrlKey As String = "BreadcrumbPreviousUrl"

    ''' <summary>
    ''' Each service is created along with the master instance, so every request that renders this
    ''' master gets a fresh set.
    ''' </summary>
    Private ReadOnly _authService As New AuthService()
    Private ReadOnly _currentUserService As New CurrentUserService()
    Private ReadOnly _securityService As New SecurityService()
    Private ReadOnly _globalSearchService As New GlobalSearchService()
    Private ReadOnly _branchSettingsService As New BranchSettingsService()
    Private ReadOnly _enterpriseProfileService As New EnterpriseProfileService()

    ''' <summary>
    ''' Runs in Init so the branch list is rebuilt before posted data is loaded into controls. The
    ''' posted selection can then be matched against real items and raise SelectedIndexChanged.
    ''' Unauthenticated requests skip the binding entirely.
    ''' </summary>
    Protected Sub Page_Init(sender As Object, e As System.EventArgs) Handles Me.Init
        If Not Page.User.Identity.IsAuthenticated Then
            Return
        End If

        BindBranchSwitcher(_currentUserService.GetCurrentUser())
    End Sub

    ''' <summary>
    ''' Guests get a fixed name and initial and no AI help toggle. The method returns before menus,
    ''' shortcuts, branding and breadcrumbs are bound.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        If Not Page.User.Identity.IsAuthenticated Then
            lblUser.Text = "Guest"
            lblSidebarUser.Text = "Guest"
            litUserInitial.Text = "G"
            aiHelpToggle.Visible = False
            Return
        End If

        ' When the service finds no user record, the identity name is shown instead. The menu,
        ' shortcut, breadcrumb, AI help and report header binders then receive Nothing and hide
        ' their user-specific parts.
        Dim currentUser = _currentUserService.GetCurrentUser()
        Dim displayName = If(currentUser Is Nothing, Page.User.Identity.Name, currentUser.DisplayName)
        lblUser.Text = displayName
        lblSidebarUser.Text = displayName
        litUserInitial.Text = GetUserInitial(displayName)
        ' The query value q seeds the box only on the first request; on postbacks the text the
        ' user typed is kept.
        If Not Page.IsPostBack Then
            txtGlobalSearch.Text = If(Request.QueryString("q"), String.Empty)
        End If
        ' The panel is hidden on every request, and btnGlobalSearch_Click, which runs after Load,
        ' shows it again only when it has results. That handler also overwrites the all-results
        ' link built here, using the trimmed term.
        pnlTopSearchRecommendations.Visible = False
        lnkTopSearchAllResults.NavigateUrl = ResolveUrl("~/Search.aspx?q=" & Server.UrlEncode(txtGlobalSearch.Text.Trim()))
        ' Only pages deriving from BasePage copy their title into the header label. For other
        ' pages the label keeps its markup value, and BindBreadcrumbs falls back to Page.Title
        ' when it is blank.
        If TypeOf Page Is BasePage Then
            lblPageTitle.Text = Page.Title
        End If

        ' Order matters here. BindBreadcrumbs reads lblPageTitle, which was set above, and it
        ' reads the breadcrumb session values after RememberBreadcrumbPage has updated them for
        ' this request, so the back link points to the page opened just before this one.
        Dim enterpriseProfile = _enterpriseProfileService.GetEnterprise(currentUser)
        ApplyEnterpriseBranding(enterpriseProfile)
        BindReportPrintHeader(currentUser, enterpriseProfile)
        RememberBreadcrumbPage()
        BindBreadcrumbs(currentUser)
        ApplyAiHelpVisibility(currentUser, enterpriseProfile)
        ApplyMenuVisibility(currentUser)
        BindTopbarShortcuts(currentUser)
        HighlightActiveNavigation()
    End Sub

    ''' <summary>
    ''' The posted value is acted on only after it parses as an integer and matches one of the
    ''' user's accessible branches. Any other value is ignored and the page renders normally.
    ''' </summary>
    Protected Sub ddlBranchSwitcher_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ddlBranchSwitcher.SelectedIndexChanged
        Dim currentUser = _currentUserService.GetCurrentUser()
        If currentUser Is Nothing Then
            Return
        End If

        Dim selectedBranchId As Integer
        If Not Integer.TryParse(ddlBranchSwitcher.SelectedValue, selectedBranchId) Then
            Return
        End If

        Dim hasAccess = currentUser.AccessibleBranches IsNot Nothing AndAlso currentUser.AccessibleBranches.Any(Function(item) item.BranchId = selectedBranchId)
        If Not hasAccess Then
            Return
        End If

        ' After storing the branch, a redirect to the same raw URL, query string included, reloads
        ' the page as a fresh GET under the new branch. Passing False and calling CompleteRequest
        ' ends the request without the thread abort that a plain Redirect raises.
        _currentUserService.SetSelectedBranch(selectedBranchId)
        Response.Redirect(Request.RawUrl, False)
        Context.ApplicationInstance.CompleteRequest()
    End Sub

    ''' <summary>
    ''' Sign-out happens first, then the same non-aborting redirect pattern used by the branch
    ''' switcher sends the browser to the login page.
    ''' </summary>
    Protected Sub btnLogout_Click(sender As Object, e As EventArgs) Handles btnLogout.Click
        _authService.SignOut()
        Response.Redirect("~/Account/Login.aspx", False)
        Context.ApplicationInstance.CompleteRequest()
    End Sub

    ''' <summary>
    ''' Shows inline recommendations when the service returns any, and otherwise sends the user
    ''' straight to the full search page. Example: the box holds "  tax " so the term is "tax", and
    ''' with no matches the browser goes to ~/Search.aspx?q=tax. A blank term only hides the panel.
    ''' </summary>
    Protected Sub btnGlobalSearch_Click(sender As Object, e As EventArgs) Handles btnGlobalSearch.Click
        Dim searchTerm = (If(txtGlobalSearch.Text, String.Empty)).Trim()
        If searchTerm.Length = 0 Then
            pnlTopSearchRecommendations.Visible = False
            Return
        End If

        Dim recommendations As List(Of GlobalSearchResultRecord) = _globalSearchService.GetRecommendations(_currentUserService.GetCurrentUser(), searchTerm)
        rptTopSearchRecommendations.DataSource = recommendations
        rptTopSearchRecommendations.DataBind()
        lnkTopSearchAllResults.NavigateUrl = ResolveUrl("~/Search.aspx?q=" & Server.UrlEncode(searchTerm))
        pnlTopSearchRecommendations.Visible = recommendations.Count > 0

        If recommendations.Count = 0 Then
            Response.Redirect("~/Search.aspx?q=" & Server.UrlEncode(searchTerm), False)
            Context.ApplicationInstance.CompleteRequest()
        End If
    End Sub

    ''' <summary>
    ''' Marks the link for the current page by substring tests on the lowercased app-relative path.
    ''' The tests are independent, so one page can make two links active.
    ''' ~/PurchaseInvoiceReport.aspx activates both the Purchase link and the Reports root, and
    ''' ~/SalesHistory.aspx does the same for Sales and Reports. Adding a page means adding its
    ''' lowercase path fragment here, in ApplyMenuVisibility and in the breadcrumb resolvers.
    ''' </summary>
    Private Sub HighlightActiveNavigation()
        Dim currentAppPath = VirtualPathUtility.ToAppRelative(Request.AppRelativeCurrentExecutionFilePath).ToLowerInvariant()
        Dim isReportsSection = currentAppPath.Contains("/reports/") OrElse
            currentAppPath.Contains("/purchaseinvoicereport.aspx") OrElse
            currentAppPath.Contains("/saleshistory.aspx") OrElse
            currentAppPath.Contains("/transactions.aspx")
        Dim isAnalyticsSection = currentAppPath.Contains("/analytics/")
        Dim isHelpSection = currentAppPath.Contains("/help/")
        Dim isSetupSection = currentAppPath.Contains("/security/menuconfiguration.aspx") OrElse
            currentAppPath.Contains("/security/users.aspx") OrElse
            currentAppPath.Contains("/security/roles.aspx") OrElse
            currentAppPath.Contains("/menusetup/") OrElse
            currentAppPath.Contains("/fixedassetsregister.aspx")

        lnkDashboard.Attributes("class") = BuildNavClass(currentAppPath.Contains("/dashboard/"))
        lnkCustomers.Attributes("class") = BuildNavClass(currentAppPath.Contains("/customers/"))
        lnkSuppliers.Attributes("class") = BuildNavClass(currentAppPath.Contains("/suppliers/"))
        lnkEmployees.Attributes("class") = BuildNavClass(currentAppPath.Contains("/employees/"))
        lnkProducts.Attributes("class") = BuildNavClass(currentAppPath.Contains("/productsindex.aspx"))
        lnkPurchase.Attributes("class") = BuildNavClass(currentAppPath.Contains("/purchaseinvoiceentry.aspx") OrElse currentAppPath.Contains("/purchaseinvoicereport.aspx"))
        lnkPurchaseReturns.Attributes("class") = BuildNavClass(currentAppPath.Contains("/purchasereturnentry.aspx") OrElse currentAppPath.Contains("/purchasereturns.aspx"))
        lnkSales.Attributes("class") = BuildNavClass(currentAppPath.Contains("/salesinvoiceentry.aspx") OrElse currentAppPath.Contains("/saleshistory.aspx"))
        lnkInventoryTransfers.Attributes("class") = BuildNavClass(currentAppPath.Contains("/inventorytransferentry.aspx") OrElse currentAppPath.Contains("/inventorytransfers.aspx"))
        lnkPaymentVoucher.Attributes("class") = BuildNavClass(currentAppPath.Contains("/paymentvoucherentry.aspx") OrElse currentAppPath.Contains("/paymentvouchers.aspx"))
        lnkCustomerPaymentReceipt.Attributes("class") = BuildNavClass(currentAppPath.Contains("/customerpaymentreceiptentry.aspx") OrElse currentAppPath.Contains("/customerpaymentreceipts.aspx"))
        lnkCashSessions.Attributes("class") = BuildNavClass(currentAppPath.Contains("/cashsessionentry.aspx") OrElse currentAppPath.Contains("/cashsessions.aspx"))
        lnkCustomerFollowUp.Attributes("class") = BuildNavClass(currentAppPath.Contains("/customerfollowupentry.aspx") OrElse currentAppPath.Contains("/customerfollowups.aspx"))
        lnkSalesReturn.Attributes("class") = BuildNavClass(currentAppPath.Contains("/salesreturnentry.aspx") OrElse currentAppPath.Contains("/salesreturns.aspx"))
        lnkDamageItems.Attributes("class") = BuildNavClass(currentAppPath.Contains("/damageitementry.aspx") OrElse currentAppPath.Contains("/damageitems.aspx"))
        lnkAnalytics.Attributes("class") = BuildNavClass(isAnalyticsSection)
        lnkHelpGuide.Attributes("class") = BuildNavClass(isHelpSection)
        lnkReportsRoot.Attributes("class") = BuildNavClass(isReportsSection)
        lnkSetupRoot.Attributes("class") = BuildNavClass(isSetupSection)
        lnkPasswordReset.Attributes("class") = BuildNavClass(currentAppPath.Contains("/account/resetpassword.aspx"))
    End Sub

    ''' <summary>
    ''' Active links keep the base class and add the active one, so styles written for the base
    ''' class still apply.
    ''' </summary>
    Private Function BuildNavClass(isActive As Boolean) As String
        Return If(isActive, "nav-link nav-link-active", "nav-link")
    End Function

    ''' <summary>
    ''' Assigns each link's target first and its visibility second, both from one dictionary of
    ''' stored menu configurations keyed by menu key ignoring case. ToDictionary throws if two
    ''' records share a key under that comparison. The change-password link simply mirrors the
    ''' password reset link.
    ''' </summary>
    Private Sub ApplyMenuVisibility(currentUser As UserIdentity)
        Dim menuConfigs = _securityService.GetMenuConfigurations().ToDictionary(Function(item) item.MenuKey, StringComparer.OrdinalIgnoreCase)

        ApplyMenuUrl(menuConfigs, "Dashboard", lnkDashboard, "~/Dashboard/Home.aspx")
        ApplyMenuUrl(menuConfigs, "Customers", lnkCustomers, "~/Customers/Index.aspx")
        ApplyMenuUrl(menuConfigs, "Suppliers", lnkSuppliers, "~/Suppliers/Index.aspx")
        ApplyMenuUrl(menuConfigs, "Employees", lnkEmployees, "~/Employees/Index.aspx")
        ApplyMenuUrl(menuConfigs, "Products", lnkProducts, "~/ProductsIndex.aspx")
        ApplyMenuUrl(menuConfigs, "Purchase", lnkPurchase, "~/PurchaseInvoiceReport.aspx")
        ApplyMenuUrl(menuConfigs, "PurchaseReturns", lnkPurchaseReturns, "~/PurchaseReturns.aspx")
        ApplyMenuUrl(menuConfigs, "Sales", lnkSales, "~/SalesHistory.aspx")
        ApplyMenuUrl(menuConfigs, "InventoryTransfers", lnkInventoryTransfers, "~/InventoryTransfers.aspx")
        ApplyMenuUrl(menuConfigs, "PaymentVoucher", lnkPaymentVoucher, "~/PaymentVouchers.aspx")
        ApplyMenuUrl(menuConfigs, "CustomerPaymentReceipt", lnkCustomerPaymentReceipt, "~/CustomerPaymentReceipts.aspx")
        ApplyMenuUrl(menuConfigs, "CashSessions", lnkCashSessions, "~/CashSessions.aspx")
        ApplyMenuUrl(menuConfigs, "CustomerFollowUp", lnkCustomerFollowUp, "~/CustomerFollowUps.aspx")
        ApplyMenuUrl(menuConfigs, "SalesReturn", lnkSalesReturn, "~/SalesReturns.aspx")
        ApplyMenuUrl(menuConfigs, "DamageItems", lnkDamageItems, "~/DamageItems.aspx")
        ApplyMenuUrl(menuConfigs, "AnalyticsHub", lnkAnalytics, "~/Analytics/Index.aspx")
        ApplyMenuUrl(menuConfigs, "HelpGuide", lnkHelpGuide, "~/Help/Index.aspx")
        ApplyMenuUrl(menuConfigs, "PasswordReset", lnkPasswordReset, "~/Account/ResetPassword.aspx")

        lnkDashboard.Visible = IsMenuVisible(menuConfigs, currentUser, "Dashboard", "DASHBOARD_VIEW")
        lnkCustomers.Visible = IsMenuVisible(menuConfigs, currentUser, "Customers", "CUSTOMER_VIEW")
        lnkSuppliers.Visible = IsMenuVisible(menuConfigs, currentUser, "Suppliers", "SUPPLIER_VIEW")
        lnkEmployees.Visible = IsMenuVisible(menuConfigs, currentUser, "Employees", "EMPLOYEE_VIEW")
        lnkProducts.Visible = IsMenuVisible(menuConfigs, currentUser, "Products", "PRODUCT_VIEW")
        lnkPurchase.Visible = IsMenuVisible(menuConfigs, currentUser, "Purchase", "PURCHASE_VIEW")
        lnkPurchaseReturns.Visible = IsMenuVisible(menuConfigs, currentUser, "PurchaseReturns", "PURCHASE_RETURN_VIEW")
        lnkSales.Visible = IsMenuVisible(menuConfigs, currentUser, "Sales", "SALES_VIEW")
        lnkInventoryTransfers.Visible = IsMenuVisible(menuConfigs, currentUser, "InventoryTransfers", "INVENTORY_TRANSFER_VIEW")
        lnkPaymentVoucher.Visible = IsMenuVisible(menuConfigs, currentUser, "PaymentVoucher", "PAYMENT_VOUCHER_VIEW")
        ' Customer receipts fall back to the payment voucher permission rather than a key of their
        ' own.
        lnkCustomerPaymentReceipt.Visible = IsMenuVisible(menuConfigs, currentUser, "CustomerPaymentReceipt", "PAYMENT_VOUCHER_VIEW")
        lnkCashSessions.Visible = IsMenuVisible(menuConfigs, currentUser, "CashSessions", "CASH_SESSION_VIEW")
        lnkCustomerFollowUp.Visible = IsMenuVisible(menuConfigs, currentUser, "CustomerFollowUp", "FOLLOWUP_VIEW")
        lnkSalesReturn.Visible = IsMenuVisible(menuConfigs, currentUser, "SalesReturn", "SALES_RETURN_VIEW")
        lnkDamageItems.Visible = IsMenuVisible(menuConfigs, currentUser, "DamageItems", "DAMAGE_VIEW")
        lnkAnalytics.Visible = IsMenuVisible(menuConfigs, currentUser, "AnalyticsHub", "REPORTS_VIEW")
        ' HelpGuide has an empty default permission. When it is configured, enabled and has no
        ' permission key, IsMenuVisible shows it to any resolved user.
        lnkHelpGuide.Visible = IsMenuVisible(menuConfigs, currentUser, "HelpGuide", String.Empty)
        ' The Reports root has no menu key of its own here. It appears when at least one report
        ' entry passes IsMenuVisible, and OrElse stops at the first that does.
        Dim canSeeReports = IsMenuVisible(menuConfigs, currentUser, "BarcodePrinting", "REPORTS_VIEW") OrElse IsMenuVisible(menuConfigs, currentUser, "CashSessionReport", "CASH_SESSION_REPORT_VIEW") OrElse IsMenuVisible(menuConfigs, currentUser, "CustomerLedger", "REPORTS_VIEW") OrElse IsMenuVisible(menuConfigs, currentUser, "LoyaltyBalanceInquiry", "LOYALTY_BALANCE_VIEW") OrElse IsMenuVisible(menuConfigs, currentUser, "LoyaltyLedger", "LOYALTY_LEDGER_VIEW") OrElse IsMenuVisible(menuConfigs, currentUser, "LoyaltyAdjustment", "LOYALTY_ADJUSTMENT_VIEW") OrElse IsMenuVisible(menuConfigs, currentUser, "LoyaltyReports", "LOYALTY_REPORT_VIEW") OrElse IsMenuVisible(menuConfigs, currentUser, "DailySummaryReport", "REPORTS_VIEW") OrElse IsMenuVisible(menuConfigs, currentUser, "ExpenseReport", "REPORTS_VIEW") OrElse IsMenuVisible(menuConfigs, currentUser, "InventoryReports", "REPORTS_VIEW") OrElse IsMenuVisible(menuConfigs, currentUser, "PayrollRegisters", "REPORTS_VIEW") OrElse IsMenuVisible(menuConfigs, currentUser, "PurchaseReport", "PURCHASE_REPORT_VIEW") OrElse IsMenuVisible(menuConfigs, currentUser, "SalesHistory", "SALES_HISTORY_VIEW") OrElse IsMenuVisible(menuConfigs, currentUser, "SalesReport", "REPORTS_VIEW") OrElse IsMenuVisible(menuConfigs, currentUser, "SupplierLedger", "REPORTS_VIEW") OrElse IsMenuVisible(menuConfigs, currentUser, "AuditTrailReport", "AUDIT_TRAIL_VIEW") OrElse IsMenuVisible(menuConfigs, currentUser, "SystemErrorsReport", "SYSTEM_ERROR_LOG_VIEW") OrElse IsMenuVisible(menuConfigs, currentUser, "Transactions", "REPORTS_VIEW")
        lnkReportsRoot.Visible = canSeeReports
        ' The Setup root follows the same any-child rule, with most children defaulting to
        ' SECURITY_MANAGE unless a stored config sets another key.
        Dim canSeeSetup = IsMenuVisible(menuConfigs, currentUser, "SecurityUsers", "USER_MANAGE") OrElse IsMenuVisible(menuConfigs, currentUser, "SecurityRoles", "SECURITY_MANAGE") OrElse IsMenuVisible(menuConfigs, currentUser, "MenuConfiguration", "SECURITY_MANAGE") OrElse IsMenuVisible(menuConfigs, currentUser, "SetupBranches", "SECURITY_MANAGE") OrElse IsMenuVisible(menuConfigs, currentUser, "EnterpriseInformation", "SECURITY_MANAGE") OrElse IsMenuVisible(menuConfigs, currentUser, "SalesDiscountPolicy", "SECURITY_MANAGE") OrElse IsMenuVisible(menuConfigs, currentUser, "CustomerFollowUpPolicy", "SECURITY_MANAGE") OrElse IsMenuVisible(menuConfigs, currentUser, "AccountCategorySetup", "ACCOUNT_CATEGORY_SETUP_VIEW") OrElse IsMenuVisible(menuConfigs, currentUser, "MenuSetupProductGroups", "SECURITY_MANAGE") OrElse IsMenuVisible(menuConfigs, currentUser, "MenuSetupProductSubGroups", "SECURITY_MANAGE") OrElse IsMenuVisible(menuConfigs, currentUser, "MenuSetupCompanies", "SECURITY_MANAGE") OrElse IsMenuVisible(menuConfigs, currentUser, "MenuSetupExpenses", "SECURITY_MANAGE") OrElse IsMenuVisible(menuConfigs, currentUser, "MenuSetupExpenseCategories", "SECURITY_MANAGE") OrElse IsMenuVisible(menuConfigs, currentUser, "MenuSetupCashAccounts", "SECURITY_MANAGE") OrElse IsMenuVisible(menuConfigs, currentUser, "MenuSetupPLAccounts", "SECURITY_MANAGE") OrElse IsMenuVisible(menuConfigs, currentUser, "MenuSetupBankAccounts", "SECURITY_MANAGE") OrElse IsMenuVisible(menuConfigs, currentUser, "MenuSetupFixedAssets", "SECURITY_MANAGE") OrElse IsMenuVisible(menuConfigs, currentUser, "MenuSetupMiscellaneousCategories", "SECURITY_MANAGE") OrElse IsMenuVisible(menuConfigs, currentUser, "MenuSetupInvestors", "SECURITY_MANAGE") OrElse IsMenuVisible(menuConfigs, currentUser, "BonusRuleSetup", "BONUS_RULE_SETUP_VIEW") OrElse IsMenuVisible(menuConfigs, currentUser, "BonusTargetSetup", "BONUS_TARGET_SETUP_VIEW") OrElse IsMenuVisible(menuConfigs, currentUser, "LoyaltyRuleSetup", "LOYALTY_RULE_SETUP_VIEW") OrElse IsMenuVisible(menuConfigs, currentUser, "CustomerInvestmentBenchmarkSetup", "CUSTOMER_INVESTMENT_BENCHMARK_VIEW") OrElse IsMenuVisible(menuConfigs, currentUser, "CustomerInvestments", "CUSTOMER_INVESTMENT_VIEW")
        lnkSetupRoot.Visible = canSeeSetup
        lnkPasswordReset.Visible = IsMenuVisible(menuConfigs, currentUser, "PasswordReset", "PASSWORD_RESET")
        lnkUserPassword.Visible = lnkPasswordReset.Visible
    End Sub

    ''' <summary>
    ''' A configured URL wins only when it is non-blank; otherwise the hard-coded default is used.
    ''' Both pass through ResolveUrl, so ~/ paths become rooted at the application. A missing link
    ''' control is skipped.
    ''' </summary>
    Private Sub ApplyMenuUrl(configs As Dictionary(Of String, AppMenuConfigurationRecord), menuKey As String, link As HtmlControls.HtmlAnchor, defaultUrl As String)
        If link Is Nothing Then
            Return
        End If

        If configs.ContainsKey(menuKey) AndAlso Not String.IsNullOrWhiteSpace(configs(menuKey).MenuUrl) Then
            link.HRef = ResolveUrl(configs(menuKey).MenuUrl)
        Else
            link.HRef = ResolveUrl(defaultUrl)
        End If
    End Sub

    ''' <summary>
    ''' Clearing first keeps items from doubling up with any the list already holds. The switcher is
    ''' shown only when the user has at least one accessible branch. Items are sorted by name and
    ''' carry the branch id as an invariant-culture string, the same form the change handler parses
    ''' back.
    ''' </summary>
    Private Sub BindBranchSwitcher(currentUser As UserIdentity)
        ddlBranchSwitcher.Items.Clear()
        ddlBranchSwitcher.Visible = currentUser IsNot Nothing AndAlso currentUser.AccessibleBranches IsNot Nothing AndAlso currentUser.AccessibleBranches.Count > 0
        If Not ddlBranchSwitcher.Visible Then
            Return
        End If

        For Each branchAccess In currentUser.AccessibleBranches.OrderBy(Function(item) item.BranchName)
            ddlBranchSwitcher.Items.Add(New ListItem(branchAccess.BranchName, branchAccess.BranchId.ToString(System.Globalization.CultureInfo.InvariantCulture)))
        Next

        ' Preselects the user's current branch. If that id is not among the accessible branches,
        ' no item is explicitly selected and the list shows its first entry.
        Dim selectedItem = ddlBranchSwitcher.Items.FindByValue(currentUser.BranchId.ToString(System.Globalization.CultureInfo.InvariantCulture))
        If selectedItem IsNot Nothing Then
            ddlBranchSwitcher.ClearSelection()
            selectedItem.Selected = True
        End If
    End Sub

    ''' <summary>
    ''' Shortcuts check permissions directly and ignore menu configurations, so disabling a menu
    ''' entry does not hide the matching shortcut.
    ''' </summary>
    Private Sub BindTopbarShortcuts(currentUser As UserIdentity)
        If currentUser Is Nothing Then
            lnkQuickSale.Visible = False
            lnkQuickReturn.Visible = False
            lnkQuickPurchase.Visible = False
            lnkQuickPurchaseReturn.Visible = False
            lnkQuickVoucher.Visible = False
            Return
        End If

        lnkQuickSale.Visible = currentUser.HasPermission("SALES_VIEW")
        lnkQuickReturn.Visible = currentUser.HasPermission("SALES_RETURN_VIEW")
        lnkQuickPurchase.Visible = currentUser.HasPermission("PURCHASE_VIEW")
        lnkQuickPurchaseReturn.Visible = currentUser.HasPermission("PURCHASE_RETURN_VIEW")
        lnkQuickVoucher.Visible = currentUser.HasPermission("PAYMENT_VOUCHER_VIEW")
    End Sub

    ''' <summary>
    ''' Decides one menu entry in order. With no user it is hidden. With no stored config for the
    ''' key, the default permission decides. A disabled config hides the entry. Otherwise the
    ''' config's permission key, or the default when that is blank, must be held, and when both are
    ''' blank the entry is shown without any check. Example: Sales configured and enabled with a
    ''' blank key falls back to SALES_VIEW.
    ''' </summary>
    Private Function IsMenuVisible(configs As Dictionary(Of String, AppMenuConfigurationRecord), currentUser As UserIdentity, menuKey As String, defaultPermissionKey As String) As Boolean
        If currentUser Is Nothing Then
            Return False
        End If

        If Not configs.ContainsKey(menuKey) Then
            Return currentUser.HasPermission(defaultPermissionKey)
        End If

        Dim config = configs(menuKey)
        If Not config.IsEnabled Then
            Return False
        End If

        Dim permissionKey = If(String.IsNullOrWhiteSpace(config.PermissionKey), defaultPermissionKey, config.PermissionKey)
        If Not String.IsNullOrWhiteSpace(permissionKey) AndAlso Not currentUser.HasPermission(permissionKey) Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Takes the first character after trimming and uppercases it culture-independently, so "  ops
    ''' team" gives "O". Blank names give "U".
    ''' </summary>
    Private Function GetUserInitial(displayName As String) As String
        If String.IsNullOrWhiteSpace(displayName) Then
            Return "U"
        End If

        Return displayName.Trim().Substring(0, 1).ToUpperInvariant()
    End Function

    ''' <summary>
    ''' The data attribute is set before the user check, so it is present whether or not the toggle
    ''' ends up visible. The toggle is shown only for a resolved user whose enterprise profile
    ''' enables AI help. A missing profile keeps it hidden.
    ''' </summary>
    Private Sub ApplyAiHelpVisibility(currentUser As UserIdentity, enterpriseProfile As EnterpriseProfileRecord)
        If aiHelpToggle Is Nothing Then
            Return
        End If

        aiHelpToggle.Visible = False
        aiHelpToggle.Attributes("data-ai-help-url") = ResolveUrl("~/Scripts/AiHelp.ashx")
        If currentUser Is Nothing Then
            Return
        End If

        aiHelpToggle.Visible = enterpriseProfile IsNot Nothing AndAlso enterpriseProfile.AiHelpVisible
    End Sub

    ''' <summary>
    ''' Uses the trimmed enterprise name for both the page kicker and the brand title. A fixed
    ''' default label is used when there is no profile or the name is blank.
    ''' </summary>
    Private Sub ApplyEnterpriseBranding(enterpriseProfile As EnterpriseProfileRecord)
        Dim brandLabel = "Vendro"
        If enterpriseProfile IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(enterpriseProfile.Name) Then
            brandLabel = enterpriseProfile.Name.Trim()
        End If

        lblPageKicker.Text = brandLabel
        lblBrandTitle.Text = brandLabel
    End Sub

    ''' <summary>
    ''' Fills the print header only on pages under ~/Reports/ for a resolved user. Contact details
    ''' come from the current branch, and enterprise details are used only when the branch yields
    ''' none at all, not field by field. Example: a branch with only phone 555 gives "555" alone,
    ''' even if the enterprise has an email. A branch with nothing gives the enterprise's phone,
    ''' email and address joined by " | ".
    ''' </summary>
    Private Sub BindReportPrintHeader(currentUser As UserIdentity, enterpriseProfile As EnterpriseProfileRecord)
        Dim currentAppPath = VirtualPathUtility.ToAppRelative(Request.AppRelativeCurrentExecutionFilePath)
        Dim isReportPage = currentAppPath.StartsWith("~/Reports/", StringComparison.OrdinalIgnoreCase)
        pnlReportPrintHeader.Visible = isReportPage AndAlso currentUser IsNot Nothing
        If Not pnlReportPrintHeader.Visible Then
            Return
        End If

        Dim branchSettings = _branchSettingsService.GetCurrentBranchSettings(currentUser)
        ' The company name falls back to a fixed name when the profile or its name is missing.
        lblReportPrintCompanyName.Text = If(enterpriseProfile Is Nothing OrElse String.IsNullOrWhiteSpace(enterpriseProfile.Name), "Sample Retail Company", enterpriseProfile.Name)
        Dim companyDetailsParts As New List(Of String)()
        If branchSettings IsNot Nothing Then
            If Not String.IsNullOrWhiteSpace(branchSettings.ContactNumber) Then
                companyDetailsParts.Add(branchSettings.ContactNumber.Trim())
            End If
            If Not String.IsNullOrWhiteSpace(branchSettings.EmailAddress) Then
                companyDetailsParts.Add(branchSettings.EmailAddress.Trim())
            End If
            If Not String.IsNullOrWhiteSpace(branchSettings.Address) Then
                companyDetailsParts.Add(branchSettings.Address.Trim())
            End If
        End If

        If companyDetailsParts.Count = 0 AndAlso enterpriseProfile IsNot Nothing Then
            If Not String.IsNullOrWhiteSpace(enterpriseProfile.PhoneNo) Then
                companyDetailsParts.Add(enterpriseProfile.PhoneNo.Trim())
            End If
            If Not String.IsNullOrWhiteSpace(enterpriseProfile.EmailAddress) Then
                companyDetailsParts.Add(enterpriseProfile.EmailAddress.Trim())
            End If
            If Not String.IsNullOrWhiteSpace(enterpriseProfile.Address) Then
                companyDetailsParts.Add(enterpriseProfile.Address.Trim())
            End If
        End If

        lblReportPrintCompanyDetails.Text = String.Join(" | ", companyDetailsParts)

        ' The logo comes only from branch settings. When there is none, the image URL and alt text
        ' are cleared explicitly so no earlier value is rendered.
        Dim logoUrl = If(branchSettings Is Nothing, String.Empty, branchSettings.LogoUrl)
        imgReportPrintLogo.Visible = Not String.IsNullOrWhiteSpace(logoUrl)
        If imgReportPrintLogo.Visible Then
            imgReportPrintLogo.ImageUrl = ResolveUrl(logoUrl)
            imgReportPrintLogo.AlternateText = lblReportPrintCompanyName.Text
        Else
            imgReportPrintLogo.ImageUrl = String.Empty
            imgReportPrintLogo.AlternateText = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' Shown only for a resolved, authenticated user. The section label and back text depend only
    ''' on the current path. The back URL may come from session history or the referrer, so the text
    ''' and the link target can refer to different pages.
    ''' </summary>
    Private Sub BindBreadcrumbs(currentUser As UserIdentity)
        pnlBreadcrumbBar.Visible = currentUser IsNot Nothing AndAlso Page.User.Identity.IsAuthenticated
        If Not pnlBreadcrumbBar.Visible Then
            Return
        End If

        Dim currentAppPath = VirtualPathUtility.ToAppRelative(Request.AppRelativeCurrentExecutionFilePath)
        Dim currentTitle = If(String.IsNullOrWhiteSpace(lblPageTitle.Text), Page.Title, lblPageTitle.Text)
        lblBreadcrumbCurrent.Text = currentTitle
        lblBreadcrumbSection.Text = ResolveBreadcrumbSection(currentAppPath)
        Dim backUrl = ResolveBreadcrumbBackUrl(currentAppPath)
        ' ResolveUrl leaves an already rooted referrer path unchanged and maps the ~/ defaults to
        ' the application root.
        lnkBreadcrumbBack.NavigateUrl = ResolveUrl(backUrl)
        lblBreadcrumbBackText.Text = ResolveBreadcrumbBackText(currentAppPath)
    End Sub

    ''' <summary>
    ''' Checks run in order and the first match wins. Folder sections are tested by prefix, then
    ''' single pages by name fragment, then Dashboard, with Application as the fallback. Example:
    ''' ~/Reports/SalesHistory.aspx returns Reports, not Sales, because the prefix test runs first.
    ''' </summary>
    Private Function ResolveBreadcrumbSection(appRelativePath As String) As String
        Dim normalizedPath = If(appRelativePath, String.Empty).ToLowerInvariant()
        If normalizedPath.StartsWith("~/reports/", StringComparison.OrdinalIgnoreCase) Then
            Return "Reports"
        End If

        If normalizedPath.StartsWith("~/analytics/", StringComparison.OrdinalIgnoreCase) Then
            Return "Analytics"
        End If

        If normalizedPath.StartsWith("~/help/", StringComparison.OrdinalIgnoreCase) Then
            Return "Help"
        End If

        If normalizedPath.StartsWith("~/setup/", StringComparison.OrdinalIgnoreCase) Then
            Return "Setup"
        End If

        If normalizedPath.StartsWith("~/customers/", StringComparison.OrdinalIgnoreCase) Then
            Return "Customers"
        End If

        If normalizedPath.StartsWith("~/suppliers/", StringComparison.OrdinalIgnoreCase) Then
            Return "Suppliers"
        End If

        If normalizedPath.StartsWith("~/employees/", StringComparison.OrdinalIgnoreCase) Then
            Return "Employees"
        End If

        If normalizedPath.Contains("/saleshistory.aspx") OrElse normalizedPath.Contains("/salesinvoiceentry.aspx") Then
            Return "Sales"
        End If

        If normalizedPath.Contains("/salesreturns.aspx") OrElse normalizedPath.Contains("/salesreturnentry.aspx") Then
            Return "Sales Returns"
        End If

        If normalizedPath.Contains("/purchaseinvoicereport.aspx") OrElse normalizedPath.Contains("/purchaseinvoiceentry.aspx") Then
            Return "Purchase"
        End If

        If normalizedPath.Contains("/purchasereturns.aspx") OrElse normalizedPath.Contains("/purchasereturnentry.aspx") Then
            Return "Purchase Returns"
        End If

        If normalizedPath.Contains("/paymentvouchers.aspx") OrElse normalizedPath.Contains("/paymentvoucherentry.aspx") Then
            Return "Payment Vouchers"
        End If

        If normalizedPath.Contains("/customerpaymentreceipts.aspx") OrElse normalizedPath.Contains("/customerpaymentreceiptentry.aspx") Then
            Return "Customer Receipts"
        End If

        If normalizedPath.Contains("/cashsessions.aspx") OrElse normalizedPath.Contains("/cashsessionentry.aspx") Then
            Return "Cash Sessions"
        End If

        If normalizedPath.Contains("/inventorytransfers.aspx") OrElse normalizedPath.Contains("/inventorytransferentry.aspx") Then
            Return "Inventory Transfers"
        End If

        If normalizedPath.Contains("/damageitems.aspx") OrElse normalizedPath.Contains("/damageitementry.aspx") Then
            Return "Damage Items"
        End If

        If normalizedPath.Contains("/productsindex.aspx") Then
            Return "Products"
        End If

        If normalizedPath.Contains("/dashboard/") Then
            Return "Dashboard"
        End If

        Return "Application"
    End Function

    ''' <summary>
    ''' Only folder sections and entry pages get a specific label. List pages such as
    ''' ~/SalesHistory.aspx fall through to the plain Back.
    ''' </summary>
    Private Function ResolveBreadcrumbBackText(appRelativePath As String) As String
        Dim normalizedPath = If(appRelativePath, String.Empty).ToLowerInvariant()

        If normalizedPath.StartsWith("~/reports/", StringComparison.OrdinalIgnoreCase) Then
            Return "Back to Reports"
        End If

        If normalizedPath.StartsWith("~/analytics/", StringComparison.OrdinalIgnoreCase) Then
            Return "Back to Analytics"
        End If

        If normalizedPath.StartsWith("~/help/", StringComparison.OrdinalIgnoreCase) Then
            Return "Back to Help"
        End If

        If normalizedPath.StartsWith("~/setup/", StringComparison.OrdinalIgnoreCase) Then
            Return "Back to Setup"
        End If

        If normalizedPath.Contains("/salesinvoiceentry.aspx") Then
            Return "Back to Sales"
        End If

        If normalizedPath.Contains("/salesreturnentry.aspx") Then
            Return "Back to Sales Returns"
        End If

        If normalizedPath.Contains("/purchaseinvoiceentry.aspx") Then
            Return "Back to Purchase"
        End If

        If normalizedPath.Contains("/purchasereturnentry.aspx") Then
            Return "Back to Purchase Returns"
        End If

        If normalizedPath.Contains("/paymentvoucherentry.aspx") Then
            Return "Back to Payment Vouchers"
        End If

        If normalizedPath.Contains("/customerpaymentreceiptentry.aspx") Then
            Return "Back to Customer Receipts"
        End If

        If normalizedPath.Contains("/cashsessionentry.aspx") Then
            Return "Back to Cash Sessions"
        End If

        If normalizedPath.Contains("/inventorytransferentry.aspx") Then
            Return "Back to Inventory Transfers"
        End If

        If normalizedPath.Contains("/damageitementry.aspx") Then
            Return "Back to Damage Items"
        End If

        Return "Back"
    End Function

    ''' <summary>
    ''' Picks the back target in three tiers. First comes the previous tracked page from session.
    ''' Next is the referrer's path, when it is on the same host and is not the current page. Last
    ''' is a fixed parent per section, ending at the dashboard. Referrer paths drop their query
    ''' string because only AbsolutePath is used.
    ''' </summary>
    Private Function ResolveBreadcrumbBackUrl(appRelativePath As String) As String
        Dim rememberedBackUrl = GetRememberedBreadcrumbBackUrl()
        If Not String.IsNullOrWhiteSpace(rememberedBackUrl) Then
            Return rememberedBackUrl
        End If

        Dim referrer = Request.UrlReferrer
        ' The current page is resolved to the same rooted form as the referrer's AbsolutePath. A
        ' postback whose referrer is the page itself is therefore recognized and skipped.
        Dim currentPageUrl = ResolveUrl(appRelativePath)
        If referrer IsNot Nothing AndAlso referrer.Host.Equals(Request.Url.Host, StringComparison.OrdinalIgnoreCase) Then
            Dim referrerPath = referrer.AbsolutePath
            If Not String.Equals(referrerPath, currentPageUrl, StringComparison.OrdinalIgnoreCase) Then
                Return referrerPath
            End If
        End If

        Dim normalizedPath = If(appRelativePath, String.Empty).ToLowerInvariant()
        If normalizedPath.StartsWith("~/reports/", StringComparison.OrdinalIgnoreCase) Then
            Return "~/Reports/Index.aspx"
        End If

        If normalizedPath.StartsWith("~/analytics/", StringComparison.OrdinalIgnoreCase) Then
            Return "~/Analytics/Index.aspx"
        End If

        If normalizedPath.StartsWith("~/help/", StringComparison.OrdinalIgnoreCase) Then
            Return "~/Help/Index.aspx"
        End If

        If normalizedPath.StartsWith("~/setup/", StringComparison.OrdinalIgnoreCase) Then
            Return "~/Setup/Index.aspx"
        End If

        If normalizedPath.Contains("/salesinvoiceentry.aspx") Then
            Return "~/SalesHistory.aspx"
        End If

        If normalizedPath.Contains("/salesreturnentry.aspx") Then
            Return "~/SalesReturns.aspx"
        End If

        If normalizedPath.Contains("/purchaseinvoiceentry.aspx") Then
            Return "~/PurchaseInvoiceReport.aspx"
        End If

        If normalizedPath.Contains("/purchasereturnentry.aspx") Then
            Return "~/PurchaseReturns.aspx"
        End If

        If normalizedPath.Contains("/paymentvoucherentry.aspx") Then
            Return "~/PaymentVouchers.aspx"
        End If

        If normalizedPath.Contains("/customerpaymentreceiptentry.aspx") Then
            Return "~/CustomerPaymentReceipts.aspx"
        End If

        If normalizedPath.Contains("/cashsessionentry.aspx") Then
            Return "~/CashSessions.aspx"
        End If

        If normalizedPath.Contains("/inventorytransferentry.aspx") Then
            Return "~/InventoryTransfers.aspx"
        End If

        If normalizedPath.Contains("/damageitementry.aspx") Then
            Return "~/DamageItems.aspx"
        End If

        Return "~/Dashboard/Home.aspx"
    End Function

    ''' <summary>
    ''' Keeps the two-slot history. When the request path differs from the stored current page, the
    ''' old current becomes previous and the new path becomes current. Example: opening A then B
    ''' leaves previous A and current B, and reloading or posting back to B changes nothing, so Back
    ''' still points to A. Query strings are stripped, so ?id=1 and ?id=2 on one page count as the
    ''' same page.
    ''' </summary>
    Private Sub RememberBreadcrumbPage()
        If Context Is Nothing OrElse Context.Session Is Nothing OrElse Request Is Nothing Then
            Return
        End If

        If Not IsTrackableBreadcrumbPage() Then
            Return
        End If

        Dim currentRequestPath = ResolveAppRelativeRequestUrl(Request.RawUrl)
        ' Convert.ToString turns a missing session entry into an empty string, so a first visit
        ' only fills the current slot.
        Dim storedCurrentUrl = Convert.ToString(Context.Session(BreadcrumbCurrentUrlKey), System.Globalization.CultureInfo.InvariantCulture)

        If String.IsNullOrWhiteSpace(currentRequestPath) Then
            Return
        End If

        If Not String.Equals(storedCurrentUrl, currentRequestPath, StringComparison.OrdinalIgnoreCase) Then
            If Not String.IsNullOrWhiteSpace(storedCurrentUrl) Then
                Context.Session(BreadcrumbPreviousUrlKey) = storedCurrentUrl
            End If

            Context.Session(BreadcrumbCurrentUrlKey) = currentRequestPath
        End If
    End Sub

    ''' <summary>
    ''' Returns the previous page unless it is blank or equals the current path, so the back link
    ''' never points at the page being shown.
    ''' </summary>
    Private Function GetRememberedBreadcrumbBackUrl() As String
        If Context Is Nothing OrElse Context.Session Is Nothing OrElse Request Is Nothing Then
            Return String.Empty
        End If

        Dim previousPageUrl = Convert.ToString(Context.Session(BreadcrumbPreviousUrlKey), System.Globalization.CultureInfo.InvariantCulture)
        Dim currentRequestPath = ResolveAppRelativeRequestUrl(Request.RawUrl)
        If String.IsNullOrWhiteSpace(previousPageUrl) OrElse String.Equals(previousPageUrl, currentRequestPath, StringComparison.OrdinalIgnoreCase) Then
            Return String.Empty
        End If

        Return previousPageUrl
    End Function

    ''' <summary>
    ''' Cuts the query string before converting, so stored and compared paths never carry one.
    ''' Example: with the application rooted at /shop, /shop/Sales.aspx?id=5 becomes ~/Sales.aspx.
    ''' </summary>
    Private Function ResolveAppRelativeRequestUrl(rawUrl As String) As String
        If String.IsNullOrWhiteSpace(rawUrl) Then
            Return String.Empty
        End If

        Dim requestPath = rawUrl
        Dim queryIndex = requestPath.IndexOf("?"c)
        If queryIndex >= 0 Then
            requestPath = requestPath.Substring(0, queryIndex)
        End If

        Return VirtualPathUtility.ToAppRelative(requestPath)
    End Function

    ''' <summary>
    ''' Excludes blank paths and any path containing the login or error page, so visiting them never
    ''' displaces the remembered history.
    ''' </summary>
    Private Function IsTrackableBreadcrumbPage() As Boolean
        Dim currentAppPath = VirtualPathUtility.ToAppRelative(Request.AppRelativeCurrentExecutionFilePath)
        If String.IsNullOrWhiteSpace(currentAppPath) Then
            Return False
        End If

        Dim normalizedPath = currentAppPath.ToLowerInvariant()
        Return Not normalizedPath.Contains("/account/login.aspx") AndAlso
            Not normalizedPath.Contains("/error.aspx")
    End Function

End Class
