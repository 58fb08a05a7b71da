' Builds the data behind a set of analytics dashboard pages by combining figures from reporting,
' loyalty and dashboard services across the branches a user may see. BuildDashboard is the entry
' point: it normalizes and stores the date range, expands the chosen branch scope into one cloned
' user per branch, and picks one section builder by dashboard key. Each section builder calls
' Aggregate helpers, which query the services once per scoped user and merge the results on a key
' such as product, customer or login. Values reach the page as preformatted text. Bar widths are
' rescaled so the largest bar in each panel is 100.
Imports System.Globalization

''' <summary>
''' The selected date range lives in instance fields that BuildDashboard sets and every aggregation
''' reads through DateRange, so an instance holds the range of the last page it built. DateRange
''' falls back to the current month when no range has been stored yet.
''' </summary>
Public Class AnalyticsService

    ''' <summary>
    ''' Branch id 0 stands for the combined scope of every accessible branch. GetBranchOptions
    ''' offers it and ResolveSelectedBranchId accepts it only when the user has more than one
    ''' branch. GetScopedUsers expands it into one scoped user per accessible branch.
    ''' </summary>
    Private Const AllBranchesId As Integer = 0
    ''' <summary>
    ''' These service instances are created with each AnalyticsService. The Aggregate helpers and
    ''' BuildBranchCards call them once per scoped user, so a wider branch scope means
    ''' proportionally more service calls.
    ''' </summary>
    Private ReadOnly _reportingService As New ReportingService()
    Private ReadOnly _loyaltyService As New LoyaltyService()
    Private ReadOnly _dashboardService As New DashboardService()

    ''' <summary>
    ''' Only BuildDashboard sets these, from NormalizeDateRange, so when present they are date-only
    ''' and the from date is not later than the to date. DateRange uses them only when both have
    ''' values.
    ''' </summary>
    Private _selectedFromDate As Date?
    Private _selectedToDate As Date?

    ''' <summary>
    ''' Returns the fixed navigation list in display order. NormalizeDashboardKey also uses this
    ''' list as the set of allowed keys. Every key except branch-overview has its own Case in
    ''' BuildDashboard, so a new dashboard needs a link here and a Case there; a key with a link but
    ''' no Case renders as the branch overview.
    ''' </summary>
    Public Function GetDashboardLinks() As List(Of AnalyticsDashboardLinkRecord)

        Dim links As New List(Of AnalyticsDashboardLinkRecord)()
        links.Add(CreateLink("weekly-sales-trend", "Weekly Sales Trend", "Sales and return trend for the selected date range."))
        ' branch-overview has no Case of its own in BuildDashboard. It is handled by Case Else,
        ' which is also where unknown keys land after NormalizeDashboardKey maps them to this key.
        links.Add(CreateLink("branch-overview", "Branch Overview", "Retail-wide branch sales snapshot and comparisons."))
        links.Add(CreateLink("branch-wise", "Branch Wise", "Compare all accessible branches side by side."))
        links.Add(CreateLink("business-analysis", "Business Analysis", "Revenue, expense, and profit health overview."))
        links.Add(CreateLink("customer-segmentation", "Customer & Sale Segmentation", "Customer behavior, repeat buying, and sales mix."))
        links.Add(CreateLink("customer-loyalty", "Customer Loyalty", "Points activity, loyalty liability, and top members."))
        links.Add(CreateLink("inventory-management", "Inventory Management", "Closing stock, stock value, and item movement."))
        links.Add(CreateLink("inventory-turnover", "Inventory Turnover", "How quickly inventory converts into sales."))
        links.Add(CreateLink("sales", "Sales Dashboard", "Sales summary, branch comparison, and time-of-day activity."))
        links.Add(CreateLink("sales-team-performance", "Sales Team Performance", "Cashier and user sales productivity."))
        links.Add(CreateLink("slow-moving-inventory", "Slow Moving Inventory", "Idle stock, dead stock, and risk exposure."))
        links.Add(CreateLink("staff-sale-target", "Staff Sale Target", "Salesperson benchmark and target-style comparisons."))
        Return links

    End Function

    ''' <summary>
    ''' Builds the branch dropdown. With two or more accessible branches, the list starts with an
    ''' "All Branches" entry using id 0, followed by the branches sorted by name. Example: branches
    ''' Zeta (4) and Alpha (9) give All Branches (0), Alpha (9), Zeta (4). A Nothing user yields an
    ''' empty list, because GetAccessibleBranches returns no branches for it.
    ''' </summary>
    Public Function GetBranchOptions(ByVal currentUser As UserIdentity) As List(Of LookupItemRecord)

        Dim branches = GetAccessibleBranches(currentUser)
        Dim source As New List(Of LookupItemRecord)()

        ' With exactly one branch there is nothing to combine, so the combined entry is left out
        ' and the dropdown holds just that branch.
        If branches.Count > 1 Then
            source.Add(New LookupItemRecord() With {
            .Id = AllBranchesId,
            .Name = "All Branches"
        })
        End If

        ' Sorting is by name only, so the dropdown order does not depend on the order of the
        ' user's branch list.
        source.AddRange(branches.
        OrderBy(Function(item) item.BranchName).
        Select(Function(item) New LookupItemRecord() With {
            .Id = item.BranchId,
            .Name = item.BranchName
        }))

        Return source

    End Function

    ''' <summary>
    ''' Turns the raw dropdown or query value into a branch id the user may actually use. A parsed
    ''' id is kept when it is 0 and the user has several branches, or when it matches an accessible
    ''' branch. Anything else, including unparsable text, falls back to 0 for multi-branch users or
    ''' to the single branch's id. Example: with branches 3 and 7, raw "7" gives 7, while "12" or
    ''' "abc" give 0; a user with only branch 5 who sends "0" gets 5.
    ''' </summary>
    Public Function ResolveSelectedBranchId(ByVal currentUser As UserIdentity, ByVal rawValue As String) As Integer

        Dim branches = GetAccessibleBranches(currentUser)
        Dim selectedBranchId As Integer

        ' TryParse fails on Nothing or empty text and leaves the id at zero, so those inputs drop
        ' through to the defaults below.
        If Integer.TryParse(rawValue, selectedBranchId) Then
            ' The combined id is honoured only for multi-branch users. For a single-branch user it
            ' falls through and resolves to that branch further down.
            If selectedBranchId = AllBranchesId AndAlso branches.Count > 1 Then
                Return selectedBranchId
            End If

            If branches.Any(Function(item) item.BranchId = selectedBranchId) Then
                Return selectedBranchId
            End If
        End If

        ' Input that did not parse or did not match defaults to the combined scope whenever there
        ' is more than one branch to combine.
        If branches.Count > 1 Then
            Return AllBranchesId
        End If

        ' A single-branch user always ends here when the input was 0, unknown or unparsable.
        If branches.Count = 1 Then
            Return branches(0).BranchId
        End If

        ' Reached when no branches came back, which GetAccessibleBranches does for a Nothing user;
        ' that case yields 0.
        Return If(currentUser Is Nothing, AllBranchesId, currentUser.BranchId)

    End Function

    ''' <summary>
    ''' Turns the request into a finished page. The order matters: the range is stored in the fields
    ''' first, because BuildPeriodLabel and every aggregation read it back through DateRange. The
    ''' scoped users are built before the page record, because the scope label and each section need
    ''' them. selectedBranchId is expected to come from ResolveSelectedBranchId; an id the user
    ''' cannot access is replaced in GetScopedUsers by the first accessible branch.
    ''' </summary>
    Public Function BuildDashboard(ByVal currentUser As UserIdentity,
                                   ByVal dashboardKey As String,
                                   ByVal selectedBranchId As Integer,
                                   ByVal fromDate As Date?,
                                   ByVal toDate As Date?) As AnalyticsDashboardPageRecord

        ' Fills missing ends and swaps a reversed pair. For example, with no dates given the page
        ' covers the first of the current month through today.
        Dim normalizedRange = NormalizeDateRange(fromDate, toDate)
        ' Storing both ends here is what makes DateRange return the requested window instead of
        ' its current-month default.
        _selectedFromDate = normalizedRange.Item1
        _selectedToDate = normalizedRange.Item2

        ' Id 0 becomes one cloned user per accessible branch, and any other id becomes a single
        ' cloned user. Every service call below is therefore issued once per branch in scope.
        Dim scopedUsers = GetScopedUsers(currentUser, selectedBranchId)
        ' The key is normalized before it drives the Select Case, so mixed case, padding or
        ' unknown keys all resolve to a listed key.
        Dim pageRecord As New AnalyticsDashboardPageRecord() With {
       .Key = NormalizeDashboardKey(dashboardKey),
       .DashboardLinks = GetDashboardLinks(),
       .PeriodLabel = BuildPeriodLabel(),
       .ScopeLabel = BuildScopeLabel(scopedUsers, selectedBranchId),
       .FromDate = normalizedRange.Item1,
       .ToDate = normalizedRange.Item2
      }

        ' Each builder fills the title, metric cards and panels on the same record. Builders do
        ' not share results, so one that needs both sales and profit calls both aggregations
        ' itself.
        Select Case pageRecord.Key
            Case "weekly-sales-trend"
                Call BuildWeeklySalesTrend(pageRecord, scopedUsers)
            Case "branch-wise"
                Call BuildBranchWise(pageRecord, scopedUsers)
            Case "business-analysis"
                Call BuildBusinessAnalysis(pageRecord, scopedUsers)
            Case "customer-segmentation"
                Call BuildCustomerSegmentation(pageRecord, scopedUsers)
            Case "customer-loyalty"
                Call BuildCustomerLoyalty(pageRecord, scopedUsers)
            Case "inventory-management"
                Call BuildInventoryManagement(pageRecord, scopedUsers)
            Case "inventory-turnover"
                Call BuildInventoryTurnover(pageRecord, scopedUsers)
            Case "sales"
                Call BuildSales(pageRecord, scopedUsers)
            Case "sales-team-performance"
                Call BuildSalesTeamPerformance(pageRecord, scopedUsers)
            Case "slow-moving-inventory"
                Call BuildSlowMoving(pageRecord, scopedUsers)
            Case "staff-sale-target"
                Call BuildStaffTarget(pageRecord, scopedUsers)
            ' Covers the branch-overview key, which has no Case of its own, and any other value
            ' that somehow reaches the switch.
            Case Else
                Call BuildBranchOverview(pageRecord, scopedUsers)
        End Select

        Return pageRecord

    End Function

    ''' <summary>
    ''' Weekly trend page: one sales and returns bar pair per calendar day of the selected range
    ''' from BuildTrendBars, plus four headline figures taken from the summed sales snapshot and
    ''' profit report.
    ''' </summary>
    Private Sub BuildWeeklySalesTrend(ByVal pageRecord As AnalyticsDashboardPageRecord,
                                      ByVal scopedUsers As List(Of UserIdentity))

        ' Both aggregations query every scoped branch for the same stored range, so the metrics
        ' and the trend bars cover the same window.
        Dim salesSummary = AggregateSalesSummary(scopedUsers)
        Dim profitLoss = AggregateProfitLoss(scopedUsers)

        pageRecord.Title = "Weekly Sales Trend"
        pageRecord.Description = "Track sales and returns across the selected date range without mixing this summary into every other analytics page."
        pageRecord.Eyebrow = "Analytics"
        pageRecord.TrendTitle = "Weekly Sales Trend"
        pageRecord.TrendBars = BuildTrendBars(scopedUsers)
        pageRecord.Metrics.Add(Metric("Gross Sales", Money(salesSummary.GrossSalesAmount), "Sales before discounts.", "accent-blue"))
        pageRecord.Metrics.Add(Metric("Net Sales", Money(salesSummary.NetSalesAmount), "Sales after discounts and returns.", "accent-gold"))
        pageRecord.Metrics.Add(Metric("Invoices", CountText(salesSummary.InvoiceCount), "Posted invoices in range.", "accent-green"))
        pageRecord.Metrics.Add(Metric("Net Profit", Money(profitLoss.NetProfitAmount), "Bottom-line profit in range.", "accent-teal"))
        ' The first row reuses the period and scope labels that BuildDashboard already placed on
        ' the record, so this builder must run after those are assigned.
        pageRecord.Panels.Add(RowPanel("Trend Summary", "Quick read of the selected date range.",
                                     New List(Of AnalyticsRowRecord)(New AnalyticsRowRecord() _
                                         {
                                             Row("Selected Window", pageRecord.PeriodLabel, pageRecord.ScopeLabel, String.Empty),
                                             Row("Gross Sales", "Before discount adjustments.", Money(salesSummary.GrossSalesAmount), String.Empty),
                                             Row("Net Sales", "After returns and discounts.", Money(salesSummary.NetSalesAmount), String.Empty),
                                             Row("Net Profit", "After expenses.", Money(profitLoss.NetProfitAmount), String.Empty)
                                         }), String.Empty))

    End Sub

    ''' <summary>
    ''' Default page, used for the branch-overview key and for any key that normalizes to it. It
    ''' combines totals from the summed sales snapshot and profit report with per-branch cards, a
    ''' monthly trend, and the top eight products of the scope.
    ''' </summary>
    Private Sub BuildBranchOverview(ByVal pageRecord As AnalyticsDashboardPageRecord,
                                    ByVal scopedUsers As List(Of UserIdentity))

        Dim salesSummary = AggregateSalesSummary(scopedUsers)
        Dim profitLoss = AggregateProfitLoss(scopedUsers)

        pageRecord.Title = "Branch Overview Dashboard"
        pageRecord.Description = "Commercial performance, branch comparison, and top-moving products for the selected branch scope."
        pageRecord.Eyebrow = "Analytics"
        pageRecord.Metrics.Add(Metric("Net Sales", Money(salesSummary.NetSalesAmount), "Across the selected branch scope.", "accent-blue"))
        pageRecord.Metrics.Add(Metric("Invoices", CountText(salesSummary.InvoiceCount), "Posted sales invoices in period.", "accent-gold"))
        pageRecord.Metrics.Add(Metric("Average Sale", Money(salesSummary.AverageBillAmount), "Average bill size for the selected period.", "accent-green"))
        pageRecord.Metrics.Add(Metric("Net Profit", Money(profitLoss.NetProfitAmount), "After returns and expenses.", "accent-teal"))
        ' There is one card per scoped user whose sales snapshot came back, sorted by net sales.
        ' With a single branch in scope there is at most one card.
        pageRecord.BranchCards = BuildBranchCards(scopedUsers)
        ' Each bar starts with raw net sales as its width, and BarPanel rescales the widths to
        ' percentages of the largest month.
        pageRecord.Panels.Add(BarPanel("Monthly Sales Trend", "Trailing six-month net sales trend.",
                                     AggregateSalesTrend(scopedUsers).
                                     Select(Function(item) Bar(item.PeriodLabel, Money(item.NetSalesAmount), CountText(item.InvoiceCount) & " invoices", item.NetSalesAmount)).
                                     ToList()))
        pageRecord.Panels.Add(BarPanel("Top Products", "Top revenue-driving products across scope.",
                                     AggregateTopProducts(scopedUsers).
                                     Select(Function(item) Bar(item.ProductName, Money(item.RevenueAmount), Qty(item.QuantitySold) & " sold", item.RevenueAmount)).
                                     ToList()))
        ' Gross sales and discounts come from the sales snapshot, while cost of goods and gross
        ' profit come from the profit report. The panel mixes the two aggregated sources.
        pageRecord.Panels.Add(RowPanel("Profit Snapshot", "High-level business summary.",
                                     New List(Of AnalyticsRowRecord)(New AnalyticsRowRecord() _
                                         {
                                             Row("Gross Sales", "Before discounts.", Money(salesSummary.GrossSalesAmount), String.Empty),
                                             Row("Discounts", "Invoice and line discounts.", Money(salesSummary.DiscountAmount), String.Empty),
                                             Row("Cost Of Goods Sold", "Cost tied to sales.", Money(profitLoss.CostOfGoodsSold), String.Empty),
                                             Row("Gross Profit", "Sales less cost of goods.", Money(profitLoss.GrossProfitAmount), String.Empty)
                                         }), "Use the branch selector above to switch between one branch and all accessible branches."))

    End Sub

    ''' <summary>
    ''' Branch comparison page built entirely from BuildBranchCards. The combined metrics are summed
    ''' back from the cards' formatted text through ParseNumber rather than by querying again. They
    ''' therefore add up the two-decimal figures exactly as displayed.
    ''' </summary>
    Private Sub BuildBranchWise(ByVal pageRecord As AnalyticsDashboardPageRecord,
                                ByVal scopedUsers As List(Of UserIdentity))

        Dim branchCards = BuildBranchCards(scopedUsers)

        pageRecord.Title = "Branch Wise Dashboard"
        pageRecord.Description = "Compare all accessible branches side by side with one consistent operating view."
        pageRecord.Eyebrow = "Analytics"
        ' The count is the number of cards, so a branch whose sales snapshot came back Nothing is
        ' not counted.
        pageRecord.Metrics.Add(Metric("Accessible Branches", CountText(branchCards.Count), "Branches included in this comparison.", "accent-blue"))
        ' Example: cards showing "1,250.50" and "749.50" parse to 1250.50 and 749.50 and sum to
        ' 2,000.00.
        pageRecord.Metrics.Add(Metric("Combined Net Sales", Money(branchCards.Sum(Function(item) ParseNumber(item.PrimaryValue))), "Across visible branches.", "accent-gold"))
        ' SecondaryValue holds text such as "1,234 invoices". ParseNumber drops the comma and the
        ' word, leaving 1234.
        pageRecord.Metrics.Add(Metric("Combined Invoices", CountText(branchCards.Sum(Function(item) ParseNumber(item.SecondaryValue))), "Total invoices in period.", "accent-green"))
        ' TertiaryValue is the card's net profit text, which BuildBranchCards sets to 0.00 when a
        ' branch's profit report is missing.
        pageRecord.Metrics.Add(Metric("Combined Profit", Money(branchCards.Sum(Function(item) ParseNumber(item.TertiaryValue))), "Approximate net profit by branch.", "accent-teal"))
        pageRecord.BranchCards = branchCards
        ' The bar label is the branch name, and the value and note are reused card text. The width
        ' is the parsed net sales, before BarPanel rescales it.
        pageRecord.Panels.Add(BarPanel("Branch Revenue Comparison", "Net sales by branch.",
                                     branchCards.Select(Function(item) Bar(item.BranchName, item.PrimaryValue, item.Note, ParseNumber(item.PrimaryValue))).ToList()))
        ' Row layout: branch name first, invoice text as secondary, net sales as the value, and
        ' net profit as the note.
        pageRecord.Panels.Add(RowPanel("Branch KPI Notes", "Quick branch reads for managers.",
                                     branchCards.Select(Function(item) Row(item.BranchName, item.SecondaryValue, item.PrimaryValue, item.TertiaryValue)).ToList(), String.Empty))

    End Sub

    ''' <summary>
    ''' Business page combining the summed profit and loss report with the summed sales snapshot.
    ''' Both margins are computed once here, as percentages of net sales taken from the profit
    ''' report.
    ''' </summary>
    Private Sub BuildBusinessAnalysis(ByVal pageRecord As AnalyticsDashboardPageRecord,
                                      ByVal scopedUsers As List(Of UserIdentity))

        Dim salesSummary = AggregateSalesSummary(scopedUsers)
        Dim profitLoss = AggregateProfitLoss(scopedUsers)
        ' Zero or negative net sales yields 0 instead of dividing. For example, net sales of 1,000
        ' and gross profit of 250 give 25, shown as 25.00%.
        Dim grossMargin = If(profitLoss.NetSalesAmount <= 0D, 0D, profitLoss.GrossProfitAmount / profitLoss.NetSalesAmount * 100D)
        ' Net margin uses the same guard: a net profit of 80 on net sales of 1,000 gives 8.
        Dim netMargin = If(profitLoss.NetSalesAmount <= 0D, 0D, profitLoss.NetProfitAmount / profitLoss.NetSalesAmount * 100D)

        pageRecord.Title = "Business Analysis Dashboard"
        pageRecord.Description = "Revenue, expense, gross profit, and net profit position across the selected branch scope."
        pageRecord.Eyebrow = "Analytics"
        pageRecord.Metrics.Add(Metric("Revenue", Money(profitLoss.NetSalesAmount), "Net sales after returns.", "accent-blue"))
        pageRecord.Metrics.Add(Metric("Gross Profit", Money(profitLoss.GrossProfitAmount), "Sales less cost of goods sold.", "accent-gold"))
        pageRecord.Metrics.Add(Metric("Expenses", Money(profitLoss.ExpenseAmount), "Operating expense in period.", "accent-green"))
        ' Percent rounds to two decimals and appends a percent sign, so 8 shows as "8.00%".
        pageRecord.Metrics.Add(Metric("Net Margin", Percent(netMargin), "Net profit divided by net sales.", "accent-teal"))
        pageRecord.Panels.Add(BarPanel("Revenue Trend", "Monthly sales trend for business review.",
                                     AggregateSalesTrend(scopedUsers).
                                     Select(Function(item) Bar(item.PeriodLabel, Money(item.NetSalesAmount), CountText(item.InvoiceCount) & " invoices", item.NetSalesAmount)).
                                     ToList()))
        ' Gross Sales comes from the sales snapshot, while Net Sales and the rows below come from
        ' the profit report.
        pageRecord.Panels.Add(RowPanel("Income Statement Snapshot", "High-level income statement for selected scope.",
                                     New List(Of AnalyticsRowRecord)(New AnalyticsRowRecord() _
                                         {
                                             Row("Gross Sales", "Before discounts.", Money(salesSummary.GrossSalesAmount), String.Empty),
                                             Row("Net Sales", "After returns and discounts.", Money(profitLoss.NetSalesAmount), String.Empty),
                                             Row("COGS", "Cost tied to sold stock.", Money(profitLoss.CostOfGoodsSold), String.Empty),
                                             Row("Gross Margin", "Gross profit percentage.", Percent(grossMargin), String.Empty),
                                             Row("Expenses", "Operating expense outflow.", Money(profitLoss.ExpenseAmount), String.Empty),
                                             Row("Net Profit", "Bottom-line profit.", Money(profitLoss.NetProfitAmount), String.Empty)
                                         }), String.Empty))

    End Sub

    ''' <summary>
    ''' Customer page: headline counts from the summed customer snapshot, then the top eight
    ''' customers by spending and the top eight products by revenue across the scope.
    ''' </summary>
    Private Sub BuildCustomerSegmentation(ByVal pageRecord As AnalyticsDashboardPageRecord,
                                          ByVal scopedUsers As List(Of UserIdentity))

        ' Each count is the sum of the per-branch counts as returned by the service for each
        ' scoped branch.
        Dim customerSnapshot = AggregateCustomerSnapshot(scopedUsers)

        pageRecord.Title = "Customer & Sale Segmentation Dashboard"
        pageRecord.Description = "Understand customer quality, repeat buying, basket size, and product demand in one place."
        pageRecord.Eyebrow = "Analytics"
        pageRecord.Metrics.Add(Metric("Unique Customers", CountText(customerSnapshot.UniqueCustomerCount), "Customers billed in period.", "accent-blue"))
        pageRecord.Metrics.Add(Metric("New Customers", CountText(customerSnapshot.NewCustomerCount), "First-time customers in period.", "accent-gold"))
        pageRecord.Metrics.Add(Metric("Repeat Customers", CountText(customerSnapshot.RepeatCustomerCount), "Returning billed customers.", "accent-green"))
        pageRecord.Metrics.Add(Metric("Average Order", Money(customerSnapshot.AverageOrderValue), "Average sale value for invoices.", "accent-teal"))
        ' Bar widths are total spending, rescaled by BarPanel; the note shows the merged invoice
        ' count.
        pageRecord.Panels.Add(BarPanel("Top Customers", "Highest-spending customers.",
                                     AggregateCustomerList(scopedUsers).
                                     Select(Function(item) Bar(item.CustomerName, Money(item.TotalSpending), CountText(item.InvoiceCount) & " invoices", item.TotalSpending)).
                                     ToList()))
        pageRecord.Panels.Add(BarPanel("Top Products", "Products most attached to customer demand.",
                                     AggregateTopProducts(scopedUsers).
                                     Select(Function(item) Bar(item.ProductName, Money(item.RevenueAmount), Qty(item.QuantitySold) & " sold", item.RevenueAmount)).
                                     ToList()))

    End Sub

    ''' <summary>
    ''' Loyalty page built from three loyalty service calls: summed activity for the headline
    ''' figures, the ten largest merged balances, and the ten latest ledger entries across the
    ''' scope.
    ''' </summary>
    Private Sub BuildCustomerLoyalty(ByVal pageRecord As AnalyticsDashboardPageRecord,
                                     ByVal scopedUsers As List(Of UserIdentity))

        Dim loyaltySummary = AggregateLoyaltySummary(scopedUsers)

        pageRecord.Title = "Customer Loyalty Dashboard"
        pageRecord.Description = "Review loyalty balances, recent movement, customer tiers, and branch-wide points liability."
        pageRecord.Eyebrow = "Analytics"
        pageRecord.Metrics.Add(Metric("Members With Points", CountText(loyaltySummary.TotalCustomersWithPoints), "Customers currently carrying points.", "accent-blue"))
        ' Points are shown with two decimals and invariant grouping, the same format Money uses,
        ' but without being labelled as currency.
        pageRecord.Metrics.Add(Metric("Points Earned", loyaltySummary.TotalPointsEarned.ToString("N2", CultureInfo.InvariantCulture), "Total earned in period.", "accent-gold"))
        pageRecord.Metrics.Add(Metric("Points Redeemed", loyaltySummary.TotalPointsRedeemed.ToString("N2", CultureInfo.InvariantCulture), "Total redeemed in period.", "accent-green"))
        pageRecord.Metrics.Add(Metric("Loyalty Liability", Money(loyaltySummary.OutstandingLiabilityAmount), "Outstanding redemption value.", "accent-teal"))
        ' Bars show points with a " pts" suffix and the tier name as the note. Widths use the
        ' available points.
        pageRecord.Panels.Add(BarPanel("Top Loyalty Customers", "Customers with strongest balances.",
                                     AggregateLoyaltyBalances(scopedUsers).
                                     Select(Function(item) Bar(item.CustomerName, item.AvailablePoints.ToString("N2", CultureInfo.InvariantCulture) & " pts", item.TierName, item.AvailablePoints)).
                                     ToList()))
        ' Each row reads as the entry type, then "on" with the day and short month name, then the
        ' signed points change, with the ledger remarks as the note.
        pageRecord.Panels.Add(RowPanel("Recent Loyalty Activity", "Latest loyalty movements across scope.",
                                     AggregateLoyaltyLedger(scopedUsers).
                                     Select(Function(item) Row(item.CustomerName, item.TransactionType & " on " & item.EntryDate.ToString("dd MMM", CultureInfo.InvariantCulture), item.PointsDelta.ToString("N2", CultureInfo.InvariantCulture) & " pts", item.Remarks)).
                                     ToList(), String.Empty))

    End Sub

    ''' <summary>
    ''' Inventory page based on the per-product merged analysis. The four metrics sum over every
    ''' product. The two panels take the top eight products by closing sale value and by net sale
    ''' value.
    ''' </summary>
    Private Sub BuildInventoryManagement(ByVal pageRecord As AnalyticsDashboardPageRecord,
                                         ByVal scopedUsers As List(Of UserIdentity))

        Dim inventoryItems = AggregateInventoryAnalysis(scopedUsers)

        pageRecord.Title = "Inventory Management Dashboard"
        pageRecord.Description = "Measure inventory value, stock on hand, item movement, and top-performing inventory."
        pageRecord.Eyebrow = "Analytics"
        ' Closing sale value and closing cost value are summed separately, so the two cards show
        ' the same stock at selling price and at cost.
        pageRecord.Metrics.Add(Metric("Closing Stock Value", Money(inventoryItems.Sum(Function(item) item.ClosingQtySaleValue)), "Closing stock at sale value.", "accent-blue"))
        pageRecord.Metrics.Add(Metric("Closing Cost Value", Money(inventoryItems.Sum(Function(item) item.ClosingQtyCostValue)), "Closing stock at cost.", "accent-gold"))
        pageRecord.Metrics.Add(Metric("Closing Units", Qty(inventoryItems.Sum(Function(item) item.ClosingQty)), "Units currently on hand.", "accent-green"))
        pageRecord.Metrics.Add(Metric("Net Sale Qty", Qty(inventoryItems.Sum(Function(item) item.NetSaleQty)), "Units sold net of returns.", "accent-teal"))
        ' Sorting and trimming happen here because AggregateInventoryAnalysis returns every merged
        ' product unsorted.
        pageRecord.Panels.Add(BarPanel("Highest Stock Value Items", "Items holding the largest closing sale value.",
                                     inventoryItems.OrderByDescending(Function(item) item.ClosingQtySaleValue).
                                         Take(8).
                                         Select(Function(item) Bar(item.ProductName, Money(item.ClosingQtySaleValue), "Closing qty " & Qty(item.ClosingQty), item.ClosingQtySaleValue)).
                                         ToList()))
        pageRecord.Panels.Add(BarPanel("Top Selling Inventory", "Items producing the strongest net sale value.",
                                     inventoryItems.OrderByDescending(Function(item) item.NetSaleValue).
                                         Take(8).
                                         Select(Function(item) Bar(item.ProductName, Money(item.NetSaleValue), "Net sale qty " & Qty(item.NetSaleQty), item.NetSaleValue)).
                                         ToList()))

    End Sub

    ''' <summary>
    ''' Turnover page. Turnover is net sold quantity divided by average inventory, where average
    ''' inventory is the mean of opening and closing quantity. The overall ratio sums the numerator
    ''' and the denominator over all products before dividing, which is not the mean of the per-item
    ''' ratios.
    ''' </summary>
    Private Sub BuildInventoryTurnover(ByVal pageRecord As AnalyticsDashboardPageRecord,
                                       ByVal scopedUsers As List(Of UserIdentity))

        Dim inventoryItems = AggregateInventoryAnalysis(scopedUsers)
        ' Zero or negative total average inventory gives 0. Example: two products with opening 10
        ' and closing 30, and opening 0 and closing 20, average 20 and 10, for a total of 30. Net
        ' sold of 45 and 15 totals 60, so the ratio is 2.00.
        Dim turnoverRatio = If(inventoryItems.Sum(Function(item) (item.OpeningQty + item.ClosingQty) / 2D) <= 0D,
                              0D,
                              inventoryItems.Sum(Function(item) item.NetSaleQty) / inventoryItems.Sum(Function(item) (item.OpeningQty + item.ClosingQty) / 2D))

        pageRecord.Title = "Inventory Turnover Dashboard"
        pageRecord.Description = "Track how quickly stock turns into sales and where inventory sits too long."
        pageRecord.Eyebrow = "Analytics"
        pageRecord.Metrics.Add(Metric("Turnover Ratio", turnoverRatio.ToString("N2", CultureInfo.InvariantCulture), "Net sale qty versus average inventory qty.", "accent-blue"))
        pageRecord.Metrics.Add(Metric("Net Sold Qty", Qty(inventoryItems.Sum(Function(item) item.NetSaleQty)), "Units sold net of returns.", "accent-gold"))
        ' This is the same denominator used for the ratio, so the card shows exactly what the
        ' ratio was divided by.
        pageRecord.Metrics.Add(Metric("Average Inventory", Qty(inventoryItems.Sum(Function(item) (item.OpeningQty + item.ClosingQty) / 2D)), "Average on-hand qty over the window.", "accent-green"))
        pageRecord.Metrics.Add(Metric("Closing Qty", Qty(inventoryItems.Sum(Function(item) item.ClosingQty)), "Units still held in stock.", "accent-teal"))
        ' ItemTurnover is computed per product and rounded to two decimals. It serves as the sort
        ' key, the displayed value and the raw width.
        pageRecord.Panels.Add(BarPanel("Fastest Moving Items", "Items ranked by turnover against closing stock.",
                                     inventoryItems.OrderByDescending(AddressOf ItemTurnover).
                                         Take(8).
                                         Select(Function(item) Bar(item.ProductName, ItemTurnover(item).ToString("N2", CultureInfo.InvariantCulture), "Closing " & Qty(item.ClosingQty), ItemTurnover(item))).
                                         ToList()))
        ' Only products still holding stock qualify, so fully sold-out items never appear among
        ' the slowest. Ascending order puts the lowest ratios first.
        pageRecord.Panels.Add(BarPanel("Slowest Turnover Items", "Low-turn items with stock still on hand.",
                                     inventoryItems.Where(Function(item) item.ClosingQty > 0D).
                                         OrderBy(AddressOf ItemTurnover).
                                         Take(8).
                                         Select(Function(item) Bar(item.ProductName, ItemTurnover(item).ToString("N2", CultureInfo.InvariantCulture), "Closing " & Qty(item.ClosingQty), ItemTurnover(item))).
                                         ToList()))

    End Sub

    ''' <summary>
    ''' Sales page: sales snapshot totals, branch cards, hourly activity merged across branches by
    ''' hour number, and the top products.
    ''' </summary>
    Private Sub BuildSales(ByVal pageRecord As AnalyticsDashboardPageRecord,
                           ByVal scopedUsers As List(Of UserIdentity))

        Dim salesSummary = AggregateSalesSummary(scopedUsers)

        pageRecord.Title = "Sales Dashboard"
        pageRecord.Description = "Measure gross sales, average bill, time-of-day activity, and branch comparison from one operating dashboard."
        pageRecord.Eyebrow = "Analytics"
        pageRecord.Metrics.Add(Metric("Gross Sales", Money(salesSummary.GrossSalesAmount), "Sales before discounts.", "accent-blue"))
        pageRecord.Metrics.Add(Metric("Net Sales", Money(salesSummary.NetSalesAmount), "Sales after discounts.", "accent-gold"))
        pageRecord.Metrics.Add(Metric("Sales Count", CountText(salesSummary.InvoiceCount), "Invoices in the selected period.", "accent-green"))
        pageRecord.Metrics.Add(Metric("Average Sale", Money(salesSummary.AverageBillAmount), "Average invoice value.", "accent-teal"))
        pageRecord.BranchCards = BuildBranchCards(scopedUsers)
        ' Hours are ordered by hour number after merging, so the bars follow the clock rather than
        ' the sales amount. Widths are sales amounts, rescaled by BarPanel.
        pageRecord.Panels.Add(BarPanel("Hourly Sales", "Transaction activity by hour.",
                                     AggregateHourlySales(scopedUsers).
                                     Select(Function(item) Bar(item.HourLabel, Money(item.SalesAmount), CountText(item.TransactionCount) & " tx", item.SalesAmount)).
                                     ToList()))
        pageRecord.Panels.Add(BarPanel("Top Selling Products", "Products contributing most revenue.",
                                     AggregateTopProducts(scopedUsers).
                                     Select(Function(item) Bar(item.ProductName, Money(item.RevenueAmount), Qty(item.QuantitySold) & " sold", item.RevenueAmount)).
                                     ToList()))

    End Sub

    ''' <summary>
    ''' Staff page based on the per-login merged performance list. Only logins the service returned
    ''' appear, and Active Users counts those.
    ''' </summary>
    Private Sub BuildSalesTeamPerformance(ByVal pageRecord As AnalyticsDashboardPageRecord,
                                          ByVal scopedUsers As List(Of UserIdentity))

        Dim staffItems = AggregateStaff(scopedUsers)

        pageRecord.Title = "Sales Team Performance Dashboard"
        pageRecord.Description = "Compare user productivity, invoice volume, returns, and discount behavior for the selected branch scope."
        pageRecord.Eyebrow = "Analytics"
        pageRecord.Metrics.Add(Metric("Active Users", CountText(staffItems.Count), "Users contributing activity in period.", "accent-blue"))
        pageRecord.Metrics.Add(Metric("Team Sales", Money(staffItems.Sum(Function(item) item.SalesAmount)), "Combined sales by visible users.", "accent-gold"))
        pageRecord.Metrics.Add(Metric("Team Returns", Money(staffItems.Sum(Function(item) item.ReturnAmount)), "Combined return amount by users.", "accent-green"))
        ' The team average bill is the plain mean of each user's average bill, not total sales
        ' over total invoices. Example: users averaging 100 over 1 invoice and 300 over 9 invoices
        ' give 200. An empty list gives 0 instead of letting Average throw on no elements.
        pageRecord.Metrics.Add(Metric("Average Bill", Money(If(staffItems.Count = 0, 0D, staffItems.Average(Function(item) item.AverageBillAmount))), "Average bill across active users.", "accent-teal"))
        ' Ranking, trimming to eight and formatting all happen here, because AggregateStaff
        ' returns every merged login unsorted.
        pageRecord.Panels.Add(BarPanel("Top Cashiers / Users", "Users ranked by sales amount.",
                                     staffItems.OrderByDescending(Function(item) item.SalesAmount).
                                         Take(8).
                                         Select(Function(item) Bar(item.LoginName, Money(item.SalesAmount), "Avg bill " & Money(item.AverageBillAmount), item.SalesAmount)).
                                         ToList()))
        ' The invoice count is converted to Decimal so it can serve as the raw bar width.
        pageRecord.Panels.Add(BarPanel("Highest Invoice Count", "Users processing the most invoices.",
                                     staffItems.OrderByDescending(Function(item) item.InvoiceCount).
                                         Take(8).
                                         Select(Function(item) Bar(item.LoginName, CountText(item.InvoiceCount) & " invoices", "Avg bill " & Money(item.AverageBillAmount), CDec(item.InvoiceCount))).
                                         ToList()))

    End Sub

    ''' <summary>
    ''' Slow-stock page based on the merged list from AggregateSlowStock. Counts, total value and
    ''' average idle days are taken across all merged products. Both panels show up to ten items.
    ''' </summary>
    Private Sub BuildSlowMoving(ByVal pageRecord As AnalyticsDashboardPageRecord,
                                ByVal scopedUsers As List(Of UserIdentity))

        Dim slowItems = AggregateSlowStock(scopedUsers)

        pageRecord.Title = "Slow Moving Inventory Dashboard"
        pageRecord.Description = "Pinpoint stock that is not converting, quantify risk value, and see where attention is needed."
        pageRecord.Eyebrow = "Analytics"
        pageRecord.Metrics.Add(Metric("Slow Items", CountText(slowItems.Count), "Items flagged as slow or dead.", "accent-blue"))
        ' "DeadStock" is matched case-insensitively against the status text the service returns.
        pageRecord.Metrics.Add(Metric("Dead Stock", CountText(slowItems.Where(Function(item) String.Equals(item.StockStatus, "DeadStock", StringComparison.OrdinalIgnoreCase)).Count()), "Items with no recent sales signal.", "accent-gold"))
        ' Every merged product counts toward this value, whatever its status text.
        pageRecord.Metrics.Add(Metric("Stock Value At Risk", Money(slowItems.Sum(Function(item) item.StockValue)), "Value tied up in slow stock.", "accent-green"))
        ' An empty list shows "0.0" directly, because Average would throw on no elements.
        ' Otherwise the mean is formatted with one decimal.
        pageRecord.Metrics.Add(Metric("Average Idle Days", If(slowItems.Count = 0, "0.0", slowItems.Average(Function(item) CDec(item.DaysSinceLastSale)).ToString("N1", CultureInfo.InvariantCulture)), "Average days since last sale.", "accent-teal"))
        ' The bar value shows days and the note shows stock value. Widths are the raw day counts,
        ' rescaled by BarPanel.
        pageRecord.Panels.Add(BarPanel("Slowest Items", "Items with the longest gap since last sale.",
                                     slowItems.OrderByDescending(Function(item) item.DaysSinceLastSale).
                                         Take(10).
                                         Select(Function(item) Bar(item.ProductName, CountText(item.DaysSinceLastSale) & " days", Money(item.StockValue), CDec(item.DaysSinceLastSale))).
                                         ToList()))
        ' The note carries the status text from the first branch row of each merged product.
        pageRecord.Panels.Add(BarPanel("Highest Value Slow Stock", "Slow stock with the highest value exposure.",
                                     slowItems.OrderByDescending(Function(item) item.StockValue).
                                         Take(10).
                                         Select(Function(item) Bar(item.ProductName, Money(item.StockValue), item.StockStatus, item.StockValue)).
                                         ToList()))

    End Sub

    ''' <summary>
    ''' Target page where the benchmark is the mean sales amount of the merged salespeople. Each
    ''' person's achievement is their sales divided by that benchmark, as a percentage.
    ''' </summary>
    Private Sub BuildStaffTarget(ByVal pageRecord As AnalyticsDashboardPageRecord,
                                 ByVal scopedUsers As List(Of UserIdentity))

        Dim salesPeople = AggregateSalesPeople(scopedUsers)
        ' Example: three salespeople with 100, 200 and 300 give a benchmark of 200, and the one
        ' with 300 then shows 150.00% of benchmark. No salespeople gives 0.
        Dim targetBenchmark = If(salesPeople.Count = 0, 0D, salesPeople.Average(Function(item) item.SalesAmount))

        pageRecord.Title = "Staff Sale Target Dashboard"
        pageRecord.Description = "Use the current team average as a benchmark target to compare salesperson achievement."
        pageRecord.Eyebrow = "Analytics"
        pageRecord.Metrics.Add(Metric("Team Revenue", Money(salesPeople.Sum(Function(item) item.SalesAmount)), "Combined revenue by visible salespeople.", "accent-blue"))
        pageRecord.Metrics.Add(Metric("Benchmark Target", Money(targetBenchmark), "Current average salesperson revenue.", "accent-gold"))
        pageRecord.Metrics.Add(Metric("Salespeople", CountText(salesPeople.Count), "Salespeople with activity in period.", "accent-green"))
        ' This is the mean of per-person average bills, each already recomputed from summed totals
        ' in AggregateSalesPeople.
        pageRecord.Metrics.Add(Metric("Avg Sale Value", Money(If(salesPeople.Count = 0, 0D, salesPeople.Average(Function(item) item.AverageBillAmount))), "Average bill across salespeople.", "accent-teal"))
        ' The same percentage is used as display text and as raw width. A zero benchmark makes
        ' every entry 0, so all bars end up at zero width.
        pageRecord.Panels.Add(BarPanel("Revenue Vs Benchmark", "Benchmark target equals team average for the period.",
                                     salesPeople.OrderByDescending(Function(item) item.SalesAmount).
                                         Take(10).
                                         Select(Function(item) Bar(item.SalesPersonName, Money(item.SalesAmount), Percent(If(targetBenchmark <= 0D, 0D, item.SalesAmount / targetBenchmark * 100D)) & " of benchmark", If(targetBenchmark <= 0D, 0D, item.SalesAmount / targetBenchmark * 100D))).
                                         ToList()))
        ' Rows use the same top-ten ordering as the bars above, showing invoice count, sales and
        ' discount for each salesperson.
        pageRecord.Panels.Add(RowPanel("Salesperson Summary", "Revenue, invoice volume, and discount view by salesperson.",
                                     salesPeople.OrderByDescending(Function(item) item.SalesAmount).
                                         Take(10).
                                         Select(Function(item) Row(item.SalesPersonName, CountText(item.InvoiceCount) & " invoices", Money(item.SalesAmount), Money(item.DiscountAmount) & " discount")).
                                         ToList(), String.Empty))

    End Sub

    ''' <summary>
    ''' The query string is built by plain concatenation with the key, which every caller here
    ''' supplies as a lowercase hyphenated slug.
    ''' </summary>
    Private Function CreateLink(ByVal key As String, ByVal title As String, ByVal description As String) As AnalyticsDashboardLinkRecord

        Return New AnalyticsDashboardLinkRecord() With {
            .Key = key,
            .Title = title,
            .Description = description,
            .NavigateUrl = "~/Analytics/View.aspx?dashboard=" & key
        }

    End Function

    ''' <summary>
    ''' Returns the trimmed, lowercased key when it matches a listed link, and "branch-overview"
    ''' otherwise. Example: " Sales " becomes "sales", while Nothing, empty text or "unknown" become
    ''' "branch-overview". Because the result is lowercase, the Select Case in BuildDashboard can
    ''' compare exactly.
    ''' </summary>
    Private Function NormalizeDashboardKey(ByVal dashboardKey As String) As String

        Dim normalizedKey = If(dashboardKey, String.Empty).Trim().ToLowerInvariant()

        If GetDashboardLinks().Any(Function(item) String.Equals(item.Key, normalizedKey, StringComparison.OrdinalIgnoreCase)) Then
            Return normalizedKey
        End If

        Return "branch-overview"

    End Function

    ''' <summary>
    ''' Formats the stored range as two "dd MMM yyyy" dates joined by " to ". Invariant month names
    ''' keep the label the same whatever the server culture.
    ''' </summary>
    Private Function BuildPeriodLabel() As String

        Dim range = DateRange()
        Return range.Item1.ToString("dd MMM yyyy", CultureInfo.InvariantCulture) & " to " & range.Item2.ToString("dd MMM yyyy", CultureInfo.InvariantCulture)

    End Function

    ''' <summary>
    ''' Public so callers can show the same normalized dates the page uses. Times are dropped with
    ''' .Date. A missing end defaults to today and a missing start to the first day of the current
    ''' month.
    ''' </summary>
    Public Function NormalizeDateRange(ByVal fromDate As Date?, ByVal toDate As Date?) As Tuple(Of Date, Date)

        Dim endDate = If(toDate.HasValue, toDate.Value.Date, Date.Today)
        Dim startDate = If(fromDate.HasValue, fromDate.Value.Date, New Date(Date.Today.Year, Date.Today.Month, 1))

        ' A reversed range is swapped rather than rejected, giving the same window in order. The
        ' defaults can trigger the swap too: an end date before the current month's first day with
        ' no start given makes that month start the new end.
        If startDate > endDate Then
            Dim swapDate = startDate
            startDate = endDate
            endDate = swapDate
        End If

        Return Tuple.Create(startDate, endDate)

    End Function

    ''' <summary>
    ''' The combined multi-branch scope gets a fixed label. Otherwise the label is the first scoped
    ''' user's branch name. An empty scope returns Nothing, and id 0 with a single accessible branch
    ''' shows that branch's name, since Count is then 1.
    ''' </summary>
    Private Function BuildScopeLabel(ByVal scopedUsers As List(Of UserIdentity), ByVal selectedBranchId As Integer) As String

        If selectedBranchId = AllBranchesId AndAlso scopedUsers.Count > 1 Then
            Return "Comparing all accessible branches"
        End If

        Return scopedUsers.Select(Function(item) item.CurrentBranchName).FirstOrDefault()

    End Function

    ''' <summary>
    ''' Returns the user's accessible branches with Nothing entries removed and duplicate ids
    ''' collapsed to their first occurrence, in original order. Example: entries for 3, Nothing, 3
    ''' again and 7 give two branches, 3 and 7. A user whose list is Nothing or ends up empty gets
    ''' one synthesized entry for their current branch, so every non-Nothing user has at least one
    ''' branch.
    ''' </summary>
    Private Function GetAccessibleBranches(ByVal currentUser As UserIdentity) As List(Of BranchAccessRecord)

        ' A Nothing user gets an empty list, which the callers treat as having no branches.
        If currentUser Is Nothing Then
            Return New List(Of BranchAccessRecord)()
        End If

        Dim branches = If(currentUser.AccessibleBranches, New List(Of BranchAccessRecord)()).
            Where(Function(item) item IsNot Nothing).
            GroupBy(Function(item) item.BranchId).
            Select(Function(branchGroup) branchGroup.First()).
            ToList()

        If branches.Count = 0 Then
            ' The synthesized entry copies the user's enterprise, branch and role. The name falls
            ' back to "Current Branch" when the user's branch name is Nothing.
            branches.Add(New BranchAccessRecord() With {
                .EnterpriseId = currentUser.EnterpriseId,
                .BranchId = currentUser.BranchId,
                .BranchName = If(currentUser.CurrentBranchName, "Current Branch"),
                .RoleName = currentUser.RoleName
            })
        End If

        Return branches

    End Function

    ''' <summary>
    ''' Expands the selected branch id into the users the aggregations run as. Id 0 produces one
    ''' clone per accessible branch, each with BranchId and CurrentBranchName set to that branch.
    ''' Any other id produces a single clone, using the first accessible branch when the id is not
    ''' among them.
    ''' </summary>
    Private Function GetScopedUsers(ByVal currentUser As UserIdentity, ByVal selectedBranchId As Integer) As List(Of UserIdentity)

        Dim branches = GetAccessibleBranches(currentUser)

        If selectedBranchId = AllBranchesId Then
            ' Clone order follows the accessible-branch order, which fixes the order of per-branch
            ' service calls and of ties in the merged results.
            Return branches.Select(Function(item) CloneUser(currentUser, item.BranchId, item.BranchName)).ToList()
        End If

        ' Example: with branches 3 and 7, a selected id of 12 scopes to branch 3, the first in
        ' list order.
        Dim selectedBranch = branches.FirstOrDefault(Function(item) item.BranchId = selectedBranchId)
        If selectedBranch Is Nothing AndAlso branches.Count > 0 Then
            selectedBranch = branches(0)
        End If

        ' The Nothing checks fall back to the user's own branch fields for the case where no
        ' branch was found.
        Return New List(Of UserIdentity) From {
            CloneUser(currentUser,
                      If(selectedBranch Is Nothing, currentUser.BranchId, selectedBranch.BranchId),
                      If(selectedBranch Is Nothing, currentUser.CurrentBranchName, selectedBranch.BranchName))
        }

    End Function

    ''' <summary>
    ''' Produces a new identity that carries the caller's user, role and session fields but a given
    ''' branch, so each service call sees one branch. Roles and permission keys go into freshly
    ''' built lists with new role records, so changing a clone's lists does not alter the original
    ''' user's lists.
    ''' </summary>
    Private Function CloneUser(ByVal currentUser As UserIdentity, ByVal branchId As Integer, ByVal branchName As String) As UserIdentity

        Dim clonedUser As New UserIdentity() With {
            .UserId = currentUser.UserId,
            .UserName = currentUser.UserName,
            .DisplayName = currentUser.DisplayName,
            .RoleName = currentUser.RoleName,
            .EnterpriseId = currentUser.EnterpriseId,
            .BranchId = branchId,
            .AccountId = currentUser.AccountId,
            .RequiresOtp = currentUser.RequiresOtp,
            .LegacyCategoryId = currentUser.LegacyCategoryId,
            .StatusId = currentUser.StatusId,
            .MaxSalesDiscountPercent = currentUser.MaxSalesDiscountPercent,
            .AllowBonusItems = currentUser.AllowBonusItems,
            .CurrentBranchName = branchName,
            .SessionToken = currentUser.SessionToken
        }

        ' A Nothing role list on the source becomes an empty list on the clone rather than
        ' Nothing.
        clonedUser.Roles = If(currentUser.Roles, New List(Of AppRoleRecord)()).
            Select(Function(item) New AppRoleRecord() With {
                .RoleId = item.RoleId,
                .RoleName = item.RoleName,
                .IsActive = item.IsActive
            }).
            ToList()
        clonedUser.PermissionKeys = If(currentUser.PermissionKeys, New List(Of String)()).ToList()
        ' The branch list is rebuilt from the original user, so a clone keeps the user's full set
        ' of accessible branches, not just its own.
        clonedUser.AccessibleBranches = GetAccessibleBranches(currentUser)

        Return clonedUser

    End Function

    ''' <summary>
    ''' Reads the range stored by BuildDashboard. If either end is missing, it uses the first of the
    ''' current month through today, matching NormalizeDateRange's defaults.
    ''' </summary>
    Private Function DateRange() As Tuple(Of Date, Date)

        If _selectedFromDate.HasValue AndAlso _selectedToDate.HasValue Then
            Return Tuple.Create(_selectedFromDate.Value, _selectedToDate.Value)
        End If

        Dim currentDate = Date.Today
        Return Tuple.Create(New Date(currentDate.Year, currentDate.Month, 1), currentDate)

    End Function

    ''' <summary>
    ''' Builds one sales and returns bar pair per calendar day. A zero-filled entry is created for
    ''' every day in the range first, so days without activity still show. Each scoped user's daily
    ''' trend is then added in, and widths are relative to the single largest sales or return amount
    ''' on any day.
    ''' </summary>
    Private Function BuildTrendBars(ByVal scopedUsers As IEnumerable(Of UserIdentity)) As List(Of AnalyticsTrendBarRecord)

        Dim range = DateRange()
        ' The span is inclusive: the 1st to the 10th of a month gives (10 - 1) + 1 = 10 entries.
        ' Both ends are date-only after normalization.
        Dim days = Enumerable.Range(0, (range.Item2 - range.Item1).Days + 1).
            Select(Function(offset) range.Item1.AddDays(offset)).
            ToList()
        Dim trendByDate = days.ToDictionary(Function(item) item.Date,
                                            Function(item) New DashboardTrendRecord() With {
                                                .TrendDate = item.Date,
                                                .Label = item.ToString("dd MMM", CultureInfo.InvariantCulture),
                                                .SalesAmount = 0D,
                                                .ReturnAmount = 0D
                                            })

        For Each userItem In scopedUsers
            ' The dashboard service is queried once per branch for the same window.
            For Each trendItem In _dashboardService.GetSalesReturnTrend(userItem, range.Item1, range.Item2)
                ' A service row dated outside the pre-filled days still gets its own entry instead
                ' of failing the dictionary lookup.
                If Not trendByDate.ContainsKey(trendItem.TrendDate.Date) Then
                    trendByDate(trendItem.TrendDate.Date) = New DashboardTrendRecord() With {
                        .TrendDate = trendItem.TrendDate.Date,
                        .Label = trendItem.TrendDate.ToString("dd MMM", CultureInfo.InvariantCulture)
                    }
                End If

                ' Amounts are summed across branches by date, so with two branches in scope each
                ' day combines both.
                trendByDate(trendItem.TrendDate.Date).SalesAmount += trendItem.SalesAmount
                trendByDate(trendItem.TrendDate.Date).ReturnAmount += trendItem.ReturnAmount
            Next
        Next

        ' Dictionary order is not relied on; entries are sorted by date before bars are built.
        Dim orderedTrend = trendByDate.Values.OrderBy(Function(item) item.TrendDate).ToList()
        ' The width reference is the larger of sales and returns across all days, so both bar
        ' types share one scale. DefaultIfEmpty keeps Max from throwing when the sequence is
        ' empty.
        Dim maxValue = orderedTrend.Select(Function(item) Math.Max(item.SalesAmount, item.ReturnAmount)).DefaultIfEmpty(0D).Max()

        ' Example: a day with sales of 500 and returns of 50, against a maximum of 2,000, gets
        ' widths of 25 and 2.5.
        Return orderedTrend.
            Select(Function(item) New AnalyticsTrendBarRecord() With {
                .Label = item.Label,
                .SalesValue = Money(item.SalesAmount),
                .ReturnValue = Money(item.ReturnAmount),
                .SalesWidthPercent = If(maxValue <= 0D, 0D, Math.Round(item.SalesAmount / maxValue * 100D, 2, MidpointRounding.AwayFromZero)),
                .ReturnWidthPercent = If(maxValue <= 0D, 0D, Math.Round(item.ReturnAmount / maxValue * 100D, 2, MidpointRounding.AwayFromZero))
            }).
            ToList()

    End Function

    ''' <summary>
    ''' Adds each branch's sales snapshot into one record field by field, skipping any snapshot that
    ''' comes back Nothing.
    ''' </summary>
    Private Function AggregateSalesSummary(ByVal scopedUsers As IEnumerable(Of UserIdentity)) As SalesSummarySnapshotRecord

        Dim range = DateRange()
        Dim summary As New SalesSummarySnapshotRecord()

        For Each userItem In scopedUsers
            ' The three Nothing arguments are passed unchanged for every branch, so every branch
            ' is asked for the same unfiltered snapshot over the stored range.
            Dim snapshot = _reportingService.GetSalesSummarySnapshot(userItem, range.Item1, range.Item2, Nothing, Nothing, Nothing)
            If snapshot IsNot Nothing Then
                summary.InvoiceCount += snapshot.InvoiceCount
                summary.TotalSalesAmount += snapshot.TotalSalesAmount
                summary.GrossSalesAmount += snapshot.GrossSalesAmount
                summary.DiscountAmount += snapshot.DiscountAmount
                summary.NetSalesAmount += snapshot.NetSalesAmount
                summary.TaxAmount += snapshot.TaxAmount
            End If
        Next

        Return summary

    End Function

    ''' <summary>
    ''' Same pattern for profit and loss: each branch's report is summed per field and Nothing
    ''' reports are skipped. An empty scope returns a record with every summed field at its default.
    ''' </summary>
    Private Function AggregateProfitLoss(ByVal scopedUsers As IEnumerable(Of UserIdentity)) As ProfitLossReportRecord

        Dim range = DateRange()
        Dim summary As New ProfitLossReportRecord()

        For Each userItem In scopedUsers
            Dim report = _reportingService.GetProfitLossReport(userItem, range.Item1, range.Item2, Nothing)
            If report IsNot Nothing Then
                summary.SalesAmount += report.SalesAmount
                summary.SalesReturnAmount += report.SalesReturnAmount
                summary.NetSalesAmount += report.NetSalesAmount
                summary.CostOfGoodsSold += report.CostOfGoodsSold
                summary.GrossProfitAmount += report.GrossProfitAmount
                summary.ExpenseAmount += report.ExpenseAmount
                summary.NetProfitAmount += report.NetProfitAmount
            End If
        Next

        Return summary

    End Function

    ''' <summary>
    ''' Merges per-branch monthly trend points by period label, summing invoices and net sales and
    ''' keeping the earliest period start, then orders by that start. Because grouping is on the
    ''' label, two branches' points join only when the service gives them identical labels.
    ''' </summary>
    Private Function AggregateSalesTrend(ByVal scopedUsers As IEnumerable(Of UserIdentity)) As List(Of SalesTrendPointRecord)

        Dim range = DateRange()

        Return scopedUsers.
            SelectMany(Function(userItem) _reportingService.GetSalesSummaryTrend(userItem, range.Item1, range.Item2, Nothing, Nothing, Nothing, "month")).
            GroupBy(Function(item) item.PeriodLabel).
            Select(Function(trendGroup) New SalesTrendPointRecord() With {
                .PeriodLabel = trendGroup.Key,
                .PeriodStart = trendGroup.Min(Function(item) item.PeriodStart),
                .InvoiceCount = trendGroup.Sum(Function(item) item.InvoiceCount),
                .NetSalesAmount = trendGroup.Sum(Function(item) item.NetSalesAmount)
            }).
            OrderBy(Function(item) item.PeriodStart).
            ToList()

    End Function

    ''' <summary>
    ''' Merges each branch's revenue-ranked product list by product id. Name, barcode and group come
    ''' from the first branch's row, quantities and amounts are summed, and the eight products with
    ''' the highest combined revenue are kept.
    ''' </summary>
    Private Function AggregateTopProducts(ByVal scopedUsers As IEnumerable(Of UserIdentity)) As List(Of TopSellingProductReportRecord)

        Dim range = DateRange()

        Return scopedUsers.
            SelectMany(Function(userItem) _reportingService.GetTopSellingProducts(userItem, range.Item1, range.Item2, Nothing, Nothing, "revenue")).
            GroupBy(Function(item) item.ProductId).
            Select(Function(productGroup)
                       Dim firstItem = productGroup.First()
                       Return New TopSellingProductReportRecord() With {
                           .ProductId = productGroup.Key,
                           .ProductName = firstItem.ProductName,
                           .Barcode = firstItem.Barcode,
                           .GroupName = firstItem.GroupName,
                           .QuantitySold = productGroup.Sum(Function(item) item.QuantitySold),
                           .RevenueAmount = productGroup.Sum(Function(item) item.RevenueAmount),
                           .ProfitAmount = productGroup.Sum(Function(item) item.ProfitAmount)
                       }
                   End Function).
            OrderByDescending(Function(item) item.RevenueAmount).
            Take(8).
            ToList()

    End Function

    ''' <summary>
    ''' Sums per-branch customer snapshots field by field, skipping any snapshot that comes back
    ''' Nothing.
    ''' </summary>
    Private Function AggregateCustomerSnapshot(ByVal scopedUsers As IEnumerable(Of UserIdentity)) As CustomerAnalyticsSnapshotRecord

        Dim range = DateRange()
        Dim summary As New CustomerAnalyticsSnapshotRecord()

        For Each userItem In scopedUsers
            Dim snapshot = _reportingService.GetCustomerAnalyticsSnapshot(userItem, range.Item1, range.Item2, Nothing, Nothing)
            If snapshot IsNot Nothing Then
                summary.UniqueCustomerCount += snapshot.UniqueCustomerCount
                summary.NewCustomerCount += snapshot.NewCustomerCount
                summary.RepeatCustomerCount += snapshot.RepeatCustomerCount
                summary.TotalSalesAmount += snapshot.TotalSalesAmount
                summary.InvoiceCount += snapshot.InvoiceCount
            End If
        Next

        Return summary

    End Function

    ''' <summary>
    ''' Merges per-branch customer lists by customer id, summing invoices and spending and taking
    ''' the name and mobile number from the first row. It then keeps the eight highest spenders.
    ''' </summary>
    Private Function AggregateCustomerList(ByVal scopedUsers As IEnumerable(Of UserIdentity)) As List(Of CustomerAnalyticsCustomerRecord)

        Dim range = DateRange()

        Return scopedUsers.
            SelectMany(Function(userItem) _reportingService.GetCustomerAnalyticsCustomers(userItem, range.Item1, range.Item2, Nothing, Nothing, True)).
            GroupBy(Function(item) item.CustomerId).
            Select(Function(customerGroup)
                       Dim firstItem = customerGroup.First()
                       Return New CustomerAnalyticsCustomerRecord() With {
                           .CustomerId = customerGroup.Key,
                           .CustomerName = firstItem.CustomerName,
                           .MobileNo = firstItem.MobileNo,
                           .InvoiceCount = customerGroup.Sum(Function(item) item.InvoiceCount),
                           .TotalSpending = customerGroup.Sum(Function(item) item.TotalSpending)
                       }
                   End Function).
            OrderByDescending(Function(item) item.TotalSpending).
            Take(8).
            ToList()

    End Function

    ''' <summary>
    ''' Merges per-branch inventory analysis rows by product id. Descriptive fields and sale price
    ''' come from the first branch's row, and every quantity and value is summed, so a product's
    ''' closing quantity is the total held across the branches in scope. Unlike most list
    ''' aggregations, it is neither sorted nor trimmed, because each caller sorts and takes its own
    ''' top items.
    ''' </summary>
    Private Function AggregateInventoryAnalysis(ByVal scopedUsers As IEnumerable(Of UserIdentity)) As List(Of InventorySalesAnalysisReportRecord)

        Dim range = DateRange()

        Return scopedUsers.
            SelectMany(Function(userItem) _reportingService.GetInventorySalesAnalysisReport(userItem, range.Item1, range.Item2, Nothing, Nothing)).
            GroupBy(Function(item) item.ProductId).
            Select(Function(productGroup)
                       Dim firstItem = productGroup.First()
                       Return New InventorySalesAnalysisReportRecord() With {
                           .ProductId = productGroup.Key,
                           .ProductName = firstItem.ProductName,
                           .Barcode = firstItem.Barcode,
                           .UnitOfMeasure = firstItem.UnitOfMeasure,
                           .SalePrice = firstItem.SalePrice,
                           .OpeningQty = productGroup.Sum(Function(item) item.OpeningQty),
                           .PurchaseQty = productGroup.Sum(Function(item) item.PurchaseQty),
                           .PurchaseReturnQty = productGroup.Sum(Function(item) item.PurchaseReturnQty),
                           .GoodsAvailableQty = productGroup.Sum(Function(item) item.GoodsAvailableQty),
                           .SaleQty = productGroup.Sum(Function(item) item.SaleQty),
                           .SaleReturnQty = productGroup.Sum(Function(item) item.SaleReturnQty),
                           .NetSaleQty = productGroup.Sum(Function(item) item.NetSaleQty),
                           .BonusQty = productGroup.Sum(Function(item) item.BonusQty),
                           .NetSaleValue = productGroup.Sum(Function(item) item.NetSaleValue),
                           .TodaySaleValue = productGroup.Sum(Function(item) item.TodaySaleValue),
                           .ClosingQty = productGroup.Sum(Function(item) item.ClosingQty),
                           .ClosingQtyCostValue = productGroup.Sum(Function(item) item.ClosingQtyCostValue),
                           .ClosingQtySaleValue = productGroup.Sum(Function(item) item.ClosingQtySaleValue)
                       }
                   End Function).
            ToList()

    End Function

    ''' <summary>
    ''' Sums loyalty activity from each branch field by field, skipping any summary that comes back
    ''' Nothing.
    ''' </summary>
    Private Function AggregateLoyaltySummary(ByVal scopedUsers As IEnumerable(Of UserIdentity)) As LoyaltyActivitySummaryRecord

        Dim range = DateRange()
        Dim summary As New LoyaltyActivitySummaryRecord()

        For Each userItem In scopedUsers
            Dim activity = _loyaltyService.GetActivitySummary(userItem, range.Item1, range.Item2)
            If activity IsNot Nothing Then
                summary.TotalCustomersWithPoints += activity.TotalCustomersWithPoints
                summary.TotalPointsEarned += activity.TotalPointsEarned
                summary.TotalPointsRedeemed += activity.TotalPointsRedeemed
                summary.TotalPointsExpired += activity.TotalPointsExpired
                summary.OutstandingLiabilityAmount += activity.OutstandingLiabilityAmount
            End If
        Next

        Return summary

    End Function

    ''' <summary>
    ''' Merges balances by loyalty account id, summing available points and lifetime sales and
    ''' taking name and tier from the first row. It then keeps the ten largest balances. No date
    ''' range is passed to the service, so balances are not tied to the selected period.
    ''' </summary>
    Private Function AggregateLoyaltyBalances(ByVal scopedUsers As IEnumerable(Of UserIdentity)) As List(Of LoyaltyBalanceRecord)

        Return scopedUsers.
            SelectMany(Function(userItem) _loyaltyService.GetBalances(userItem, Nothing)).
            GroupBy(Function(item) item.AccountId).
            Select(Function(accountGroup)
                       Dim firstItem = accountGroup.First()
                       Return New LoyaltyBalanceRecord() With {
                           .AccountId = accountGroup.Key,
                           .CustomerName = firstItem.CustomerName,
                           .TierName = firstItem.TierName,
                           .AvailablePoints = accountGroup.Sum(Function(item) item.AvailablePoints),
                           .LifetimeSales = accountGroup.Sum(Function(item) item.LifetimeSales)
                       }
                   End Function).
            OrderByDescending(Function(item) item.AvailablePoints).
            Take(10).
            ToList()

    End Function

    ''' <summary>
    ''' Concatenates every branch's ledger entries for the range without merging them. It orders
    ''' them newest first by date and then by time, and keeps ten.
    ''' </summary>
    Private Function AggregateLoyaltyLedger(ByVal scopedUsers As IEnumerable(Of UserIdentity)) As List(Of LoyaltyLedgerRecord)

        Dim range = DateRange()

        Return scopedUsers.
            SelectMany(Function(userItem) _loyaltyService.GetLedger(userItem, range.Item1, range.Item2, Nothing, Nothing)).
            OrderByDescending(Function(item) item.EntryDate).
            ThenByDescending(Function(item) item.EntryTime).
            Take(10).
            ToList()

    End Function

    ''' <summary>
    ''' Merges hourly figures across branches by hour number. The label comes from the first row of
    ''' each hour, and the results are ordered by hour.
    ''' </summary>
    Private Function AggregateHourlySales(ByVal scopedUsers As IEnumerable(Of UserIdentity)) As List(Of HourlySalesReportRecord)

        Dim range = DateRange()

        Return scopedUsers.
            SelectMany(Function(userItem) _reportingService.GetHourlySalesReport(userItem, range.Item1, range.Item2, Nothing)).
            GroupBy(Function(item) item.HourNumber).
            Select(Function(hourGroup)
                       Dim firstItem = hourGroup.First()
                       Return New HourlySalesReportRecord() With {
                           .HourLabel = firstItem.HourLabel,
                           .HourNumber = hourGroup.Key,
                           .TransactionCount = hourGroup.Sum(Function(item) item.TransactionCount),
                           .SalesAmount = hourGroup.Sum(Function(item) item.SalesAmount)
                       }
                   End Function).
            OrderBy(Function(item) item.HourNumber).
            ToList()

    End Function

    ''' <summary>
    ''' Merges staff performance by login id. Counts and amounts are summed, and the average bill is
    ''' recomputed from the summed totals rather than by averaging per-branch averages. Example: 4
    ''' invoices worth 400 in one branch and 6 worth 800 in another give 1,200 / 10 = 120. No
    ''' invoices gives 0.
    ''' </summary>
    Private Function AggregateStaff(ByVal scopedUsers As IEnumerable(Of UserIdentity)) As List(Of StaffPerformanceRecord)

        Dim range = DateRange()

        Return scopedUsers.
            SelectMany(Function(userItem) _reportingService.GetStaffPerformance(userItem, range.Item1, range.Item2, Nothing)).
            GroupBy(Function(item) item.LoginId).
            Select(Function(staffGroup)
                       Dim firstItem = staffGroup.First()
                       Return New StaffPerformanceRecord() With {
                           .LoginId = staffGroup.Key,
                           .LoginName = firstItem.LoginName,
                           .InvoiceCount = staffGroup.Sum(Function(item) item.InvoiceCount),
                           .SalesAmount = staffGroup.Sum(Function(item) item.SalesAmount),
                           .ReturnAmount = staffGroup.Sum(Function(item) item.ReturnAmount),
                           .DiscountAmount = staffGroup.Sum(Function(item) item.DiscountAmount),
                           .AverageBillAmount = If(staffGroup.Sum(Function(item) item.InvoiceCount) <= 0,
                                                   0D,
                                                   staffGroup.Sum(Function(item) item.SalesAmount) / CDec(staffGroup.Sum(Function(item) item.InvoiceCount)))
                       }
                   End Function).
            ToList()

    End Function

    ''' <summary>
    ''' Same merge for salespeople, keyed by salesperson id. The average bill is recomputed as
    ''' summed sales over summed invoices, and is 0 when there are none.
    ''' </summary>
    Private Function AggregateSalesPeople(ByVal scopedUsers As IEnumerable(Of UserIdentity)) As List(Of SalesPersonPerformanceRecord)

        Dim range = DateRange()

        Return scopedUsers.
            SelectMany(Function(userItem) _reportingService.GetSalesPersonPerformance(userItem, range.Item1, range.Item2, Nothing)).
            GroupBy(Function(item) item.SalesPersonId).
            Select(Function(salesPersonGroup)
                       Dim firstItem = salesPersonGroup.First()
                       Return New SalesPersonPerformanceRecord() With {
                           .SalesPersonId = salesPersonGroup.Key,
                           .SalesPersonName = firstItem.SalesPersonName,
                           .InvoiceCount = salesPersonGroup.Sum(Function(item) item.InvoiceCount),
                           .SalesAmount = salesPersonGroup.Sum(Function(item) item.SalesAmount),
                           .DiscountAmount = salesPersonGroup.Sum(Function(item) item.DiscountAmount),
                           .AverageBillAmount = If(salesPersonGroup.Sum(Function(item) item.InvoiceCount) <= 0,
                                                   0D,
                                                   salesPersonGroup.Sum(Function(item) item.SalesAmount) / CDec(salesPersonGroup.Sum(Function(item) item.InvoiceCount)))
                       }
                   End Function).
            ToList()

    End Function

    ''' <summary>
    ''' Merges slow-stock rows by product id. Quantities and stock value are summed, days since last
    ''' sale takes the largest value across branches, and status and descriptive fields come from
    ''' the first branch's row. The status can therefore come from a different branch than the one
    ''' that supplied the maximum days.
    ''' </summary>
    Private Function AggregateSlowStock(ByVal scopedUsers As IEnumerable(Of UserIdentity)) As List(Of SlowMovingStockReportRecord)

        Dim range = DateRange()

        Return scopedUsers.
            SelectMany(Function(userItem) _reportingService.GetSlowMovingStock(userItem, range.Item1, range.Item2, Nothing, Nothing, 1D, False)).
            GroupBy(Function(item) item.ProductId).
            Select(Function(productGroup)
                       Dim firstItem = productGroup.First()
                       Return New SlowMovingStockReportRecord() With {
                           .ProductId = productGroup.Key,
                           .ProductName = firstItem.ProductName,
                           .Barcode = firstItem.Barcode,
                           .UnitOfMeasure = firstItem.UnitOfMeasure,
                           .GroupName = firstItem.GroupName,
                           .OnHandQty = productGroup.Sum(Function(item) item.OnHandQty),
                           .SoldQty = productGroup.Sum(Function(item) item.SoldQty),
                           .PurchaseQty = productGroup.Sum(Function(item) item.PurchaseQty),
                           .DaysSinceLastSale = productGroup.Max(Function(item) item.DaysSinceLastSale),
                           .StockValue = productGroup.Sum(Function(item) item.StockValue),
                           .StockStatus = firstItem.StockStatus
                       }
                   End Function).
            ToList()

    End Function

    ''' <summary>
    ''' Builds one card per scoped user, that is per branch, querying both the sales snapshot and
    ''' the profit report for each. A branch whose snapshot is Nothing gets no card, while a missing
    ''' profit report only shows 0.00 profit. Cards hold formatted text, and BuildBranchWise later
    ''' reads numbers back out of that text.
    ''' </summary>
    Private Function BuildBranchCards(ByVal scopedUsers As IEnumerable(Of UserIdentity)) As List(Of AnalyticsBranchCardRecord)

        Dim range = DateRange()
        Dim branchCards As New List(Of AnalyticsBranchCardRecord)()

        For Each userItem In scopedUsers
            Dim salesSummary = _reportingService.GetSalesSummarySnapshot(userItem, range.Item1, range.Item2, Nothing, Nothing, Nothing)
            Dim profitLoss = _reportingService.GetProfitLossReport(userItem, range.Item1, range.Item2, Nothing)

            If salesSummary IsNot Nothing Then
                ' The name falls back to "Branch " plus the id, for example "Branch 7", when the
                ' branch name is Nothing.
                branchCards.Add(New AnalyticsBranchCardRecord() With {
                    .BranchName = If(userItem.CurrentBranchName, "Branch " & userItem.BranchId.ToString(CultureInfo.InvariantCulture)),
                    .PrimaryValue = Money(salesSummary.NetSalesAmount),
                    .SecondaryValue = CountText(salesSummary.InvoiceCount) & " invoices",
                    .TertiaryValue = Money(If(profitLoss IsNot Nothing, profitLoss.NetProfitAmount, 0D)),
                    .Note = "Average sale " & Money(salesSummary.AverageBillAmount)
                })
            End If
        Next

        ' Ordering parses the formatted net sales back into numbers, so "10,000.00" sorts above
        ' "9,000.00" rather than being compared as text.
        Return branchCards.OrderByDescending(Function(item) ParseNumber(item.PrimaryValue)).ToList()

    End Function

    ''' <summary>
    ''' Per-product turnover is net sold quantity over the mean of opening and closing quantity,
    ''' rounded to two decimals. Example: opening 10, closing 30 and net sold 50 give 50 / 20 = 2.5.
    ''' A zero or negative average returns 0.
    ''' </summary>
    Private Function ItemTurnover(ByVal item As InventorySalesAnalysisReportRecord) As Decimal

        Dim averageInventory = (item.OpeningQty + item.ClosingQty) / 2D

        If averageInventory <= 0D Then
            Return 0D
        End If

        Return Math.Round(item.NetSaleQty / averageInventory, 2, MidpointRounding.AwayFromZero)

    End Function

    Private Function Metric(ByVal label As String, ByVal value As String, ByVal note As String, ByVal accentClass As String) As AnalyticsMetricCardRecord

        Return New AnalyticsMetricCardRecord() With {
            .Label = label,
            .Value = value,
            .Note = note,
            .AccentClass = accentClass
        }

    End Function

    ''' <summary>
    ''' The raw number is stored in WidthPercent only temporarily. BarPanel replaces it with a width
    ''' from 0 to 100, so bars built here must pass through BarPanel before display.
    ''' </summary>
    Private Function Bar(ByVal label As String, ByVal value As String, ByVal note As String, ByVal rawValue As Decimal) As AnalyticsBarRecord

        Return New AnalyticsBarRecord() With {
            .Label = label,
            .Value = value,
            .Note = note,
            .WidthPercent = rawValue
        }

    End Function

    Private Function Row(ByVal primaryText As String, ByVal secondaryText As String, ByVal valueText As String, ByVal noteText As String) As AnalyticsRowRecord

        Return New AnalyticsRowRecord() With {
            .PrimaryText = primaryText,
            .SecondaryText = secondaryText,
            .ValueText = valueText,
            .NoteText = noteText
        }

    End Function

    ''' <summary>
    ''' Rescales the bars in place before wrapping them, so the list passed in is itself changed.
    ''' </summary>
    Private Function BarPanel(ByVal title As String, ByVal subtitle As String, ByVal bars As List(Of AnalyticsBarRecord)) As AnalyticsPanelRecord

        NormalizeBars(bars)

        Return New AnalyticsPanelRecord() With {
            .Title = title,
            .Subtitle = subtitle,
            .Bars = bars
        }

    End Function

    ''' <summary>
    ''' Row panels get no width normalization; the note text is shown as given, and an empty string
    ''' means no note.
    ''' </summary>
    Private Function RowPanel(ByVal title As String, ByVal subtitle As String, ByVal rows As List(Of AnalyticsRowRecord), ByVal note As String) As AnalyticsPanelRecord

        Return New AnalyticsPanelRecord() With {
            .Title = title,
            .Subtitle = subtitle,
            .Rows = rows,
            .Note = note
        }

    End Function

    ''' <summary>
    ''' Rescales each bar's WidthPercent to a share of the largest value, clamping negatives to 0
    ''' and rounding to two decimals. Example: raw values 50, 200 and -30 become 25, 100 and 0. An
    ''' empty or Nothing list is left untouched, and if no value is above zero every width becomes
    ''' 0.
    ''' </summary>
    Private Sub NormalizeBars(ByVal bars As List(Of AnalyticsBarRecord))

        If bars Is Nothing OrElse bars.Count = 0 Then
            Return
        End If

        Dim maxValue = bars.Max(Function(item) Math.Max(item.WidthPercent, 0D))

        For Each barItem In bars
            barItem.WidthPercent = If(maxValue <= 0D, 0D, Math.Round(Math.Max(barItem.WidthPercent, 0D) / maxValue * 100D, 2, MidpointRounding.AwayFromZero))
        Next

    End Sub

    ''' <summary>
    ''' Formats with two decimals and invariant comma grouping, so 1234.5 becomes "1,234.50".
    ''' ParseNumber depends on this format when reading values back.
    ''' </summary>
    Private Function Money(ByVal value As Decimal) As String

        Return value.ToString("N2", CultureInfo.InvariantCulture)

    End Function

    ''' <summary>
    ''' Uses the same two-decimal invariant format as Money.
    ''' </summary>
    Private Function Qty(ByVal value As Decimal) As String

        Return value.ToString("N2", CultureInfo.InvariantCulture)

    End Function

    ''' <summary>
    ''' Rounds away from zero before formatting, so 12.345 becomes "12.35%".
    ''' </summary>
    Private Function Percent(ByVal value As Decimal) As String

        Return Math.Round(value, 2, MidpointRounding.AwayFromZero).ToString("N2", CultureInfo.InvariantCulture) & "%"

    End Function

    ''' <summary>
    ''' Accepts any numeric type by converting through Decimal, then formats with grouping and no
    ''' decimals, so 1234 becomes "1,234".
    ''' </summary>
    Private Function CountText(ByVal value As Object) As String

        Return Convert.ToDecimal(value, CultureInfo.InvariantCulture).ToString("N0", CultureInfo.InvariantCulture)

    End Function

    ''' <summary>
    ''' Reads a number back out of formatted text by keeping only digits, dots and minus signs, then
    ''' parsing with the invariant culture. Example: "1,234.56" gives 1234.56, and "12 invoices"
    ''' gives 12. Nothing, empty text, or leftover characters that do not form a number give 0.
    ''' </summary>
    Private Function ParseNumber(ByVal text As String) As Decimal

        Dim numericText = New String(If(text, String.Empty).
            Where(Function(character) Char.IsDigit(character) OrElse character = "."c OrElse character = "-"c).
            ToArray())
        Dim parsedValue As Decimal

        ' NumberStyles.Any with the invariant culture accepts the leading minus that the N2 format
        ' produces for negative amounts, so "-250.00" gives -250.
        If Decimal.TryParse(numericText, NumberStyles.Any, CultureInfo.InvariantCulture, parsedValue) Then
            Return parsedValue
        End If

        Return 0D

    End Function

End Class
