' Builds the reports landing page as titled groups of navigation tiles and shows only the reports
' the signed-in user may open. On the first request BindTiles reads the menu configurations once
' into a case-insensitive dictionary. For each group it creates an empty group, offers every
' candidate tile to AddTileIfVisible, and keeps the group only if at least one tile was added.
' IsTileVisible decides each tile from its menu configuration when the key has one, and otherwise
' from the tile's default permission key. The finished list is bound to a repeater, so groups and
' tiles appear on screen in the order of the calls in BindTiles.
Option Strict On
Option Explicit On

Imports System
Imports System.Collections.Generic
Imports System.Linq

Partial Class Reports_IndexPage
    Inherits AuthenticatedPage

    ''' <summary>
    ''' One service instance per page instance, used only in BindTiles to read menu configurations.
    ''' </summary>
    Private ReadOnly _securityService As New SecurityService()

    ''' <summary>
    ''' An empty sequence means this page names no permission keys of its own, so which reports a
    ''' user sees is decided per tile in IsTileVisible.
    ''' </summary>
    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return Enumerable.Empty(Of String)()
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Title = "Reports"

        ' Tiles are built only on the first request, so a postback does not re-read configurations
        ' or re-check permissions.
        If Not IsPostBack Then
            BindTiles()
        End If
    End Sub

    Private Sub BindTiles()
        ' Keying by MenuKey with OrdinalIgnoreCase makes a lookup of "salesreport" find a
        ' configuration stored as "SalesReport". ToDictionary throws if two configurations share a
        ' key that differs only by case, so such keys must stay unique.
        Dim configs = _securityService.GetMenuConfigurations().ToDictionary(Function(item) item.MenuKey, StringComparer.OrdinalIgnoreCase)
        ' Groups are appended in the order built below, and that order is the display order.
        Dim groups As New List(Of NavigationTileGroupRecord)()

        ' Each group follows the same three steps: create it empty, offer its tiles, then keep it
        ' only if any tile survived. For example, a user who holds only REPORTS_VIEW, with no
        ' configurations, sees Daily Summary and Transactions here but not Sales History or
        ' Purchase Report.
        Dim operationsGroup = CreateGroup(
            "Operations",
            "Core operational history, daily activity, and document access.")
        ' The arguments are the menu key for the configuration lookup, the fallback permission,
        ' then the title, description and URL shown on the tile.
        AddTileIfVisible(operationsGroup.Tiles, configs, "DailySummaryReport", "REPORTS_VIEW", "Daily Summary", "Review daily purchases, sales, returns, and expenses.", "~/Reports/DailySummary.aspx")
        AddTileIfVisible(operationsGroup.Tiles, configs, "Transactions", "REPORTS_VIEW", "Transactions", "Combined operational document history.", "~/Transactions.aspx")
        AddTileIfVisible(operationsGroup.Tiles, configs, "SalesHistory", "SALES_HISTORY_VIEW", "Sales History", "Reprint and manage existing sales invoices.", "~/SalesHistory.aspx")
        AddTileIfVisible(operationsGroup.Tiles, configs, "PurchaseReport", "PURCHASE_REPORT_VIEW", "Purchase Report", "Review and reopen posted purchase invoices.", "~/PurchaseInvoiceReport.aspx")
        AddTileIfVisible(operationsGroup.Tiles, configs, "CashSessionReport", "CASH_SESSION_REPORT_VIEW", "Cash Session Report", "Review branch-wide cash sessions and user-level cash movement.", "~/Reports/CashSessionReport.aspx")
        ' Operations disappears entirely when none of its five tiles is visible.
        AddGroupIfAny(groups, operationsGroup)

        Dim inventoryGroup = CreateGroup(
            "Inventory & Products",
            "Stock valuation, movement, barcode, and product demand visibility.")
        AddTileIfVisible(inventoryGroup.Tiles, configs, "InventoryReports", "REPORTS_VIEW", "Inventory Reports", "See stock valuation, movement, and reorder status.", "~/Reports/InventoryReports.aspx")
        AddTileIfVisible(inventoryGroup.Tiles, configs, "InventoryMovementReport", "INVENTORY_MOVEMENT_REPORT_VIEW", "Inventory Movement Report", "Track opening, stock in, stock out, sold, adjusted, and closing stock.", "~/Reports/InventoryMovementReport.aspx")
        AddTileIfVisible(inventoryGroup.Tiles, configs, "InventorySalesAnalysisReport", "REPORTS_VIEW", "Inventory Sales Analysis", "Compare opening, purchase, sale, bonus, and closing values by item.", "~/Reports/InventorySalesAnalysis.aspx")
        AddTileIfVisible(inventoryGroup.Tiles, configs, "TopSellingProductsReport", "TOP_SELLING_REPORT_VIEW", "Top Selling Products Report", "Rank products by quantity sold, revenue, or profit.", "~/Reports/TopSellingProducts.aspx")
        AddTileIfVisible(inventoryGroup.Tiles, configs, "SlowMovingStockReport", "SLOW_STOCK_REPORT_VIEW", "Slow Moving Stock Report", "Spot stock that is idle, slow moving, or dead in the selected period.", "~/Reports/SlowMovingStock.aspx")
        AddTileIfVisible(inventoryGroup.Tiles, configs, "BarcodePrinting", "REPORTS_VIEW", "Barcode Printing", "Build printable barcode sheets for selected products.", "~/Reports/BarcodePrinting.aspx")
        AddGroupIfAny(groups, inventoryGroup)

        Dim salesGroup = CreateGroup(
            "Sales Analytics",
            "Sales performance, trends, customer value, and forecasting.")
        AddTileIfVisible(salesGroup.Tiles, configs, "SalesReport", "REPORTS_VIEW", "Sales Reports", "Analyze invoice-level sales totals and activity.", "~/Reports/SalesReport.aspx")
        AddTileIfVisible(salesGroup.Tiles, configs, "SalesSummaryReport", "SALES_SUMMARY_REPORT_VIEW", "Sales Summary Report", "Monitor sales totals, bill size, tax, and trend by day, week, or month.", "~/Reports/SalesSummary.aspx")
        AddTileIfVisible(salesGroup.Tiles, configs, "CustomerAnalyticsReport", "CUSTOMER_ANALYTICS_REPORT_VIEW", "Customer Analytics Report", "Track unique, new, repeat, and top-spending customers.", "~/Reports/CustomerAnalytics.aspx")
        AddTileIfVisible(salesGroup.Tiles, configs, "CategoryBrandPerformanceReport", "CATEGORY_BRAND_REPORT_VIEW", "Category / Brand Performance Report", "Measure contribution and profit by category or brand.", "~/Reports/CategoryBrandPerformance.aspx")
        AddTileIfVisible(salesGroup.Tiles, configs, "HourlySalesReport", "HOURLY_SALES_REPORT_VIEW", "Hourly Sales Report", "Find peak business hours and transaction patterns by time of day.", "~/Reports/HourlySalesReport.aspx")
        AddTileIfVisible(salesGroup.Tiles, configs, "SalesForecastReport", "SALES_FORECAST_REPORT_VIEW", "Sales Forecast Report", "Project month-wise future sales using customer investment, historical trend, or both.", "~/Reports/SalesForecastReport.aspx")
        AddGroupIfAny(groups, salesGroup)

        Dim financeGroup = CreateGroup(
            "Ledgers & Finance",
            "Ledger, GST, expense, payroll, and profit reporting.")
        AddTileIfVisible(financeGroup.Tiles, configs, "CustomerLedger", "REPORTS_VIEW", "Customer Ledger", "Review customer running balances and transaction movement.", "~/Reports/CustomerLedger.aspx")
        AddTileIfVisible(financeGroup.Tiles, configs, "SupplierLedger", "REPORTS_VIEW", "Supplier Ledger", "Review supplier balances, purchases, and payments.", "~/Reports/SupplierLedger.aspx")
        AddTileIfVisible(financeGroup.Tiles, configs, "ExpenseReport", "REPORTS_VIEW", "Expense Reports", "Track expenses by category, payment source, and user.", "~/Reports/ExpenseReport.aspx")
        AddTileIfVisible(financeGroup.Tiles, configs, "ProfitLossReport", "REPORTS_VIEW", "Profit and Loss", "See net sales, cost of goods sold, expenses, and profit.", "~/Reports/ProfitLoss.aspx")
        AddTileIfVisible(financeGroup.Tiles, configs, "ProfitabilityReport", "PROFITABILITY_REPORT_VIEW", "Profitability Report", "Review revenue, cost, profit, and margin by invoice, product, or category.", "~/Reports/ProfitabilityReport.aspx")
        AddTileIfVisible(financeGroup.Tiles, configs, "PaymentMethodReport", "PAYMENT_METHOD_REPORT_VIEW", "Payment Method Report", "Compare collection amounts by cash, bank, or other payment methods.", "~/Reports/PaymentMethodReport.aspx")
        AddTileIfVisible(financeGroup.Tiles, configs, "InvestorShareReport", "REPORTS_VIEW", "Investor Share Report", "Compute investor share from the selected period net profit.", "~/Reports/InvestorShareReport.aspx")
        AddTileIfVisible(financeGroup.Tiles, configs, "PayrollRegisters", "REPORTS_VIEW", "Payroll Registers", "Manage monthly employee payroll postings.", "~/Reports/PayrollRegisters.aspx")
        AddTileIfVisible(financeGroup.Tiles, configs, "SalesGstReport", "REPORTS_VIEW", "Sales GST Report", "Review GST collected on posted sales invoices.", "~/Reports/SalesGstReport.aspx")
        AddTileIfVisible(financeGroup.Tiles, configs, "SalesReturnGstReport", "REPORTS_VIEW", "Sales Return GST Report", "Review GST reversed through posted sales returns.", "~/Reports/SalesReturnGstReport.aspx")
        AddGroupIfAny(groups, financeGroup)

        Dim performanceGroup = CreateGroup(
            "People Performance",
            "Cashier, salesperson, bonus, and incentive reporting.")
        AddTileIfVisible(performanceGroup.Tiles, configs, "CashierPerformanceReport", "CASHIER_PERFORMANCE_REPORT_VIEW", "Cashier Performance Report", "Compare invoices, sales, discounts, and returns by cashier login.", "~/Reports/StaffPerformance.aspx")
        AddTileIfVisible(performanceGroup.Tiles, configs, "SalesPersonPerformanceReport", "SALESPERSON_PERFORMANCE_REPORT_VIEW", "Staff Performance Report", "Measure invoice count, sales, and discount by salesperson.", "~/Reports/SalesPersonPerformance.aspx")
        AddTileIfVisible(performanceGroup.Tiles, configs, "SalesmanBonusReport", "SALESMAN_BONUS_REPORT_VIEW", "Salesman Performance Report", "Track sales, returns, targets, and payable bonus by salesman.", "~/Reports/SalesmanBonusReport.aspx")
        AddTileIfVisible(performanceGroup.Tiles, configs, "BonusCalculation", "BONUS_CALCULATION_VIEW", "Bonus Calculation", "Run or recalculate salesman bonus snapshots for the selected period.", "~/BonusCalculation.aspx")
        AddTileIfVisible(performanceGroup.Tiles, configs, "BonusVoucher", "BONUS_VOUCHER_VIEW", "Bonus Voucher", "Review payable bonus and post linked payment vouchers safely.", "~/BonusVoucher.aspx")
        AddTileIfVisible(performanceGroup.Tiles, configs, "BonusReport", "BONUS_REPORT_VIEW", "Bonus Report", "Review detailed and summary bonus earned, deductions, and balances.", "~/Reports/BonusReport.aspx")
        AddGroupIfAny(groups, performanceGroup)

        Dim customerProgramsGroup = CreateGroup(
            "Customer Programs",
            "Loyalty and customer investment performance reporting.")
        AddTileIfVisible(customerProgramsGroup.Tiles, configs, "LoyaltyBalanceInquiry", "LOYALTY_BALANCE_VIEW", "Loyalty Balance Inquiry", "Check customer loyalty balances, tiers, and available points.", "~/LoyaltyBalanceInquiry.aspx")
        AddTileIfVisible(customerProgramsGroup.Tiles, configs, "LoyaltyLedger", "LOYALTY_LEDGER_VIEW", "Loyalty Ledger", "Trace earned, redeemed, expired, and restored loyalty points.", "~/LoyaltyLedger.aspx")
        AddTileIfVisible(customerProgramsGroup.Tiles, configs, "LoyaltyAdjustment", "LOYALTY_ADJUSTMENT_VIEW", "Loyalty Adjustment", "Post audited manual loyalty point adjustments for customers.", "~/LoyaltyAdjustment.aspx")
        AddTileIfVisible(customerProgramsGroup.Tiles, configs, "LoyaltyReports", "LOYALTY_REPORT_VIEW", "Loyalty Reports", "Review balances, top loyal customers, activity, and liability summary.", "~/Reports/LoyaltyReports.aspx")
        AddTileIfVisible(customerProgramsGroup.Tiles, configs, "CustomerInvestmentReport", "CUSTOMER_INVESTMENT_REPORT_VIEW", "Customer Investment Report", "Compare customer investments against achieved sales, ratio, return, and benchmark status.", "~/Reports/CustomerInvestmentReport.aspx")
        AddGroupIfAny(groups, customerProgramsGroup)

        Dim diagnosticsGroup = CreateGroup(
            "Audit & Diagnostics",
            "System monitoring, traceability, and runtime troubleshooting.")
        AddTileIfVisible(diagnosticsGroup.Tiles, configs, "AuditTrailReport", "AUDIT_TRAIL_VIEW", "Audit Trail", "See who changed records, when they changed them, and from which module.", "~/Reports/AuditTrail.aspx")
        AddTileIfVisible(diagnosticsGroup.Tiles, configs, "SystemErrorsReport", "SYSTEM_ERROR_LOG_VIEW", "System Errors", "Review captured runtime errors and reference codes for troubleshooting.", "~/Reports/SystemErrors.aspx")
        AddGroupIfAny(groups, diagnosticsGroup)

        ' If the user can see no tile at all, an empty list is bound and the repeater renders no
        ' groups.
        rptGroups.DataSource = groups
        rptGroups.DataBind()
    End Sub

    ''' <summary>
    ''' Starting each group with a ready, empty tile list lets AddTileIfVisible add to it directly
    ''' without a null check.
    ''' </summary>
    Private Shared Function CreateGroup(title As String, description As String) As NavigationTileGroupRecord
        Return New NavigationTileGroupRecord With {
            .Title = title,
            .Description = description,
            .Tiles = New List(Of NavigationTileRecord)()
        }
    End Function

    ''' <summary>
    ''' Skips a null group, a null tile list or an empty one, so the page never renders a heading
    ''' with no tiles under it.
    ''' </summary>
    Private Shared Sub AddGroupIfAny(groups As List(Of NavigationTileGroupRecord), group As NavigationTileGroupRecord)
        If group Is Nothing OrElse group.Tiles Is Nothing OrElse group.Tiles.Count = 0 Then
            Return
        End If

        groups.Add(group)
    End Sub

    ''' <summary>
    ''' The menu key and permission key are used only for the visibility check and are not stored on
    ''' the tile. Only the title, description and URL reach the page.
    ''' </summary>
    Private Sub AddTileIfVisible(tiles As List(Of NavigationTileRecord), configs As Dictionary(Of String, AppMenuConfigurationRecord), menuKey As String, defaultPermissionKey As String, title As String, description As String, navigateUrl As String)
        If Not IsTileVisible(configs, menuKey, defaultPermissionKey) Then
            Return
        End If

        tiles.Add(New NavigationTileRecord With {
            .Title = title,
            .Description = description,
            .NavigateUrl = navigateUrl
        })
    End Sub

    ''' <summary>
    ''' Decides visibility in a fixed order: no user means hidden. Next, if a configuration exists
    ''' for the key, its enabled flag and permission take precedence. Only without a configuration
    ''' does the default permission decide.
    ''' </summary>
    Private Function IsTileVisible(configs As Dictionary(Of String, AppMenuConfigurationRecord), menuKey As String, defaultPermissionKey As String) As Boolean
        ' Without a signed-in user every tile is hidden, so the page shows no groups.
        If CurrentUser Is Nothing Then
            Return False
        End If

        ' A configuration overrides the tile's default permission, so an administrator can change
        ' access to a report without editing this list.
        If configs.ContainsKey(menuKey) Then
            Dim config = configs(menuKey)
            ' A disabled configuration hides the tile even from a user who holds every permission.
            If Not config.IsEnabled Then
                Return False
            End If

            ' A blank configured permission falls back to the default. For example, a SalesHistory
            ' configuration with an empty PermissionKey still checks SALES_HISTORY_VIEW, but one
            ' set to REPORTS_VIEW checks that key instead.
            Dim permissionKey As String = If(String.IsNullOrWhiteSpace(config.PermissionKey), defaultPermissionKey, config.PermissionKey)
            ' When both the configured and the default keys are blank, the tile is shown to any
            ' signed-in user. This open case exists only when a configuration is present.
            Return String.IsNullOrWhiteSpace(permissionKey) OrElse CurrentUser.HasPermission(permissionKey)
        End If

        ' With no configuration for the key, the user must hold the default permission. Every call
        ' in this page passes a non-blank default key.
        Return CurrentUser.HasPermission(defaultPermissionKey)
    End Function
End Class
