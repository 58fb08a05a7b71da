''' <summary>
''' Document type numbers as the tables store them: Invoice01.InvoiceType and Vouchers.VoucherType.
''' </summary>
Public NotInheritable Class Enums
    Private Sub New()
    End Sub

    Public Enum InvoiceType
        SalesInvoice = 4
        SalesReturn = 5
    End Enum

    Public Enum VoucherType
        PaymentVoucher = 1
        CustomerPaymentReceipt = 2
    End Enum
End Class
