Imports System
Imports System.Collections.Generic

''' <summary>
''' Inventory transfer header.
''' </summary>
Public Class InventoryTransferRecord
    ''' <summary>
    ''' Holds one transfer document. Lines stays empty unless the record is loaded by
    ''' GetTransferById.
    ''' </summary>
    Public Property TransferId As Integer
    Public Property SerialId As Integer
    Public Property TransferDate As DateTime
    Public Property FromBranchId As Integer
    Public Property FromBranchName As String
    Public Property ToBranchId As Integer
    Public Property ToBranchName As String
    Public Property Remarks As String
    Public Property TotalAmount As Decimal
    Public Property LoginId As Integer
    Public Property LoginName As String
    ''' <summary>
    ''' Nothing when the stored value is NULL. ModifiedTime follows the same rule, and
    ''' ModifiedByLoginId is zero instead.
    ''' </summary>
    Public Property EntryTime As DateTime?
    Public Property ModifiedByLoginId As Integer
    Public Property ModifiedByName As String
    Public Property ModifiedTime As DateTime?
    Public Property DeletedReason As String
    Public Property Lines As List(Of InventoryTransferLineRecord)

    ''' <summary>
    ''' Strings start empty and Lines starts as an empty list, so readers need no null checks.
    ''' </summary>
    Public Sub New()
        Me.FromBranchName = String.Empty
        Me.ToBranchName = String.Empty
        Me.Remarks = String.Empty
        Me.LoginName = String.Empty
        Me.ModifiedByName = String.Empty
        Me.DeletedReason = String.Empty
        Me.Lines = New List(Of InventoryTransferLineRecord)()
    End Sub
End Class

''' <summary>
''' Inventory transfer line.
''' </summary>
Public Class InventoryTransferLineRecord
    Public Property ProductId As Integer
    Public Property ProductName As String
    Public Property Barcode As String
    Public Property BatchNo As String
    ''' <summary>
    ''' Nothing when there is no date or the stored date falls in 1900 or earlier.
    ''' </summary>
    Public Property ExpiryDate As DateTime?
    Public Property Qty As Decimal
    Public Property Rate As Decimal
    ''' <summary>
    ''' Always Qty times Rate, rounded to 2 places (midpoints to even); a value set, such as the one
    ''' read back from the database or a draft, is not kept.
    ''' </summary>
    Public Property Amount As Decimal
        Get
            Return Math.Round(Qty * Rate, 2)
        End Get
        Set(value As Decimal)
        End Set
    End Property
    ''' <summary>
    ''' Filled when lines are loaded. Saving never writes it.
    ''' </summary>
    Public Property QtyOnHand As Decimal
    ''' <summary>
    ''' Set from the product when the line is added; the entry grid labels the line by it.
    ''' </summary>
    Public Property IsServiceItem As Boolean

    Public Sub New()
        Me.ProductName = String.Empty
        Me.Barcode = String.Empty
        Me.BatchNo = String.Empty
    End Sub
End Class
