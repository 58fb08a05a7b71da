' Read-only reporting queries over the invoice, voucher, inventory and investment tables, scoped
' by the caller's EnterpriseId and, for branch data, by BranchId. Most public methods follow one
' pattern: start from a fixed SQL string, open a connection from DatabaseFactory, add optional
' filters, then map each row into a record object. The filters come from AppendDateFilters,
' AppendSalesHeaderFilters or ApplyInlineDateFilter, which change the SQL text and add the
' matching command parameters together. The two Append helpers only append to the end of the
' string, so they must run before any GROUP BY or ORDER BY is added. GetSalesForecast blends a
' per-month average of past sales with investment amounts spread over the coming months, and the
' two ledger methods pass their SQL to GetLedgerEntries, which carries a running balance forward
' from the account's opening balance. Every statement is a SELECT, and the class keeps no fields,
' so each call depends only on its arguments and the database.
Imports System
Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports System.Globalization

Public Class ReportingRepository

    ''' <summary>
    ''' Lists each calendar year that has at least one live type-4 invoice for the branch, newest
    ''' first. The ledger SQL below labels type 4 as 'Sales Invoice'. These are the years a caller
    ''' can pass as selectedYears in SPECIFIC mode. The list is empty when the branch has no such
    ''' invoices.
    ''' </summary>
    Public Function GetSalesForecastAvailableYears(ByVal currentUser As UserIdentity) As List(Of Integer)
        Dim years As New List(Of Integer)()
        Using sqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT DISTINCT YEAR(i.[Date]) AS SalesYear FROM Invoice01 i WHERE i.EnterpriseId=@EnterpriseId AND i.BranchId=@BranchId AND i.InvoiceType=4 AND ISNULL(i.Deleted,0)=0 ORDER BY YEAR(i.[Date]) DESC", sqlConnection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                sqlConnection.Open()
                Using reader = command.ExecuteReader()
                    While reader.Read()
                        years.Add(Convert.ToInt32(reader("SalesYear"), CultureInfo.InvariantCulture))
                    End While
                End Using
            End Using
        End Using
        Return years
    End Function

    ''' <summary>
    ''' Always returns exactly twelve records, one for each month starting with the month after the
    ''' current one, whatever the inputs. forecastCriteria is trimmed and upper-cased first, so '
    ''' selected_customers ' still matches. A null or unrecognised criterion turns off both sources,
    ''' and every month then comes out as zero. includeHistoricalData only affects ALL_CUSTOMERS and
    ''' SELECTED_CUSTOMERS; the two BASED_ON_ trend criteria always use history and ignore it.
    ''' </summary>
    Public Function GetSalesForecast(ByVal currentUser As UserIdentity, ByVal forecastCriteria As String, ByVal customerIds As IEnumerable(Of Integer), ByVal includeHistoricalData As Boolean, ByVal yearSelectionMode As String, ByVal selectedYears As IEnumerable(Of Integer)) As List(Of SalesForecastReportRecord)
        Dim effectiveCriteria = If(forecastCriteria, String.Empty).Trim().ToUpperInvariant()
        ' Non-positive ids and duplicates are dropped, so an id list of 0, 7, 7 becomes just 7. A
        ' null list is treated as empty.
        Dim effectiveCustomerIds = If(customerIds, Enumerable.Empty(Of Integer)()).Where(Function(item) item > 0).Distinct().ToList()
        ' Years are deduplicated but not range-checked. GetHistoricalForecastAmounts uses them
        ' only when yearSelectionMode is SPECIFIC.
        Dim effectiveYears = If(selectedYears, Enumerable.Empty(Of Integer)()).Distinct().ToList()
        Dim considerCustomers = String.Equals(effectiveCriteria, "SELECTED_CUSTOMERS", StringComparison.OrdinalIgnoreCase)
        ' Among the recognised criteria, investment amounts feed every one except
        ' BASED_ON_SALES_TREND.
        Dim considerInvestment = effectiveCriteria = "ALL_CUSTOMERS" OrElse effectiveCriteria = "SELECTED_CUSTOMERS" OrElse effectiveCriteria = "BASED_ON_CUSTOMER_INVESTMENT" OrElse effectiveCriteria = "BASED_ON_INVESTMENT_AND_SALES_TREND"
        ' History always feeds the two trend criteria, and feeds the two customer criteria only
        ' when includeHistoricalData is True. BASED_ON_CUSTOMER_INVESTMENT is therefore
        ' investment-only.
        Dim considerHistorical = effectiveCriteria = "BASED_ON_SALES_TREND" OrElse effectiveCriteria = "BASED_ON_INVESTMENT_AND_SALES_TREND" OrElse ((effectiveCriteria = "ALL_CUSTOMERS" OrElse effectiveCriteria = "SELECTED_CUSTOMERS") AndAlso includeHistoricalData)

        ' Only SELECTED_CUSTOMERS narrows by customer; for every other criterion the id list is
        ' ignored. An empty list makes both helpers skip their IN clause, so SELECTED_CUSTOMERS
        ' with no valid ids covers all customers.
        Dim effectiveCustomerFilter As New List(Of Integer)()
        If considerCustomers Then
            effectiveCustomerFilter = effectiveCustomerIds
        End If

        ' Historical amounts are keyed by month number 1 to 12, each an average over the years
        ' included. Investment amounts are keyed by the first day of a month. A source that is off
        ' becomes an empty dictionary, so the lookups in the loop fall through to zero.
        Dim historicalForecast = If(considerHistorical, GetHistoricalForecastAmounts(currentUser, effectiveCustomerFilter, yearSelectionMode, effectiveYears), New Dictionary(Of Integer, Decimal)())
        Dim investmentForecast = If(considerInvestment, GetInvestmentForecastAmounts(currentUser, effectiveCustomerFilter), New Dictionary(Of Date, Decimal)())

        ' The window starts on the first day of next month, so the current, partial month is never
        ' forecast. In a March, for example, the twelve offsets 0 to 11 cover April through the
        ' following March. GetInvestmentForecastAmounts computes the same window on its own, so
        ' both places must keep the same rule.
        Dim currentMonth = New Date(Date.Today.Year, Date.Today.Month, 1)
        Dim startMonth = currentMonth.AddMonths(1)
        Dim results As New List(Of SalesForecastReportRecord)()

        For monthOffset = 0 To 11
            Dim targetMonth = startMonth.AddMonths(monthOffset)
            Dim historicalAmount As Decimal = 0
            Dim investmentAmount As Decimal = 0

            ' The lookup is by month number alone, so the same historical average applies to a
            ' month in any year.
            If historicalForecast.ContainsKey(targetMonth.Month) Then
                historicalAmount = historicalForecast(targetMonth.Month)
            End If

            ' targetMonth is always a first-of-month date, which matches the keys
            ' GetInvestmentForecastAmounts builds. A date with any other day would never be found.
            If investmentForecast.ContainsKey(targetMonth) Then
                investmentAmount = investmentForecast(targetMonth)
            End If

            Dim totalForecast As Decimal
            ' When both sources are on and both amounts are positive, the forecast is their mean:
            ' history 1,000 and investment 600 give 800. When either amount is zero or negative,
            ' the two are added instead, so history 0 and investment 600 give 600 rather than 300.
            If considerHistorical AndAlso considerInvestment Then
                If historicalAmount > 0 AndAlso investmentAmount > 0 Then
                    totalForecast = Math.Round((historicalAmount + investmentAmount) / 2D, 2, MidpointRounding.AwayFromZero)
                Else
                    totalForecast = Math.Round(historicalAmount + investmentAmount, 2, MidpointRounding.AwayFromZero)
                End If
            ElseIf considerHistorical Then
                ' With only one source on, the other amount stays at zero, and the record still
                ' carries both component columns.
                totalForecast = Math.Round(historicalAmount, 2, MidpointRounding.AwayFromZero)
            Else
                totalForecast = Math.Round(investmentAmount, 2, MidpointRounding.AwayFromZero)
            End If

            ' MonthLabel uses the invariant culture, so month abbreviations such as 'Apr' are
            ' English whatever the server locale. The two component columns are rounded on their
            ' own, separately from the blended ForecastSaleAmount.
            results.Add(New SalesForecastReportRecord() With {
                .ForecastMonth = targetMonth,
                .MonthLabel = targetMonth.ToString("MMM yyyy", CultureInfo.InvariantCulture),
                .ForecastSaleAmount = totalForecast,
                .HistoricalTrendAmount = Math.Round(historicalAmount, 2, MidpointRounding.AwayFromZero),
                .InvestmentForecastAmount = Math.Round(investmentAmount, 2, MidpointRounding.AwayFromZero)
            })
        Next

        Return results
    End Function

    Public Function GetSalesGstReport(ByVal currentUser As UserIdentity, ByVal fromDate As Date?, ByVal toDate As Date?, ByVal keyword As String) As List(Of GstTransactionReportRecord)
        ' Type 4 is the invoice type that the ledger SQL labels 'Sales Invoice'. All filtering and
        ' grouping happen in GetGstTransactionReport.
        Return GetGstTransactionReport(currentUser, 4, fromDate, toDate, keyword)
    End Function

    Public Function GetSalesReturnGstReport(ByVal currentUser As UserIdentity, ByVal fromDate As Date?, ByVal toDate As Date?, ByVal keyword As String) As List(Of GstTransactionReportRecord)
        ' Type 5 is the invoice type that the ledger SQL labels 'Sales Return'.
        Return GetGstTransactionReport(currentUser, 5, fromDate, toDate, keyword)
    End Function

    ''' <summary>
    ''' Builds one row per calendar day on which the branch has a live type 2, 4 or 5 invoice or an
    ''' expense voucher. Days with none of these do not appear at all. The UNION in the CTE removes
    ''' duplicate dates, so each day is listed once. Each amount is a correlated sum for that day,
    ''' and it is 0 when the day has none of that kind.
    ''' </summary>
    Public Function GetDailySummaryReport(ByVal currentUser As UserIdentity, ByVal fromDate As Date?, ByVal toDate As Date?, ByVal keyword As String) As List(Of DailySummaryReportRecord)
        ' A voucher counts as an expense in three cases: its DrAccountCategory text is 'Expenses';
        ' its debit account id matches a live Expenses row; or the text is blank and the debit
        ' Accounts row has Category 4. The same three-way test appears in the CTE, in the
        ' ExpenseAmount subquery and in GetProfitLossReport, so all copies must change together
        ' for dates and totals to agree. The trailing WHERE 1 = 1 lets every later filter begin
        ' with AND.
        Dim sql As String =
        "WITH SummaryDates AS (" &
        "SELECT CAST(i.[Date] AS date) AS SummaryDate " &
        "FROM Invoice01 i " &
        "WHERE i.EnterpriseId = @EnterpriseId AND i.BranchId = @BranchId AND ISNULL(i.Deleted, 0) = 0 AND i.InvoiceType IN (2,4,5) " &
        "UNION " &
        "SELECT CAST(v.[Date] AS date) AS SummaryDate " &
        "FROM Vouchers v " &
        "LEFT JOIN Accounts ea ON ea.EnterpriseId = v.EnterpriseId AND ea.BranchId = v.BranchId AND ea.Id = v.DrAccountId " &
        "WHERE v.EnterpriseId = @EnterpriseId AND v.BranchId = @BranchId AND ISNULL(v.Deleted, 0) = 0 " &
        "AND (ISNULL(v.DrAccountCategory, '') = 'Expenses' OR EXISTS (SELECT 1 FROM Expenses e WHERE e.EnterpriseId = v.EnterpriseId AND e.BranchId = v.BranchId AND e.Id = v.DrAccountId AND ISNULL(e.Deleted, 0) = 0) OR (ISNULL(v.DrAccountCategory, '') = '' AND ISNULL(ea.Category, 0) = 4)) " &
        ") " &
        "SELECT d.SummaryDate, " &
        "ISNULL((SELECT SUM(i.Total) FROM Invoice01 i WHERE i.EnterpriseId = @EnterpriseId AND i.BranchId = @BranchId AND i.InvoiceType = 2 AND ISNULL(i.Deleted, 0) = 0 AND CAST(i.[Date] AS date) = d.SummaryDate), 0) AS PurchaseAmount, " &
        "ISNULL((SELECT SUM(i.Total) FROM Invoice01 i WHERE i.EnterpriseId = @EnterpriseId AND i.BranchId = @BranchId AND i.InvoiceType = 4 AND ISNULL(i.Deleted, 0) = 0 AND CAST(i.[Date] AS date) = d.SummaryDate), 0) AS SalesAmount, " &
        "ISNULL((SELECT SUM(i.Total) FROM Invoice01 i WHERE i.EnterpriseId = @EnterpriseId AND i.BranchId = @BranchId AND i.InvoiceType = 5 AND ISNULL(i.Deleted, 0) = 0 AND CAST(i.[Date] AS date) = d.SummaryDate), 0) AS SalesReturnAmount, " &
        "ISNULL((SELECT SUM(v.Amount) FROM Vouchers v LEFT JOIN Accounts ea ON ea.EnterpriseId = v.EnterpriseId AND ea.BranchId = v.BranchId AND ea.Id = v.DrAccountId WHERE v.EnterpriseId = @EnterpriseId AND v.BranchId = @BranchId AND ISNULL(v.Deleted, 0) = 0 AND (ISNULL(v.DrAccountCategory, '') = 'Expenses' OR EXISTS (SELECT 1 FROM Expenses e WHERE e.EnterpriseId = v.EnterpriseId AND e.BranchId = v.BranchId AND e.Id = v.DrAccountId AND ISNULL(e.Deleted, 0) = 0) OR (ISNULL(v.DrAccountCategory, '') = '' AND ISNULL(ea.Category, 0) = 4)) AND CAST(v.[Date] AS date) = d.SummaryDate), 0) AS ExpenseAmount " &
        "FROM SummaryDates d WHERE 1 = 1"

        Dim items As New List(Of DailySummaryReportRecord)()
        Dim effectiveKeyword = If(keyword, String.Empty).Trim()

        Using sqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(String.Empty, sqlConnection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                ' This filter on d.SummaryDate drops whole days but leaves the per-day sums alone,
                ' since each sum is already tied to one date. SummaryDate has no time part, so the
                ' next-day exclusive bound includes all of toDate.
                AppendDateFilters(sql, command, fromDate, toDate, "d.SummaryDate")
                If effectiveKeyword.Length > 0 Then
                    ' Style 106 renders the date as day, abbreviated month and year. A keyword
                    ' such as a month abbreviation or a day number therefore matches the date's
                    ' text; amounts cannot be searched.
                    sql &= " AND CONVERT(nvarchar(30), d.SummaryDate, 106) LIKE @Search"
                    command.Parameters.AddWithValue("@Search", "%" & effectiveKeyword & "%")
                End If
                ' The ORDER BY must come after every filter, because the filters are appended to
                ' the end of the same string.
                sql &= " ORDER BY d.SummaryDate DESC"
                command.CommandText = sql

                sqlConnection.Open()
                Using reader = command.ExecuteReader()
                    While reader.Read()
                        items.Add(New DailySummaryReportRecord() With {
                            .SummaryDate = Convert.ToDateTime(reader("SummaryDate")),
                            .PurchaseAmount = Convert.ToDecimal(reader("PurchaseAmount")),
                            .SalesAmount = Convert.ToDecimal(reader("SalesAmount")),
                            .SalesReturnAmount = Convert.ToDecimal(reader("SalesReturnAmount")),
                            .ExpenseAmount = Convert.ToDecimal(reader("ExpenseAmount"))
                        })
                    End While
                End Using
            End Using
        End Using

        Return items
    End Function

    Public Function GetProfitLossReport(ByVal currentUser As UserIdentity, ByVal fromDate As Date?, ByVal toDate As Date?, ByVal keyword As String) As ProfitLossReportRecord
        Dim sql As String =
        "SELECT " &
        "ISNULL((SELECT SUM(i.Total) FROM Invoice01 i WHERE i.EnterpriseId = @EnterpriseId AND i.BranchId = @BranchId AND i.InvoiceType = 4 AND ISNULL(i.Deleted, 0) = 0 /**DATE_FILTER_SALES**/), 0) AS SalesAmount, " &
        "ISNULL((SELECT SUM(i.Total) FROM Invoice01 i WHERE i.EnterpriseId = @EnterpriseId AND i.BranchId = @BranchId AND i.InvoiceType = 5 AND ISNULL(i.Deleted, 0) = 0 /**DATE_FILTER_RETURNS**/), 0) AS SalesReturnAmount, " &
        "ISNULL((SELECT SUM(i.Cost) FROM Invoice01 i WHERE i.EnterpriseId = @EnterpriseId AND i.BranchId = @BranchId AND i.InvoiceType = 4 AND ISNULL(i.Deleted, 0) = 0 /**DATE_FILTER_COST**/), 0) AS CostOfGoodsSold, " &
        "ISNULL((SELECT SUM(v.Amount) FROM Vouchers v LEFT JOIN Accounts ea ON ea.EnterpriseId = v.EnterpriseId AND ea.BranchId = v.BranchId AND ea.Id = v.DrAccountId WHERE v.EnterpriseId = @EnterpriseId AND v.BranchId = @BranchId AND ISNULL(v.Deleted, 0) = 0 AND (ISNULL(v.DrAccountCategory, '') = 'Expenses' OR EXISTS (SELECT 1 FROM Expenses e WHERE e.EnterpriseId = v.EnterpriseId AND e.BranchId = v.BranchId AND e.Id = v.DrAccountId AND ISNULL(e.Deleted, 0) = 0) OR (ISNULL(v.DrAccountCategory, '') = '' AND ISNULL(ea.Category, 0) = 4)) /**DATE_FILTER_EXPENSE**/), 0) AS ExpenseAmount"

        Using sqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(String.Empty, sqlConnection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)

                ' Each subquery gets its own pair of date parameters through a distinct prefix,
                ' such as @SalesFromDate and @ReturnToDate. With no dates, every token becomes an
                ' empty string and all four sums cover all time.
                sql = ApplyInlineDateFilter(sql, command, fromDate, toDate, "/**DATE_FILTER_SALES**/", "i.[Date]", "Sales")
                sql = ApplyInlineDateFilter(sql, command, fromDate, toDate, "/**DATE_FILTER_RETURNS**/", "i.[Date]", "Return")
                sql = ApplyInlineDateFilter(sql, command, fromDate, toDate, "/**DATE_FILTER_COST**/", "i.[Date]", "Cost")
                sql = ApplyInlineDateFilter(sql, command, fromDate, toDate, "/**DATE_FILTER_EXPENSE**/", "v.[Date]", "Expense")

                command.CommandText = sql
                sqlConnection.Open()

                Using reader = command.ExecuteReader()
                    ' A SELECT of scalar subqueries without FROM returns one row, and ISNULL turns
                    ' empty sums into 0. This branch therefore returns an all-default record only
                    ' if no row can be read.
                    If Not reader.Read() Then
                        Return New ProfitLossReportRecord()
                    End If

                    Dim salesAmount = Convert.ToDecimal(reader("SalesAmount"))
                    Dim salesReturnAmount = Convert.ToDecimal(reader("SalesReturnAmount"))
                    ' Example: sales 10,000, returns 500 and cost of goods 6,000 give net sales
                    ' 9,500 and gross profit 3,500; expenses of 1,200 then leave a net profit of
                    ' 2,300. Cost of goods is the header Cost of type-4 invoices only, so returns
                    ' do not reduce it.
                    Dim netSalesAmount = salesAmount - salesReturnAmount
                    Dim costOfGoodsSold = Convert.ToDecimal(reader("CostOfGoodsSold"))
                    Dim grossProfitAmount = netSalesAmount - costOfGoodsSold
                    Dim expenseAmount = Convert.ToDecimal(reader("ExpenseAmount"))

                    Return New ProfitLossReportRecord() With {
                        .SalesAmount = salesAmount,
                        .SalesReturnAmount = salesReturnAmount,
                        .NetSalesAmount = netSalesAmount,
                        .CostOfGoodsSold = costOfGoodsSold,
                        .GrossProfitAmount = grossProfitAmount,
                        .ExpenseAmount = expenseAmount,
                        .NetProfitAmount = grossProfitAmount - expenseAmount
                    }
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Lists the branch's live type-4 invoices, newest first. Invoices on the same date fall back
    ''' to the higher serial number first.
    ''' </summary>
    Public Function GetSalesReport(ByVal currentUser As UserIdentity, ByVal fromDate As Date?, ByVal toDate As Date?, ByVal keyword As String) As List(Of SalesReportRecord)
        ' CustomerName prefers the name typed on the invoice, then the linked account's name, then
        ' 'Walk-in Customer'. Only NULL triggers each fallback, so an empty typed name stays
        ' empty. The Accounts and Logins joins are LEFT joins, so an invoice without an account or
        ' login is still listed.
        Dim sql As String = "SELECT i.Id, i.SerialId, i.[Date], ISNULL(i.CustomerName, ISNULL(a.Name, 'Walk-in Customer')) AS CustomerName, ISNULL(i.ManualInvoiceNo, '') AS ManualInvoiceNo, ISNULL(i.GrossAmountTotal, 0) AS GrossAmount, ISNULL(i.ProductWiseDiscountTotal, 0) AS DiscountAmount, ISNULL(i.Total, 0) AS TotalAmount, ISNULL(i.Payment, 0) AS PaymentAmount, ISNULL(i.Balance, 0) AS BalanceAmount, ISNULL(l.LoginName, '') AS LoginName FROM Invoice01 i LEFT JOIN Accounts a ON a.EnterpriseId = i.EnterpriseId AND a.BranchId = i.BranchId AND a.Id = i.AccountId LEFT JOIN Logins l ON l.EnterpriseId = i.EnterpriseId AND l.BranchId = i.BranchId AND l.LoginId = i.LoginId WHERE i.EnterpriseId = @EnterpriseId AND i.BranchId = @BranchId AND i.InvoiceType = 4 AND ISNULL(i.Deleted, 0) = 0"
        Dim items As New List(Of SalesReportRecord)()
        Dim effectiveKeyword = If(keyword, String.Empty).Trim()

        Using sqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(String.Empty, sqlConnection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                AppendDateFilters(sql, command, fromDate, toDate, "i.[Date]")
                If effectiveKeyword.Length > 0 Then
                    sql &= " AND (CAST(i.SerialId AS nvarchar(20)) LIKE @Search OR ISNULL(i.ManualInvoiceNo, '') LIKE @Search OR ISNULL(i.CustomerName, '') LIKE @Search OR ISNULL(a.Name, '') LIKE @Search OR ISNULL(l.LoginName, '') LIKE @Search)"
                    ' One @Search parameter serves all five LIKE tests. The keyword is only
                    ' wrapped in % signs, so any % or _ the user types keeps its LIKE meaning.
                    command.Parameters.AddWithValue("@Search", "%" & effectiveKeyword & "%")
                End If
                sql &= " ORDER BY i.[Date] DESC, i.SerialId DESC"
                command.CommandText = sql
                sqlConnection.Open()
                Using reader = command.ExecuteReader()
                    While reader.Read()
                        items.Add(New SalesReportRecord() With {
                            .InvoiceId = Convert.ToInt32(reader("Id")),
                            .SerialId = Convert.ToInt32(reader("SerialId")),
                            .InvoiceDate = Convert.ToDateTime(reader("Date")),
                            .CustomerName = Convert.ToString(reader("CustomerName")),
                            .ManualInvoiceNo = Convert.ToString(reader("ManualInvoiceNo")),
                            .GrossAmount = Convert.ToDecimal(reader("GrossAmount")),
                            .DiscountAmount = Convert.ToDecimal(reader("DiscountAmount")),
                            .TotalAmount = Convert.ToDecimal(reader("TotalAmount")),
                            .PaymentAmount = Convert.ToDecimal(reader("PaymentAmount")),
                            .BalanceAmount = Convert.ToDecimal(reader("BalanceAmount")),
                            .LoginName = Convert.ToString(reader("LoginName"))
                        })
                    End While
                End Using
            End Using
        End Using
        Return items
    End Function


    ''' <summary>
    ''' Lists expense vouchers in the branch. A voucher qualifies when its debit category text is
    ''' 'Expenses', when a joined Expenses row exists for its debit account, or when the text is
    ''' blank and the debit account is a live Category-4 account.
    ''' </summary>
    Public Function GetExpenseReport(ByVal currentUser As UserIdentity, ByVal fromDate As Date?, ByVal toDate As Date?, ByVal keyword As String) As List(Of ExpenseReportRecord)
        ' ExpenseName prefers the Expenses row's name and falls back to the Category-4 account's
        ' name. PaidFromName comes from the credit side. A CrAccountCategory of 'CashAccounts'
        ' takes the Category-8 account; 'BankAccounts' takes the BankAccounts row, else the plain
        ' account. When the text is blank, the joins decide: a matching Category-8 account comes
        ' first, then a BankAccounts row or an account of Category 9 or 10. Anything else yields
        ' ''.
        Dim sql As String =
            "SELECT v.Id, v.SerialId, v.[Date], ISNULL(ec.Name, '') AS ExpenseCategoryName, ISNULL(e.Name, ISNULL(expenseAccount.Name, '')) AS ExpenseName, " &
            "CASE " &
            " WHEN ISNULL(v.CrAccountCategory, '') = 'CashAccounts' OR (ISNULL(v.CrAccountCategory, '') = '' AND ISNULL(ca.Id, 0) > 0) THEN ISNULL(ca.Name, '') " &
            " WHEN ISNULL(v.CrAccountCategory, '') = 'BankAccounts' OR (ISNULL(v.CrAccountCategory, '') = '' AND (ISNULL(ba.Id, 0) > 0 OR ISNULL(sourceAccount.Category, 0) IN (9, 10))) THEN ISNULL(ba.Name, ISNULL(sourceAccount.Name, '')) " &
            " ELSE '' END AS PaidFromName, " &
            "ISNULL(v.Amount, 0) AS Amount, ISNULL(v.Remarks, '') AS Remarks, ISNULL(l.LoginName, '') AS CreatedBy " &
            "FROM Vouchers v " &
            "LEFT JOIN Expenses e ON e.EnterpriseId = v.EnterpriseId AND e.BranchId = v.BranchId AND e.Id = v.DrAccountId " &
            "LEFT JOIN ExpenseCategories ec ON ec.EnterpriseId = e.EnterpriseId AND ec.BranchId = e.BranchId AND ec.Id = e.ExpenseCategoryId " &
            "LEFT JOIN Accounts expenseAccount ON expenseAccount.EnterpriseId = v.EnterpriseId AND expenseAccount.BranchId = v.BranchId AND expenseAccount.Id = v.DrAccountId AND expenseAccount.Category = 4 AND ISNULL(expenseAccount.Deleted, 0) = 0 " &
            "LEFT JOIN Accounts ca ON ca.EnterpriseId = v.EnterpriseId AND ca.BranchId = v.BranchId AND ca.Id = v.CrAccountId AND ca.Category = 8 AND ISNULL(ca.Deleted, 0) = 0 " &
            "LEFT JOIN Accounts sourceAccount ON sourceAccount.EnterpriseId = v.EnterpriseId AND sourceAccount.BranchId = v.BranchId AND sourceAccount.Id = v.CrAccountId AND ISNULL(sourceAccount.Deleted, 0) = 0 " &
            "LEFT JOIN BankAccounts ba ON ba.EnterpriseId = v.EnterpriseId AND ba.BranchId = v.BranchId AND ba.Id = v.CrAccountId " &
            "LEFT JOIN Logins l ON l.EnterpriseId = v.EnterpriseId AND l.BranchId = v.BranchId AND l.LoginId = v.LoginId " &
            "WHERE v.EnterpriseId = @EnterpriseId AND v.BranchId = @BranchId AND ISNULL(v.Deleted, 0) = 0 " &
            "AND (ISNULL(v.DrAccountCategory, '') = 'Expenses' OR ISNULL(e.Id, 0) > 0 OR (ISNULL(v.DrAccountCategory, '') = '' AND ISNULL(expenseAccount.Id, 0) > 0))"

        Dim items As New List(Of ExpenseReportRecord)()
        Dim effectiveKeyword = If(keyword, String.Empty).Trim()

        Using sqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(String.Empty, sqlConnection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                ' The date bounds apply to the voucher date, before the keyword filter and the
                ' ORDER BY are appended.
                AppendDateFilters(sql, command, fromDate, toDate, "v.[Date]")

                If effectiveKeyword.Length > 0 Then
                    sql &= " AND (CAST(v.SerialId AS nvarchar(20)) LIKE @Search OR ISNULL(e.Name, '') LIKE @Search OR ISNULL(ec.Name, '') LIKE @Search OR ISNULL(v.Remarks, '') LIKE @Search OR ISNULL(l.LoginName, '') LIKE @Search)"
                    command.Parameters.AddWithValue("@Search", "%" & effectiveKeyword & "%")
                End If

                sql &= " ORDER BY v.[Date] DESC, v.SerialId DESC"
                command.CommandText = sql

                sqlConnection.Open()
                Using reader = command.ExecuteReader()
                    While reader.Read()
                        items.Add(New ExpenseReportRecord() With {
                            .VoucherId = Convert.ToInt32(reader("Id")),
                            .SerialId = Convert.ToInt32(reader("SerialId")),
                            .VoucherDate = Convert.ToDateTime(reader("Date")),
                            .ExpenseCategoryName = Convert.ToString(reader("ExpenseCategoryName")),
                            .ExpenseName = Convert.ToString(reader("ExpenseName")),
                            .PaidFromName = Convert.ToString(reader("PaidFromName")),
                            .Amount = Convert.ToDecimal(reader("Amount")),
                            .Remarks = Convert.ToString(reader("Remarks")),
                            .CreatedBy = Convert.ToString(reader("CreatedBy"))
                        })
                    End While
                End Using
            End Using
        End Using

        Return items
    End Function

    ''' <summary>
    ''' Returns the branch's live accounts of the given Category as Id and Name pairs sorted by
    ''' name. An unknown category gives an empty list.
    ''' </summary>
    Public Function GetLedgerAccounts(ByVal currentUser As UserIdentity, ByVal category As Integer) As List(Of LookupItemRecord)
        Dim items As New List(Of LookupItemRecord)()
        Using sqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT Id, Name FROM Accounts WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND Category = @Category AND ISNULL(Deleted, 0) = 0 ORDER BY Name", sqlConnection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@Category", category)
                sqlConnection.Open()
                Using reader = command.ExecuteReader()
                    While reader.Read()
                        items.Add(New LookupItemRecord() With {
                            .Id = Convert.ToInt32(reader("Id")),
                            .Name = Convert.ToString(reader("Name"))
                        })
                    End While
                End Using
            End Using
        End Using
        Return items
    End Function

    ''' <summary>
    ''' Returns every live login of the branch, keyed by LoginId. These ids are what the loginId
    ''' filters in the sales reports compare against i.LoginId.
    ''' </summary>
    Public Function GetSalesUserOptions(ByVal currentUser As UserIdentity) As List(Of LookupItemRecord)
        Dim items As New List(Of LookupItemRecord)()
        Using sqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT LoginId AS Id, LoginName AS Name FROM Logins WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND ISNULL(Deleted, 0) = 0 ORDER BY LoginName", sqlConnection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                sqlConnection.Open()
                Using reader = command.ExecuteReader()
                    While reader.Read()
                        items.Add(New LookupItemRecord() With {
                            .Id = Convert.ToInt32(reader("Id"), CultureInfo.InvariantCulture),
                            .Name = Convert.ToString(reader("Name"), CultureInfo.InvariantCulture)
                        })
                    End While
                End Using
            End Using
        End Using
        Return items
    End Function

    ''' <summary>
    ''' Returns the branch's live Category-8 accounts. Their ids are what AppendSalesHeaderFilters
    ''' compares paymentMethodId against, and what GetPaymentMethodReport groups by.
    ''' </summary>
    Public Function GetPaymentMethodOptions(ByVal currentUser As UserIdentity) As List(Of LookupItemRecord)
        Dim items As New List(Of LookupItemRecord)()
        Using sqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT Id, Name FROM Accounts WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND Category = 8 AND ISNULL(Deleted, 0) = 0 ORDER BY Name", sqlConnection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                sqlConnection.Open()
                Using reader = command.ExecuteReader()
                    While reader.Read()
                        items.Add(New LookupItemRecord() With {
                            .Id = Convert.ToInt32(reader("Id"), CultureInfo.InvariantCulture),
                            .Name = Convert.ToString(reader("Name"), CultureInfo.InvariantCulture)
                        })
                    End While
                End Using
            End Using
        End Using
        Return items
    End Function

    ''' <summary>
    ''' An account qualifies when it is a live, active Category-3 account and either its master
    ''' category is flagged IsSalesPerson or its EmployeeCategory is 'Salesman'. The c.Deleted=0
    ''' test sits inside the LEFT JOIN. A master category whose Deleted is not 0 therefore simply
    ''' fails to join, and only the EmployeeCategory test remains.
    ''' </summary>
    Public Function GetSalesPersonOptions(ByVal currentUser As UserIdentity) As List(Of LookupItemRecord)
        Dim items As New List(Of LookupItemRecord)()
        Using sqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT a.Id, a.Name FROM Accounts a LEFT JOIN AccountMasterCategories c ON c.EnterpriseId=a.EnterpriseId AND c.BranchId=a.BranchId AND c.Id=a.MasterCategoryId AND c.Deleted=0 WHERE a.EnterpriseId = @EnterpriseId AND a.BranchId = @BranchId AND a.Category = 3 AND ISNULL(a.Deleted, 0) = 0 AND ISNULL(a.Inactive, 0) = 0 AND (ISNULL(c.IsSalesPerson,0)=1 OR ISNULL(a.EmployeeCategory, '') = 'Salesman') ORDER BY a.Name", sqlConnection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                sqlConnection.Open()
                Using reader = command.ExecuteReader()
                    While reader.Read()
                        items.Add(New LookupItemRecord() With {
                            .Id = Convert.ToInt32(reader("Id"), CultureInfo.InvariantCulture),
                            .Name = Convert.ToString(reader("Name"), CultureInfo.InvariantCulture)
                        })
                    End While
                End Using
            End Using
        End Using
        Return items
    End Function

    ''' <summary>
    ''' Reads the stored AccountOB of one account in the branch. GetLedgerEntries calls it while its
    ''' own reader is still open.
    ''' </summary>
    Public Function GetLedgerOpeningBalance(ByVal currentUser As UserIdentity, ByVal accountId As Integer) As Decimal
        Using sqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT ISNULL(AccountOB, 0) FROM Accounts WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND Id = @Id", sqlConnection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@Id", accountId)
                sqlConnection.Open()
                Dim result = command.ExecuteScalar()
                ' ExecuteScalar returns Nothing when no account matches, and ISNULL already turns
                ' a NULL balance into 0. Both cases therefore yield 0.
                Return If(result Is Nothing OrElse result Is DBNull.Value, 0D, Convert.ToDecimal(result))
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Debits are sales-invoice totals plus type 1 or 2 vouchers that debit the customer. Credits
    ''' are the payment recorded on each sales invoice, sales returns, and type-2 vouchers that
    ''' credit the customer. A paid invoice therefore yields two rows with the same date and
    ''' DocumentNo: its total as a debit and, when Payment &gt; 0, the paid part as a credit.
    ''' </summary>
    Public Function GetCustomerLedger(ByVal currentUser As UserIdentity, ByVal accountId As Integer, ByVal fromDate As Date?, ByVal toDate As Date?) As List(Of LedgerEntryRecord)
        ' A voucher belongs to the customer when its category text is 'Customer', or when the text
        ' is blank and the account on that side has Category 1. All five UNION ALL branches must
        ' keep the same columns in the same order and types, which is why zero amounts are cast to
        ' decimal(18,2). Voucher rows supply 0 for InvoiceId and '' for MobileNo. MobileNo
        ' otherwise uses the invoice's number, then the account's mobile, then its phone; NULLIF
        ' makes empty strings fall through.
        Dim baseSql As String =
            "SELECT i.[Date] AS EntryDate, 'Sales Invoice' AS SourceType, i.Id AS InvoiceId, ISNULL(NULLIF(i.MobileNo, ''), ISNULL(NULLIF(a.MobileNo, ''), ISNULL(a.PhoneNo, ''))) AS MobileNo, CAST(i.SerialId AS nvarchar(30)) AS DocumentNo, ISNULL(i.ManualInvoiceNo, '') AS ReferenceNo, ISNULL(i.Remarks, '') AS [Description], ISNULL(i.Total, 0) AS DebitAmount, CAST(0 AS decimal(18,2)) AS CreditAmount FROM Invoice01 i LEFT JOIN Accounts a ON a.EnterpriseId = i.EnterpriseId AND a.BranchId = i.BranchId AND a.Id = i.AccountId WHERE i.EnterpriseId = @EnterpriseId AND i.BranchId = @BranchId AND i.InvoiceType = 4 AND ISNULL(i.Deleted, 0) = 0 AND i.AccountId = @AccountId " &
            "UNION ALL SELECT i.[Date] AS EntryDate, 'Invoice Payment' AS SourceType, i.Id AS InvoiceId, ISNULL(NULLIF(i.MobileNo, ''), ISNULL(NULLIF(a.MobileNo, ''), ISNULL(a.PhoneNo, ''))) AS MobileNo, CAST(i.SerialId AS nvarchar(30)) AS DocumentNo, ISNULL(i.ManualInvoiceNo, '') AS ReferenceNo, ISNULL(i.Remarks, '') AS [Description], CAST(0 AS decimal(18,2)) AS DebitAmount, ISNULL(i.Payment, 0) AS CreditAmount FROM Invoice01 i LEFT JOIN Accounts a ON a.EnterpriseId = i.EnterpriseId AND a.BranchId = i.BranchId AND a.Id = i.AccountId WHERE i.EnterpriseId = @EnterpriseId AND i.BranchId = @BranchId AND i.InvoiceType = 4 AND ISNULL(i.Deleted, 0) = 0 AND i.AccountId = @AccountId AND ISNULL(i.Payment, 0) > 0 " &
            "UNION ALL SELECT i.[Date] AS EntryDate, 'Sales Return' AS SourceType, i.Id AS InvoiceId, ISNULL(NULLIF(i.MobileNo, ''), ISNULL(NULLIF(a.MobileNo, ''), ISNULL(a.PhoneNo, ''))) AS MobileNo, CAST(i.SerialId AS nvarchar(30)) AS DocumentNo, ISNULL(i.ManualInvoiceNo, '') AS ReferenceNo, ISNULL(i.Remarks, '') AS [Description], CAST(0 AS decimal(18,2)) AS DebitAmount, ISNULL(i.Total, 0) AS CreditAmount FROM Invoice01 i LEFT JOIN Accounts a ON a.EnterpriseId = i.EnterpriseId AND a.BranchId = i.BranchId AND a.Id = i.AccountId WHERE i.EnterpriseId = @EnterpriseId AND i.BranchId = @BranchId AND i.InvoiceType = 5 AND ISNULL(i.Deleted, 0) = 0 AND i.AccountId = @AccountId " &
            "UNION ALL SELECT v.[Date] AS EntryDate, 'Payment Voucher' AS SourceType, 0 AS InvoiceId, '' AS MobileNo, CAST(v.SerialId AS nvarchar(30)) AS DocumentNo, ISNULL(v.InstrumentNo, '') AS ReferenceNo, ISNULL(v.Remarks, '') AS [Description], ISNULL(v.Amount, 0) AS DebitAmount, CAST(0 AS decimal(18,2)) AS CreditAmount FROM Vouchers v LEFT JOIN Accounts va ON va.EnterpriseId = v.EnterpriseId AND va.BranchId = v.BranchId AND va.Id = v.DrAccountId WHERE v.EnterpriseId = @EnterpriseId AND v.BranchId = @BranchId AND v.VoucherType IN (1,2) AND ISNULL(v.Deleted, 0) = 0 AND (ISNULL(v.DrAccountCategory, '') = 'Customer' OR (ISNULL(v.DrAccountCategory, '') = '' AND ISNULL(va.Category, 0) = 1)) AND v.DrAccountId = @AccountId " &
            "UNION ALL SELECT v.[Date] AS EntryDate, 'Payment Receipt' AS SourceType, 0 AS InvoiceId, '' AS MobileNo, CAST(v.SerialId AS nvarchar(30)) AS DocumentNo, ISNULL(v.InstrumentNo, '') AS ReferenceNo, ISNULL(v.Remarks, '') AS [Description], CAST(0 AS decimal(18,2)) AS DebitAmount, ISNULL(v.Amount, 0) AS CreditAmount FROM Vouchers v LEFT JOIN Accounts va ON va.EnterpriseId = v.EnterpriseId AND va.BranchId = v.BranchId AND va.Id = v.CrAccountId WHERE v.EnterpriseId = @EnterpriseId AND v.BranchId = @BranchId AND v.VoucherType = 2 AND ISNULL(v.Deleted, 0) = 0 AND (ISNULL(v.CrAccountCategory, '') = 'Customer' OR (ISNULL(v.CrAccountCategory, '') = '' AND ISNULL(va.Category, 0) = 1)) AND v.CrAccountId = @AccountId"
        ' True makes the balance debit minus credit. With an opening balance of 100, a 500 sale
        ' and a 200 payment recorded on it leave 400 after both rows.
        Return GetLedgerEntries(currentUser, accountId, fromDate, toDate, baseSql, True)
    End Function

    ''' <summary>
    ''' Credits are type-2 invoice totals, labelled 'Purchase Invoice'. Debits are type-3 returns
    ''' and type 1 or 2 vouchers that debit the supplier, matched by 'Supplier' text or, when the
    ''' text is blank, a debit account of Category 2. Payments recorded on the invoice itself get no
    ''' separate row here, and MobileNo comes only from the account.
    ''' </summary>
    Public Function GetSupplierLedger(ByVal currentUser As UserIdentity, ByVal accountId As Integer, ByVal fromDate As Date?, ByVal toDate As Date?) As List(Of LedgerEntryRecord)
        Dim baseSql As String =
            "SELECT i.[Date] AS EntryDate, 'Purchase Invoice' AS SourceType, i.Id AS InvoiceId, ISNULL(NULLIF(a.MobileNo, ''), ISNULL(a.PhoneNo, '')) AS MobileNo, CAST(i.SerialId AS nvarchar(30)) AS DocumentNo, ISNULL(i.ManualInvoiceNo, '') AS ReferenceNo, ISNULL(i.Remarks, '') AS [Description], CAST(0 AS decimal(18,2)) AS DebitAmount, ISNULL(i.Total, 0) AS CreditAmount FROM Invoice01 i LEFT JOIN Accounts a ON a.EnterpriseId = i.EnterpriseId AND a.BranchId = i.BranchId AND a.Id = i.AccountId WHERE i.EnterpriseId = @EnterpriseId AND i.BranchId = @BranchId AND i.InvoiceType = 2 AND ISNULL(i.Deleted, 0) = 0 AND i.AccountId = @AccountId " &
            "UNION ALL SELECT i.[Date] AS EntryDate, 'Purchase Return' AS SourceType, i.Id AS InvoiceId, ISNULL(NULLIF(a.MobileNo, ''), ISNULL(a.PhoneNo, '')) AS MobileNo, CAST(i.SerialId AS nvarchar(30)) AS DocumentNo, ISNULL(i.ManualInvoiceNo, '') AS ReferenceNo, ISNULL(i.Remarks, '') AS [Description], ISNULL(i.Total, 0) AS DebitAmount, CAST(0 AS decimal(18,2)) AS CreditAmount FROM Invoice01 i LEFT JOIN Accounts a ON a.EnterpriseId = i.EnterpriseId AND a.BranchId = i.BranchId AND a.Id = i.AccountId WHERE i.EnterpriseId = @EnterpriseId AND i.BranchId = @BranchId AND i.InvoiceType = 3 AND ISNULL(i.Deleted, 0) = 0 AND i.AccountId = @AccountId " &
            "UNION ALL SELECT v.[Date] AS EntryDate, 'Payment Voucher' AS SourceType, 0 AS InvoiceId, '' AS MobileNo, CAST(v.SerialId AS nvarchar(30)) AS DocumentNo, ISNULL(v.InstrumentNo, '') AS ReferenceNo, ISNULL(v.Remarks, '') AS [Description], ISNULL(v.Amount, 0) AS DebitAmount, CAST(0 AS decimal(18,2)) AS CreditAmount FROM Vouchers v LEFT JOIN Accounts va ON va.EnterpriseId = v.EnterpriseId AND va.BranchId = v.BranchId AND va.Id = v.DrAccountId WHERE v.EnterpriseId = @EnterpriseId AND v.BranchId = @BranchId AND v.VoucherType IN (1,2) AND ISNULL(v.Deleted, 0) = 0 AND (ISNULL(v.DrAccountCategory, '') = 'Supplier' OR (ISNULL(v.DrAccountCategory, '') = '' AND ISNULL(va.Category, 0) = 2)) AND v.DrAccountId = @AccountId"
        ' False makes the balance credit minus debit, so it rises with purchases. Starting from 0,
        ' a 1,000 purchase and then a 400 voucher leave 1,000 and then 600.
        Return GetLedgerEntries(currentUser, accountId, fromDate, toDate, baseSql, False)
    End Function

    ''' <summary>
    ''' Stock is computed from all-time movements rather than read from a stored figure. Every
    ''' product of the enterprise that tracks inventory is listed, with quantities summed from this
    ''' branch's documents only. TrackInventory decides when it is set. When it is NULL, service
    ''' items are left out and every other product is kept.
    ''' </summary>
    Public Function GetInventoryReport(ByVal currentUser As UserIdentity, ByVal keyword As String, ByVal reportMode As String) As List(Of InventoryReportRecord)
        Dim sql As String =
            "SELECT p.Id, p.Name, ISNULL(p.ProductCode, '') AS ProductCode, ISNULL(p.Barcode, '') AS Barcode, ISNULL(p.UnitOfMeasure, 'Unit') AS UnitOfMeasure, ISNULL(pg.Name, '') AS GroupName, ISNULL(c.Name, '') AS CompanyName, " &
            "ISNULL((SELECT SUM(l.Qty) FROM Invoice11 l INNER JOIN Invoice01 i ON i.EnterpriseId=l.EnterpriseId AND i.BranchId=l.BranchId AND i.Id=l.Id WHERE l.ProductId=p.Id AND i.BranchId=@BranchId AND i.InvoiceType=2 AND ISNULL(l.Deleted,0)=0 AND ISNULL(i.Deleted,0)=0), 0) AS PurchaseQty, " &
            "ISNULL((SELECT SUM(l.Qty) FROM Invoice11 l INNER JOIN Invoice01 i ON i.EnterpriseId=l.EnterpriseId AND i.BranchId=l.BranchId AND i.Id=l.Id WHERE l.ProductId=p.Id AND i.BranchId=@BranchId AND i.InvoiceType=4 AND ISNULL(l.Deleted,0)=0 AND ISNULL(i.Deleted,0)=0), 0) AS SalesQty, " &
            "ISNULL((SELECT SUM(ISNULL(l.BonusQty, 0)) FROM Invoice11 l INNER JOIN Invoice01 i ON i.EnterpriseId=l.EnterpriseId AND i.BranchId=l.BranchId AND i.Id=l.Id WHERE l.ProductId=p.Id AND i.BranchId=@BranchId AND i.InvoiceType=4 AND ISNULL(l.Deleted,0)=0 AND ISNULL(i.Deleted,0)=0), 0) AS BonusQty, " &
            "ISNULL((SELECT SUM(l.Qty) FROM Invoice11 l INNER JOIN Invoice01 i ON i.EnterpriseId=l.EnterpriseId AND i.BranchId=l.BranchId AND i.Id=l.Id WHERE l.ProductId=p.Id AND i.BranchId=@BranchId AND i.InvoiceType=5 AND ISNULL(l.Deleted,0)=0 AND ISNULL(i.Deleted,0)=0), 0) AS ReturnQty, " &
            "ISNULL((SELECT SUM(l.Qty) FROM Invoice11 l INNER JOIN Invoice01 i ON i.EnterpriseId=l.EnterpriseId AND i.BranchId=l.BranchId AND i.Id=l.Id WHERE l.ProductId=p.Id AND i.BranchId=@BranchId AND i.InvoiceType=3 AND ISNULL(l.Deleted,0)=0 AND ISNULL(i.Deleted,0)=0), 0) AS PurchaseReturnQty, " &
            "ISNULL((SELECT SUM(d.Qty) FROM DamageItemLines d INNER JOIN DamageItemHeaders h ON h.EnterpriseId=d.EnterpriseId AND h.BranchId=d.BranchId AND h.Id=d.DamageId WHERE d.ProductId=p.Id AND h.BranchId=@BranchId AND ISNULL(h.Deleted,0)=0), 0) AS DamageQty, " &
            "ISNULL((SELECT SUM(t.Qty) FROM InventoryTransferLines t INNER JOIN InventoryTransferHeaders h ON h.EnterpriseId=t.EnterpriseId AND h.FromBranchId=t.FromBranchId AND h.Id=t.TransferId WHERE t.ProductId=p.Id AND h.ToBranchId=@BranchId AND ISNULL(h.Deleted,0)=0), 0) AS TransferInQty, " &
            "ISNULL((SELECT SUM(t.Qty) FROM InventoryTransferLines t INNER JOIN InventoryTransferHeaders h ON h.EnterpriseId=t.EnterpriseId AND h.FromBranchId=t.FromBranchId AND h.Id=t.TransferId WHERE t.ProductId=p.Id AND h.FromBranchId=@BranchId AND ISNULL(h.Deleted,0)=0), 0) AS TransferOutQty, " &
            "ISNULL(p.PurchasePrice, 0) AS PurchasePrice, ISNULL(p.SalePrice, 0) AS SalePrice, ISNULL(p.MinimumStockLimit, 0) AS MinimumStockLimit " &
            "FROM Products p " &
            "LEFT JOIN ProductGroups pg ON pg.EnterpriseId = p.EnterpriseId AND pg.Id = p.GroupId " &
            "LEFT JOIN Companies c ON c.EnterpriseId = p.EnterpriseId AND c.Id = p.CompanyId " &
            "WHERE p.EnterpriseId = @EnterpriseId AND ISNULL(p.Deleted, 0) = 0 " &
            "AND ISNULL(p.TrackInventory, CASE WHEN ISNULL(p.IsServiceItem, 0)=1 THEN 0 ELSE 1 END) = 1"
        ' The LIKE clause is added to the text before the command exists, and @Search is added
        ' later under the same condition. Both checks must stay in step, or the query will refer
        ' to a parameter that was never added.
        Dim effectiveKeyword = If(keyword, String.Empty).Trim()
        If effectiveKeyword.Length > 0 Then
            sql &= " AND (p.Name LIKE @Search OR ISNULL(p.ProductCode, '') LIKE @Search OR ISNULL(p.Barcode, '') LIKE @Search)"
        End If
        sql &= " ORDER BY p.Name"

        Dim items As New List(Of InventoryReportRecord)()
        Using sqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, sqlConnection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                If effectiveKeyword.Length > 0 Then
                    command.Parameters.AddWithValue("@Search", "%" & effectiveKeyword & "%")
                End If
                sqlConnection.Open()

                Using reader = command.ExecuteReader()
                    While reader.Read()
                        Dim purchaseQty = Convert.ToDecimal(reader("PurchaseQty"))
                        Dim salesQty = Convert.ToDecimal(reader("SalesQty"))
                        Dim bonusQty = Convert.ToDecimal(reader("BonusQty"))
                        Dim returnQty = Convert.ToDecimal(reader("ReturnQty"))
                        Dim purchaseReturnQty = Convert.ToDecimal(reader("PurchaseReturnQty"))
                        Dim damageQty = Convert.ToDecimal(reader("DamageQty"))
                        Dim transferInQty = Convert.ToDecimal(reader("TransferInQty"))
                        Dim transferOutQty = Convert.ToDecimal(reader("TransferOutQty"))
                        ' Example: 100 purchased, 40 sold with 5 bonus, 3 returned to suppliers, 2
                        ' returned by customers, 1 damaged, 10 transferred in and 4 out gives 100
                        ' − 40 − 5 − 3 + 2 − 1 + 10 − 4 = 59. Bonus units leave stock even though
                        ' they are not part of SalesQty.
                        Dim onHandQty = purchaseQty - salesQty - bonusQty - purchaseReturnQty + returnQty - damageQty + transferInQty - transferOutQty
                        Dim minimumStockLimit = Convert.ToDecimal(reader("MinimumStockLimit"))
                        ' StockValue uses the product's current PurchasePrice, so a negative
                        ' on-hand quantity gives a negative value. ReorderStatus is 'Reorder' when
                        ' on-hand is at or below the minimum, so a product with minimum 0 and
                        ' nothing on hand is flagged too.
                        Dim item As New InventoryReportRecord() With {
                            .ProductId = Convert.ToInt32(reader("Id")),
                            .ProductName = Convert.ToString(reader("Name")),
                            .ProductCode = Convert.ToString(reader("ProductCode")),
                            .Barcode = Convert.ToString(reader("Barcode")),
                            .UnitOfMeasure = Convert.ToString(reader("UnitOfMeasure")),
                            .GroupName = Convert.ToString(reader("GroupName")),
                            .CompanyName = Convert.ToString(reader("CompanyName")),
                            .PurchaseQty = purchaseQty,
                            .SalesQty = salesQty,
                            .BonusQty = bonusQty,
                            .ReturnQty = returnQty,
                            .PurchaseReturnQty = purchaseReturnQty,
                            .DamageQty = damageQty,
                            .TransferInQty = transferInQty,
                            .TransferOutQty = transferOutQty,
                            .OnHandQty = onHandQty,
                            .PurchasePrice = Convert.ToDecimal(reader("PurchasePrice")),
                            .SalePrice = Convert.ToDecimal(reader("SalePrice")),
                            .StockValue = onHandQty * Convert.ToDecimal(reader("PurchasePrice")),
                            .MinimumStockLimit = minimumStockLimit,
                            .ReorderStatus = If(onHandQty <= minimumStockLimit, "Reorder", "Healthy")
                        }

                        ' The reorder view is filtered here, after each row has been read, rather
                        ' than in SQL. Any reportMode other than 'reorder' (case-insensitive),
                        ' including null, returns every row.
                        If String.Equals(reportMode, "reorder", StringComparison.OrdinalIgnoreCase) AndAlso item.ReorderStatus <> "Reorder" Then
                            Continue While
                        End If

                        items.Add(item)
                    End While
                End Using
            End Using
        End Using
        Return items
    End Function


    ''' <summary>
    ''' An aggregate without GROUP BY always returns one row, so an empty range yields a count of 0
    ''' and zero sums rather than no row.
    ''' </summary>
    Public Function GetSalesSummarySnapshot(ByVal currentUser As UserIdentity, ByVal fromDate As Date?, ByVal toDate As Date?, ByVal loginId As Integer?, ByVal customerId As Integer?, ByVal paymentMethodId As Integer?) As SalesSummarySnapshotRecord
        ' Tax is summed per invoice inside OUTER APPLY, so the outer query keeps one row per
        ' invoice. Joining the lines directly would repeat each header's Total once per line.
        ' TotalSalesAmount and NetSalesAmount are both the sum of Total.
        Dim sql As String = "SELECT COUNT(*) AS InvoiceCount, " &
                            "ISNULL(SUM(ISNULL(i.Total, 0)), 0) AS TotalSalesAmount, " &
                            "ISNULL(SUM(ISNULL(i.GrossAmountTotal, 0)), 0) AS GrossSalesAmount, " &
                            "ISNULL(SUM(ISNULL(i.ProductWiseDiscountTotal, 0)), 0) AS DiscountAmount, " &
                            "ISNULL(SUM(ISNULL(i.Total, 0)), 0) AS NetSalesAmount, " &
                            "ISNULL(SUM(ISNULL(t.InvoiceTaxAmount, 0)), 0) AS TaxAmount " &
                            "FROM Invoice01 i " &
                            "OUTER APPLY (" &
                            "SELECT SUM(ISNULL(d.Tax, 0)) AS InvoiceTaxAmount " &
                            "FROM Invoice11 d " &
                            "WHERE d.EnterpriseId = i.EnterpriseId AND d.BranchId = i.BranchId AND d.Id = i.Id AND d.InvoiceType = i.InvoiceType AND ISNULL(d.Deleted, 0) = 0" &
                            ") t " &
                            "WHERE i.EnterpriseId = @EnterpriseId AND i.BranchId = @BranchId AND i.InvoiceType = 4 AND ISNULL(i.Deleted, 0) = 0"

        Using sqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(String.Empty, sqlConnection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                ' The filters go into the WHERE clause, so this call must come before CommandText
                ' is set. Null or non-positive login, customer and payment-method ids leave those
                ' filters off.
                AppendSalesHeaderFilters(sql, command, fromDate, toDate, "i", loginId, customerId, paymentMethodId)
                command.CommandText = sql

                sqlConnection.Open()
                Using reader = command.ExecuteReader()
                    If Not reader.Read() Then
                        Return New SalesSummarySnapshotRecord()
                    End If

                    Return New SalesSummarySnapshotRecord() With {
                        .InvoiceCount = Convert.ToInt32(reader("InvoiceCount"), CultureInfo.InvariantCulture),
                        .TotalSalesAmount = Convert.ToDecimal(reader("TotalSalesAmount"), CultureInfo.InvariantCulture),
                        .GrossSalesAmount = Convert.ToDecimal(reader("GrossSalesAmount"), CultureInfo.InvariantCulture),
                        .DiscountAmount = Convert.ToDecimal(reader("DiscountAmount"), CultureInfo.InvariantCulture),
                        .NetSalesAmount = Convert.ToDecimal(reader("NetSalesAmount"), CultureInfo.InvariantCulture),
                        .TaxAmount = Convert.ToDecimal(reader("TaxAmount"), CultureInfo.InvariantCulture)
                    }
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Any mode other than 'week' or 'month', including null, falls back to daily points. Only
    ''' periods with at least one matching invoice produce a point, so gaps in the range are not
    ''' filled with zeros.
    ''' </summary>
    Public Function GetSalesSummaryTrend(ByVal currentUser As UserIdentity, ByVal fromDate As Date?, ByVal toDate As Date?, ByVal loginId As Integer?, ByVal customerId As Integer?, ByVal paymentMethodId As Integer?, ByVal trendMode As String) As List(Of SalesTrendPointRecord)
        Dim effectiveMode = If(trendMode, String.Empty).Trim().ToLowerInvariant()
        If effectiveMode <> "week" AndAlso effectiveMode <> "month" Then
            effectiveMode = "day"
        End If

        Dim selectColumns As String
        Dim groupColumns As String
        Dim orderColumns As String

        Select Case effectiveMode
            Case "week"
                ' Weeks are grouped by calendar year and ISO week number. PeriodStart is the
                ' earliest invoice date inside the group, which need not be the first day of that
                ' week.
                selectColumns = "YEAR(i.[Date]) AS PeriodYear, DATEPART(ISO_WEEK, i.[Date]) AS PeriodNumber, MIN(CAST(i.[Date] AS date)) AS PeriodStart"
                groupColumns = "YEAR(i.[Date]), DATEPART(ISO_WEEK, i.[Date])"
                orderColumns = "YEAR(i.[Date]), DATEPART(ISO_WEEK, i.[Date])"
            Case "month"
                ' DATEFROMPARTS gives the first of the month, which BuildTrendLabel formats as the
                ' month label.
                selectColumns = "YEAR(i.[Date]) AS PeriodYear, MONTH(i.[Date]) AS PeriodNumber, DATEFROMPARTS(YEAR(i.[Date]), MONTH(i.[Date]), 1) AS PeriodStart"
                groupColumns = "YEAR(i.[Date]), MONTH(i.[Date])"
                orderColumns = "YEAR(i.[Date]), MONTH(i.[Date])"
            Case Else
                ' The date itself is also a grouping column so that it can be selected as
                ' PeriodStart. Each date has only one day-of-year, so adding it does not split any
                ' group.
                selectColumns = "YEAR(i.[Date]) AS PeriodYear, DATEPART(DAYOFYEAR, i.[Date]) AS PeriodNumber, CAST(i.[Date] AS date) AS PeriodStart"
                groupColumns = "YEAR(i.[Date]), DATEPART(DAYOFYEAR, i.[Date]), CAST(i.[Date] AS date)"
                orderColumns = "CAST(i.[Date] AS date)"
        End Select

        Dim sql As String = "SELECT " & selectColumns & ", COUNT(*) AS InvoiceCount, " &
                            "ISNULL(SUM(ISNULL(i.GrossAmountTotal, 0)), 0) AS GrossSalesAmount, " &
                            "ISNULL(SUM(ISNULL(i.ProductWiseDiscountTotal, 0)), 0) AS DiscountAmount, " &
                            "ISNULL(SUM(ISNULL(i.Total, 0)), 0) AS NetSalesAmount, " &
                            "ISNULL(SUM(ISNULL(t.InvoiceTaxAmount, 0)), 0) AS TaxAmount " &
                            "FROM Invoice01 i " &
                            "OUTER APPLY (" &
                            "SELECT SUM(ISNULL(d.Tax, 0)) AS InvoiceTaxAmount " &
                            "FROM Invoice11 d " &
                            "WHERE d.EnterpriseId = i.EnterpriseId AND d.BranchId = i.BranchId AND d.Id = i.Id AND d.InvoiceType = i.InvoiceType AND ISNULL(d.Deleted, 0) = 0" &
                            ") t " &
                            "WHERE i.EnterpriseId = @EnterpriseId AND i.BranchId = @BranchId AND i.InvoiceType = 4 AND ISNULL(i.Deleted, 0) = 0"

        Dim items As New List(Of SalesTrendPointRecord)()
        Using sqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(String.Empty, sqlConnection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                ' The filters must go in before GROUP BY; swapping these two lines would put them
                ' after ORDER BY and break the statement.
                AppendSalesHeaderFilters(sql, command, fromDate, toDate, "i", loginId, customerId, paymentMethodId)
                sql &= " GROUP BY " & groupColumns & " ORDER BY " & orderColumns
                command.CommandText = sql

                sqlConnection.Open()
                Using reader = command.ExecuteReader()
                    While reader.Read()
                        ' The label is built from the mode actually used, so a fallback to day
                        ' mode also gives day labels.
                        Dim periodStart = Convert.ToDateTime(reader("PeriodStart"), CultureInfo.InvariantCulture)
                        items.Add(New SalesTrendPointRecord() With {
                            .PeriodStart = periodStart,
                            .PeriodLabel = BuildTrendLabel(effectiveMode, Convert.ToInt32(reader("PeriodYear"), CultureInfo.InvariantCulture), Convert.ToInt32(reader("PeriodNumber"), CultureInfo.InvariantCulture), periodStart),
                            .InvoiceCount = Convert.ToInt32(reader("InvoiceCount"), CultureInfo.InvariantCulture),
                            .GrossSalesAmount = Convert.ToDecimal(reader("GrossSalesAmount"), CultureInfo.InvariantCulture),
                            .DiscountAmount = Convert.ToDecimal(reader("DiscountAmount"), CultureInfo.InvariantCulture),
                            .NetSalesAmount = Convert.ToDecimal(reader("NetSalesAmount"), CultureInfo.InvariantCulture),
                            .TaxAmount = Convert.ToDecimal(reader("TaxAmount"), CultureInfo.InvariantCulture)
                        })
                    End While
                End Using
            End Using
        End Using

        Return items
    End Function


    ''' <summary>
    ''' Reads the sales lines of live type-4 invoices, joined to their headers and products. The
    ''' header join also matches InvoiceType, so lines of another type that share the Id are kept
    ''' out. RevenueAmount is the plain sum of line Amount.
    ''' </summary>
    Public Function GetTopSellingProducts(ByVal currentUser As UserIdentity, ByVal fromDate As Date?, ByVal toDate As Date?, ByVal groupId As Integer?, ByVal keyword As String, ByVal sortMode As String) As List(Of TopSellingProductReportRecord)
        ' TOP 10 is applied after the ORDER BY built below. Profit per line is (Rate −
        ' DiscountPerUnit) × Qty − Cost, Cost being the line's total. Example: rate 50, discount 5,
        ' quantity 4 and cost 120 (30 a unit) give 60.
        Dim sql As String = "SELECT TOP 10 p.Id, p.Name AS ProductName, ISNULL(p.Barcode, '') AS Barcode, ISNULL(pg.Name, '') AS GroupName, " &
                            "ISNULL(SUM(d.Qty), 0) AS QuantitySold, " &
                            "ISNULL(SUM(d.Amount), 0) AS RevenueAmount, " &
                            "ISNULL(SUM((ISNULL(d.Rate, 0) - ISNULL(d.DiscountPerUnit, 0)) * ISNULL(d.Qty, 0) - ISNULL(d.Cost, 0)), 0) AS ProfitAmount " &
                            "FROM Invoice11 d " &
                            "INNER JOIN Invoice01 i ON i.EnterpriseId = d.EnterpriseId AND i.BranchId = d.BranchId AND i.Id = d.Id AND i.InvoiceType = d.InvoiceType " &
                            "INNER JOIN Products p ON p.EnterpriseId = d.EnterpriseId AND p.Id = d.ProductId " &
                            "LEFT JOIN ProductGroups pg ON pg.EnterpriseId = p.EnterpriseId AND pg.Id = p.GroupId " &
                            "WHERE i.EnterpriseId = @EnterpriseId AND i.BranchId = @BranchId AND i.InvoiceType = 4 AND ISNULL(i.Deleted, 0) = 0 AND ISNULL(d.Deleted, 0) = 0"
        Dim effectiveKeyword = If(keyword, String.Empty).Trim()
        Using sqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(String.Empty, sqlConnection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                AppendDateFilters(sql, command, fromDate, toDate, "i.[Date]")
                ' Only a positive groupId filters, so null or 0 means every product group.
                If groupId.HasValue AndAlso groupId.Value > 0 Then
                    sql &= " AND p.GroupId = @GroupId"
                    command.Parameters.AddWithValue("@GroupId", groupId.Value)
                End If
                If effectiveKeyword.Length > 0 Then
                    sql &= " AND (p.Name LIKE @Search OR ISNULL(p.Barcode, '') LIKE @Search OR ISNULL(p.ProductCode, '') LIKE @Search)"
                    command.Parameters.AddWithValue("@Search", "%" & effectiveKeyword & "%")
                End If
                ' Barcode is grouped on the raw column while the SELECT wraps it in ISNULL; SQL
                ' Server accepts this because the wrapped expression uses only grouped columns.
                ' Grouping on p.Id keeps products that share a name apart.
                sql &= " GROUP BY p.Id, p.Name, p.Barcode, pg.Name"
                ' sortMode is case-insensitive. 'revenue' and 'profit' rank by those measures, and
                ' anything else, including null, ranks by quantity. Each ordering ends with
                ' ProductName, so ties at the TOP 10 cut are broken by name.
                Dim effectiveSortMode = If(sortMode, String.Empty).Trim().ToLowerInvariant()
                If effectiveSortMode = "revenue" Then
                    sql &= " ORDER BY RevenueAmount DESC, QuantitySold DESC, ProductName"
                ElseIf effectiveSortMode = "profit" Then
                    sql &= " ORDER BY ProfitAmount DESC, RevenueAmount DESC, ProductName"
                Else
                    sql &= " ORDER BY QuantitySold DESC, RevenueAmount DESC, ProductName"
                End If
                command.CommandText = sql
                Dim items As New List(Of TopSellingProductReportRecord)()
                sqlConnection.Open()
                Using reader = command.ExecuteReader()
                    While reader.Read()
                        items.Add(New TopSellingProductReportRecord() With {
                            .ProductId = Convert.ToInt32(reader("Id"), CultureInfo.InvariantCulture),
                            .ProductName = Convert.ToString(reader("ProductName"), CultureInfo.InvariantCulture),
                            .Barcode = Convert.ToString(reader("Barcode"), CultureInfo.InvariantCulture),
                            .GroupName = Convert.ToString(reader("GroupName"), CultureInfo.InvariantCulture),
                            .QuantitySold = Convert.ToDecimal(reader("QuantitySold"), CultureInfo.InvariantCulture),
                            .RevenueAmount = Convert.ToDecimal(reader("RevenueAmount"), CultureInfo.InvariantCulture),
                            .ProfitAmount = Convert.ToDecimal(reader("ProfitAmount"), CultureInfo.InvariantCulture)
                        })
                    End While
                End Using
                Return items
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Profit here is line Amount minus line Cost, not the Rate-based formula used by
    ''' GetTopSellingProducts. InvoiceCount counts distinct invoices in each group.
    ''' </summary>
    Public Function GetProfitabilityReport(ByVal currentUser As UserIdentity, ByVal fromDate As Date?, ByVal toDate As Date?, ByVal groupByMode As String, ByVal productGroupId As Integer?, ByVal keyword As String) As List(Of ProfitabilityReportRecord)
        Dim effectiveGroupMode = If(groupByMode, String.Empty).Trim().ToLowerInvariant()
        ' A null or unknown groupByMode falls back to one row per invoice.
        If effectiveGroupMode <> "product" AndAlso effectiveGroupMode <> "category" Then
            effectiveGroupMode = "invoice"
        End If
        Dim aggregateSelect As String
        Dim groupColumns As String
        Dim orderColumns As String
        Select Case effectiveGroupMode
            Case "product"
                aggregateSelect = "p.Name AS ScopeLabel"
                groupColumns = "p.Name"
                orderColumns = "ProfitAmount DESC, ScopeLabel"
            Case "category"
                ' The grouping repeats the same ISNULL expression as the SELECT, so every product
                ' without a group is pooled under 'Uncategorized'.
                aggregateSelect = "ISNULL(pg.Name, 'Uncategorized') AS ScopeLabel"
                groupColumns = "ISNULL(pg.Name, 'Uncategorized')"
                orderColumns = "ProfitAmount DESC, ScopeLabel"
            Case Else
                ' Invoice mode groups by SerialId alone and lists the newest serials first, rather
                ' than ordering by profit.
                aggregateSelect = "'Invoice #' + CAST(i.SerialId AS nvarchar(30)) AS ScopeLabel"
                groupColumns = "i.SerialId"
                orderColumns = "i.SerialId DESC"
        End Select
        Dim sql As String = "SELECT " & aggregateSelect & ", COUNT(DISTINCT i.Id) AS InvoiceCount, " &
                            "ISNULL(SUM(ISNULL(d.Amount, 0)), 0) AS RevenueAmount, " &
                            "ISNULL(SUM(ISNULL(d.Cost, 0)), 0) AS CostAmount, " &
                            "ISNULL(SUM(ISNULL(d.Amount, 0) - ISNULL(d.Cost, 0)), 0) AS ProfitAmount " &
                            "FROM Invoice11 d " &
                            "INNER JOIN Invoice01 i ON i.EnterpriseId = d.EnterpriseId AND i.BranchId = d.BranchId AND i.Id = d.Id AND i.InvoiceType = d.InvoiceType " &
                            "INNER JOIN Products p ON p.EnterpriseId = d.EnterpriseId AND p.Id = d.ProductId " &
                            "LEFT JOIN ProductGroups pg ON pg.EnterpriseId = p.EnterpriseId AND pg.Id = p.GroupId " &
                            "WHERE i.EnterpriseId = @EnterpriseId AND i.BranchId = @BranchId AND i.InvoiceType = 4 AND ISNULL(i.Deleted, 0) = 0 AND ISNULL(d.Deleted, 0) = 0"
        Dim effectiveKeyword = If(keyword, String.Empty).Trim()
        Dim items As New List(Of ProfitabilityReportRecord)()
        Using sqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(String.Empty, sqlConnection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                AppendDateFilters(sql, command, fromDate, toDate, "i.[Date]")
                If productGroupId.HasValue AndAlso productGroupId.Value > 0 Then
                    sql &= " AND p.GroupId = @GroupId"
                    command.Parameters.AddWithValue("@GroupId", productGroupId.Value)
                End If
                If effectiveKeyword.Length > 0 Then
                    ' The filters act on lines, not whole invoices. With a keyword, an invoice's
                    ' row sums only the lines whose product or group name matches, unless the
                    ' keyword matches its serial number.
                    sql &= " AND (p.Name LIKE @Search OR ISNULL(pg.Name, '') LIKE @Search OR CAST(i.SerialId AS nvarchar(30)) LIKE @Search)"
                    command.Parameters.AddWithValue("@Search", "%" & effectiveKeyword & "%")
                End If
                sql &= " GROUP BY " & groupColumns & " ORDER BY " & orderColumns
                command.CommandText = sql
                sqlConnection.Open()
                Using reader = command.ExecuteReader()
                    While reader.Read()
                        items.Add(New ProfitabilityReportRecord() With {
                            .ScopeLabel = Convert.ToString(reader("ScopeLabel"), CultureInfo.InvariantCulture),
                            .InvoiceCount = Convert.ToInt32(reader("InvoiceCount"), CultureInfo.InvariantCulture),
                            .RevenueAmount = Convert.ToDecimal(reader("RevenueAmount"), CultureInfo.InvariantCulture),
                            .CostAmount = Convert.ToDecimal(reader("CostAmount"), CultureInfo.InvariantCulture),
                            .ProfitAmount = Convert.ToDecimal(reader("ProfitAmount"), CultureInfo.InvariantCulture)
                        })
                    End While
                End Using
            End Using
        End Using
        Return items
    End Function

    ''' <summary>
    ''' Two CTEs read the same invoices. FilteredInvoices is limited only by branch, type and
    ''' deletion, so it gives each customer's all-time history. SelectedInvoices sits at the end of
    ''' the string and so receives the date, login and customer filters appended below.
    ''' </summary>
    Public Function GetCustomerAnalyticsSnapshot(ByVal currentUser As UserIdentity, ByVal fromDate As Date?, ByVal toDate As Date?, ByVal customerId As Integer?, ByVal loginId As Integer?) As CustomerAnalyticsSnapshotRecord
        Dim sql As String =
            "WITH FilteredInvoices AS (" &
            "SELECT i.Id, i.AccountId, CAST(i.[Date] AS date) AS InvoiceDate, ISNULL(i.Total, 0) AS TotalAmount " &
            "FROM Invoice01 i " &
            "WHERE i.EnterpriseId = @EnterpriseId AND i.BranchId = @BranchId AND i.InvoiceType = 4 AND ISNULL(i.Deleted, 0) = 0" &
            "), SelectedInvoices AS (" &
            "SELECT i.Id, i.AccountId, CAST(i.[Date] AS date) AS InvoiceDate, ISNULL(i.Total, 0) AS TotalAmount " &
            "FROM Invoice01 i " &
            "WHERE i.EnterpriseId = @EnterpriseId AND i.BranchId = @BranchId AND i.InvoiceType = 4 AND ISNULL(i.Deleted, 0) = 0"

        Using sqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(String.Empty, sqlConnection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                ' The filters land in SelectedInvoices only because this call runs before the
                ' closing parenthesis and the main SELECT are appended. Moving the call later
                ' would filter the outer query instead.
                AppendSalesHeaderFilters(sql, command, fromDate, toDate, "i", loginId, customerId, Nothing)
                ' Walk-in invoices, with AccountId 0 or NULL, count toward InvoiceCount and
                ' TotalSalesAmount but never toward the three customer counts. For those rows the
                ' CASE yields NULL, and history has no row for them. A customer is new when their
                ' first-ever invoice date falls inside the range. A customer is a repeat when they
                ' have more than one invoice in all history, even if only one of them falls in the
                ' range.
                sql &= ") SELECT " &
                       "COUNT(DISTINCT CASE WHEN selected.AccountId > 0 THEN selected.AccountId END) AS UniqueCustomerCount, " &
                       "COUNT(DISTINCT CASE WHEN history.FirstInvoiceDate >= @FirstSelectedDate AND history.FirstInvoiceDate < @LastSelectedDate THEN selected.AccountId END) AS NewCustomerCount, " &
                       "COUNT(DISTINCT CASE WHEN history.TotalInvoiceCount > 1 THEN selected.AccountId END) AS RepeatCustomerCount, " &
                       "ISNULL(SUM(selected.TotalAmount), 0) AS TotalSalesAmount, " &
                       "COUNT(*) AS InvoiceCount " &
                       "FROM SelectedInvoices selected " &
                       "LEFT JOIN (" &
                       "SELECT AccountId, MIN(InvoiceDate) AS FirstInvoiceDate, COUNT(*) AS TotalInvoiceCount " &
                       "FROM FilteredInvoices WHERE AccountId > 0 GROUP BY AccountId" &
                       ") history ON history.AccountId = selected.AccountId"

                ' With no fromDate the lower bound is the earliest date a SQL Server datetime holds. With
                ' no toDate the upper bound is the start of tomorrow. The upper bound is exclusive and is
                ' moved one day forward, so a customer whose first invoice falls on toDate still counts as
                ' new.
                Dim firstSelectedDate = If(fromDate.HasValue, fromDate.Value.Date, System.Data.SqlTypes.SqlDateTime.MinValue.Value)
                Dim lastSelectedDate = If(toDate.HasValue, toDate.Value.Date.AddDays(1D), Date.Today.AddDays(1D))
                command.Parameters.AddWithValue("@FirstSelectedDate", firstSelectedDate)
                command.Parameters.AddWithValue("@LastSelectedDate", lastSelectedDate)
                command.CommandText = sql

                sqlConnection.Open()
                Using reader = command.ExecuteReader()
                    ' As in the other snapshots, the aggregate returns one row even when nothing
                    ' matches, so this branch returns a default record only if no row can be read.
                    If Not reader.Read() Then
                        Return New CustomerAnalyticsSnapshotRecord()
                    End If

                    Return New CustomerAnalyticsSnapshotRecord() With {
                        .UniqueCustomerCount = Convert.ToInt32(reader("UniqueCustomerCount"), CultureInfo.InvariantCulture),
                        .NewCustomerCount = Convert.ToInt32(reader("NewCustomerCount"), CultureInfo.InvariantCulture),
                        .RepeatCustomerCount = Convert.ToInt32(reader("RepeatCustomerCount"), CultureInfo.InvariantCulture),
                        .TotalSalesAmount = Convert.ToDecimal(reader("TotalSalesAmount"), CultureInfo.InvariantCulture),
                        .InvoiceCount = Convert.ToInt32(reader("InvoiceCount"), CultureInfo.InvariantCulture)
                    }
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Groups by the account together with its typed name and contact columns. One account
    ''' therefore shows on several rows if its invoices carry different CustomerName or MobileNo
    ''' values. Walk-in invoices are split by their typed name and number, and all of them show
    ''' CustomerId 0.
    ''' </summary>
    Public Function GetCustomerAnalyticsCustomers(ByVal currentUser As UserIdentity, ByVal fromDate As Date?, ByVal toDate As Date?, ByVal customerId As Integer?, ByVal loginId As Integer?, ByVal topOnly As Boolean) As List(Of CustomerAnalyticsCustomerRecord)
        ' CustomerName prefers a non-empty typed name, then the account name, then 'Walk-in
        ' Customer'. MobileNo falls back from the invoice to the account's mobile and then to its
        ' phone.
        Dim sql As String =
            "SELECT ISNULL(i.AccountId, 0) AS CustomerId, ISNULL(NULLIF(i.CustomerName, ''), ISNULL(a.Name, 'Walk-in Customer')) AS CustomerName, ISNULL(NULLIF(i.MobileNo, ''), ISNULL(NULLIF(a.MobileNo, ''), ISNULL(a.PhoneNo, ''))) AS MobileNo, COUNT(*) AS InvoiceCount, ISNULL(SUM(ISNULL(i.Total, 0)), 0) AS TotalSpending, MIN(i.[Date]) AS FirstInvoiceDate, MAX(i.[Date]) AS LastInvoiceDate " &
            "FROM Invoice01 i " &
            "LEFT JOIN Accounts a ON a.EnterpriseId = i.EnterpriseId AND a.BranchId = i.BranchId AND a.Id = i.AccountId " &
            "WHERE i.EnterpriseId = @EnterpriseId AND i.BranchId = @BranchId AND i.InvoiceType = 4 AND ISNULL(i.Deleted, 0) = 0"

        Dim items As New List(Of CustomerAnalyticsCustomerRecord)()

        Using sqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(String.Empty, sqlConnection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                AppendSalesHeaderFilters(sql, command, fromDate, toDate, "i", loginId, customerId, Nothing)
                sql &= " GROUP BY i.AccountId, i.CustomerName, a.Name, i.MobileNo, a.MobileNo, a.PhoneNo " &
                       "ORDER BY TotalSpending DESC, InvoiceCount DESC, CustomerName"
                ' The statement contains a single 'SELECT ', so Replace puts TOP 20 only there,
                ' and with the ORDER BY this keeps the twenty highest spenders. Any subquery added
                ' later that contains 'SELECT ' would also receive TOP 20.
                If topOnly Then
                    sql = sql.Replace("SELECT ", "SELECT TOP 20 ")
                End If
                command.CommandText = sql

                sqlConnection.Open()
                Using reader = command.ExecuteReader()
                    While reader.Read()
                        items.Add(New CustomerAnalyticsCustomerRecord() With {
                            .CustomerId = Convert.ToInt32(reader("CustomerId"), CultureInfo.InvariantCulture),
                            .CustomerName = Convert.ToString(reader("CustomerName"), CultureInfo.InvariantCulture),
                            .MobileNo = Convert.ToString(reader("MobileNo"), CultureInfo.InvariantCulture),
                            .InvoiceCount = Convert.ToInt32(reader("InvoiceCount"), CultureInfo.InvariantCulture),
                            .TotalSpending = Convert.ToDecimal(reader("TotalSpending"), CultureInfo.InvariantCulture),
                            .FirstInvoiceDate = If(reader("FirstInvoiceDate") Is DBNull.Value, CType(Nothing, Date?), Convert.ToDateTime(reader("FirstInvoiceDate"), CultureInfo.InvariantCulture)),
                            .LastInvoiceDate = If(reader("LastInvoiceDate") Is DBNull.Value, CType(Nothing, Date?), Convert.ToDateTime(reader("LastInvoiceDate"), CultureInfo.InvariantCulture))
                        })
                    End While
                End Using
            End Using
        End Using

        Return items
    End Function

    ''' <summary>
    ''' Only invoices with a positive Payment count, so unpaid sales never appear. The name comes
    ''' from a Category-8 account. An invoice without a PaymentAccountId, or whose id is not a
    ''' Category-8 account, shows as 'Unassigned' under its own id, or under 0 when the id is NULL.
    ''' Payments of 100 and 250 in one group give TotalAmount 350 and AverageAmount 175.
    ''' </summary>
    Public Function GetPaymentMethodReport(ByVal currentUser As UserIdentity, ByVal fromDate As Date?, ByVal toDate As Date?, ByVal paymentMethodId As Integer?, ByVal loginId As Integer?) As List(Of PaymentMethodReportRecord)
        Dim sql As String =
            "SELECT ISNULL(i.PaymentAccountId, 0) AS PaymentMethodId, ISNULL(pm.Name, 'Unassigned') AS PaymentMethodName, COUNT(*) AS TransactionCount, ISNULL(SUM(ISNULL(i.Payment, 0)), 0) AS TotalAmount, ISNULL(AVG(CAST(ISNULL(i.Payment, 0) AS decimal(18,2))), 0) AS AverageAmount " &
            "FROM Invoice01 i " &
            "LEFT JOIN Accounts pm ON pm.EnterpriseId = i.EnterpriseId AND pm.BranchId = i.BranchId AND pm.Id = i.PaymentAccountId AND pm.Category = 8 " &
            "WHERE i.EnterpriseId = @EnterpriseId AND i.BranchId = @BranchId AND i.InvoiceType = 4 AND ISNULL(i.Deleted, 0) = 0 AND ISNULL(i.Payment, 0) > 0"

        Dim items As New List(Of PaymentMethodReportRecord)()

        Using sqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(String.Empty, sqlConnection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                ' Nothing is passed for customerId, so this report filters only by date, login and
                ' payment method.
                AppendSalesHeaderFilters(sql, command, fromDate, toDate, "i", loginId, Nothing, paymentMethodId)
                sql &= " GROUP BY ISNULL(i.PaymentAccountId, 0), ISNULL(pm.Name, 'Unassigned') " &
                       "ORDER BY TotalAmount DESC, TransactionCount DESC, PaymentMethodName"
                command.CommandText = sql

                sqlConnection.Open()
                Using reader = command.ExecuteReader()
                    While reader.Read()
                        items.Add(New PaymentMethodReportRecord() With {
                            .PaymentMethodId = Convert.ToInt32(reader("PaymentMethodId"), CultureInfo.InvariantCulture),
                            .PaymentMethodName = Convert.ToString(reader("PaymentMethodName"), CultureInfo.InvariantCulture),
                            .TransactionCount = Convert.ToInt32(reader("TransactionCount"), CultureInfo.InvariantCulture),
                            .TotalAmount = Convert.ToDecimal(reader("TotalAmount"), CultureInfo.InvariantCulture),
                            .AverageAmount = Convert.ToDecimal(reader("AverageAmount"), CultureInfo.InvariantCulture)
                        })
                    End While
                End Using
            End Using
        End Using

        Return items
    End Function

    Public Function GetCategoryBrandPerformance(ByVal currentUser As UserIdentity, ByVal fromDate As Date?, ByVal toDate As Date?, ByVal dimensionMode As String, ByVal loginId As Integer?, ByVal groupId As Integer?, ByVal keyword As String) As List(Of CategoryBrandPerformanceRecord)
        ' Any dimensionMode other than 'brand' (case-insensitive), including null, means product
        ' group.
        Dim effectiveDimension = If(dimensionMode, String.Empty).Trim().ToLowerInvariant()
        If effectiveDimension <> "brand" Then
            effectiveDimension = "category"
        End If

        ' The brand dimension uses the product's company, showing 'Unassigned' when there is none;
        ' the category dimension uses the group, showing 'Uncategorized'.
        Dim dimensionExpression = If(effectiveDimension = "brand",
                                     "ISNULL(c.Name, 'Unassigned')",
                                     "ISNULL(pg.Name, 'Uncategorized')")

        Dim sql As String =
            "SELECT " & dimensionExpression & " AS DimensionName, " &
            "COUNT(DISTINCT i.Id) AS InvoiceCount, " &
            "ISNULL(SUM(ISNULL(d.Qty, 0)), 0) AS QuantitySold, " &
            "ISNULL(SUM(ISNULL(d.Amount, 0)), 0) AS SalesAmount, " &
            "ISNULL(SUM(ISNULL(d.Amount, 0) - ISNULL(d.Cost, 0)), 0) AS ProfitAmount " &
            "FROM Invoice11 d " &
            "INNER JOIN Invoice01 i ON i.EnterpriseId = d.EnterpriseId AND i.BranchId = d.BranchId AND i.Id = d.Id AND i.InvoiceType = d.InvoiceType " &
            "INNER JOIN Products p ON p.EnterpriseId = d.EnterpriseId AND p.Id = d.ProductId " &
            "LEFT JOIN ProductGroups pg ON pg.EnterpriseId = p.EnterpriseId AND pg.Id = p.GroupId " &
            "LEFT JOIN Companies c ON c.EnterpriseId = p.EnterpriseId AND c.Id = p.CompanyId " &
            "WHERE i.EnterpriseId = @EnterpriseId AND i.BranchId = @BranchId AND i.InvoiceType = 4 AND ISNULL(i.Deleted, 0) = 0 AND ISNULL(d.Deleted, 0) = 0"

        Dim effectiveKeyword = If(keyword, String.Empty).Trim()
        Dim items As New List(Of CategoryBrandPerformanceRecord)()

        Using sqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(String.Empty, sqlConnection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                AppendDateFilters(sql, command, fromDate, toDate, "i.[Date]")
                If loginId.HasValue AndAlso loginId.Value > 0 Then
                    sql &= " AND i.LoginId = @LoginId"
                    command.Parameters.AddWithValue("@LoginId", loginId.Value)
                End If
                If groupId.HasValue AndAlso groupId.Value > 0 Then
                    sql &= " AND p.GroupId = @GroupId"
                    command.Parameters.AddWithValue("@GroupId", groupId.Value)
                End If
                If effectiveKeyword.Length > 0 Then
                    ' The keyword matches group, company and product names whichever dimension is
                    ' chosen. It filters lines, so a row sums only its matching products.
                    sql &= " AND (ISNULL(pg.Name, '') LIKE @Search OR ISNULL(c.Name, '') LIKE @Search OR p.Name LIKE @Search)"
                    command.Parameters.AddWithValue("@Search", "%" & effectiveKeyword & "%")
                End If
                ' Grouping on the full ISNULL expression pools all products that lack a group or
                ' company into one row.
                sql &= " GROUP BY " & dimensionExpression & " ORDER BY SalesAmount DESC, DimensionName"
                command.CommandText = sql

                sqlConnection.Open()
                Using reader = command.ExecuteReader()
                    While reader.Read()
                        items.Add(New CategoryBrandPerformanceRecord() With {
                            .DimensionName = Convert.ToString(reader("DimensionName"), CultureInfo.InvariantCulture),
                            .InvoiceCount = Convert.ToInt32(reader("InvoiceCount"), CultureInfo.InvariantCulture),
                            .QuantitySold = Convert.ToDecimal(reader("QuantitySold"), CultureInfo.InvariantCulture),
                            .SalesAmount = Convert.ToDecimal(reader("SalesAmount"), CultureInfo.InvariantCulture),
                            .ProfitAmount = Convert.ToDecimal(reader("ProfitAmount"), CultureInfo.InvariantCulture)
                        })
                    End While
                End Using
            End Using
        End Using

        ' ContributionPercent is each row's share of the summed SalesAmount of the returned rows,
        ' so it reflects every filter: 300 of a 1,200 total gives 25.00. A zero or negative total
        ' sets every share to 0 instead of dividing.
        Dim totalSales = items.Sum(Function(item) item.SalesAmount)
        For Each item In items
            item.ContributionPercent = If(totalSales <= 0, 0D, Math.Round((item.SalesAmount / totalSales) * 100D, 2, MidpointRounding.AwayFromZero))
        Next

        Return items
    End Function

    ''' <summary>
    ''' Starts from Logins, so every live login of the branch appears, with zeros when it has no
    ''' invoices in the range. Each figure is a correlated subquery for that login, matched on
    ''' LoginId and the login's EnterpriseId.
    ''' </summary>
    Public Function GetStaffPerformance(ByVal currentUser As UserIdentity, ByVal fromDate As Date?, ByVal toDate As Date?, ByVal loginId As Integer?) As List(Of StaffPerformanceRecord)
        Dim sql As String =
            "SELECT l.LoginId, l.LoginName, " &
            "ISNULL((SELECT COUNT(*) FROM Invoice01 i WHERE i.EnterpriseId = l.EnterpriseId AND i.BranchId = @BranchId AND i.InvoiceType = 4 AND ISNULL(i.Deleted, 0) = 0 AND i.LoginId = l.LoginId /**SALES_DATE_FILTER**/), 0) AS InvoiceCount, " &
            "ISNULL((SELECT SUM(ISNULL(i.Total, 0)) FROM Invoice01 i WHERE i.EnterpriseId = l.EnterpriseId AND i.BranchId = @BranchId AND i.InvoiceType = 4 AND ISNULL(i.Deleted, 0) = 0 AND i.LoginId = l.LoginId /**SALES_AMOUNT_FILTER**/), 0) AS SalesAmount, " &
            "ISNULL((SELECT SUM(ISNULL(i.Total, 0)) FROM Invoice01 i WHERE i.EnterpriseId = l.EnterpriseId AND i.BranchId = @BranchId AND i.InvoiceType = 5 AND ISNULL(i.Deleted, 0) = 0 AND i.LoginId = l.LoginId /**RETURN_FILTER**/), 0) AS ReturnAmount, " &
            "ISNULL((SELECT SUM(ISNULL(i.ProductWiseDiscountTotal, 0)) FROM Invoice01 i WHERE i.EnterpriseId = l.EnterpriseId AND i.BranchId = @BranchId AND i.InvoiceType = 4 AND ISNULL(i.Deleted, 0) = 0 AND i.LoginId = l.LoginId /**DISCOUNT_FILTER**/), 0) AS DiscountAmount " &
            "FROM Logins l WHERE l.EnterpriseId = @EnterpriseId AND l.BranchId = @BranchId AND ISNULL(l.Deleted, 0) = 0"
        Dim items As New List(Of StaffPerformanceRecord)()
        Using sqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(String.Empty, sqlConnection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                ' The four prefixes keep each subquery's date parameters distinct. Reusing a
                ' prefix would add the same parameter name to the command twice.
                sql = ApplyInlineDateFilter(sql, command, fromDate, toDate, "/**SALES_DATE_FILTER**/", "i.[Date]", "StaffSalesCount")
                sql = ApplyInlineDateFilter(sql, command, fromDate, toDate, "/**SALES_AMOUNT_FILTER**/", "i.[Date]", "StaffSalesAmount")
                sql = ApplyInlineDateFilter(sql, command, fromDate, toDate, "/**RETURN_FILTER**/", "i.[Date]", "StaffReturn")
                sql = ApplyInlineDateFilter(sql, command, fromDate, toDate, "/**DISCOUNT_FILTER**/", "i.[Date]", "StaffDiscount")
                ' The login filter goes on the outer Logins query. It limits which rows appear,
                ' not what the subqueries sum.
                If loginId.HasValue AndAlso loginId.Value > 0 Then
                    sql &= " AND l.LoginId = @LoginId"
                    command.Parameters.AddWithValue("@LoginId", loginId.Value)
                End If
                sql &= " ORDER BY SalesAmount DESC, InvoiceCount DESC, l.LoginName"
                command.CommandText = sql
                sqlConnection.Open()
                Using reader = command.ExecuteReader()
                    While reader.Read()
                        ' AverageBillAmount divides sales by invoice count: 1,000 over 4 invoices
                        ' gives 250.00. A login with no invoices gets 0 instead of a division by
                        ' zero.
                        Dim invoiceCount = Convert.ToInt32(reader("InvoiceCount"), CultureInfo.InvariantCulture)
                        Dim salesAmount = Convert.ToDecimal(reader("SalesAmount"), CultureInfo.InvariantCulture)
                        items.Add(New StaffPerformanceRecord() With {
                            .LoginId = Convert.ToInt32(reader("LoginId"), CultureInfo.InvariantCulture),
                            .LoginName = Convert.ToString(reader("LoginName"), CultureInfo.InvariantCulture),
                            .InvoiceCount = invoiceCount,
                            .SalesAmount = salesAmount,
                            .ReturnAmount = Convert.ToDecimal(reader("ReturnAmount"), CultureInfo.InvariantCulture),
                            .DiscountAmount = Convert.ToDecimal(reader("DiscountAmount"), CultureInfo.InvariantCulture),
                            .AverageBillAmount = If(invoiceCount <= 0, 0D, Math.Round(salesAmount / invoiceCount, 2, MidpointRounding.AwayFromZero))
                        })
                    End While
                End Using
            End Using
        End Using

        ' RankNo follows the SQL order of sales, then invoice count, then name. Equal sales
        ' amounts therefore still get distinct, consecutive ranks.
        Dim rank = 1
        For Each item In items
            item.RankNo = rank
            rank += 1
        Next
        Return items
    End Function

    ''' <summary>
    ''' The inner join counts only invoices whose SalesPersonId points to a Category-3 account of
    ''' the branch. Because of GROUP BY, sales persons with no invoices in the range do not appear.
    ''' </summary>
    Public Function GetSalesPersonPerformance(ByVal currentUser As UserIdentity, ByVal fromDate As Date?, ByVal toDate As Date?, ByVal salesPersonId As Integer?) As List(Of SalesPersonPerformanceRecord)
        Dim sql As String =
            "SELECT sp.Id AS SalesPersonId, sp.Name AS SalesPersonName, COUNT(*) AS InvoiceCount, ISNULL(SUM(ISNULL(i.Total, 0)), 0) AS SalesAmount, ISNULL(SUM(ISNULL(i.ProductWiseDiscountTotal, 0)), 0) AS DiscountAmount " &
            "FROM Invoice01 i " &
            "INNER JOIN Accounts sp ON sp.EnterpriseId = i.EnterpriseId AND sp.BranchId = i.BranchId AND sp.Id = i.SalesPersonId AND sp.Category = 3 " &
            "WHERE i.EnterpriseId = @EnterpriseId AND i.BranchId = @BranchId AND i.InvoiceType = 4 AND ISNULL(i.Deleted, 0) = 0 AND ISNULL(i.SalesPersonId, 0) > 0"
        Dim items As New List(Of SalesPersonPerformanceRecord)()
        Using sqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(String.Empty, sqlConnection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                ' Dates come from EntryTime when it is set and from the invoice Date otherwise, so
                ' an invoice is placed in the range by when it was entered.
                AppendDateFilters(sql, command, fromDate, toDate, "ISNULL(i.EntryTime, i.[Date])")
                If salesPersonId.HasValue AndAlso salesPersonId.Value > 0 Then
                    sql &= " AND i.SalesPersonId = @SalesPersonId"
                    command.Parameters.AddWithValue("@SalesPersonId", salesPersonId.Value)
                End If
                sql &= " GROUP BY sp.Id, sp.Name ORDER BY SalesAmount DESC, InvoiceCount DESC, sp.Name"
                command.CommandText = sql
                sqlConnection.Open()
                Using reader = command.ExecuteReader()
                    While reader.Read()
                        Dim invoiceCount = Convert.ToInt32(reader("InvoiceCount"), CultureInfo.InvariantCulture)
                        Dim salesAmount = Convert.ToDecimal(reader("SalesAmount"), CultureInfo.InvariantCulture)
                        items.Add(New SalesPersonPerformanceRecord() With {
                            .SalesPersonId = Convert.ToInt32(reader("SalesPersonId"), CultureInfo.InvariantCulture),
                            .SalesPersonName = Convert.ToString(reader("SalesPersonName"), CultureInfo.InvariantCulture),
                            .InvoiceCount = invoiceCount,
                            .SalesAmount = salesAmount,
                            .DiscountAmount = Convert.ToDecimal(reader("DiscountAmount"), CultureInfo.InvariantCulture),
                            .AverageBillAmount = If(invoiceCount <= 0, 0D, Math.Round(salesAmount / invoiceCount, 2, MidpointRounding.AwayFromZero))
                        })
                    End While
                End Using
            End Using
        End Using

        ' Ranks are numbered in the SQL order, by sales amount, then invoice count, then name,
        ' starting at 1.
        Dim rank = 1
        For Each item In items
            item.RankNo = rank
            rank += 1
        Next
        Return items
    End Function

    ''' <summary>
    ''' Only hours that have sales appear, as values 0 to 23 in ascending order, so a day with no
    ''' sales produces no rows at all. The date filter uses the same EntryTime-or-Date expression as
    ''' the grouping.
    ''' </summary>
    Public Function GetHourlySalesReport(ByVal currentUser As UserIdentity, ByVal fromDate As Date?, ByVal toDate As Date?, ByVal loginId As Integer?) As List(Of HourlySalesReportRecord)
        Dim sql As String =
            "SELECT DATEPART(HOUR, ISNULL(i.EntryTime, i.[Date])) AS HourNumber, COUNT(*) AS TransactionCount, ISNULL(SUM(ISNULL(i.Total, 0)), 0) AS SalesAmount " &
            "FROM Invoice01 i " &
            "WHERE i.EnterpriseId = @EnterpriseId AND i.BranchId = @BranchId AND i.InvoiceType = 4 AND ISNULL(i.Deleted, 0) = 0"
        Dim items As New List(Of HourlySalesReportRecord)()
        Using sqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(String.Empty, sqlConnection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                AppendDateFilters(sql, command, fromDate, toDate, "ISNULL(i.EntryTime, i.[Date])")
                If loginId.HasValue AndAlso loginId.Value > 0 Then
                    sql &= " AND i.LoginId = @LoginId"
                    command.Parameters.AddWithValue("@LoginId", loginId.Value)
                End If
                ' An invoice without EntryTime is placed by its Date, so if that Date has no time
                ' part it falls in hour 0.
                sql &= " GROUP BY DATEPART(HOUR, ISNULL(i.EntryTime, i.[Date])) ORDER BY DATEPART(HOUR, ISNULL(i.EntryTime, i.[Date]))"
                command.CommandText = sql
                sqlConnection.Open()
                Using reader = command.ExecuteReader()
                    While reader.Read()
                        Dim hourNumber = Convert.ToInt32(reader("HourNumber"), CultureInfo.InvariantCulture)
                        Dim transactionCount = Convert.ToInt32(reader("TransactionCount"), CultureInfo.InvariantCulture)
                        Dim salesAmount = Convert.ToDecimal(reader("SalesAmount"), CultureInfo.InvariantCulture)
                        ' The hour is padded to two digits, so 9 becomes '09:00'.
                        items.Add(New HourlySalesReportRecord() With {
                            .HourNumber = hourNumber,
                            .HourLabel = hourNumber.ToString("00", CultureInfo.InvariantCulture) & ":00",
                            .TransactionCount = transactionCount,
                            .SalesAmount = salesAmount,
                            .AverageBillAmount = If(transactionCount <= 0, 0D, Math.Round(salesAmount / transactionCount, 2, MidpointRounding.AwayFromZero))
                        })
                    End While
                End Using
            End Using
        End Using
        Return items
    End Function

    Public Function GetInventoryMovementReport(ByVal currentUser As UserIdentity, ByVal fromDate As Date?, ByVal toDate As Date?, ByVal groupId As Integer?, ByVal keyword As String) As List(Of InventoryMovementReportRecord)
        Dim effectiveFromDate = If(fromDate.HasValue, fromDate.Value.Date, Date.Today.AddDays(-30D).Date)
        ' Adding one day to toDate's date makes every entry on toDate count, whatever its time.
        Dim effectiveEnd = If(toDate.HasValue, toDate.Value.Date.AddDays(1D), Date.Today.AddDays(1D).Date)
        ' Opening stock is every movement dated before @FromDate. Purchases, customer returns and
        ' transfers in add to it; sales with their bonus units, supplier returns, damage and
        ' transfers out subtract. Within the range, stock in covers purchases, transfers in and
        ' customer returns, and stock out covers sales, bonus units, supplier returns and
        ' transfers out. Damage in the range is reported on its own as AdjustedQty.
        Dim sql As String =
            "SELECT p.Id, p.Name AS ProductName, ISNULL(p.Barcode, '') AS Barcode, ISNULL(p.UnitOfMeasure, 'Unit') AS UnitOfMeasure, ISNULL(pg.Name, '') AS GroupName, " &
            "ISNULL((SELECT SUM(l.Qty) FROM Invoice11 l INNER JOIN Invoice01 i ON i.EnterpriseId=l.EnterpriseId AND i.BranchId=l.BranchId AND i.Id=l.Id WHERE l.ProductId=p.Id AND i.BranchId=@BranchId AND i.InvoiceType=2 AND ISNULL(l.Deleted,0)=0 AND ISNULL(i.Deleted,0)=0 AND i.[Date] < @FromDate),0) " &
            "- ISNULL((SELECT SUM(l.Qty + ISNULL(l.BonusQty, 0)) FROM Invoice11 l INNER JOIN Invoice01 i ON i.EnterpriseId=l.EnterpriseId AND i.BranchId=l.BranchId AND i.Id=l.Id WHERE l.ProductId=p.Id AND i.BranchId=@BranchId AND i.InvoiceType=4 AND ISNULL(l.Deleted,0)=0 AND ISNULL(i.Deleted,0)=0 AND i.[Date] < @FromDate),0) " &
            "- ISNULL((SELECT SUM(l.Qty) FROM Invoice11 l INNER JOIN Invoice01 i ON i.EnterpriseId=l.EnterpriseId AND i.BranchId=l.BranchId AND i.Id=l.Id WHERE l.ProductId=p.Id AND i.BranchId=@BranchId AND i.InvoiceType=3 AND ISNULL(l.Deleted,0)=0 AND ISNULL(i.Deleted,0)=0 AND i.[Date] < @FromDate),0) " &
            "+ ISNULL((SELECT SUM(l.Qty) FROM Invoice11 l INNER JOIN Invoice01 i ON i.EnterpriseId=l.EnterpriseId AND i.BranchId=l.BranchId AND i.Id=l.Id WHERE l.ProductId=p.Id AND i.BranchId=@BranchId AND i.InvoiceType=5 AND ISNULL(l.Deleted,0)=0 AND ISNULL(i.Deleted,0)=0 AND i.[Date] < @FromDate),0) " &
            "- ISNULL((SELECT SUM(d.Qty) FROM DamageItemLines d INNER JOIN DamageItemHeaders h ON h.EnterpriseId=d.EnterpriseId AND h.BranchId=d.BranchId AND h.Id=d.DamageId WHERE d.ProductId=p.Id AND h.BranchId=@BranchId AND ISNULL(h.Deleted,0)=0 AND h.[Date] < @FromDate),0) " &
            "+ ISNULL((SELECT SUM(t.Qty) FROM InventoryTransferLines t INNER JOIN InventoryTransferHeaders h ON h.EnterpriseId=t.EnterpriseId AND h.FromBranchId=t.FromBranchId AND h.Id=t.TransferId WHERE t.ProductId=p.Id AND h.ToBranchId=@BranchId AND ISNULL(h.Deleted,0)=0 AND h.TransferDate < @FromDate),0) " &
            "- ISNULL((SELECT SUM(t.Qty) FROM InventoryTransferLines t INNER JOIN InventoryTransferHeaders h ON h.EnterpriseId=t.EnterpriseId AND h.FromBranchId=t.FromBranchId AND h.Id=t.TransferId WHERE t.ProductId=p.Id AND h.FromBranchId=@BranchId AND ISNULL(h.Deleted,0)=0 AND h.TransferDate < @FromDate),0) AS OpeningStockQty, " &
            "ISNULL((SELECT SUM(l.Qty) FROM Invoice11 l INNER JOIN Invoice01 i ON i.EnterpriseId=l.EnterpriseId AND i.BranchId=l.BranchId AND i.Id=l.Id WHERE l.ProductId=p.Id AND i.BranchId=@BranchId AND i.InvoiceType=2 AND ISNULL(l.Deleted,0)=0 AND ISNULL(i.Deleted,0)=0 AND i.[Date] >= @FromDate AND i.[Date] < @ToDate),0) " &
            "+ ISNULL((SELECT SUM(t.Qty) FROM InventoryTransferLines t INNER JOIN InventoryTransferHeaders h ON h.EnterpriseId=t.EnterpriseId AND h.FromBranchId=t.FromBranchId AND h.Id=t.TransferId WHERE t.ProductId=p.Id AND h.ToBranchId=@BranchId AND ISNULL(h.Deleted,0)=0 AND h.TransferDate >= @FromDate AND h.TransferDate < @ToDate),0) " &
            "+ ISNULL((SELECT SUM(l.Qty) FROM Invoice11 l INNER JOIN Invoice01 i ON i.EnterpriseId=l.EnterpriseId AND i.BranchId=l.BranchId AND i.Id=l.Id WHERE l.ProductId=p.Id AND i.BranchId=@BranchId AND i.InvoiceType=5 AND ISNULL(l.Deleted,0)=0 AND ISNULL(i.Deleted,0)=0 AND i.[Date] >= @FromDate AND i.[Date] < @ToDate),0) AS StockInQty, " &
            "ISNULL((SELECT SUM(l.Qty) FROM Invoice11 l INNER JOIN Invoice01 i ON i.EnterpriseId=l.EnterpriseId AND i.BranchId=l.BranchId AND i.Id=l.Id WHERE l.ProductId=p.Id AND i.BranchId=@BranchId AND i.InvoiceType=4 AND ISNULL(l.Deleted,0)=0 AND ISNULL(i.Deleted,0)=0 AND i.[Date] >= @FromDate AND i.[Date] < @ToDate),0) " &
            "+ ISNULL((SELECT SUM(ISNULL(l.BonusQty, 0)) FROM Invoice11 l INNER JOIN Invoice01 i ON i.EnterpriseId=l.EnterpriseId AND i.BranchId=l.BranchId AND i.Id=l.Id WHERE l.ProductId=p.Id AND i.BranchId=@BranchId AND i.InvoiceType=4 AND ISNULL(l.Deleted,0)=0 AND ISNULL(i.Deleted,0)=0 AND i.[Date] >= @FromDate AND i.[Date] < @ToDate),0) " &
            "+ ISNULL((SELECT SUM(l.Qty) FROM Invoice11 l INNER JOIN Invoice01 i ON i.EnterpriseId=l.EnterpriseId AND i.BranchId=l.BranchId AND i.Id=l.Id WHERE l.ProductId=p.Id AND i.BranchId=@BranchId AND i.InvoiceType=3 AND ISNULL(l.Deleted,0)=0 AND ISNULL(i.Deleted,0)=0 AND i.[Date] >= @FromDate AND i.[Date] < @ToDate),0) " &
            "+ ISNULL((SELECT SUM(t.Qty) FROM InventoryTransferLines t INNER JOIN InventoryTransferHeaders h ON h.EnterpriseId=t.EnterpriseId AND h.FromBranchId=t.FromBranchId AND h.Id=t.TransferId WHERE t.ProductId=p.Id AND h.FromBranchId=@BranchId AND ISNULL(h.Deleted,0)=0 AND h.TransferDate >= @FromDate AND h.TransferDate < @ToDate),0) AS StockOutQty, " &
            "ISNULL((SELECT SUM(l.Qty) FROM Invoice11 l INNER JOIN Invoice01 i ON i.EnterpriseId=l.EnterpriseId AND i.BranchId=l.BranchId AND i.Id=l.Id WHERE l.ProductId=p.Id AND i.BranchId=@BranchId AND i.InvoiceType=4 AND ISNULL(l.Deleted,0)=0 AND ISNULL(i.Deleted,0)=0 AND i.[Date] >= @FromDate AND i.[Date] < @ToDate),0) AS SoldQty, " &
            "ISNULL((SELECT SUM(ISNULL(l.BonusQty, 0)) FROM Invoice11 l INNER JOIN Invoice01 i ON i.EnterpriseId=l.EnterpriseId AND i.BranchId=l.BranchId AND i.Id=l.Id WHERE l.ProductId=p.Id AND i.BranchId=@BranchId AND i.InvoiceType=4 AND ISNULL(l.Deleted,0)=0 AND ISNULL(i.Deleted,0)=0 AND i.[Date] >= @FromDate AND i.[Date] < @ToDate),0) AS BonusQty, " &
            "ISNULL((SELECT SUM(d.Qty) FROM DamageItemLines d INNER JOIN DamageItemHeaders h ON h.EnterpriseId=d.EnterpriseId AND h.BranchId=d.BranchId AND h.Id=d.DamageId WHERE d.ProductId=p.Id AND h.BranchId=@BranchId AND ISNULL(h.Deleted,0)=0 AND h.[Date] >= @FromDate AND h.[Date] < @ToDate),0) AS AdjustedQty " &
            "FROM Products p LEFT JOIN ProductGroups pg ON pg.EnterpriseId = p.EnterpriseId AND pg.Id = p.GroupId " &
            "WHERE p.EnterpriseId = @EnterpriseId AND ISNULL(p.Deleted,0)=0 AND ISNULL(p.TrackInventory, CASE WHEN ISNULL(p.IsServiceItem, 0)=1 THEN 0 ELSE 1 END) = 1"
        Dim effectiveKeyword = If(keyword, String.Empty).Trim()
        Dim items As New List(Of InventoryMovementReportRecord)()
        Using sqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(String.Empty, sqlConnection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@FromDate", effectiveFromDate)
                command.Parameters.AddWithValue("@ToDate", effectiveEnd)
                ' Only a positive groupId filters; the keyword also matches the group name.
                If groupId.HasValue AndAlso groupId.Value > 0 Then
                    sql &= " AND p.GroupId = @GroupId"
                    command.Parameters.AddWithValue("@GroupId", groupId.Value)
                End If
                If effectiveKeyword.Length > 0 Then
                    sql &= " AND (p.Name LIKE @Search OR ISNULL(p.Barcode,'') LIKE @Search OR ISNULL(pg.Name,'') LIKE @Search)"
                    command.Parameters.AddWithValue("@Search", "%" & effectiveKeyword & "%")
                End If
                sql &= " ORDER BY p.Name"
                command.CommandText = sql
                sqlConnection.Open()
                Using reader = command.ExecuteReader()
                    While reader.Read()
                        Dim openingStockQty = Convert.ToDecimal(reader("OpeningStockQty"), CultureInfo.InvariantCulture)
                        Dim stockInQty = Convert.ToDecimal(reader("StockInQty"), CultureInfo.InvariantCulture)
                        Dim stockOutQty = Convert.ToDecimal(reader("StockOutQty"), CultureInfo.InvariantCulture)
                        Dim bonusQty = Convert.ToDecimal(reader("BonusQty"), CultureInfo.InvariantCulture)
                        Dim adjustedQty = Convert.ToDecimal(reader("AdjustedQty"), CultureInfo.InvariantCulture)
                        ' Example: opening 50, stock in 20, stock out 30 and 2 damaged give a
                        ' closing stock of 38. SoldQty and BonusQty are already inside StockOutQty
                        ' and are shown only for detail, so they must not be subtracted again.
                        Dim closingStockQty = openingStockQty + stockInQty - stockOutQty - adjustedQty
                        items.Add(New InventoryMovementReportRecord() With {
                            .ProductId = Convert.ToInt32(reader("Id"), CultureInfo.InvariantCulture),
                            .ProductName = Convert.ToString(reader("ProductName"), CultureInfo.InvariantCulture),
                            .Barcode = Convert.ToString(reader("Barcode"), CultureInfo.InvariantCulture),
                            .UnitOfMeasure = Convert.ToString(reader("UnitOfMeasure"), CultureInfo.InvariantCulture),
                            .GroupName = Convert.ToString(reader("GroupName"), CultureInfo.InvariantCulture),
                            .OpeningStockQty = openingStockQty,
                            .StockInQty = stockInQty,
                            .StockOutQty = stockOutQty,
                            .SoldQty = Convert.ToDecimal(reader("SoldQty"), CultureInfo.InvariantCulture),
                            .BonusQty = bonusQty,
                            .AdjustedQty = adjustedQty,
                            .ClosingStockQty = closingStockQty
                        })
                    End While
                End Using
            End Using
        End Using
        Return items
    End Function


    ''' <summary>
    ''' Uses the same default range and opening-stock formula as GetInventoryMovementReport, but
    ''' reports each kind of movement separately and adds sale values.
    ''' </summary>
    Public Function GetInventorySalesAnalysisReport(ByVal currentUser As UserIdentity, ByVal fromDate As Date?, ByVal toDate As Date?, ByVal groupId As Integer?, ByVal keyword As String) As List(Of InventorySalesAnalysisReportRecord)
        Dim effectiveFromDate = If(fromDate.HasValue, fromDate.Value.Date, Date.Today.AddDays(-30D).Date)
        Dim effectiveEnd = If(toDate.HasValue, toDate.Value.Date.AddDays(1D), Date.Today.AddDays(1D).Date)
        ' NetSaleValue is the line Amount of sales minus the line Amount of customer returns
        ' within the range. TodaySaleValue ignores the range and uses the database server's
        ' current date, so it can be non-zero even when the range leaves out today.
        Dim sql As String =
            "SELECT p.Id, p.Name AS ProductName, ISNULL(p.Barcode, '') AS Barcode, ISNULL(p.UnitOfMeasure, 'Unit') AS UnitOfMeasure, ISNULL(p.SalePrice, 0) AS SalePrice, ISNULL(p.PurchasePrice, 0) AS PurchasePrice, " &
            "ISNULL((SELECT SUM(l.Qty) FROM Invoice11 l INNER JOIN Invoice01 i ON i.EnterpriseId=l.EnterpriseId AND i.BranchId=l.BranchId AND i.Id=l.Id WHERE l.ProductId=p.Id AND i.BranchId=@BranchId AND i.InvoiceType=2 AND ISNULL(l.Deleted,0)=0 AND ISNULL(i.Deleted,0)=0 AND i.[Date] < @FromDate),0) " &
            "- ISNULL((SELECT SUM(l.Qty + ISNULL(l.BonusQty, 0)) FROM Invoice11 l INNER JOIN Invoice01 i ON i.EnterpriseId=l.EnterpriseId AND i.BranchId=l.BranchId AND i.Id=l.Id WHERE l.ProductId=p.Id AND i.BranchId=@BranchId AND i.InvoiceType=4 AND ISNULL(l.Deleted,0)=0 AND ISNULL(i.Deleted,0)=0 AND i.[Date] < @FromDate),0) " &
            "- ISNULL((SELECT SUM(l.Qty) FROM Invoice11 l INNER JOIN Invoice01 i ON i.EnterpriseId=l.EnterpriseId AND i.BranchId=l.BranchId AND i.Id=l.Id WHERE l.ProductId=p.Id AND i.BranchId=@BranchId AND i.InvoiceType=3 AND ISNULL(l.Deleted,0)=0 AND ISNULL(i.Deleted,0)=0 AND i.[Date] < @FromDate),0) " &
            "+ ISNULL((SELECT SUM(l.Qty) FROM Invoice11 l INNER JOIN Invoice01 i ON i.EnterpriseId=l.EnterpriseId AND i.BranchId=l.BranchId AND i.Id=l.Id WHERE l.ProductId=p.Id AND i.BranchId=@BranchId AND i.InvoiceType=5 AND ISNULL(l.Deleted,0)=0 AND ISNULL(i.Deleted,0)=0 AND i.[Date] < @FromDate),0) " &
            "- ISNULL((SELECT SUM(d.Qty) FROM DamageItemLines d INNER JOIN DamageItemHeaders h ON h.EnterpriseId=d.EnterpriseId AND h.BranchId=d.BranchId AND h.Id=d.DamageId WHERE d.ProductId=p.Id AND h.BranchId=@BranchId AND ISNULL(h.Deleted,0)=0 AND h.[Date] < @FromDate),0) " &
            "+ ISNULL((SELECT SUM(t.Qty) FROM InventoryTransferLines t INNER JOIN InventoryTransferHeaders h ON h.EnterpriseId=t.EnterpriseId AND h.FromBranchId=t.FromBranchId AND h.Id=t.TransferId WHERE t.ProductId=p.Id AND h.ToBranchId=@BranchId AND ISNULL(h.Deleted,0)=0 AND h.TransferDate < @FromDate),0) " &
            "- ISNULL((SELECT SUM(t.Qty) FROM InventoryTransferLines t INNER JOIN InventoryTransferHeaders h ON h.EnterpriseId=t.EnterpriseId AND h.FromBranchId=t.FromBranchId AND h.Id=t.TransferId WHERE t.ProductId=p.Id AND h.FromBranchId=@BranchId AND ISNULL(h.Deleted,0)=0 AND h.TransferDate < @FromDate),0) AS OpeningQty, " &
            "ISNULL((SELECT SUM(l.Qty) FROM Invoice11 l INNER JOIN Invoice01 i ON i.EnterpriseId=l.EnterpriseId AND i.BranchId=l.BranchId AND i.Id=l.Id WHERE l.ProductId=p.Id AND i.BranchId=@BranchId AND i.InvoiceType=2 AND ISNULL(l.Deleted,0)=0 AND ISNULL(i.Deleted,0)=0 AND i.[Date] >= @FromDate AND i.[Date] < @ToDate),0) AS PurchaseQty, " &
            "ISNULL((SELECT SUM(l.Qty) FROM Invoice11 l INNER JOIN Invoice01 i ON i.EnterpriseId=l.EnterpriseId AND i.BranchId=l.BranchId AND i.Id=l.Id WHERE l.ProductId=p.Id AND i.BranchId=@BranchId AND i.InvoiceType=3 AND ISNULL(l.Deleted,0)=0 AND ISNULL(i.Deleted,0)=0 AND i.[Date] >= @FromDate AND i.[Date] < @ToDate),0) AS PurchaseReturnQty, " &
            "ISNULL((SELECT SUM(l.Qty) FROM Invoice11 l INNER JOIN Invoice01 i ON i.EnterpriseId=l.EnterpriseId AND i.BranchId=l.BranchId AND i.Id=l.Id WHERE l.ProductId=p.Id AND i.BranchId=@BranchId AND i.InvoiceType=4 AND ISNULL(l.Deleted,0)=0 AND ISNULL(i.Deleted,0)=0 AND i.[Date] >= @FromDate AND i.[Date] < @ToDate),0) AS SaleQty, " &
            "ISNULL((SELECT SUM(ISNULL(l.BonusQty, 0)) FROM Invoice11 l INNER JOIN Invoice01 i ON i.EnterpriseId=l.EnterpriseId AND i.BranchId=l.BranchId AND i.Id=l.Id WHERE l.ProductId=p.Id AND i.BranchId=@BranchId AND i.InvoiceType=4 AND ISNULL(l.Deleted,0)=0 AND ISNULL(i.Deleted,0)=0 AND i.[Date] >= @FromDate AND i.[Date] < @ToDate),0) AS BonusQty, " &
            "ISNULL((SELECT SUM(l.Qty) FROM Invoice11 l INNER JOIN Invoice01 i ON i.EnterpriseId=l.EnterpriseId AND i.BranchId=l.BranchId AND i.Id=l.Id WHERE l.ProductId=p.Id AND i.BranchId=@BranchId AND i.InvoiceType=5 AND ISNULL(l.Deleted,0)=0 AND ISNULL(i.Deleted,0)=0 AND i.[Date] >= @FromDate AND i.[Date] < @ToDate),0) AS SaleReturnQty, " &
            "ISNULL((SELECT SUM(ISNULL(l.Amount, 0)) FROM Invoice11 l INNER JOIN Invoice01 i ON i.EnterpriseId=l.EnterpriseId AND i.BranchId=l.BranchId AND i.Id=l.Id WHERE l.ProductId=p.Id AND i.BranchId=@BranchId AND i.InvoiceType=4 AND ISNULL(l.Deleted,0)=0 AND ISNULL(i.Deleted,0)=0 AND i.[Date] >= @FromDate AND i.[Date] < @ToDate),0) " &
            "- ISNULL((SELECT SUM(ISNULL(l.Amount, 0)) FROM Invoice11 l INNER JOIN Invoice01 i ON i.EnterpriseId=l.EnterpriseId AND i.BranchId=l.BranchId AND i.Id=l.Id WHERE l.ProductId=p.Id AND i.BranchId=@BranchId AND i.InvoiceType=5 AND ISNULL(l.Deleted,0)=0 AND ISNULL(i.Deleted,0)=0 AND i.[Date] >= @FromDate AND i.[Date] < @ToDate),0) AS NetSaleValue, " &
            "ISNULL((SELECT SUM(ISNULL(l.Amount, 0)) FROM Invoice11 l INNER JOIN Invoice01 i ON i.EnterpriseId=l.EnterpriseId AND i.BranchId=l.BranchId AND i.Id=l.Id WHERE l.ProductId=p.Id AND i.BranchId=@BranchId AND i.InvoiceType=4 AND ISNULL(l.Deleted,0)=0 AND ISNULL(i.Deleted,0)=0 AND CAST(i.[Date] AS date)=CAST(GETDATE() AS date)),0) AS TodaySaleValue, " &
            "ISNULL((SELECT SUM(d.Qty) FROM DamageItemLines d INNER JOIN DamageItemHeaders h ON h.EnterpriseId=d.EnterpriseId AND h.BranchId=d.BranchId AND h.Id=d.DamageId WHERE d.ProductId=p.Id AND h.BranchId=@BranchId AND ISNULL(h.Deleted,0)=0 AND h.[Date] >= @FromDate AND h.[Date] < @ToDate),0) AS DamageQty, " &
            "ISNULL((SELECT SUM(t.Qty) FROM InventoryTransferLines t INNER JOIN InventoryTransferHeaders h ON h.EnterpriseId=t.EnterpriseId AND h.FromBranchId=t.FromBranchId AND h.Id=t.TransferId WHERE t.ProductId=p.Id AND h.ToBranchId=@BranchId AND ISNULL(h.Deleted,0)=0 AND h.TransferDate >= @FromDate AND h.TransferDate < @ToDate),0) AS TransferInQty, " &
            "ISNULL((SELECT SUM(t.Qty) FROM InventoryTransferLines t INNER JOIN InventoryTransferHeaders h ON h.EnterpriseId=t.EnterpriseId AND h.FromBranchId=t.FromBranchId AND h.Id=t.TransferId WHERE t.ProductId=p.Id AND h.FromBranchId=@BranchId AND ISNULL(h.Deleted,0)=0 AND h.TransferDate >= @FromDate AND h.TransferDate < @ToDate),0) AS TransferOutQty " &
            "FROM Products p WHERE p.EnterpriseId=@EnterpriseId AND ISNULL(p.Deleted,0)=0 AND ISNULL(p.TrackInventory, CASE WHEN ISNULL(p.IsServiceItem, 0)=1 THEN 0 ELSE 1 END)=1"
        Dim effectiveKeyword = If(keyword, String.Empty).Trim()
        Dim items As New List(Of InventorySalesAnalysisReportRecord)()
        Using sqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(String.Empty, sqlConnection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@FromDate", effectiveFromDate)
                command.Parameters.AddWithValue("@ToDate", effectiveEnd)
                If groupId.HasValue AndAlso groupId.Value > 0 Then
                    sql &= " AND p.GroupId=@GroupId"
                    command.Parameters.AddWithValue("@GroupId", groupId.Value)
                End If
                If effectiveKeyword.Length > 0 Then
                    sql &= " AND (p.Name LIKE @Search OR ISNULL(p.Barcode,'') LIKE @Search OR ISNULL(p.ProductCode,'') LIKE @Search)"
                    command.Parameters.AddWithValue("@Search", "%" & effectiveKeyword & "%")
                End If
                sql &= " ORDER BY p.Name"
                command.CommandText = sql
                sqlConnection.Open()
                Using reader = command.ExecuteReader()
                    While reader.Read()
                        Dim openingQty = Convert.ToDecimal(reader("OpeningQty"), CultureInfo.InvariantCulture)
                        Dim purchaseQty = Convert.ToDecimal(reader("PurchaseQty"), CultureInfo.InvariantCulture)
                        Dim purchaseReturnQty = Convert.ToDecimal(reader("PurchaseReturnQty"), CultureInfo.InvariantCulture)
                        Dim saleQty = Convert.ToDecimal(reader("SaleQty"), CultureInfo.InvariantCulture)
                        Dim saleReturnQty = Convert.ToDecimal(reader("SaleReturnQty"), CultureInfo.InvariantCulture)
                        Dim bonusQty = Convert.ToDecimal(reader("BonusQty"), CultureInfo.InvariantCulture)
                        Dim damageQty = Convert.ToDecimal(reader("DamageQty"), CultureInfo.InvariantCulture)
                        Dim transferInQty = Convert.ToDecimal(reader("TransferInQty"), CultureInfo.InvariantCulture)
                        Dim transferOutQty = Convert.ToDecimal(reader("TransferOutQty"), CultureInfo.InvariantCulture)
                        ' GoodsAvailableQty counts only opening stock plus purchases in the range.
                        ' Customer returns and transfers in are left out of it, though they do
                        ' enter closingQty.
                        Dim goodsAvailableQty = openingQty + purchaseQty
                        Dim netSaleQty = saleQty - saleReturnQty
                        ' Example: opening 20, 30 purchased, 2 returned to suppliers, 25 sold with
                        ' 1 bonus, 3 returned by customers, 1 damaged, 5 in and 4 out gives 20 +
                        ' 30 − 2 − 25 − 1 + 3 − 1 + 5 − 4 = 25. At a purchase price of 12 that is
                        ' a cost value of 300.
                        Dim closingQty = openingQty + purchaseQty - purchaseReturnQty - saleQty - bonusQty + saleReturnQty - damageQty + transferInQty - transferOutQty
                        Dim salePrice = Convert.ToDecimal(reader("SalePrice"), CultureInfo.InvariantCulture)
                        Dim purchasePrice = Convert.ToDecimal(reader("PurchasePrice"), CultureInfo.InvariantCulture)
                        items.Add(New InventorySalesAnalysisReportRecord() With {
                            .ProductId = Convert.ToInt32(reader("Id"), CultureInfo.InvariantCulture),
                            .ProductName = Convert.ToString(reader("ProductName"), CultureInfo.InvariantCulture),
                            .Barcode = Convert.ToString(reader("Barcode"), CultureInfo.InvariantCulture),
                            .UnitOfMeasure = Convert.ToString(reader("UnitOfMeasure"), CultureInfo.InvariantCulture),
                            .SalePrice = salePrice,
                            .OpeningQty = openingQty,
                            .PurchaseQty = purchaseQty,
                            .PurchaseReturnQty = purchaseReturnQty,
                            .GoodsAvailableQty = goodsAvailableQty,
                            .SaleQty = saleQty,
                            .SaleReturnQty = saleReturnQty,
                            .NetSaleQty = netSaleQty,
                            .BonusQty = bonusQty,
                            .NetSaleValue = Convert.ToDecimal(reader("NetSaleValue"), CultureInfo.InvariantCulture),
                            .TodaySaleValue = Convert.ToDecimal(reader("TodaySaleValue"), CultureInfo.InvariantCulture),
                            .ClosingQty = closingQty,
                            .ClosingQtyCostValue = Math.Round(closingQty * purchasePrice, 2, MidpointRounding.AwayFromZero),
                            .ClosingQtySaleValue = Math.Round(closingQty * salePrice, 2, MidpointRounding.AwayFromZero)
                        })
                    End While
                End Using
            End Using
        End Using
        Return items
    End Function

    ''' <summary>
    ''' Search for products to print labels: at most 100 live products of the enterprise, sorted by
    ''' name, regardless of branch. Each Value is the product Id as text, for use with
    ''' GetBarcodeProductById.
    ''' </summary>
    Public Function GetBarcodeProducts(ByVal currentUser As UserIdentity, ByVal keyword As String) As List(Of LookupOption)
        Dim sql As String =
            "SELECT TOP 100 p.Id, p.Name, ISNULL(p.Barcode, '') AS Barcode, ISNULL(p.SalePrice, 0) AS SalePrice " &
            "FROM Products p WHERE p.EnterpriseId = @EnterpriseId AND ISNULL(p.Deleted, 0) = 0"

        Dim effectiveKeyword = If(keyword, String.Empty).Trim()
        If effectiveKeyword.Length > 0 Then
            sql &= " AND (p.Name LIKE @Search OR ISNULL(p.ProductCode, '') LIKE @Search OR ISNULL(p.Barcode, '') LIKE @Search)"
        End If
        sql &= " ORDER BY p.Name"

        Dim items As New List(Of LookupOption)()
        Using sqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, sqlConnection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                If effectiveKeyword.Length > 0 Then
                    command.Parameters.AddWithValue("@Search", "%" & effectiveKeyword & "%")
                End If
                sqlConnection.Open()

                Using reader = command.ExecuteReader()
                    While reader.Read()
                        ' The label joins name, barcode and price. With N2 and the invariant
                        ' culture a price of 1234.5 shows as '1,234.50'.
                        items.Add(New LookupOption() With {
                            .Value = Convert.ToString(reader("Id")),
                            .Label = Convert.ToString(reader("Name")) & " | " & Convert.ToString(reader("Barcode")) & " | " & Convert.ToDecimal(reader("SalePrice")).ToString("N2", CultureInfo.InvariantCulture)
                        })
                    End While
                End Using
            End Using
        End Using
        Return items
    End Function

    ''' <summary>
    ''' Returns Nothing when the id does not exist in the enterprise or the product is deleted, so
    ''' callers must check the result.
    ''' </summary>
    Public Function GetBarcodeProductById(ByVal currentUser As UserIdentity, ByVal productId As Integer) As BarcodePrintItemRecord
        Dim sql As String =
            "SELECT TOP 1 Id, Name, ISNULL(Barcode, '') AS Barcode, ISNULL(SalePrice, 0) AS SalePrice " &
            "FROM Products WHERE EnterpriseId = @EnterpriseId AND Id = @Id AND ISNULL(Deleted, 0) = 0"

        Using sqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, sqlConnection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@Id", productId)
                sqlConnection.Open()

                Using reader = command.ExecuteReader()
                    If Not reader.Read() Then
                        Return Nothing
                    End If

                    Return New BarcodePrintItemRecord() With {
                        .ProductId = Convert.ToInt32(reader("Id")),
                        .ProductName = Convert.ToString(reader("Name")),
                        .Barcode = Convert.ToString(reader("Barcode")),
                        .SalePrice = Convert.ToDecimal(reader("SalePrice"))
                    }
                End Using
            End Using
        End Using
    End Function

    Private Function GetLedgerEntries(ByVal currentUser As UserIdentity, ByVal accountId As Integer, ByVal fromDate As Date?, ByVal toDate As Date?, ByVal baseSql As String, ByVal debitMinusCredit As Boolean) As List(Of LedgerEntryRecord)
        ' Wrapping baseSql as the derived table 'ledger' lets the date filter and ORDER BY use the
        ' UNION's column names, and WHERE 1 = 1 lets the filter begin with AND. baseSql may use
        ' only @EnterpriseId, @BranchId, @AccountId and @ToDate, the parameters this method adds.
        Dim sql As String = "SELECT * FROM (" & baseSql & ") ledger WHERE 1 = 1"
        Dim entries As New List(Of LedgerEntryRecord)()

        Using sqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(String.Empty, sqlConnection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@AccountId", accountId)
                ' Entries before the from date are read too, to carry the balance forward.
                AppendDateFilters(sql, command, Nothing, toDate, "ledger.EntryDate")
                ' The balance is accumulated in this order, so each row's balance depends on it.
                ' Entries on the same date are ordered by DocumentNo, compared as text.
                sql &= " ORDER BY ledger.EntryDate, ledger.DocumentNo"
                command.CommandText = sql

                sqlConnection.Open()
                Using reader = command.ExecuteReader()
                    ' The opening balance is read on a separate connection while this reader stays
                    ' open, debit-positive as stored, so a supplier's is turned to credit-positive.
                    ' Entries then accumulate on top of it in the order returned; those before the
                    ' from date are added to the balance but not listed.
                    Dim runningBalance = If(debitMinusCredit, 1D, -1D) * GetLedgerOpeningBalance(currentUser, accountId)
                    While reader.Read()
                        Dim debitAmount = Convert.ToDecimal(reader("DebitAmount"))
                        Dim creditAmount = Convert.ToDecimal(reader("CreditAmount"))
                        ' With debitMinusCredit True this adds debit − credit; with False it adds
                        ' credit − debit.
                        runningBalance += If(debitMinusCredit, debitAmount - creditAmount, creditAmount - debitAmount)
                        ' Example: opening 0, a 300 debit dated before fromDate and a 100 debit
                        ' inside the range lists only the second row, with balance 400. Entries on
                        ' the from date itself are listed.
                        If fromDate.HasValue AndAlso Convert.ToDateTime(reader("EntryDate")) < fromDate.Value.Date Then Continue While

                        entries.Add(New LedgerEntryRecord() With {
                            .EntryDate = Convert.ToDateTime(reader("EntryDate")),
                            .SourceType = Convert.ToString(reader("SourceType")),
                            .InvoiceId = If(reader("InvoiceId") Is DBNull.Value, 0, Convert.ToInt32(reader("InvoiceId"))),
                            .MobileNo = Convert.ToString(reader("MobileNo")),
                            .DocumentNo = Convert.ToString(reader("DocumentNo")),
                            .ReferenceNo = Convert.ToString(reader("ReferenceNo")),
                            .Description = Convert.ToString(reader("Description")),
                            .DebitAmount = debitAmount,
                            .CreditAmount = creditAmount,
                            .RunningBalance = runningBalance
                        })
                    End While
                End Using
            End Using
        End Using

        Return entries
    End Function

    ''' <summary>
    ''' The inner join to lines and HAVING SUM(Tax) &gt; 0 keep only invoices that have at least one
    ''' live line and a positive total tax. GstPercent is the highest line rate, so an invoice with
    ''' lines at 5 and 12 percent shows 12. SourceDocumentNo is the serial of the Invoice01 row
    ''' whose Id equals this invoice's InvoiceId, or empty when there is none.
    ''' </summary>
    Private Function GetGstTransactionReport(ByVal currentUser As UserIdentity, ByVal invoiceType As Integer, ByVal fromDate As Date?, ByVal toDate As Date?, ByVal keyword As String) As List(Of GstTransactionReportRecord)
        Dim sql As String = "SELECT i.Id, i.SerialId, i.[Date], ISNULL(i.CustomerName, ISNULL(a.Name, 'Walk-in Customer')) AS CustomerName, ISNULL(i.ManualInvoiceNo, '') AS ManualInvoiceNo, ISNULL(MAX(d.TaxPer), 0) AS GstPercent, ISNULL(SUM(d.Tax), 0) AS GstAmount, ISNULL(i.Total, 0) AS TotalAmount, ISNULL(l.LoginName, '') AS LoginName, ISNULL(CAST(source.SerialId AS nvarchar(30)), '') AS SourceDocumentNo FROM Invoice01 i INNER JOIN Invoice11 d ON d.EnterpriseId = i.EnterpriseId AND d.BranchId = i.BranchId AND d.Id = i.Id AND d.InvoiceType = i.InvoiceType AND ISNULL(d.Deleted, 0) = 0 LEFT JOIN Invoice01 source ON source.EnterpriseId = i.EnterpriseId AND source.BranchId = i.BranchId AND source.Id = i.InvoiceId LEFT JOIN Accounts a ON a.EnterpriseId = i.EnterpriseId AND a.BranchId = i.BranchId AND a.Id = i.AccountId LEFT JOIN Logins l ON l.EnterpriseId = i.EnterpriseId AND l.BranchId = i.BranchId AND l.LoginId = i.LoginId WHERE i.EnterpriseId = @EnterpriseId AND i.BranchId = @BranchId AND i.InvoiceType = @InvoiceType AND ISNULL(i.Deleted, 0) = 0 GROUP BY i.Id, i.SerialId, i.[Date], i.CustomerName, a.Name, i.ManualInvoiceNo, i.Total, l.LoginName, source.SerialId HAVING ISNULL(SUM(d.Tax), 0) > 0"
        Dim items As New List(Of GstTransactionReportRecord)()
        Dim effectiveKeyword = If(keyword, String.Empty).Trim()

        Using sqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(String.Empty, sqlConnection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@InvoiceType", invoiceType)
                ' This statement ends in HAVING, so the date and keyword conditions appended below
                ' become part of HAVING rather than WHERE. That works only because every column
                ' they use is in the GROUP BY list. Any new filter must also use grouped columns
                ' or be moved into the WHERE text.
                AppendDateFilters(sql, command, fromDate, toDate, "i.[Date]")
                If effectiveKeyword.Length > 0 Then
                    sql &= " AND (CAST(i.SerialId AS nvarchar(20)) LIKE @Search OR ISNULL(i.ManualInvoiceNo, '') LIKE @Search OR ISNULL(i.CustomerName, '') LIKE @Search OR ISNULL(a.Name, '') LIKE @Search OR ISNULL(l.LoginName, '') LIKE @Search OR ISNULL(CAST(source.SerialId AS nvarchar(30)), '') LIKE @Search)"
                    command.Parameters.AddWithValue("@Search", "%" & effectiveKeyword & "%")
                End If
                sql &= " ORDER BY i.[Date] DESC, i.SerialId DESC"
                command.CommandText = sql

                sqlConnection.Open()
                Using reader = command.ExecuteReader()
                    While reader.Read()
                        items.Add(New GstTransactionReportRecord() With {
                            .InvoiceId = Convert.ToInt32(reader("Id")),
                            .SerialId = Convert.ToInt32(reader("SerialId")),
                            .InvoiceDate = Convert.ToDateTime(reader("Date")),
                            .CustomerName = Convert.ToString(reader("CustomerName")),
                            .ManualInvoiceNo = Convert.ToString(reader("ManualInvoiceNo")),
                            .SourceDocumentNo = Convert.ToString(reader("SourceDocumentNo")),
                            .GstPercent = Convert.ToDecimal(reader("GstPercent")),
                            .GstAmount = Convert.ToDecimal(reader("GstAmount")),
                            .TotalAmount = Convert.ToDecimal(reader("TotalAmount")),
                            .LoginName = Convert.ToString(reader("LoginName"))
                        })
                    End While
                End Using
            End Using
        End Using

        Return items
    End Function

    ''' <summary>
    ''' Week labels read 'Week 7, ' followed by the year, built from the SQL year and ISO week
    ''' number. Month and day labels are formatted from PeriodStart as 'MMM yyyy' and 'dd-MMM-yyyy'
    ''' in the invariant culture. trendMode must already be lower-case, as GetSalesSummaryTrend
    ''' passes it.
    ''' </summary>
    Private Shared Function BuildTrendLabel(ByVal trendMode As String, ByVal periodYear As Integer, ByVal periodNumber As Integer, ByVal periodStart As Date) As String
        Select Case trendMode
            Case "week"
                Return "Week " & periodNumber.ToString(CultureInfo.InvariantCulture) & ", " & periodYear.ToString(CultureInfo.InvariantCulture)
            Case "month"
                Return periodStart.ToString("MMM yyyy", CultureInfo.InvariantCulture)
            Case Else
                Return periodStart.ToString("dd-MMM-yyyy", CultureInfo.InvariantCulture)
        End Select
    End Function


    ''' <summary>
    ''' Appends the date range on aliasName.[Date] plus optional login, customer and payment-method
    ''' equality tests, each with its parameter. Only positive ids filter, so null, 0 or negative
    ''' means 'any'. Because sql is ByRef, the caller's string grows in place, and it must still be
    ''' in its WHERE clause when this runs.
    ''' </summary>
    Private Sub AppendSalesHeaderFilters(ByRef sql As String, ByVal command As SqlCommand, ByVal fromDate As Date?, ByVal toDate As Date?, ByVal aliasName As String, ByVal loginId As Integer?, ByVal customerId As Integer?, ByVal paymentMethodId As Integer?)
        AppendDateFilters(sql, command, fromDate, toDate, aliasName & ".[Date]")
        If loginId.HasValue AndAlso loginId.Value > 0 Then
            sql &= " AND " & aliasName & ".LoginId = @LoginId"
            command.Parameters.AddWithValue("@LoginId", loginId.Value)
        End If
        If customerId.HasValue AndAlso customerId.Value > 0 Then
            sql &= " AND " & aliasName & ".AccountId = @CustomerId"
            command.Parameters.AddWithValue("@CustomerId", customerId.Value)
        End If
        If paymentMethodId.HasValue AndAlso paymentMethodId.Value > 0 Then
            ' ISNULL makes invoices without a payment account compare as 0. Only positive ids
            ' reach this line, so those invoices are excluded.
            sql &= " AND ISNULL(" & aliasName & ".PaymentAccountId, 0) = @PaymentMethodId"
            command.Parameters.AddWithValue("@PaymentMethodId", paymentMethodId.Value)
        End If
    End Sub

    ''' <summary>
    ''' Both bounds use the date part only. fromDate is inclusive from midnight, and toDate becomes
    ''' an exclusive bound at the next midnight, so a toDate of 15:30 still includes everything
    ''' dated that day. The parameter names are fixed, so this can run at most once per command;
    ''' statements that need several date pairs use ApplyInlineDateFilter with prefixes.
    ''' </summary>
    Private Sub AppendDateFilters(ByRef sql As String, ByVal command As SqlCommand, ByVal fromDate As Date?, ByVal toDate As Date?, ByVal columnName As String)
        If fromDate.HasValue Then
            sql &= " AND " & columnName & " >= @FromDate"
            command.Parameters.AddWithValue("@FromDate", fromDate.Value.Date)
        End If
        If toDate.HasValue Then
            sql &= " AND " & columnName & " < @ToDate"
            command.Parameters.AddWithValue("@ToDate", toDate.Value.Date.AddDays(1D))
        End If
    End Sub

    Private Function ApplyInlineDateFilter(ByVal sql As String, ByVal command As SqlCommand, ByVal fromDate As Date?, ByVal toDate As Date?, ByVal token As String, ByVal columnName As String, ByVal prefix As String) As String
        Dim clause As String = String.Empty
        If fromDate.HasValue Then
            clause &= " AND " & columnName & " >= @" & prefix & "FromDate"
            command.Parameters.AddWithValue("@" & prefix & "FromDate", fromDate.Value.Date)
        End If
        If toDate.HasValue Then
            clause &= " AND " & columnName & " < @" & prefix & "ToDate"
            command.Parameters.AddWithValue("@" & prefix & "ToDate", toDate.Value.Date.AddDays(1D))
        End If
        Return sql.Replace(token, clause)
    End Function

    ''' <summary>
    ''' Returns, for each month number from 1 to 12, the average of that month's sales totals across
    ''' the years included. Only year-months with at least one invoice form a MonthlySales row.
    ''' March totals of 1,200 and 1,800 in two years therefore give 1,500, and a year with no March
    ''' invoices is not counted as zero. Months never sold are missing, and the caller reads them as
    ''' zero.
    ''' </summary>
    Private Function GetHistoricalForecastAmounts(ByVal currentUser As UserIdentity, ByVal customerIds As List(Of Integer), ByVal yearSelectionMode As String, ByVal selectedYears As List(Of Integer)) As Dictionary(Of Integer, Decimal)
        Dim sql As String = "WITH MonthlySales AS (SELECT YEAR(i.[Date]) AS SalesYear, MONTH(i.[Date]) AS SalesMonth, SUM(ISNULL(i.Total,0)) AS MonthlyTotal FROM Invoice01 i WHERE i.EnterpriseId=@EnterpriseId AND i.BranchId=@BranchId AND i.InvoiceType=4 AND ISNULL(i.Deleted,0)=0"
        If customerIds IsNot Nothing AndAlso customerIds.Count > 0 Then
            ' The placeholders @CustomerId0, @CustomerId1 and so on are built from list positions.
            ' The loop below adds the values under the same names, so the two must stay aligned by
            ' index.
            sql &= " AND i.AccountId IN (" & String.Join(",", customerIds.Select(Function(item, index) "@CustomerId" & index.ToString(CultureInfo.InvariantCulture))) & ")"
        End If
        ' The year list is used only for SPECIFIC (case-insensitive) with at least one year. Any
        ' other mode averages over every year on record.
        If String.Equals(yearSelectionMode, "SPECIFIC", StringComparison.OrdinalIgnoreCase) AndAlso selectedYears IsNot Nothing AndAlso selectedYears.Count > 0 Then
            sql &= " AND YEAR(i.[Date]) IN (" & String.Join(",", selectedYears.Select(Function(item, index) "@Year" & index.ToString(CultureInfo.InvariantCulture))) & ")"
        End If
        sql = sql & " GROUP BY YEAR(i.[Date]), MONTH(i.[Date]) ) SELECT SalesMonth, AVG(MonthlyTotal) AS ForecastAmount FROM MonthlySales GROUP BY SalesMonth"

        Dim items As New Dictionary(Of Integer, Decimal)()
        Using sqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, sqlConnection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                ' An empty list adds no parameters, which matches the missing IN clause.
                If customerIds IsNot Nothing Then
                    For index = 0 To customerIds.Count - 1
                        command.Parameters.AddWithValue("@CustomerId" & index.ToString(CultureInfo.InvariantCulture), customerIds(index))
                    Next
                End If
                If String.Equals(yearSelectionMode, "SPECIFIC", StringComparison.OrdinalIgnoreCase) AndAlso selectedYears IsNot Nothing Then
                    For index = 0 To selectedYears.Count - 1
                        command.Parameters.AddWithValue("@Year" & index.ToString(CultureInfo.InvariantCulture), selectedYears(index))
                    Next
                End If

                sqlConnection.Open()
                Using reader = command.ExecuteReader()
                    While reader.Read()
                        ' One row per month number comes back, so each key is assigned once.
                        items(Convert.ToInt32(reader("SalesMonth"), CultureInfo.InvariantCulture)) = Convert.ToDecimal(reader("ForecastAmount"), CultureInfo.InvariantCulture)
                    End While
                End Using
            End Using
        End Using
        Return items
    End Function

    ''' <summary>
    ''' Spreads each live investment's expected sales, InvestedAmount × ExpectedSalesMultiple,
    ''' evenly over the months of its period. The shares are then totalled per month over the
    ''' twelve-month window starting next month. The multiple comes from the linked benchmark, else
    ''' from the branch's lowest-Id active default benchmark, else 0. A multiple of 0 makes the
    ''' investment contribute nothing.
    ''' </summary>
    Private Function GetInvestmentForecastAmounts(ByVal currentUser As UserIdentity, ByVal customerIds As List(Of Integer)) As Dictionary(Of Date, Decimal)
        ' The period start falls back to InvestmentDate and the end falls back to the start. An
        ' investment with neither period date therefore counts as a one-month period in the month
        ' it was made.
        Dim sql As String = "SELECT ci.AccountId, ISNULL(ci.PeriodStartDate, ci.InvestmentDate) AS PeriodStartDate, ISNULL(ci.PeriodEndDate, ISNULL(ci.PeriodStartDate, ci.InvestmentDate)) AS PeriodEndDate, ci.InvestedAmount, ISNULL(b.ExpectedSalesMultiple, ISNULL(defaultb.ExpectedSalesMultiple, 0)) AS ExpectedSalesMultiple FROM CustomerInvestments ci LEFT JOIN CustomerInvestmentBenchmarks b ON b.EnterpriseId=ci.EnterpriseId AND b.BranchId=ci.BranchId AND b.Id=ci.BenchmarkId AND ISNULL(b.Deleted,0)=0 OUTER APPLY (SELECT TOP 1 db.ExpectedSalesMultiple FROM CustomerInvestmentBenchmarks db WHERE db.EnterpriseId=ci.EnterpriseId AND db.BranchId=ci.BranchId AND ISNULL(db.Deleted,0)=0 AND ISNULL(db.IsActive,0)=1 AND ISNULL(db.IsDefault,0)=1 ORDER BY db.Id) defaultb WHERE ci.EnterpriseId=@EnterpriseId AND ci.BranchId=@BranchId AND ISNULL(ci.Deleted,0)=0"
        If customerIds IsNot Nothing AndAlso customerIds.Count > 0 Then
            sql &= " AND ci.AccountId IN (" & String.Join(",", customerIds.Select(Function(item, index) "@InvestmentCustomerId" & index.ToString(CultureInfo.InvariantCulture))) & ")"
        End If

        Dim items As New Dictionary(Of Date, Decimal)()
        ' The window uses the same rule as GetSalesForecast. The dates must match, because they
        ' are the dictionary keys the caller looks up. finalMonth is the twelfth month and is
        ' inclusive.
        Dim currentMonth = New Date(Date.Today.Year, Date.Today.Month, 1)
        Dim startMonth = currentMonth.AddMonths(1)
        Dim finalMonth = startMonth.AddMonths(11)

        Using sqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, sqlConnection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                If customerIds IsNot Nothing Then
                    For index = 0 To customerIds.Count - 1
                        command.Parameters.AddWithValue("@InvestmentCustomerId" & index.ToString(CultureInfo.InvariantCulture), customerIds(index))
                    Next
                End If

                sqlConnection.Open()
                Using reader = command.ExecuteReader()
                    While reader.Read()
                        Dim periodStartDate = Convert.ToDateTime(reader("PeriodStartDate"), CultureInfo.InvariantCulture)
                        Dim periodEndDate = Convert.ToDateTime(reader("PeriodEndDate"), CultureInfo.InvariantCulture)
                        Dim investedAmount = Convert.ToDecimal(reader("InvestedAmount"), CultureInfo.InvariantCulture)
                        Dim expectedSalesMultiple = Convert.ToDecimal(reader("ExpectedSalesMultiple"), CultureInfo.InvariantCulture)

                        ' Both dates are cut to the first of their month, so a period from the
                        ' 20th of one month to the 5th of the next spans two whole months.
                        Dim periodStart = New Date(periodStartDate.Year, periodStartDate.Month, 1)
                        Dim periodEnd = New Date(periodEndDate.Year, periodEndDate.Month, 1)

                        ' An investment that ends before the window or starts after it is skipped
                        ' entirely.
                        If periodEnd < startMonth OrElse periodStart > finalMonth Then
                            Continue While
                        End If

                        ' periodMonths counts whole months inclusive: January to June gives (0 ×
                        ' 12) + 6 − 1 + 1 = 6. An end before the start would give zero or less, so
                        ' it is clamped to 1.
                        Dim periodMonths = ((periodEnd.Year - periodStart.Year) * 12) + periodEnd.Month - periodStart.Month + 1
                        If periodMonths <= 0 Then
                            periodMonths = 1
                        End If
                        ' The monthly share is based on the whole period, not just the part inside
                        ' the window. For example, 12,000 at a multiple of 1.5 over six months
                        ' gives 3,000 a month, and only the months inside the window receive it.
                        Dim monthlyAmount = Math.Round((investedAmount * expectedSalesMultiple) / periodMonths, 2, MidpointRounding.AwayFromZero)

                        ' The loop runs only over the overlap between the period and the window.
                        Dim monthCursor = If(periodStart < startMonth, startMonth, periodStart)
                        Dim monthEnd = If(periodEnd > finalMonth, finalMonth, periodEnd)
                        While monthCursor <= monthEnd
                            If Not items.ContainsKey(monthCursor) Then
                                items(monthCursor) = 0D
                            End If
                            items(monthCursor) += monthlyAmount
                            monthCursor = monthCursor.AddMonths(1)
                        End While
                    End While
                End Using
            End Using
        End Using
        ' The totals are rounded again after summing, even though each share was already rounded
        ' to two places.
        Return items.ToDictionary(Function(item) item.Key, Function(item) Math.Round(item.Value, 2, MidpointRounding.AwayFromZero))
    End Function

    ''' <summary>
    ''' Every stocked product of the enterprise is returned, each with a status. It is OutOfStock
    ''' when on-hand is zero or less, DeadStock when nothing sold in the last idealDaysToSell days,
    ''' and SlowMoving otherwise. No product is dropped because of its sales.
    ''' </summary>
    Public Function GetSlowMovingStockReport(ByVal currentUser As UserIdentity, ByVal idealDaysToSell As Integer, ByVal keyword As String) As List(Of SlowMovingStockReportRecord)
        ' On-hand here is not computed as in GetInventoryReport: it also subtracts lines of
        ' invoice type 6 and does not subtract BonusQty.
        Dim sql As String =
            "SELECT " &
            "    p.Id AS ProductId, " &
            "    p.Name AS ProductName, " &
            "    ISNULL(p.Barcode, '') AS Barcode, " &
            "    ISNULL(p.ProductCode, '') AS ProductCode, " &
            "    ISNULL(p.UnitOfMeasure, 'Unit') AS UnitOfMeasure, " &
            "    ISNULL(pg.Name, '') AS GroupName, " &
            "    ISNULL(c.Name, '') AS CompanyName, " &
            "    (" &
            "        ISNULL((SELECT SUM(l.Qty) FROM Invoice11 l INNER JOIN Invoice01 i ON i.EnterpriseId=l.EnterpriseId AND i.BranchId=l.BranchId AND i.Id=l.Id WHERE l.ProductId=p.Id AND i.BranchId=@BranchId AND i.InvoiceType=2 AND ISNULL(l.Deleted,0)=0 AND ISNULL(i.Deleted,0)=0), 0) " &
            "        + ISNULL((SELECT SUM(l.Qty) FROM Invoice11 l INNER JOIN Invoice01 i ON i.EnterpriseId=l.EnterpriseId AND i.BranchId=l.BranchId AND i.Id=l.Id WHERE l.ProductId=p.Id AND i.BranchId=@BranchId AND i.InvoiceType=5 AND ISNULL(l.Deleted,0)=0 AND ISNULL(i.Deleted,0)=0), 0) " &
            "        + ISNULL((SELECT SUM(t.Qty) FROM InventoryTransferLines t INNER JOIN InventoryTransferHeaders h ON h.EnterpriseId=t.EnterpriseId AND h.FromBranchId=t.FromBranchId AND h.Id=t.TransferId WHERE t.ProductId=p.Id AND h.ToBranchId=@BranchId AND ISNULL(h.Deleted,0)=0), 0) " &
            "        - ISNULL((SELECT SUM(l.Qty) FROM Invoice11 l INNER JOIN Invoice01 i ON i.EnterpriseId=l.EnterpriseId AND i.BranchId=l.BranchId AND i.Id=l.Id WHERE l.ProductId=p.Id AND i.BranchId=@BranchId AND i.InvoiceType=3 AND ISNULL(l.Deleted,0)=0 AND ISNULL(i.Deleted,0)=0), 0) " &
            "        - ISNULL((SELECT SUM(l.Qty) FROM Invoice11 l INNER JOIN Invoice01 i ON i.EnterpriseId=l.EnterpriseId AND i.BranchId=l.BranchId AND i.Id=l.Id WHERE l.ProductId=p.Id AND i.BranchId=@BranchId AND i.InvoiceType=4 AND ISNULL(l.Deleted,0)=0 AND ISNULL(i.Deleted,0)=0), 0) " &
            "        - ISNULL((SELECT SUM(l.Qty) FROM Invoice11 l INNER JOIN Invoice01 i ON i.EnterpriseId=l.EnterpriseId AND i.BranchId=l.BranchId AND i.Id=l.Id WHERE l.ProductId=p.Id AND i.BranchId=@BranchId AND i.InvoiceType=6 AND ISNULL(l.Deleted,0)=0 AND ISNULL(i.Deleted,0)=0), 0) " &
            "        - ISNULL((SELECT SUM(d.Qty) FROM DamageItemLines d INNER JOIN DamageItemHeaders h ON h.EnterpriseId=d.EnterpriseId AND h.BranchId=d.BranchId AND h.Id=d.DamageId WHERE d.ProductId=p.Id AND h.BranchId=@BranchId AND ISNULL(h.Deleted,0)=0), 0) " &
            "        - ISNULL((SELECT SUM(t.Qty) FROM InventoryTransferLines t INNER JOIN InventoryTransferHeaders h ON h.EnterpriseId=t.EnterpriseId AND h.FromBranchId=t.FromBranchId AND h.Id=t.TransferId WHERE t.ProductId=p.Id AND h.FromBranchId=@BranchId AND ISNULL(h.Deleted,0)=0), 0) " &
            "    ) AS OnHandQty, " &
            "    ISNULL((SELECT SUM(l.Qty) FROM Invoice11 l INNER JOIN Invoice01 i ON i.EnterpriseId=l.EnterpriseId AND i.BranchId=l.BranchId AND i.Id=l.Id WHERE l.ProductId=p.Id AND i.BranchId=@BranchId AND i.InvoiceType=4 AND ISNULL(l.Deleted,0)=0 AND ISNULL(i.Deleted,0)=0), 0) AS TotalSoldQty, " &
            "    ISNULL((SELECT SUM(l.Qty) FROM Invoice11 l INNER JOIN Invoice01 i ON i.EnterpriseId=l.EnterpriseId AND i.BranchId=l.BranchId AND i.Id=l.Id WHERE l.ProductId=p.Id AND i.BranchId=@BranchId AND i.InvoiceType=4 AND ISNULL(l.Deleted,0)=0 AND ISNULL(i.Deleted,0)=0 AND i.[Date] >= @RecentFromDate), 0) AS RecentSoldQty, " &
            "    ISNULL((SELECT SUM(ISNULL(l.Amount, 0)) FROM Invoice11 l INNER JOIN Invoice01 i ON i.EnterpriseId=l.EnterpriseId AND i.BranchId=l.BranchId AND i.Id=l.Id WHERE l.ProductId=p.Id AND i.BranchId=@BranchId AND i.InvoiceType=4 AND ISNULL(l.Deleted,0)=0 AND ISNULL(i.Deleted,0)=0), 0) AS TotalSalesAmount, " &
            "    ISNULL(p.PurchasePrice, 0) AS PurchasePrice, " &
            "    ISNULL(p.SalePrice, 0) AS SalePrice " &
            "FROM Products p " &
            "LEFT JOIN ProductGroups pg ON pg.EnterpriseId = p.EnterpriseId AND pg.Id = p.GroupId " &
            "LEFT JOIN Companies c ON c.EnterpriseId = p.EnterpriseId AND c.Id = p.CompanyId " &
            "WHERE p.EnterpriseId = @EnterpriseId " &
            "  AND ISNULL(p.Deleted, 0) = 0 " &
            "  AND ISNULL(p.TrackInventory, CASE WHEN ISNULL(p.IsServiceItem, 0)=1 THEN 0 ELSE 1 END) = 1"

        Dim effectiveKeyword = If(keyword, String.Empty).Trim()
        ' As in GetInventoryReport, the LIKE clause and the @Search parameter are added under
        ' separate but identical conditions, which must stay in step.
        If effectiveKeyword.Length > 0 Then
            sql &= " AND (p.Name LIKE @Search OR ISNULL(p.Barcode, '') LIKE @Search OR ISNULL(p.ProductCode, '') LIKE @Search OR ISNULL(pg.Name, '') LIKE @Search OR ISNULL(c.Name, '') LIKE @Search)"
        End If
        sql &= " ORDER BY p.Name"

        Dim items As New List(Of SlowMovingStockReportRecord)()
        ' Math.Abs makes a negative day count act like a positive one: both -30 and 30 look back
        ' thirty days from today's midnight.
        Dim recentFromDate = DateTime.Today.AddDays(-Math.Abs(idealDaysToSell)).Date

        Using sqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, sqlConnection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@RecentFromDate", recentFromDate)

                If effectiveKeyword.Length > 0 Then
                    command.Parameters.AddWithValue("@Search", "%" & effectiveKeyword & "%")
                End If
                sqlConnection.Open()

                Using reader = command.ExecuteReader()
                    While reader.Read()
                        Dim onHandQty = Convert.ToDecimal(reader("OnHandQty"))
                        Dim recentSoldQty = Convert.ToDecimal(reader("RecentSoldQty"))
                        Dim purchasePrice = Convert.ToDecimal(reader("PurchasePrice"))

                        Dim stockStatus As String
                        ' On-hand is checked first, so a product with no stock is OutOfStock even
                        ' if it also sold nothing recently.
                        If onHandQty <= 0 Then
                            stockStatus = "OutOfStock"
                        ElseIf recentSoldQty <= 0 Then
                            stockStatus = "DeadStock"
                        Else
                            stockStatus = "SlowMoving"
                        End If

                        items.Add(New SlowMovingStockReportRecord() With {
                            .ProductId = Convert.ToInt32(reader("ProductId")),
                            .ProductName = Convert.ToString(reader("ProductName")),
                            .Barcode = Convert.ToString(reader("Barcode")),
                            .ProductCode = Convert.ToString(reader("ProductCode")),
                            .UnitOfMeasure = Convert.ToString(reader("UnitOfMeasure")),
                            .GroupName = Convert.ToString(reader("GroupName")),
                            .CompanyName = Convert.ToString(reader("CompanyName")),
                            .OnHandQty = onHandQty,
                            .TotalSoldQty = Convert.ToDecimal(reader("TotalSoldQty")),
                            .RecentSoldQty = recentSoldQty,
                            .TotalSalesAmount = Convert.ToDecimal(reader("TotalSalesAmount")),
                            .PurchasePrice = purchasePrice,
                            .SalePrice = Convert.ToDecimal(reader("SalePrice")),
                            .StockValue = onHandQty * purchasePrice,
                            .StockStatus = stockStatus
                        })
                    End While
                End Using
            End Using
        End Using

        ' Sorting by the status text puts DeadStock first, then OutOfStock, then SlowMoving.
        ' Within each status, the highest stock value comes first, then the product name.
        Return items.OrderBy(Function(x) x.StockStatus).ThenByDescending(Function(x) x.StockValue).ThenBy(Function(x) x.ProductName).ToList()
    End Function

    ''' <summary>
    ''' Stocked products whose sales in the range are at or below slowQtyThreshold: DeadStock with no
    ''' sale in the range, otherwise SlowMoving. On-hand is all-time for the branch, as in
    ''' GetSlowMovingStockReport; the days idle run from the last sale to the range end.
    ''' </summary>
    Public Function GetSlowMovingStock(ByVal currentUser As UserIdentity, ByVal fromDate As Date?, ByVal toDate As Date?, ByVal groupId As Integer?, ByVal keyword As String, ByVal slowQtyThreshold As Decimal, ByVal deadOnly As Boolean) As List(Of SlowMovingStockReportRecord)
        ' lineSum is a template: {0} is the invoice type and {1} is an extra condition, either
        ' empty for all-time sums or inRange for the selected dates. The all-time on-hand quantity
        ' uses the same movements as GetSlowMovingStockReport.
        Dim lineSum As String = "ISNULL((SELECT SUM(l.Qty) FROM Invoice11 l INNER JOIN Invoice01 i ON i.EnterpriseId=l.EnterpriseId AND i.BranchId=l.BranchId AND i.Id=l.Id WHERE l.ProductId=p.Id AND i.BranchId=@BranchId AND i.InvoiceType={0} AND ISNULL(l.Deleted,0)=0 AND ISNULL(i.Deleted,0)=0{1}), 0)"
        ' Unlike AppendDateFilters, both ends here compare values cast to date and are inclusive,
        ' so @ToDate holds the range end itself rather than the next day.
        Dim inRange As String = " AND CAST(i.[Date] AS date) >= @FromDate AND CAST(i.[Date] AS date) <= @ToDate"
        Dim sql As String =
            "SELECT * FROM (SELECT p.Id AS ProductId, p.Name AS ProductName, ISNULL(p.Barcode, '') AS Barcode, ISNULL(p.UnitOfMeasure, 'Unit') AS UnitOfMeasure, ISNULL(pg.Name, '') AS GroupName, ISNULL(p.PurchasePrice, 0) AS PurchasePrice, " &
            "(" & String.Format(lineSum, 2, "") & " + " & String.Format(lineSum, 5, "") &
            " + ISNULL((SELECT SUM(t.Qty) FROM InventoryTransferLines t INNER JOIN InventoryTransferHeaders h ON h.EnterpriseId=t.EnterpriseId AND h.FromBranchId=t.FromBranchId AND h.Id=t.TransferId WHERE t.ProductId=p.Id AND h.ToBranchId=@BranchId AND ISNULL(h.Deleted,0)=0), 0)" &
            " - " & String.Format(lineSum, 3, "") & " - " & String.Format(lineSum, 4, "") & " - " & String.Format(lineSum, 6, "") &
            " - ISNULL((SELECT SUM(d.Qty) FROM DamageItemLines d INNER JOIN DamageItemHeaders h ON h.EnterpriseId=d.EnterpriseId AND h.BranchId=d.BranchId AND h.Id=d.DamageId WHERE d.ProductId=p.Id AND h.BranchId=@BranchId AND ISNULL(h.Deleted,0)=0), 0)" &
            " - ISNULL((SELECT SUM(t.Qty) FROM InventoryTransferLines t INNER JOIN InventoryTransferHeaders h ON h.EnterpriseId=t.EnterpriseId AND h.FromBranchId=t.FromBranchId AND h.Id=t.TransferId WHERE t.ProductId=p.Id AND h.FromBranchId=@BranchId AND ISNULL(h.Deleted,0)=0), 0)) AS OnHandQty, " &
            String.Format(lineSum, 4, inRange) & " AS SoldQty, " & String.Format(lineSum, 2, inRange) & " AS PurchaseQty, " &
            "(SELECT MAX(i.[Date]) FROM Invoice11 l INNER JOIN Invoice01 i ON i.EnterpriseId=l.EnterpriseId AND i.BranchId=l.BranchId AND i.Id=l.Id WHERE l.ProductId=p.Id AND i.BranchId=@BranchId AND i.InvoiceType=4 AND ISNULL(l.Deleted,0)=0 AND ISNULL(i.Deleted,0)=0 AND CAST(i.[Date] AS date) <= @ToDate) AS LastSoldDate " &
            "FROM Products p LEFT JOIN ProductGroups pg ON pg.EnterpriseId = p.EnterpriseId AND pg.Id = p.GroupId " &
            "WHERE p.EnterpriseId = @EnterpriseId AND ISNULL(p.Deleted, 0) = 0 AND ISNULL(p.TrackInventory, CASE WHEN ISNULL(p.IsServiceItem, 0)=1 THEN 0 ELSE 1 END) = 1"
        ' groupId filters whenever it has a value, including 0, whereas the other reports ignore
        ' ids that are not positive.
        If groupId.HasValue Then
            sql &= " AND p.GroupId = @GroupId"
        End If
        Dim effectiveKeyword = If(keyword, String.Empty).Trim()
        If effectiveKeyword.Length > 0 Then
            sql &= " AND (p.Name LIKE @Search OR ISNULL(p.Barcode, '') LIKE @Search OR ISNULL(p.ProductCode, '') LIKE @Search)"
        End If
        ' The outer query keeps only products with stock on hand whose in-range sales are at or
        ' below the threshold, and deadOnly further requires no sales in the range. With a
        ' threshold of 5, a product that sold 3 in the range is kept as SlowMoving and one that
        ' sold 6 is dropped.
        sql &= ") stock WHERE stock.OnHandQty > 0 AND stock.SoldQty <= @Threshold" & If(deadOnly, " AND stock.SoldQty = 0", String.Empty)

        ' With no toDate the range ends today; fromDate defaults to a fixed early date, so the
        ' range is effectively open at the start.
        Dim rangeEnd As Date = If(toDate, DateTime.Today).Date
        Dim items As New List(Of SlowMovingStockReportRecord)()
        Using sqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, sqlConnection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@FromDate", If(fromDate, New Date(1900, 1, 1)).Date)
                command.Parameters.AddWithValue("@ToDate", rangeEnd)
                command.Parameters.AddWithValue("@Threshold", slowQtyThreshold)
                If groupId.HasValue Then
                    command.Parameters.AddWithValue("@GroupId", groupId.Value)
                End If
                If effectiveKeyword.Length > 0 Then
                    command.Parameters.AddWithValue("@Search", "%" & effectiveKeyword & "%")
                End If
                sqlConnection.Open()
                Using reader = command.ExecuteReader()
                    While reader.Read()
                        Dim onHandQty = Convert.ToDecimal(reader("OnHandQty"))
                        Dim soldQty = Convert.ToDecimal(reader("SoldQty"))
                        ' LastSoldDate is the latest sale on or before the range end, even one
                        ' before the range start. It is NULL only when the product had never been
                        ' sold by then.
                        Dim lastSoldDate As Date? = If(reader("LastSoldDate") Is DBNull.Value, CType(Nothing, Date?), Convert.ToDateTime(reader("LastSoldDate")))
                        ' DaysSinceLastSale counts whole days from the last sale's date to the
                        ' range end: a last sale on the 5th with the range ending on the 20th
                        ' gives 15. A product never sold gets 0.
                        items.Add(New SlowMovingStockReportRecord() With {
                            .ProductId = Convert.ToInt32(reader("ProductId")),
                            .ProductName = Convert.ToString(reader("ProductName")),
                            .Barcode = Convert.ToString(reader("Barcode")),
                            .UnitOfMeasure = Convert.ToString(reader("UnitOfMeasure")),
                            .GroupName = Convert.ToString(reader("GroupName")),
                            .OnHandQty = onHandQty,
                            .SoldQty = soldQty,
                            .PurchaseQty = Convert.ToDecimal(reader("PurchaseQty")),
                            .LastSoldDate = lastSoldDate,
                            .DaysSinceLastSale = If(lastSoldDate.HasValue, CInt((rangeEnd - lastSoldDate.Value.Date).TotalDays), 0),
                            .StockValue = onHandQty * Convert.ToDecimal(reader("PurchasePrice")),
                            .StockStatus = If(soldQty = 0D, "DeadStock", "SlowMoving")
                        })
                    End While
                End Using
            End Using
        End Using
        Return items.OrderBy(Function(x) x.StockStatus).ThenByDescending(Function(x) x.StockValue).ThenBy(Function(x) x.ProductName).ToList()
    End Function

End Class
