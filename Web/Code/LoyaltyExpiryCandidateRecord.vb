''' <summary>
''' Plain data holder for one loyalty ledger entry, with its source invoices, expiry date, point
''' change and points already applied as expired.
''' </summary>
Public Class LoyaltyExpiryCandidateRecord
    Public Property LedgerId As Integer
    Public Property AccountId As Integer
    Public Property SourceInvoiceId As Integer
    Public Property SourceReturnInvoiceId As Integer
    Public Property EntryDate As DateTime
    Public Property ExpiryDate As DateTime
    Public Property PointsDelta As Decimal
    Public Property ExpiredAppliedPoints As Decimal
End Class
