''' <summary>
''' One dated, labelled dashboard trend point with sales and return amounts.
''' </summary>
Public Class DashboardTrendRecord
    Public Property TrendDate As Date
    Public Property Label As String
    Public Property SalesAmount As Decimal
    Public Property ReturnAmount As Decimal
End Class
