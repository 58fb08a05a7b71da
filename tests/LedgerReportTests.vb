Imports System.Globalization
Imports System.Net
Imports System.Text.RegularExpressions
Imports Xunit

' The ledger, stock, finance, payroll, bonus and audit reports: one test per page through the running
' site on documents written with the app's own services for the signed-in admin's enterprise and branch
' (0/0), then the rules the reports rest on. Every name carries a random suffix.
Public Class LedgerReportTests
    ''' <summary>
    ''' Looked up once and shared, so the tests and LedgerData.Create write and read through the
    ''' same admin identity.
    ''' </summary>
    Private Shared ReadOnly Admin As UserIdentity = New UserRepository().FindByUserName("admin", False)
    Private Shared ReadOnly Random As New Random()
    ''' <summary>
    ''' xUnit builds a new class instance for each test, so only a Shared field lets all tests reuse
    ''' the one set of documents that Data creates.
    ''' </summary>
    Private Shared _data As LedgerData

    ' ---- ledgers ----

    <Fact>
    Public Sub CustomerLedgerRunsFromTheOpeningBalanceThroughSaleAndReceipt()
        Dim d = Data()
        Dim site = SiteClient.SignedIn()
        site.Get("/Reports/CustomerLedger.aspx")
        ' Searching with no customer chosen stops at the page's check and shows its message.
        site.Post(Nothing, "btnSearch")
        Assert.Equal("Select a customer first.", site.Text("lblMessage"))

        ' From the purchase date, 40 days back, through today, so every entry of the customer
        ' falls in the range.
        Search(site, d.PurchaseDate, Date.Today, "btnSearch", "ddlCustomer", d.CustomerId)
        Assert.Equal("100.00", site.Text("lblOpeningBalance"))
        ' 100 opening + 300 sale - 100 paid on the invoice - 50 receipt + 20 paid to the customer.
        Assert.Equal("270.00", site.Text("lblClosingBalance"))
        ' Rows of one day come in document-number order, so only the last balance is fixed.
        Dim rows = Body(site, "gvLedger")
        ' Columns 1, 6 and 7 are the type, debit and credit; debits 300 + 20 = 320 and credits 100
        ' + 50 = 150 give 100 + 320 - 150 = 270. Sorting makes the check independent of row order.
        Assert.Equal({"Invoice Payment 0.00 100.00", "Payment Receipt 0.00 50.00", "Payment Voucher 20.00 0.00", "Sales Invoice 300.00 0.00"}, rows.Select(Function(r) r(1) & " " & r(6) & " " & r(7)).OrderBy(Function(r) r).ToArray())
        Assert.Equal("270.00", rows.Last()(8))
        ' The footer holds the two column totals and the closing balance traced above.
        Assert.Equal({"Subtotal", "320.00", "150.00", "270.00"}, Footer(site, "gvLedger"))
        ' The page HTML is decoded first, so the link matches even if its characters are encoded
        ' in the markup.
        Assert.Contains("https://wa.me/" & d.CustomerMobile & "?text=", WebUtility.HtmlDecode(site.Html))
        ' Exactly one wa.me link appears, for the one selected customer.
        Assert.Equal(1, Regex.Matches(site.Html, "wa\.me/").Count)

        ' A range after every entry opens and closes on the balance they carried forward.
        Search(site, Date.Today.AddDays(1), Date.Today.AddDays(1), "btnSearch", "ddlCustomer", d.CustomerId)
        Assert.Equal({"270.00", "270.00"}, {site.Text("lblOpeningBalance"), site.Text("lblClosingBalance")})
    End Sub

    <Fact>
    Public Sub SupplierLedgerRunsCreditMinusDebit()
        Dim d = Data()
        Dim site = SiteClient.SignedIn()
        site.Get("/Reports/SupplierLedger.aspx")
        ' Credits are the purchase, 10 x 60 + 5 x 20 = 700; the one debit is the 100 payment, so
        ' 700 - 100 = 600.
        Search(site, d.PurchaseDate, Date.Today, "btnSearch", "ddlSupplier", d.SupplierId)
        Assert.Equal("0.00", site.Text("lblOpeningBalance"))
        ' Purchase of 10 at 60 and 5 at 20, then a 100 payment voucher.
        Assert.Equal("600.00", site.Text("lblClosingBalance"))
        Assert.Equal({"Purchase Invoice", "Payment Voucher"}, Body(site, "gvLedger").Select(Function(r) r(1)).ToArray())
        ' Debit total 100, credit total 700 and the closing 600.
        Assert.Equal({"Subtotal", "100.00", "700.00", "600.00"}, Footer(site, "gvLedger"))

        ' From the day after the purchase, it opens the range and the payment runs on from it.
        Search(site, d.PurchaseDate.AddDays(1), Date.Today, "btnSearch", "ddlSupplier", d.SupplierId)
        ' The purchase day is now before the range, so its 700 is the opening balance and the
        ' payment alone is listed, its running balance in column 7 at 600.
        Assert.Equal({"700.00", "600.00"}, {site.Text("lblOpeningBalance"), site.Text("lblClosingBalance")})
        Assert.Equal("600.00", Body(site, "gvLedger").Single()(7))
        ' Ending yesterday leaves out today's payment: the range has no rows and closes where it
        ' opens, at 700.
        Search(site, d.PurchaseDate.AddDays(1), Date.Today.AddDays(-1), "btnSearch", "ddlSupplier", d.SupplierId)
        Assert.Equal({"700.00", "700.00"}, {site.Text("lblOpeningBalance"), site.Text("lblClosingBalance")})

        ' An opening balance owed to the supplier (Cr) opens its ledger as owed.
        Dim suppliers As New SupplierService()
        Dim supplier = suppliers.GetSupplier(Admin, d.SupplierId)
        Dim message As String = Nothing
        supplier.OpeningBalance = 50D
        supplier.BalanceSide = "Cr"
        Assert.True(suppliers.Save(Admin, supplier, message), message)
        Try
            Search(site, d.PurchaseDate, Date.Today, "btnSearch", "ddlSupplier", d.SupplierId)
            ' With a 50 Cr opening balance: opening 50, closing 50 + 700 - 100 = 650.
            Assert.Equal({"50.00", "650.00"}, {site.Text("lblOpeningBalance"), site.Text("lblClosingBalance")})
        Finally
            ' The opening balance goes back to 0 so the other supplier tests still open at 0.00.
            supplier.OpeningBalance = 0D
            suppliers.Save(Admin, supplier, message)
        End Try
    End Sub

    ' ---- stock ----

    <Fact>
    Public Sub InventoryReportShowsAllTimeStockAndTheReorderMode()
        Dim d = Data()
        Dim site = SiteClient.SignedIn()
        site.Get("/Reports/InventoryReports.aspx")
        ' The run's suffix limits the grid to the two category products; the spare product carries
        ' a different suffix.
        site.Post(New Dictionary(Of String, String) From {{"txtSearch", d.Suffix}}, "btnSearch")
        Dim sold = Row(site, "gvInventory", d.SoldName)
        ' Purchased, sold, ..., on hand, cost, price, value, status.
        Assert.Equal({"10.00", "3.00"}, {sold(6), sold(7)})
        ' On hand 10 - 3 = 7 at cost 60 is worth 420; 7 is below the product's minimum of 8, hence
        ' Reorder.
        Assert.Equal({"7.00", "420.00", "Reorder"}, {sold(14), sold(17), sold(18)})
        ' The idle product has its 5 bought units and a minimum of 0, so it is Healthy.
        Assert.Equal({"5.00", "Healthy"}, {Row(site, "gvInventory", d.IdleName)(14), Row(site, "gvInventory", d.IdleName)(18)})
        ' The footer's on-hand total is 7 + 5 = 12.
        Assert.Equal("12.00", Footer(site, "gvInventory")(9))

        ' In reorder mode only the product below its minimum, the sold one, is listed.
        site.Post(New Dictionary(Of String, String) From {{"ddlMode", "reorder"}}, "btnSearch")
        Assert.Equal({d.SoldName}, Body(site, "gvInventory").Select(Function(r) r(2)).ToArray())
    End Sub

    <Fact>
    Public Sub InventoryMovementReportTotalsEachQuantityUnderItsColumn()
        Dim d = Data()
        Dim site = SiteClient.SignedIn()
        site.Get("/Reports/InventoryMovementReport.aspx")
        ' The category id is written with InvariantCulture so the posted value is plain digits.
        site.Post(New Dictionary(Of String, String) From {{"ddlCategory", d.GroupId.ToString(CultureInfo.InvariantCulture)}}, "btnLoad")
        ' The purchase falls before the default 30 days: it is opening stock; today's sale goes out.
        Dim sold = Row(site, "gvMovement", d.SoldName)
        ' Opening 10, nothing bought within the range, 3 out and closing 10 - 3 = 7.
        Assert.Equal({d.GroupName, "10.00", "0.00", "3.00", "3.00", "7.00"}, {sold(3), sold(4), sold(5), sold(6), sold(7), sold(10)})
        ' Opening totals 10 + 5 = 15 and closing totals 7 + 5 = 12 over the two category products.
        Assert.Equal({"Subtotal", "", "", "", "15.00", "0.00", "3.00", "3.00", "0.00", "0.00", "12.00"}, Footer(site, "gvMovement"))
    End Sub

    <Fact>
    Public Sub InventorySalesAnalysisComparesOpeningSalesAndClosingValues()
        Dim d = Data()
        Dim site = SiteClient.SignedIn()
        site.Get("/Reports/InventorySalesAnalysis.aspx")
        site.Post(New Dictionary(Of String, String) From {{"ddlCategory", d.GroupId.ToString(CultureInfo.InvariantCulture)}, {"txtSearch", d.SoldName}}, "btnLoad")
        Dim sold = Row(site, "gvAnalysis", d.SoldName)
        ' Opening, sale qty, net sale value, today's sale, closing qty, closing cost and sale value.
        Assert.Equal({"10.00", "3.00", "300.00", "300.00", "7.00", "420.00", "700.00"}, {sold(5), sold(9), sold(13), sold(14), sold(15), sold(16), sold(17)})
        Assert.Equal("420.00", Footer(site, "gvAnalysis")(16))
    End Sub

    <Fact>
    Public Sub SlowMovingStockListsDeadAndSlowProductsWithTotalsUnderTheirColumns()
        Dim d = Data()
        Dim site = SiteClient.SignedIn()
        site.Get("/Reports/SlowMovingStock.aspx")
        site.Post(New Dictionary(Of String, String) From {{"ddlCategory", d.GroupId.ToString(CultureInfo.InvariantCulture)}}, "btnLoad")
        Dim rows = Body(site, "gvSlowStock")
        ' Cells are taken from column 0, which holds the product name in this grid.
        Assert.Equal({d.IdleName, d.SoldName}, rows.Select(Function(r) r(0)).ToArray())
        ' Idle: 5 on hand, none sold, no last sale day and a value of 5 x 20 = 100.
        Assert.Equal({"5.00", "0.00", "", "0", "100.00", "DeadStock"}, rows(0).Skip(4).ToArray())
        ' Sold: 7 on hand, 3 sold today and a value of 7 x 60 = 420.
        Assert.Equal({"7.00", "3.00", Day(Date.Today), "0", "420.00", "SlowMoving"}, rows(1).Skip(4).ToArray())
        ' Footer totals are 7 + 5 = 12 on hand, 3 sold and 420 + 100 = 520 in value.
        Assert.Equal({"Subtotal", "", "", "", "12.00", "3.00", "", "", "520.00", ""}, Footer(site, "gvSlowStock"))

        ' The checkbox is posted under its full control name; with dead-only set, the sold product
        ' drops out.
        site.Post(New Dictionary(Of String, String) From {{"ctl00$MainContent$chkDeadOnly", "on"}}, "btnLoad")
        Assert.Equal({d.IdleName}, Body(site, "gvSlowStock").Select(Function(r) r(0)).ToArray())
    End Sub

    ' ---- finance ----

    <Fact>
    Public Sub ProfitLossCountsASaleItsCostAndAnExpense()
        Dim d = Data()
        Dim site = SiteClient.SignedIn()
        ' Profit and loss is read before and after and the two are subtracted, so other tests'
        ' entries of today cancel out.
        Dim before = ProfitLoss(site)
        ' A walk-in sale of one spare unit, credited to the other salesman and paid into the spare
        ' till, so the salesman's bonus and the main till's session stay as the other tests
        ' expect.
        Sell(Admin, d.SpareId, 1D, 0, 100D, d.OtherSalesPersonId, d.SpareCashId)
        Expense(Admin, d.SpareExpenseId, d.SpareCashId, 30D)
        Dim after = ProfitLoss(site)
        ' Sales 100, nothing in the second figure, net 100, cost 60, gross 40, expense 30 and net
        ' profit 100 - 60 - 30 = 10.
        Assert.Equal({100D, 0D, 100D, 60D, 40D, 30D, 10D}, after.Zip(before, Function(a, b) a - b).ToArray())
    End Sub

    <Fact>
    Public Sub ProfitabilityReportShowsRevenueCostProfitAndMarginPerProduct()
        Dim d = Data()
        Dim site = SiteClient.SignedIn()
        site.Get("/Reports/ProfitabilityReport.aspx")
        site.Post(New Dictionary(Of String, String) From {{"ddlGroupBy", "product"}, {"txtSearch", d.SoldName}}, "btnLoad")
        ' Revenue 3 x 100 = 300, cost 3 x 60 = 180, profit 120 and margin 120 / 300 = 40%.
        Assert.Equal({d.SoldName, "1", "300.00", "180.00", "120.00", "40.00"}, Row(site, "gvProfitability", d.SoldName))
    End Sub

    <Fact>
    Public Sub ExpenseReportListsTheVoucherWithItsCategoryAccountAndTotal()
        Dim d = Data()
        Dim site = SiteClient.SignedIn()
        site.Get("/Reports/ExpenseReport.aspx")
        site.Post(New Dictionary(Of String, String) From {{"txtSearch", d.ExpenseName}}, "btnSearch")
        ' Any voucher whose debit account id is also an expense's id is listed too (the query joins
        ' Expenses on the id alone), so only this voucher's row is fixed.
        Dim voucher = Row(site, "gvExpenseReport", d.CashName)
        ' After the first cell come the date, expense category, expense, paying account and
        ' amount.
        Assert.Equal({Day(Date.Today), d.ExpenseCategoryName, d.ExpenseName, d.CashName, "75.00"}, voucher.Skip(1).Take(5).ToArray())
        ' The footer must equal the sum of every listed row's amount, whatever other rows the
        ' search finds.
        Assert.Equal(Money(Body(site, "gvExpenseReport").Sum(Function(r) Amount(r(5)))), Footer(site, "gvExpenseReport")(1))
    End Sub

    <Fact>
    Public Sub InvestorShareReportSharesThePeriodNetProfitByInvestment()
        Dim d = Data()
        Dim site = SiteClient.SignedIn()
        site.Get("/Reports/InvestorShareReport.aspx")
        site.Post(New Dictionary(Of String, String) From {{"txtSearch", d.InvestorName}}, "btnSearch")
        ' The table holds other tests' investors too, so the share is worked out from all of them;
        ' for example a total of 20,000 gives 5,000 / 20,000 x 100 = 25.00%.
        Dim total = New InvestorService().GetInvestors(Admin).Sum(Function(i) Math.Abs(i.InvestmentAmount))
        Dim percent = Math.Round(5000D / total * 100D, 2)
        Dim netProfit = Amount(site.Text("lblNetProfit"))
        ' Each share is net profit x percent / 100, rounded to 2 places away from zero: 25.00% of
        ' 1,000.00 is 250.00.
        Assert.Equal({d.InvestorName, "5,000.00", Money(percent), Money(netProfit), Money(Math.Round(netProfit * percent / 100D, 2, MidpointRounding.AwayFromZero))}, Body(site, "gvInvestorShare").Single())
    End Sub

    <Fact>
    Public Sub LoyaltyReportsListTheCustomersAdjustment()
        Dim d = Data()
        Dim site = SiteClient.SignedIn()
        site.Get("/Reports/LoyaltyReports.aspx")
        ' The sale may have earned points too, when another test left a loyalty rule in force.
        Dim adjustment = Body(site, "gvActivity").Where(Function(r) r(1) = d.CustomerName AndAlso r(2) = "ManualAdjust").Single()
        Assert.Equal({Date.Today.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture), "40.00"}, {adjustment(0), adjustment(3)})
    End Sub

    <Fact>
    Public Sub LoyaltyRedemptionTakesOnlyThePointsTheInvoiceTotalPaysFor()
        Dim d = Data()
        Dim loyalty As New LoyaltyService()
        ' The current rule and tiers are kept so the Finally block can put them back.
        Dim rule = loyalty.GetRule(Admin)
        Dim tiers = loyalty.GetTiers(Admin)
        Dim message As String = Nothing
        Dim site = SiteClient.SignedIn()
        Try
            ' At 5.00 a point the customer's 40 points are worth 200.00; the 100.00 invoice takes 20 of them.
            Assert.True(loyalty.SaveRule(Admin, New LoyaltyRuleRecord() With {.RuleName = "LR redemption", .IsActive = True, .AmountPerPointStep = 10D, .RedemptionValuePerPoint = 5D}, tiers, message), message)
            site.Get("/SalesInvoiceEntry.aspx")
            ' Scanning the barcode puts one sold product at 100.00 on the invoice, which sets the
            ' total that caps redemption.
            site.Post(New Dictionary(Of String, String) From {{"txtBarcodeEntry", d.SoldBarcode}}, eventTarget:="txtBarcodeEntry")
            site.Post(New Dictionary(Of String, String) From {{"ddlCustomer", d.CustomerId.ToString(CultureInfo.InvariantCulture)}}, eventTarget:="ddlCustomer")
            ' The 40 points asked for are cut back to 20, which at 5.00 each pay for the 100.00
            ' total.
            site.Post(New Dictionary(Of String, String) From {{"txtRedeemPoints", "40"}}, eventTarget:="txtRedeemPoints")
            Assert.Equal("20.00", site.Field("txtRedeemPoints"))
            Assert.Equal("100.00", site.Text("lblLoyaltyRedemptionAmount"))
        Finally
            ' The saved rule and tiers are restored even when the asserts above fail.
            Assert.True(loyalty.SaveRule(Admin, rule, tiers, message), message)
        End Try
    End Sub

    <Fact>
    Public Sub ExpiredLoyaltyPointsSpentBeforeTheirExpiryTakeNoneEarnedLater()
        Dim message As String = Nothing
        ' A fresh customer, so its loyalty ledger holds only the entries written here.
        Dim customer As New CustomerRecord() With {.Name = "LR points " & Suffix(), .BalanceSide = "Dr"}
        Assert.True(New CustomerService().Save(Admin, customer, message, True), message)
        Dim loyalty As New LoyaltyService()
        ' Earning then spending 100 leaves a balance of 0 before any expiry.
        Assert.True(loyalty.SaveManualAdjustment(Admin, customer.AccountId, 100D, "earned", message), message)
        Assert.True(loyalty.SaveManualAdjustment(Admin, customer.AccountId, -100D, "spent", message), message)
        ' The 100 points expired yesterday, after they were spent.
        Using connection = DatabaseFactory.CreateConnection()
            ' Only the earned row, the one with a positive delta, gets yesterday's expiry; the
            ' filter keeps the update to this customer in the admin's enterprise and branch.
            Using command As New System.Data.SqlClient.SqlCommand("UPDATE LoyaltyLedger SET ExpiryDate=@ExpiryDate WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND AccountId=@AccountId AND PointsDelta > 0", connection)
                command.Parameters.AddWithValue("@ExpiryDate", Date.Today.AddDays(-1))
                command.Parameters.AddWithValue("@EnterpriseId", Admin.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", Admin.BranchId)
                command.Parameters.AddWithValue("@AccountId", customer.AccountId)
                connection.Open()
                command.ExecuteNonQuery()
            End Using
        End Using

        Dim site = SiteClient.SignedIn()
        site.Get("/LoyaltyAdjustment.aspx")
        ' Adding 30 through the page makes the service recompute the customer's available points.
        site.Post(New Dictionary(Of String, String) From {{"ddlCustomer", customer.AccountId.ToString(CultureInfo.InvariantCulture)}, {"txtPoints", "30"}, {"txtRemarks", "new"}}, "btnSave")
        Assert.Equal("Loyalty adjustment saved.", site.Text("lblMessage"))
        ' The expired 100 had been spent already, so expiry takes nothing more and the new 30 stay
        ' whole.
        Assert.Equal("30.00", site.Text("lblAvailablePoints"))
    End Sub

    ' ---- payroll ----

    <Fact>
    Public Sub PayrollIsEnteredListedEditedAndDeletedWithAReason()
        Dim d = Data()
        Dim site = SiteClient.SignedIn()
        site.Get("/Reports/PayrollEntry.aspx")
        ' Choosing the employee loads its salary: net 1,000 + 100 fuel + 50 mobile = 1,150.
        site.Post(New Dictionary(Of String, String) From {{"ddlEmployee", d.EmployeeId.ToString(CultureInfo.InvariantCulture)}}, eventTarget:="ddlEmployee")
        Assert.Equal("1,000.00", site.Field("txtBasicSalary"))
        Assert.Equal("1,150.00", site.Field("txtNetAmount"))
        ' Paid from the till that Cash Accounts saved.
        site.Post(New Dictionary(Of String, String) From {{"ddlPaidFromCategory", "CashAccounts"}}, eventTarget:="ddlPaidFromCategory")
        Dim till = "LR drawer " & d.Suffix
        ' Bonus 25 and deductions 10 give 1,150 + 25 - 10 = 1,165.
        site.Post(New Dictionary(Of String, String) From {{"txtPayrollMonth", "2001-02"}, {"txtBonus", "25"}, {"txtDeductions", "10"}, {"ddlPaidFrom", site.OptionValue("ddlPaidFrom", till)}}, "btnSave")
        ' The id comes from the redirect after a save; an empty capture means no register was
        ' written.
        Dim id = Regex.Match(site.Url, "PayrollEntry\.aspx\?Id=(\d+)").Groups(1).Value
        Assert.NotEqual(String.Empty, id)
        Assert.Equal("1,165.00", site.Field("txtNetAmount"))
        Assert.Equal(site.OptionValue("ddlPaidFrom", till), site.Field("ddlPaidFrom"))

        site.Get("/Reports/PayrollRegisters.aspx")
        ' The from date is sent blank and the employee name narrows the list to this run's one
        ' register.
        site.Post(New Dictionary(Of String, String) From {{"txtFromDate", ""}, {"txtSearch", d.EmployeeName}}, "btnSearch")
        Dim row = Body(site, "gvPayrolls").Single()
        ' Column 4 shows the paying till and column 8 the net.
        Assert.Equal({till, "1,165.00"}, {row(4), row(8)})
        Assert.Contains("PayrollEntry.aspx?Id=" & id, site.Html)

        site.Get("/Reports/PayrollEntry.aspx?Id=" & id)
        ' Deductions raised to 65 give 1,150 + 25 - 65 = 1,110.
        site.Post(New Dictionary(Of String, String) From {{"txtDeductions", "65"}}, "btnSave")
        Assert.Equal("1,110.00", site.Field("txtNetAmount"))
        site.Post(Nothing, "btnDelete")
        Assert.Equal("Delete reason is required.", site.Text("lblMessage"))
        ' With a reason the register is deleted and the page moves to the register list.
        site.Post(New Dictionary(Of String, String) From {{"txtDeleteReason", "entered twice"}}, "btnDelete")
        Assert.Contains("/Reports/PayrollRegisters.aspx", site.Url)
        site.Post(New Dictionary(Of String, String) From {{"txtFromDate", ""}, {"txtSearch", d.EmployeeName}}, "btnSearch")
        Assert.Empty(Body(site, "gvPayrolls"))
    End Sub

    ' ---- bonus ----

    <Fact>
    Public Sub BonusReportsShowTheCurrentCalculationOrSayThereIsNone()
        Dim d = Data()
        Dim site = SiteClient.SignedIn()
        site.Get("/Reports/BonusReport.aspx")
        ' Only the first salesman had a calculation run, so the other gets the empty message.
        LoadBonus(site, d.OtherSalesPersonId)
        Assert.Equal("No bonus calculation found for the selected filters.", site.Text("lblMessage"))

        LoadBonus(site, d.SalesPersonId)
        Assert.Equal(String.Empty, site.Text("lblMessage"))
        ' 10% of the 300.00 sale.
        Assert.Matches("Net payable 30\.00 .* Paid amount 0\.00 ", site.PlainText)
        Assert.Contains("300.00", Body(site, "gvSummary").Single())

        site.Get("/Reports/SalesmanBonusReport.aspx")
        LoadBonus(site, d.OtherSalesPersonId)
        Assert.Equal("No bonus calculation found for the selected filters.", site.Text("lblMessage"))
        LoadBonus(site, d.SalesPersonId)
        Assert.Equal(String.Empty, site.Text("lblMessage"))
        Dim line = Body(site, "gvPerformance").Single()
        ' Name, 300.00 of sales and one invoice; columns 10 to 12 below are the bonus, paid and
        ' balance.
        Assert.Equal({d.SalesPersonName, "300.00", "1"}, line.Take(3).ToArray())
        Assert.Equal({"30.00", "0.00", "30.00"}, {line(10), line(11), line(12)})
        Assert.Contains("BonusVoucher.aspx?period=Daily", site.Html)

        site.Get("/BonusCalculation.aspx")
        LoadBonus(site, d.OtherSalesPersonId)
        Assert.Equal("No current calculation was found for the selected filters.", site.Text("lblMessage"))
        LoadBonus(site, d.SalesPersonId)
        Assert.Equal(String.Empty, site.Text("lblMessage"))
    End Sub

    ' ---- customers, cash and audit ----

    <Fact>
    Public Sub CustomerInvestmentReportSetsSalesAgainstTheInvestment()
        Dim d = Data()
        Dim site = SiteClient.SignedIn()
        site.Get("/Reports/CustomerInvestmentReport.aspx")
        site.Post(New Dictionary(Of String, String) From {{"ddlCustomer", d.CustomerId.ToString(CultureInfo.InvariantCulture)}}, "btnLoad")
        Dim row = Body(site, "gvAnalysis").Single()
        ' Investment 1,000, sales 300, a ratio of 300 / 1,000 = 0.30x and 300 - 1,000 = -700.
        Assert.Equal({d.CustomerName, "1,000.00", "300.00", "0.30x", "-700.00"}, {row(0), row(2), row(3), row(4), row(5)})
    End Sub

    <Fact>
    Public Sub CashSessionReportListsTheBranchSessionsOfTheRange()
        Dim d = Data()
        Dim site = SiteClient.SignedIn()
        site.Get("/Reports/CashSessionReport.aspx")
        ' A to date before the from date is refused before any search.
        site.Post(New Dictionary(Of String, String) From {{"txtFromDate", Iso(Date.Today)}, {"txtToDate", Iso(Date.Today.AddDays(-1))}}, "btnSearch")
        Assert.Equal("To date must be greater than or equal to from date.", site.Text("lblMessage"))

        ' Only the to date is sent again, with the till's name as the keyword.
        site.Post(New Dictionary(Of String, String) From {{"txtToDate", Iso(Date.Today)}, {"txtKeyword", d.CashName}}, "btnSearch")
        ' The till took the 100.00 paid on the sale and the 50.00 receipt and paid out the supplier's
        ' 100.00 and the 75.00 expense, all posted by the session's cashier.
        Dim row = Body(site, "gvCashSessions").Single()
        ' 123.45 opening + 100 + 50 in - 175 out (100 + 75) = 98.45; the 20 refund and the profit
        ' and loss sale used the spare till.
        Assert.Equal({Day(Date.Today), d.CashName, "123.45", "100.00", "50.00", "175.00", "0.00", "98.45"}, {row(1), row(2), row(4), row(5), row(6), row(7), row(8), row(9)})
        Assert.Equal({"Subtotal", "123.45", "100.00", "50.00", "175.00", "0.00", "98.45", "0.00"}, Footer(site, "gvCashSessions").Take(8).ToArray())
    End Sub

    <Fact>
    Public Sub AuditTrailFindsAnEntryByRangeAndText()
        Dim summary = "Ledger audit " & Suffix()
        ' A summary with a random suffix lets the keyword search find only this entry.
        Call New AuditTrailService().Log(Admin, "Test", "Reports", "Ledger", "1", summary, "detail of " & summary)
        Dim site = SiteClient.SignedIn()
        site.Get("/Reports/AuditTrail.aspx")
        site.Post(New Dictionary(Of String, String) From {{"txtFromDate", Iso(Date.Today.AddDays(-1))}, {"txtToDate", Iso(Date.Today.AddDays(-1))}, {"txtKeyword", summary}}, "btnLoad")
        ' A range of yesterday alone leaves out today's entry.
        Assert.Empty(Body(site, "gvAuditTrail"))
        site.Post(New Dictionary(Of String, String) From {{"txtToDate", Iso(Date.Today)}, {"txtKeyword", summary}}, "btnLoad")
        Dim row = Body(site, "gvAuditTrail").Single()
        ' Row is an array, so these check for a whole cell equal to the text.
        Assert.Contains(summary, row)
        Assert.Contains("Reports", row)
    End Sub

    <Fact>
    Public Sub SystemErrorsListALoggedErrorWithItsDetails()
        Dim message = "Ledger failure " & Suffix()
        ' The reference returned by the logger must appear on the error list page.
        Dim reference = New SystemErrorLogService().LogUnhandledError(Nothing, New InvalidOperationException(message), Admin)
        Dim site = SiteClient.SignedIn()
        site.Get("/Reports/SystemErrors.aspx")
        site.Post(New Dictionary(Of String, String) From {{"txtSearch", message}}, "btnSearch")
        Assert.Contains(reference, site.PlainText)
        Assert.Contains(message, site.PlainText)
        Assert.Contains("InvalidOperationException", WebUtility.HtmlDecode(site.Html))
    End Sub

    ' ---- barcodes ----

    <Fact>
    Public Sub BarcodePrintingAddsLabelsAsCode39AndRemovesThem()
        Dim d = Data()
        Dim site = SiteClient.SignedIn()
        site.Get("/Reports/BarcodePrinting.aspx")
        site.Post(Nothing, "btnAdd")
        Assert.Equal("Select a product first.", site.Text("lblMessage"))
        ' Searching by barcode fills the product list, whose value for the product is then read by
        ' its text.
        site.Post(New Dictionary(Of String, String) From {{"txtProductSearch", d.SoldBarcode}}, "btnSearchProducts")
        Dim productId = site.OptionValue("ddlProduct", d.SoldName)
        site.Post(New Dictionary(Of String, String) From {{"ddlProduct", productId}, {"txtQty", "0"}}, "btnAdd")
        ' A quantity of 0 is refused before anything is added.
        Assert.Equal("Enter a valid label quantity.", site.Text("lblMessage"))
        site.Post(New Dictionary(Of String, String) From {{"ddlProduct", productId}, {"txtQty", "2"}}, "btnAdd")
        Assert.Equal("Product added to barcode sheet.", site.Text("lblMessage"))
        Assert.Equal({d.SoldName, d.SoldBarcode, "100.00", "2"}, Body(site, "gvBarcodeItems").Single().Take(4).ToArray())
        ' Two labels, one SVG each.
        Assert.Equal(2, Regex.Matches(site.Html, "<svg xmlns").Count)
        Assert.Equal(2, Regex.Matches(site.Html, ">\*?" & d.SoldBarcode & "\*?</text>").Count)
        ' Code 39: five bars for each character and for the start and stop characters.
        Dim label = Regex.Match(site.Html, "<svg xmlns.*?</svg>").Value
        ' The barcode is "LR" plus six digits, 8 characters, plus start and stop make 10, so 5 x
        ' 10 = 50 bars.
        Assert.Equal(5 * (d.SoldBarcode.Length + 2), Regex.Matches(label, "<rect x=").Count)

        ' Removing the line empties the sheet and leaves no label drawn.
        site.Post(Nothing, eventTarget:="btnRemove")
        Assert.Empty(Body(site, "gvBarcodeItems"))
        Assert.Equal(0, Regex.Matches(site.Html, "<svg xmlns").Count)
    End Sub

    ' ---- rules ----

    <Fact>
    Public Sub LedgerRangesIncludeBothBoundDaysAndRunFromTheAccountOpeningBalance()
        Dim d = Data()
        Dim reports As New ReportingService()
        ' Today's four customer entries are the sale, the invoice payment, the receipt and the
        ' refund, so a one-day range includes its bound.
        Assert.Equal(4, reports.GetCustomerLedger(Admin, d.CustomerId, Date.Today, Date.Today).Count)
        ' Up to yesterday the customer has no entries, and the opening balance below is the
        ' account's 100 alone.
        Assert.Empty(reports.GetCustomerLedger(Admin, d.CustomerId, d.PurchaseDate, Date.Today.AddDays(-1)))
        Assert.Equal(100D, reports.GetCustomerOpeningBalance(Admin, d.CustomerId, Date.Today))
        ' Supplier balances run credit minus debit, each range from the account's opening balance
        ' and the entries before the range.
        Assert.Equal(700D, reports.GetSupplierLedger(Admin, d.SupplierId, d.PurchaseDate, d.PurchaseDate).Single().RunningBalance)
        Assert.Equal(600D, reports.GetSupplierLedger(Admin, d.SupplierId, d.PurchaseDate.AddDays(1), Date.Today).Single().RunningBalance)
    End Sub

    <Fact>
    Public Sub SlowMovingStockKeepsStockedProductsSoldUpToTheThreshold()
        Dim d = Data()
        Dim reports As New ReportingService()
        ' Each result is turned into "name status" strings so whole lists can be compared in
        ' order.
        Dim names = Function(fromDate As Date, toDate As Date, threshold As Decimal, deadOnly As Boolean) reports.GetSlowMovingStock(Admin, fromDate, toDate, d.GroupId, Nothing, threshold, deadOnly).Select(Function(r) r.ProductName & " " & r.StockStatus).ToArray()
        ' With a threshold of 3 the sold product, which sold 3, is still kept; with 2 it drops
        ' out.
        Assert.Equal({d.IdleName & " DeadStock", d.SoldName & " SlowMoving"}, names(Date.Today, Date.Today, 3D, False))
        Assert.Equal({d.IdleName & " DeadStock"}, names(Date.Today, Date.Today, 2D, False))
        ' Before the sale both products were dead; the larger stock value comes first.
        Assert.Equal({d.SoldName & " DeadStock", d.IdleName & " DeadStock"}, names(d.PurchaseDate, Date.Today.AddDays(-1), 0D, True))
    End Sub

    <Fact>
    Public Sub PayrollSaveChecksItsFieldsRecomputesTheNetAndRefusesASecondRegisterForTheMonth()
        Dim d = Data()
        Dim payroll As New PayrollService()
        ' The service is called directly here, so its schema is made sure of first.
        payroll.EnsureSchema()
        Dim message As String = Nothing
        Dim record As New EmployeePayrollRecord() With {.PayrollDate = Date.Today, .PayrollMonth = New Date(2002, 3, 1), .PaidFromCategoryKey = "CashAccounts",
            .ChequeStatus = 1, .BasicSalary = 500D, .Bonus = 20D, .Deductions = 5D, .NetAmount = 1D}
        ' Save returns 0 and fills message when a check fails; the employee check comes before the
        ' paid-from check.
        Assert.Equal(0, payroll.Save(Admin, record, message))
        Assert.Equal("Select an employee.", message)
        record.EmployeeId = d.OtherSalesPersonId
        Assert.Equal(0, payroll.Save(Admin, record, message))
        Assert.Equal("Select paid from account.", message)
        record.PaidFromAccountId = d.TillId
        Dim id = payroll.Save(Admin, record, message)
        Assert.True(id > 0, message)
        ' The given net of 1 is ignored: 500 + 20 - 5 = 515.
        Assert.Equal(515D, payroll.GetPayrollById(Admin, id, True).NetAmount)

        Dim again As New EmployeePayrollRecord() With {.PayrollDate = Date.Today, .PayrollMonth = New Date(2002, 3, 1), .EmployeeId = d.OtherSalesPersonId,
            .PaidFromCategoryKey = "CashAccounts", .PaidFromAccountId = d.TillId, .ChequeStatus = 1, .BasicSalary = 1D}
        ' Same employee and month as the saved register, so the second one is refused.
        Assert.Equal(0, payroll.Save(Admin, again, message))
        Assert.Equal("A payroll register for this employee and month already exists.", message)
        ' The register itself is no duplicate of its own month.
        record.VoucherId = id
        ' With its own id set, saving updates the register and returns the same id.
        Assert.Equal(id, payroll.Save(Admin, record, message))
    End Sub

    <Fact>
    Public Sub ManagersAreTurnedAwayFromAdminReportsAndSeeOnlyTheirOwnPayrolls()
        Dim d = Data()
        Dim message As String = Nothing
        ' The register belongs to the other salesman, in a month no other test uses for that
        ' employee.
        Dim record As New EmployeePayrollRecord() With {.PayrollDate = Date.Today, .PayrollMonth = New Date(2003, 4, 1), .EmployeeId = d.OtherSalesPersonId,
            .PaidFromCategoryKey = "CashAccounts", .PaidFromAccountId = d.TillId, .ChequeStatus = 1, .BasicSalary = 700D}
        Dim id = New PayrollService().Save(Admin, record, message)
        Assert.True(id > 0, message)

        Dim site = SiteClient.SignedIn("manager")
        For Each page In {"AuditTrail", "CashSessionReport", "BonusReport", "SystemErrors"}
            site.Get("/Reports/" & page & ".aspx")
            ' Each admin report sends the manager back to the dashboard with the denied flag.
            Assert.Contains("/Dashboard/Home.aspx?denied=1", site.Url)
        Next
        site.Get("/Reports/PayrollRegisters.aspx")
        site.Post(New Dictionary(Of String, String) From {{"txtFromDate", ""}, {"txtSearch", "LR other salesman " & d.Suffix}}, "btnSearch")
        ' The manager's search finds none of the other salesman's registers.
        Assert.Empty(Body(site, "gvPayrolls"))
        site.Get("/Reports/PayrollEntry.aspx?Id=" & id)
        Assert.Equal("Payroll register was not found.", site.Text("lblMessage"))
        ' Opened by id, the register is not found, and no delete button is rendered.
        Assert.DoesNotContain("btnDelete", site.Html)
    End Sub

    ' ---- helpers ----

    Private Shared Function Data() As LedgerData
        ' Created on the first call and reused by every later test in the run.
        If _data Is Nothing Then _data = LedgerData.Create()
        Return _data
    End Function

    Private Shared Function Suffix() As String
        ' Random.Next excludes its upper bound, so the suffix is six digits from 100000 to 999998.
        Return Random.Next(100000, 999999).ToString(CultureInfo.InvariantCulture)
    End Function

    Private Shared Sub Search(site As SiteClient, fromDate As Date, toDate As Date, button As String, listName As String, id As Integer)
        ' Dates are sent in year-month-day form, as date inputs take them.
        site.Post(New Dictionary(Of String, String) From {{listName, id.ToString(CultureInfo.InvariantCulture)}, {"txtFromDate", Iso(fromDate)}, {"txtToDate", Iso(toDate)}}, button)
    End Sub

    Private Shared Sub LoadBonus(site As SiteClient, salesPersonId As Integer)
        ' One day, today, for the given salesman and the daily period the bonus rule uses.
        site.Post(New Dictionary(Of String, String) From {{"ddlPeriodType", "Daily"}, {"txtFromDate", Iso(Date.Today)}, {"txtToDate", Iso(Date.Today)}, {"ddlSalesPerson", salesPersonId.ToString(CultureInfo.InvariantCulture)}}, "btnLoad")
    End Sub

    ''' <summary>Today's seven profit and loss figures, sales to net profit.</summary>
    Private Shared Function ProfitLoss(site As SiteClient) As Decimal()
        site.Get("/Reports/ProfitLoss.aspx")
        site.Post(New Dictionary(Of String, String) From {{"txtFromDate", Iso(Date.Today)}, {"txtToDate", Iso(Date.Today)}}, "btnSearch")
        ' Column 1 of each row is parsed, giving the seven figures in grid order.
        Return Body(site, "gvProfitLoss").Select(Function(r) Amount(r(1))).ToArray()
    End Function

    ''' <summary>Sells a quantity of a product for a customer (0 = walk-in) with the cash paid.</summary>
    Private Shared Sub Sell(user As UserIdentity, productId As Integer, qty As Decimal, customerId As Integer, cash As Decimal, salesPersonId As Integer, cashId As Integer)
        Dim sales As New SalesInvoiceService()
        Dim lines As New List(Of SalesInvoiceLineRecord)()
        ' The product is loaded with the admin's identity whoever saves; the one line added then
        ' gets its quantity overwritten.
        sales.AddOrIncrementLine(lines, sales.GetProduct(Admin, productId))
        lines(0).Qty = qty
        lines(0).DisplayQty = qty
        Dim message As String = Nothing
        Dim invoiceId As Integer
        ' Cash is the amount paid on the invoice; any rest stays owed on the customer's account.
        Assert.True(sales.SaveInvoice(user, customerId, cashId, salesPersonId, String.Empty, String.Empty, cash, 0D, lines, invoiceId, message), message)
    End Sub

    ''' <summary>An expense voucher paid from a cash account.</summary>
    Private Shared Sub Expense(user As UserIdentity, expenseId As Integer, cashId As Integer, amount As Decimal)
        ' An expense voucher is a payment voucher paid to the Expenses category.
        Dim voucher As New PaymentVoucherRecord() With {.VoucherDate = Date.Today, .PaidToCategoryKey = "Expenses", .PaidToAccountId = expenseId,
            .PaidFromCategoryKey = "CashAccounts", .PaidFromAccountId = cashId, .Amount = amount, .Remarks = "Ledger expense"}
        Dim message As String = Nothing
        Dim voucherId As Integer
        Assert.True(New PaymentVoucherService().Save(user, voucher, voucherId, message), message)
    End Sub

    ''' <summary>The grid's body rows as cell texts (header and footer left out).</summary>
    Private Shared Function Body(site As SiteClient, gridId As String) As List(Of String())
        Dim rows = site.GridRows(gridId)
        ' A trailing Subtotal row is the footer and is dropped; an empty grid stays empty.
        If rows.Count > 0 AndAlso rows.Last()(0) = "Subtotal" Then rows.RemoveAt(rows.Count - 1)
        Return rows
    End Function

    ''' <summary>The footer's visible cells.</summary>
    Private Shared Function Footer(site As SiteClient, gridId As String) As String()
        Dim rows = site.GridRows(gridId)
        ' Fails if the grid has no Subtotal row last.
        Assert.Equal("Subtotal", rows.Last()(0))
        Return rows.Last()
    End Function

    Private Shared Function Row(site As SiteClient, gridId As String, text As String) As String()
        ' r.Contains matches a whole cell, not a substring, and the row must be the only match.
        Dim found = Body(site, gridId).Where(Function(r) r.Contains(text)).ToList()
        Assert.True(found.Count = 1, text & " rows in " & gridId & ": " & found.Count)
        Return found(0)
    End Function

    Private Shared Function Amount(text As String) As Decimal
        ' NumberStyles.Number accepts thousands separators, so "1,165.00" parses as 1165.
        Return Decimal.Parse(text, NumberStyles.Number, CultureInfo.InvariantCulture)
    End Function

    Private Shared Function Money(value As Decimal) As String
        ' N2 with InvariantCulture adds group separators: 5000 becomes "5,000.00".
        Return value.ToString("N2", CultureInfo.InvariantCulture)
    End Function

    Private Shared Function Iso(value As Date) As String
        Return value.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
    End Function

    Private Shared Function Day(value As Date) As String
        ' Day, three-letter English month and year, as the grids show dates.
        Return value.ToString("dd-MMM-yyyy", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Written once per run: a category with two products bought 40 days ago (10 at 60.00 and 5 at
    ''' 20.00, from one supplier), and a spare product elsewhere for the profit and loss test; a cash
    ''' session of 123.45 for a cashier who pays the supplier 100.00 from the till, sells 3 of the
    ''' first product at 100.00 to a customer with an opening balance of 100.00 (100.00 paid on the
    ''' invoice), receives 50.00 from the customer and pays a 75.00 expense; 20.00 paid to the
    ''' customer from the spare till; the customer's 40 loyalty points and 1000.00 investment; a
    ''' salesman on 10% bonus with today's calculation; an investor; an employee on 1000 + 100 + 50.
    ''' </summary>
    Private NotInheritable Class LedgerData
        Public Suffix, GroupName, SoldName, SoldBarcode, IdleName, CustomerName, CustomerMobile, SalesPersonName, CashName, ExpenseName, ExpenseCategoryName, InvestorName, EmployeeName, LoginName As String
        Public GroupId, SoldId, IdleId, SpareId, CustomerId, SupplierId, SalesPersonId, OtherSalesPersonId, CashId, SpareCashId, TillId, ExpenseId, SpareExpenseId, EmployeeId As Integer
        Public PurchaseDate As Date

        Public Shared Function Create() As LedgerData
            ' The purchase date lies 40 days back, before the 30 days that some reports cover by
            ' default.
            Dim d As New LedgerData() With {.Suffix = LedgerReportTests.Suffix(), .PurchaseDate = Date.Today.AddDays(-40)}
            Dim message As String = Nothing
            Dim masters As New MasterDataService()
            Dim group As New MasterDataRecord() With {.Name = "LR group " & d.Suffix, .Abbreviation = "L" & d.Suffix}
            Assert.True(masters.Save(Admin, "ProductGroups", group, message), message)
            Dim subGroup As New MasterDataRecord() With {.Name = "LR sub " & d.Suffix}
            Assert.True(masters.Save(Admin, "ProductSubGroups", subGroup, message), message)
            Dim company As New MasterDataRecord() With {.Name = "LR brand " & d.Suffix}
            Assert.True(masters.Save(Admin, "Companies", company, message), message)
            d.GroupId = group.Id
            d.GroupName = group.Name
            d.SoldName = "LR sold " & d.Suffix
            d.SoldBarcode = "LR" & d.Suffix
            ' The sold product costs 60, sells at 100 and has a minimum stock of 8, which makes
            ' its 7 on hand a reorder.
            d.SoldId = NewProduct(d.SoldName, d.SoldBarcode, 60D, 100D, 8D, group.Id, subGroup.Id, company.Id)
            d.IdleName = "LR idle " & d.Suffix
            d.IdleId = NewProduct(d.IdleName, "LI" & d.Suffix, 20D, 30D, 0D, group.Id, subGroup.Id, company.Id)
            ' Sold by the profit and loss test, outside the category and the suffix the other tests search.
            Dim spare = LedgerReportTests.Suffix()
            Dim otherGroup As New MasterDataRecord() With {.Name = "LS group " & spare, .Abbreviation = "S" & spare}
            Assert.True(masters.Save(Admin, "ProductGroups", otherGroup, message), message)
            ' The spare product gets the minimum of 0 and a group of its own.
            d.SpareId = NewProduct("LS spare " & spare, "LS" & spare, 60D, 100D, 0D, otherGroup.Id, subGroup.Id, company.Id)

            Dim cash As New CustomerRecord() With {.Name = "LR till " & d.Suffix}
            Assert.True(New CashAccountService().Save(Admin, cash, message), message)
            d.CashId = cash.AccountId
            d.CashName = cash.Name
            Dim spareCash As New CustomerRecord() With {.Name = "LS till " & spare}
            Assert.True(New CashAccountService().Save(Admin, spareCash, message), message)
            d.SpareCashId = spareCash.AccountId
            Dim till As New CustomerRecord() With {.Name = "LR drawer " & d.Suffix}
            Assert.True(New CashAccountService().Save(Admin, till, message), message)
            d.TillId = till.AccountId

            Dim staff As New AccountCategoryRecord() With {.CategoryName = "LR sales staff " & d.Suffix, .AppliesToEmployee = True, .IsSalesPerson = True}
            Assert.True(New AccountCategoryService().Save(Admin, staff, message), message)
            d.SalesPersonName = "LR salesman " & d.Suffix
            ' The two salesmen have no salary; the clerk's 1,000 salary also brings the 100 and 50
            ' allowances.
            d.SalesPersonId = NewEmployee(d.SalesPersonName, staff.CategoryId, 0D)
            d.OtherSalesPersonId = NewEmployee("LR other salesman " & d.Suffix, staff.CategoryId, 0D)
            d.EmployeeName = "LR clerk " & d.Suffix
            d.EmployeeId = NewEmployee(d.EmployeeName, staff.CategoryId, 1000D)
            d.LoginName = "lr" & d.Suffix
            Dim login As New ManagedLoginRecord() With {.LoginName = d.LoginName, .Password = "lr-pass", .AccountId = d.EmployeeId, .StatusId = 1,
                .BranchAssignments = New List(Of BranchAccessRecord) From {New BranchAccessRecord() With {.BranchId = 1, .RoleId = New SecurityService().GetRoles().First().RoleId}}}
            ' The returned login id must be positive for the cashier identity below.
            Dim loginId = New SecurityService().SaveUser(login, Admin, message)
            Assert.True(loginId > 0, message)
            ' The cashier posts the till's sale, receipt and payments in the session the admin opens for it.
            Dim cashier As New UserIdentity() With {.UserId = loginId, .UserName = d.LoginName, .MaxSalesDiscountPercent = 100D, .PermissionKeys = Admin.PermissionKeys, .Roles = Admin.Roles}
            Dim sessionId As Integer
            ' The session opens the till with 123.45 for the cashier's login.
            Dim session As New CashSessionRecord() With {.SessionDate = Date.Today, .AssignedLoginId = loginId, .CashAccountId = d.CashId, .OpeningAmount = 123.45D}
            Assert.True(New CashSessionService().SaveSession(Admin, session, sessionId, message), message)
            Dim vendors As New AccountCategoryRecord() With {.CategoryName = "LR vendors " & d.Suffix, .AppliesToSupplier = True}
            Assert.True(New AccountCategoryService().Save(Admin, vendors, message), message)
            Dim supplier As New CustomerRecord() With {.Name = "LR supplier " & d.Suffix, .MasterCategoryId = vendors.CategoryId, .BalanceSide = "Cr"}
            Assert.True(New SupplierService().Save(Admin, supplier, message), message)
            d.SupplierId = supplier.AccountId
            Dim purchases As New PurchaseInvoiceService()
            Dim purchaseLines As New List(Of SalesInvoiceLineRecord)()
            purchases.AddOrIncrementLine(purchaseLines, purchases.GetProduct(Admin, d.SoldId), String.Empty, Nothing)
            purchases.AddOrIncrementLine(purchaseLines, purchases.GetProduct(Admin, d.IdleId), String.Empty, Nothing)
            purchaseLines(0).Qty = 10D
            purchaseLines(1).Qty = 5D
            Dim spareLines As New List(Of SalesInvoiceLineRecord)()
            purchases.AddOrIncrementLine(spareLines, purchases.GetProduct(Admin, d.SpareId), String.Empty, Nothing)
            spareLines(0).Qty = 100D
            Dim purchaseId As Integer
            ' The same purchaseId variable takes each saved id in turn; only the save results are
            ' checked.
            Assert.True(purchases.SaveInvoice(Admin, d.SupplierId, d.PurchaseDate, String.Empty, String.Empty, 0D, purchaseLines, purchaseId, message), message)
            ' A purchase of 100 spare units with supplier 0 gives the spare product stock for the
            ' profit and loss sale.
            Assert.True(purchases.SaveInvoice(Admin, 0, d.PurchaseDate, String.Empty, String.Empty, 0D, spareLines, purchaseId, message), message)
            Dim payment As New PaymentVoucherRecord() With {.VoucherDate = Date.Today, .PaidToCategoryKey = "Supplier", .PaidToAccountId = d.SupplierId,
                .PaidFromCategoryKey = "CashAccounts", .PaidFromAccountId = d.CashId, .Amount = 100D, .Remarks = "LR payment"}
            Dim paymentId As Integer
            ' The cashier pays the supplier 100 from the till.
            Assert.True(New PaymentVoucherService().Save(cashier, payment, paymentId, message), message)

            Dim customer As New CustomerRecord() With {.Name = "LR customer " & d.Suffix, .MobileNo = "0311" & d.Suffix & "7", .OpeningBalance = 100D, .BalanceSide = "Dr"}
            Assert.True(New CustomerService().Save(Admin, customer, message, True), message)
            d.CustomerId = customer.AccountId
            d.CustomerName = customer.Name
            d.CustomerMobile = customer.MobileNo

            ' 3 x 100 = 300, with 100 paid in cash into the till.
            Sell(cashier, d.SoldId, 3D, d.CustomerId, 100D, d.SalesPersonId, d.CashId)
            Dim receipt As New PaymentVoucherRecord() With {.VoucherDate = Date.Today, .PaidToCategoryKey = "Customer", .PaidToAccountId = d.CustomerId,
                .PaidFromCategoryKey = "CashAccounts", .PaidFromAccountId = d.CashId, .Amount = 50D, .Remarks = "LR receipt"}
            Dim receiptId As Integer
            Assert.True(New CustomerPaymentReceiptService().Save(cashier, receipt, receiptId, message), message)
            Dim refund As New PaymentVoucherRecord() With {.VoucherDate = Date.Today, .PaidToCategoryKey = "Customer", .PaidToAccountId = d.CustomerId,
                .PaidFromCategoryKey = "CashAccounts", .PaidFromAccountId = d.SpareCashId, .Amount = 20D, .Remarks = "LR refund"}
            Dim refundId As Integer
            ' The refund comes from the spare till, so the main till's session totals stay
            ' untouched.
            Assert.True(New PaymentVoucherService().Save(Admin, refund, refundId, message), message)
            Assert.True(New LoyaltyService().SaveManualAdjustment(Admin, d.CustomerId, 40D, "LR points", message), message)
            Dim investment As New CustomerInvestmentRecord() With {.AccountId = d.CustomerId, .InvestmentDate = Date.Today.AddDays(-1), .PeriodStartDate = Date.Today.AddDays(-1),
                .PeriodEndDate = Date.Today, .InvestmentTypeKey = New CustomerInvestmentService().GetInvestmentTypes().First().Value, .InvestedAmount = 1000D}
            Dim investmentId As Integer
            Assert.True(New CustomerInvestmentService().SaveInvestment(Admin, investment, investmentId, message), message)

            Dim costs As New MasterDataRecord() With {.Name = "LR overheads " & d.Suffix}
            Assert.True(masters.Save(Admin, "ExpenseCategories", costs, message), message)
            d.ExpenseCategoryName = costs.Name
            d.ExpenseName = "LR rent " & d.Suffix
            Dim head As New ExpenseRecord() With {.Name = d.ExpenseName, .ExpenseCategoryId = costs.Id}
            Assert.True(New ExpenseService().Save(Admin, head, message), message)
            d.ExpenseId = head.Id
            Dim spareHead As New ExpenseRecord() With {.Name = "LS misc " & spare, .ExpenseCategoryId = costs.Id}
            Assert.True(New ExpenseService().Save(Admin, spareHead, message), message)
            d.SpareExpenseId = spareHead.Id
            ' The cashier pays the 75 expense from the till.
            Expense(cashier, d.ExpenseId, d.CashId, 75D)

            Dim bonus As New BonusService()
            Dim ruleId As Integer
            Dim rule As New BonusRuleRecord() With {.RuleName = "LR rule " & d.Suffix, .RuleType = "Flat", .PeriodType = "Daily", .BonusPercent = 10D,
                .SalesPersonId = d.SalesPersonId, .IsActive = True}
            Assert.True(bonus.SaveBonusRule(Admin, rule, ruleId, message), message)
            ' The calculation is run at setup so the bonus pages find today's result for this
            ' salesman.
            Assert.NotNull(bonus.RunCalculation(Admin, "Daily", Date.Today, Date.Today, d.SalesPersonId, "LR", message))

            d.InvestorName = "LR investor " & d.Suffix
            Dim investor As New InvestorRecord() With {.Name = d.InvestorName, .InvestmentAmount = 5000D, .BalanceSide = "Cr"}
            Assert.True(New InvestorService().Save(Admin, investor, message), message)

            Return d
        End Function

        Private Shared Function NewProduct(name As String, barcode As String, cost As Decimal, price As Decimal, minimum As Decimal, groupId As Integer, subGroupId As Integer, companyId As Integer) As Integer
            Dim catalog As New ProductCatalogService()
            Dim message As String = Nothing
            Dim family As New ProductFamilyRecord() With {.FamilyName = name, .GroupId = groupId, .SubGroupId = subGroupId, .CompanyId = companyId}
            Assert.True(catalog.SaveFamily(Admin, family, message), message)
            Dim item As New ProductVariantRecord() With {.VariantName = name, .Barcode = barcode, .PurchasePrice = cost, .SalePrice = price, .NetSalePrice = price, .MarketSalePrice = price,
                .MinimumStockLimit = minimum, .UnitOfMeasure = "Pcs", .TrackInventory = True, .IsPrimaryVariant = True}
            Assert.True(catalog.SaveVariant(Admin, family, item, message), message)
            ' SaveVariant fills ProductId, which the tests use to find the product.
            Return item.ProductId
        End Function

        Private Shared Function NewEmployee(name As String, categoryId As Integer, salary As Decimal) As Integer
            Dim employee As New EmployeeRecord() With {.Name = name, .MasterCategoryId = categoryId, .BalanceSide = "Dr", .BasicSalary = salary,
                .FuelAllowance = If(salary > 0D, 100D, 0D), .MobileAllowance = If(salary > 0D, 50D, 0D)}
            Dim message As String = Nothing
            Assert.True(New EmployeeService().Save(Admin, employee, message), message)
            Return employee.AccountId
        End Function
    End Class
End Class
