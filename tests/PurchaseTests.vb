Imports System.Globalization
Imports System.Text.RegularExpressions
Imports Xunit

' Purchases, purchase returns, inventory transfers and damage, driven through the running site as
' the built-in admin (enterprise 0, branch 0). Products, the supplier and a second branch are made
' through the app's own services; stock is read back the way the transfer screen reads it.
Public Class PurchaseTests
    ''' <summary>
    ''' Resolved once for the whole class and shared by every test, helper and service call, so all
    ''' work runs under the same admin identity and its permission keys.
    ''' </summary>
    Private Shared ReadOnly Admin As UserIdentity = New UserRepository().FindByUserName("admin", False)
    ''' <summary>
    ''' Lazy means the fixture is built on the first read of Data.Value and then reused. One run
    ''' therefore creates a single family, supplier and branch, and every product made by later
    ''' tests hangs off them.
    ''' </summary>
    Private Shared ReadOnly Data As New Lazy(Of Fixture)(AddressOf Fixture.Create)

    <Fact>
    Public Sub PurchaseFromEntryRaisesStockAndItsPrintShowsIt()
        Dim product = NewProduct()
        Dim c = SiteClient.SignedIn()
        c.Get("/PurchaseInvoiceEntry.aspx")
        ' Posting the barcode with the text box as event target acts like its auto-postback, which
        ' looks the barcode up and adds a line without pressing a button.
        c.Post(Fields("txtBarcodeEntry", product.Barcode), eventTarget:="txtBarcodeEntry")
        Assert.Equal("Product added to purchase invoice.", c.Text("lblInvoiceMessage"))
        ' A date other than today lets the print check below tell the entered date apart from a
        ' default of today.
        Dim invoiceDate = Date.Today.AddDays(-1)
        ' The printed totals below show that the discount applies per unit: 5 × 12.50 = 62.50,
        ' less 5 × 0.50 = 2.50, gives 60.00. Paying 20 then leaves a balance of 40.00.
        c.Post(Fields("txtLineQty", "5", "txtLineRate", "12.50", "txtLineDiscount", "0.50", "ddlSupplier", c.OptionValue("ddlSupplier", Data.Value.SupplierName),
                      "txtInvoiceDate", invoiceDate.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture), "txtPaymentBottom", "20"), button:="btnSaveInvoice")

        ' After saving, the page redirects with the new invoice id in the printId query value, and
        ' the later asserts read that id from there.
        Dim invoiceId = Regex.Match(c.Url, "printId=(\d+)").Groups(1).Value
        Assert.Equal("Purchase invoice saved successfully. Invoice #" & invoiceId, c.Text("lblInvoiceMessage"))
        Assert.Contains("printPurchaseInvoice.aspx?Id=" & invoiceId, c.Html)
        ' Stock here is the admin's branch 0 figure, so the fresh product's count moves from
        ' nothing to exactly the purchased 5.
        Assert.Equal(5D, Stock(product.Id))

        c.Get("/printPurchaseInvoice.aspx?Id=" & invoiceId)
        Assert.Equal(Data.Value.SupplierName, c.Text("lblCustomer"))
        ' The print formats the date as day, abbreviated month name and four-digit year in the
        ' invariant culture, so the compared text does not depend on the machine's culture.
        Assert.Equal(invoiceDate.ToString("dd-MMM-yyyy", CultureInfo.InvariantCulture), c.Text("lblInvoiceDate"))
        Assert.Equal("2.50", c.Text("lblDiscountTotal"))
        Assert.Equal("60.00", c.Text("lblGrandTotal"))
        Assert.Equal("20.00", c.Text("lblPayment"))
        Assert.Equal("40.00", c.Text("lblBalance"))
        Assert.Contains(product.Name, c.PlainText)
    End Sub

    <Fact>
    Public Sub EditingAPurchaseReplacesItsLinesAndThePurchasePriceFollows()
        Dim product = NewProduct()
        ' The invoice is saved straight through the service as 2 at 10, so the entry screen opens
        ' it in edit mode.
        Dim invoiceId = PurchaseByService(product, 2D, 10D)
        Dim c = SiteClient.SignedIn()
        c.Get("/PurchaseInvoiceEntry.aspx?Id=" & invoiceId)
        Assert.Equal("Editing purchase invoice #" & invoiceId, c.Text("lblInvoiceMessage"))
        Assert.Equal("2.00", c.Field("txtLineQty"))

        ' Saving 3 at 11 must replace the old line rather than add to it. Stock of 3 rather than 5
        ' shows the original 2 were taken back out, and the product's purchase price takes the new
        ' rate of 11.
        c.Post(Fields("txtLineQty", "3", "txtLineRate", "11"), button:="btnSaveInvoice")
        Assert.Contains("printId=" & invoiceId, c.Url)
        Assert.Equal(3D, Stock(product.Id))
        Assert.Equal(11D, New PurchaseInvoiceService().GetProduct(Admin, product.Id).PurchasePrice)
    End Sub

    <Fact>
    Public Sub SearchAddsTheTypedBatchAndExpiryAndLeavesServiceItemsOut()
        Dim product = NewProduct()
        ' The service item's name starts with the product's tag, so one search text matches both.
        ' Its absence from the results shows the search leaves service items out.
        Dim service = NewProduct(isService:=True, variantName:=product.Tag & " svc")
        Dim c = SiteClient.SignedIn()
        c.Get("/PurchaseInvoiceEntry.aspx")
        c.Post(Fields("txtProductSearch", product.Tag), button:="btnSearchProducts")
        Assert.Contains(product.Name, c.PlainText)
        Assert.DoesNotContain(service.Name, c.PlainText)

        ' Batch and expiry typed in the search panel travel with the product when btnAddProduct
        ' adds it. The next save posts no fields and keeps whatever quantity the line already
        ' holds.
        c.Post(Fields("txtSearchBatchNo", "B-77", "txtSearchExpiryDate", "2031-05-06"), eventTarget:="btnAddProduct")
        c.Post(Nothing, button:="btnSaveInvoice")
        Dim invoiceId = CInt(Regex.Match(c.Url, "printId=(\d+)").Groups(1).Value)
        ' Single also asserts that the saved invoice holds exactly one line.
        Dim line = New PurchaseInvoiceService().LoadInvoiceForEdit(Admin, invoiceId, 0, Nothing, Nothing, Nothing).Single()
        Assert.Equal("B-77", line.BatchNo)
        Assert.Equal(New Date(2031, 5, 6), line.ExpiryDate.Value)
    End Sub

    <Fact>
    Public Sub PurchaseRefusesAnEmptyCartAZeroQuantityAndAnUnknownBarcode()
        Dim product = NewProduct()
        Dim c = SiteClient.SignedIn()
        c.Get("/PurchaseInvoiceEntry.aspx")
        c.Post(Nothing, button:="btnSaveInvoice")
        Assert.Equal("Add at least one product line before saving the purchase invoice.", c.Text("lblInvoiceMessage"))
        ' Every fresh barcode starts with "PT", so a "no-such-" prefix cannot match any product.
        c.Post(Fields("txtBarcodeEntry", "no-such-" & product.Barcode), eventTarget:="txtBarcodeEntry")
        Assert.Equal("Barcode was not found.", c.Text("lblInvoiceMessage"))
        c.Post(Fields("txtBarcodeEntry", product.Barcode), eventTarget:="txtBarcodeEntry")
        c.Post(Fields("txtLineQty", "0"), button:="btnSaveInvoice")
        Assert.Equal("Each product line must have a quantity greater than zero.", c.Text("lblInvoiceMessage"))
        ' Zero stock shows that none of the refused saves wrote anything.
        Assert.Equal(0D, Stock(product.Id))
    End Sub

    <Fact>
    Public Sub PurchaseReportListsAPurchaseWithEditAndPrintLinks()
        Dim product = NewProduct()
        ' Built from the product's unique tag, so the report search matches only this test's
        ' invoice.
        Dim manualNo = "PR-" & product.Tag
        Dim invoiceId = PurchaseByService(product, 1D, 10D, manualNo)
        Dim c = SiteClient.SignedIn()
        c.Get("/PurchaseInvoiceReport.aspx")
        c.Post(Fields("txtSearch", manualNo), button:="btnApplyFilters")
        ' The trailing quote pins the link's end right after the id, so id 12 cannot match inside
        ' a link to id 123.
        Assert.Contains("PurchaseInvoiceEntry.aspx?Id=" & invoiceId & """", c.Html)
        Assert.Contains("printPurchaseInvoice.aspx?Id=" & invoiceId & """", c.Html)
    End Sub

    <Fact>
    Public Sub PurchaseReturnLowersStockAndCanBeOpenedPrintedAndDeleted()
        Dim product = NewProduct()
        Dim manualNo = "RT-" & product.Tag
        ' Stock starts at 5 at rate 10. The return of 2 below should leave 3, print 2 × 10 =
        ' 20.00, and go back to 5 once it is deleted.
        PurchaseByService(product, 5D, 10D, manualNo)
        Dim c = SiteClient.SignedIn()
        c.Get("/PurchaseReturnEntry.aspx")
        c.Post(Fields("txtSourceInvoiceNo", manualNo), button:="btnLoadPurchaseInvoice")
        Assert.Contains(Data.Value.SupplierName, c.Text("lblLoadedPurchaseInfo"))
        ' No fields are needed: the loaded invoice's product is added as a return line straight
        ' away.
        c.Post(Nothing, eventTarget:="btnAddProduct")
        c.Post(Fields("txtLineQty", "2"), button:="btnSaveInvoice")
        Assert.StartsWith("Purchase return saved successfully. Return #", c.Text("lblInvoiceMessage"))
        Assert.Equal(3D, Stock(product.Id))

        ' The return id may sit behind either "?" or "&" in the redirect URL.
        Dim returnId = Regex.Match(c.Url, "[?&]Id=(\d+)").Groups(1).Value
        c.Get("/PurchaseReturns.aspx")
        Assert.Contains("PurchaseReturnEntry.aspx?Id=" & returnId & """", c.Html)
        Assert.Contains("printPurchaseReturn.aspx?Id=" & returnId & """", c.Html)
        c.Get("/printPurchaseReturn.aspx?Id=" & returnId)
        Assert.Equal(Data.Value.SupplierName, c.Text("lblSupplier"))
        Assert.Equal("20.00", c.Text("lblGrandTotal"))
        Assert.Contains(product.Name, c.PlainText)

        c.Get("/PurchaseReturnEntry.aspx?Id=" & returnId)
        Assert.Equal("2.00", c.Field("txtLineQty"))
        ' Deleting takes a reason, sends the user back to the list, and undoes the stock movement.
        c.Post(Fields("txtDeleteReason", "Sent back by mistake"), button:="btnDeleteReturn")
        Assert.EndsWith("/PurchaseReturns.aspx", c.Url)
        Assert.Equal(5D, Stock(product.Id))
    End Sub

    <Fact>
    Public Sub PurchaseReturnKeepsWithinThePurchasedQuantityAndNeedsALoadedPurchase()
        Dim product = NewProduct()
        Dim manualNo = "RQ-" & product.Tag
        PurchaseByService(product, 5D, 10D, manualNo)
        Dim c = SiteClient.SignedIn()
        c.Get("/PurchaseReturnEntry.aspx")
        c.Post(Fields("txtSourceInvoiceNo", "no-such-" & manualNo), button:="btnLoadPurchaseInvoice")
        Assert.Equal("Purchase invoice was not found.", c.Text("lblInvoiceMessage"))
        c.Post(Nothing, button:="btnSaveInvoice")
        Assert.Equal("Add at least one product line before saving the purchase return.", c.Text("lblInvoiceMessage"))

        ' The screen holds a typed quantity to what is left to return; the service refuses more.
        c.Post(Fields("txtSourceInvoiceNo", manualNo), button:="btnLoadPurchaseInvoice")
        c.Post(Nothing, eventTarget:="btnAddProduct")
        ' Using the quantity box as event target runs its auto-postback, which caps the typed 9 at
        ' the 5 still returnable.
        c.Post(Fields("txtLineQty", "9"), eventTarget:="txtLineQty")
        Assert.Equal("5.00", c.Field("txtLineQty"))
        Dim message As String = Nothing
        ' Built by hand so the service's own check sees a quantity of 6 over the returnable 5,
        ' bypassing the screen's cap.
        Dim line As New SalesInvoiceLineRecord With {.ProductId = product.Id, .Qty = 6D, .ReturnableQty = 5D, .Rate = 10D}
        Assert.False(New PurchaseReturnService().SavePurchaseReturn(Admin, 0, 1, 0, "", "", New List(Of SalesInvoiceLineRecord) From {line}, 0, message))
        Assert.Equal("Return quantity cannot be greater than the purchased quantity for one or more items.", message)
        ' The same over-quantity line with a source invoice of 0 gets the load message instead. So
        ' the missing-invoice check runs before the quantity check.
        Assert.False(New PurchaseReturnService().SavePurchaseReturn(Admin, 0, 0, 0, "", "", New List(Of SalesInvoiceLineRecord) From {line}, 0, message))
        Assert.Equal("Load a purchase invoice before saving the return.", message)

        ' Two batches of one product: a return from batch B1 leaves all of batch B2 to return.
        Dim batches = {"B1", "B2"}.Select(Function(batch) New SalesInvoiceLineRecord With {.ProductId = product.Id, .Qty = 5D, .Rate = 10D, .PurchasePrice = 10D, .BatchNo = batch}).ToList()
        Dim sourceId As Integer
        Assert.True(New PurchaseInvoiceService().SaveInvoice(Admin, Data.Value.SupplierId, Date.Today, manualNo & "B", "", 0D, batches, sourceId, message), message)
        Dim returned As New SalesInvoiceLineRecord With {.ProductId = product.Id, .Qty = 2D, .ReturnableQty = 5D, .Rate = 10D, .BatchNo = "B1"}
        ' Returning 2 from B1 should leave 3.00 for B1 and all 5.00 for B2 when the invoice is
        ' loaded. This shows the returnable quantity is counted per batch, not per product.
        Assert.True(New PurchaseReturnService().SavePurchaseReturn(Admin, 0, sourceId, Data.Value.SupplierId, "", "", New List(Of SalesInvoiceLineRecord) From {returned}, 0, message), message)
        c.Post(Fields("txtSourceInvoiceNo", manualNo & "B"), button:="btnLoadPurchaseInvoice")
        Assert.Contains("Purchased qty: 3.00", c.PlainText)
        Assert.Contains("Purchased qty: 5.00", c.PlainText)
    End Sub

    <Fact>
    Public Sub TransferMovesStockToTheOtherBranchAndItsPrintShowsQtyTimesRate()
        ' Purchase price 4.25 sets the transfer rate: 3 × 4.25 = 12.75, on both the grand total
        ' and the printed line.
        Dim product = NewProduct(purchasePrice:=4.25D)
        PurchaseByService(product, 5D, 4.25D)
        Dim c = SiteClient.SignedIn()
        c.Get("/InventoryTransferEntry.aspx")
        c.Post(Fields("txtBarcodeEntry", product.Barcode), eventTarget:="txtBarcodeEntry")
        ' The destination list's option values are branch ids, so the fixture's branch id is
        ' posted as invariant text.
        c.Post(Fields("txtLineQty", "3", "ddlToBranch", Data.Value.BranchId.ToString(CultureInfo.InvariantCulture)), button:="btnSaveTransfer")
        Dim transferId = Regex.Match(c.Url, "[?&]Id=(\d+)").Groups(1).Value
        Assert.Contains("status=created", c.Url)
        Assert.Equal(2D, Stock(product.Id))
        ' Stock read with the fixture branch id sees the destination, which gains exactly what
        ' branch 0 lost.
        Assert.Equal(3D, Stock(product.Id, Data.Value.BranchId))

        c.Get("/InventoryTransfers.aspx")
        Assert.Contains("InventoryTransferEntry.aspx?Id=" & transferId & """", c.Html)
        Assert.Contains("printInventoryTransfer.aspx?Id=" & transferId & """", c.Html)
        c.Get("/printInventoryTransfer.aspx?Id=" & transferId)
        Assert.Equal(Data.Value.BranchName, c.Text("lblToBranch"))
        Assert.Equal("12.75", c.Text("lblGrandTotal"))
        Assert.Contains("12.75", c.Text("gvPrintLines"))
    End Sub

    <Fact>
    Public Sub TransferCanBeEditedAndDeleted()
        Dim product = NewProduct()
        PurchaseByService(product, 5D, 10D)
        Dim c = SiteClient.SignedIn()
        c.Get("/InventoryTransferEntry.aspx")
        c.Post(Fields("txtBarcodeEntry", product.Barcode), eventTarget:="txtBarcodeEntry")
        c.Post(Fields("txtLineQty", "3", "ddlToBranch", Data.Value.BranchId.ToString(CultureInfo.InvariantCulture)), button:="btnSaveTransfer")
        Dim transferId = Regex.Match(c.Url, "[?&]Id=(\d+)").Groups(1).Value

        ' The page stays on the saved transfer, so a second save updates it. Quantity 1 leaves the
        ' destination with 1, and the total becomes 1 × 10.
        c.Post(Fields("txtLineQty", "1"), button:="btnSaveTransfer")
        Assert.Contains("status=updated", c.Url)
        Assert.Equal(1D, Stock(product.Id, Data.Value.BranchId))
        Assert.Equal(10D, New InventoryTransferService().GetTransferById(Admin, CInt(transferId)).TotalAmount)

        c.Post(Fields("txtDeleteReason", "Not sent"), button:="btnDeleteTransfer")
        Assert.EndsWith("/InventoryTransfers.aspx", c.Url)
        ' Deleting puts all 5 back in branch 0 and empties the destination.
        Assert.Equal(5D, Stock(product.Id))
        Assert.Equal(0D, Stock(product.Id, Data.Value.BranchId))
    End Sub

    <Fact>
    Public Sub TransferRefusesNoDestinationAndMoreThanIsOnHand()
        Dim product = NewProduct()
        PurchaseByService(product, 2D, 10D)
        Dim c = SiteClient.SignedIn()
        c.Get("/InventoryTransferEntry.aspx")
        c.Post(Fields("txtProductSearch", product.Tag), button:="btnSearchProducts")
        ' Search results show the current on-hand figure, here the 2 just purchased.
        Assert.Contains("On hand: 2.00", c.PlainText)
        c.Post(Nothing, eventTarget:="btnAddProduct")
        ' Saving with no branch chosen in the destination list is refused before any quantity
        ' check.
        c.Post(Nothing, button:="btnSaveTransfer")
        Assert.Equal("Select a valid destination branch.", c.Text("lblMessage"))
        c.Post(Fields("txtLineQty", "3", "ddlToBranch", Data.Value.BranchId.ToString(CultureInfo.InvariantCulture)), button:="btnSaveTransfer")
        ' 3 asked against 2 on hand is refused, and branch 0 stock is untouched.
        Assert.Equal("Transfer quantity cannot be greater than available quantity for one or more items.", c.Text("lblMessage"))
        Assert.Equal(2D, Stock(product.Id))
        ' Clearing empties the transfer back to its starting prompt.
        c.Post(Nothing, button:="btnClearTransfer")
        Assert.Contains("Add products by barcode or search to start the transfer.", c.PlainText)
    End Sub

    <Fact>
    Public Sub DamageLowersStockIsListedAndCanBeDeletedWithAReason()
        Dim product = NewProduct()
        PurchaseByService(product, 5D, 10D)
        Dim c = SiteClient.SignedIn()
        c.Get("/DamageItemEntry.aspx")
        c.Post(Fields("txtProductSearch", product.Tag), button:="btnSearchProducts")
        c.Post(Nothing, eventTarget:="btnAddProduct")
        ' The quantity box's auto-postback sets the line to 2 before saving.
        c.Post(Fields("txtQty", "2"), eventTarget:="txtQty")
        c.Post(Nothing, button:="btnSave")
        Assert.Equal("Damage entry saved successfully.", c.Text("lblMessage"))
        Assert.Equal(3D, Stock(product.Id))
        Dim damageId = Regex.Match(c.Url, "[?&]Id=(\d+)").Groups(1).Value

        c.Get("/DamageItems.aspx")
        Assert.Contains("DamageItemEntry.aspx?Id=" & damageId & """", c.Html)
        c.Get("/DamageItemEntry.aspx?Id=" & damageId)
        ' The damage screen shows quantity without decimals, unlike the "2.00" on the purchase
        ' screens.
        Assert.Equal("2", c.Field("txtQty"))
        ' A reason made only of whitespace counts as missing.
        c.Post(Fields("txtDeleteReason", " "), button:="btnDelete")
        Assert.Equal("Delete reason is required.", c.Text("lblMessage"))
        c.Post(Fields("txtDeleteReason", "Counted twice"), button:="btnDelete")
        Assert.Contains("/DamageItems.aspx", c.Url)
        Assert.Equal(5D, Stock(product.Id))
    End Sub

    <Fact>
    Public Sub DamageNeedsAnItemAndKeepsQuantitiesAboveZero()
        Dim product = NewProduct()
        Dim c = SiteClient.SignedIn()
        c.Get("/DamageItemEntry.aspx")
        c.Post(Nothing, button:="btnSave")
        Assert.Equal("Add at least one damaged item.", c.Text("lblMessage"))
        c.Post(Fields("txtProductSearch", product.Tag), button:="btnSearchProducts")
        c.Post(Nothing, eventTarget:="btnAddProduct")
        ' The screen raises a typed 0 to 1. The service call below shows it also refuses 0 on its
        ' own.
        c.Post(Fields("txtQty", "0"), eventTarget:="txtQty")
        Assert.Equal("1", c.Field("txtQty"))
        Dim message As String = Nothing
        Dim line As New DamageItemLineRecord With {.ProductId = product.Id, .Qty = 0D, .Rate = 10D}
        Assert.False(New DamageItemService().SaveDamage(Admin, 0, Date.Today, "", New List(Of DamageItemLineRecord) From {line}, 0, message))
        Assert.Equal("Damage quantity must be greater than zero.", message)
    End Sub

    <Fact>
    Public Sub BarcodeSheetRemovesOnlyTheRowClickedOfAProductAddedTwice()
        Dim product = NewProduct()
        Dim c = SiteClient.SignedIn()
        c.Get("/Reports/BarcodePrinting.aspx")
        c.Post(Fields("txtProductSearch", product.Barcode), button:="btnSearchProducts")
        ' OptionValue finds the option by the product's tag text. Adding the same product twice,
        ' with quantities 1 and 2, gives two separate rows.
        c.Post(Fields("ddlProduct", c.OptionValue("ddlProduct", product.Tag), "txtQty", "1"), button:="btnAdd")
        c.Post(Fields("ddlProduct", c.OptionValue("ddlProduct", product.Tag), "txtQty", "2"), button:="btnAdd")
        ' Collects each row's remove-link postback target from the HTML, where the apostrophes
        ' appear encoded as &#39;. Index 1 is the second row, the one with quantity 2.
        Dim removeLinks = Regex.Matches(c.Html, "__doPostBack\(&#39;([^&]*btnRemove)&#39;").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToList()
        c.Post(Nothing, eventTarget:=removeLinks(1))
        ' The single row left still shows quantity 1 in column 3. Only the clicked row went, not
        ' every row of that product.
        Assert.Equal("1", c.GridRows("gvBarcodeItems").Single()(3))
    End Sub

    <Fact>
    Public Sub PrintsAnswerNotFoundForAnUnknownDocument()
        Dim c = SiteClient.SignedIn()
        For Each page In {"/printPurchaseInvoice.aspx?Id=", "/printPurchaseReturn.aspx?Id=", "/printInventoryTransfer.aspx?Id="}
            ' Each print page must answer an unknown id with status 404 and a "not found" body,
            ' not an empty document.
            c.Get(page & "987654")
            Assert.Equal(404, c.Status)
            Assert.Contains("not found", c.Html)
        Next
    End Sub

    <Fact>
    Public Sub ReturnTransferAndDamageScreensNeedTheirPermissions()
        ' The test expects the manager sign-in to lack these screens' permissions. Each page must
        ' redirect to a URL carrying denied=1.
        Dim c = SiteClient.SignedIn("manager")
        For Each page In {"/PurchaseReturnEntry.aspx", "/PurchaseReturns.aspx", "/printPurchaseReturn.aspx?Id=1", "/InventoryTransferEntry.aspx", "/InventoryTransfers.aspx", "/printInventoryTransfer.aspx?Id=1", "/DamageItemEntry.aspx", "/DamageItems.aspx"}
            c.Get(page)
            Assert.Contains("denied=1", c.Url)
        Next
    End Sub

    ' ---- helpers ----

    Private Shared Function Fields(ParamArray pairs As String()) As Dictionary(Of String, String)
        ' Arguments come as name, value pairs. A later duplicate name overwrites the earlier
        ' value, and an odd count throws on the last pairs(i + 1).
        Dim result As New Dictionary(Of String, String)()
        For i = 0 To pairs.Length - 1 Step 2
            result(pairs(i)) = pairs(i + 1)
        Next
        Return result
    End Function

    Private Shared Function Stock(productId As Integer, Optional branchId As Integer = 0) As Decimal
        ' A copy of the admin identity pinned to enterprise 0 and the given branch, so QtyOnHand
        ' reports that branch's stock the way the transfer screen reads it.
        Dim user As New UserIdentity With {.UserId = Admin.UserId, .EnterpriseId = 0, .BranchId = branchId, .RoleName = Admin.RoleName, .Roles = Admin.Roles, .PermissionKeys = Admin.PermissionKeys}
        Return New InventoryTransferService().GetProduct(user, productId).QtyOnHand
    End Function

    Private Shared Function PurchaseByService(product As TestProduct, qty As Decimal, rate As Decimal, Optional manualNo As String = "") As Integer
        ' The purchase price is set equal to the rate, so the invoice also sets the product's
        ' purchase price.
        Dim line As New SalesInvoiceLineRecord With {.ProductId = product.Id, .ProductName = product.Name, .Qty = qty, .Rate = rate, .PurchasePrice = rate}
        Dim invoiceId As Integer, message As String = Nothing
        ' The service's message becomes the failure text if the save is refused. The invoice id
        ' comes back through the ByRef argument.
        Assert.True(New PurchaseInvoiceService().SaveInvoice(Admin, Data.Value.SupplierId, Date.Today, manualNo, "", 0D, New List(Of SalesInvoiceLineRecord) From {line}, invoiceId, message), message)
        Return invoiceId
    End Function

    Private Shared Function NewProduct(Optional purchasePrice As Decimal = 10D, Optional isService As Boolean = False, Optional variantName As String = Nothing) As TestProduct
        ' Without a variant name, the name is "v" plus 10 hex characters of a new GUID. It doubles
        ' as the search tag.
        Dim name = If(variantName, "v" & Guid.NewGuid().ToString("N").Substring(0, 10))
        ' Barcodes are "PT" plus 12 hex characters, and all sale prices are the purchase price
        ' plus 5. Service items are saved with inventory tracking off.
        Dim record As New ProductVariantRecord With {.VariantName = name, .Barcode = "PT" & Guid.NewGuid().ToString("N").Substring(0, 12), .UnitOfMeasure = "pcs",
            .PurchasePrice = purchasePrice, .SalePrice = purchasePrice + 5D, .NetSalePrice = purchasePrice + 5D, .MarketSalePrice = purchasePrice + 5D, .IsServiceItem = isService, .TrackInventory = Not isService, .StatusId = 1}
        Dim message As String = Nothing
        Assert.True(New ProductCatalogService().SaveVariant(Admin, Data.Value.Family, record, message), message)
        ' ProductId is read after SaveVariant, which fills it in. Name joins the family and
        ' variant names, matching the text the tests look for on the screens.
        Return New TestProduct With {.Id = record.ProductId, .Barcode = record.Barcode, .Tag = name, .Name = Data.Value.Family.FamilyName & " - " & name}
    End Function

    ''' <summary>
    ''' What the tests need of a made product: id for stock and services, barcode for entry, tag for
    ''' search, display name for page text.
    ''' </summary>
    Private Class TestProduct
        Public Property Id As Integer
        Public Property Barcode As String
        Public Property Tag As String
        Public Property Name As String
    End Class

    Private Class Fixture
        Public Property Family As ProductFamilyRecord
        Public Property SupplierId As Integer
        Public Property SupplierName As String
        Public Property BranchId As Integer
        Public Property BranchName As String

        Public Shared Function Create() As Fixture
            ' An 8-character hex suffix keeps this run's master data, family, supplier and branch
            ' names from clashing with earlier runs.
            Dim run = Guid.NewGuid().ToString("N").Substring(0, 8)
            Dim message As String = Nothing
            Dim lookupIds As New List(Of Integer)()
            ' One lookup each for group, subgroup and company. Their ids, filled in by Save, are
            ' collected in that order for the family below.
            For Each key In {"ProductGroups", "ProductSubGroups", "Companies"}
                Dim lookup As New MasterDataRecord With {.Name = "Purchases " & run}
                Assert.True(New MasterDataService().Save(Admin, key, lookup, message), message)
                lookupIds.Add(lookup.Id)
            Next
            Dim family As New ProductFamilyRecord With {.FamilyName = "Purchases " & run, .GroupId = lookupIds(0), .SubGroupId = lookupIds(1), .CompanyId = lookupIds(2)}
            Assert.True(New ProductCatalogService().SaveFamily(Admin, family, message), message)

            ' The supplier is filed under a fresh account category flagged as applying to
            ' suppliers. Its mobile number reuses the first 7 characters of the run suffix.
            Dim category As New AccountCategoryRecord With {.CategoryName = "Suppliers " & run, .AppliesToSupplier = True}
            Assert.True(New AccountCategoryService().Save(Admin, category, message), message)
            Dim supplier As New CustomerRecord With {.Name = "Supplier " & run, .MobileNo = "0300" & run.Substring(0, 7), .MasterCategoryId = category.CategoryId}
            Assert.True(New SupplierService().Save(Admin, supplier, message), message)

            Dim branch As New BranchSettingsRecord With {.BranchName = "Branch " & run}
            Assert.True(New BranchSettingsService().SaveBranch(Admin, branch, message), message)
            ' AccountId and BranchId are read after their saves, which fill them in. The tests use
            ' them for purchases, returns and transfer destinations.
            Return New Fixture With {.Family = family, .SupplierId = supplier.AccountId, .SupplierName = supplier.Name, .BranchId = branch.BranchId, .BranchName = branch.BranchName}
        End Function
    End Class
End Class
