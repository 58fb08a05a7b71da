''' <summary>
''' Plain row for a slow-moving stock report, carrying product identity, stock and sales quantities,
''' prices, values and a status string.
''' </summary>
Public Class SlowMovingStockReportRecord
    Public Property ProductId As Integer
    Public Property ProductName As String
    Public Property Barcode As String
    Public Property UnitOfMeasure As String
    Public Property GroupName As String
    Public Property OnHandQty As Decimal
    Public Property SoldQty As Decimal
    Public Property PurchaseQty As Decimal
    ''' <summary>
    ''' Nullable so a product can carry no last sale date, unlike DaysSinceLastSale, which is a
    ''' plain Integer and always holds a number.
    ''' </summary>
    Public Property LastSoldDate As Date?
    Public Property DaysSinceLastSale As Integer
    Public Property StockValue As Decimal
    Public Property StockStatus As String
    Public Property ProductCode As String
    Public Property CompanyName As String
    Public Property TotalSoldQty As Decimal
    Public Property RecentSoldQty As Decimal
    Public Property TotalSalesAmount As Decimal
    Public Property PurchasePrice As Decimal
    Public Property SalePrice As Decimal
End Class
