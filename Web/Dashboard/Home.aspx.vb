' Builds a signed-in user's dashboard on each request, turning off browser and proxy caching first
' so the per-user figures are fetched again every time. Page_Load passes control to BindDashboard,
' which resolves the current user and stops early if there is none. Otherwise it pulls figures for
' that user from the dashboard, reporting and customer investment services. It writes the totals
' into literals, binds the repeaters, and shows or hides the empty-state and permission-gated
' panels. BindWeeklyTrend, BindQuickActions and ShowStatusMessage are helpers called from
' BindDashboard, and each fills its own set of controls.
Partial Class Dashboard_Home
    Inherits AuthenticatedPage

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Title = "Dashboard"
        Response.Cache.SetCacheability(HttpCacheability.NoCache)
        Response.Cache.SetNoStore()
        ' An expiry a minute in the past makes any cache that honours Expires treat the response
        ' as already stale.
        Response.Cache.SetExpires(DateTime.UtcNow.AddMinutes(-1))
        BindDashboard()
    End Sub

    Private Sub BindDashboard()
        Dim currentUser As UserIdentity = (New CurrentUserService()).GetCurrentUser()
        ' With no user, nothing below runs, so the status label, panels and links all keep
        ' whatever their markup declares.
        If currentUser Is Nothing Then
            Return
        End If

        ShowStatusMessage()

        Dim dashboardService As DashboardService = New DashboardService()
        Dim dashboardSnapshot As DashboardSnapshotRecord = dashboardService.GetSnapshot(currentUser)
        Dim reportingService As ReportingService = New ReportingService()

        BindQuickActions(currentUser)
        BindWeeklyTrend(dashboardService, currentUser)

        ' These counters use the current thread culture because no culture is passed, unlike the
        ' management figures below, which use invariant formatting.
        litTotalSales.Text = dashboardSnapshot.TotalSales.ToString("N2")
        litTotalReturns.Text = dashboardSnapshot.TotalReturns.ToString("N2")
        litTotalPurchases.Text = dashboardSnapshot.TotalPurchases.ToString("N2")
        litNetSales.Text = dashboardSnapshot.NetSales.ToString("N2")
        litSalesCount.Text = dashboardSnapshot.SalesCount.ToString() & " invoices"
        litReturnCount.Text = dashboardSnapshot.ReturnCount.ToString() & " invoices"
        litPurchaseCount.Text = dashboardSnapshot.PurchaseCount.ToString() & " invoices"

        ' The purchases card shows if the user holds either of the two purchase permissions.
        pnlPurchasesCard.Visible = currentUser.HasPermission("PURCHASE_VIEW") OrElse currentUser.HasPermission("PURCHASE_REPORT_VIEW")

        Dim recentActivity As List(Of DashboardActivityRecord) = dashboardService.ListRecentActivity(currentUser)
        rptRecentActivity.DataSource = recentActivity
        rptRecentActivity.DataBind()
        pnlNoRecentActivity.Visible = Not recentActivity.Any()

        Dim rangeEnd As DateTime = DateTime.Today
        ' The window runs 30 days back from today, for example 31 May back to 1 May, and the same
        ' start date is reused for every report below.
        Dim rangeStart As DateTime = rangeEnd.AddDays(-30)
        Dim salesSummary As SalesSummarySnapshotRecord = reportingService.GetSalesSummarySnapshot(currentUser, rangeStart, DateTime.Today, Nothing, Nothing, Nothing)
        Dim topProducts As List(Of TopSellingProductReportRecord) = reportingService.GetTopSellingProducts(currentUser, rangeStart, DateTime.Today, Nothing, Nothing, "qty")
        ' The service result is cut to its first 10 rows here, after the call, so the repeater
        ' never shows more than ten items.
        Dim slowStock As List(Of SlowMovingStockReportRecord) = reportingService.GetSlowMovingStock(currentUser, rangeStart, DateTime.Today, Nothing, Nothing, 5D, False).Take(10).ToList()
        Dim customerInvestmentService As CustomerInvestmentService = New CustomerInvestmentService()
        Dim topInvestmentCustomers As List(Of CustomerInvestmentDashboardRecord) = customerInvestmentService.GetDashboardTopPerformers(currentUser, rangeStart, DateTime.Today, 5)
        Dim lowInvestmentCustomers As List(Of CustomerInvestmentDashboardRecord) = customerInvestmentService.GetDashboardLowPerformers(currentUser, rangeStart, DateTime.Today, 5)

        litManagementSales.Text = salesSummary.NetSalesAmount.ToString("N2", Globalization.CultureInfo.InvariantCulture)
        litManagementInvoices.Text = salesSummary.InvoiceCount.ToString("N0", Globalization.CultureInfo.InvariantCulture)
        litManagementAverageBill.Text = salesSummary.AverageBillAmount.ToString("N2", Globalization.CultureInfo.InvariantCulture)
        litManagementGrossSales.Text = salesSummary.GrossSalesAmount.ToString("N2", Globalization.CultureInfo.InvariantCulture)
        litManagementTax.Text = salesSummary.TaxAmount.ToString("N2", Globalization.CultureInfo.InvariantCulture)

        rptTopProducts.DataSource = topProducts
        rptTopProducts.DataBind()
        pnlNoTopProducts.Visible = Not topProducts.Any()

        rptSlowStock.DataSource = slowStock
        rptSlowStock.DataBind()
        pnlNoSlowStock.Visible = Not slowStock.Any()

        ' Only the panel's visibility depends on this permission; the investment lists are still
        ' fetched and bound either way.
        pnlCustomerInvestmentSummary.Visible = currentUser.HasPermission("CUSTOMER_INVESTMENT_REPORT_VIEW")

        rptTopInvestmentCustomers.DataSource = topInvestmentCustomers
        rptTopInvestmentCustomers.DataBind()
        pnlNoTopInvestmentCustomers.Visible = Not topInvestmentCustomers.Any()

        rptLowInvestmentCustomers.DataSource = lowInvestmentCustomers
        rptLowInvestmentCustomers.DataBind()
        pnlNoLowInvestmentCustomers.Visible = Not lowInvestmentCustomers.Any()
    End Sub

    Private Sub BindWeeklyTrend(ByVal service As DashboardService, ByVal currentUser As UserIdentity)
        Dim rangeEnd As DateTime = DateTime.Today
        ' Going back six days gives seven calendar days including today, for example 4 June
        ' through 10 June.
        Dim rangeStart As DateTime = rangeEnd.AddDays(-6)
        Dim trendRecords As List(Of DashboardTrendRecord) = service.GetSalesReturnTrend(currentUser, rangeStart, rangeEnd)
        ' Records are keyed by calendar date. ToDictionary throws if two records fall on the same
        ' day, so the service must return at most one record per date.
        Dim trendByDate As Dictionary(Of DateTime, DashboardTrendRecord) = trendRecords.ToDictionary(Function(item) item.TrendDate.Date)
        ' The seven dates are generated here rather than taken from the records, so days with no
        ' data still appear as bars.
        Dim weeklyDates As List(Of DateTime) = Enumerable.Range(0, 7).Select(Function(offset) rangeStart.AddDays(offset)).ToList()
        Dim weeklySeries = weeklyDates.Select(Function(dayValue)
                                                  Dim record As DashboardTrendRecord = Nothing
                                                  ' On a missed lookup, TryGetValue leaves record as
                                                  ' Nothing, and that day's amounts then become zero.
                                                  trendByDate.TryGetValue(dayValue.Date, record)
                                                  Return New With {
                                                      .Label = dayValue.ToString("dd MMM", Globalization.CultureInfo.InvariantCulture),
                                                      .SalesAmount = If(record Is Nothing, 0D, record.SalesAmount),
                                                      .ReturnAmount = If(record Is Nothing, 0D, record.ReturnAmount)
                                                  }
                                              End Function).ToList()
        ' The largest single sales or return amount of the week becomes the 100% bar width that
        ' all other bars scale against.
        Dim maxValue As Decimal = weeklySeries.Select(Function(item) Math.Max(item.SalesAmount, item.ReturnAmount)).DefaultIfEmpty(0D).Max()
        ' Each width is amount / max × 100, rounded to two places. With a max of 400, sales of 150
        ' give 37.5 and returns of 0 give 0. A max of zero or less sets every width to 0, which
        ' avoids dividing by zero.
        rptWeeklyTrend.DataSource = weeklySeries.Select(Function(item) New With {
                                                            .Label = item.Label,
                                                            .SalesValue = item.SalesAmount.ToString("N2", Globalization.CultureInfo.InvariantCulture),
                                                            .ReturnValue = item.ReturnAmount.ToString("N2", Globalization.CultureInfo.InvariantCulture),
                                                            .SalesWidthPercent = If(maxValue <= 0D, 0D, Math.Round((item.SalesAmount / maxValue) * 100D, 2, MidpointRounding.AwayFromZero)),
                                                            .ReturnWidthPercent = If(maxValue <= 0D, 0D, Math.Round((item.ReturnAmount / maxValue) * 100D, 2, MidpointRounding.AwayFromZero))
                                                        }).ToList()
        rptWeeklyTrend.DataBind()
        ' The period label shows the same seven-day range used for the query.
        litWeeklyTrendPeriod.Text = rangeStart.ToString("dd MMM yyyy", Globalization.CultureInfo.InvariantCulture) & " to " & rangeEnd.ToString("dd MMM yyyy", Globalization.CultureInfo.InvariantCulture)
    End Sub

    Private Sub ShowStatusMessage()
        Dim deniedFlag As String = Request.QueryString("denied")
        ' Only the value "1" triggers the notice. A missing parameter comes back as Nothing, which
        ' String.Equals treats as unequal.
        If String.Equals(deniedFlag, "1", StringComparison.OrdinalIgnoreCase) Then
            lblDashboardMessage.Text = "You don't have access to this feature."
            lblDashboardMessage.CssClass = "status-message status-error"
            Return
        End If

        ' Without the flag, the text and style are reset, so no earlier error styling remains.
        lblDashboardMessage.Text = String.Empty
        lblDashboardMessage.CssClass = "status-message"
    End Sub

    Private Sub BindQuickActions(ByVal currentUser As UserIdentity)
        lnkNewSale.Visible = currentUser.HasPermission("SALES_VIEW")
        lnkNewPurchase.Visible = currentUser.HasPermission("PURCHASE_VIEW")
        lnkSalesReturn.Visible = currentUser.HasPermission("SALES_RETURN_VIEW")
        ' The transactions link appears if the user holds any one of these five report or history
        ' permissions.
        lnkTransactions.Visible = currentUser.HasPermission("REPORTS_VIEW") OrElse currentUser.HasPermission("SALES_HISTORY_VIEW") OrElse currentUser.HasPermission("PURCHASE_REPORT_VIEW") OrElse currentUser.HasPermission("PURCHASE_RETURN_VIEW") OrElse currentUser.HasPermission("INVENTORY_TRANSFER_VIEW")
        lnkCustomerReceipts.Visible = currentUser.HasPermission("CUSTOMER_RECEIPT_VIEW")
    End Sub
End Class
