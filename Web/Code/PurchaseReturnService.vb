''' <summary>
''' Handles purchase returns: it loads the purchase invoice being returned against, validates the
''' return lines, resolves supplier details and saves through PurchaseReturnRepository. History and
''' single-invoice reads pass straight through, and the shapes are shared with sales, using
''' SalesInvoiceLineRecord lines and SalesReturnInvoiceRecord results. Soft deletion first needs a
''' reason and then must pass the branch's transaction-date rule before the repository is asked to
''' delete.
''' </summary>
Public Class PurchaseReturnService
    Private ReadOnly _repository As New PurchaseReturnRepository()
    Private ReadOnly _branchSettingsService As New BranchSettingsService()

    Public Function GetSuppliers(ByVal currentUser As UserIdentity) As List(Of CustomerRecord)
        Return _repository.GetSuppliers(currentUser)
    End Function

    ''' <summary>
    ''' Quiet overload: it returns Nothing when the invoice is not found. excludeReturnInvoiceId
    ''' defaults to 0.
    ''' </summary>
    Public Function GetPurchaseInvoiceForReturn(ByVal currentUser As UserIdentity, ByVal invoiceNumber As String, Optional ByVal excludeReturnInvoiceId As Integer = 0) As PurchaseReturnSourceInvoiceRecord
        Return _repository.GetPurchaseInvoiceForReturn(currentUser, invoiceNumber, excludeReturnInvoiceId)
    End Function

    ''' <summary>
    ''' Same lookup as above, but it also sets a user-facing message when nothing is found and
    ''' clears it otherwise.
    ''' </summary>
    Public Function GetPurchaseInvoiceForReturn(ByVal currentUser As UserIdentity, ByVal invoiceNumber As String, ByVal excludeReturnInvoiceId As Integer, ByRef validationMessage As String) As PurchaseReturnSourceInvoiceRecord
        validationMessage = Nothing
        Dim invoice = _repository.GetPurchaseInvoiceForReturn(currentUser, invoiceNumber, excludeReturnInvoiceId)
        If invoice Is Nothing Then
            validationMessage = "Purchase invoice was not found."
            Return Nothing
        End If
        Return invoice
    End Function

    Public Function GetReturnInvoiceHistory(ByVal currentUser As UserIdentity, ByVal isAdmin As Boolean, ByVal fromDate As DateTime?, ByVal toDate As DateTime?, ByVal searchText As String) As List(Of InvoiceHistoryRecord)
        Return _repository.GetReturnInvoiceHistory(currentUser, isAdmin, fromDate, toDate, searchText)
    End Function

    Public Function GetReturnInvoiceById(ByVal currentUser As UserIdentity, ByVal invoiceId As Integer, ByVal isAdmin As Boolean) As SalesReturnInvoiceRecord
        Return _repository.GetReturnInvoiceById(currentUser, invoiceId, isAdmin)
    End Function

    Public Function GetReturnSerialId(ByVal currentUser As UserIdentity, ByVal invoiceId As Integer) As Integer
        ' A missing user or a non-positive id returns 0 without querying the repository.
        If currentUser Is Nothing OrElse invoiceId <= 0 Then Return 0
        Return _repository.GetReturnSerialId(currentUser, invoiceId)
    End Function

    Public Function SavePurchaseReturn(
        ByVal currentUser As UserIdentity,
        ByVal returnInvoiceId As Integer,
        ByVal sourceInvoiceId As Integer,
        ByVal supplierId As Integer,
        ByVal manualInvoiceNo As String,
        ByVal remarks As String,
        ByVal lines As List(Of SalesInvoiceLineRecord),
        ByRef savedInvoiceId As Integer,
        ByRef validationMessage As String) As Boolean

        ' Cheap checks come first, so an empty line list or an unloaded source invoice fails
        ' before any repository access.
        If lines Is Nothing OrElse lines.Count = 0 Then
            validationMessage = "Add at least one product line before saving the purchase return."
            Return False
        End If

        If sourceInvoiceId <= 0 Then
            validationMessage = "Load a purchase invoice before saving the return."
            Return False
        End If

        ' Each line must have a positive quantity. The upper bound applies only when ReturnableQty
        ' is positive: returnable 5 with qty 6 is rejected, but returnable 0 with qty 6 passes.
        For Each line In lines
            If line.Qty <= 0D Then
                validationMessage = "Each product line must have a quantity greater than zero."
                Return False
            End If

            If line.ReturnableQty > 0D AndAlso line.Qty > line.ReturnableQty Then
                validationMessage = "Return quantity cannot be greater than the purchased quantity for one or more items."
                Return False
            End If
        Next

        ' The supplier is found in the full supplier list. An unknown supplierId still saves, with
        ' an empty name and mobile number.
        Dim supplier = GetSuppliers(currentUser).FirstOrDefault(Function(item) item.AccountId = supplierId)
        Dim supplierName As String = If(supplier Is Nothing, String.Empty, supplier.Name)
        Dim supplierMobileNo As String = If(supplier Is Nothing, String.Empty, supplier.MobileNo)
        ' savedInvoiceId is assigned only here, so on any failure it keeps whatever the caller
        ' passed in.
        savedInvoiceId = _repository.SaveReturnInvoice(currentUser, returnInvoiceId, sourceInvoiceId, supplierId, supplierName, supplierMobileNo, manualInvoiceNo, remarks, lines)
        validationMessage = Nothing
        Return True
    End Function

    Public Function SoftDeleteReturnInvoice(ByVal currentUser As UserIdentity, ByVal invoiceId As Integer, ByVal deleteReason As String, ByVal isAdmin As Boolean, ByRef validationMessage As String) As Boolean
        validationMessage = Nothing

        ' One message covers both a non-positive invoice id and a missing reason.
        If invoiceId <= 0 OrElse String.IsNullOrWhiteSpace(deleteReason) Then
            validationMessage = "Delete reason is required."
            Return False
        End If

        ' The branch settings service decides whether the invoice date can still be deleted and
        ' fills validationMessage when it cannot.
        Dim invoiceDate = _repository.GetInvoiceDate(currentUser, invoiceId)
        If Not _branchSettingsService.CanDeleteTransactionDate(currentUser, invoiceDate, validationMessage) Then
            Return False
        End If

        ' A False result from the repository is reported with a generic message.
        If Not _repository.SoftDeleteReturnInvoice(currentUser, invoiceId, deleteReason, isAdmin) Then
            validationMessage = "Purchase return could not be deleted."
            Return False
        End If

        Return True
    End Function
End Class
