''' <summary>
''' Plain data holder for one inventory transfer between two branches: header, audit fields and its
''' line records.
''' </summary>
Public Class InventoryTransferRecord
    Public Property TransferId As Integer
    Public Property SerialId As Integer
    Public Property TransferDate As Date
    Public Property FromBranchId As Integer
    Public Property FromBranchName As String
    Public Property ToBranchId As Integer
    Public Property ToBranchName As String
    Public Property Remarks As String
    Public Property TotalAmount As Decimal
    Public Property LoginId As Integer
    Public Property LoginName As String
    ''' <summary>
    ''' Nullable; unset times stay Nothing rather than a default date.
    ''' </summary>
    Public Property EntryTime As Date?
    Public Property ModifiedByLoginId As Integer
    Public Property ModifiedByName As String
    Public Property ModifiedTime As Date?
    Public Property DeletedReason As String
    ''' <summary>
    ''' Initialised to an empty list, so a new record's Lines is not Nothing until reassigned.
    ''' </summary>
    Public Property Lines As New List(Of InventoryTransferLineRecord)()
End Class
