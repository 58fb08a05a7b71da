''' <summary>
''' Holds one row per customer account: total investment, total sales, their ratio, and a status and
''' benchmark label.
''' </summary>
Public Class CustomerInvestmentDashboardRecord
    Public Property AccountId As Integer
    Public Property CustomerName As String
    Public Property TotalInvestment As Decimal
    Public Property TotalSales As Decimal
    Public Property SalesToInvestmentRatio As Decimal
    Public Property PerformanceStatus As String
    Public Property BenchmarkName As String
End Class
