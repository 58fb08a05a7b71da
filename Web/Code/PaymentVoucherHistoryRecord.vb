' Carries one payment voucher row for history display: the payee and the paying source, each as a
' category plus a name, with the amount, remarks and the creating login.
Imports System

Public Class PaymentVoucherHistoryRecord
    Public Property VoucherId As Integer
    Public Property SerialId As Integer
    Public Property VoucherDate As Date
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
