Imports System.Globalization
Imports System.Text.RegularExpressions
Imports Xunit

' Cash sessions, payment vouchers, customer receipts, bonus and customer investments through the running
' site as the built-in admin (enterprise 0, branch 0), then the rules those jobs rest on, through the
' services (the session and bonus rules in a branch id of their own, where no other test's data is).
Public Class CashTests
    ''' <summary>
    ''' The built-in admin, signed in for every direct service call in the site tests. Its
    ''' EnterpriseId and BranchId scope the raw SQL updates below, and BranchUser copies its
    ''' PermissionKeys into each made-up user.
    ''' </summary>
    Private Shared ReadOnly Admin As UserIdentity = New UserRepository().FindByUserName("admin", False)
    ''' <summary>
    ''' One shared generator supplies name suffixes, private branch ids and user ids, each in the
    ''' range 100000 to 999999. Suffix locks on it before drawing.
    ''' </summary>
    Private Shared ReadOnly Random As New Random()
    ''' <summary>
    ''' Today's date in the yyyy-MM-dd form the pages' date boxes and the bonus voucher query string
    ''' are given. It is computed once, when the class is first used.
    ''' </summary>
    Private Shared ReadOnly Today As String = Date.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
    ''' <summary>
    ''' Cached by Data on its first call and shared by every test that calls Data, so those tests
    ''' all post against the same customer, supplier, till and bank.
    ''' </summary>
    Private Shared _data As Accounts

    ''' <summary>
    ''' Drives the voucher entry page end to end: pick a customer as payee, save, check the reopened
    ''' form, find it by its unique remarks in the list, then open its print page.
    ''' </summary>
    <Fact>
    Public Sub PaymentVoucherToACustomerIsSavedListedPrintedAndReopened()
        Dim d = Data()
        Dim remarks = "Refund " & Suffix()
        Dim site = SiteClient.SignedIn()
        site.Get("/PaymentVoucherEntry.aspx")
        ' Posting with the category as event target makes the page post back as the drop-down
        ' would. The paid-to list is then filled with customers before an account from it is
        ' posted.
        site.Post(Fields("ddlPaidToCategory", "Customer"), eventTarget:="ddlPaidToCategory")
        ' Drop-down values are posted as account ids. The remarks carry a random suffix so the
        ' later keyword search matches only this voucher.
        site.Post(Fields("ddlPaidTo", Id(d.Customer.AccountId), "ddlPaidFrom", Id(d.Till.AccountId), "txtAmount", "125.50", "txtRemarks", remarks), "btnSaveVoucher")
        Assert.StartsWith("Payment voucher saved successfully.", site.Text("lblVoucherMessage"))
        ' After a save the page lands on a URL carrying Id=n. The captured id is used to check the
        ' list's print link and to open the print page.
        Dim voucherId = Regex.Match(site.Url, "Id=(\d+)").Groups(1).Value

        ' Reopened with its paid-to category and account.
        Assert.Equal("Customer", site.Field("ddlPaidToCategory"))
        Assert.Equal(Id(d.Customer.AccountId), site.Field("ddlPaidTo"))
        Assert.Equal("125.50", site.Field("txtAmount"))

        site.Get("/PaymentVouchers.aspx")
        site.Post(Fields("txtKeyword", remarks), "btnSearch")
        ' The row reads category, paid-to name, paid-from name and amount next to each other, and
        ' the amount posted as 125.50 comes back with two decimals.
        Assert.Contains("Customer " & d.Customer.Name & " " & d.Till.Name & " 125.50", site.PlainText)
        Assert.Contains("printPaymentVoucher.aspx?Id=" & voucherId, site.Html)

        site.Get("/printPaymentVoucher.aspx?Id=" & voucherId)
        Assert.Equal(d.Customer.Name, site.Text("lblPaidTo"))
        Assert.Equal(d.Till.Name, site.Text("lblPaidFrom"))
        Assert.Equal("125.50", site.Text("lblAmount"))
        ' The print page also offers a WhatsApp send link of kind PaymentVoucher.
        Assert.Contains("WhatsAppSend.aspx?kind=PaymentVoucher", site.Html)
    End Sub

    ''' <summary>
    ''' Saves a customer receipt on the entry page, finds it by remarks in the receipt list, and
    ''' checks the print page names the customer and the till the money came into.
    ''' </summary>
    <Fact>
    Public Sub ReceiptIsSavedListedAndPrintedWithTheCashAccountItWasReceivedIn()
        Dim d = Data()
        Dim remarks = "Settled " & Suffix()
        Dim site = SiteClient.SignedIn()
        site.Get("/CustomerPaymentReceiptEntry.aspx")
        ' The received-in account is chosen by its option text, the till's name. The assertion
        ' after the save shows the option's value is the till's account id.
        site.Post(Fields("ddlCustomer", Id(d.Customer.AccountId), "ddlReceiptFrom", site.OptionValue("ddlReceiptFrom", d.Till.Name), "txtAmount", "300", "txtRemarks", remarks), "btnSaveReceipt")
        Assert.StartsWith("Customer payment receipt saved successfully.", site.Text("lblReceiptMessage"))
        Dim receiptId = Regex.Match(site.Url, "Id=(\d+)").Groups(1).Value
        Assert.Equal(Id(d.Till.AccountId), site.Field("ddlReceiptFrom"))

        site.Get("/CustomerPaymentReceipts.aspx")
        site.Post(Fields("txtKeyword", remarks), "btnSearch")
        ' Posted as 300, the amount is listed as 300.00.
        Assert.Contains(d.Customer.Name & " " & d.Till.Name & " 300.00", site.PlainText)
        ' Unlike the voucher list, the receipt list links back to the entry page, not to a print
        ' page.
        Assert.Contains("CustomerPaymentReceiptEntry.aspx?Id=" & receiptId, site.Html)

        site.Get("/printCustomerPaymentReceipt.aspx?Id=" & receiptId)
        Assert.Equal(d.Customer.Name, site.Text("lblPaidTo"))
        Assert.Equal(d.Till.Name, site.Text("lblPaidFrom"))
        Assert.Equal("300.00", site.Text("lblAmount"))
    End Sub

    ''' <summary>
    ''' Sells as a new salesman, saves a 5% daily rule for them, runs the calculation on the page,
    ''' then posts the bonus as a payment voucher from the till and finds it among the vouchers.
    ''' </summary>
    <Fact>
    Public Sub BonusIsCalculatedFromSalesAndPaidAsAnEmployeeVoucher()
        Dim d = Data()
        Dim salesman = NewSalesman(Admin, "Bonus salesman " & Suffix())
        ' Two units of a 100.00 service item, with no cash paid, give sales of 200.00 for this
        ' salesman alone.
        Sell(Admin, d, salesman, 2D, 0D)
        Dim message As String = Nothing
        ' The rule id argument is the literal 0, so the id the service returns is dropped. The
        ' message is the assertion's failure text.
        Assert.True(New BonusService().SaveBonusRule(Admin, New BonusRuleRecord() With {.RuleName = "Five " & Suffix(), .RuleType = "Flat", .PeriodType = "Daily", .BonusPercent = 5D, .SalesPersonId = salesman.Id, .IsActive = True}, 0, message), message)

        Dim site = SiteClient.SignedIn()
        site.Get("/BonusCalculation.aspx")
        ' The run is limited to today and to this salesman, so other tests' sales don't enter the
        ' figures.
        site.Post(Fields("ddlPeriodType", "Daily", "txtFromDate", Today, "txtToDate", Today, "ddlSalesPerson", Id(salesman.Id)), "btnRun")
        Assert.Equal("Bonus calculation completed.", site.Text("lblMessage"))
        ' Sales 200.00 of 1 invoice, 5% gives 10.00, nothing paid yet.
        Assert.Contains(salesman.Name & " 200.00 1 0.00 200.00", site.PlainText)
        ' 5% of 200.00 is 10.00. The line shows bonus 10.00, nothing deducted or paid, and 10.00
        ' still payable.
        Assert.Contains("10.00 0.00 10.00 0.00 10.00", site.PlainText)
        ' Load with no fields posted shows the same calculation again rather than running a new
        ' one.
        site.Post(Nothing, "btnLoad")
        Assert.Contains(salesman.Name & " 200.00 1 0.00 200.00", site.PlainText)

        site.Get("/BonusVoucher.aspx?period=Daily&from=" & Today & "&to=" & Today & "&salesPersonId=" & Id(salesman.Id))
        ' The post checkbox sits inside a generated list, so its full posted name is read from the
        ' page's HTML. Posting it as "on" ticks that row.
        Dim postCheckBoxName = Regex.Match(site.Html, "name=""([^""]*chkPost)""").Groups(1).Value
        ' The remarks name the salesman so the voucher list search below finds exactly this bonus
        ' payment.
        site.Post(Fields("ddlPaidFromAccount", Id(d.Till.AccountId), postCheckBoxName, "on", "txtRemarks", "Bonus " & salesman.Name), "btnPostSelected")
        Assert.Equal("1 bonus voucher(s) posted successfully.", site.Text("lblMessage"))
        ' After posting, the whole 10.00 shows as paid and nothing is left pending.
        Assert.Contains(salesman.Name & " 10.00 0.00 10.00 10.00 0.00", site.PlainText)

        site.Get("/PaymentVouchers.aspx")
        site.Post(Fields("txtKeyword", "Bonus " & salesman.Name), "btnSearch")
        ' A bonus payment is listed as an Employee voucher paid from the chosen till.
        Assert.Contains("Employee " & salesman.Name & " " & d.Till.Name & " 10.00", site.PlainText)
    End Sub

    ''' <summary>
    ''' Records a cash bonus investment for the customer, edits its amount, and checks that deleting
    ''' it is refused without a reason and accepted with one.
    ''' </summary>
    <Fact>
    Public Sub CustomerInvestmentIsRecordedEditedAndDeletedWithAReason()
        Dim d = Data()
        Dim reference = "INV-" & Suffix()
        ' The period runs from ten days before today to twenty after, so today's investment date
        ' falls inside it. These dates are merged into each save.
        Dim period = Fields("txtInvestmentDate", Today, "txtPeriodStartDate", Date.Today.AddDays(-10).ToString("yyyy-MM-dd"), "txtPeriodEndDate", Date.Today.AddDays(20).ToString("yyyy-MM-dd"))
        Dim site = SiteClient.SignedIn()
        site.Get("/CustomerInvestments.aspx")
        site.Post(Merge(period, Fields("ddlCustomer", Id(d.Customer.AccountId), "ddlInvestmentType", "CASH_BONUS", "txtAmount", "500", "txtReferenceNo", reference)), "btnSave")
        Assert.Equal("Customer investment saved successfully.", site.Text("lblMessage"))
        ' Filtering by this customer and the CASH_BONUS type keeps only this test's investment in
        ' the grid.
        site.Post(Fields("ddlFilterCustomer", Id(d.Customer.AccountId), "ddlFilterType", "CASH_BONUS"), "btnLoad")
        ' The stored key CASH_BONUS is displayed as "Cash bonus".
        Assert.Contains(d.Customer.Name & " Cash bonus 500.00", site.PlainText)

        ' Raising the edit event loads the listed investment back into the form, shown by its
        ' reference number.
        site.Post(Nothing, eventTarget:="btnEditInvestment")
        Assert.Equal(reference, site.Field("txtReferenceNo"))
        ' Only the amount changes, but the period dates are posted again with it.
        site.Post(Merge(period, Fields("txtAmount", "650")), "btnSave")
        Assert.Contains(d.Customer.Name & " Cash bonus 650.00 " & reference, site.PlainText)

        site.Post(Nothing, eventTarget:="btnEditInvestment")
        ' An empty delete reason is refused before anything is removed.
        site.Post(Fields("txtDeleteReason", ""), "btnDelete")
        Assert.Equal("Delete reason is required.", site.Text("lblMessage"))
        site.Post(Fields("txtDeleteReason", "Entered twice"), "btnDelete")
        Assert.Equal("Customer investment deleted successfully.", site.Text("lblMessage"))
        ' After deletion the investment's reference no longer appears anywhere on the page.
        Assert.DoesNotContain(reference, site.PlainText)
    End Sub

    ''' <summary>
    ''' A manager opens a session for a cashier's till on the page; the cashier's voucher and
    ''' receipt then move the summary. A deposit is capped by the cash held, and closing records the
    ''' shortfall.
    ''' </summary>
    <Fact>
    Public Sub ManagerOpensAUsersCashSessionWhoseSummaryCountsTheirVoucherReceiptAndDeposit()
        Dim d = Data()
        ' The session's user is a login of the admin's branch; the built-in users have no Logins row,
        ' so that user's voucher and receipt are posted here through the services as that login. The
        ' till is the session's own: a new login may get LoginId 1, the built-in admin's id.
        Dim till = NewTill(Admin, "Session till " & Suffix())
        Dim loginName = "till" & Suffix()
        Dim message As String = Nothing
        Dim security As New SecurityService()
        ' The login is tied to the shared customer account and given the Cashier role in the
        ' admin's branch only.
        Dim login As New ManagedLoginRecord() With {.LoginName = loginName, .Password = "till-pass", .AccountId = d.Customer.AccountId, .StatusId = 1,
            .BranchAssignments = New List(Of BranchAccessRecord) From {New BranchAccessRecord() With {.BranchId = Admin.BranchId, .RoleId = security.GetRoles().Single(Function(r) r.RoleName = "Cashier").RoleId}}}
        ' SaveUser returns the new login id, greater than zero on success. The identity built from
        ' it is what the services see as the cashier.
        Dim cashier = New UserIdentity() With {.UserId = security.SaveUser(login, Admin, message), .UserName = loginName, .RoleName = "Cashier", .EnterpriseId = Admin.EnterpriseId, .BranchId = Admin.BranchId}
        Assert.True(cashier.UserId > 0, message)

        Dim site = SiteClient.SignedIn()
        site.Get("/CashSessions.aspx")
        Assert.Contains("New Opening Cash", site.PlainText)
        site.Get("/CashSessionEntry.aspx")
        ' The assigned user is picked by the login name shown in the drop-down.
        site.Post(Fields("ddlCashAccount", Id(till.AccountId), "ddlAssignedUser", site.OptionValue("ddlAssignedUser", loginName), "txtOpeningAmount", "1000"), "btnSaveSession")
        Assert.Equal("Opening cash saved successfully.", site.Text("lblMessage"))
        ' The session URL is kept so the summary can be reloaded after the service calls below.
        Dim sessionUrl = site.Url

        Dim ignored As Integer
        ' A 200.00 payment to the supplier out of the session's till, entered by the cashier.
        Assert.True(New PaymentVoucherService().Save(cashier, New PaymentVoucherRecord() With {.VoucherDate = Date.Today, .PaidToCategoryKey = "Supplier", .PaidToAccountId = d.Supplier.AccountId, .PaidFromCategoryKey = "CashAccounts", .PaidFromAccountId = till.AccountId, .Amount = 200D}, ignored, message), message)
        ' A 300.00 customer receipt into the same till, also entered by the cashier.
        Assert.True(New CustomerPaymentReceiptService().Save(cashier, New PaymentVoucherRecord() With {.VoucherDate = Date.Today, .PaidToAccountId = d.Customer.AccountId, .PaidFromCategoryKey = "CashAccounts", .PaidFromAccountId = till.AccountId, .Amount = 300D}, ignored, message), message)
        site.Get(sessionUrl)
        ' Expected cash is 1,000.00 opening plus 300.00 received less 200.00 paid, or 1,100.00.
        ' Figures show thousands separators.
        Assert.Equal({"1,000.00", "300.00", "200.00", "1,100.00"}, {site.Text("lblSummaryOpening"), site.Text("lblSummaryReceipts"), site.Text("lblSummaryPayments"), site.Text("lblSummaryExpected")})

        ' Choosing the bank category posts back so the deposit account list is filled with bank
        ' accounts.
        site.Post(Fields("ddlDepositToCategory", "BankAccounts"), eventTarget:="ddlDepositToCategory")
        ' One cent over the 1,100.00 in the session is refused.
        site.Post(Fields("ddlDepositToAccount", Id(d.Bank.Id), "txtDepositAmount", "1100.01"), "btnAddDeposit")
        Assert.Equal("Deposit amount cannot exceed the available cash in the current session.", site.Text("lblMessage"))
        site.Post(Fields("ddlDepositToAccount", Id(d.Bank.Id), "txtDepositAmount", "100"), "btnAddDeposit")
        Assert.Equal("Deposit recorded successfully.", site.Text("lblMessage"))
        ' A 100.00 deposit lowers the expected cash from 1,100.00 to 1,000.00.
        Assert.Equal({"100.00", "1,000.00"}, {site.Text("lblSummaryDeposits"), site.Text("lblSummaryExpected")})
        Assert.Contains(d.Bank.Name & " 100.00", site.PlainText)

        ' Counting 990.00 against 1,000.00 expected leaves a difference of -10.00.
        site.Post(Fields("txtActualClosingAmount", "990"), "btnCloseSession")
        Assert.Equal("Cash session closed successfully.", site.Text("lblMessage"))
        Assert.Equal({"990.00", "-10.00", "Closed"}, {site.Text("lblSummaryActual"), site.Text("lblSummaryDifference"), site.Text("lblSessionStatus")})
        site.Get("/CashSessions.aspx")
        ' The history row lists till, user, opening, a 0.00 sales figure (no sales went through
        ' this till), receipts, payments, deposits, expected and actual cash.
        Assert.Contains(till.Name & " " & loginName & " 1,000.00 0.00 300.00 200.00 100.00 1,000.00 990.00", site.PlainText)
        ' The trailing quote makes the check match this exact id and not a longer one that starts
        ' with the same digits.
        Assert.Contains("CashSessionEntry.aspx?Id=" & Regex.Match(sessionUrl, "Id=(\d+)").Groups(1).Value & """", site.Html)

        ' A link to a session that doesn't exist opens a new form, which opens the user's next session.
        site.Get("/CashSessionEntry.aspx?Id=" & Id(Integer.MaxValue))
        Assert.Equal("Cash session was not found.", site.Text("lblMessage"))
        ' The earlier session is closed, so the same user may be given a new one.
        site.Post(Fields("ddlCashAccount", Id(till.AccountId), "ddlAssignedUser", site.OptionValue("ddlAssignedUser", loginName), "txtOpeningAmount", "50"), "btnSaveSession")
        Assert.Equal("Opening cash saved successfully.", site.Text("lblMessage"))
    End Sub

    ''' <summary>
    ''' Payment voucher rules through the service: required fields in order, a bank cheque voucher
    ''' kept and updated in place, and deletion on the page only with a reason.
    ''' </summary>
    <Fact>
    Public Sub PaymentVoucherNeedsAccountsAndAnAmountAndADeleteReason()
        Dim d = Data()
        Dim service As New PaymentVoucherService()
        Dim message As String = Nothing
        Dim voucherId As Integer
        ' The paid-to account is left at 0, so the first check fails. Each step then fixes one
        ' field to reach the next check.
        Dim voucher = New PaymentVoucherRecord() With {.VoucherDate = Date.Today, .PaidToCategoryKey = "Customer", .PaidFromCategoryKey = "CashAccounts", .PaidFromAccountId = d.Till.AccountId, .Amount = 5D}
        Assert.False(service.Save(Admin, voucher, voucherId, message))
        Assert.Equal("Select a paid to account.", message)
        voucher.PaidToAccountId = d.Customer.AccountId
        voucher.PaidFromAccountId = 0
        Assert.False(service.Save(Admin, voucher, voucherId, message))
        Assert.Equal("Select a paid from account.", message)
        voucher.PaidFromAccountId = d.Till.AccountId
        voucher.Amount = 0D
        Assert.False(service.Save(Admin, voucher, voucherId, message))
        Assert.Equal("Amount must be greater than zero.", message)

        ' A bank payment keeps its cheque; an update keeps the id; delete needs a reason, then the voucher is gone.
        voucher = New PaymentVoucherRecord() With {.VoucherDate = Date.Today, .PaidToCategoryKey = "Supplier", .PaidToAccountId = d.Supplier.AccountId, .PaidFromCategoryKey = "BankAccounts", .PaidFromAccountId = d.Bank.Id,
            .Amount = 70D, .InstrumentNo = "CHQ-" & Suffix(), .ChequeStatus = 1, .ChequeDate = Date.Today.AddDays(5)}
        Assert.True(service.Save(Admin, voucher, voucherId, message), message)
        Dim saved = service.GetVoucherById(Admin, voucherId)
        Assert.Equal(d.Supplier.Name, saved.PaidToName)
        Assert.Equal(d.Bank.Name, saved.PaidFromName)
        Assert.Equal(voucher.InstrumentNo, saved.InstrumentNo)
        Assert.Equal(Date.Today.AddDays(5), saved.ChequeDate.Value)
        ' Saving the record read back, which carries its id, updates it. The returned id equals
        ' the original.
        saved.Amount = 75D
        Dim updatedId As Integer
        Assert.True(service.Save(Admin, saved, updatedId, message), message)
        Assert.Equal(voucherId, updatedId)
        Assert.Equal(75D, service.GetVoucherById(Admin, voucherId).Amount)

        Dim site = SiteClient.SignedIn()
        site.Get("/PaymentVoucherEntry.aspx?Id=" & Id(voucherId))
        ' A reason of only a space is refused like an empty one.
        site.Post(Fields("txtDeleteReason", " "), "btnDeleteVoucher")
        Assert.Equal("Delete reason is required.", site.Text("lblVoucherMessage"))
        site.Post(Fields("txtDeleteReason", "Cheque cancelled"), "btnDeleteVoucher")
        ' A successful delete leaves the entry page for the voucher list.
        Assert.EndsWith("/PaymentVouchers.aspx", site.Url)
        Assert.Null(service.GetVoucherById(Admin, voucherId))
        site.Get("/printPaymentVoucher.aspx?Id=" & Id(voucherId))
        ' Printing a deleted voucher returns HTTP 404.
        Assert.Equal(404, site.Status)
        ' The deleted voucher's link opens a new form, and saving it makes a new voucher.
        site.Get("/PaymentVoucherEntry.aspx?Id=" & Id(voucherId))
        Assert.Equal("Payment voucher was not found.", site.Text("lblVoucherMessage"))
        ' The form for the missing id behaves as a new entry, so the category postback and save
        ' make a fresh voucher.
        site.Post(Fields("ddlPaidToCategory", "Supplier"), eventTarget:="ddlPaidToCategory")
        site.Post(Fields("ddlPaidTo", Id(d.Supplier.AccountId), "ddlPaidFrom", Id(d.Till.AccountId), "txtAmount", "70"), "btnSaveVoucher")
        Assert.StartsWith("Payment voucher saved successfully.", site.Text("lblVoucherMessage"))
    End Sub

    ''' <summary>
    ''' Receipt rules through the service: account options by category, a customer and received-in
    ''' account required, kept apart from payment vouchers, and deletion only with a reason.
    ''' </summary>
    <Fact>
    Public Sub ReceiptNeedsACustomerAndAnAccountAndListsCashAccountsAsItReadsThem()
        Dim d = Data()
        Dim service As New CustomerPaymentReceiptService()
        ' Cash options carry the till's account id and name. The bank option carries the bank
        ' record's Id.
        Assert.Contains(service.GetReceiptAccountOptions(Admin, "CashAccounts"), Function(o) o.Id = d.Till.AccountId AndAlso o.Name = d.Till.Name)
        Assert.Contains(service.GetReceiptAccountOptions(Admin, "BankAccounts"), Function(o) o.Id = d.Bank.Id)

        Dim message As String = Nothing
        Dim receiptId As Integer
        ' No customer is set, so the first refusal names the customer. Clearing the account then
        ' brings out the received-in check.
        Dim receipt = New PaymentVoucherRecord() With {.VoucherDate = Date.Today, .PaidFromCategoryKey = "CashAccounts", .PaidFromAccountId = d.Till.AccountId, .Amount = 40D}
        Assert.False(service.Save(Admin, receipt, receiptId, message))
        Assert.Equal("Select a customer.", message)
        receipt.PaidToAccountId = d.Customer.AccountId
        receipt.PaidFromAccountId = 0
        Assert.False(service.Save(Admin, receipt, receiptId, message))
        Assert.Equal("Select a received in account.", message)

        receipt.PaidFromAccountId = d.Till.AccountId
        Assert.True(service.Save(Admin, receipt, receiptId, message), message)
        Assert.Equal(d.Till.Name, service.GetReceiptById(Admin, receiptId).PaidFromName)
        ' Receipts and payment vouchers share the Vouchers table: neither screen reads the other's rows.
        Assert.Null(New PaymentVoucherService().GetVoucherById(Admin, receiptId))
        ' An empty reason leaves the receipt in place; the same call with a reason then removes
        ' it.
        Assert.False(service.DeleteReceipt(Admin, receiptId, "", message))
        Assert.Equal("Delete reason is required.", message)
        Assert.True(service.DeleteReceipt(Admin, receiptId, "Bounced", message), message)
        Assert.Null(service.GetReceiptById(Admin, receiptId))
        ' The deleted receipt's link opens a new form, and saving it makes a new receipt.
        Dim site = SiteClient.SignedIn()
        site.Get("/CustomerPaymentReceiptEntry.aspx?Id=" & Id(receiptId))
        ' The missing receipt's id opens an empty form whose save creates a new receipt.
        Assert.Equal("Payment receipt was not found.", site.Text("lblReceiptMessage"))
        site.Post(Fields("ddlCustomer", Id(d.Customer.AccountId), "ddlReceiptFrom", Id(d.Till.AccountId), "txtAmount", "40"), "btnSaveReceipt")
        Assert.StartsWith("Customer payment receipt saved successfully.", site.Text("lblReceiptMessage"))
    End Sub

    ''' <summary>
    ''' In a private branch: only a manager opens or closes a session, and a user has one open
    ''' session at a time. Deposits go to another account and stay within the session's cash. Closed
    ''' sessions can't be changed.
    ''' </summary>
    <Fact>
    Public Sub CashSessionIsForManagersOnePerUserAndDepositsStayWithinTheCash()
        Dim branch = PrivateBranch()
        ' The cashier gets a random id, which is also the session's assigned login id, so
        ' GetOpenSession finds the session through this identity.
        Dim cashierId = Random.Next(100000, 999999)
        Dim manager = BranchUser(branch, 1, "Manager")
        Dim cashier = BranchUser(branch, cashierId, "Cashier")
        Dim till = NewTill(manager, "Session till " & Suffix())
        Dim otherTill = NewTill(manager, "Other till " & Suffix())
        Dim service As New CashSessionService()
        Dim message As String = Nothing
        Dim sessionId As Integer
        ' The session opens this till with 100.00 for the cashier.
        Dim session = New CashSessionRecord() With {.SessionDate = Date.Today, .CashAccountId = till.AccountId, .AssignedLoginId = cashierId, .OpeningAmount = 100D}

        Assert.False(service.SaveSession(cashier, session, sessionId, message))
        Assert.Equal("Only managers can open or update cash sessions.", message)
        Assert.True(service.SaveSession(manager, session, sessionId, message), message)
        Assert.Equal(sessionId, service.GetOpenSession(cashier).SessionId)
        Dim second = New CashSessionRecord() With {.SessionDate = Date.Today, .CashAccountId = otherTill.AccountId, .AssignedLoginId = cashierId, .OpeningAmount = 5D}
        ' A second session for the same user is refused even on a different till, while the first
        ' is open.
        Assert.False(service.SaveSession(manager, second, 0, message))
        Assert.Equal("This user already has an open cash session. Close it before creating a new one.", message)

        ' The assigned user may deposit, up to the cash in the session, but not into its own cash account.
        Dim deposit = New CashSessionDepositRecord() With {.SessionId = sessionId, .DepositDate = Date.Today, .DepositToCategoryKey = "CashAccounts", .DepositToAccountId = till.AccountId, .Amount = 10D}
        Assert.False(service.AddDeposit(cashier, deposit, message))
        Assert.Equal("Deposit target cannot be the same cash account.", message)
        deposit.DepositToAccountId = otherTill.AccountId
        ' With only the 100.00 opening in the session, 100.01 is over the limit.
        deposit.Amount = 100.01D
        Assert.False(service.AddDeposit(cashier, deposit, message))
        Assert.Equal("Deposit amount cannot exceed the available cash in the current session.", message)
        ' Exactly the available 100.00 is accepted, so the limit includes the full amount.
        deposit.Amount = 100D
        Assert.True(service.AddDeposit(cashier, deposit, message), message)
        Assert.Equal(otherTill.Name, service.GetDeposits(cashier, sessionId).Single().DepositToAccountName)

        ' The cashier can deposit but not close. Closing takes the counted amount, 0 here, and a
        ' note.
        Assert.False(service.CloseSession(cashier, sessionId, 0D, "", message))
        Assert.Equal("Only managers can close cash sessions.", message)
        Assert.True(service.CloseSession(manager, sessionId, 0D, "", message), message)
        Assert.Null(service.GetOpenSession(cashier))
        ' A closed session takes no more deposits.
        Assert.False(service.AddDeposit(cashier, deposit, message))
        Assert.Equal("This cash session is already closed.", message)
        ' The closed session's own id is set so the save is treated as an edit of it.
        session.SessionId = sessionId
        Assert.False(service.SaveSession(manager, session, sessionId, message))
        Assert.Equal("Closed cash sessions cannot be edited.", message)
        ' Once closed, the user may be given a new session.
        Assert.True(service.SaveSession(manager, second, 0, message), message)
    End Sub

    ''' <summary>
    ''' Checks the session arithmetic through the service: opening plus cash sales and receipts into
    ''' the till, less vouchers paid from it and deposits.
    ''' </summary>
    <Fact>
    Public Sub ExpectedClosingCashIsOpeningPlusCashSalesAndReceiptsLessPaymentsAndDeposits()
        Dim branch = PrivateBranch()
        Dim manager = BranchUser(branch, Random.Next(100000, 999999), "Manager")
        Dim d = NewAccounts(manager)
        ' A second till whose voucher must not count toward the session.
        Dim elsewhere = NewTill(manager, "Elsewhere till " & Suffix())
        Dim service As New CashSessionService()
        Dim message As String = Nothing
        Dim sessionId As Integer
        ' The manager assigns the session to themself with 200.00 opening.
        Assert.True(service.SaveSession(manager, New CashSessionRecord() With {.SessionDate = Date.Today, .CashAccountId = d.Till.AccountId, .AssignedLoginId = manager.UserId, .OpeningAmount = 200D}, sessionId, message), message)

        ' Ten units at 100.00 with 1,000.00 cash paid into the till add 1,000.00 of cash sales.
        Sell(manager, d, NewSalesman(manager, "Till salesman " & Suffix()), 10D, 1000D)
        Dim ignored As Integer
        Assert.True(New CustomerPaymentReceiptService().Save(manager, New PaymentVoucherRecord() With {.VoucherDate = Date.Today, .PaidToAccountId = d.Customer.AccountId, .PaidFromCategoryKey = "CashAccounts", .PaidFromAccountId = d.Till.AccountId, .Amount = 150D}, ignored, message), message)
        Assert.True(New PaymentVoucherService().Save(manager, New PaymentVoucherRecord() With {.VoucherDate = Date.Today, .PaidToCategoryKey = "Supplier", .PaidToAccountId = d.Supplier.AccountId, .PaidFromCategoryKey = "CashAccounts", .PaidFromAccountId = d.Till.AccountId, .Amount = 80D}, ignored, message), message)
        ' Not from this till: left out.
        Assert.True(New PaymentVoucherService().Save(manager, New PaymentVoucherRecord() With {.VoucherDate = Date.Today, .PaidToCategoryKey = "Supplier", .PaidToAccountId = d.Supplier.AccountId, .PaidFromCategoryKey = "CashAccounts", .PaidFromAccountId = elsewhere.AccountId, .Amount = 7D}, ignored, message), message)
        ' 500.00 leaves the till for the bank.
        Assert.True(service.AddDeposit(manager, New CashSessionDepositRecord() With {.SessionId = sessionId, .DepositDate = Date.Today, .DepositToCategoryKey = "BankAccounts", .DepositToAccountId = d.Bank.Id, .Amount = 500D}, message), message)

        Dim session = service.GetSession(manager, sessionId)
        ' 200 + 1,000 + 150 - 80 - 500 = 770. The 7.00 voucher from the other till is not counted.
        Assert.Equal({200D, 1000D, 150D, 80D, 500D, 770D}, {session.OpeningAmount, session.SalesAmount, session.ReceiptAmount, session.PaymentVoucherAmount, session.DepositAmount, session.ExpectedClosingAmount})
        ' Closing with 760.00 counted against 770.00 expected gives -10.00.
        Assert.True(service.CloseSession(manager, sessionId, 760D, "Short", message), message)
        session = service.GetSession(manager, sessionId)
        Assert.Equal(-10D, session.DifferenceAmount)
        ' History for today with an empty keyword includes this closed session with the same
        ' expected amount.
        Assert.Contains(service.GetSessionHistory(manager, Date.Today, Date.Today, ""), Function(s) s.SessionId = sessionId AndAlso s.IsClosed AndAlso s.ExpectedClosingAmount = 770D)
    End Sub

    ''' <summary>
    ''' Bonus rules through the service: a run needs salesman sales, payments need a run, an account
    ''' and a payable balance, and a rerun is refused when it would leave more paid than earned.
    ''' </summary>
    <Fact>
    Public Sub BonusNeedsActivityAndARunAndIsNotPaidOrRecalculatedBeyondTheNetBonus()
        Dim branch = PrivateBranch()
        Dim manager = BranchUser(branch, 1, "Admin")
        Dim d = NewAccounts(manager)
        Dim salesman = NewSalesman(manager, "Rules salesman " & Suffix())
        Dim bonus As New BonusService()
        Dim message As String = Nothing
        ' Nothing has been sold in the fresh branch yet, so the run returns Nothing with a
        ' message.
        Assert.Null(bonus.RunCalculation(manager, "Daily", Date.Today, Date.Today, Nothing, "", message))
        Assert.Equal("No salesman-linked sales activity was found for the selected period.", message)

        ' Four units at 100.00 make 400.00; the 10% rule gives a net bonus of 40.00.
        Sell(manager, d, salesman, 4D, 0D)
        Dim rule = New BonusRuleRecord() With {.RuleName = "Ten", .RuleType = "Flat", .PeriodType = "Daily", .BonusPercent = 10D, .SalesPersonId = salesman.Id, .IsActive = True}
        Dim ruleId As Integer
        Assert.True(bonus.SaveBonusRule(manager, rule, ruleId, message), message)
        Dim result = bonus.RunCalculation(manager, "Daily", Date.Today, Date.Today, Nothing, "", message)
        Assert.Equal(40D, result.Lines.Single().NetBonus)
        Dim calculationId = result.Header.CalculationId

        ' A calculation id of 0 is refused and the call returns 0 instead of a voucher id.
        Assert.Equal(0, bonus.PostBonusPayment(manager, 0, salesman.Id, 5D, Date.Today, "CashAccounts", d.Till.AccountId, "", message))
        Assert.Equal("Run bonus calculation first.", message)
        Assert.Equal(0, bonus.PostBonusPayment(manager, calculationId, salesman.Id, 5D, Date.Today, "CashAccounts", 0, "", message))
        Assert.Equal("Select a paid from account.", message)
        ' One cent over the 40.00 payable is refused.
        Assert.Equal(0, bonus.PostBonusPayment(manager, calculationId, salesman.Id, 40.01D, Date.Today, "CashAccounts", d.Till.AccountId, "", message))
        Assert.Equal("Bonus payment exceeds the payable balance.", message)
        ' A valid payment returns the new voucher's id, greater than zero.
        Assert.True(bonus.PostBonusPayment(manager, calculationId, salesman.Id, 30D, Date.Today, "CashAccounts", d.Till.AccountId, "", message) > 0, message)
        Dim candidate = bonus.GetBonusVoucherCandidates(manager, "Daily", Date.Today, Date.Today, Nothing).Single()
        ' 40.00 less 30.00 paid leaves 10.00 pending.
        Assert.Equal({30D, 10D}, {candidate.PaidAmount, candidate.PendingAmount})

        ' A lower rule would leave 30.00 paid above a 20.00 bonus: the new run is refused and the old one stays current.
        rule.RuleId = ruleId
        ' Saving with the existing RuleId updates the rule in place to 5%.
        rule.BonusPercent = 5D
        Assert.True(bonus.SaveBonusRule(manager, rule, ruleId, message), message)
        Assert.Null(bonus.RunCalculation(manager, "Daily", Date.Today, Date.Today, Nothing, "", message))
        Assert.Equal("Recalculation blocked because paid bonus for " & salesman.Name & " is greater than the newly computed net bonus.", message)
        ' The refused run leaves the first calculation current for the same period and dates.
        Assert.Equal(calculationId, bonus.GetCurrentCalculation(manager, "Daily", Date.Today, Date.Today, Nothing).Header.CalculationId)
        ' The current calculation is matched on period type, so Weekly finds none.
        Assert.Null(bonus.GetCurrentCalculation(manager, "Weekly", Date.Today, Date.Today, Nothing))
        Assert.Contains(bonus.GetCalculationHistory(manager), Function(h) h.CalculationId = calculationId)
    End Sub

    ''' <summary>
    ''' Customer investment validation in order: customer, period order, investment date inside the
    ''' period, custom type name, then amount. Also a type filter and a required delete reason.
    ''' </summary>
    <Fact>
    Public Sub CustomerInvestmentNeedsACustomerTypeAmountAndADateInsideItsPeriod()
        Dim d = Data()
        Dim service As New CustomerInvestmentService()
        Dim message As String = Nothing
        Dim investmentId As Integer
        Dim record = New CustomerInvestmentRecord() With {.InvestmentDate = Date.Today, .PeriodStartDate = Date.Today, .PeriodEndDate = Date.Today.AddDays(30), .InvestmentTypeKey = "CUSTOM", .InvestedAmount = 10D}
        ' The lambda shares record, investmentId and message with the test. Each call saves the
        ' record as it stands now and checks the refusal text.
        Dim refused = Sub(expected As String)
                          Assert.False(service.SaveInvestment(Admin, record, investmentId, message))
                          Assert.Equal(expected, message)
                      End Sub
        refused("Select a customer.")
        record.AccountId = d.Customer.AccountId
        ' An end date the day before the start date breaks the period order.
        record.PeriodEndDate = Date.Today.AddDays(-1)
        refused("Investment period end date must be on or after the start date.")
        record.PeriodEndDate = Date.Today.AddDays(30)
        ' Thirty-one days after a start of today is one day past the thirty-day period.
        record.InvestmentDate = Date.Today.AddDays(31)
        refused("Transaction date must fall inside the investment period.")
        record.InvestmentDate = Date.Today
        ' The CUSTOM type key is refused until a custom name is given.
        refused("Enter a custom type name.")
        record.CustomTypeName = "Shelf rent"
        record.InvestedAmount = 0D
        refused("Invested amount must be greater than zero.")
        record.InvestedAmount = 10D
        Assert.True(service.SaveInvestment(Admin, record, investmentId, message), message)
        ' For a custom type, the stored custom name is returned as the type name.
        Assert.Equal("Shelf rent", service.GetInvestmentById(Admin, investmentId).InvestmentTypeName)
        Assert.Contains(service.GetInvestments(Admin, Date.Today, Date.Today, d.Customer.AccountId, "CUSTOM"), Function(i) i.InvestmentId = investmentId)
        ' Filtering by another type key leaves this investment out.
        Assert.DoesNotContain(service.GetInvestments(Admin, Date.Today, Date.Today, d.Customer.AccountId, "CASH_BONUS"), Function(i) i.InvestmentId = investmentId)
        ' A reason of only a space is refused.
        Assert.False(service.DeleteInvestment(Admin, investmentId, " ", message))
        Assert.Equal("Delete reason is required.", message)
    End Sub

    ''' <summary>
    ''' In a private branch, receipts and vouchers a cashier entered are hidden from another cashier
    ''' of the same branch, both by id and in the history lists.
    ''' </summary>
    <Fact>
    Public Sub ACashierSeesOnlyTheReceiptsAndVouchersTheyEntered()
        Dim branch = PrivateBranch()
        Dim clerk = BranchUser(branch, Random.Next(100000, 999999), "Cashier")
        ' The second cashier's id is the first's plus one, so the two differ.
        Dim other = BranchUser(branch, clerk.UserId + 1, "Cashier")
        Dim d = NewAccounts(clerk)
        Dim receipts As New CustomerPaymentReceiptService()
        Dim vouchers As New PaymentVoucherService()
        Dim message As String = Nothing
        Dim receiptId, voucherId As Integer
        Assert.True(receipts.Save(clerk, New PaymentVoucherRecord() With {.VoucherDate = Date.Today, .PaidToAccountId = d.Customer.AccountId, .PaidFromCategoryKey = "CashAccounts", .PaidFromAccountId = d.Till.AccountId, .Amount = 60D}, receiptId, message), message)
        Assert.True(vouchers.Save(clerk, New PaymentVoucherRecord() With {.VoucherDate = Date.Today, .PaidToCategoryKey = "Supplier", .PaidToAccountId = d.Supplier.AccountId, .PaidFromCategoryKey = "CashAccounts", .PaidFromAccountId = d.Till.AccountId, .Amount = 30D}, voucherId, message), message)
        ' Single holds because the private branch has only this cashier's one receipt for today.
        Assert.Equal(receiptId, receipts.GetReceiptHistory(clerk, Date.Today, Date.Today, "").Single().VoucherId)
        Assert.Equal(voucherId, vouchers.GetVoucherById(clerk, voucherId).VoucherId)

        Assert.Null(receipts.GetReceiptById(other, receiptId))
        Assert.Empty(receipts.GetReceiptHistory(other, Date.Today, Date.Today, ""))
        Assert.Null(vouchers.GetVoucherById(other, voucherId))
        Assert.Empty(vouchers.GetVoucherHistory(other, Date.Today, Date.Today, ""))
    End Sub

    <Fact>
    Public Sub ReceiptStoredAsTypeOneIsUpdatedAndDeleted()
        Dim d = Data()
        Dim service As New CustomerPaymentReceiptService()
        Dim message As String = Nothing
        Dim receiptId As Integer
        Assert.True(service.Save(Admin, New PaymentVoucherRecord() With {.VoucherDate = Date.Today, .PaidToAccountId = d.Customer.AccountId, .PaidFromCategoryKey = "CashAccounts", .PaidFromAccountId = d.Till.AccountId, .Amount = 20D}, receiptId, message), message)
        ' Receipts of older data carry VoucherType 1; the receipt screens list and open them too.
        Using connection = DatabaseFactory.CreateConnection()
            ' The update is scoped by the admin's enterprise, branch and the receipt id, so only
            ' this row is changed.
            Using command As New System.Data.SqlClient.SqlCommand("UPDATE Vouchers SET VoucherType = 1 WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND Id = @Id", connection)
                command.Parameters.AddWithValue("@EnterpriseId", Admin.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", Admin.BranchId)
                command.Parameters.AddWithValue("@Id", receiptId)
                connection.Open()
                command.ExecuteNonQuery()
            End Using
        End Using

        ' Reading it back shows the receipt service still finds a row of type 1, and then updates
        ' and deletes it.
        Dim receipt = service.GetReceiptById(Admin, receiptId)
        receipt.Amount = 25D
        Assert.True(service.Save(Admin, receipt, receiptId, message), message)
        Assert.Equal(25D, service.GetReceiptById(Admin, receiptId).Amount)
        Assert.True(service.DeleteReceipt(Admin, receiptId, "Entered twice", message), message)
        Assert.Null(service.GetReceiptById(Admin, receiptId))
    End Sub

    ''' <summary>
    ''' A voucher saved on the page is rewritten to type 2 in the database, then updated, deleted
    ''' and reopened on the page to show it is gone.
    ''' </summary>
    <Fact>
    Public Sub PaymentVoucherStoredAsTypeTwoIsUpdatedAndDeletedOnThePage()
        Dim d = Data()
        Dim remarks = "Legacy " & Suffix()
        Dim site = SiteClient.SignedIn()
        site.Get("/PaymentVoucherEntry.aspx")
        site.Post(Fields("ddlPaidToCategory", "Supplier"), eventTarget:="ddlPaidToCategory")
        site.Post(Fields("ddlPaidTo", Id(d.Supplier.AccountId), "ddlPaidFrom", Id(d.Till.AccountId), "txtAmount", "40", "txtRemarks", remarks), "btnSaveVoucher")
        ' The saved voucher's id, read from the URL, is parsed below for the SQL parameter.
        Dim voucherId = Regex.Match(site.Url, "Id=(\d+)").Groups(1).Value
        ' Payment vouchers of older data carry VoucherType 2; the voucher screens list and open them too.
        Using connection = DatabaseFactory.CreateConnection()
            Using command As New System.Data.SqlClient.SqlCommand("UPDATE Vouchers SET VoucherType = 2 WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND Id = @Id", connection)
                command.Parameters.AddWithValue("@EnterpriseId", Admin.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", Admin.BranchId)
                command.Parameters.AddWithValue("@Id", Integer.Parse(voucherId, CultureInfo.InvariantCulture))
                connection.Open()
                command.ExecuteNonQuery()
            End Using
        End Using

        site.Get("/PaymentVoucherEntry.aspx?Id=" & voucherId)
        ' Saving a reopened voucher reports an update rather than a new save.
        site.Post(Fields("txtAmount", "45"), "btnSaveVoucher")
        Assert.StartsWith("Payment voucher updated successfully.", site.Text("lblVoucherMessage"))
        Assert.Equal("45.00", site.Field("txtAmount"))
        site.Post(Fields("txtDeleteReason", "Entered twice"), "btnDeleteVoucher")
        ' Deleting leads to the voucher list, where the search by remarks finds nothing.
        site.Post(Fields("txtKeyword", remarks), "btnSearch")
        Assert.DoesNotContain(remarks, site.PlainText)
        site.Get("/PaymentVoucherEntry.aspx?Id=" & voucherId)
        Assert.Equal("Payment voucher was not found.", site.Text("lblVoucherMessage"))
    End Sub

    ' ---- helpers ----

    Private Shared Function Suffix() As String
        ' Six random digits made unique per test run's names. The lock guards the shared
        ' generator.
        SyncLock Random
            Return Random.Next(100000, 999999).ToString(CultureInfo.InvariantCulture)
        End SyncLock
    End Function

    Private Shared Function Id(value As Integer) As String
        ' Invariant culture keeps numbers as plain digits with no group separators.
        Return value.ToString(CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Builds posted form fields from alternating name and value arguments. A later pair with the
    ''' same name replaces an earlier one, and an odd count throws on the last index.
    ''' </summary>
    Private Shared Function Fields(ParamArray pairs As String()) As Dictionary(Of String, String)
        Dim result As New Dictionary(Of String, String)()
        For i = 0 To pairs.Length - 1 Step 2
            result(pairs(i)) = pairs(i + 1)
        Next
        Return result
    End Function

    Private Shared Function Merge(first As Dictionary(Of String, String), second As Dictionary(Of String, String)) As Dictionary(Of String, String)
        ' Starts from a copy of the first set, so first is not changed; second's values win on
        ' shared names. For example, period merged with txtAmount keeps the dates and sets the
        ' amount.
        Dim result As New Dictionary(Of String, String)(first)
        For Each pair In second
            result(pair.Key) = pair.Value
        Next
        Return result
    End Function

    ''' <summary>The accounts the site tests use, made once for the built-in admin's branch.</summary>
    Private Shared Function Data() As Accounts
        ' Filled on the first call only; later calls return the same accounts.
        If _data Is Nothing Then _data = NewAccounts(Admin)
        Return _data
    End Function

    ''' <summary>A branch of this test's own (no row in AppBranches needed), so sessions and bonus runs meet no other data.</summary>
    Private Shared Function PrivateBranch() As Integer
        ' Drawn from the same range as the suffixes, apart from the branches the site tests use.
        Return Random.Next(100000, 999999)
    End Function

    ''' <summary>
    ''' A hand-made identity in enterprise 0 and the given branch, holding one active role of the
    ''' given name and the admin's permission keys. The user name is the lowercased role plus the
    ''' id, for example cashier123456.
    ''' </summary>
    Private Shared Function BranchUser(branchId As Integer, userId As Integer, role As String) As UserIdentity
        Return New UserIdentity() With {.UserId = userId, .UserName = role.ToLowerInvariant() & Id(userId), .RoleName = role, .EnterpriseId = 0, .BranchId = branchId,
            .Roles = New List(Of AppRoleRecord) From {New AppRoleRecord() With {.RoleName = role, .IsActive = True}}, .PermissionKeys = Admin.PermissionKeys, .MaxSalesDiscountPercent = 100D}
    End Function

    ''' <summary>
    ''' Creates a fresh customer, supplier, till and bank for the user's branch, each named with one
    ''' shared suffix.
    ''' </summary>
    Private Shared Function NewAccounts(user As UserIdentity) As Accounts
        Dim s = Suffix()
        Dim message As String = Nothing
        Dim d As New Accounts()
        d.Customer = New CustomerRecord() With {.Name = "Cash customer " & s, .MobileNo = "0345" & s & "1", .BalanceSide = "Dr"}
        Assert.True(New CustomerService().Save(user, d.Customer, message, True), message)
        Dim category As New AccountCategoryRecord() With {.CategoryName = "Cash suppliers " & s, .AppliesToSupplier = True}
        ' The supplier is placed in this new supplier category; the next line reads the CategoryId
        ' set on the record by Save.
        Assert.True(New AccountCategoryService().Save(user, category, message), message)
        d.Supplier = New CustomerRecord() With {.Name = "Cash supplier " & s, .MasterCategoryId = category.CategoryId, .BalanceSide = "Cr"}
        Assert.True(New SupplierService().Save(user, d.Supplier, message), message)
        d.Till = NewTill(user, "Till " & s)
        d.Bank = New MasterDataRecord() With {.Name = "Bank " & s}
        Assert.True(New MasterDataService().Save(user, "BankAccounts", d.Bank, message), message)
        Return d
    End Function

    Private Shared Function NewTill(user As UserIdentity, name As String) As CustomerRecord
        ' A till is a cash account saved through CashAccountService; its AccountId is what
        ' sessions, vouchers and sales refer to.
        Dim till As New CustomerRecord() With {.Name = name, .BalanceSide = "Dr"}
        Dim message As String = Nothing
        Assert.True(New CashAccountService().Save(user, till, message), message)
        Return till
    End Function

    ''' <summary>
    ''' Makes an employee in a category marked for employees and as sales person. It returns the
    ''' employee's account id and name, the pair the bonus and sales calls take.
    ''' </summary>
    Private Shared Function NewSalesman(user As UserIdentity, name As String) As LookupItemRecord
        Dim message As String = Nothing
        Dim category As New AccountCategoryRecord() With {.CategoryName = "Sales staff " & Suffix(), .AppliesToEmployee = True, .IsSalesPerson = True}
        Assert.True(New AccountCategoryService().Save(user, category, message), message)
        Dim employee As New EmployeeRecord() With {.Name = name, .MasterCategoryId = category.CategoryId, .BalanceSide = "Dr"}
        Assert.True(New EmployeeService().Save(user, employee, message), message)
        Return New LookupItemRecord() With {.Id = employee.AccountId, .Name = name}
    End Function

    ''' <summary>Sells qty of a 100.00 service item to the customer by the salesman, with the cash paid into the till.</summary>
    Private Shared Sub Sell(user As UserIdentity, d As Accounts, salesman As LookupItemRecord, qty As Decimal, cash As Decimal)
        Dim message As String = Nothing
        Dim s = Suffix()
        Dim masters As New MasterDataService()
        Dim group As New MasterDataRecord() With {.Name = "Cash group " & s, .Abbreviation = "C" & s}
        Dim subGroup As New MasterDataRecord() With {.Name = "Cash sub " & s}
        Dim company As New MasterDataRecord() With {.Name = "Cash brand " & s}
        Assert.True(masters.Save(user, "ProductGroups", group, message), message)
        Assert.True(masters.Save(user, "ProductSubGroups", subGroup, message), message)
        Assert.True(masters.Save(user, "Companies", company, message), message)
        Dim catalog As New ProductCatalogService()
        Dim family As New ProductFamilyRecord() With {.FamilyName = "Service " & s, .GroupId = group.Id, .SubGroupId = subGroup.Id, .CompanyId = company.Id}
        Assert.True(catalog.SaveFamily(user, family, message), message)
        Dim item As New ProductVariantRecord() With {.VariantName = "Service " & s, .Barcode = "CS" & s, .SalePrice = 100D, .NetSalePrice = 100D, .MarketSalePrice = 100D,
            .TaxPercent = 0D, .UnitOfMeasure = "Pcs", .IsServiceItem = True, .IsPrimaryVariant = True}
        Assert.True(catalog.SaveVariant(user, family, item, message), message)

        Dim sales As New SalesInvoiceService()
        Dim lines As New List(Of SalesInvoiceLineRecord)()
        ' The line list starts empty, so the product becomes lines(0); both Qty and DisplayQty are
        ' then set to qty.
        sales.AddOrIncrementLine(lines, sales.GetProduct(user, item.ProductId))
        lines(0).Qty = qty
        lines(0).DisplayQty = qty
        Dim saleId As Integer
        ' The invoice is for the shared customer, paid into d.Till, and credited to the salesman,
        ' with the given cash amount.
        Assert.True(sales.SaveInvoice(user, d.Customer.AccountId, d.Till.AccountId, salesman.Id, "", "", cash, 0D, lines, saleId, message), message)
    End Sub

    ''' <summary>
    ''' The shared set of accounts one test uses. Customer, supplier and till are referred to by
    ''' AccountId; the bank by its Id.
    ''' </summary>
    Private Class Accounts
        Public Customer, Supplier, Till As CustomerRecord
        Public Bank As MasterDataRecord
    End Class
End Class
