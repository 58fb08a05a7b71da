' Each service instance creates its own reporting and investor repositories and shares them across
' all of its calls, so no call has to come before another. The current user is passed on every
' call, and most date and filter arguments reach the repository unchanged. The logic added here
' runs in memory on lists the repository returns: filtering, rounding, choosing a ledger balance,
' and attaching rendered barcode markup. The plain record classes at the end of the file carry
' data between pages and services.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Web

''' <summary>
''' Facade over the reporting and investor repositories. Every method passes its arguments straight
''' through, except the investor share report, the ledger opening balances and the barcode lookup,
''' which add their own logic here.
''' </summary>
Public Class ReportingService
    ''' <summary>
    ''' Both repositories are assigned only in the constructor and are never replaced, so all
    ''' methods of one instance read through the same objects.
    ''' </summary>
    Private ReadOnly _repository As ReportingRepository
    Private ReadOnly _investorRepository As InvestorRepository

    Public Sub New()
        _repository = New ReportingRepository()
        _investorRepository = New InvestorRepository()
    End Sub

    Public Function GetSalesReport(currentUser As UserIdentity, fromDate As Date?, toDate As Date?, keyword As String) As List(Of SalesReportRecord)
        Return _repository.GetSalesReport(currentUser, fromDate, toDate, keyword)
    End Function

    Public Function GetExpenseReport(currentUser As UserIdentity, fromDate As Date?, toDate As Date?, keyword As String) As List(Of ExpenseReportRecord)
        Return _repository.GetExpenseReport(currentUser, fromDate, toDate, keyword)
    End Function

    Public Function GetDailySummaryReport(currentUser As UserIdentity, fromDate As Date?, toDate As Date?, keyword As String) As List(Of DailySummaryReportRecord)
        Return _repository.GetDailySummaryReport(currentUser, fromDate, toDate, keyword)
    End Function

    Public Function GetProfitLossReport(currentUser As UserIdentity, fromDate As Date?, toDate As Date?, keyword As String) As ProfitLossReportRecord
        Return _repository.GetProfitLossReport(currentUser, fromDate, toDate, keyword)
    End Function

    Public Function GetInvestorShareReport(currentUser As UserIdentity, fromDate As Date?, toDate As Date?, keyword As String) As List(Of InvestorShareReportRecord)
        ' Net profit is always taken over the full date range with no keyword, so the keyword
        ' narrows only the list of investors and never the profit being shared.
        Dim netProfitAmount As Decimal = GetProfitLossReport(currentUser, fromDate, toDate, Nothing).NetProfitAmount
        ' Investors are selected by the user's enterprise and branch only, so the from and to
        ' dates affect the profit figure but not who appears.
        Dim investors As List(Of InvestorRecord) = _investorRepository.GetInvestors(currentUser.EnterpriseId, currentUser.BranchId)
        ' A null keyword becomes an empty string, and surrounding spaces are trimmed, so a null,
        ' empty or whitespace-only keyword keeps every investor.
        Dim searchText As String = If(keyword, String.Empty).Trim()
        If searchText.Length > 0 Then
            ' The match is a case-insensitive substring test, and investors with a null name are
            ' dropped whenever a keyword is given.
            investors = investors.Where(Function(item) item.Name IsNot Nothing AndAlso item.Name.IndexOf(searchText, StringComparison.OrdinalIgnoreCase) >= 0).ToList()
        End If

        Return investors.Select(Function(item)
                                    Return New InvestorShareReportRecord With {
                                        .InvestorName = item.Name,
                                        .InvestmentAmount = item.InvestmentAmount,
                                        .SharePercent = item.SharePercent,
                                        .NetProfitAmount = netProfitAmount,
                                        .ShareAmount = Math.Round(netProfitAmount * (item.SharePercent / 100D), 2, MidpointRounding.AwayFromZero)
                                    }
                                End Function).ToList()
    End Function

    Public Function GetSalesGstReport(currentUser As UserIdentity, fromDate As Date?, toDate As Date?, keyword As String) As List(Of GstTransactionReportRecord)
        Return _repository.GetSalesGstReport(currentUser, fromDate, toDate, keyword)
    End Function

    Public Function GetSalesReturnGstReport(currentUser As UserIdentity, fromDate As Date?, toDate As Date?, keyword As String) As List(Of GstTransactionReportRecord)
        Return _repository.GetSalesReturnGstReport(currentUser, fromDate, toDate, keyword)
    End Function

    Public Function GetSalesSummarySnapshot(currentUser As UserIdentity, fromDate As Date?, toDate As Date?, loginId As Integer?, customerId As Integer?, paymentMethodId As Integer?) As SalesSummarySnapshotRecord
        Return _repository.GetSalesSummarySnapshot(currentUser, fromDate, toDate, loginId, customerId, paymentMethodId)
    End Function

    Public Function GetSalesSummaryTrend(currentUser As UserIdentity, fromDate As Date?, toDate As Date?, loginId As Integer?, customerId As Integer?, paymentMethodId As Integer?, trendMode As String) As List(Of SalesTrendPointRecord)
        Return _repository.GetSalesSummaryTrend(currentUser, fromDate, toDate, loginId, customerId, paymentMethodId, trendMode)
    End Function

    Public Function GetTopSellingProducts(currentUser As UserIdentity, fromDate As Date?, toDate As Date?, groupId As Integer?, keyword As String, sortMode As String) As List(Of TopSellingProductReportRecord)
        Return _repository.GetTopSellingProducts(currentUser, fromDate, toDate, groupId, keyword, sortMode)
    End Function

    Public Function GetSlowMovingStock(currentUser As UserIdentity, fromDate As Date?, toDate As Date?, groupId As Integer?, keyword As String, slowQtyThreshold As Decimal, deadOnly As Boolean) As List(Of SlowMovingStockReportRecord)
        Return _repository.GetSlowMovingStock(currentUser, fromDate, toDate, groupId, keyword, slowQtyThreshold, deadOnly)
    End Function

    Public Function GetProfitabilityReport(currentUser As UserIdentity, fromDate As Date?, toDate As Date?, groupByMode As String, productGroupId As Integer?, keyword As String) As List(Of ProfitabilityReportRecord)
        Return _repository.GetProfitabilityReport(currentUser, fromDate, toDate, groupByMode, productGroupId, keyword)
    End Function

    Public Function GetCustomerAnalyticsSnapshot(currentUser As UserIdentity, fromDate As Date?, toDate As Date?, customerId As Integer?, loginId As Integer?) As CustomerAnalyticsSnapshotRecord
        Return _repository.GetCustomerAnalyticsSnapshot(currentUser, fromDate, toDate, customerId, loginId)
    End Function

    Public Function GetCustomerAnalyticsCustomers(currentUser As UserIdentity, fromDate As Date?, toDate As Date?, customerId As Integer?, loginId As Integer?, topOnly As Boolean) As List(Of CustomerAnalyticsCustomerRecord)
        Return _repository.GetCustomerAnalyticsCustomers(currentUser, fromDate, toDate, customerId, loginId, topOnly)
    End Function

    Public Function GetPaymentMethodReport(currentUser As UserIdentity, fromDate As Date?, toDate As Date?, paymentMethodId As Integer?, loginId As Integer?) As List(Of PaymentMethodReportRecord)
        Return _repository.GetPaymentMethodReport(currentUser, fromDate, toDate, paymentMethodId, loginId)
    End Function

    Public Function GetCategoryBrandPerformance(currentUser As UserIdentity, fromDate As Date?, toDate As Date?, dimensionMode As String, loginId As Integer?, groupId As Integer?, keyword As String) As List(Of CategoryBrandPerformanceRecord)
        Return _repository.GetCategoryBrandPerformance(currentUser, fromDate, toDate, dimensionMode, loginId, groupId, keyword)
    End Function

    Public Function GetStaffPerformance(currentUser As UserIdentity, fromDate As Date?, toDate As Date?, loginId As Integer?) As List(Of StaffPerformanceRecord)
        Return _repository.GetStaffPerformance(currentUser, fromDate, toDate, loginId)
    End Function

    Public Function GetHourlySalesReport(currentUser As UserIdentity, fromDate As Date?, toDate As Date?, loginId As Integer?) As List(Of HourlySalesReportRecord)
        Return _repository.GetHourlySalesReport(currentUser, fromDate, toDate, loginId)
    End Function

    Public Function GetInventoryMovementReport(currentUser As UserIdentity, fromDate As Date?, toDate As Date?, groupId As Integer?, keyword As String) As List(Of InventoryMovementReportRecord)
        Return _repository.GetInventoryMovementReport(currentUser, fromDate, toDate, groupId, keyword)
    End Function

    Public Function GetInventorySalesAnalysisReport(currentUser As UserIdentity, fromDate As Date?, toDate As Date?, groupId As Integer?, keyword As String) As List(Of InventorySalesAnalysisReportRecord)
        Return _repository.GetInventorySalesAnalysisReport(currentUser, fromDate, toDate, groupId, keyword)
    End Function

    Public Function GetSalesPersonPerformance(currentUser As UserIdentity, fromDate As Date?, toDate As Date?, salesPersonId As Integer?) As List(Of SalesPersonPerformanceRecord)
        Return _repository.GetSalesPersonPerformance(currentUser, fromDate, toDate, salesPersonId)
    End Function

    Public Function GetCustomerOptions(currentUser As UserIdentity) As List(Of LookupItemRecord)
        ' Customers and suppliers come from the same ledger-account lookup. Only the numeric
        ' argument, 1 here and 2 in GetSupplierOptions, tells them apart.
        Return _repository.GetLedgerAccounts(currentUser, 1)
    End Function

    Public Function GetSalesForecastAvailableYears(currentUser As UserIdentity) As List(Of Integer)
        Return _repository.GetSalesForecastAvailableYears(currentUser)
    End Function

    Public Function GetSalesForecast(currentUser As UserIdentity, forecastCriteria As String, customerIds As IEnumerable(Of Integer), includeHistoricalData As Boolean, yearSelectionMode As String, selectedYears As IEnumerable(Of Integer)) As List(Of SalesForecastReportRecord)
        Return _repository.GetSalesForecast(currentUser, forecastCriteria, customerIds, includeHistoricalData, yearSelectionMode, selectedYears)
    End Function

    Public Function GetSupplierOptions(currentUser As UserIdentity) As List(Of LookupItemRecord)
        Return _repository.GetLedgerAccounts(currentUser, 2)
    End Function

    Public Function GetSalesUserOptions(currentUser As UserIdentity) As List(Of LookupItemRecord)
        Return _repository.GetSalesUserOptions(currentUser)
    End Function

    Public Function GetPaymentMethodOptions(currentUser As UserIdentity) As List(Of LookupItemRecord)
        Return _repository.GetPaymentMethodOptions(currentUser)
    End Function

    Public Function GetSalesPersonOptions(currentUser As UserIdentity) As List(Of LookupItemRecord)
        Return _repository.GetSalesPersonOptions(currentUser)
    End Function

    ''' <summary>
    ''' Customer and supplier opening balances on the from date: the ledger's running balance after
    ''' its last entry before that date, else the account's own opening balance (a supplier's turned
    ''' credit-positive, as its ledger runs), keyed by account id alone. Nothing here checks that the
    ''' account is of the matching type.
    ''' </summary>
    Public Function GetCustomerOpeningBalance(currentUser As UserIdentity, accountId As Integer, fromDate As Date?) As Decimal
        ' The whole ledger is loaded with no date bounds and then filtered in memory. Because the
        ' cutoff drops the time of day, a fromDate of the 10th at 15:30 keeps entries dated the
        ' 9th and excludes every entry on the 10th. With no fromDate the filtered list is empty,
        ' so the account's opening balance is returned.
        Dim earlier = _repository.GetCustomerLedger(currentUser, accountId, Nothing, Nothing).Where(Function(item) fromDate.HasValue AndAlso item.EntryDate < fromDate.Value.Date).ToList()
        ' Last() takes the final entry in the order the repository returns them, so the result is
        ' the balance just before fromDate only when that order is chronological.
        Return If(earlier.Any(), earlier.Last().RunningBalance, _repository.GetLedgerOpeningBalance(currentUser, accountId))
    End Function

    Public Function GetSupplierOpeningBalance(currentUser As UserIdentity, accountId As Integer, fromDate As Date?) As Decimal
        ' This uses the same filtering and cutoff as the customer version, but reads the supplier
        ' ledger.
        Dim earlier = _repository.GetSupplierLedger(currentUser, accountId, Nothing, Nothing).Where(Function(item) fromDate.HasValue AndAlso item.EntryDate < fromDate.Value.Date).ToList()
        ' Only the fallback is negated. A stored opening balance of 500 with no earlier entries
        ' returns -500, while an earlier ledger entry's running balance is returned as it stands.
        Return If(earlier.Any(), earlier.Last().RunningBalance, -_repository.GetLedgerOpeningBalance(currentUser, accountId))
    End Function

    Public Function GetCustomerLedger(currentUser As UserIdentity, accountId As Integer, fromDate As Date?, toDate As Date?) As List(Of LedgerEntryRecord)
        Return _repository.GetCustomerLedger(currentUser, accountId, fromDate, toDate)
    End Function

    Public Function GetSupplierLedger(currentUser As UserIdentity, accountId As Integer, fromDate As Date?, toDate As Date?) As List(Of LedgerEntryRecord)
        Return _repository.GetSupplierLedger(currentUser, accountId, fromDate, toDate)
    End Function

    Public Function GetInventoryReport(currentUser As UserIdentity, keyword As String, reportMode As String) As List(Of InventoryReportRecord)
        Return _repository.GetInventoryReport(currentUser, keyword, reportMode)
    End Function

    Public Function GetBarcodeProducts(currentUser As UserIdentity, keyword As String) As List(Of LookupOption)
        Return _repository.GetBarcodeProducts(currentUser, keyword)
    End Function

    Public Function GetBarcodeProductById(currentUser As UserIdentity, productId As Integer) As BarcodePrintItemRecord
        ' The SVG is rendered here from the record's Barcode value each time a product is looked
        ' up, so it always matches the barcode just read.
        Dim result = _repository.GetBarcodeProductById(currentUser, productId)
        ' When no product is found, Nothing is returned unchanged and no rendering is attempted.
        If result IsNot Nothing Then
            result.BarcodeSvg = Code39BarcodeHelper.RenderSvg(result.Barcode)
        End If

        Return result
    End Function
End Class

''' <summary>
''' This is the item type returned by GetBarcodeProducts. Which of its four properties are filled is
''' decided by the repository that builds it.
''' </summary>
Public Class LookupOption
    Public Property Id As Integer
    Public Property Name As String
    Public Property Value As String
    Public Property Label As String
End Class

''' <summary>
''' A titled section that holds a list of HelpGuideTopicRecord items. The list is not created here,
''' so it stays Nothing until a caller assigns one.
''' </summary>
Public Class HelpGuideSectionRecord
    Public Property Title As String
    Public Property Description As String
    Public Property Topics As List(Of HelpGuideTopicRecord)
End Class

''' <summary>
''' This record pairs an enterprise and branch with a role, carrying both the ids and the display
''' names.
''' </summary>
Public Class BranchAccessRecord
    Public Property EnterpriseId As Integer
    Public Property BranchId As Integer
    Public Property BranchName As String
    Public Property RoleId As Integer
    Public Property RoleName As String
End Class

''' <summary>
''' This record holds an invoice's header fields with its lines as SalesInvoiceLineRecord items.
''' Lines is not created here and stays Nothing until it is assigned.
''' </summary>
Public Class SalesReturnSourceInvoiceRecord
    Public Property InvoiceId As Integer
    Public Property SerialId As Integer
    Public Property InvoiceDate As Date
    Public Property ManualInvoiceNo As String
    Public Property AccountId As Integer
    Public Property CustomerName As String
    Public Property MobileNo As String
    Public Property Lines As List(Of SalesInvoiceLineRecord)
End Class
