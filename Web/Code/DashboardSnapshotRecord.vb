''' <summary>
''' Plain record of dashboard totals: decimal amounts including net sales, and integer counts for
''' sales, returns and purchases.
''' </summary>
Public Class DashboardSnapshotRecord
    Public Property TotalSales As Decimal
    Public Property TotalReturns As Decimal
    Public Property TotalPurchases As Decimal
    Public Property NetSales As Decimal
    Public Property SalesCount As Integer
    Public Property ReturnCount As Integer
    Public Property PurchaseCount As Integer
End Class
