''' <summary>
''' Carries one product's label-printing data: id, name, barcode, sale price, number of labels and
''' an SVG string.
''' </summary>
Public Class BarcodePrintItemRecord
    Public Property ProductId As Integer
    Public Property ProductName As String
    Public Property Barcode As String
    Public Property SalePrice As Decimal
    Public Property LabelCount As Integer
    Public Property BarcodeSvg As String
End Class
