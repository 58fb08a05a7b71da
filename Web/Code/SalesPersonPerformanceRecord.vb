''' <summary>
''' Plain data holder for one sales person's invoice count, sales, discount, average bill and rank.
''' </summary>
Public Class SalesPersonPerformanceRecord
    Public Property SalesPersonId As Integer
    Public Property SalesPersonName As String
    Public Property InvoiceCount As Integer
    Public Property SalesAmount As Decimal
    Public Property DiscountAmount As Decimal
    Public Property AverageBillAmount As Decimal
    Public Property RankNo As Integer
End Class
