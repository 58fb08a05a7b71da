''' <summary>
''' Holds one account's investment-versus-sales figures measured against a benchmark: totals,
''' ratios, monthly target and actual averages, invoice count, optional first and last investment
''' dates and a status text. It has no logic of its own, so every value comes from the code that
''' fills it.
''' </summary>
Public Class CustomerInvestmentAnalysisRecord
    Public Property AccountId As Integer
    Public Property CustomerName As String
    Public Property BenchmarkId As Integer
    Public Property BenchmarkName As String
    Public Property ExpectedSalesMultiple As Decimal
    Public Property TotalInvestment As Decimal
    Public Property TotalSales As Decimal
    Public Property SalesToInvestmentRatio As Decimal
    Public Property NetReturnValue As Decimal
    Public Property MonthlyTargetSalesAmount As Decimal
    Public Property AverageMonthlySalesAfterInvestment As Decimal
    Public Property TargetVsActualSalesPercentage As Decimal
    Public Property InvoiceCount As Integer
    Public Property FirstInvestmentDate As Date?
    Public Property LastInvestmentDate As Date?
    Public Property PerformanceStatus As String
End Class
