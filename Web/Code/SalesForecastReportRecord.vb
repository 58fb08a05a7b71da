' Holds one month's forecast row: the month, its label, and forecast, historical trend and
' investment amounts.
Imports System

Public Class SalesForecastReportRecord
    Public Property ForecastMonth As Date
    Public Property MonthLabel As String
    Public Property ForecastSaleAmount As Decimal
    Public Property HistoricalTrendAmount As Decimal
    Public Property InvestmentForecastAmount As Decimal
End Class
