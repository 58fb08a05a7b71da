''' <summary>
''' Carries sales totals for a set of invoices and derives the average bill as net sales over
''' invoice count, rounded to two places away from zero, or 0 with no invoices; e.g. 1000.05 over 2
''' gives 500.03.
''' </summary>
Public Class SalesSummarySnapshotRecord
    Public Property InvoiceCount As Integer
    Public Property TotalSalesAmount As Decimal
    Public Property GrossSalesAmount As Decimal
    Public Property DiscountAmount As Decimal
    Public Property NetSalesAmount As Decimal
    Public Property TaxAmount As Decimal

    Public ReadOnly Property AverageBillAmount As Decimal
        Get
            If InvoiceCount <= 0 Then Return 0D

            Return Math.Round(NetSalesAmount / InvoiceCount, 2, MidpointRounding.AwayFromZero)
        End Get
    End Property
End Class
