' Plain data classes that carry loyalty-program values between other code: rule settings, tier
' thresholds, ledger entries, expiry candidates, per-account balances, an overall summary, and
' invoice and return rows. None of them holds logic, so every property keeps its .NET default (0,
' False or Nothing) until a caller sets it.
Imports System

''' <summary>
''' All amounts and point counts are Decimal, so fractional points and currency values keep exact
''' base-10 digits instead of binary floating-point approximations.
''' </summary>
Public Class LoyaltyRuleRecord
    Public Property RuleId As Integer
    Public Property RuleName As String
    Public Property IsActive As Boolean
    Public Property PointsPerAmount As Decimal
    Public Property AmountPerPointStep As Decimal
    Public Property FixedPointsPerInvoice As Decimal
    Public Property MinimumInvoiceAmount As Decimal
    Public Property PointsExpiryDays As Integer
    Public Property RedemptionValuePerPoint As Decimal
    Public Property MinimumRedemptionPoints As Decimal
    Public Property MaximumRedemptionAmountPerInvoice As Decimal
    Public Property EnableTierBenefits As Boolean
    Public Property SpecialBonusPoints As Decimal
    Public Property SpecialBonusProductId As Integer
    Public Property SpecialBonusCategory As String
    ''' <summary>
    ''' Both special-bonus dates are nullable, so an unset date stays Nothing and can be told apart
    ''' from any real date; readers must check HasValue before using Value.
    ''' </summary>
    Public Property SpecialBonusStartDate As Date?
    Public Property SpecialBonusEndDate As Date?
End Class

Public Class LoyaltyTierRecord
    Public Property TierId As Integer
    Public Property TierName As String
    Public Property MinLifetimeSales As Decimal
    Public Property MinPointsBalance As Decimal
    Public Property EarnMultiplier As Decimal
    Public Property RedemptionMultiplier As Decimal
    Public Property IsActive As Boolean
End Class

''' <summary>
''' PointsDelta is a Decimal that can hold negative values, and BalanceAfter is stored beside it
''' rather than computed here, so keeping the two consistent is left to whoever fills the record.
''' </summary>
Public Class LoyaltyLedgerRecord
    Public Property LedgerId As Integer
    Public Property EntryDate As Date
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
    ''' ExpiryDate is nullable here but not in LoyaltyExpiryCandidateRecord, so copying a ledger row
    ''' into a candidate needs an explicit date when this is Nothing; EntryDate and EntryTime are
    ''' plain Date and read as Date.MinValue if never set.
    ''' </summary>
    Public Property ExpiryDate As Date?
    Public Property IsExpired As Boolean
    Public Property LoginId As Integer
    Public Property LoginName As String
    Public Property EntryTime As Date
End Class

''' <summary>
''' Candidate rows keep PointsDelta and ExpiredAppliedPoints as separate Decimals, both zero until
''' assigned, so one value is never derived from the other inside this class.
''' </summary>
Public Class LoyaltyExpiryCandidateRecord
    Public Property LedgerId As Integer
    Public Property AccountId As Integer
    Public Property SourceInvoiceId As Integer
    Public Property SourceReturnInvoiceId As Integer
    Public Property EntryDate As Date
    Public Property ExpiryDate As Date
    Public Property PointsDelta As Decimal
    Public Property ExpiredAppliedPoints As Decimal
End Class

Public Class LoyaltyBalanceRecord
    Public Property AccountId As Integer
    Public Property CustomerName As String
    Public Property TierName As String
    Public Property EarnedPoints As Decimal
    Public Property RedeemedPoints As Decimal
    Public Property ExpiredPoints As Decimal
    Public Property AdjustedPoints As Decimal
    Public Property AvailablePoints As Decimal
    Public Property LifetimeSales As Decimal
    ''' <summary>
    ''' LastActivityDate is nullable, so an account with no recorded activity can carry Nothing
    ''' instead of Date.MinValue.
    ''' </summary>
    Public Property LastActivityDate As Date?
End Class

Public Class LoyaltyActivitySummaryRecord
    Public Property TotalCustomersWithPoints As Integer
    Public Property TotalPointsEarned As Decimal
    Public Property TotalPointsRedeemed As Decimal
    Public Property TotalPointsExpired As Decimal
    Public Property OutstandingLiabilityAmount As Decimal
End Class

''' <summary>
''' Deleted defaults to False, so a record built without setting it reads as not deleted.
''' </summary>
Public Class LoyaltyInvoiceProcessRecord
    Public Property InvoiceId As Integer
    Public Property SerialId As Integer
    Public Property InvoiceDate As Date
    Public Property AccountId As Integer
    Public Property CustomerName As String
    Public Property NetAmount As Decimal
    Public Property LoyaltyPointsEarned As Decimal
    Public Property LoyaltyPointsRedeemed As Decimal
    Public Property LoyaltyRedemptionAmount As Decimal
    Public Property Deleted As Boolean
End Class

''' <summary>
''' As with the invoice record, Deleted defaults to False and the source invoice's points and
''' amounts are plain copies with no link back to that invoice's own record.
''' </summary>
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
