''' <summary>
''' Plain data holder for one hour's sales bucket, with transaction count, total and average bill.
''' </summary>
Public Class HourlySalesReportRecord
    Public Property HourLabel As String
    Public Property HourNumber As Integer
    Public Property TransactionCount As Integer
    Public Property SalesAmount As Decimal
    Public Property AverageBillAmount As Decimal
End Class
