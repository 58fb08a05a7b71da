' Holds one row of a loyalty points ledger for a customer account. It records the point change,
' its monetary value and the balance after the entry, along with links to the source sales or
' return invoice and the login that recorded it.
Imports System

Public Class LoyaltyLedgerRecord

    Public Property LedgerId As Integer
    Public Property EntryDate As DateTime
    Public Property AccountId As Integer
    Public Property CustomerName As String
    Public Property TransactionType As String
    Public Property PointsDelta As Decimal
    Public Property MonetaryValue As Decimal
    Public Property BalanceAfter As Decimal
    Public Property SourceInvoiceId As Integer
    Public Property SourceInvoiceSerialId As Integer
    Public Property SourceReturnInvoiceId As Integer
    Public Property SourceReturnSerialId As Integer
    Public Property Remarks As String
    ''' <summary>
    ''' ExpiryDate is nullable, so an entry can have no expiry, and IsExpired is held as a separate
    ''' flag rather than derived from the date.
    ''' </summary>
    Public Property ExpiryDate As DateTime?
    Public Property IsExpired As Boolean
    Public Property LoginId As Integer
    Public Property LoginName As String
    Public Property EntryTime As DateTime

End Class
