''' <summary>
''' Plain data holder for one product's quantity sold, revenue and profit; quantity is Decimal,
''' allowing fractional amounts.
''' </summary>
Public Class TopSellingProductReportRecord
    Public Property ProductId As Integer
    Public Property ProductName As String
    Public Property Barcode As String
    Public Property GroupName As String
    Public Property QuantitySold As Decimal
    Public Property RevenueAmount As Decimal
    Public Property ProfitAmount As Decimal
End Class
