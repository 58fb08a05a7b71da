' Carries one return invoice together with its source invoice: the return's ids, date and amount,
' the source invoice's ids and amount, the customer account and name, the points earned and
' redeemed on the source with its redemption amount, and a deleted flag.
Option Strict On
Option Explicit On


Public Class LoyaltyReturnProcessRecord
    Public Property ReturnInvoiceId As Integer
    Public Property ReturnSerialId As Integer
    Public Property ReturnDate As Date
    Public Property ReturnAmount As Decimal
    Public Property SourceInvoiceId As Integer
    Public Property SourceInvoiceSerialId As Integer
    Public Property SourceInvoiceAmount As Decimal
    Public Property AccountId As Integer
    Public Property CustomerName As String
    Public Property SourceEarnedPoints As Decimal
    Public Property SourceRedeemedPoints As Decimal
    Public Property SourceRedemptionAmount As Decimal
    Public Property Deleted As Boolean
End Class
