' Flat row for an inventory report. It holds one product's identity and grouping, its quantity per
' movement type, on-hand quantity, prices, stock value and reorder details.
Imports System

Public Class InventoryReportRecord

    Public Property ProductId As Integer
    Public Property ProductName As String
    Public Property ProductCode As String
    Public Property Barcode As String
    Public Property UnitOfMeasure As String
    Public Property GroupName As String
    Public Property CompanyName As String
    Public Property PurchaseQty As Decimal
    Public Property SalesQty As Decimal
    Public Property BonusQty As Decimal
    Public Property ReturnQty As Decimal
    Public Property PurchaseReturnQty As Decimal
    Public Property DamageQty As Decimal
    Public Property TransferInQty As Decimal
    Public Property TransferOutQty As Decimal
    ''' <summary>
    ''' OnHandQty and StockValue are stored as given; nothing here derives them from the movement
    ''' quantities or prices.
    ''' </summary>
    Public Property OnHandQty As Decimal
    Public Property PurchasePrice As Decimal
    Public Property SalePrice As Decimal
    Public Property StockValue As Decimal
    Public Property MinimumStockLimit As Decimal
    Public Property ReorderStatus As String

End Class
