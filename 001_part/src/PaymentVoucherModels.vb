''' <summary>
''' Plain data carriers for payment vouchers. PaymentVoucherRecord holds one voucher in full and is
''' used both for saves and for single-voucher reads: the payee is the debit side, the payment
''' source is the credit side, and it also carries cheque details and the created, modified and
''' deleted audit fields. PaymentVoucherHistoryRecord is a lighter row for listings, carrying
''' resolved category and party names in place of account ids.
''' </summary>
Public Class PaymentVoucherRecord
    Public Property VoucherId As Integer
    Public Property SerialId As Integer
    Public Property VoucherDate As DateTime
    Public Property PaidToCategoryKey As String
    Public Property PaidToAccountId As Integer
    Public Property PaidToName As String
    Public Property PaidToMobileNo As String
    Public Property PaidFromCategoryKey As String
    Public Property PaidFromAccountId As Integer
    Public Property PaidFromName As String
    Public Property Amount As Decimal
    Public Property ChequeDate As DateTime?
    Public Property InstrumentNo As String
    Public Property ChequeStatus As Integer
    Public Property ChequeStatusDate As DateTime?
    Public Property Remarks As String
    Public Property CreatedByLoginId As Integer
    Public Property CreatedByName As String
    Public Property CreatedOn As DateTime?
    Public Property ModifiedByLoginId As Integer
    Public Property ModifiedByName As String
    Public Property ModifiedOn As DateTime?
    Public Property DeletedByLoginId As Integer
    Public Property DeletedByName As String
    Public Property DeletedOn As DateTime?
    Public Property DeletedReason As String
End Class

''' <summary>
''' The category fields here hold resolved labels rather than stored keys, and LoginId with
''' CreatedBy identify the login that created the voucher.
''' </summary>
Public Class PaymentVoucherHistoryRecord
    Public Property VoucherId As Integer
    Public Property SerialId As Integer
    Public Property VoucherDate As DateTime
    Public Property PaidToCategory As String
    Public Property PaidToName As String
    Public Property PaidToMobileNo As String
    Public Property PaidFromCategory As String
    Public Property PaidFromName As String
    Public Property Amount As Decimal
    Public Property Remarks As String
    Public Property LoginId As Integer
    Public Property CreatedBy As String
End Class
