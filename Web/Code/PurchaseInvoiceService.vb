''' <summary>
''' Backs purchase invoice entry, scoping supplier and product lookups to the user's enterprise and
''' branch. A blank search term or barcode, or a product id of 0 or below, returns an empty result
''' without calling the repository. AddOrIncrementLine adds 1 to an existing line only when the
''' product, trimmed batch number (ignoring case) and expiry day all match. Otherwise it appends a
''' quantity-1 line priced at the purchase price. SaveInvoice rejects an empty list or any quantity
''' of 0 or below. It looks up the supplier's name and mobile, leaving them blank if none is found,
''' and defaults the date to today.
''' </summary>
Public Class PurchaseInvoiceService
    Private ReadOnly _repository As New PurchaseInvoiceRepository()

    Public Function GetSuppliers(currentUser As UserIdentity) As List(Of CustomerRecord)
        Return _repository.GetSuppliers(currentUser.EnterpriseId, currentUser.BranchId)
    End Function

    Public Function SearchProducts(currentUser As UserIdentity, searchTerm As String) As List(Of SalesProductRecord)
        If String.IsNullOrWhiteSpace(searchTerm) Then
            Return New List(Of SalesProductRecord)()
        End If

        Return _repository.SearchProducts(currentUser.EnterpriseId, currentUser.BranchId, searchTerm.Trim())
    End Function

    Public Function FindProductByBarcode(currentUser As UserIdentity, barcode As String) As SalesProductRecord
        If String.IsNullOrWhiteSpace(barcode) Then
            Return Nothing
        End If

        Return _repository.GetProductByBarcode(currentUser.EnterpriseId, currentUser.BranchId, barcode.Trim())
    End Function

    Public Function GetProduct(currentUser As UserIdentity, productId As Integer) As SalesProductRecord
        If productId <= 0 Then
            Return Nothing
        End If

        Return _repository.GetProduct(currentUser.EnterpriseId, currentUser.BranchId, productId)
    End Function

    Public Function GetInvoiceHistory(currentUser As UserIdentity, fromDate As Date?, toDate As Date?, searchText As String) As List(Of InvoiceHistoryRecord)
        Return _repository.GetInvoiceHistory(currentUser, fromDate, toDate, searchText)
    End Function

    Public Function LoadInvoiceForEdit(currentUser As UserIdentity, invoiceId As Integer, ByRef supplierId As Integer, ByRef manualInvoiceNo As String, ByRef remarks As String, ByRef invoiceDate As Date?) As List(Of SalesInvoiceLineRecord)
        Return _repository.GetInvoiceForEdit(currentUser, invoiceId, supplierId, manualInvoiceNo, remarks, invoiceDate)
    End Function

    Public Sub AddOrIncrementLine(lines As List(Of SalesInvoiceLineRecord), product As SalesProductRecord, batchNo As String, expiryDate As Date?)
        Dim normalizedBatchNo = If(batchNo, String.Empty).Trim()
        Dim normalizedExpiryDate = NormalizeNullableDate(expiryDate)
        Dim existingLine = lines.FirstOrDefault(Function(item) item.ProductId = product.ProductId AndAlso String.Equals(If(item.BatchNo, String.Empty).Trim(), normalizedBatchNo, StringComparison.OrdinalIgnoreCase) AndAlso Nullable.Equals(NormalizeNullableDate(item.ExpiryDate), normalizedExpiryDate))

        If existingLine IsNot Nothing Then
            existingLine.Qty += 1D
        Else
            lines.Add(New SalesInvoiceLineRecord With {
                .ProductId = product.ProductId,
                .ProductName = product.ProductName,
                .Barcode = product.Barcode,
                .BatchNo = normalizedBatchNo,
                .ExpiryDate = normalizedExpiryDate,
                .Qty = 1D,
                .Rate = product.PurchasePrice,
                .DiscountPercent = 0D,
                .DiscountPerUnit = 0D,
                .MarketSalePrice = product.MarketSalePrice,
                .PurchasePrice = product.PurchasePrice
            })
        End If
    End Sub

    Private Function NormalizeNullableDate(value As Date?) As Date?
        If Not value.HasValue Then
            Return Nothing
        End If

        Return value.Value.Date
    End Function

    Public Function SaveInvoice(currentUser As UserIdentity, supplierId As Integer, invoiceDate As Date?, manualInvoiceNo As String, remarks As String, payment As Decimal, lines As List(Of SalesInvoiceLineRecord), ByRef savedInvoiceId As Integer, ByRef validationMessage As String, Optional editInvoiceId As Integer = 0) As Boolean
        If lines Is Nothing OrElse lines.Count = 0 Then
            validationMessage = "Add at least one product line before saving the purchase invoice."
            Return False
        End If

        For Each line In lines
            If line.Qty <= 0D Then
                validationMessage = "Each product line must have a quantity greater than zero."
                Return False
            End If
        Next

        Dim supplier = GetSuppliers(currentUser).FirstOrDefault(Function(item) item.AccountId = supplierId)
        Dim supplierName = If(supplier Is Nothing, String.Empty, supplier.Name)
        Dim supplierMobile = If(supplier Is Nothing, String.Empty, supplier.MobileNo)
        savedInvoiceId = _repository.SaveInvoice(currentUser, supplierId, supplierName, supplierMobile, If(invoiceDate.HasValue, invoiceDate.Value.Date, Date.Today), manualInvoiceNo, remarks, payment, lines, editInvoiceId)
        validationMessage = Nothing
        Return True
    End Function
End Class
