''' <summary>
''' Carries one row of a transaction listing as plain properties with no logic or checks, pairing
''' invoice ids and amounts with display names and two URL strings.
''' </summary>
Public Class TransactionListRecord


#Region "Properties"

Public Property InvoiceId As Int32

Public Property SerialId As Int32

Public Property InvoiceType As Int32

Public Property InvoiceTypeName As String


Public Property InvoiceDate As Date


Public Property PartyName As String


Public Property ManualInvoiceNo As String


Public Property GrossAmount As Decimal

Public Property DiscountAmount As Decimal

Public Property TotalAmount As Decimal

Public Property PaymentAmount As Decimal

''' <summary>
''' Set on its own; nothing here ties it to TotalAmount or PaymentAmount.
''' </summary>
Public Property BalanceAmount As Decimal


Public Property LoginId As Int32

Public Property LoginName As String

Public Property OpenUrl As String

Public Property PrintUrl As String

#End Region

End Class
