Imports System.Configuration
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Net
Imports System.Text.RegularExpressions
Imports Xunit

' The sales report and analytics jobs through the running site, on documents these tests write
' with the app's own services for the signed-in built-in admin's enterprise and branch (0/0): a
' sale (3 units) and a return (1 unit) today by a cashier login of their own, a purchase on a past
' day and another the day before it. Every name carries a random suffix; the checks filter on
' them (customer, category, sales person, payment method, user) or compare a figure before and
' after a sale written during the test, so other data in the shared database doesn't matter.
Public Class SalesReportTests
    ''' <summary>
    ''' The acting user for every service call that writes or reads test data, and the source of the
    ''' cashier's permission keys and roles.
    ''' </summary>
    Private Shared ReadOnly Admin As UserIdentity = New UserRepository().FindByUserName("admin", False)
    ''' <summary>
    ''' Shared by the name suffix, the purchase day and the idle product's name, so every run picks
    ''' fresh values.
    ''' </summary>
    Private Shared ReadOnly Random As New Random()
    ''' <summary>
    ''' Filled by the first test that calls Data() and reused by every later test in the class.
    ''' </summary>
    Private Shared _data As ReportData

    Shared Sub New()
        ' The runner uses its own process config (-noappdomain), so the App.config's SysConnection
        ' is added for the services these tests call.
        If ConfigurationManager.ConnectionStrings("SysConnection") Is Nothing Then
            ' Opens the .config file beside the test assembly, since the process config lacks the
            ' entry.
            Dim config = ConfigurationManager.OpenExeConfiguration(GetType(SalesReportTests).Assembly.Location)
            Dim setting = config.ConnectionStrings.ConnectionStrings("SysConnection")
            ' Copies name, connection string and provider into the runtime collection, where the
            ' services look the connection up.
            ConfigurationManager.ConnectionStrings.Add(New ConnectionStringSettings(setting.Name, setting.ConnectionString, setting.ProviderName))
        End If
    End Sub

    ' ---- one job per page, through the site ----

    <Fact>
    Public Sub ReportsIndexShowsTheTilesTheUserMayOpenAndEachOpens()
        ' Signs in as the built-in admin, who holds every permission, so every tile should be
        ' listed.
        Dim site = SiteClient.SignedIn()
        site.Get("/Reports/Index.aspx")
        Dim index = site.Html
        For Each page In {"DailySummary", "SalesReport", "SalesSummary", "SalesForecastReport", "SalesPersonPerformance", "StaffPerformance",
                          "TopSellingProducts", "CategoryBrandPerformance", "CustomerAnalytics", "PaymentMethodReport", "SalesReturnGstReport",
                          "HourlySalesReport", "SalesGstReport"}
            ' The tile must be a link with exactly this single-quoted href.
            Assert.Contains("href='/Reports/" & page & ".aspx'", index)
            site.Get("/Reports/" & page & ".aspx")
            ' A status of 200 is not enough on its own: the URL must still end with the page, so a
            ' redirect to another page fails here.
            Assert.True(site.Status = 200 AndAlso site.Url.EndsWith("/Reports/" & page & ".aspx"), page & " -> " & site.Url)
        Next

        ' The manager holds REPORTS_VIEW but none of the sales report keys.
        Dim manager = SiteClient.SignedIn("manager")
        manager.Get("/Reports/Index.aspx")
        ' The manager still gets tiles that need only REPORTS_VIEW, such as Daily Summary.
        Assert.Contains("Daily Summary", manager.PlainText)
        Assert.DoesNotContain("Sales Summary Report", manager.PlainText)
        Assert.DoesNotContain("Hourly Sales Report", manager.PlainText)
    End Sub

    <Fact>
    Public Sub DailySummaryShowsEachDaysPurchasesSalesReturnsAndNetPosition()
        Dim d = Data()
        Dim site = SiteClient.SignedIn()
        site.Get("/Reports/DailySummary.aspx")
        ' Searching the one past purchase day alone should yield a single row built only from that
        ' purchase.
        Search(site, d.PurchaseDate, d.PurchaseDate, "btnSearch")
        Dim rows = Body(site, "gvDailySummary")
        Assert.Single(rows)
        ' Day, the purchase total, four zero columns for a day with no sales or returns, then the
        ' net position as the negative of the purchases.
        Assert.Equal({Day(d.PurchaseDate), Money(d.PurchaseTotal), "0.00", "0.00", "0.00", "0.00", Money(-d.PurchaseTotal)}, rows(0))

        ' Today's row moves by exactly one more sale and its return.
        Search(site, Date.Today, Date.Today, "btnSearch")
        ' Taken before the extra documents exist, so the checks compare differences and ignore
        ' whatever else was sold today.
        Dim before = OnlyRow(site, "gvDailySummary")
        Dim extra = ExtraSaleAndReturn()
        Search(site, Date.Today, Date.Today, "btnSearch")
        Dim after = OnlyRow(site, "gvDailySummary")
        ' Column 2 grows by the extra sale's total.
        Assert.Equal(Money(Amount(before(2)) + extra.Item1), after(2))
        ' Column 3 grows by the extra return's total.
        Assert.Equal(Money(Amount(before(3)) + extra.Item2), after(3))
        ' Column 4 moves by sale minus return; equal totals would leave it unchanged.
        Assert.Equal(Money(Amount(before(4)) + extra.Item1 - extra.Item2), after(4))
    End Sub

    <Fact>
    Public Sub SalesReportListsTheInvoiceWithSubtotalsAndPrintLink()
        Dim d = Data()
        Dim site = SiteClient.SignedIn()
        site.Get("/Reports/SalesReport.aspx")
        ' The random customer name as keyword narrows the grid to this test's own sale.
        site.Post(New Dictionary(Of String, String) From {{"txtSearch", d.CustomerName}}, "btnSearch")
        Dim row = OnlyRow(site, "gvSalesReport")
        ' The first cell is the serial from GetInvoiceSerialId, not the invoice id.
        Assert.Equal(d.SaleSerial.ToString(CultureInfo.InvariantCulture), row(0))
        ' Date, customer, the reference given at save, 300.00 for 3 units at 100.00 before tax,
        ' zero, the total twice, zero, and the cashier's login.
        Assert.Equal({Day(Date.Today), d.CustomerName, "SR" & d.Suffix, Money(300D), "0.00", Money(d.SaleTotal), Money(d.SaleTotal), "0.00", d.LoginName}, row.Skip(1).Take(9).ToArray())
        ' The print link is keyed by invoice id, unlike the serial shown in the first cell.
        Assert.Contains("printSalesInvoice.aspx?Id=" & d.SaleId, site.Html)
        Dim totals = Footer(site, "gvSalesReport")
        ' With one matching row the footer repeats that row's figures under the label "Subtotal".
        Assert.Equal({"Subtotal", Money(300D), "0.00", Money(d.SaleTotal), Money(d.SaleTotal), "0.00"}, totals.Take(6).ToArray())
    End Sub

    <Fact>
    Public Sub SalesSummaryShowsCardsAndTrendForTheCustomer()
        Dim d = Data()
        Dim site = SiteClient.SignedIn()
        site.Get("/Reports/SalesSummary.aspx")
        ' Filters by the customer's id and asks for a monthly trend, so one month row is expected.
        site.Post(New Dictionary(Of String, String) From {{"ddlCustomer", d.CustomerId.ToString(CultureInfo.InvariantCulture)}, {"ddlTrendMode", "month"}}, "btnLoad")
        Dim text = site.PlainText
        Assert.Contains("Total sales " & Money(d.SaleTotal), text)
        ' The trailing space stops "1" from matching the start of a larger count such as 10.
        Assert.Contains("Total invoices 1 ", text)
        Assert.Contains("Gross sales " & Money(300D), text)
        ' Tax is 10% of the 300.00 line before tax.
        Assert.Contains("GST / tax " & Money(30D), text)
        ' Month label, 1 invoice, gross 300.00, zero, total, and tax 30.00.
        Assert.Equal({Date.Today.ToString("MMM yyyy", CultureInfo.InvariantCulture), "1", Money(300D), "0.00", Money(d.SaleTotal), Money(30D)}, OnlyRow(site, "gvTrend"))
        ' Adds the cashier as user filter while switching the trend to weeks; the sale was made by
        ' that login, so it still shows.
        site.Post(New Dictionary(Of String, String) From {{"ddlTrendMode", "week"}, {"ddlUser", d.LoginId.ToString(CultureInfo.InvariantCulture)}}, "btnLoad")
        ' Moves today to the Thursday of its Monday-based week, then takes the first-four-day week
        ' number; on a Sunday, (0 + 6) Mod 7 = 6, so 3 - 6 steps back 3 days to Thursday.
        Dim week = CultureInfo.InvariantCulture.Calendar.GetWeekOfYear(Date.Today.AddDays(3 - (CInt(Date.Today.DayOfWeek) + 6) Mod 7), CalendarWeekRule.FirstFourDayWeek, DayOfWeek.Monday)
        Assert.Equal("Week " & week & ", " & Date.Today.Year, OnlyRow(site, "gvTrend")(0))
        site.Post(New Dictionary(Of String, String) From {{"ddlTrendMode", "day"}}, "btnLoad")
        ' In day mode the single trend row is labelled with today's date in the report's day
        ' format.
        Assert.Equal(Day(Date.Today), OnlyRow(site, "gvTrend")(0))
    End Sub

    <Fact>
    Public Sub SalesForecastProjectsTheSelectedCustomersMonthANextYear()
        Dim d = Data()
        Dim site = SiteClient.SignedIn()
        site.Get("/Reports/SalesForecastReport.aspx")
        ' Posted as the drop-down's own change event instead of a button, after which the page
        ' shows the customer check boxes looked up next.
        site.Post(New Dictionary(Of String, String) From {{"ddlForecastCriteria", "SELECTED_CUSTOMERS"}}, eventTarget:="ddlForecastCriteria")
        Dim box = CheckBox(site, d.CustomerName)
        ' Ticks only this test's customer by posting the check box's name and value.
        site.Post(New Dictionary(Of String, String) From {{box.Item1, box.Item2}}, "btnLoad")
        Dim rows = Body(site, "gvForecast")
        ' The forecast always spans 12 months.
        Assert.Equal(12, rows.Count)
        Dim sameMonth = Date.Today.AddMonths(12).ToString("MMM yyyy", CultureInfo.InvariantCulture)
        ' The last row is this month next year, projected from this customer's single sale this
        ' month.
        Assert.Equal({sameMonth, Money(d.SaleTotal)}, rows.Last())
        ' The total equals that one month, so the other eleven months add to zero.
        Assert.Contains("Forecast total " & Money(d.SaleTotal), site.PlainText)
    End Sub

    <Fact>
    Public Sub SalesPersonPerformanceRanksTheSalesPersonsInvoices()
        Dim d = Data()
        Dim site = SiteClient.SignedIn()
        site.Get("/Reports/SalesPersonPerformance.aspx")
        site.Post(New Dictionary(Of String, String) From {{"ddlSalesPerson", d.SalesPersonId.ToString(CultureInfo.InvariantCulture)}}, "btnLoad")
        ' Rank 1, the sales person, 1 invoice, the total twice, and zero.
        Assert.Equal({"1", d.SalesPersonName, "1", Money(d.SaleTotal), Money(d.SaleTotal), "0.00"}, OnlyRow(site, "gvSalesPersons"))
    End Sub

    <Fact>
    Public Sub StaffPerformanceShowsTheCashiersInvoicesSalesAndReturns()
        Dim d = Data()
        Dim site = SiteClient.SignedIn()
        site.Get("/Reports/StaffPerformance.aspx")
        site.Post(New Dictionary(Of String, String) From {{"ddlUser", d.LoginId.ToString(CultureInfo.InvariantCulture)}}, "btnLoad")
        ' The return's total fills the last cell, beside the one invoice and its totals.
        Assert.Equal({"1", d.LoginName, "1", Money(d.SaleTotal), Money(d.SaleTotal), "0.00", Money(d.ReturnTotal)}, OnlyRow(site, "gvStaff"))
    End Sub

    <Fact>
    Public Sub TopSellingProductsRanksTheCategorysProductsByQuantityRevenueOrProfit()
        Dim d = Data()
        Dim site = SiteClient.SignedIn()
        site.Get("/Reports/TopSellingProducts.aspx")
        ' The category holds one product, so each sort mode must give the same single row.
        For Each mode In {"qty", "revenue", "profit"}
            site.Post(New Dictionary(Of String, String) From {{"ddlCategory", d.GroupId.ToString(CultureInfo.InvariantCulture)}, {"ddlSortMode", mode}}, "btnLoad")
            Dim row = OnlyRow(site, "gvTopSelling")
            ' Profit: 3 x 100.00 less the line's cost 3 x 60.00.
            Assert.Equal({d.ProductName, "SR" & d.Suffix, d.GroupName, "3.00", Money(330D), Money(120D)}, row.Take(6).ToArray())
        Next
    End Sub

    <Fact>
    Public Sub CategoryBrandPerformanceShowsTheCategorysSalesQuantityProfitAndShare()
        Dim d = Data()
        Dim site = SiteClient.SignedIn()
        site.Get("/Reports/CategoryBrandPerformance.aspx")
        site.Post(New Dictionary(Of String, String) From {{"ddlCategory", d.GroupId.ToString(CultureInfo.InvariantCulture)}}, "btnLoad")
        ' Line amount 330.00 with tax, line cost 3 x 60.00.
        Assert.Equal({d.GroupName, "1", "3.00", Money(330D), Money(150D), "100.00"}, OnlyRow(site, "gvPerformance"))
        ' Switching the dimension to brand names the row by the product's company.
        site.Post(New Dictionary(Of String, String) From {{"ddlDimension", "brand"}}, "btnLoad")
        Assert.Equal(d.CompanyName, OnlyRow(site, "gvPerformance")(0))
    End Sub

    <Fact>
    Public Sub CustomerAnalyticsShowsCardsAndTheCustomersSpending()
        Dim d = Data()
        Dim site = SiteClient.SignedIn()
        site.Get("/Reports/CustomerAnalytics.aspx")
        site.Post(New Dictionary(Of String, String) From {{"ddlCustomer", d.CustomerId.ToString(CultureInfo.InvariantCulture)}}, "btnLoad")
        Dim text = site.PlainText
        ' The word boundary keeps "1" from matching the start of a larger number.
        Assert.Matches("Unique customers\s+1\b", text)
        Assert.Matches("New customers\s+1\b", text)
        Assert.Matches("Repeat customers\s+0\b", text)
        Dim row = OnlyRow(site, "gvCustomers")
        ' Name, mobile, 1 invoice, and the sale total twice.
        Assert.Equal({d.CustomerName, d.CustomerMobile, "1", Money(d.SaleTotal), Money(d.SaleTotal)}, row.Take(5).ToArray())

        ' A customer of its own with two invoices today counts once as new and once as repeat.
        Dim message As String = Nothing
        ' A separate customer keeps the first customer's counts unchanged for other tests.
        Dim regular As New CustomerRecord() With {.Name = "SR regular " & d.Suffix, .BalanceSide = "Dr"}
        Assert.True(New CustomerService().Save(Admin, regular, message, True), message)
        Dim saleId As Integer
        For sale = 1 To 2
            ' Each pass saves one invoice of 1 unit of the other product; saleId is simply
            ' overwritten.
            Assert.True(New SalesInvoiceService().SaveInvoice(Admin, regular.AccountId, 0, d.OtherSalesPersonId, String.Empty, String.Empty, 1000D, 0D, Lines(d.OtherProductId, 1D), saleId, message), message)
        Next
        site.Get("/Reports/CustomerAnalytics.aspx")
        site.Post(New Dictionary(Of String, String) From {{"ddlCustomer", regular.AccountId.ToString(CultureInfo.InvariantCulture)}}, "btnLoad")
        ' Two invoices in range make the customer both new and repeat.
        Assert.Matches("Unique customers\s+1\b.*New customers\s+1\b.*Repeat customers\s+1\b", site.PlainText)
    End Sub

    <Fact>
    Public Sub PaymentMethodReportTotalsThePaymentsPerMethod()
        Dim d = Data()
        Dim site = SiteClient.SignedIn()
        site.Get("/Reports/PaymentMethodReport.aspx")
        ' The payment method filter is the cash account saved as "SR till"; its id selects this
        ' test's sale.
        site.Post(New Dictionary(Of String, String) From {{"ddlPaymentMethod", d.PaymentId.ToString(CultureInfo.InvariantCulture)}}, "btnLoad")
        ' Method name, 1 payment, and the sale total twice.
        Assert.Equal({d.PaymentName, "1", Money(d.SaleTotal), Money(d.SaleTotal)}, OnlyRow(site, "gvPaymentMethods"))
    End Sub

    <Fact>
    Public Sub GstReportsListTheSaleAndTheReturnWithTheirTax()
        Dim d = Data()
        Dim site = SiteClient.SignedIn()
        site.Get("/Reports/SalesGstReport.aspx")
        site.Post(New Dictionary(Of String, String) From {{"txtSearch", d.CustomerName}}, "btnSearch")
        ' Serial, date, customer, reference, tax rate 10.00, tax 30.00, total, and the cashier.
        Assert.Equal({d.SaleSerial.ToString(CultureInfo.InvariantCulture), Day(Date.Today), d.CustomerName, "SR" & d.Suffix, "10.00", Money(30D), Money(d.SaleTotal), d.LoginName},
                     OnlyRow(site, "gvSalesGstReport").Take(8).ToArray())
        ' Cell 5 of the footer totals the tax column.
        Assert.Equal(Money(30D), Footer(site, "gvSalesGstReport")(5))

        site.Get("/Reports/SalesReturnGstReport.aspx")
        site.Post(New Dictionary(Of String, String) From {{"txtSearch", d.CustomerName}}, "btnSearch")
        Dim row = OnlyRow(site, "gvSalesReturnGstReport")
        ' From the third cell: customer, the original sale's serial, rate 10.00, tax 10.00 on the
        ' one returned unit, the return's total, and the cashier.
        Assert.Equal({d.CustomerName, d.SaleSerial.ToString(CultureInfo.InvariantCulture), "10.00", Money(10D), Money(d.ReturnTotal), d.LoginName}, row.Skip(2).Take(6).ToArray())
        ' The return's print link uses the return id.
        Assert.Contains("printSalesReturn.aspx?Id=" & d.ReturnId, site.Html)
    End Sub

    <Fact>
    Public Sub HourlySalesReportCountsASaleInItsHour()
        ' Called only so the shared test data exists before the extra sale is written.
        Data()
        Dim site = SiteClient.SignedIn()
        site.Get("/Reports/HourlySalesReport.aspx")
        Search(site, Date.Today, Date.Today, "btnSearch")
        ' Footer cells: 1 is the invoice count, 2 the amount.
        Dim before = Footer(site, "gvHourlySales")
        Dim extra = ExtraSaleAndReturn()
        Search(site, Date.Today, Date.Today, "btnSearch")
        Dim after = Footer(site, "gvHourlySales")
        ' One more invoice; the return does not change this count.
        Assert.Equal(Amount(before(1)) + 1D, Amount(after(1)))
        ' The amount grows by the sale's total; the check does not subtract the return.
        Assert.Equal(Money(Amount(before(2)) + extra.Item1), after(2))
        ' The current hour appears as an "HH:00" bucket once this sale is counted.
        Assert.Contains(Date.Now.ToString("HH", CultureInfo.InvariantCulture) & ":00", site.PlainText)
    End Sub

    <Fact>
    Public Sub AnalyticsIndexLinksEveryDashboardAndEachOpensForTheBranchAndRange()
        Dim d = Data()
        Dim message As String = Nothing
        ' Adds 12.5 manual points to the customer so the loyalty dashboard has a dated entry for
        ' it.
        Assert.True(New LoyaltyService().SaveManualAdjustment(Admin, d.CustomerId, 12.5D, "SR points", message), message)
        Dim site = SiteClient.SignedIn()
        site.Get("/Analytics/Index.aspx")
        ' Collects each dashboard key from the links, first appearance kept, duplicates dropped.
        Dim keys = Regex.Matches(site.Html, "View\.aspx\?dashboard=([a-z-]+)").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).Distinct().ToList()
        ' Order matters: the keys must appear in exactly this order on the index.
        Assert.Equal({"weekly-sales-trend", "branch-overview", "branch-wise", "business-analysis", "customer-segmentation", "customer-loyalty", "inventory-management",
                      "inventory-turnover", "sales", "sales-team-performance", "slow-moving-inventory", "staff-sale-target"}, keys)
        ' A seven-day window ending today, in the query string's yyyy-MM-dd form.
        Dim range = "&fromDate=" & Date.Today.AddDays(-7).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture) & "&toDate=" & Date.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        For Each key In keys
            site.Get("/Analytics/View.aspx?dashboard=" & key & range)
            Assert.True(site.Status = 200 AndAlso site.Url.Contains("/Analytics/View.aspx"), key & " -> " & site.Url)
            ' Every dashboard must set a title.
            Assert.NotEqual(String.Empty, site.Text("lblTitle"))
            ' The period label echoes the range with " to " between both bounds.
            Assert.Equal(Date.Today.AddDays(-7).ToString("dd MMM yyyy", CultureInfo.InvariantCulture) & " to " & Date.Today.ToString("dd MMM yyyy", CultureInfo.InvariantCulture), site.Text("lblPeriod"))
        Next

        ' The loyalty dashboard shows points as the money beside them, the customer's adjustment among them.
        site.Get("/Analytics/View.aspx?dashboard=customer-loyalty" & range)
        ' The points figure is formatted like money, with thousands separators and two decimals.
        Assert.Matches("Points Earned [\d,]+\.\d\d Total", site.PlainText)
        ' The adjustment line: customer, entry type, today's day and month, and the points to two
        ' decimals.
        Assert.Contains(d.CustomerName & " ManualAdjust on " & Date.Today.ToString("dd MMM", CultureInfo.InvariantCulture) & " 12.50 pts", site.PlainText)
    End Sub

    <Fact>
    Public Sub SalesDashboardCountsASaleOfTheRange()
        Data()
        Dim site = SiteClient.SignedIn()
        Dim today = Date.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        site.Get("/Analytics/View.aspx?dashboard=sales&fromDate=" & today & "&toDate=" & today)
        ' Read before the extra sale, so only the change is checked.
        Dim salesCountBefore = Metric(site, "Sales Count")
        Dim netSalesBefore = Metric(site, "Net Sales")
        Dim extra = ExtraSaleAndReturn()
        ' Re-applies today's range through the dashboard's own filter button to reload its
        ' figures.
        Search(site, Date.Today, Date.Today, "btnApplyFilters")
        ' One more sale in the range.
        Assert.Equal(salesCountBefore + 1D, Metric(site, "Sales Count"))
        ' Net sales rises by the sale's total; the check does not take off the return.
        Assert.Equal(netSalesBefore + extra.Item1, Metric(site, "Net Sales"))
    End Sub

    <Fact>
    Public Sub SlowMovingDashboardCountsUnsoldStockAsDead()
        Dim d = Data()
        Dim site = SiteClient.SignedIn()
        Dim today = Date.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        site.Get("/Analytics/View.aspx?dashboard=slow-moving-inventory&fromDate=" & today & "&toDate=" & today)
        ' Both figures are read before the new stock exists.
        Dim slowItemsBefore = Metric(site, "Slow Items")
        Dim deadStockBefore = Metric(site, "Dead Stock")
        Dim ignored As String = Nothing
        ' A new product bought today and never sold; the random tail keeps its name and barcode
        ' apart from others sharing the suffix.
        ReportData.Purchase(d.SupplierId, ReportData.NewProduct("SR idle item " & d.Suffix & Random.Next(1000), "SI" & d.Suffix & Random.Next(1000), d.GroupId, d.SubGroupId, d.CompanyId, ignored), Date.Today)
        Search(site, Date.Today, Date.Today, "btnApplyFilters")
        ' The unsold product counts once as slow.
        Assert.Equal(slowItemsBefore + 1D, Metric(site, "Slow Items"))
        ' And once as dead stock.
        Assert.Equal(deadStockBefore + 1D, Metric(site, "Dead Stock"))
    End Sub

    ' ---- rules the reports rest on ----

    <Fact>
    Public Sub MenuConfigurationHidesATileOrChangesItsPermission()
        Dim security As New SecurityService()
        ' Both saved entries are kept so the Finally block can put them back.
        Dim saved = security.GetMenuConfigurations().Where(Function(c) c.MenuKey = "HourlySalesReport" OrElse c.MenuKey = "SalesGstReport").ToList()
        ' Both keys must already exist in the configuration, or the restore would be incomplete.
        Assert.Equal(2, saved.Count)
        Dim message As String = Nothing
        Try
            ' Hides the hourly tile, and makes the GST tile require the sales summary key instead.
            security.SaveMenuConfigurations({New AppMenuConfigurationRecord() With {.MenuKey = "HourlySalesReport", .PermissionKey = "HOURLY_SALES_REPORT_VIEW", .IsEnabled = False},
                                             New AppMenuConfigurationRecord() With {.MenuKey = "SalesGstReport", .PermissionKey = "SALES_SUMMARY_REPORT_VIEW", .IsEnabled = True}}, message)
            Dim site = SiteClient.SignedIn()
            site.Get("/Reports/Index.aspx")
            ' Disabled hides the tile even from the admin, who holds every key.
            Assert.DoesNotContain("/Reports/HourlySalesReport.aspx", site.Html)
            ' The admin holds the new key, so the GST tile stays.
            Assert.Contains("/Reports/SalesGstReport.aspx", site.Html)
            Dim manager = SiteClient.SignedIn("manager")
            manager.Get("/Reports/Index.aspx")
            ' The manager lacks the sales summary key, so the GST tile disappears.
            Assert.DoesNotContain("/Reports/SalesGstReport.aspx", manager.Html)
            ' The return GST tile keeps its own permission, so it is unaffected.
            Assert.Contains("/Reports/SalesReturnGstReport.aspx", manager.Html)
        Finally
            ' Runs whether or not the asserts fail, so other tests see the saved configuration
            ' again.
            security.SaveMenuConfigurations(saved, message)
        End Try
    End Sub

    <Fact>
    Public Sub DateRangesIncludeBothBoundDaysAndNothingBeyond()
        Dim d = Data()
        Dim site = SiteClient.SignedIn()
        site.Get("/Reports/DailySummary.aspx")
        ' The day before the purchase holds the other purchase; a range ending on it leaves out
        ' the later one, a range starting on the later one leaves out the earlier.
        Search(site, d.OutsideDate.AddDays(-3), d.OutsideDate, "btnSearch")
        ' The first two cells: the earlier day and its purchase total.
        Assert.Equal({Day(d.OutsideDate), Money(d.OutsideTotal)}, OnlyRow(site, "gvDailySummary").Take(2).ToArray())
        Search(site, d.OutsideDate, d.PurchaseDate, "btnSearch")
        ' Both bound days appear, the later day first.
        Assert.Equal({Day(d.PurchaseDate), Day(d.OutsideDate)}, Body(site, "gvDailySummary").Select(Function(r) r(0)).ToArray())

        ' A sale dated today is in a range ending today, not in one ending yesterday.
        site.Get("/Reports/SalesReport.aspx")
        ' Only a from date of today is posted; the to date keeps its default of today.
        site.Post(New Dictionary(Of String, String) From {{"txtFromDate", Date.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)}, {"txtSearch", d.CustomerName}}, "btnSearch")
        Assert.Single(Body(site, "gvSalesReport"))
        ' A window ending yesterday must leave today's sale out.
        Search(site, Date.Today.AddDays(-30), Date.Today.AddDays(-1), "btnSearch")
        Assert.Empty(Body(site, "gvSalesReport"))
    End Sub

    <Fact>
    Public Sub ClearEmptiesTheFiltersAndTheRangeBecomesUnbounded()
        Dim d = Data()
        Dim site = SiteClient.SignedIn()
        site.Get("/Reports/DailySummary.aspx")
        ' The default range is the last 30 days up to today.
        Assert.Equal(Date.Today.AddDays(-30).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture), site.Field("txtFromDate"))
        Assert.Equal(Date.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture), site.Field("txtToDate"))
        ' A keyword that matches no day empties the grid.
        site.Post(New Dictionary(Of String, String) From {{"txtSearch", "no such day"}}, "btnSearch")
        Assert.Empty(Body(site, "gvDailySummary"))
        ' Clear blanks both dates and the keyword.
        site.Post(Nothing, "btnClear")
        Assert.Equal(String.Empty, site.Field("txtFromDate") & site.Field("txtToDate") & site.Field("txtSearch"))
        Dim days = Body(site, "gvDailySummary").Select(Function(r) r(0)).ToList()
        ' Both past days lie far before the 30-day default, so they show only because the range is
        ' now unbounded.
        Assert.Contains(Day(d.PurchaseDate), days)
        Assert.Contains(Day(d.OutsideDate), days)

        site.Get("/Reports/PaymentMethodReport.aspx")
        site.Post(New Dictionary(Of String, String) From {{"ddlPaymentMethod", d.PaymentId.ToString(CultureInfo.InvariantCulture)}}, "btnLoad")
        site.Post(Nothing, "btnClear")
        ' Clear returns the drop-down to its empty value.
        Assert.Equal(String.Empty, site.Field("ddlPaymentMethod"))
        ' With no method selected, this test's method is among those listed.
        Assert.Contains(d.PaymentName, site.Text("gvPaymentMethods"))

        ' Customer analytics with no from date counts a customer new from the first day on.
        site.Get("/Reports/CustomerAnalytics.aspx")
        site.Post(New Dictionary(Of String, String) From {{"ddlCustomer", d.CustomerId.ToString(CultureInfo.InvariantCulture)}}, "btnLoad")
        site.Post(Nothing, "btnClear")
        ' After Clear the customer filter is gone and no from date applies, yet this customer is
        ' still listed.
        Assert.Contains(d.CustomerName, site.Text("gvCustomers"))
        ' Only a digit is required after the label, as the unbounded count depends on other data.
        Assert.Matches("New customers\s+\d", site.PlainText)
    End Sub

    <Fact>
    Public Sub FiltersKeepOnlyTheirDocumentsAndEmptyResultsShowZeroTotals()
        Dim d = Data()
        Dim site = SiteClient.SignedIn()
        ' A keyword matching nothing: no rows, zero subtotal.
        site.Get("/Reports/SalesReport.aspx")
        ' No customer name contains "nobody" and this run's suffix.
        site.Post(New Dictionary(Of String, String) From {{"txtSearch", "nobody " & d.Suffix}}, "btnSearch")
        Assert.Empty(Body(site, "gvSalesReport"))

        ' The same customer with a payment method it didn't use: zero cards.
        site.Get("/Reports/SalesSummary.aspx")
        ' The second cash account was never used to pay, so nothing matches.
        site.Post(New Dictionary(Of String, String) From {{"ddlCustomer", d.CustomerId.ToString(CultureInfo.InvariantCulture)}, {"ddlPaymentMethod", d.OtherPaymentId.ToString(CultureInfo.InvariantCulture)}}, "btnLoad")
        Assert.Contains("Total sales 0.00", site.PlainText)
        Assert.Contains("Total invoices 0 ", site.PlainText)
        ' An empty result shows no trend rows at all.
        Assert.Empty(Body(site, "gvTrend"))

        ' A category keyword narrows the category's lines; the user filter drops other users' sales.
        site.Get("/Reports/CategoryBrandPerformance.aspx")
        site.Post(New Dictionary(Of String, String) From {{"ddlCategory", d.GroupId.ToString(CultureInfo.InvariantCulture)}, {"txtSearch", "not " & d.Suffix}}, "btnLoad")
        ' A keyword that matches none of the category's products leaves no row.
        Assert.Empty(Body(site, "gvPerformance"))
        ' Clearing the keyword and filtering by the cashier leaves the one sale of this category.
        site.Post(New Dictionary(Of String, String) From {{"txtSearch", String.Empty}, {"ddlUser", d.LoginId.ToString(CultureInfo.InvariantCulture)}}, "btnLoad")
        Assert.Single(Body(site, "gvPerformance"))

        ' Only the chosen user's hours count.
        site.Get("/Reports/HourlySalesReport.aspx")
        site.Post(New Dictionary(Of String, String) From {{"ddlUser", d.LoginId.ToString(CultureInfo.InvariantCulture)}}, "btnSearch")
        ' Sales by other users, such as those from ExtraSaleAndReturn with user id 0, are left
        ' out: one invoice with the sale's total.
        Assert.Equal({"Total", "1", Money(d.SaleTotal)}, Footer(site, "gvHourlySales").Take(3).ToArray())
    End Sub

    <Fact>
    Public Sub ForecastAsksForACustomerOrAYearBeforeLoading()
        Dim site = SiteClient.SignedIn()
        site.Get("/Reports/SalesForecastReport.aspx")
        site.Post(New Dictionary(Of String, String) From {{"ddlForecastCriteria", "SELECTED_CUSTOMERS"}}, eventTarget:="ddlForecastCriteria")
        ' Loading with the selected-customers criterion but no box ticked.
        site.Post(Nothing, "btnLoad")
        ' The page refuses and explains.
        Assert.Equal("Select at least one customer for selected customer forecast.", site.Text("lblMessage"))

        site.Post(New Dictionary(Of String, String) From {{"ddlForecastCriteria", "BASED_ON_SALES_TREND"}}, eventTarget:="ddlForecastCriteria")
        ' Switching to specific years without ticking any year.
        site.Post(New Dictionary(Of String, String) From {{"ddlYearSelectionMode", "SPECIFIC"}}, eventTarget:="ddlYearSelectionMode")
        site.Post(Nothing, "btnLoad")
        Assert.Equal("Select at least one historical year.", site.Text("lblMessage"))
        ' The current year is offered among the year check boxes.
        Assert.Contains(Date.Today.Year.ToString(CultureInfo.InvariantCulture), site.Text("cblYears"))
    End Sub

    <Fact>
    Public Sub PagesRefuseUsersWithoutTheirPermission()
        Dim manager = SiteClient.SignedIn("manager")
        For Each page In {"SalesSummary", "SalesForecastReport", "SalesPersonPerformance", "StaffPerformance", "TopSellingProducts",
                          "CategoryBrandPerformance", "CustomerAnalytics", "PaymentMethodReport", "HourlySalesReport"}
            manager.Get("/Reports/" & page & ".aspx")
            ' Each page sends the manager back with a denied=1 flag in the URL.
            Assert.Contains("denied=1", manager.Url)
        Next
        manager.Get("/Reports/SalesGstReport.aspx")
        ' The sales GST page keeps its URL, so the manager may open it.
        Assert.Contains("/Reports/SalesGstReport.aspx", manager.Url)
    End Sub

    <Fact>
    Public Sub SlowMovingStockReportSumsOnlyEachProductsOwnLineAmounts()
        Dim d = Data()
        Dim message As String = Nothing
        ' A group of its own, so the keyword below matches only these two products.
        Dim group As New MasterDataRecord() With {.Name = "SR pair " & d.Suffix, .Abbreviation = "P" & d.Suffix}
        Assert.True(New MasterDataService().Save(Admin, "ProductGroups", group, message), message)
        Dim ignored As String = Nothing
        Dim ids = {ReportData.NewProduct("SR pair one " & d.Suffix, "SP1" & d.Suffix, group.Id, d.SubGroupId, d.CompanyId, ignored),
                   ReportData.NewProduct("SR pair two " & d.Suffix, "SP2" & d.Suffix, group.Id, d.SubGroupId, d.CompanyId, ignored)}
        ' One invoice of 1 unit of the first product and 2 of the second, at 100.00 with 10% tax.
        Dim sales As New SalesInvoiceService()
        Dim lines As New List(Of SalesInvoiceLineRecord)()
        For Each id In ids
            ' Each product becomes a separate line of its own.
            sales.AddOrIncrementLine(lines, sales.GetProduct(Admin, id))
        Next
        lines(1).Qty = 2D
        ' Both quantity fields are set, as Lines() does.
        lines(1).DisplayQty = 2D
        Dim saleId As Integer
        ' A single invoice with no customer or payment method.
        Assert.True(sales.SaveInvoice(Admin, 0, 0, d.OtherSalesPersonId, String.Empty, String.Empty, 1000D, 0D, lines, saleId, message), message)
        ' Lists the stock rows whose names match the pair's keyword.
        Dim rows = New ReportingRepository().GetSlowMovingStockReport(Admin, 30, "SR pair " & d.Suffix)
        ' 1 x 100.00 + 10% = 110.00 and 2 x 100.00 + 10% = 220.00; each product sums only its own
        ' line, not the invoice's 330.00.
        Assert.Equal({110D, 220D}, ids.Select(Function(id) rows.Single(Function(r) r.ProductId = id).TotalSalesAmount).ToArray())
    End Sub

    ' ---- helpers ----

    Private Shared Function Data() As ReportData
        ' Lazily built once and reused by every test in the class.
        If _data Is Nothing Then _data = ReportData.Create()
        Return _data
    End Function

    ''' <summary>A walk-in sale (1 unit of a product of another category) by another user, and its return; their totals.</summary>
    Private Shared Function ExtraSaleAndReturn() As Tuple(Of Decimal, Decimal)
        Dim d = Data()
        ' User id 0 keeps these documents off the cashier's figures, while permissions copied from
        ' the admin let the saves pass.
        Dim other As New UserIdentity() With {.UserId = 0, .UserName = "other", .MaxSalesDiscountPercent = 100D, .AllowBonusItems = True, .PermissionKeys = Admin.PermissionKeys, .Roles = Admin.Roles}
        Dim sales As New SalesInvoiceService()
        Dim message As String = Nothing
        Dim saleId As Integer
        ' A walk-in sale: customer 0, payment 0, of the other product, so filters on this test's
        ' category and customer skip it.
        Assert.True(sales.SaveInvoice(other, 0, 0, d.OtherSalesPersonId, String.Empty, String.Empty, 1000D, 0D, Lines(d.OtherProductId, 1D), saleId, message), message)
        Dim returnId As Integer
        ' Returns the same single unit against that sale.
        Assert.True(sales.SaveSalesReturn(other, saleId, 0, String.Empty, String.Empty, Lines(d.OtherProductId, 1D), returnId, message), message)
        ' Both totals are read back from today's history rather than computed here.
        Return Tuple.Create(InvoiceTotal(saleId, False), InvoiceTotal(returnId, True))
    End Function

    Private Shared Function Lines(productId As Integer, qty As Decimal) As List(Of SalesInvoiceLineRecord)
        Dim sales As New SalesInvoiceService()
        Dim result As New List(Of SalesInvoiceLineRecord)()
        ' Builds the line from the product's own data (price, tax), then only the quantity is
        ' changed.
        sales.AddOrIncrementLine(result, sales.GetProduct(Admin, productId))
        result(0).Qty = qty
        ' Both quantity fields carry the count.
        result(0).DisplayQty = qty
        Return result
    End Function

    Private Shared Function InvoiceTotal(invoiceId As Integer, isReturn As Boolean) As Decimal
        Dim sales As New SalesInvoiceService()
        ' Only today's history is searched, so the document must be dated today; Single fails if
        ' the id is missing.
        Dim history = If(isReturn, sales.GetReturnInvoiceHistory(Admin, True, Date.Today, Date.Today, Nothing), sales.GetInvoiceHistory(Admin, True, Date.Today, Date.Today, Nothing))
        Return history.Single(Function(item) item.InvoiceId = invoiceId).Total
    End Function

    Private Shared Sub Search(site As SiteClient, fromDate As Date, toDate As Date, button As String)
        ' Dates go out as yyyy-MM-dd, the form the date boxes hold by default.
        site.Post(New Dictionary(Of String, String) From {
            {"txtFromDate", fromDate.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)},
            {"txtToDate", toDate.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)}}, button)
    End Sub

    ''' <summary>The grid's rows as cell texts, header and footer left out.</summary>
    Private Shared Function Body(site As SiteClient, gridId As String) As List(Of String())
        Dim rows = site.GridRows(gridId)
        ' Drops the last row when one of its first two cells is "Subtotal" or "Total"; an empty
        ' grid stays empty.
        If rows.Count > 0 AndAlso rows.Last().Take(2).Any(Function(c) c = "Subtotal" OrElse c = "Total") Then rows.RemoveAt(rows.Count - 1)
        Return rows
    End Function

    Private Shared Function OnlyRow(site As SiteClient, gridId As String) As String()
        Dim rows = Body(site, gridId)
        ' On failure the message lists every row, cells joined by " | ".
        Assert.True(rows.Count = 1, gridId & ": " & String.Join(" / ", rows.Select(Function(r) String.Join(" | ", r))))
        Return rows(0)
    End Function

    Private Shared Function Footer(site As SiteClient, gridId As String) As String()
        ' The last row of the grid, taken as the footer without any check.
        Return site.GridRows(gridId).Last()
    End Function

    ''' <summary>The posted name and value of the check box whose label is the given text.</summary>
    Private Shared Function CheckBox(site As SiteClient, label As String) As Tuple(Of String, String)
        ' Matches an input with id, type, name and value attributes in that order, followed by a
        ' label whose for attribute repeats the id (the \1 back-reference) and whose text is the
        ' HTML-encoded label.
        Dim m = Regex.Match(site.Html, "<input[^>]*id=""([^""]+)""[^>]*type=""checkbox""[^>]*name=""([^""]+)""[^>]*value=""([^""]*)""[^>]*/?>\s*<label for=""\1"">" & Regex.Escape(WebUtility.HtmlEncode(label)) & "</label>")
        Assert.True(m.Success, "no check box " & label)
        ' Groups 2 and 3 are the posted name and value.
        Return Tuple.Create(m.Groups(2).Value, m.Groups(3).Value)
    End Function

    Private Shared Function Metric(site As SiteClient, label As String) As Decimal
        ' The first number after the label and one space, thousands separators and decimals
        ' allowed.
        Dim m = Regex.Match(site.PlainText, Regex.Escape(label) & " ([\d,]+(?:\.\d+)?)")
        Assert.True(m.Success, label & " not on " & site.Url)
        Return Amount(m.Groups(1).Value)
    End Function

    Private Shared Function Amount(text As String) As Decimal
        ' Accepts thousands separators and a leading minus: "1,234.50" gives 1234.50.
        Return Decimal.Parse(text, NumberStyles.Number, CultureInfo.InvariantCulture)
    End Function

    Private Shared Function Money(value As Decimal) As String
        ' Two decimals with thousands separators: 1234.5 gives "1,234.50", -600 gives "-600.00".
        Return value.ToString("N2", CultureInfo.InvariantCulture)
    End Function

    Private Shared Function Day(value As Date) As String
        Return value.ToString("dd-MMM-yyyy", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' What the tests wrote, once per run: master data, two purchases on adjacent past days, and
    ''' today's sale of 3 units at 100.00 (10% tax on the line) with its return of 1 unit.
    ''' </summary>
    Private NotInheritable Class ReportData
        ''' <summary>
        ''' Names carry the run's suffix so that searches find only this run's records.
        ''' </summary>
        Public Suffix, GroupName, CompanyName, ProductName, CustomerName, CustomerMobile, SalesPersonName, PaymentName, LoginName As String
        Public GroupId, SubGroupId, CompanyId, ProductId, OtherProductId, CustomerId, SupplierId, SalesPersonId, OtherSalesPersonId, PaymentId, OtherPaymentId, LoginId As Integer
        Public PurchaseDate, OutsideDate As Date
        ''' <summary>
        ''' Totals are read back from the services' histories, so checks need not know how tax or
        ''' rounding are applied.
        ''' </summary>
        Public PurchaseTotal, OutsideTotal, SaleTotal, ReturnTotal As Decimal
        ''' <summary>
        ''' SaleId is used in links, SaleSerial in the grids' first cells.
        ''' </summary>
        Public SaleId, SaleSerial, ReturnId As Integer

        Public Shared Function Create() As ReportData
            ' A six-digit suffix, from 100000 to 999999.
            Dim d As New ReportData() With {.Suffix = Random.Next(100000, 999999).ToString(CultureInfo.InvariantCulture)}
            Dim message As String = Nothing
            Dim group = NewMaster("ProductGroups", "SR group " & d.Suffix)
            Dim otherGroup = NewMaster("ProductGroups", "SR other " & d.Suffix)
            Dim subGroup = NewMaster("ProductSubGroups", "SR sub " & d.Suffix)
            Dim company = NewMaster("Companies", "SR brand " & d.Suffix)
            d.GroupId = group.Id
            d.SubGroupId = subGroup.Id
            d.CompanyId = company.Id
            d.GroupName = group.Name
            d.CompanyName = company.Name

            d.ProductId = NewProduct("SR item " & d.Suffix, "SR" & d.Suffix, group.Id, subGroup.Id, company.Id, d.ProductName)
            Dim ignored As String = Nothing
            ' The other product sits in another group, so the main category holds only the first
            ' product.
            d.OtherProductId = NewProduct("SR other item " & d.Suffix, "SO" & d.Suffix, otherGroup.Id, subGroup.Id, company.Id, ignored)

            ' The mobile is built from the suffix so it is unique to this run.
            Dim customer As New CustomerRecord() With {.Name = "SR customer " & d.Suffix, .MobileNo = "0300" & d.Suffix & "1", .BalanceSide = "Dr"}
            Assert.True(New CustomerService().Save(Admin, customer, message, True), message)
            d.CustomerId = customer.AccountId
            d.CustomerName = customer.Name
            d.CustomerMobile = customer.MobileNo
            ' One category covers the supplier and both employees, and marks its employees as
            ' sales persons.
            Dim category As New AccountCategoryRecord() With {.CategoryName = "SR accounts " & d.Suffix, .AppliesToSupplier = True, .AppliesToEmployee = True, .IsSalesPerson = True}
            Assert.True(New AccountCategoryService().Save(Admin, category, message), message)
            Dim supplier As New CustomerRecord() With {.Name = "SR supplier " & d.Suffix, .MasterCategoryId = category.CategoryId, .BalanceSide = "Cr"}
            Assert.True(New SupplierService().Save(Admin, supplier, message), message)
            d.SupplierId = supplier.AccountId
            d.SalesPersonId = NewEmployee("SR sales person " & d.Suffix, category.CategoryId)
            d.SalesPersonName = "SR sales person " & d.Suffix
            ' The second sales person is used by the extra sales, so the first one's figures show
            ' a single invoice.
            d.OtherSalesPersonId = NewEmployee("SR other person " & d.Suffix, category.CategoryId)

            Dim payment As New CustomerRecord() With {.Name = "SR till " & d.Suffix}
            ' Cash accounts serve as the payment methods the reports filter on.
            Assert.True(New CashAccountService().Save(Admin, payment, message), message)
            d.PaymentId = payment.AccountId
            d.PaymentName = payment.Name
            Dim otherPayment As New CustomerRecord() With {.Name = "SR card " & d.Suffix}
            Assert.True(New CashAccountService().Save(Admin, otherPayment, message), message)
            d.OtherPaymentId = otherPayment.AccountId

            ' The cashier: a login of the admin's enterprise and branch (0/0), whose reports these tests
            ' read (a login made on the users page works in enterprise 1): as in CashTests, its branch
            ' role names the admin's branch 0, so the service saves the login there.
            ' Its id must not be 1 or 2, the built-in users' ids that the admin's own documents carry.
            Do
                ' The first try is "sr" plus the suffix; each retry appends "x" and the previous
                ' id so the name is new.
                d.LoginName = "sr" & d.Suffix & If(d.LoginId > 0, "x" & d.LoginId.ToString(CultureInfo.InvariantCulture), String.Empty)
                Dim login As New ManagedLoginRecord() With {.LoginName = d.LoginName, .Password = "sr-pass", .AccountId = d.SalesPersonId, .StatusId = 1, .MaxSalesDiscountPercent = 100D,
                    .BranchAssignments = New List(Of BranchAccessRecord) From {New BranchAccessRecord() With {.BranchId = Admin.BranchId, .RoleId = New SecurityService().GetRoles().First().RoleId}}}
                d.LoginId = New SecurityService().SaveUser(login, Admin, message)
                Assert.True(d.LoginId > 0, message)
            Loop While d.LoginId <= 2
            ' An identity for the new login, with the admin's permissions, so the sale and return
            ' carry its id.
            Dim cashier As New UserIdentity() With {.UserId = d.LoginId, .UserName = d.LoginName, .MaxSalesDiscountPercent = 100D, .AllowBonusItems = True, .PermissionKeys = Admin.PermissionKeys, .Roles = Admin.Roles}

            ' Purchases of 10 units each at 60.00, on a past day and the day before it.
            d.PurchaseDate = Date.Today.AddDays(-Random.Next(400, 4000))
            d.OutsideDate = d.PurchaseDate.AddDays(-1)
            d.PurchaseTotal = Purchase(supplier.AccountId, d.ProductId, d.PurchaseDate)
            d.OutsideTotal = Purchase(supplier.AccountId, d.OtherProductId, d.OutsideDate)

            Dim sales As New SalesInvoiceService()
            ' Customer, payment method, sales person and reference "SR" plus the suffix; 3 units
            ' of the main product.
            Assert.True(sales.SaveInvoice(cashier, d.CustomerId, d.PaymentId, d.SalesPersonId, "SR" & d.Suffix, String.Empty, 1000D, 0D, Lines(d.ProductId, 3D), d.SaleId, message), message)
            ' The serial is looked up separately, as it differs from the id.
            d.SaleSerial = sales.GetInvoiceSerialId(Admin, d.SaleId)
            ' Returns 1 of the 3 units against the sale.
            Assert.True(sales.SaveSalesReturn(cashier, d.SaleId, d.CustomerId, String.Empty, String.Empty, Lines(d.ProductId, 1D), d.ReturnId, message), message)
            d.SaleTotal = InvoiceTotal(d.SaleId, False)
            d.ReturnTotal = InvoiceTotal(d.ReturnId, True)
            Return d
        End Function

        ''' <summary>Other areas' tests file their products under group and company 1, so ours take later ids.</summary>
        Private Shared Function NewMaster(key As String, name As String) As MasterDataRecord
            ' The last six characters become the abbreviation: "SR group 123456" gives "123456".
            Dim record As New MasterDataRecord() With {.Name = name, .Abbreviation = name.Substring(name.Length - 6)}
            Dim message As String = Nothing
            Assert.True(New MasterDataService().Save(Admin, key, record, message), message)
            ' If the record got id 1, it is kept and another one is saved with " 2" appended,
            ' until the id is not 1.
            Return If(record.Id = 1, NewMaster(key, name & " 2"), record)
        End Function

        Public Shared Function NewProduct(name As String, barcode As String, groupId As Integer, subGroupId As Integer, companyId As Integer, ByRef productName As String) As Integer
            Dim catalog As New ProductCatalogService()
            Dim message As String = Nothing
            ' A family holds the product's group, sub-group and company; the variant below is the
            ' sellable item.
            Dim family As New ProductFamilyRecord() With {.FamilyName = name, .GroupId = groupId, .SubGroupId = subGroupId, .CompanyId = companyId}
            Assert.True(catalog.SaveFamily(Admin, family, message), message)
            ' Buys at 60.00, sells at 100.00 with 10% tax, and tracks stock so purchases and sales
            ' move it.
            Dim item As New ProductVariantRecord() With {.VariantName = name, .Barcode = barcode, .PurchasePrice = 60D, .SalePrice = 100D, .NetSalePrice = 100D, .MarketSalePrice = 100D,
                .TaxPercent = 10D, .UnitOfMeasure = "Pcs", .TrackInventory = True, .IsPrimaryVariant = True}
            Assert.True(catalog.SaveVariant(Admin, family, item, message), message)
            ' The name is read back as the sales service reports it, since that is what the grids
            ' show.
            productName = New SalesInvoiceService().GetProduct(Admin, item.ProductId).ProductName
            Return item.ProductId
        End Function

        Private Shared Function NewEmployee(name As String, categoryId As Integer) As Integer
            Dim employee As New EmployeeRecord() With {.Name = name, .MasterCategoryId = categoryId, .BalanceSide = "Dr"}
            Dim message As String = Nothing
            Assert.True(New EmployeeService().Save(Admin, employee, message), message)
            ' The saved account id is the one the sales person filters use.
            Return employee.AccountId
        End Function

        Public Shared Function Purchase(supplierId As Integer, productId As Integer, day As Date) As Decimal
            Dim purchases As New PurchaseInvoiceService()
            Dim lines As New List(Of SalesInvoiceLineRecord)()
            ' Adds the product as one purchase line, with no batch text and nothing for the last
            ' argument.
            purchases.AddOrIncrementLine(lines, purchases.GetProduct(Admin, productId), String.Empty, Nothing)
            lines(0).Qty = 10D
            Dim message As String = Nothing
            Dim purchaseId As Integer
            Assert.True(purchases.SaveInvoice(Admin, supplierId, day, String.Empty, String.Empty, 0D, lines, purchaseId, message), message)
            ' The total is read from that day's purchase history by the new id.
            Return purchases.GetInvoiceHistory(Admin, day, day, Nothing).Single(Function(item) item.InvoiceId = purchaseId).Total
        End Function
    End Class
End Class
