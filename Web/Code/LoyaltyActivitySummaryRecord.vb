''' <summary>
''' Plain data holder for aggregate loyalty-point totals; point counts are Decimal, so fractional
''' points are representable.
''' </summary>
Public Class LoyaltyActivitySummaryRecord
    Public Property TotalCustomersWithPoints As Integer
    Public Property TotalPointsEarned As Decimal
    Public Property TotalPointsRedeemed As Decimal
    Public Property TotalPointsExpired As Decimal
    Public Property OutstandingLiabilityAmount As Decimal
End Class
