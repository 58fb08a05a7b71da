''' <summary>
''' Carries one customer account's loyalty summary: tier, available points, earned, redeemed,
''' expired and adjusted totals, lifetime sales, and an optional last activity date.
''' </summary>
Public Class LoyaltyBalanceRecord
    Public Property AccountId As Integer
    Public Property CustomerName As String
    Public Property TierName As String
    Public Property AvailablePoints As Decimal
    Public Property EarnedPoints As Decimal
    Public Property RedeemedPoints As Decimal
    Public Property ExpiredPoints As Decimal
    Public Property AdjustedPoints As Decimal
    Public Property LifetimeSales As Decimal
    Public Property LastActivityDate As Date?
End Class
