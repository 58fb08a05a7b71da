''' <summary>
''' Holds one day's purchase, sales, return and expense totals, and derives net sales and a net
''' business figure from them.
''' </summary>
Public Class DailySummaryReportRecord
    Public Property SummaryDate As Date
    Public Property PurchaseAmount As Decimal
    Public Property SalesAmount As Decimal
    Public Property SalesReturnAmount As Decimal
    Public Property ExpenseAmount As Decimal

    Public ReadOnly Property NetSalesAmount As Decimal
        Get
            Return SalesAmount - SalesReturnAmount
        End Get
    End Property

    Public ReadOnly Property NetBusinessAmount As Decimal
        Get
            ' For example, sales 1000, returns 100, purchases 500 and expenses 150 give 900 - 500
            ' - 150 = 250, and the result can go negative.
            Return NetSalesAmount - PurchaseAmount - ExpenseAmount
        End Get
    End Property

End Class
