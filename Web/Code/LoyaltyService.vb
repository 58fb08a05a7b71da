' Manages a customer loyalty scheme: rule and tier setup, redemption quotes and earned points for
' sales, ledger posting for invoices and returns, manual adjustments and point expiry. Storage
' goes through LoyaltyRepository and audit entries through AuditTrailService. Most read paths call
' RunExpiryProcessing first, so lapsed buckets are posted as Expire entries before balances,
' ledgers or summaries are read. GetRedemptionQuote and CalculateEarnedPoints only work figures
' out. ProcessInvoice and ProcessReturn turn a stored invoice or return into ledger entries, and
' they check for existing entries so that repeat calls do not post twice.
Imports System.Globalization

Public Class LoyaltyService
    Private ReadOnly _repository As New LoyaltyRepository()
    Private ReadOnly _auditService As New AuditTrailService()

    ''' <summary>
    ''' Expiry runs before the rule is returned, so every caller that loads the rule here, including
    ''' the quote, earning and posting methods, also triggers an expiry pass.
    ''' </summary>
    Public Function GetRule(currentUser As UserIdentity) As LoyaltyRuleRecord
        RunExpiryProcessing(currentUser)
        Return _repository.GetRule(currentUser)
    End Function

    ''' <summary>
    ''' The first failed check returns False with a message and saves nothing. On success it saves
    ''' the rule, then the tiers, then logs an audit entry with the saved rule id and clears the
    ''' message. A zero AmountPerPointStep is rejected, since earning divides payable amounts by it.
    ''' </summary>
    Public Function SaveRule(currentUser As UserIdentity, rule As LoyaltyRuleRecord, tiers As List(Of LoyaltyTierRecord), ByRef validationMessage As String) As Boolean
        If rule Is Nothing Then
            validationMessage = "Loyalty rule is required."
            Return False
        End If

        If rule.PointsPerAmount < 0D OrElse rule.AmountPerPointStep <= 0D Then
            validationMessage = "Points earning values must be valid."
            Return False
        End If

        If rule.RedemptionValuePerPoint < 0D OrElse rule.MinimumRedemptionPoints < 0D Then
            validationMessage = "Redemption values must be valid."
            Return False
        End If

        Dim savedId As Integer = _repository.SaveRule(currentUser, rule)
        ' A Nothing tier list is passed on as an empty list.
        _repository.SaveTiers(currentUser, If(tiers, New List(Of LoyaltyTierRecord)()))
        _auditService.Log(currentUser, "Save", "Loyalty", "Rule Setup", savedId.ToString(CultureInfo.InvariantCulture), "Loyalty rule saved.", "Loyalty rule configuration updated.")
        validationMessage = Nothing
        Return True
    End Function

    Public Function GetTiers(currentUser As UserIdentity) As List(Of LoyaltyTierRecord)
        Return _repository.GetTiers(currentUser)
    End Function

    Public Function GetCustomerBalance(currentUser As UserIdentity, accountId As Integer) As LoyaltyBalanceRecord
        RunExpiryProcessing(currentUser)
        Return _repository.GetCustomerBalance(currentUser, accountId)
    End Function

    Public Function GetBalances(currentUser As UserIdentity, keyword As String) As List(Of LoyaltyBalanceRecord)
        RunExpiryProcessing(currentUser)
        Return _repository.GetBalances(currentUser, keyword)
    End Function

    Public Function GetLedger(currentUser As UserIdentity, fromDate As Date?, toDate As Date?, accountId As Integer?, keyword As String) As List(Of LoyaltyLedgerRecord)
        RunExpiryProcessing(currentUser)
        Return _repository.GetLedger(currentUser, fromDate, toDate, accountId, keyword)
    End Function

    Public Function GetCustomers(currentUser As UserIdentity, keyword As String) As List(Of CustomerRecord)
        Return _repository.GetCustomerOptions(currentUser, keyword)
    End Function

    Public Function GetActivitySummary(currentUser As UserIdentity, fromDate As Date?, toDate As Date?) As LoyaltyActivitySummaryRecord
        RunExpiryProcessing(currentUser)
        Return _repository.GetActivitySummary(currentUser, fromDate, toDate)
    End Function

    ''' <summary>
    ''' Limits are always filled in, but ApprovedPoints and RedemptionAmount keep their defaults on
    ''' every early return. Example: with 0.5 per point, a 20 cap per invoice, 100 requested, 80
    ''' available and an invoice of 30, the 80 points are worth 40. The cap cuts this to 20, which
    ''' is 40 points, and the invoice total leaves it unchanged, so 40 points for 20 are approved.
    ''' </summary>
    Public Function GetRedemptionQuote(currentUser As UserIdentity, accountId As Integer, invoiceTotal As Decimal, requestedPoints As Decimal) As LoyaltyRedemptionQuoteRecord
        Dim rule As LoyaltyRuleRecord = GetRule(currentUser)
        ' Without a customer an empty balance is used, so the quote fields can still be filled
        ' before the accountId check rejects it.
        Dim balance As LoyaltyBalanceRecord = If(accountId > 0, GetCustomerBalance(currentUser, accountId), New LoyaltyBalanceRecord())
        Dim quote As New LoyaltyRedemptionQuoteRecord()
        quote.RequestedPoints = Math.Max(requestedPoints, 0D)
        quote.AvailablePoints = balance.AvailablePoints
        quote.MinimumRedemptionPoints = rule.MinimumRedemptionPoints
        quote.MaximumAmountPerInvoice = rule.MaximumRedemptionAmountPerInvoice

        If accountId <= 0 Then
            quote.ValidationMessage = "Select a customer before redeeming loyalty points."
            Return quote
        End If

        If Not rule.IsActive Then
            quote.ValidationMessage = "Loyalty redemption is not active for this branch."
            Return quote
        End If

        ' A zero or negative request returns without a message, so an unset request is not treated
        ' as an error.
        If requestedPoints <= 0D Then
            Return quote
        End If

        If requestedPoints < rule.MinimumRedemptionPoints Then
            quote.ValidationMessage = "Minimum redemption points are " & rule.MinimumRedemptionPoints.ToString("0.##", CultureInfo.InvariantCulture) & "."
            Return quote
        End If

        ' Points are first limited by the balance and the amount is rounded to two decimals. Under
        ' a per-invoice cap, points are cut back to the whole points that fit the capped amount.
        Dim maxPoints As Decimal = Math.Min(requestedPoints, balance.AvailablePoints)
        Dim maxAmount As Decimal = Math.Round(maxPoints * rule.RedemptionValuePerPoint, 2)
        If rule.MaximumRedemptionAmountPerInvoice > 0D Then
            maxAmount = Math.Min(maxAmount, rule.MaximumRedemptionAmountPerInvoice)
            If rule.RedemptionValuePerPoint > 0D Then
                maxPoints = Math.Min(maxPoints, Math.Floor(maxAmount / rule.RedemptionValuePerPoint))
            End If
        End If

        ' The invoice total limits the amount, and ApprovedPoints is reduced to match.
        maxAmount = Math.Min(maxAmount, invoiceTotal)
        If rule.RedemptionValuePerPoint > 0D Then
            maxPoints = Math.Min(maxPoints, Math.Floor(maxAmount / rule.RedemptionValuePerPoint))
        End If

        ' The caps can push the points below the minimum even when the request met it, and such a
        ' quote is refused rather than approved below the minimum.
        If maxPoints > 0D AndAlso maxPoints < rule.MinimumRedemptionPoints Then
            quote.ValidationMessage = "Minimum redemption points are " & rule.MinimumRedemptionPoints.ToString("0.##", CultureInfo.InvariantCulture) & "."
            Return quote
        End If

        quote.ApprovedPoints = Math.Max(maxPoints, 0D)
        quote.RedemptionAmount = Math.Max(maxAmount, 0D)

        ' This is reached when the balance is empty or the caps leave no whole point, for example
        ' an invoice total of 0.3 at 0.5 per point.
        If quote.ApprovedPoints <= 0D AndAlso requestedPoints > 0D Then
            quote.ValidationMessage = "Requested loyalty points exceed the available or allowed limit."
        End If

        Return quote
    End Function

    ''' <summary>
    ''' Returns zero when there is no customer, the rule is inactive, or the amount is below the
    ''' minimum invoice amount. Example: 1250 payable, with a step of 100, 2 points per step and 5
    ''' fixed points, gives 12 × 2 + 5 = 29, and a tier multiplier of 1.5 makes it 43.5.
    ''' </summary>
    Public Function CalculateEarnedPoints(currentUser As UserIdentity, accountId As Integer, payableAmount As Decimal) As Decimal
        Dim rule As LoyaltyRuleRecord = GetRule(currentUser)
        If accountId <= 0 OrElse Not rule.IsActive OrElse payableAmount <= 0D OrElse payableAmount < rule.MinimumInvoiceAmount Then
            Return 0D
        End If

        Dim earnedPoints As Decimal = 0D
        If rule.AmountPerPointStep > 0D AndAlso rule.PointsPerAmount > 0D Then
            earnedPoints += Math.Floor(payableAmount / rule.AmountPerPointStep) * rule.PointsPerAmount
        End If
        earnedPoints += rule.FixedPointsPerInvoice

        Dim tier As LoyaltyTierRecord = ResolveTier(currentUser, accountId)
        If rule.EnableTierBenefits AndAlso tier IsNot Nothing AndAlso tier.EarnMultiplier > 0D Then
            earnedPoints = Math.Round(earnedPoints * tier.EarnMultiplier, 2)
        End If

        Return Math.Max(Math.Round(earnedPoints, 2), 0D)
    End Function

    ''' <summary>
    ''' Each kind of entry is posted only if none of that kind exists for the invoice. It returns
    ''' False only when the invoice is missing, deleted or has no customer. Otherwise it returns
    ''' True and logs an audit entry, even when nothing new was posted.
    ''' </summary>
    Public Function ProcessInvoice(currentUser As UserIdentity, invoiceId As Integer) As Boolean
        Dim record As LoyaltyInvoiceProcessRecord = _repository.GetInvoiceForProcessing(currentUser, invoiceId)
        If record Is Nothing OrElse record.Deleted OrElse record.AccountId <= 0 Then
            Return False
        End If

        If record.LoyaltyPointsRedeemed > 0D AndAlso Not _repository.HasLedgerEntryForInvoice(currentUser, invoiceId, "Redeem") Then
            ' Redemption is stored as a negative points delta with the money amount redeemed, and
            ' 0 goes in the return invoice position.
            _repository.AddLedgerEntry(currentUser, record.AccountId, record.InvoiceDate, "Redeem", -record.LoyaltyPointsRedeemed, record.LoyaltyRedemptionAmount, record.InvoiceId, 0, "Loyalty points redeemed on sales invoice #" & record.SerialId.ToString(CultureInfo.InvariantCulture), Nothing)
        End If

        If record.LoyaltyPointsEarned > 0D AndAlso Not _repository.HasLedgerEntryForInvoice(currentUser, invoiceId, "Earn") Then
            Dim expiryDate As Date? = Nothing
            Dim rule As LoyaltyRuleRecord = GetRule(currentUser)
            ' Earned points expire a set number of days after the invoice date, for example the
            ' invoice date plus 30 days. A zero setting leaves the expiry date empty.
            If rule.PointsExpiryDays > 0 Then
                expiryDate = record.InvoiceDate.Date.AddDays(rule.PointsExpiryDays)
            End If
            _repository.AddLedgerEntry(currentUser, record.AccountId, record.InvoiceDate, "Earn", record.LoyaltyPointsEarned, record.NetAmount, record.InvoiceId, 0, "Loyalty points earned on sales invoice #" & record.SerialId.ToString(CultureInfo.InvariantCulture), expiryDate)
        End If

        _auditService.Log(currentUser, "Process", "Loyalty", "Sales Invoice", invoiceId.ToString(CultureInfo.InvariantCulture), "Loyalty invoice posting completed.", "Loyalty earning/redemption processed for sales invoice #" & record.SerialId.ToString(CultureInfo.InvariantCulture) & ".")
        Return True
    End Function

    ''' <summary>
    ''' The source invoice's earned and redeemed points are scaled by the share returned, capped at
    ''' the whole invoice. An earn reversal and a redemption restore are then posted, each at most
    ''' once per return.
    ''' </summary>
    Public Function ProcessReturn(currentUser As UserIdentity, returnInvoiceId As Integer) As Boolean
        Dim record As LoyaltyReturnProcessRecord = _repository.GetReturnForProcessing(currentUser, returnInvoiceId)
        If record Is Nothing OrElse record.Deleted OrElse record.AccountId <= 0 Then
            Return False
        End If

        Dim returnRatio As Decimal = 0D
        If record.SourceInvoiceAmount > 0D Then
            returnRatio = Math.Min(record.ReturnAmount / record.SourceInvoiceAmount, 1D)
        End If

        Dim proportionalEarnPoints As Decimal = Math.Round(record.SourceEarnedPoints * returnRatio, 2)
        Dim previouslyReversed As Decimal = _repository.GetPreviouslyAdjustedPoints(currentUser, record.SourceInvoiceId, "ReturnReverse")
        Dim previouslyExpired As Decimal = _repository.GetPreviouslyAdjustedPoints(currentUser, record.SourceInvoiceId, "Expire")
        ' Example: a source invoice of 1000 and a return of 250 give a ratio of 0.25, so 40 earned
        ' points give 10 proportional. With 5 already reversed and 30 expired only 5 remain, so 5
        ' are reversed.
        Dim reversibleEarnPoints As Decimal = Math.Max(record.SourceEarnedPoints - previouslyReversed - previouslyExpired, 0D)
        Dim earnReversalPoints As Decimal = Math.Min(proportionalEarnPoints, reversibleEarnPoints)
        If earnReversalPoints > 0D AndAlso Not _repository.HasLedgerEntryForReturn(currentUser, returnInvoiceId, "ReturnReverse") Then
            _repository.AddLedgerEntry(currentUser, record.AccountId, record.ReturnDate, "ReturnReverse", -earnReversalPoints, record.ReturnAmount, record.SourceInvoiceId, record.ReturnInvoiceId, "Loyalty earn reversal for sales return #" & record.ReturnSerialId.ToString(CultureInfo.InvariantCulture), Nothing)
        End If

        Dim previouslyRestored As Decimal = _repository.GetPreviouslyAdjustedPoints(currentUser, record.SourceInvoiceId, "RedeemRestore")
        ' Restores are likewise limited to redeemed points not restored by earlier returns.
        ' Restored points get a new expiry date counted from the return date.
        Dim restorablePoints As Decimal = Math.Min(Math.Round(record.SourceRedeemedPoints * returnRatio, 2), Math.Max(record.SourceRedeemedPoints - previouslyRestored, 0D))
        If restorablePoints > 0D AndAlso Not _repository.HasLedgerEntryForReturn(currentUser, returnInvoiceId, "RedeemRestore") Then
            Dim expiryDate As Date? = Nothing
            Dim rule As LoyaltyRuleRecord = GetRule(currentUser)
            If rule.PointsExpiryDays > 0 Then
                expiryDate = record.ReturnDate.Date.AddDays(rule.PointsExpiryDays)
            End If
            _repository.AddLedgerEntry(currentUser, record.AccountId, record.ReturnDate, "RedeemRestore", restorablePoints, Math.Round(record.SourceRedemptionAmount * returnRatio, 2), record.SourceInvoiceId, record.ReturnInvoiceId, "Redeemed points restored for sales return #" & record.ReturnSerialId.ToString(CultureInfo.InvariantCulture), expiryDate)
        End If

        _auditService.Log(currentUser, "Process", "Loyalty", "Sales Return", returnInvoiceId.ToString(CultureInfo.InvariantCulture), "Loyalty return adjustment completed.", "Loyalty adjustments processed for sales return #" & record.ReturnSerialId.ToString(CultureInfo.InvariantCulture) & ".")
        Return True
    End Function

    Public Function SaveManualAdjustment(currentUser As UserIdentity, accountId As Integer, pointsDelta As Decimal, remarks As String, ByRef validationMessage As String) As Boolean
        If accountId <= 0 Then
            validationMessage = "Select a customer."
            Return False
        End If

        If pointsDelta = 0D Then
            validationMessage = "Adjustment points must be greater than zero or less than zero."
            Return False
        End If

        Dim balance As LoyaltyBalanceRecord = GetCustomerBalance(currentUser, accountId)
        If balance.AvailablePoints + pointsDelta < 0D Then
            validationMessage = "Adjustment would make loyalty balance negative."
            Return False
        End If

        _repository.AddManualAdjustment(currentUser, accountId, pointsDelta, remarks)
        _auditService.Log(currentUser, "Adjust", "Loyalty", "Manual Adjustment", accountId.ToString(CultureInfo.InvariantCulture), "Loyalty points adjusted.", "Manual loyalty adjustment posted for customer #" & accountId.ToString(CultureInfo.InvariantCulture) & ".")
        validationMessage = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Expires each ledger bucket past its date, partly or fully. ExpiredAppliedPoints records what
    ''' has been expired or found already spent, so later runs expire only the remainder.
    ''' </summary>
    Public Sub RunExpiryProcessing(currentUser As UserIdentity)
        ' Example: a 50-point bucket with 10 already applied leaves 40, and with a balance of 25
        ' the run expires 25 points. The bucket is marked 50 applied and the cached balance falls
        ' to 0, so a later bucket for that customer is only marked applied.
        Dim candidates As List(Of LoyaltyExpiryCandidateRecord) = _repository.GetExpiryCandidates(currentUser)
        If candidates.Count = 0 Then
            Return
        End If

        ' Each balance is read once per customer and reduced locally as expiries post, so within
        ' one run two buckets are never expired against the same points.
        Dim balanceCache As New Dictionary(Of Integer, Decimal)()
        For Each candidate As LoyaltyExpiryCandidateRecord In candidates
            If Not balanceCache.ContainsKey(candidate.AccountId) Then
                balanceCache(candidate.AccountId) = _repository.GetAvailablePoints(currentUser, candidate.AccountId)
            End If

            Dim remainingPoints As Decimal = Math.Max(candidate.PointsDelta - candidate.ExpiredAppliedPoints, 0D)
            If remainingPoints <= 0D Then
                Continue For
            End If

            Dim expirePoints As Decimal = Math.Min(remainingPoints, balanceCache(candidate.AccountId))
            If expirePoints <= 0D Then
                _repository.UpdateExpiredAppliedPoints(currentUser, candidate.LedgerId, candidate.ExpiredAppliedPoints + remainingPoints)
                Continue For
            End If

            ' The entry carries the bucket's source invoice and return ids. ProcessReturn looks up
            ' Expire adjustments by source invoice id.
            _repository.AddLedgerEntry(currentUser, candidate.AccountId, DateTime.Now, "Expire", -expirePoints, 0D, candidate.SourceInvoiceId, candidate.SourceReturnInvoiceId, "Points expired from loyalty bucket dated " & candidate.EntryDate.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture), Nothing)
            _repository.UpdateExpiredAppliedPoints(currentUser, candidate.LedgerId, candidate.ExpiredAppliedPoints + remainingPoints)
            balanceCache(candidate.AccountId) = Math.Max(balanceCache(candidate.AccountId) - expirePoints, 0D)
        Next
    End Sub

    ''' <summary>
    ''' Among active tiers whose sales and balance thresholds the customer meets, the highest sales
    ''' threshold wins, then the highest balance threshold. Returns Nothing when no tier qualifies.
    ''' The balance is read straight from the repository, without an expiry pass.
    ''' </summary>
    Private Function ResolveTier(currentUser As UserIdentity, accountId As Integer) As LoyaltyTierRecord
        Dim balance As LoyaltyBalanceRecord = _repository.GetCustomerBalance(currentUser, accountId)
        Return _repository.GetTiers(currentUser).
            Where(Function(item) item.IsActive AndAlso balance.LifetimeSales >= item.MinLifetimeSales AndAlso balance.AvailablePoints >= item.MinPointsBalance).
            OrderByDescending(Function(item) item.MinLifetimeSales).
            ThenByDescending(Function(item) item.MinPointsBalance).
            FirstOrDefault()
    End Function
End Class
