''' <summary>
''' Holds one payment voucher with no logic of its own: who was paid and from which account, the
''' amount, optional cheque details, and who created, modified or deleted it.
''' </summary>
Public Class PaymentVoucherRecord
    Public Property VoucherId As Integer
    Public Property SerialId As Integer
    Public Property VoucherDate As Date
    Public Property PaidToCategoryKey As String
    Public Property PaidToAccountId As Integer
    Public Property PaidToName As String
    Public Property PaidToMobileNo As String
    Public Property PaidFromCategoryKey As String
    Public Property PaidFromAccountId As Integer
    Public Property PaidFromName As String
    Public Property Amount As Decimal
    ''' <summary>
    ''' Nullable, so a voucher can have no cheque date. The cheque status is kept as a code and a
    ''' name, and nothing here keeps them in step.
    ''' </summary>
    Public Property ChequeDate As Date?
    Public Property InstrumentNo As String
    Public Property ChequeStatus As Integer
    Public Property ChequeStatusName As String
    Public Property ChequeStatusDate As Date?
    Public Property Remarks As String
    Public Property CreatedByLoginId As Integer
    Public Property CreatedByName As String
    Public Property CreatedOn As Date?
    Public Property ModifiedByLoginId As Integer
    Public Property ModifiedByName As String
    Public Property ModifiedOn As Date?
    ''' <summary>
    ''' Login ids are plain Integer and default to 0, while the matching timestamps are nullable.
    ''' </summary>
    Public Property DeletedByLoginId As Integer
    Public Property DeletedByName As String
    Public Property DeletedOn As Date?
    Public Property DeletedReason As String

End Class
