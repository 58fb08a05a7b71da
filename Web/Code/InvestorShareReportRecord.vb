''' <summary>
''' One investor's share report row: name, investment, share percent, profit amounts.
''' </summary>
Public Class InvestorShareReportRecord
    Public Property InvestorName As String
    Public Property InvestmentAmount As Decimal
    Public Property SharePercent As Decimal
    Public Property NetProfitAmount As Decimal
    Public Property ShareAmount As Decimal
End Class
