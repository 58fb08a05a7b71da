Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports Xunit

' The sales jobs through the running site (invoice entry, history, print, returns, transactions,
' follow-ups, loyalty), then the rules and error paths they rest on. Products, stock, customers
' and sales persons are made with the app's own services, for the signed-in built-in admin's
' enterprise and branch (0/0); every name carries a random suffix.
Public Class SalesTests
    ''' <summary>
    ''' The built-in admin's identity, looked up once. Every helper passes it to the services, so
    ''' products, customers and staff made outside the site belong to the same enterprise and branch
    ''' as the signed-in site client.
    ''' </summary>
    Private Shared ReadOnly Admin As UserIdentity = New UserRepository().FindByUserName("admin", False)
    ''' <summary>
    ''' One shared generator for name suffixes and mobile numbers, so successive calls keep drawing
    ''' new values instead of each starting from a fresh seed.
    ''' </summary>
    Private Shared ReadOnly Random As New Random()
    ''' <summary>
    ''' Account id of the sales person made by SalesPersonId. Zero means none has been made yet;
    ''' once set, every test in the class reuses it.
    ''' </summary>
    Private Shared _salesPersonId As Integer

    ' ---- jobs through the site ----

    <Fact>
    Public Sub SaleIsSavedThenSeenInHistoryTransactionsPrintAndStock()
        ' Ten units are bought at cost 60 and two are sold at 100. That gives the 200.00 subtotal
        ' and the 8 left on hand that are checked below.
        Dim product = NewProduct(price:=100D, cost:=60D, stock:=10D)
        Dim customer = NewCustomer()
        Dim site = SiteClient.SignedIn()
        ' The sale goes to a named customer with no cash. Only walk-in invoices are refused when
        ' paid less than the total, as the invoice-entry error test shows.
        Dim invoiceId = SellOnSite(site, product, 2D, customer.AccountId, 0D)

        site.Get("/SalesHistory.aspx")
        ' A filter posts the search box together with the named button, so the grid holds only
        ' invoices matching this customer's random name.
        site.Post(New Dictionary(Of String, String) From {{"txtSearch", customer.Name}}, "btnApplyFilters")
        Assert.Contains(customer.Name, site.Text("gvInvoices"))
        Assert.Contains("Subtotal 200.00", site.PlainText)
        ' The history row links to the print page by the invoice id that SellOnSite read back from
        ' the save redirect.
        Assert.Contains("printSalesInvoice.aspx?Id=" & invoiceId, site.Html)

        site.Get("/printSalesInvoice.aspx?Id=" & invoiceId)
        Assert.Contains(product.Name, site.Text("gvPrintLines"))
        Assert.Equal(customer.Name, site.Text("lblCustomer"))
        Assert.Equal("200.00", site.Text("lblGrandTotal"))
        ' The ampersand is HTML-encoded in the markup, so the expected link uses &amp;. The SMS
        ' link is offered for this customer, who was given a mobile number.
        Assert.Contains("SmsSend.aspx?kind=SalesInvoice&amp;id=" & invoiceId, site.Html)

        site.Get("/Transactions.aspx")
        site.Post(New Dictionary(Of String, String) From {{"txtSearch", customer.Name}}, "btnApplyFilters")
        Assert.Contains("Sales Invoice", site.Text("gvTransactions"))
        Assert.Contains("printSalesInvoice.aspx?Id=" & invoiceId, site.Html)

        ' OnHand reads the stock from the invoice entry's product search: 10 bought minus 2 sold
        ' is 8.
        Assert.Equal(8D, OnHand(site, product))
    End Sub

    ''' <summary>
    ''' A walk-in sale of three taxed units, one of which is returned. The return is followed
    ''' through the returns list, its print, the email links and the GST report.
    ''' </summary>
    <Fact>
    Public Sub ReturnIsSavedAgainstTheSaleListedPrintedAndPutsStockBack()
        Dim product = NewProduct(price:=50D, cost:=30D, stock:=10D, taxPercent:=10D)
        Dim site = SiteClient.SignedIn()
        ' The walk-in pays 165, which is 3 × 50 plus 10% tax of 15. That is the full total that
        ' walk-in invoices require.
        Dim invoiceId = SellOnSite(site, product, 3D, 0, 165D)

        ' Returns are loaded by the sale's serial number, not its database id, so SerialOf
        ' translates the id first.
        Dim returnId = ReturnOnSite(site, SerialOf(invoiceId), 1D)
        Assert.Contains("status=created", site.Url)
        ' 10 bought, 3 sold and 1 returned leaves 8.
        Assert.Equal(8D, OnHand(site, product))

        site.Get("/SalesReturns.aspx")
        Assert.Contains("printSalesReturn.aspx?Id=" & returnId, site.Html)
        Assert.Contains("SalesReturnEntry.aspx?Id=" & returnId, site.Html)

        site.Get("/printSalesReturn.aspx?Id=" & returnId)
        Assert.Contains(product.Name, site.Text("gvPrintLines"))
        ' The single returned unit at 50 prints a grand total of 50.00.
        Assert.Equal("50.00", site.Text("lblGrandTotal"))
        ' A walk-in has no mobile number, but email needs none.
        Assert.Contains("EmailSend.aspx?kind=SalesReturn&amp;id=" & returnId, site.Html)
        ' The sale's own print, also for a walk-in, offers email in the same way.
        site.Get("/printSalesInvoice.aspx?Id=" & invoiceId)
        Assert.Contains("EmailSend.aspx?kind=SalesInvoice&amp;id=" & invoiceId, site.Html)

        ' The return, its source sale and its 10% tax on the day's Sales Return GST report.
        Dim today = Date.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        site.Get("/Reports/SalesReturnGstReport.aspx")
        ' Both dates are written as yyyy-MM-dd with the invariant culture, so the posted text does
        ' not depend on the machine's culture.
        site.Post(New Dictionary(Of String, String) From {{"txtFromDate", today}, {"txtToDate", today}}, "btnSearch")
        ' Each grid row is cut down to five cells joined by spaces, and one row must equal the
        ' expected text exactly. That text is the two serials, then 10.00, 5.00 (10% of 50) and
        ' 50.00.
        Assert.Contains(String.Join(" ", SerialOf(returnId), SerialOf(invoiceId), "10.00", "5.00", "50.00"),
                        site.GridRows("gvSalesReturnGstReport").Select(Function(r) String.Join(" ", r(0), r(3), r(4), r(5), r(6))))
    End Sub

    ''' <summary>
    ''' An exchange: one unit of a sold product comes back, and a dearer replacement goes out on a
    ''' new sale saved from the return page.
    ''' </summary>
    <Fact>
    Public Sub ReturnWithReplacementSavesTheReturnAndANewSale()
        Dim product = NewProduct(price:=40D, cost:=20D, stock:=10D)
        Dim replacement = NewProduct(price:=70D, cost:=35D, stock:=5D)
        Dim site = SiteClient.SignedIn()
        ' Two units at 40, paid in full by a walk-in.
        Dim invoiceId = SellOnSite(site, product, 2D, 0, 80D)

        LoadSaleForReturn(site, SerialOf(invoiceId))
        ' btnAddProduct takes the loaded sale's first line into the return before the replacement
        ' is scanned.
        site.Post(Nothing, eventTarget:="btnAddProduct")
        site.Post(New Dictionary(Of String, String) From {{"txtReplacementBarcodeEntry", replacement.Barcode}}, eventTarget:="txtReplacementBarcodeEntry")
        ' The replacement costs 70, and the returned unit's 40 plus 30 in cash add up to it. The
        ' payment method is the first option the page lists with a positive value.
        site.Post(New Dictionary(Of String, String) From {
            {"ddlReplacementSalesPerson", SalesPersonId().ToString(CultureInfo.InvariantCulture)},
            {"ddlReplacementPaymentMethod", FirstOptionValue(site, "ddlReplacementPaymentMethod")},
            {"txtReplacementCashReceived", "30"}}, "btnSaveInvoice")
        Assert.Contains("status=exchange", site.Url)
        ' 10 − 2 sold + 1 returned is 9, and the replacement's 5 − 1 is 4.
        Assert.Equal(9D, OnHand(site, product))
        Assert.Equal(4D, OnHand(site, replacement))
    End Sub

    <Fact>
    Public Sub ExistingReturnOpensAndIsDeletedWithAReason()
        Dim product = NewProduct(price:=30D, cost:=10D, stock:=5D)
        Dim site = SiteClient.SignedIn()
        ' Two units are sold and one is returned, so the stock goes from 5 to 3 and then to 4
        ' before the delete.
        Dim returnId = ReturnOnSite(site, SerialOf(SellOnSite(site, product, 2D, 0, 60D)), 1D)

        site.Get("/SalesReturnEntry.aspx?Id=" & returnId)
        Assert.Contains(product.Name, site.Text("gvInvoiceLines"))
        ' A delete with an empty reason must be refused before any reason is supplied.
        site.Post(Nothing, "btnDeleteReturn")
        Assert.Contains("Delete reason is required.", site.PlainText)
        site.Post(New Dictionary(Of String, String) From {{"txtDeleteReason", "entered twice"}}, "btnDeleteReturn")
        Assert.Contains("/SalesReturns.aspx", site.Url)
        ' The closing quote makes the match end at the id, so a longer id that starts with the
        ' same digits cannot satisfy the check.
        Assert.DoesNotContain("printSalesReturn.aspx?Id=" & returnId & """", site.Html)
        ' With the return gone, its unit no longer counts: 5 − 2 sold is 3.
        Assert.Equal(3D, OnHand(site, product))
    End Sub

    <Fact>
    Public Sub HistoryDeleteNeedsAReasonThenDropsTheSale()
        Dim product = NewProduct(price:=20D, cost:=10D, stock:=5D)
        Dim site = SiteClient.SignedIn()
        Dim invoiceId = SellOnSite(site, product, 1D, 0, 20D)
        ' History is searched by the serial as invariant text, which narrows the grid to this one
        ' invoice for both users.
        Dim serial = SerialOf(invoiceId).ToString(CultureInfo.InvariantCulture)

        ' Deleting needs SALES_VOID, which the manager lacks.
        Dim manager = SiteClient.SignedIn("manager")
        manager.Get("/SalesHistory.aspx")
        manager.Post(New Dictionary(Of String, String) From {{"txtSearch", serial}}, "btnApplyFilters")
        Assert.Contains("printSalesInvoice.aspx?Id=", manager.Html)
        ' The manager sees the invoice and its print link, but the markup contains no delete
        ' control at all.
        Assert.DoesNotContain("btnDeleteInvoice", manager.Html)

        site.Get("/SalesHistory.aspx")
        site.Post(New Dictionary(Of String, String) From {{"txtSearch", serial}}, "btnApplyFilters")
        ' The delete control posts back as an event target rather than as a submit button, and
        ' this first attempt carries no reason.
        site.Post(Nothing, eventTarget:="btnDeleteInvoice")
        Assert.Contains("Delete reason is required.", site.Text("lblHistoryMessage"))
        site.Post(New Dictionary(Of String, String) From {{"txtDeleteReason", "wrong customer"}}, eventTarget:="btnDeleteInvoice")
        Assert.Contains("Invoice deleted successfully.", site.Text("lblHistoryMessage"))
        Assert.DoesNotContain("printSalesInvoice.aspx?Id=" & invoiceId & """", site.Html)
        ' Deleting the sale puts its one unit back, returning the stock to the 5 bought.
        Assert.Equal(5D, OnHand(site, product))
    End Sub

    <Fact>
    Public Sub TransactionsFilterByType()
        Dim product = NewProduct(price:=25D, cost:=10D, stock:=5D)
        Dim site = SiteClient.SignedIn()
        Dim returnId = ReturnOnSite(site, SerialOf(SellOnSite(site, product, 2D, 0, 50D)), 1D)

        site.Get("/Transactions.aspx")
        ' The type filter takes a numeric value. With this value the page must link the new return
        ' while the grid shows no sales invoice.
        site.Post(New Dictionary(Of String, String) From {{"ddlTransactionType", "5"}}, "btnApplyFilters")
        Assert.Contains("printSalesReturn.aspx?Id=" & returnId, site.Html)
        Assert.DoesNotContain("Sales Invoice", site.Text("gvTransactions"))
        Assert.Contains("Purchase Invoice", site.Html)
        ' With the other value the grid must hold purchase invoices and no returns. Purchase
        ' invoices exist because NewProduct buys its stock on one.
        site.Post(New Dictionary(Of String, String) From {{"ddlTransactionType", "2"}}, "btnApplyFilters")
        Assert.Contains("Purchase Invoice", site.Text("gvTransactions"))
        Assert.DoesNotContain("Sales Return", site.Text("gvTransactions"))
    End Sub

    <Fact>
    Public Sub PrintsNeedASignInAndShowOnlyTheUsersBranch()
        Dim product = NewProduct(price:=30D, cost:=10D, stock:=5D)
        Dim site = SiteClient.SignedIn()
        Dim invoiceId = SellOnSite(site, product, 2D, 0, 60D)
        Dim returnId = ReturnOnSite(site, SerialOf(invoiceId), 1D)
        ' This client never signed in. Each print, whatever the id, must send it to the login page
        ' without showing the product.
        Dim signedOut As New SiteClient()
        For Each page In {"/printSalesInvoice.aspx?Id=" & invoiceId, "/printSalesReturn.aspx?Id=" & returnId, "/printPaymentVoucher.aspx?Id=1", "/printCustomerPaymentReceipt.aspx?Id=1"}
            signedOut.Get(page)
            Assert.Contains("/Account/Login.aspx", signedOut.Url)
            Assert.DoesNotContain(product.Name, signedOut.Html)
        Next

        ' A purchase and a sale made in another branch are not printed in the admin's branch 0.
        Dim message As String = Nothing
        ' A new branch in enterprise 0. SaveBranch fills in the BranchId used just below.
        Dim branch As New BranchSettingsRecord() With {.BranchName = "Print branch " & Suffix()}
        Assert.True(New BranchSettingsService().SaveBranch(Admin, branch, message), message)
        ' A copy of the admin's identity pointed at the new branch, so the service calls below
        ' write their invoices there.
        Dim clerk As New UserIdentity With {.UserId = Admin.UserId, .EnterpriseId = 0, .BranchId = branch.BranchId, .RoleName = Admin.RoleName, .Roles = Admin.Roles, .PermissionKeys = Admin.PermissionKeys}
        Dim purchases As New PurchaseInvoiceService()
        Dim bought As New List(Of SalesInvoiceLineRecord)()
        ' Stock is bought into the new branch first, so the sale that follows has something to
        ' draw on.
        purchases.AddOrIncrementLine(bought, purchases.GetProduct(clerk, product.Id), String.Empty, Nothing)
        Dim purchaseId As Integer
        Assert.True(purchases.SaveInvoice(clerk, 0, Date.Today, String.Empty, String.Empty, 0D, bought, purchaseId, message), message)
        Dim sales As New SalesInvoiceService()
        Dim lines As New List(Of SalesInvoiceLineRecord)()
        sales.AddOrIncrementLine(lines, sales.GetProduct(clerk, product.Id))
        Dim saleId As Integer
        ' The 30 passed matches the product's price of 30 for the single line.
        Assert.True(sales.SaveInvoice(clerk, 0, 0, SalesPersonId(), String.Empty, String.Empty, 30D, 0D, lines, saleId, message), message)
        For Each page In {"/printPurchaseInvoice.aspx?Id=" & purchaseId, "/printSalesInvoice.aspx?Id=" & saleId}
            site.Get(page)
            ' The admin is signed into branch 0, so records of the other branch answer 404 instead
            ' of being printed.
            Assert.Equal(404, site.Status)
            Assert.DoesNotContain(product.Name, site.Html)
        Next
    End Sub

    <Fact>
    Public Sub LoyaltyPointsAreEarnedOnSaleReversedOnReturnAndShownInInquiryAndLedger()
        ' The rule gives 1 point per 10 paid, so a sale of 200 earns 20.
        SetLoyaltyRule()
        Dim product = NewProduct(price:=100D, cost:=50D, stock:=5D)
        Dim customer = NewCustomer()
        Dim site = SiteClient.SignedIn()
        Dim invoiceId = SellOnSite(site, product, 2D, customer.AccountId, 200D)
        Assert.Equal(20D, Balance(customer.AccountId))

        site.Get("/LoyaltyBalanceInquiry.aspx")
        site.Post(New Dictionary(Of String, String) From {{"txtKeyword", customer.Name}}, "btnLoad")
        Assert.Contains("20.00", site.Text("gvBalances"))

        ReturnOnSite(site, SerialOf(invoiceId), 1D)
        ' Returning one of the two units (100) reverses 10 of the 20 points.
        Assert.Equal(10D, Balance(customer.AccountId))

        site.Get("/LoyaltyLedger.aspx")
        site.Post(New Dictionary(Of String, String) From {{"txtKeyword", customer.Name}}, "btnLoad")
        Dim ledger = site.Text("gvLedger")
        Assert.Contains("Earn", ledger)
        ' The ledger shows the earning and the reversal as separate entries.
        Assert.Contains("ReturnReverse", ledger)
    End Sub

    <Fact>
    Public Sub LoyaltyAdjustmentRefusesZeroAndANegativeBalanceThenPosts()
        Dim customer = NewCustomer()
        Dim site = SiteClient.SignedIn()
        site.Get("/LoyaltyAdjustment.aspx")
        Dim account = customer.AccountId.ToString(CultureInfo.InvariantCulture)
        ' Zero points are refused whatever the customer's balance.
        site.Post(New Dictionary(Of String, String) From {{"ddlCustomer", account}, {"txtPoints", "0"}}, "btnSave")
        Assert.Equal("Adjustment points must be greater than zero or less than zero.", site.Text("lblMessage"))
        ' Only the points change, and the customer chosen in the first post is expected to stay
        ' selected. A new customer holds no points, so −5 would take the balance below zero.
        site.Post(New Dictionary(Of String, String) From {{"txtPoints", "-5"}}, "btnSave")
        Assert.Equal("Adjustment would make loyalty balance negative.", site.Text("lblMessage"))
        site.Post(New Dictionary(Of String, String) From {{"txtPoints", "15"}, {"txtRemarks", "welcome"}}, "btnSave")
        Assert.Equal("Loyalty adjustment saved.", site.Text("lblMessage"))
        ' The page and the service must both show the 15 just posted.
        Assert.Equal("15.00", site.Text("lblAvailablePoints"))
        Assert.Equal(15D, Balance(customer.AccountId))
    End Sub

    <Fact>
    Public Sub FollowUpNeedsFeedbackThenShowsOnTheList()
        Dim product = NewProduct(price:=10D, cost:=5D, stock:=5D)
        Dim customer = NewCustomer()
        Dim site = SiteClient.SignedIn()
        ' A one-unit sale on the customer's account gives the follow-up list something to show.
        Dim invoiceId = SellOnSite(site, product, 1D, customer.AccountId, 10D)

        site.Get("/CustomerFollowUps.aspx")
        site.Post(New Dictionary(Of String, String) From {{"txtKeyword", customer.Name}}, "btnSearch")
        Assert.Contains("CustomerFollowUpEntry.aspx?InvoiceId=" & invoiceId, site.Html)

        site.Get("/CustomerFollowUpEntry.aspx?InvoiceId=" & invoiceId)
        Assert.Equal(customer.Name, site.Text("lblCustomerName"))
        ' Saving with no feedback is refused first.
        site.Post(Nothing, "btnSave")
        Assert.Equal("Customer feedback is required.", site.Text("lblMessage"))
        Dim nextDate = Date.Today.AddDays(3)
        site.Post(New Dictionary(Of String, String) From {
            {"txtFeedback", "happy with the product"}, {"ddlStatus", "Contacted"},
            {"txtNextFollowUpDate", nextDate.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)}}, "btnSave")
        Assert.Contains("happy with the product", site.Text("gvHistory"))

        site.Get("/CustomerFollowUps.aspx")
        site.Post(New Dictionary(Of String, String) From {{"txtKeyword", customer.Name}}, "btnSearch")
        Assert.Contains("Contacted", site.Text("gvInvoices"))
        ' The date is posted as yyyy-MM-dd, but the list shows it as MM/dd/yyyy.
        Assert.Contains(nextDate.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture), site.Text("gvInvoices"))
    End Sub

    ' ---- invoice entry: cart rules and error paths ----

    <Fact>
    Public Sub InvoiceEntryRefusesAnEmptyCartAnUnknownBarcodeAMissingSalesPersonAndAnUnpaidWalkIn()
        ' Each refusal is checked in turn on one draft: an empty cart, an unknown barcode, no
        ' sales person, then a walk-in paying 5 on a total of 10.
        Dim product = NewProduct(price:=10D, cost:=5D, stock:=5D)
        Dim site = OpenInvoiceEntry()
        ' A sales person is chosen so that the empty cart is the only reason the save can fail.
        site.Post(New Dictionary(Of String, String) From {{"ddlSalesPerson", SalesPersonId().ToString(CultureInfo.InvariantCulture)}}, "btnSaveInvoice")
        Assert.Equal("Add at least one product line before saving the invoice.", site.Text("lblInvoiceMessage"))

        site.Post(New Dictionary(Of String, String) From {{"txtBarcodeEntry", "NO-SUCH-" & Suffix()}}, eventTarget:="txtBarcodeEntry")
        Assert.Equal("Barcode was not found.", site.Text("lblInvoiceMessage"))

        site.Post(New Dictionary(Of String, String) From {{"txtBarcodeEntry", product.Barcode}}, eventTarget:="txtBarcodeEntry")
        ' Posting 0 for the sales person leaves none selected, and the page refuses that.
        site.Post(New Dictionary(Of String, String) From {{"ddlSalesPerson", "0"}}, "btnSaveInvoice")
        Assert.Equal("Select a sales person before saving the invoice.", site.Text("lblInvoiceMessage"))

        site.Post(New Dictionary(Of String, String) From {{"ddlSalesPerson", SalesPersonId().ToString(CultureInfo.InvariantCulture)}, {"txtCashReceived", "5"}}, "btnSaveInvoice")
        Assert.Equal("Walk-in customer invoices require amount paid equal to or greater than the invoice total.", site.Text("lblInvoiceMessage"))
        ' A refused save leaves the scanned line in the cart.
        Assert.Contains(product.Name, site.Text("gvInvoiceLines"))
    End Sub

    <Fact>
    Public Sub CartLinesAreAddedBySearchEditedRemovedAndCleared()
        ' The alternate unit is a box of 10 sold at 1100, cheaper than 10 single units at 120.
        Dim product = NewProduct(price:=120D, cost:=100D, stock:=50D, alternateUnit:="Box", alternateQty:=10D, alternatePrice:=1100D)
        Dim site = OpenInvoiceEntry()
        site.Post(New Dictionary(Of String, String) From {{"txtProductSearch", product.Name}}, "btnSearchProducts")
        ' This adds the first product the search found; the random name makes that the new
        ' product.
        site.Post(Nothing, eventTarget:="btnAddProduct")
        Assert.Equal("Product added to invoice.", site.Text("lblInvoiceMessage"))
        ' The cart is the draft named in the address, so reopening it shows the line again.
        site.Get(site.Url)
        Assert.Contains(product.Name, site.Text("gvInvoiceLines"))

        ' The discount is held at the margin floor of the discount policy.
        Dim margin = New SalesDiscountPolicyService().GetPolicy().MinimumMarginPercent
        ' The largest discount that keeps the price above cost plus the minimum margin. With price
        ' 120, cost 100 and a 5% margin: (120 − 105) / 120 × 100 = 12.50%.
        Dim floor = Math.Round((120D - 100D * (1D + margin / 100D)) / 120D * 100D, 2)
        site.Post(New Dictionary(Of String, String) From {{"txtLineDiscountPercent", "50"}}, eventTarget:="txtLineDiscountPercent")
        ' A margin of 20% or more makes the floor negative, and the field is then expected to read
        ' 0.00.
        Assert.Equal(Math.Max(floor, 0D).ToString("0.00", CultureInfo.InvariantCulture), site.Field("txtLineDiscountPercent"))
        Assert.Equal("Discount higher than cost.", site.Text("lblInvoiceMessage"))

        ' Box of 10 at 1100, 2 boxes and 1 bonus box.
        site.Post(New Dictionary(Of String, String) From {{"txtLineDiscountPercent", "0"}, {"ddlLineUnit", "ALT"}, {"txtLineQty", "2"}, {"txtLineBonusQty", "1"}}, eventTarget:="txtLineQty")
        ' Two paid boxes at 1100 give 2,200.00. The bonus box adds nothing to the total, and the
        ' discount was reset to 0 in the same post.
        Assert.Equal("2,200.00", site.Text("lblGrandTotal"))

        ' This removes the only line, so the total drops to zero.
        site.Post(Nothing, eventTarget:="btnRemoveLine")
        Assert.Equal("Product removed from invoice.", site.Text("lblInvoiceMessage"))
        Assert.Equal("0.00", site.Text("lblGrandTotal"))

        site.Post(New Dictionary(Of String, String) From {{"txtBarcodeEntry", product.Barcode}}, eventTarget:="txtBarcodeEntry")
        ' Clearing empties the cart, and reopening the draft's address shows that it stays empty.
        site.Post(Nothing, "btnClearInvoice")
        Assert.DoesNotContain(product.Name, site.Text("gvInvoiceLines"))
        site.Get(site.Url)
        Assert.DoesNotContain(product.Name, site.Text("gvInvoiceLines"))
    End Sub

    <Fact>
    Public Sub QuickAddCustomerCreatesThenSelectsByMobile()
        ' "0300" plus seven random digits gives an eleven-digit mobile that a fresh customer can
        ' use.
        Dim mobile = "0300" & Random.Next(1000000, 9999999).ToString(CultureInfo.InvariantCulture)
        Dim name = "Quick " & Suffix()
        Dim site = OpenInvoiceEntry()
        site.Post(New Dictionary(Of String, String) From {{"txtQuickCustomerMobile", mobile}, {"txtQuickCustomerName", name}}, "btnQuickAddCustomer")
        Assert.Equal("Customer added successfully.", site.Text("lblInvoiceMessage"))
        ' The selected customer must be the option whose text is the new name.
        Assert.Equal(site.OptionValue("ddlCustomer", name), site.Field("ddlCustomer"))

        ' The selection is reset to 0 and the same mobile is posted again. The page must pick the
        ' existing customer rather than add another.
        site.Post(New Dictionary(Of String, String) From {{"ddlCustomer", "0"}, {"txtQuickCustomerMobile", mobile}}, "btnQuickAddCustomer")
        Assert.Equal("Existing customer selected from mobile number.", site.Text("lblInvoiceMessage"))
        Assert.Equal(site.OptionValue("ddlCustomer", name), site.Field("ddlCustomer"))
    End Sub

    <Fact>
    Public Sub LoyaltyPointsAreRedeemedOnASale()
        SetLoyaltyRule()
        Dim product = NewProduct(price:=100D, cost:=50D, stock:=5D)
        Dim customer = NewCustomer()
        Dim message As String = Nothing
        ' The customer starts with 40 points through a manual adjustment.
        Assert.True(New LoyaltyService().SaveManualAdjustment(Admin, customer.AccountId, 40D, "opening", message), message)

        Dim site = OpenInvoiceEntry()
        site.Post(New Dictionary(Of String, String) From {{"txtBarcodeEntry", product.Barcode}}, eventTarget:="txtBarcodeEntry")
        site.Post(New Dictionary(Of String, String) From {{"ddlCustomer", customer.AccountId.ToString(CultureInfo.InvariantCulture)}}, eventTarget:="ddlCustomer")
        Assert.Contains("Available points: 40.00", site.PlainText)
        ' 30 points at 0.50 each take 15.00 off a sale of 100, leaving 85.00 to pay.
        site.Post(New Dictionary(Of String, String) From {{"txtRedeemPoints", "30"}}, eventTarget:="txtRedeemPoints")
        Assert.Equal("15.00", site.Text("lblLoyaltyRedemptionAmount"))
        Assert.Equal("85.00", site.Text("lblNetPayable"))
        ' No cash is posted; the sale is on the customer's account.
        site.Post(New Dictionary(Of String, String) From {{"ddlSalesPerson", SalesPersonId().ToString(CultureInfo.InvariantCulture)}}, "btnSaveInvoice")
        Assert.Contains("status=saved", site.Url)
        ' 40 - 30 redeemed + 8 earned on the 85.00 paid.
        Assert.Equal(18D, Balance(customer.AccountId))
    End Sub

    <Fact>
    Public Sub BranchThatSellsOnlyStockRefusesItemsBeyondIt()
        ' One product has one unit on hand. The other has none, because NewProduct skips the
        ' purchase when the stock is zero.
        Dim product = NewProduct(price:=10D, cost:=5D, stock:=1D)
        Dim noStock = NewProduct(price:=10D, cost:=5D, stock:=0D)
        ' The restriction is switched on only for the body and undone afterwards.
        WithBranchSettings(Sub(branch) branch.RestrictSalesToAvailableQty = True,
            Sub()
                Dim site = OpenInvoiceEntry()
                site.Post(New Dictionary(Of String, String) From {{"txtBarcodeEntry", noStock.Barcode}}, eventTarget:="txtBarcodeEntry")
                Assert.Equal("Only items with available quantity can be added to the cart.", site.Text("lblInvoiceMessage"))
                ' The first scan takes the single unit. The second would raise the line to 2,
                ' beyond the 1 on hand.
                site.Post(New Dictionary(Of String, String) From {{"txtBarcodeEntry", product.Barcode}}, eventTarget:="txtBarcodeEntry")
                site.Post(New Dictionary(Of String, String) From {{"txtBarcodeEntry", product.Barcode}}, eventTarget:="txtBarcodeEntry")
                Assert.Equal("Sale quantity cannot be greater than available quantity.", site.Text("lblInvoiceMessage"))
            End Sub)
    End Sub

    ' ---- returns: loading the sold invoice ----

    <Fact>
    Public Sub ReturnLoadRefusesAnUnknownAReturnedAndAnOldInvoiceAndCapsQuantities()
        Dim product = NewProduct(price:=10D, cost:=5D, stock:=5D)
        Dim site = SiteClient.SignedIn()
        ' A text that matches no serial is refused as not found.
        LoadSaleForReturn(site, "NO-SUCH-" & Suffix())
        Assert.Equal("Sales invoice was not found.", site.Text("lblInvoiceMessage"))

        Dim invoiceId = SellOnSite(site, product, 2D, 0, 20D)
        LoadSaleForReturn(site, SerialOf(invoiceId))
        site.Post(Nothing, eventTarget:="btnAddProduct")
        ' Asking to return 5 of the 2 sold leaves the quantity at 2.00.
        site.Post(New Dictionary(Of String, String) From {{"txtLineQty", "5"}}, eventTarget:="txtLineQty")
        Assert.Equal("2.00", site.Field("txtLineQty"))
        ' The return is the draft named in the address, so reopening it shows the line again; once
        ' saved, that draft holds no sale to return from.
        Dim draftUrl = site.Url
        site.Get(draftUrl)
        Assert.Equal("2.00", site.Field("txtLineQty"))
        ' Saving returns both units sold.
        site.Post(Nothing, "btnSaveInvoice")
        Assert.Contains("status=created", site.Url)
        ' Opening the same draft address now shows no sale loaded.
        site.Get(draftUrl)
        Assert.Equal("No sale invoice loaded.", site.Text("lblLoadedSaleInfo"))
        LoadSaleForReturn(site, SerialOf(invoiceId))
        Assert.Equal("This invoice is already returned.", site.Text("lblInvoiceMessage"))

        ' Past the branch's return-day limit (admins are exempt, so the manager tries).
        Dim oldInvoiceId = SellOnSite(site, product, 1D, 0, 10D)
        ' Moves the sale's date ten days back directly in the table, past the 7-day limit set
        ' next.
        Execute("UPDATE Invoice01 SET [Date] = @Date WHERE EnterpriseId = 0 AND Id = @Id", {"@Date", Date.Today.AddDays(-10)}, {"@Id", oldInvoiceId})
        WithBranchSettings(Sub(branch) branch.SalesReturnDaysLimit = 7,
            Sub()
                Dim manager = SiteClient.SignedIn("manager")
                LoadSaleForReturn(manager, SerialOf(oldInvoiceId))
                Assert.Equal("Sales return is only allowed within 7 day(s) from invoice date.", manager.Text("lblInvoiceMessage"))
            End Sub)
    End Sub

    ' ---- helpers ----

    Private Class TestProduct
        ''' <summary>
        ''' Only what the tests need to find the product again: its id, its random name for searches
        ''' and its barcode for scanning.
        ''' </summary>
        Public Property Id As Integer
        Public Property Name As String
        Public Property Barcode As String
    End Class

    Private Shared Function Suffix() As String
        ' Six digits. Next excludes its upper bound, so values run from 100000 to 999998.
        Return Random.Next(100000, 999999).ToString(CultureInfo.InvariantCulture)
    End Function

    ''' <summary>A product of the catalogue, with stock bought in on a purchase invoice.</summary>
    Private Shared Function NewProduct(price As Decimal, cost As Decimal, stock As Decimal, Optional alternateUnit As String = Nothing, Optional alternateQty As Decimal = 0D, Optional alternatePrice As Decimal = 0D, Optional taxPercent As Decimal? = Nothing) As TestProduct
        Dim catalog As New ProductCatalogService()
        Dim name = "Sales item " & Suffix()
        Dim message As String = Nothing
        ' The variant below is saved into this family, which takes the same random name. The
        ' group, sub-group and company ids are fixed values.
        Dim family As New ProductFamilyRecord() With {.FamilyName = name, .GroupId = 1, .SubGroupId = 1, .CompanyId = 1}
        Assert.True(catalog.SaveFamily(Admin, family, message), message)
        ' The barcode is "SL" followed by twelve digits from two suffixes. The sale, net and
        ' market prices are all set to the same price.
        Dim item As New ProductVariantRecord() With {
            .VariantName = name, .Barcode = "SL" & Suffix() & Suffix(), .PurchasePrice = cost, .SalePrice = price, .NetSalePrice = price,
            .MarketSalePrice = price, .UnitOfMeasure = "Pcs", .TrackInventory = True, .IsPrimaryVariant = True,
            .AlternateSaleUnit = alternateUnit, .AlternateSaleQty = alternateQty, .AlternateSalePrice = alternatePrice, .TaxPercent = taxPercent}
        Assert.True(catalog.SaveVariant(Admin, family, item, message), message)
        ' With zero stock no purchase is made, so the product has nothing on hand.
        If stock > 0D Then
            Dim purchases As New PurchaseInvoiceService()
            Dim lines As New List(Of SalesInvoiceLineRecord)()
            purchases.AddOrIncrementLine(lines, purchases.GetProduct(Admin, item.ProductId), String.Empty, Nothing)
            ' The added line's quantity is replaced by the wanted stock before the purchase is
            ' saved under the admin.
            lines(0).Qty = stock
            Dim purchaseId As Integer
            Assert.True(purchases.SaveInvoice(Admin, 0, Date.Today, String.Empty, String.Empty, 0D, lines, purchaseId, message), message)
        End If
        ' ProductId is read from the variant after SaveVariant has run.
        Return New TestProduct() With {.Id = item.ProductId, .Name = name, .Barcode = item.Barcode}
    End Function

    Private Shared Function NewCustomer() As CustomerRecord
        ' "0333" plus seven random digits. The tests read back AccountId from this record after
        ' the save.
        Dim customer As New CustomerRecord() With {.Name = "Sales customer " & Suffix(), .MobileNo = "0333" & Random.Next(1000000, 9999999).ToString(CultureInfo.InvariantCulture), .BalanceSide = "Dr"}
        Dim message As String = Nothing
        Assert.True(New CustomerService().Save(Admin, customer, message, True), message)
        Return customer
    End Function

    ''' <summary>A sales person, and a till to pay into, made once before the first page that lists them.</summary>
    Private Shared Function SalesPersonId() As Integer
        ' The records are made only on the first call. Later calls return the cached id, so all
        ' tests share one sales person.
        If _salesPersonId = 0 Then
            Dim message As String = Nothing
            ' The employee joins this category, flagged for employees and as a sales person.
            Dim category As New AccountCategoryRecord() With {.CategoryName = "Sales staff " & Suffix(), .AppliesToEmployee = True, .IsSalesPerson = True}
            Assert.True(New AccountCategoryService().Save(Admin, category, message), message)
            Dim employee As New EmployeeRecord() With {.Name = "Sales person " & Suffix(), .MasterCategoryId = category.CategoryId, .BalanceSide = "Dr"}
            Assert.True(New EmployeeService().Save(Admin, employee, message), message)
            Dim till As New CustomerRecord() With {.Name = "Sales till " & Suffix(), .IsCashCounterAccount = True, .BalanceSide = "Dr"}
            Assert.True(New CashAccountService().Save(Admin, till, message), message)
            ' The employee's account id is the value the sales-person dropdowns post.
            _salesPersonId = employee.AccountId
        End If
        Return _salesPersonId
    End Function

    ''' <summary>Loyalty: 1 point per 10 paid, a point redeems 0.50.</summary>
    Private Shared Sub SetLoyaltyRule()
        Dim message As String = Nothing
        ' Every call uses the same rule name, and no tiers are passed.
        Dim rule As New LoyaltyRuleRecord() With {.RuleName = "Sales tests", .IsActive = True, .PointsPerAmount = 1D, .AmountPerPointStep = 10D, .RedemptionValuePerPoint = 0.5D}
        Assert.True(New LoyaltyService().SaveRule(Admin, rule, New List(Of LoyaltyTierRecord)(), message), message)
    End Sub

    Private Shared Function Balance(accountId As Integer) As Decimal
        ' The balance is read through the service, not the pages, so the check does not depend on
        ' page formatting.
        Return New LoyaltyService().GetCustomerBalance(Admin, accountId).AvailablePoints
    End Function

    Private Shared Function OpenInvoiceEntry() As SiteClient
        ' The sales person is made before the page loads, so the page's sales-person list already
        ' includes it.
        SalesPersonId()
        Dim site = SiteClient.SignedIn()
        site.Get("/SalesInvoiceEntry.aspx")
        ' Opening the bare page lands on a draft named in the address, which later reloads return
        ' to.
        Assert.Contains("draft=", site.Url)
        Return site
    End Function

    ''' <summary>Scans the product, sets the quantity, customer, sales person and cash, saves; returns the printed invoice id.</summary>
    Private Shared Function SellOnSite(site As SiteClient, product As TestProduct, qty As Decimal, accountId As Integer, cash As Decimal) As Integer
        ' For the same reason, the sales person exists before the entry page is requested.
        SalesPersonId()
        site.Get("/SalesInvoiceEntry.aspx")
        ' Scanning posts the barcode as the event target and adds the product. The next post sets
        ' that line's quantity.
        site.Post(New Dictionary(Of String, String) From {{"txtBarcodeEntry", product.Barcode}}, eventTarget:="txtBarcodeEntry")
        site.Post(New Dictionary(Of String, String) From {{"txtLineQty", qty.ToString(CultureInfo.InvariantCulture)}}, eventTarget:="txtLineQty")
        site.Post(New Dictionary(Of String, String) From {
            {"ddlCustomer", accountId.ToString(CultureInfo.InvariantCulture)},
            {"ddlSalesPerson", SalesPersonId().ToString(CultureInfo.InvariantCulture)},
            {"txtCashReceived", cash.ToString(CultureInfo.InvariantCulture)}}, "btnSaveInvoice")
        ' The save redirects to an address carrying printId. If it is absent the save was refused,
        ' and the assertion then shows the page's message.
        Dim printId = Regex.Match(site.Url, "printId=(\d+)")
        Assert.True(printId.Success, site.Text("lblInvoiceMessage"))
        Assert.Equal("Invoice saved successfully.", site.Text("lblInvoiceMessage"))
        ' The saved page opens the print.
        Assert.Contains("window.open('/printSalesInvoice.aspx?Id=" & printId.Groups(1).Value & "&", site.Html)
        Return Integer.Parse(printId.Groups(1).Value, CultureInfo.InvariantCulture)
    End Function

    Private Shared Sub LoadSaleForReturn(site As SiteClient, invoiceNumber As Object)
        site.Get("/SalesReturnEntry.aspx")
        ' invoiceNumber is an Object, so either a serial or a string that matches no invoice can
        ' be passed. Either is posted as invariant text.
        site.Post(New Dictionary(Of String, String) From {{"txtSourceInvoiceNo", Convert.ToString(invoiceNumber, CultureInfo.InvariantCulture)}}, "btnLoadSaleInvoice")
    End Sub

    ''' <summary>Loads the sale, takes its first line at the given quantity and saves; returns the return's id.</summary>
    Private Shared Function ReturnOnSite(site As SiteClient, serial As Integer, qty As Decimal) As Integer
        LoadSaleForReturn(site, serial)
        ' The loaded sale's first line joins the return, and then its quantity is set.
        site.Post(Nothing, eventTarget:="btnAddProduct")
        site.Post(New Dictionary(Of String, String) From {{"txtLineQty", qty.ToString(CultureInfo.InvariantCulture)}}, eventTarget:="txtLineQty")
        site.Post(Nothing, "btnSaveInvoice")
        ' Matches a parameter named exactly Id, not one that merely ends in Id, such as printId.
        Dim id = Regex.Match(site.Url, "[?&]Id=(\d+)")
        Assert.True(id.Success, site.Text("lblInvoiceMessage"))
        Return Integer.Parse(id.Groups(1).Value, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>The branch's stock of a product as the invoice entry's product search shows it.</summary>
    Private Shared Function OnHand(site As SiteClient, product As TestProduct) As Decimal
        ' Reloads the invoice entry page, so the client is left on that page after the call.
        site.Get("/SalesInvoiceEntry.aspx")
        site.Post(New Dictionary(Of String, String) From {{"txtProductSearch", product.Name}}, "btnSearchProducts")
        ' The match allows thousands separators, and NumberStyles.Number with the invariant
        ' culture accepts them.
        Dim m = Regex.Match(site.PlainText, "On hand: ([\d,.]+)")
        Assert.True(m.Success, site.PlainText)
        Return Decimal.Parse(m.Groups(1).Value, NumberStyles.Number, CultureInfo.InvariantCulture)
    End Function

    Private Shared Function SerialOf(invoiceId As Integer) As Integer
        ' The return and history pages identify invoices by this serial, while the print links use
        ' the id.
        Return New SalesInvoiceService().GetInvoiceSerialId(Admin, invoiceId)
    End Function

    Private Shared Function FirstOptionValue(site As SiteClient, selectName As String) As String
        ' Finds the select whose name ends with the given name and takes its first option with a
        ' positive integer value, skipping a 0 placeholder. Singleline lets the pattern span line
        ' breaks.
        Dim m = Regex.Match(site.Html, "<select[^>]*name=""[^""]*" & selectName & """[^>]*>.*?<option[^>]*value=""([1-9]\d*)""", RegexOptions.Singleline)
        ' Returns "0" when nothing matches.
        Return If(m.Success, m.Groups(1).Value, "0")
    End Function

    ''' <summary>
    ''' Runs the body with the settings of the built-in users' branch (0/0) changed, then puts them
    ''' back. The branch service gives branch 0 a new id, so its repository writes them.
    ''' </summary>
    Private Shared Sub WithBranchSettings(change As Action(Of BranchSettingsRecord), body As Action)
        Dim repository As New BranchSettingsRepository()
        ' This is Nothing when branch 0/0 has no settings row, and that decides how the Finally
        ' block restores.
        Dim before = repository.GetBranch(0, 0)
        ' Without an existing row, a new record named for these tests is saved.
        Dim branch = If(repository.GetBranch(0, 0), New BranchSettingsRecord() With {.BranchName = "Sales test branch"})
        change(branch)
        repository.SaveBranch(Admin, branch)
        Try
            ' The Finally block restores the settings even when an assertion in the body fails.
            body()
        Finally
            If before Is Nothing Then
                ' The rows the save created are deleted from both tables, leaving the branch as it
                ' was found.
                Execute("DELETE FROM Vitals WHERE EnterpriseId = 0 AND BranchId = 0")
                Execute("DELETE FROM AppBranches WHERE EnterpriseId = 0 AND BranchId = 0")
            Else
                ' Otherwise the record read before the change is saved back.
                repository.SaveBranch(Admin, before)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Each parameter is a two-item array of name and value, as the back-dating UPDATE passes them.
    ''' </summary>
    Private Shared Sub Execute(sql As String, ParamArray parameters As Object()())
        Using connection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                For Each p In parameters
                    ' AddWithValue takes the SQL type from the value, here a Date and an Integer.
                    command.Parameters.AddWithValue(CStr(p(0)), p(1))
                Next
                ' Each call opens and disposes its own connection.
                connection.Open()
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub
End Class
