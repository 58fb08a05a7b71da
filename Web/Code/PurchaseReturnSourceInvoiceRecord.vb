''' <summary>
''' Holds one invoice's header details, the supplier's name and mobile number, and its lines typed
''' as sales invoice line records.
''' </summary>
Public Class PurchaseReturnSourceInvoiceRecord
    Public Property InvoiceId As Integer
    Public Property SerialId As Integer
    Public Property InvoiceDate As Date
    Public Property ManualInvoiceNo As String
    Public Property AccountId As Integer
    Public Property SupplierName As String
    Public Property MobileNo As String
    Public Property Lines As List(Of SalesInvoiceLineRecord)
End Class
