Imports System.Data.SqlClient
Imports System.Globalization

''' <summary>
''' Seeds what the code reads and nothing else writes: every permission key the pages check, the
''' Admin, Manager, Cashier and Inventory roles with their default permission sets, and one
''' AppMenuConfigurations row per menu key. Rows that already exist are left as they are.
''' </summary>
Public Class SecurityBootstrapService
    ''' <summary>
    ''' Every key here gets an AppPermissions row on each EnsureSeedData run. A key used by a menu
    ''' seed or a role default but absent from this list has no such row, so the role grant query
    ''' finds nothing to insert for it and raises no error.
    ''' </summary>
    Public Shared ReadOnly AllPermissionKeys As String() = {
        "ACCOUNT_CATEGORY_SETUP_VIEW", "AUDIT_TRAIL_VIEW", "BONUS_CALCULATION_VIEW", "BONUS_REPORT_VIEW",
        "BONUS_RULE_SETUP_VIEW", "BONUS_TARGET_SETUP_VIEW", "BONUS_VOUCHER_VIEW",
        "CASHIER_PERFORMANCE_REPORT_VIEW", "CASH_SESSION_REPORT_VIEW", "CASH_SESSION_VIEW",
        "CATEGORY_BRAND_REPORT_VIEW", "CUSTOMER_ANALYTICS_REPORT_VIEW", "CUSTOMER_INVESTMENT_BENCHMARK_VIEW",
        "CUSTOMER_INVESTMENT_REPORT_VIEW", "CUSTOMER_INVESTMENT_VIEW", "CUSTOMER_RECEIPT_VIEW",
        "CUSTOMER_VIEW", "DAMAGE_VIEW", "DASHBOARD_VIEW", "EMPLOYEE_VIEW", "FOLLOWUP_VIEW",
        "HOURLY_SALES_REPORT_VIEW", "INVENTORY_MOVEMENT_REPORT_VIEW", "INVENTORY_TRANSFER_VIEW",
        "LOYALTY_ADJUSTMENT_VIEW", "LOYALTY_BALANCE_VIEW", "LOYALTY_LEDGER_VIEW", "LOYALTY_REPORT_VIEW",
        "LOYALTY_RULE_SETUP_VIEW", "PASSWORD_RESET", "PAYMENT_METHOD_REPORT_VIEW", "PAYMENT_VOUCHER_VIEW",
        "PRODUCT_EDIT", "PRODUCT_VIEW", "PROFITABILITY_REPORT_VIEW", "PURCHASE_POST", "PURCHASE_REPORT_VIEW",
        "PURCHASE_RETURN_VIEW", "PURCHASE_VIEW", "REPORTS_VIEW", "SALESMAN_BONUS_REPORT_VIEW",
        "SALESPERSON_PERFORMANCE_REPORT_VIEW", "SALES_FORECAST_REPORT_VIEW", "SALES_HISTORY_VIEW",
        "SALES_RETURN_VIEW", "SALES_SUMMARY_REPORT_VIEW", "SALES_VIEW", "SALES_VOID", "SECURITY_MANAGE",
        "SLOW_STOCK_REPORT_VIEW", "SUPPLIER_VIEW", "SYSTEM_ERROR_LOG_VIEW", "TOP_SELLING_REPORT_VIEW",
        "USER_MANAGE"
    }

    ' MenuKey|MenuTitle|MenuUrl|PermissionKey, in menu order.
    Private Shared ReadOnly MenuSeeds As String() = {
            "Dashboard|Dashboard|~/Dashboard/Home.aspx|DASHBOARD_VIEW",
            "Customers|Customers|~/Customers/Index.aspx|CUSTOMER_VIEW",
            "Suppliers|Suppliers|~/Suppliers/Index.aspx|SUPPLIER_VIEW",
            "Employees|Employees|~/Employees/Index.aspx|EMPLOYEE_VIEW",
            "Products|Products|~/ProductsIndex.aspx|PRODUCT_VIEW",
            "Purchase|Purchase|~/PurchaseInvoiceReport.aspx|PURCHASE_VIEW",
            "PurchaseReturns|Purchase Returns|~/PurchaseReturns.aspx|PURCHASE_RETURN_VIEW",
            "Sales|Sales|~/SalesHistory.aspx|SALES_VIEW",
            "InventoryTransfers|Inventory Transfers|~/InventoryTransfers.aspx|INVENTORY_TRANSFER_VIEW",
            "PaymentVoucher|Payment Voucher|~/PaymentVouchers.aspx|PAYMENT_VOUCHER_VIEW",
            "CustomerPaymentReceipt|Customer Payment Receipt|~/CustomerPaymentReceipts.aspx|PAYMENT_VOUCHER_VIEW",
            "CashSessions|Cash Sessions|~/CashSessions.aspx|CASH_SESSION_VIEW",
            "CustomerFollowUp|Customer Follow Up|~/CustomerFollowUps.aspx|FOLLOWUP_VIEW",
            "SalesReturn|Sales Return|~/SalesReturns.aspx|SALES_RETURN_VIEW",
            "DamageItems|Damage Items|~/DamageItems.aspx|DAMAGE_VIEW",
            "AnalyticsHub|Analytics Hub|~/Analytics/Index.aspx|REPORTS_VIEW",
            "HelpGuide|Help Guide|~/Help/Index.aspx|",
            "BarcodePrinting|Barcode Printing|~/Reports/BarcodePrinting.aspx|REPORTS_VIEW",
            "CashSessionReport|Cash Session Report|~/Reports/CashSessionReport.aspx|CASH_SESSION_REPORT_VIEW",
            "CustomerLedger|Customer Ledger|~/Reports/CustomerLedger.aspx|REPORTS_VIEW",
            "LoyaltyBalanceInquiry|Loyalty Balance Inquiry|~/LoyaltyBalanceInquiry.aspx|LOYALTY_BALANCE_VIEW",
            "LoyaltyLedger|Loyalty Ledger|~/LoyaltyLedger.aspx|LOYALTY_LEDGER_VIEW",
            "LoyaltyAdjustment|Loyalty Adjustment|~/LoyaltyAdjustment.aspx|LOYALTY_ADJUSTMENT_VIEW",
            "LoyaltyReports|Loyalty Reports|~/Reports/LoyaltyReports.aspx|LOYALTY_REPORT_VIEW",
            "DailySummaryReport|Daily Summary|~/Reports/DailySummary.aspx|REPORTS_VIEW",
            "ExpenseReport|Expense Reports|~/Reports/ExpenseReport.aspx|REPORTS_VIEW",
            "InventoryReports|Inventory Reports|~/Reports/InventoryReports.aspx|REPORTS_VIEW",
            "PayrollRegisters|Payroll Registers|~/Reports/PayrollRegisters.aspx|REPORTS_VIEW",
            "PurchaseReport|Purchase Report|~/PurchaseInvoiceReport.aspx|PURCHASE_REPORT_VIEW",
            "SalesHistory|Sales History|~/SalesHistory.aspx|SALES_HISTORY_VIEW",
            "SalesReport|Sales Reports|~/Reports/SalesReport.aspx|REPORTS_VIEW",
            "SupplierLedger|Supplier Ledger|~/Reports/SupplierLedger.aspx|REPORTS_VIEW",
            "AuditTrailReport|Audit Trail|~/Reports/AuditTrail.aspx|AUDIT_TRAIL_VIEW",
            "SystemErrorsReport|System Errors|~/Reports/SystemErrors.aspx|SYSTEM_ERROR_LOG_VIEW",
            "Transactions|Transactions|~/Transactions.aspx|REPORTS_VIEW",
            "SecurityUsers|Users|~/Security/Users.aspx|USER_MANAGE",
            "SecurityRoles|Roles|~/Security/Roles.aspx|SECURITY_MANAGE",
            "MenuConfiguration|Menu Setup|~/Security/MenuConfiguration.aspx|SECURITY_MANAGE",
            "SetupBranches|Branches|~/Setup/Branches.aspx|SECURITY_MANAGE",
            "EnterpriseInformation|Enterprise Information|~/Setup/EnterpriseInformation.aspx|SECURITY_MANAGE",
            "SalesDiscountPolicy|Sales Discount Setup|~/Setup/SalesDiscountPolicy.aspx|SECURITY_MANAGE",
            "CustomerFollowUpPolicy|Customer Follow Up Setup|~/Setup/CustomerFollowUpPolicy.aspx|SECURITY_MANAGE",
            "AccountCategorySetup|Account Categories|~/Setup/AccountCategories.aspx|ACCOUNT_CATEGORY_SETUP_VIEW",
            "MenuSetupProductGroups|Product Groups|~/MenuSetup/ProductGroups.aspx|SECURITY_MANAGE",
            "MenuSetupProductSubGroups|Product Sub Groups|~/MenuSetup/ProductSubGroups.aspx|SECURITY_MANAGE",
            "MenuSetupCompanies|Companies|~/MenuSetup/Companies.aspx|SECURITY_MANAGE",
            "MenuSetupExpenses|Expenses|~/MenuSetup/Expenses.aspx|SECURITY_MANAGE",
            "MenuSetupExpenseCategories|Expense Categories|~/MenuSetup/ExpenseCategories.aspx|SECURITY_MANAGE",
            "MenuSetupCashAccounts|Cash Accounts|~/MenuSetup/CashAccounts.aspx|SECURITY_MANAGE",
            "MenuSetupPLAccounts|P/L Account|~/MenuSetup/PLAccounts.aspx|SECURITY_MANAGE",
            "MenuSetupBankAccounts|Bank Account|~/MenuSetup/BankAccounts.aspx|SECURITY_MANAGE",
            "MenuSetupFixedAssets|Fixed Assets|~/FixedAssetsRegister.aspx|SECURITY_MANAGE",
            "MenuSetupMiscellaneousCategories|Miscellaneous Categories|~/MenuSetup/MiscellaneousCategories.aspx|SECURITY_MANAGE",
            "MenuSetupInvestors|Investors|~/MenuSetup/Investors.aspx|SECURITY_MANAGE",
            "BonusRuleSetup|Bonus Rule Setup|~/Setup/BonusRuleSetup.aspx|BONUS_RULE_SETUP_VIEW",
            "BonusTargetSetup|Bonus Target Setup|~/Setup/BonusTargetSetup.aspx|BONUS_TARGET_SETUP_VIEW",
            "LoyaltyRuleSetup|Loyalty Rule Setup|~/Setup/LoyaltyRuleSetup.aspx|LOYALTY_RULE_SETUP_VIEW",
            "CustomerInvestmentBenchmarkSetup|Customer Investment Benchmark|~/Setup/CustomerInvestmentBenchmark.aspx|CUSTOMER_INVESTMENT_BENCHMARK_VIEW",
            "CustomerInvestments|Customer Investments|~/CustomerInvestments.aspx|CUSTOMER_INVESTMENT_VIEW",
            "PasswordReset|Password Reset|~/Account/ResetPassword.aspx|PASSWORD_RESET",
            "InventoryMovementReport|Inventory Movement Report|~/Reports/InventoryMovementReport.aspx|INVENTORY_MOVEMENT_REPORT_VIEW",
            "InventorySalesAnalysisReport|Inventory Sales Analysis|~/Reports/InventorySalesAnalysis.aspx|REPORTS_VIEW",
            "TopSellingProductsReport|Top Selling Products Report|~/Reports/TopSellingProducts.aspx|TOP_SELLING_REPORT_VIEW",
            "SlowMovingStockReport|Slow Moving Stock Report|~/Reports/SlowMovingStock.aspx|SLOW_STOCK_REPORT_VIEW",
            "SalesSummaryReport|Sales Summary Report|~/Reports/SalesSummary.aspx|SALES_SUMMARY_REPORT_VIEW",
            "CustomerAnalyticsReport|Customer Analytics Report|~/Reports/CustomerAnalytics.aspx|CUSTOMER_ANALYTICS_REPORT_VIEW",
            "CategoryBrandPerformanceReport|Category / Brand Performance Report|~/Reports/CategoryBrandPerformance.aspx|CATEGORY_BRAND_REPORT_VIEW",
            "HourlySalesReport|Hourly Sales Report|~/Reports/HourlySalesReport.aspx|HOURLY_SALES_REPORT_VIEW",
            "SalesForecastReport|Sales Forecast Report|~/Reports/SalesForecastReport.aspx|SALES_FORECAST_REPORT_VIEW",
            "ProfitLossReport|Profit and Loss|~/Reports/ProfitLoss.aspx|REPORTS_VIEW",
            "ProfitabilityReport|Profitability Report|~/Reports/ProfitabilityReport.aspx|PROFITABILITY_REPORT_VIEW",
            "PaymentMethodReport|Payment Method Report|~/Reports/PaymentMethodReport.aspx|PAYMENT_METHOD_REPORT_VIEW",
            "InvestorShareReport|Investor Share Report|~/Reports/InvestorShareReport.aspx|REPORTS_VIEW",
            "SalesGstReport|Sales GST Report|~/Reports/SalesGstReport.aspx|REPORTS_VIEW",
            "SalesReturnGstReport|Sales Return GST Report|~/Reports/SalesReturnGstReport.aspx|REPORTS_VIEW",
            "CashierPerformanceReport|Cashier Performance Report|~/Reports/StaffPerformance.aspx|CASHIER_PERFORMANCE_REPORT_VIEW",
            "SalesPersonPerformanceReport|Staff Performance Report|~/Reports/SalesPersonPerformance.aspx|SALESPERSON_PERFORMANCE_REPORT_VIEW",
            "SalesmanBonusReport|Salesman Performance Report|~/Reports/SalesmanBonusReport.aspx|SALESMAN_BONUS_REPORT_VIEW",
            "BonusCalculation|Bonus Calculation|~/BonusCalculation.aspx|BONUS_CALCULATION_VIEW",
            "BonusVoucher|Bonus Voucher|~/BonusVoucher.aspx|BONUS_VOUCHER_VIEW",
            "BonusReport|Bonus Report|~/Reports/BonusReport.aspx|BONUS_REPORT_VIEW",
            "CustomerInvestmentReport|Customer Investment Report|~/Reports/CustomerInvestmentReport.aspx|CUSTOMER_INVESTMENT_REPORT_VIEW",
            "Reports|Reports|~/Reports/Index.aspx|REPORTS_VIEW",
            "Setup|Setup|~/Setup/Index.aspx|SECURITY_MANAGE"
    }

    ''' <summary>
    ''' These four names are the only roles the seeding creates. Roles created any other way are
    ''' left untouched.
    ''' </summary>
    Private Shared ReadOnly SeedRoleNames As String() = {"Admin", "Manager", "Cashier", "Inventory"}

    ''' <summary>
    ''' Order matters: permissions are inserted first because the role grant query looks them up by
    ''' key, and each role row is inserted before its grants because that query finds the role by
    ''' name. No transaction wraps the statements, so an exception stops the run and whatever was
    ''' already inserted stays.
    ''' </summary>
    Public Sub EnsureSeedData()
        ' The connection is opened once and shared by every statement in the three phases; both
        ' Execute and the role count query rely on it being open.
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            connection.Open()
            For Each permissionKey As String In AllPermissionKeys
                ' PermissionName is derived from the key, lower-cased first because ToTitleCase
                ' leaves all-capital words unchanged: CASH_SESSION_REPORT_VIEW becomes "cash
                ' session report view" and then "Cash Session Report View". An existing row keeps
                ' its stored name.
                Execute(connection, "IF NOT EXISTS (SELECT 1 FROM AppPermissions WHERE PermissionKey=@Key) INSERT INTO AppPermissions (PermissionKey, PermissionName) VALUES (@Key, @Name)",
                        "@Key", permissionKey, "@Name", CultureInfo.InvariantCulture.TextInfo.ToTitleCase(permissionKey.Replace("_", " ").ToLowerInvariant()))
            Next

            Dim securityRepository As New SecurityRepository()
            For Each roleName As String In SeedRoleNames
                ' A count is read instead of using IF NOT EXISTS because the loop must know
                ' whether the role is new to decide whether to grant its defaults.
                Using command As New SqlCommand("SELECT COUNT(1) FROM AppRoles WHERE RoleName=@RoleName", connection)
                    command.Parameters.AddWithValue("@RoleName", roleName)
                    ' An existing role is skipped together with its grants, so keys added to the
                    ' defaults later are not granted to it here, and a role whose grants stopped
                    ' part way on an earlier run is not completed on a rerun.
                    If Convert.ToInt32(command.ExecuteScalar()) > 0 Then Continue For
                End Using
                Execute(connection, "INSERT INTO AppRoles (RoleName, IsActive) VALUES (@RoleName, 1)", "@RoleName", roleName)
                ' Each key returned for this one role is inserted by its own statement; this
                ' insert has no existence check, so a key returned twice would be inserted twice.
                For Each permissionKey As String In securityRepository.GetDefaultPermissionKeys({roleName})
                    ' The cross join filtered by role name and permission key yields one row per
                    ' matching pair; if the key has no AppPermissions row it yields none and
                    ' nothing is inserted, and if several roles share the name each gets the
                    ' grant.
                    Execute(connection, "INSERT INTO AppRolePermissions (RoleId, PermissionId) SELECT r.RoleId, p.PermissionId FROM AppRoles r, AppPermissions p WHERE r.RoleName=@RoleName AND p.PermissionKey=@Key",
                            "@RoleName", roleName, "@Key", permissionKey)
                Next
            Next

            ' An index loop is used because SortOrder comes from position: (index + 1) * 10 gives
            ' Dashboard 10, Customers 20, Suppliers 30 and so on down the array.
            For index As Integer = 0 To MenuSeeds.Length - 1
                ' Split keeps a trailing empty field, so the HelpGuide seed still yields four
                ' parts with an empty permission key, stored as an empty string. A seed with fewer
                ' than three separators would throw on parts(3), and no title or URL may contain a
                ' pipe.
                Dim parts As String() = MenuSeeds(index).Split("|"c)
                ' Rows are matched by MenuKey only: an existing key keeps its stored title, URL,
                ' permission, enabled flag and order, so editing a seed changes only keys that
                ' have no row yet. Two keys sharing a URL, such as Purchase and PurchaseReport,
                ' both get rows.
                Execute(connection, "IF NOT EXISTS (SELECT 1 FROM AppMenuConfigurations WHERE MenuKey=@MenuKey) INSERT INTO AppMenuConfigurations (MenuKey, MenuTitle, MenuUrl, PermissionKey, IsEnabled, SortOrder) VALUES (@MenuKey, @MenuTitle, @MenuUrl, @PermissionKey, 1, @SortOrder)",
                        "@MenuKey", parts(0), "@MenuTitle", parts(1), "@MenuUrl", parts(2), "@PermissionKey", parts(3), "@SortOrder", (index + 1) * 10)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Parameters arrive as alternating name and value arguments; an odd count throws when index +
    ''' 1 runs past the end. AddWithValue infers each type from its value, so SortOrder goes as an
    ''' integer and the rest as strings.
    ''' </summary>
    Private Shared Sub Execute(connection As SqlConnection, sql As String, ParamArray nameValuePairs As Object())
        Using command As New SqlCommand(sql, connection)
            For index As Integer = 0 To nameValuePairs.Length - 1 Step 2
                ' CStr needs each name slot to hold a string; the value slot may hold any type
                ' AddWithValue accepts.
                command.Parameters.AddWithValue(CStr(nameValuePairs(index)), nameValuePairs(index + 1))
            Next
            ' Nothing is batched: each permission key, grant and menu seed costs one round trip.
            command.ExecuteNonQuery()
        End Using
    End Sub
End Class
