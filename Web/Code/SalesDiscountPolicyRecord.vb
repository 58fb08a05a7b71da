''' <summary>
''' Holds a minimum margin percentage and the starting number for automatic barcodes.
''' </summary>
Public Class SalesDiscountPolicyRecord
    Public Property MinimumMarginPercent As Decimal
    Public Property AutoBarcodeStartingNumber As Long
End Class
