''' <summary>
''' Holds a document's own ids alongside the id and serial of a source invoice, the customer
''' account, and a login id, name and nullable timestamp each for creation, modification and
''' deletion, plus a deletion reason. Lines is not initialized, so it stays Nothing until assigned.
''' </summary>
Public Class SalesReturnInvoiceRecord
    Public Property InvoiceId As Integer
    Public Property SerialId As Integer
    Public Property SourceInvoiceId As Integer
    Public Property SourceInvoiceSerialId As Integer
    Public Property AccountId As Integer
    Public Property CustomerName As String
    Public Property ManualInvoiceNo As String
    Public Property Remarks As String
    Public Property EntryDate As DateTime
    Public Property CreatedByLoginId As Integer
    Public Property CreatedByName As String
    Public Property CreatedOn As DateTime?
    Public Property ModifiedByLoginId As Integer
    Public Property ModifiedByName As String
    Public Property ModifiedOn As DateTime?
    Public Property DeletedByLoginId As Integer
    Public Property DeletedByName As String
    Public Property DeletedOn As DateTime?
    Public Property DeletedReason As String
    Public Property Lines As List(Of SalesInvoiceLineRecord)
End Class
