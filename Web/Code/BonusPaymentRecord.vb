' Holds one bonus payment as plain properties: the salesperson and period it covers, the voucher
' it was paid through, amount and date, creator and remarks; CreatedOn is the only nullable date.
Imports System

Public Class BonusPaymentRecord
    Public Property PaymentId As Integer
    Public Property CalculationId As Integer
    Public Property SalesPersonId As Integer
    Public Property SalesPersonName As String
    Public Property PeriodType As String
    Public Property PeriodStart As DateTime
    Public Property PeriodEnd As DateTime
    Public Property VoucherId As Integer
    Public Property VoucherSerialId As Integer
    Public Property PaidAmount As Decimal
    Public Property PaymentDate As DateTime
    Public Property CreatedByLoginId As Integer
    Public Property CreatedByName As String
    Public Property CreatedOn As DateTime?
    Public Property Remarks As String
End Class
