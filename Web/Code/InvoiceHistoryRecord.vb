''' <summary>
''' Plain data holder summarising one invoice: customer, totals, entering login and any deletion
''' reason.
''' </summary>
Public Class InvoiceHistoryRecord
    Public Property InvoiceId As Integer
    Public Property SerialId As Integer
    Public Property InvoiceDate As Date
    Public Property CustomerName As String
    Public Property MobileNo As String
    Public Property ManualInvoiceNo As String
    Public Property Total As Decimal
    ''' <summary>
    ''' Stored independently of Total; nothing here relates the two.
    ''' </summary>
    Public Property CashReceived As Decimal
    Public Property LoginId As Integer
    Public Property LoginName As String
    Public Property DeletedReason As String
End Class
