''' <summary>
''' Carries one cash session for history views: its date, cash account, assigned and opening logins,
''' and amounts running from opening through sales, receipts, vouchers and deposits to closing.
''' </summary>
Public Class CashSessionHistoryRecord
    Public Property SessionId As Integer
    Public Property SerialId As Integer
    Public Property SessionDate As Date
    Public Property CashAccountName As String
    Public Property AssignedLoginId As Integer
    Public Property AssignedLoginName As String
    Public Property OpeningAmount As Decimal
    Public Property SalesAmount As Decimal
    Public Property ReceiptAmount As Decimal
    Public Property PaymentVoucherAmount As Decimal
    Public Property DepositAmount As Decimal
    Public Property ExpectedClosingAmount As Decimal
    ''' <summary>
    ''' Nullable, unlike the other amounts, so a session can carry no actual closing figure.
    ''' </summary>
    Public Property ActualClosingAmount As Decimal?
    Public Property DifferenceAmount As Decimal
    Public Property IsClosed As Boolean
    Public Property OpenedByLoginId As Integer
    Public Property OpenedByName As String
End Class
