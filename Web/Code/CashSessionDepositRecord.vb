' Carries one cash-session deposit as plain settable properties, with no logic or checks.
Imports Microsoft.VisualBasic

Public Class CashSessionDepositRecord
	Public Property DepositId As Integer
	Public Property SessionId As Integer
	Public Property SerialId As Integer
	Public Property DepositDate As Date
	Public Property DepositToCategoryKey As String
	Public Property DepositToAccountId As Integer
	Public Property DepositToAccountName As String
	Public Property Amount As Decimal
	Public Property Remarks As String
	Public Property CreatedByLoginId As Integer
	Public Property CreatedByName As String
	''' <summary>
	''' Can stay empty, unlike the Integer, Date and Decimal properties, which default to zero or
	''' the minimum date.
	''' </summary>
	Public Property EntryTime As Nullable(Of DateTime)
End Class
