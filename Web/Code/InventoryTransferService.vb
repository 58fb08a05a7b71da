' Handles stock transfers between branches of one enterprise: product lookup while building lines,
' in-memory line accumulation, a checked save, soft delete, and reads for history and printing.
' Storage is in InventoryTransferRepository. Read and delete calls pass the administrator flag
' from BranchSettingsService to the repository. SaveTransfer and SoftDeleteTransfer stop at the
' first failed check and report it through validationMessage. Both posting and deleting are first
' checked against the transaction date through BranchSettingsService.
Imports System.Collections.Generic
Imports System.Linq

Public Class InventoryTransferService
    Private ReadOnly _repository As New InventoryTransferRepository()
    Private ReadOnly _branchSettingsService As New BranchSettingsService()
    Private ReadOnly _securityService As New SecurityService()

    ''' <summary>
    ''' A blank search term gives an empty list rather than Nothing, and the repository is not
    ''' queried.
    ''' </summary>
    Public Function SearchProducts(currentUser As UserIdentity, searchTerm As String) As List(Of SalesProductRecord)
        If String.IsNullOrWhiteSpace(searchTerm) Then
            Return New List(Of SalesProductRecord)()
        End If

        Return _repository.SearchProducts(currentUser, searchTerm)
    End Function

    Public Function FindProductByBarcode(currentUser As UserIdentity, barcode As String) As SalesProductRecord
        If String.IsNullOrWhiteSpace(barcode) Then
            Return Nothing
        End If

        Return _repository.GetProductByBarcode(currentUser, barcode)
    End Function

    Public Function GetProduct(currentUser As UserIdentity, productId As Integer) As SalesProductRecord
        If productId <= 0 Then
            Return Nothing
        End If

        Return _repository.GetProduct(currentUser, productId)
    End Function

    ''' <summary>
    ''' Offers every enterprise branch except the user's own, which matches the destination rule
    ''' enforced in SaveTransfer.
    ''' </summary>
    Public Function GetDestinationBranches(currentUser As UserIdentity) As List(Of LookupItemRecord)
        Return _securityService.GetBranchOptions(currentUser.EnterpriseId).Where(Function(item) item.Id <> currentUser.BranchId).ToList()
    End Function

    Public Function GetTransferHistory(currentUser As UserIdentity, fromDate As Date?, toDate As Date?, searchText As String) As List(Of InventoryTransferRecord)
        Return _repository.GetTransferHistory(currentUser, _branchSettingsService.IsAdministrator(currentUser), fromDate, toDate, searchText)
    End Function

    Public Function GetTransferById(currentUser As UserIdentity, transferId As Integer) As InventoryTransferRecord
        Return _repository.GetTransferById(currentUser, transferId, _branchSettingsService.IsAdministrator(currentUser))
    End Function

    Public Function GetTransferPrintRecord(currentUser As UserIdentity, transferId As Integer) As InventoryTransferRecord
        Return _repository.GetTransferPrintRecord(currentUser, transferId, _branchSettingsService.IsAdministrator(currentUser))
    End Function

    ''' <summary>
    ''' A line matches on product id, batch number (case-insensitive, with Nothing treated as empty)
    ''' and expiry date. Example: adding the same product with batch "b1" and then "B1" with the
    ''' same expiry gives one line with quantity 2. A different expiry adds a second line. The rate
    ''' comes from the purchase price, and QtyOnHand is captured at the time the line is added.
    ''' </summary>
    Public Sub AddOrIncrementLine(lines As List(Of InventoryTransferLineRecord), product As SalesProductRecord)
        ' Nullable.Equals treats two missing expiry dates as equal.
        Dim existingLine = lines.FirstOrDefault(Function(item) item.ProductId = product.ProductId AndAlso String.Equals(If(item.BatchNo, String.Empty), If(product.BatchNo, String.Empty), StringComparison.OrdinalIgnoreCase) AndAlso Nullable.Equals(item.ExpiryDate, product.ExpiryDate))
        If existingLine IsNot Nothing Then
            existingLine.Qty += 1D
            Return
        End If

        lines.Add(New InventoryTransferLineRecord() With {
            .ProductId = product.ProductId,
            .ProductName = product.ProductName,
            .Barcode = product.Barcode,
            .BatchNo = product.BatchNo,
            .ExpiryDate = product.ExpiryDate,
            .Qty = 1D,
            .Rate = product.PurchasePrice,
            .QtyOnHand = product.QtyOnHand,
            .IsServiceItem = product.IsServiceItem
        })
    End Sub

    Public Function SaveTransfer(currentUser As UserIdentity,
                                 transferId As Integer,
                                 transferDate As Date,
                                 toBranchId As Integer,
                                 remarks As String,
                                 lines As List(Of InventoryTransferLineRecord),
                                 ByRef savedTransferId As Integer,
                                 ByRef validationMessage As String) As Boolean
        If currentUser Is Nothing Then
            validationMessage = "User session was not found."
            Return False
        End If

        If Not _branchSettingsService.CanPostTransactionDate(currentUser, transferDate, validationMessage) Then
            Return False
        End If

        ' Rejects a missing id and a transfer to the user's own branch.
        If toBranchId <= 0 OrElse toBranchId = currentUser.BranchId Then
            validationMessage = "Select a valid destination branch."
            Return False
        End If

        If lines Is Nothing OrElse lines.Count = 0 Then
            validationMessage = "Add at least one product line before saving the transfer."
            Return False
        End If

        ' Uses the QtyOnHand stored on each line, not a fresh stock read. Example: a line holding
        ' 5 on hand with quantity 6 is rejected.
        For Each line In lines
            If line.Qty <= 0 Then
                validationMessage = "Each transfer line must have a quantity greater than zero."
                Return False
            End If

            If line.Qty > line.QtyOnHand Then
                validationMessage = "Transfer quantity cannot be greater than available quantity for one or more items."
                Return False
            End If
        Next

        ' savedTransferId is only assigned here, so any failed check leaves the caller's value
        ' unchanged.
        savedTransferId = _repository.SaveTransfer(currentUser, transferId, transferDate, toBranchId, remarks, lines)
        validationMessage = Nothing
        Return True
    End Function

    Public Function SoftDeleteTransfer(currentUser As UserIdentity, transferId As Integer, deleteReason As String, ByRef validationMessage As String) As Boolean
        validationMessage = Nothing

        ' A non-positive id and a blank reason both fail here with the same message.
        If transferId <= 0 OrElse String.IsNullOrWhiteSpace(deleteReason) Then
            validationMessage = "Delete reason is required."
            Return False
        End If

        ' The date check uses the transfer date read back from the repository, not a value
        ' supplied by the caller.
        If Not _branchSettingsService.CanDeleteTransactionDate(currentUser, _repository.GetTransferDate(currentUser, transferId), validationMessage) Then
            Return False
        End If

        ' A False result from the repository becomes a general failure message.
        If Not _repository.SoftDeleteTransfer(currentUser, transferId, deleteReason, _branchSettingsService.IsAdministrator(currentUser)) Then
            validationMessage = "Inventory transfer could not be deleted."
            Return False
        End If

        Return True
    End Function
End Class
