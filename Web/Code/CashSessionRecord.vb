''' <summary>
''' Holds one cash session's figures and audit details as plain settable properties with no logic of
''' their own; amounts are Decimal, and the counted closing amount and the open, close and modify
''' times are nullable.
''' </summary>
Public Class CashSessionRecord

Public Property SessionId As Int32
Public Property SerialId As Int32
Public Property SessionDate As Date
Public Property CashAccountId As Int32
Public Property CashAccountName As String
Public Property AssignedLoginId As Int32
Public Property AssignedLoginName As String
Public Property OpeningAmount As Decimal
Public Property OpeningRemarks As String
Public Property SalesAmount As Decimal
Public Property ReceiptAmount As Decimal
Public Property PaymentVoucherAmount As Decimal
Public Property DepositAmount As Decimal
Public Property ExpectedClosingAmount As Decimal
''' <summary>
''' Nullable, so a session can carry no counted amount, while the other Decimal amounts default to
''' 0.
''' </summary>
Public Property ActualClosingAmount As Decimal?
Public Property DifferenceAmount As Decimal
Public Property ClosingRemarks As String
Public Property IsClosed As Boolean
Public Property OpenedByLoginId As Int32
Public Property OpenedByName As String
Public Property OpenedTime As DateTime?
''' <summary>
''' Plain Int32, so an unset closer reads as 0 rather than as missing.
''' </summary>
Public Property ClosedByLoginId As Int32
Public Property ClosedByName As String
Public Property ClosedTime As DateTime?
Public Property ModifiedByLoginId As Int32
Public Property ModifiedByName As String
Public Property ModifiedTime As DateTime?

End Class
