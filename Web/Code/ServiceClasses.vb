''' <summary>
''' Holds plain data records for customers, profitability, inventory sales analysis, search results
''' and follow-up invoices, plus two services that sit between callers and their repositories.
''' PayrollService passes reads straight to PayrollRepository and only adds logic on Save, where it
''' checks required fields, computes the net amount and rejects a duplicate employee and month
''' before persisting. GlobalSearchService merges menu shortcuts and permission-gated repository
''' searches into one capped result list. It also builds keyword-matched shortcut recommendations
''' from a fixed table. Each service creates its own repository instance and keeps no other state
''' between calls.
''' </summary>
Public Class CustomerRecord
    Public Property AccountId As Integer
    Public Property EnterpriseId As Integer
    Public Property BranchId As Integer
    Public Property Name As String
    Public Property UrduName As String
    Public Property CnicNo As String
    Public Property PhoneNo As String
    Public Property MobileNo As String
    Public Property EmailAddress As String
    Public Property Address As String
    Public Property MasterCategoryId As Integer
    Public Property CategoryName As String
    Public Property OpeningBalance As Decimal
    Public Property BalanceSide As String
    Public Property IsInactive As Boolean
    Public Property IsCashCounterAccount As Boolean
    Public Property CreatedByLoginId As Integer
    Public Property EntryTime As DateTime
End Class

''' <summary>
''' Every read and Delete is a direct pass-through; Save is the only method that validates or
''' changes data before the repository sees it.
''' </summary>
Public Class PayrollService
    Private ReadOnly _repository As New PayrollRepository()

    Public Sub EnsureSchema()
        _repository.EnsurePayrollSchema()
    End Sub

    Public Function GetEmployees(currentUser As UserIdentity) As List(Of LookupItemRecord)
        Return _repository.GetEmployees(currentUser)
    End Function

    Public Function GetPaidFromOptions(currentUser As UserIdentity, categoryKey As String) As List(Of LookupItemRecord)
        Return _repository.GetPaidFromOptions(currentUser, categoryKey)
    End Function

    Public Function GetEmployeeDefaults(currentUser As UserIdentity, employeeId As Integer) As EmployeePayrollRecord
        Return _repository.GetEmployeeDefaults(currentUser, employeeId)
    End Function

    Public Function GetPayrollHistory(currentUser As UserIdentity, isAdmin As Boolean, fromDate As Date?, toDate As Date?, keyword As String) As List(Of EmployeePayrollRecord)
        Return _repository.GetPayrollHistory(currentUser, isAdmin, fromDate, toDate, keyword)
    End Function

    Public Function GetPayrollById(currentUser As UserIdentity, voucherId As Integer, isAdmin As Boolean) As EmployeePayrollRecord
        Return _repository.GetPayrollById(currentUser, voucherId, isAdmin)
    End Function

    ''' <summary>
    ''' Returns 0 and sets validationMessage when a check fails; otherwise it returns whatever the
    ''' repository's Save returns. Checks run in order and the first failure wins, so the message
    ''' names only one problem. The message is cleared first, so an empty message means no check
    ''' here failed.
    ''' </summary>
    Public Function Save(currentUser As UserIdentity, record As EmployeePayrollRecord, ByRef validationMessage As String) As Integer
        validationMessage = String.Empty

        If record Is Nothing Then
            validationMessage = "Payroll details are missing."
            Return 0
        End If

        If record.EmployeeId <= 0 Then
            validationMessage = "Select an employee."
            Return 0
        End If

        ' Date.MinValue is the default for an unassigned Date, so this catches a month that was
        ' never set.
        If record.PayrollMonth = Date.MinValue Then
            validationMessage = "Select a payroll month."
            Return 0
        End If

        If String.IsNullOrWhiteSpace(record.PaidFromCategoryKey) Then
            validationMessage = "Select paid from category."
            Return 0
        End If

        If record.PaidFromAccountId <= 0 Then
            validationMessage = "Select paid from account."
            Return 0
        End If

        ' NetAmount is always recomputed here, overwriting any value the caller sent. For example,
        ' 50000 + 3000 + 2000 + 1000 − 1500 gives 54500. Nothing prevents a negative result when
        ' deductions exceed the earnings.
        record.NetAmount = record.BasicSalary + record.FuelAllowance + record.MobileAllowance + record.Bonus - record.Deductions

        ' Runs only after the field checks pass. The record's own VoucherId is passed along with
        ' the employee and month, and a match stops the save with 0.
        If _repository.PayrollExists(currentUser, record.EmployeeId, record.PayrollMonth, record.VoucherId) Then
            validationMessage = "A payroll register for this employee and month already exists."
            Return 0
        End If

        Return _repository.Save(currentUser, record)
    End Function

    ''' <summary>
    ''' The reason is handed to the repository unchecked; any rule on it lives there.
    ''' </summary>
    Public Sub Delete(currentUser As UserIdentity, voucherId As Integer, reason As String)
        _repository.Delete(currentUser, voucherId, reason)
    End Sub
End Class

Public Class ProfitabilityReportRecord
    Public Property ScopeLabel As String
    Public Property InvoiceCount As Integer
    Public Property RevenueAmount As Decimal
    Public Property CostAmount As Decimal
    Public Property ProfitAmount As Decimal
    ''' <summary>
    ''' Computed on every read from ProfitAmount and RevenueAmount, so it never goes stale. Revenue
    ''' of zero or less yields 0, which avoids dividing by zero. Profit 250 on revenue 1000 gives
    ''' 25.00, and 1 on 3 gives 33.33. A raw 12.345 rounds away from zero to 12.35.
    ''' </summary>
    Public ReadOnly Property MarginPercent As Decimal
        Get
            If RevenueAmount <= 0D Then
                Return 0D
            End If

            Return Math.Round((ProfitAmount / RevenueAmount) * 100D, 2, MidpointRounding.AwayFromZero)
        End Get
    End Property
End Class

Public Class GlobalSearchService
    Private ReadOnly _repository As New GlobalSearchRepository()
    Private ReadOnly _securityService As New SecurityService()

    ''' <summary>
    ''' A missing user or a blank or whitespace-only keyword returns an empty list without touching
    ''' any repository.
    ''' </summary>
    Public Function Search(currentUser As UserIdentity, keyword As String) As List(Of GlobalSearchResultRecord)
        Dim term = If(keyword, String.Empty).Trim()
        If currentUser Is Nothing OrElse term.Length = 0 Then
            Return New List(Of GlobalSearchResultRecord)()
        End If

        Dim results As New List(Of GlobalSearchResultRecord)()
        ' Menu configurations are loaded once and shared by the three menu checks below.
        Dim menuConfigs = _securityService.GetMenuConfigurations()

        ' Menu entries are added first, so they are the last to be cut by the 40-item cap at the
        ' end.
        AddMenuResultIfVisible(results, currentUser, menuConfigs, "Dashboard", "DASHBOARD_VIEW", "Dashboard", "~/Dashboard/Home.aspx")
        AddMenuResultIfVisible(results, currentUser, menuConfigs, "Reports", "REPORTS_VIEW", "Reports", "~/Reports/Index.aspx")
        AddMenuResultIfVisible(results, currentUser, menuConfigs, "Setup", "SECURITY_MANAGE", "Setup", "~/Setup/Index.aspx")

        If currentUser.HasPermission("CUSTOMER_VIEW") Then
            ' Each source has its own limit: 8 per source and 10 for products.
            results.AddRange(_repository.SearchCustomers(currentUser, term, 8))
        End If

        If currentUser.HasPermission("SUPPLIER_VIEW") Then
            results.AddRange(_repository.SearchSuppliers(currentUser, term, 8))
        End If

        If currentUser.HasPermission("EMPLOYEE_VIEW") Then
            results.AddRange(_repository.SearchEmployees(currentUser, term, 8))
        End If

        If currentUser.HasPermission("PRODUCT_VIEW") Then
            results.AddRange(_repository.SearchProducts(currentUser, term, 10))
        End If

        If currentUser.HasPermission("SALES_HISTORY_VIEW") Then
            results.AddRange(_repository.SearchSalesInvoices(currentUser, term, 8))
        End If

        If currentUser.HasPermission("PURCHASE_REPORT_VIEW") Then
            results.AddRange(_repository.SearchPurchases(currentUser, term, 8))
        End If

        If currentUser.HasPermission("SALES_RETURN_VIEW") Then
            results.AddRange(_repository.SearchSalesReturns(currentUser, term, 8))
        End If

        ' One permission unlocks both payment vouchers and customer receipts.
        If currentUser.HasPermission("PAYMENT_VOUCHER_VIEW") Then
            results.AddRange(_repository.SearchPaymentVouchers(currentUser, term, 8))
            results.AddRange(_repository.SearchCustomerReceipts(currentUser, term, 8))
        End If

        ' The list keeps insertion order, so trimming to 40 drops the latest-added groups first:
        ' receipts, then vouchers, then returns, and so on.
        Return results.Take(40).ToList()
    End Function

    ''' <summary>
    ''' The term is lower-cased to match the lower-case keyword lists. Unlike Search, a blank term
    ''' is not rejected; it matches every shortcut the user is permitted to see.
    ''' </summary>
    Public Function GetRecommendations(currentUser As UserIdentity, keyword As String) As List(Of GlobalSearchResultRecord)
        Dim term = If(keyword, String.Empty).Trim().ToLowerInvariant()
        Dim results As New List(Of GlobalSearchResultRecord)()

        If currentUser Is Nothing Then
            Return results
        End If

        ' Each row pairs trigger keywords with a page, a description and the permission required
        ' to see it.
        AddRecommendationIfMatch(results, currentUser, term, {"sale", "invoice", "checkout", "cart"}, "Sales", "~/SalesInvoiceEntry.aspx", "Create and manage sales invoices.", "SALES_VIEW")
        AddRecommendationIfMatch(results, currentUser, term, {"purchase", "supplier invoice", "stock intake"}, "Purchase", "~/PurchaseInvoiceEntry.aspx", "Create and edit purchase invoices.", "PURCHASE_VIEW")
        AddRecommendationIfMatch(results, currentUser, term, {"return", "sales return"}, "Sales Returns", "~/SalesReturns.aspx", "Review and capture sales returns.", "SALES_RETURN_VIEW")
        AddRecommendationIfMatch(results, currentUser, term, {"customer", "receivable", "ledger"}, "Customer Ledger", "~/Reports/CustomerLedger.aspx", "Review customer balances and movements.", "REPORTS_VIEW")
        AddRecommendationIfMatch(results, currentUser, term, {"supplier", "payable"}, "Supplier Ledger", "~/Reports/SupplierLedger.aspx", "Review supplier balances and movements.", "REPORTS_VIEW")
        AddRecommendationIfMatch(results, currentUser, term, {"product", "item", "barcode", "inventory"}, "Products", "~/ProductsIndex.aspx", "Manage products, variants, and barcodes.", "PRODUCT_VIEW")
        AddRecommendationIfMatch(results, currentUser, term, {"voucher", "payment"}, "Payment Vouchers", "~/PaymentVouchers.aspx", "Open payment voucher history and new entry.", "PAYMENT_VOUCHER_VIEW")
        AddRecommendationIfMatch(results, currentUser, term, {"receipt", "collection"}, "Customer Receipts", "~/CustomerPaymentReceipts.aspx", "Open customer receipt history and new entry.", "PAYMENT_VOUCHER_VIEW")
        AddRecommendationIfMatch(results, currentUser, term, {"follow", "followup", "feedback"}, "Customer Follow Up", "~/CustomerFollowUps.aspx", "Track invoice follow ups and feedback.", "FOLLOWUP_VIEW")
        AddRecommendationIfMatch(results, currentUser, term, {"damage", "waste", "breakage"}, "Damage Items", "~/DamageItems.aspx", "Capture damaged stock transactions.", "DAMAGE_VIEW")
        AddRecommendationIfMatch(results, currentUser, term, {"profit", "loss", "p&l"}, "Profit and Loss", "~/Reports/ProfitLoss.aspx", "Review profit and loss performance.", "REPORTS_VIEW")
        AddRecommendationIfMatch(results, currentUser, term, {"daily", "summary"}, "Daily Summary", "~/Reports/DailySummary.aspx", "Review daily business totals.", "REPORTS_VIEW")
        AddRecommendationIfMatch(results, currentUser, term, {"setup", "config", "settings", "branch"}, "Setup", "~/Setup/Index.aspx", "Open setup and configuration features.", "SECURITY_MANAGE")

        ' There are 13 candidates but at most 8 are returned, taken in the fixed order above. With
        ' a blank term and full permissions, Damage Items and the later rows are dropped.
        Return results.Take(8).ToList()
    End Function

    ''' <summary>
    ''' Adds the shortcut only when the user holds permissionKey, and then only if the term is empty
    ''' or contains at least one keyword.
    ''' </summary>
    Private Sub AddRecommendationIfMatch(results As List(Of GlobalSearchResultRecord), currentUser As UserIdentity, term As String, keywords As IEnumerable(Of String), title As String,
            navigateUrl As String, description As String, permissionKey As String)

        If Not currentUser.HasPermission(permissionKey) Then
            Return
        End If

        ' Matching tests whether the term contains a keyword, not the reverse. "sales report"
        ' matches "sale", but "sal" matches nothing. Because the term is lower-cased, "P&L" still
        ' matches "p&l".
        If term.Length > 0 AndAlso Not keywords.Any(Function(item) term.Contains(item)) Then
            Return
        End If

        results.Add(New GlobalSearchResultRecord() With {
            .Category = "Recommended",
            .Title = title,
            .Subtitle = description,
            .NavigateUrl = navigateUrl
        })
    End Sub

    ''' <summary>
    ''' Adds a Menu result when the item is visible to the user. A configuration whose key matches
    ''' menuKey, compared case-insensitively, overrides the built-in permission entirely. A disabled
    ''' configuration hides the item. A configuration with a blank permission key shows it to
    ''' everyone. Only when no configuration exists is the passed permissionKey checked.
    ''' </summary>
    Private Sub AddMenuResultIfVisible(results As List(Of GlobalSearchResultRecord), currentUser As UserIdentity, configs As List(Of AppMenuConfigurationRecord),
            menuKey As String, permissionKey As String, title As String, navigateUrl As String)

        ' Find returns the first match, or Nothing when no configuration has this key.
        Dim matchedConfig = configs.Find(Function(item) String.Equals(item.MenuKey, menuKey, StringComparison.OrdinalIgnoreCase))
        If matchedConfig IsNot Nothing Then
            If Not matchedConfig.IsEnabled Then
                Return
            End If

            ' The configured key replaces the passed permissionKey; for example, a Reports config
            ' keyed to another permission ignores REPORTS_VIEW.
            If Not String.IsNullOrWhiteSpace(matchedConfig.PermissionKey) AndAlso Not currentUser.HasPermission(matchedConfig.PermissionKey) Then
                Return
            End If
        ElseIf Not currentUser.HasPermission(permissionKey) Then
            Return
        End If

        results.Add(New GlobalSearchResultRecord() With {
            .Category = "Menu",
            .Title = title,
            .Subtitle = "Open " & title,
            .NavigateUrl = navigateUrl
        })
    End Sub
End Class

''' <summary>
''' Every quantity and value is stored as supplied; the class derives nothing, so relations such as
''' GoodsAvailableQty or ClosingQty are whatever the filling code computed.
''' </summary>
Public Class InventorySalesAnalysisReportRecord
    Public Property ProductId As Integer
    Public Property ProductName As String
    Public Property Barcode As String
    Public Property UnitOfMeasure As String
    Public Property SalePrice As Decimal
    Public Property OpeningQty As Decimal
    Public Property PurchaseQty As Decimal
    Public Property PurchaseReturnQty As Decimal
    Public Property GoodsAvailableQty As Decimal
    Public Property SaleQty As Decimal
    Public Property SaleReturnQty As Decimal
    Public Property NetSaleQty As Decimal
    Public Property BonusQty As Decimal
    Public Property NetSaleValue As Decimal
    Public Property TodaySaleValue As Decimal
    Public Property ClosingQty As Decimal
    Public Property ClosingQtyCostValue As Decimal
    Public Property ClosingQtySaleValue As Decimal
End Class

''' <summary>
''' One row of search output. The search service in this file sets Category to "Menu" or
''' "Recommended" for its own entries, and NavigateUrl carries an application-relative path such as
''' "~/Setup/Index.aspx".
''' </summary>
Public Class GlobalSearchResultRecord
    Public Property Category As String
    Public Property Title As String
    Public Property Subtitle As String
    Public Property NavigateUrl As String
End Class

''' <summary>
''' The follow-up dates are nullable, so an invoice can be carried without a last or next follow-up
''' date.
''' </summary>
Public Class CustomerFollowUpInvoiceRecord
    Public Property InvoiceId As Integer
    Public Property SerialId As Integer
    Public Property InvoiceDate As DateTime
    Public Property CustomerName As String
    Public Property MobileNo As String
    Public Property TotalAmount As Decimal
    Public Property LoginId As Integer
    Public Property LoginName As String
    Public Property LastFollowUpDate As Date?
    Public Property LastFeedback As String
    Public Property NextFollowUpDate As Date?
    Public Property FollowUpStatus As String
End Class
