''' <summary>
''' Holds one product's stock quantities for a report, from opening stock through movements to
''' closing stock. Nothing here computes closing stock from the other quantities; each value is
''' stored as given.
''' </summary>
Public Class InventoryMovementReportRecord


    Public Property ProductId As Integer
    Public Property ProductName As String
    Public Property Barcode As String
    Public Property UnitOfMeasure As String
    Public Property GroupName As String
    Public Property OpeningStockQty As Decimal
    Public Property StockInQty As Decimal
    Public Property StockOutQty As Decimal

    Public Property SoldQty As Decimal
    Public Property BonusQty As Decimal
    Public Property AdjustedQty As Decimal
    Public Property ClosingStockQty As Decimal


End Class
