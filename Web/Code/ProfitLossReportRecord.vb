''' <summary>
''' Holds profit and loss report amounts as Decimals; it derives none of them from the others.
''' </summary>
Public Class ProfitLossReportRecord
    Public Property SalesAmount As Decimal
    Public Property SalesReturnAmount As Decimal
    Public Property NetSalesAmount As Decimal
    Public Property CostOfGoodsSold As Decimal
    Public Property GrossProfitAmount As Decimal
    Public Property ExpenseAmount As Decimal
    Public Property NetProfitAmount As Decimal
End Class
