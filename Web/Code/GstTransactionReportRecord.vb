''' <summary>
''' Plain data holder for one invoice row of a GST transaction report, carrying identifiers,
''' customer and document references, tax figures, total and recording login.
''' </summary>
Public Class GstTransactionReportRecord
    Public Property InvoiceId As Integer
    Public Property SerialId As Integer
    Public Property InvoiceDate As DateTime
    Public Property CustomerName As String
    Public Property ManualInvoiceNo As String
    Public Property SourceDocumentNo As String
    Public Property GstPercent As Decimal
    Public Property GstAmount As Decimal
    Public Property TotalAmount As Decimal
    Public Property LoginName As String
End Class
