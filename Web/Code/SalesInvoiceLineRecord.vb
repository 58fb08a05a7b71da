' Represents one sales invoice line and derives its money and stock figures from the stored
' fields. InvoiceQty picks the billed quantity, and gross, discount, net amount, tax, market value
' and saving all build on it, each rounded to two decimals. Cost instead uses the stock quantity
' including bonus units.
Imports System

Public Class SalesInvoiceLineRecord
    Public Property ProductId As Integer
    Public Property ProductName As String
    Public Property Barcode As String
    Public Property BatchNo As String
    Public Property ExpiryDate As Date?
    Public Property Qty As Decimal
    Public Property Rate As Decimal
    Public Property TaxPercent As Decimal
    Public Property DefaultDiscountPercent As Decimal
    Public Property DiscountPercent As Decimal
    Public Property DiscountPerUnit As Decimal
    Public Property MarketSalePrice As Decimal
    Public Property PurchasePrice As Decimal
    Public Property QtyOnHand As Decimal
    Public Property ReturnableQty As Decimal
    Public Property DisplayQty As Decimal
    Public Property BonusQty As Decimal
    Public Property BonusDisplayQty As Decimal
    Public Property BaseUnitOfMeasure As String
    Public Property BaseSalePrice As Decimal
    Public Property SaleUnitName As String
    Public Property SaleUnitFactor As Decimal
    Public Property TrackInventory As Boolean
    Public Property IsServiceItem As Boolean
    Public Property AlternateSaleUnit As String
    Public Property AlternateSaleQty As Decimal
    Public Property AlternateSalePrice As Decimal
    Public ReadOnly Property InvoiceQty As Decimal
        Get
            ' DisplayQty takes precedence when it is positive; otherwise Qty is billed, e.g.
            ' DisplayQty 0 and Qty 3 bills 3.
            Return If(DisplayQty > 0D, DisplayQty, Qty)
        End Get
    End Property

    Public ReadOnly Property GrossAmount As Decimal
        Get
            Return Math.Round(InvoiceQty * Rate, 2)
        End Get
    End Property

    Public ReadOnly Property TotalStockQty As Decimal
        Get
            ' Bonus units count toward the stock quantity even though they are not billed.
            Return Qty + BonusQty
        End Get
    End Property

    Public ReadOnly Property TotalDiscount As Decimal
        Get
            Return Math.Round(InvoiceQty * DiscountPerUnit, 2)
        End Get
    End Property

    Public ReadOnly Property Amount As Decimal
        Get
            ' The per-unit discount is applied before multiplying: InvoiceQty 3, Rate 10.00 and
            ' DiscountPerUnit 1.50 give 3 × 8.50 = 25.50.
            Return Math.Round(InvoiceQty * (Rate - DiscountPerUnit), 2)
        End Get
    End Property

    Public ReadOnly Property TaxAmount As Decimal
        Get
            ' Tax is charged on the already rounded net Amount, and a negative TaxPercent counts
            ' as zero; e.g. Amount 25.50 at 5% gives 1.275, which Math.Round's default to-even
            ' rounding makes 1.28.
            Return Math.Round(Amount * (Math.Max(TaxPercent, 0D) / 100D), 2)
        End Get
    End Property

    Public ReadOnly Property MarketSaleValue As Decimal
        Get
            Return Math.Round(InvoiceQty * MarketSalePrice, 2)
        End Get
    End Property

    Public ReadOnly Property CustomerSaving As Decimal
        Get
            ' The saving compares market value with the net amount and goes negative when the line
            ' is sold above MarketSalePrice.
            Return Math.Round(MarketSaleValue - Amount, 2)
        End Get
    End Property

    Public ReadOnly Property Cost As Decimal
        Get
            ' Cost uses TotalStockQty, not InvoiceQty, so bonus units carry purchase cost:
            ' PurchasePrice 4, Qty 3 and BonusQty 1 give 16.
            Return Math.Round(PurchasePrice * TotalStockQty, 2)
        End Get
    End Property
End Class
