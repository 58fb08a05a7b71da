' Manages salesman bonus rules and targets, posts bonus payment vouchers, and computes
' per-salesman bonus figures for a chosen period. Reads and writes go through the repository, and
' each successful save, delete, posting, calculation or blocked recalculation is also written to
' the audit service. RunCalculation is the core path. It loads the period's invoices and returns,
' applies rules and then targets to build a per-invoice bonus map, and deducts bonus in proportion
' to returns. It subtracts amounts already paid, refuses to save if any salesman's payments exceed
' the new net bonus, and otherwise saves the result and stamps the new calculation id on every
' header, line and detail.
Imports System.Globalization

''' <summary>
''' Each instance owns its repository and audit service, and both are created in the constructor.
''' Callers pass the acting user into every call.
''' </summary>
Public Class BonusService
    Private ReadOnly _repository As BonusRepository
    Private ReadOnly _auditService As AuditTrailService

    Public Sub New()
        _repository = New BonusRepository()
        _auditService = New AuditTrailService()
    End Sub

    ''' <summary>
    ''' The Name values must match the Case labels in ApplyBonusRules exactly. A rule saved with any
    ''' other type string contributes no bonus there.
    ''' </summary>
    Public Function GetRuleTypes() As List(Of LookupItemRecord)
        Return New List(Of LookupItemRecord) From {
            New LookupItemRecord() With {.Id = 1, .Name = "Flat"},
            New LookupItemRecord() With {.Id = 2, .Name = "ThresholdSuccessive"},
            New LookupItemRecord() With {.Id = 3, .Name = "ThresholdRetroactive"},
            New LookupItemRecord() With {.Id = 4, .Name = "TargetBased"}
        }
    End Function

    Public Function GetPeriodTypes() As List(Of LookupItemRecord)
        Return New List(Of LookupItemRecord) From {
            New LookupItemRecord() With {.Id = 1, .Name = "Daily"},
            New LookupItemRecord() With {.Id = 2, .Name = "Weekly"},
            New LookupItemRecord() With {.Id = 3, .Name = "Monthly"}
        }
    End Function

    ''' <summary>
    ''' Also used by RunCalculation to map salesman ids to display names.
    ''' </summary>
    Public Function GetSalesPersonOptions(ByVal currentUser As UserIdentity) As List(Of LookupItemRecord)
        Return _repository.GetSalesPersonOptions(currentUser)
    End Function

    Public Function GetBonusRules(ByVal currentUser As UserIdentity) As List(Of BonusRuleRecord)
        Return _repository.GetBonusRules(currentUser)
    End Function

    Public Function GetBonusRuleById(ByVal currentUser As UserIdentity, ByVal ruleId As Integer) As BonusRuleRecord
        Return _repository.GetBonusRuleById(currentUser, ruleId)
    End Function

    ''' <summary>
    ''' Returns False with a message and saves nothing when validation fails. On success the ByRef
    ''' ruleId receives the saved id and the message is cleared. If the repository throws, the
    ''' exception propagates and no audit entry is written.
    ''' </summary>
    Public Function SaveBonusRule(ByVal currentUser As UserIdentity, ByVal rule As BonusRuleRecord, ByRef ruleId As Integer, ByRef validationMessage As String) As Boolean
        If Not ValidateRule(rule, validationMessage) Then
            Return False
        End If

        ' Captured before saving, because after the save only the returned id is known. A RuleId
        ' of zero or below is treated as a new rule.
        Dim isCreate As Boolean = rule.RuleId <= 0
        ruleId = _repository.SaveBonusRule(currentUser, rule)
        _auditService.Log(
            currentUser,
            If(isCreate, "Create", "Update"),
            "Bonus",
            "Bonus Rule",
            ruleId.ToString(CultureInfo.InvariantCulture),
            If(isCreate, "Bonus rule created.", "Bonus rule updated."),
            "Bonus rule '" & rule.RuleName & "' saved.")
        ' Cleared so a caller reusing the variable does not see a stale message after success.
        validationMessage = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Deletes first and audits second, so a repository exception leaves no "Delete" audit entry.
    ''' </summary>
    Public Sub DeleteBonusRule(ByVal currentUser As UserIdentity, ByVal ruleId As Integer)
        _repository.DeleteBonusRule(currentUser, ruleId)
        _auditService.Log(currentUser, "Delete", "Bonus", "Bonus Rule", ruleId.ToString(CultureInfo.InvariantCulture), "Bonus rule deleted.", "Bonus rule #" & ruleId.ToString(CultureInfo.InvariantCulture) & " deleted.")
    End Sub

    Public Function GetBonusTargets(ByVal currentUser As UserIdentity) As List(Of BonusTargetRecord)
        Return _repository.GetBonusTargets(currentUser)
    End Function

    Public Function GetBonusTargetById(ByVal currentUser As UserIdentity, ByVal targetId As Integer) As BonusTargetRecord
        Return _repository.GetBonusTargetById(currentUser, targetId)
    End Function

    ''' <summary>
    ''' Mirrors SaveBonusRule: validate, save, then audit. A TargetId of zero or below means create,
    ''' and the ByRef targetId receives the id the repository returns.
    ''' </summary>
    Public Function SaveBonusTarget(ByVal currentUser As UserIdentity, ByVal target As BonusTargetRecord, ByRef targetId As Integer, ByRef validationMessage As String) As Boolean
        If Not ValidateTarget(target, validationMessage) Then
            Return False
        End If

        Dim isCreate As Boolean = target.TargetId <= 0
        targetId = _repository.SaveBonusTarget(currentUser, target)
        _auditService.Log(
            currentUser,
            If(isCreate, "Create", "Update"),
            "Bonus",
            "Bonus Target",
            targetId.ToString(CultureInfo.InvariantCulture),
            If(isCreate, "Bonus target created.", "Bonus target updated."),
            "Bonus target '" & target.TargetName & "' saved.")
        validationMessage = Nothing
        Return True
    End Function

    Public Sub DeleteBonusTarget(ByVal currentUser As UserIdentity, ByVal targetId As Integer)
        _repository.DeleteBonusTarget(currentUser, targetId)
        _auditService.Log(currentUser, "Delete", "Bonus", "Bonus Target", targetId.ToString(CultureInfo.InvariantCulture), "Bonus target deleted.", "Bonus target #" & targetId.ToString(CultureInfo.InvariantCulture) & " deleted.")
    End Sub

    ''' <summary>
    ''' Read-only passthroughs that do not call ValidatePeriod, so empty period types or reversed
    ''' dates reach the repository unchecked.
    ''' </summary>
    Public Function GetCurrentCalculation(ByVal currentUser As UserIdentity, ByVal periodType As String, ByVal fromDate As Date, ByVal toDate As Date, ByVal salesPersonId As Integer?) As BonusCalculationResultRecord
        Return _repository.GetCurrentCalculation(currentUser, periodType, fromDate, toDate, salesPersonId)
    End Function

    Public Function GetCalculationHistory(ByVal currentUser As UserIdentity) As List(Of BonusCalculationHeaderRecord)
        Return _repository.GetCalculationHistory(currentUser)
    End Function

    Public Function GetBonusVoucherCandidates(ByVal currentUser As UserIdentity, ByVal periodType As String, ByVal fromDate As Date, ByVal toDate As Date, ByVal salesPersonId As Integer?) As List(Of BonusVoucherCandidateRecord)
        Return _repository.GetBonusVoucherCandidates(currentUser, periodType, fromDate, toDate, salesPersonId)
    End Function

    Public Function GetBonusPayments(ByVal currentUser As UserIdentity, ByVal periodType As String, ByVal fromDate As Date, ByVal toDate As Date, ByVal salesPersonId As Integer?) As List(Of BonusPaymentRecord)
        Return _repository.GetBonusPayments(currentUser, periodType, fromDate, toDate, salesPersonId)
    End Function

    ''' <summary>
    ''' Returns the new payment id, or 0 with validationMessage set. Guards run in order, so only
    ''' the first failing one is reported. For example, calculationId 0 together with paidAmount 0
    ''' reports only "Run bonus calculation first." paidFromCategoryKey and remarks are passed
    ''' through without checks.
    ''' </summary>
    Public Function PostBonusPayment(ByVal currentUser As UserIdentity, ByVal calculationId As Integer, ByVal salesPersonId As Integer, ByVal paidAmount As Decimal, ByVal paymentDate As Date, ByVal paidFromCategoryKey As String, ByVal paidFromAccountId As Integer, ByVal remarks As String, ByRef validationMessage As String) As Integer
        If calculationId <= 0 Then
            validationMessage = "Run bonus calculation first."
            Return 0
        End If

        If salesPersonId <= 0 Then
            validationMessage = "Select a valid salesman."
            Return 0
        End If

        If paidFromAccountId <= 0 Then
            validationMessage = "Select a paid from account."
            Return 0
        End If

        If paidAmount <= 0D Then
            validationMessage = "Paid amount must be greater than zero."
            Return 0
        End If

        ' Only InvalidOperationException is turned into a validation message; any other exception
        ' propagates to the caller. The audit entry is written only after the repository returns
        ' an id.
        Try
            Dim paymentId As Integer = _repository.PostBonusPayment(
                currentUser,
                calculationId,
                salesPersonId,
                paidAmount,
                paymentDate,
                paidFromCategoryKey,
                paidFromAccountId,
                remarks)

            _auditService.Log(
                currentUser,
                "Create",
                "Bonus",
                "Bonus Payment",
                paymentId.ToString(CultureInfo.InvariantCulture),
                "Bonus voucher posted.",
                "Bonus payment voucher #" & paymentId.ToString(CultureInfo.InvariantCulture) & " posted for salesman #" & salesPersonId.ToString(CultureInfo.InvariantCulture) & ".")

            validationMessage = Nothing
            Return paymentId
        Catch ex As InvalidOperationException
            validationMessage = ex.Message
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Returns Nothing with a message when the period is invalid, no salesman has activity, or
    ''' payments exceed a recomputed net bonus. Otherwise it returns the saved result with ids
    ''' filled in. Every line and detail is built in memory first, so the block check sees all
    ''' salesmen before anything is saved.
    ''' </summary>
    Public Function RunCalculation(ByVal currentUser As UserIdentity, ByVal periodType As String, ByVal fromDate As Date, ByVal toDate As Date, ByVal salesPersonId As Integer?, ByVal remarks As String, ByRef validationMessage As String) As BonusCalculationResultRecord
        If Not ValidatePeriod(periodType, fromDate, toDate, validationMessage) Then
            Return Nothing
        End If

        ' Both lists are loaded once for the whole period and filter, then partitioned per
        ' salesman inside the loop below.
        Dim allSalesRows As List(Of BonusRepository.BonusSalesInvoiceData) = _repository.GetSalesInvoices(currentUser, fromDate, toDate, salesPersonId)
        Dim allReturnRows As List(Of BonusRepository.BonusSalesReturnData) = _repository.GetSalesReturns(currentUser, fromDate, toDate, salesPersonId)
        ' Ids are taken from invoices, returns and, when positive, the requested salesman.
        ' Duplicates are removed and non-positive ids dropped. A requested salesman with no
        ' activity still gets an all-zero line, while rows without a positive salesman id are
        ' never calculated.
        Dim salespersonIds As List(Of Integer) = Enumerable.Concat(allSalesRows.Select(Function(item) item.SalesPersonId), allReturnRows.Select(Function(item) item.SalesPersonId)).Concat(If(salesPersonId.HasValue AndAlso salesPersonId.Value > 0, {salesPersonId.Value}, Enumerable.Empty(Of Integer))).Distinct().Where(Function(item) item > 0).ToList()
        If salespersonIds.Count = 0 Then
            validationMessage = "No salesman-linked sales activity was found for the selected period."
            Return Nothing
        End If

        ' ToDictionary raises ArgumentException if two options share an Id. Names missing from the
        ' lookup fall back to "Salesperson #id" on lines and to an empty string in the header.
        Dim salesPersonLookup As Dictionary(Of Integer, String) = _repository.GetSalesPersonOptions(currentUser).ToDictionary(Function(item) item.Id, Function(item) item.Name)
        Dim result As New BonusCalculationResultRecord()
        result.Header = New BonusCalculationHeaderRecord() With {
            .PeriodType = periodType,
            .PeriodStart = fromDate.Date,
            .PeriodEnd = toDate.Date,
            .RequestedSalesPersonId = If(salesPersonId.HasValue, salesPersonId.Value, 0),
            .RequestedSalesPersonName = If(salesPersonId.HasValue AndAlso salesPersonLookup.ContainsKey(salesPersonId.Value), salesPersonLookup(salesPersonId.Value), String.Empty),
            .IsCurrent = True,
            .Remarks = remarks
        }

        For Each currentSalespersonId In salespersonIds
            ' Sorting by EntryDate then InvoiceId matters. ThresholdSuccessive depends on this
            ' order for its running total, and fixed bonuses attach to the last row, the latest
            ' invoice.
            Dim salesRows As List(Of BonusRepository.BonusSalesInvoiceData) = allSalesRows.Where(Function(item) item.SalesPersonId = currentSalespersonId).OrderBy(Function(item) item.EntryDate).ThenBy(Function(item) item.InvoiceId).ToList()
            Dim returnRows As List(Of BonusRepository.BonusSalesReturnData) = allReturnRows.Where(Function(item) item.SalesPersonId = currentSalespersonId).OrderBy(Function(item) item.EntryDate).ThenBy(Function(item) item.ReturnInvoiceId).ToList()
            ' Rules and targets are fetched per salesman, so each salesman can have a different
            ' set applied.
            Dim rules As List(Of BonusRuleRecord) = _repository.GetApplicableRules(currentUser, periodType, fromDate, toDate, currentSalespersonId)
            Dim targets As List(Of BonusTargetRecord) = _repository.GetApplicableTargets(currentUser, periodType, fromDate, toDate, currentSalespersonId)

            Dim invoiceBonusMap As New Dictionary(Of Integer, Decimal)()
            Dim invoiceRuleMap As New Dictionary(Of Integer, List(Of String))()
            ' totalSales is the pre-return sum, so the retroactive, target-based and target
            ' thresholds ignore returns in the same period.
            Dim totalSales As Decimal = salesRows.Sum(Function(item) item.NetAmount)
            ' Rules run before targets, and both add into the same maps, so a rule bonus and a
            ' target bonus on one invoice stack.
            ApplyBonusRules(salesRows, rules, totalSales, invoiceBonusMap, invoiceRuleMap)
            ApplyTargets(salesRows, targets, totalSales, invoiceBonusMap, invoiceRuleMap)

            Dim grossBonus As Decimal = invoiceBonusMap.Values.Sum()
            Dim returnDeduction As Decimal = 0D
            Dim detailRows As New List(Of BonusCalculationDetailRecord)()
            For Each row In salesRows
                ' The map holds only invoices that earned a positive bonus, so other invoices show
                ' 0 and an empty rule name. Rule names are de-duplicated because several additions
                ' from one rule can repeat a name.
                Dim invoiceBonus As Decimal = If(invoiceBonusMap.ContainsKey(row.InvoiceId), Math.Round(invoiceBonusMap(row.InvoiceId), 2), 0D)
                Dim ruleName As String = If(invoiceRuleMap.ContainsKey(row.InvoiceId), String.Join(", ", invoiceRuleMap(row.InvoiceId).Distinct()), String.Empty)
                detailRows.Add(New BonusCalculationDetailRecord() With {
                    .SalesPersonId = currentSalespersonId,
                    .EntryType = "Invoice",
                    .SourceInvoiceId = row.InvoiceId,
                    .SourceSerialId = row.SerialId,
                    .EntryDate = row.EntryDate,
                    .SourceAmount = Math.Round(row.NetAmount, 2),
                    .BonusAmount = invoiceBonus,
                    .ReturnDeductionAmount = 0D,
                    .NetAmount = invoiceBonus,
                    .RuleName = ruleName,
                    .DetailText = "Bonus on sales invoice #" & row.SerialId.ToString(CultureInfo.InvariantCulture)
                })
            Next

            For Each row In returnRows
                ' Uses this run's bonus when the source invoice has an entry in the map.
                ' Otherwise, such as an invoice outside the period or one with no bonus here, the
                ' repository's stored bonus for that invoice and salesman is used.
                Dim effectiveInvoiceBonus As Decimal = If(invoiceBonusMap.ContainsKey(row.SourceInvoiceId), invoiceBonusMap(row.SourceInvoiceId), _repository.GetStoredInvoiceBonus(currentUser, row.SourceInvoiceId, currentSalespersonId))
                Dim returnFactor As Decimal = 0D
                ' The factor is capped at 1, so a return never deducts more than the invoice's
                ' bonus. It stays 0 when the source amount is 0 or negative. Example: bonus 20,
                ' invoice 1000, return 250 gives factor 0.25 and deduction 5.00; a 1200 return
                ' gives factor 1 and deduction 20.00.
                If row.SourceInvoiceAmount > 0D Then
                    returnFactor = Math.Min(row.ReturnAmount / row.SourceInvoiceAmount, 1D)
                End If

                Dim deduction As Decimal = Math.Round(effectiveInvoiceBonus * returnFactor, 2)
                returnDeduction += deduction
                detailRows.Add(New BonusCalculationDetailRecord() With {
                    .SalesPersonId = currentSalespersonId,
                    .EntryType = "Return",
                    .SourceInvoiceId = row.ReturnInvoiceId,
                    .SourceSerialId = row.SerialId,
                    .EntryDate = row.EntryDate,
                    .SourceAmount = Math.Round(row.ReturnAmount, 2),
                    .BonusAmount = 0D,
                    .ReturnDeductionAmount = deduction,
                    .NetAmount = -deduction,
                    .RuleName = "Return Adjustment",
                    .DetailText = "Bonus deduction on sales return #" & row.SerialId.ToString(CultureInfo.InvariantCulture)
                })
            Next

            ' Used only for reporting on the line and does not affect the bonus amounts.
            Dim targetAmount As Decimal = GetHighestTargetAmount(rules, targets)
            ' Unlike the deduction, returns are subtracted here in full, without the cap. Example:
            ' sales 8000 and returns 500 give adjusted sales 7500; with a target of 10000,
            ' achievedPercent is 75.00.
            Dim adjustedSales As Decimal = Math.Round(totalSales - returnRows.Sum(Function(item) item.ReturnAmount), 2)
            Dim achievedPercent As Decimal = If(targetAmount > 0D, Math.Round((adjustedSales / targetAmount) * 100D, 2), 0D)
            ' Net bonus is floored at zero. Pending is net minus already-paid, also floored.
            ' Example: net 50 and paid 20 give pending 30. Paid 60 gives pending 0, but that case
            ' is then blocked below.
            Dim netBonus As Decimal = Math.Round(Math.Max(grossBonus - returnDeduction, 0D), 2)
            Dim paidAmount As Decimal = _repository.GetPaidAmountForPeriod(currentUser, periodType, fromDate, toDate, currentSalespersonId)
            Dim pendingAmount As Decimal = Math.Round(Math.Max(netBonus - paidAmount, 0D), 2)

            result.Lines.Add(New BonusCalculationLineRecord() With {
                .SalesPersonId = currentSalespersonId,
                .SalesPersonName = If(salesPersonLookup.ContainsKey(currentSalespersonId), salesPersonLookup(currentSalespersonId), "Salesperson #" & currentSalespersonId.ToString(CultureInfo.InvariantCulture)),
                .TotalSales = Math.Round(totalSales, 2),
                .TotalInvoices = salesRows.Count,
                .ReturnsAmount = Math.Round(returnRows.Sum(Function(item) item.ReturnAmount), 2),
                .AdjustedSales = adjustedSales,
                .TargetAmount = targetAmount,
                .AchievedPercent = achievedPercent,
                .AppliedRule = String.Join(", ", detailRows.Where(Function(item) item.EntryType = "Invoice" AndAlso Not String.IsNullOrWhiteSpace(item.RuleName)).Select(Function(item) item.RuleName).Distinct()),
                .GrossBonus = Math.Round(grossBonus, 2),
                .ReturnDeduction = Math.Round(returnDeduction, 2),
                .NetBonus = netBonus,
                .PaidAmount = paidAmount,
                .PendingAmount = pendingAmount
            })

            ' Numbering is per salesman, restarting at 1. Ordering is by date, then entry type,
            ' where "Invoice" sorts before "Return" on the same date, then serial.
            Dim rowNo As Integer = 1
            For Each detailRow In detailRows.OrderBy(Function(item) item.EntryDate).ThenBy(Function(item) item.EntryType).ThenBy(Function(item) item.SourceSerialId)
                detailRow.RowNo = rowNo
                rowNo += 1
                result.Details.Add(detailRow)
            Next
        Next

        ' Only the first offending salesman is named. The whole run is then refused: nothing is
        ' saved, and the audit entry uses "0" as the entity id because no calculation id exists.
        Dim paidExceedsNetLine As BonusCalculationLineRecord = result.Lines.FirstOrDefault(Function(item) item.PaidAmount > item.NetBonus)
        If paidExceedsNetLine IsNot Nothing Then
            validationMessage = "Recalculation blocked because paid bonus for " & paidExceedsNetLine.SalesPersonName & " is greater than the newly computed net bonus."
            _auditService.Log(
                currentUser,
                "Blocked",
                "Bonus",
                "Bonus Calculation",
                "0",
                "Bonus recalculation blocked.",
                validationMessage)
            Return Nothing
        End If

        ' The id returned by the save is copied onto the header, lines and details so the returned
        ' object matches what was stored.
        Dim calculationId As Integer = _repository.SaveCalculationResult(currentUser, result, remarks)
        result.Header.CalculationId = calculationId
        For Each line In result.Lines
            line.CalculationId = calculationId
        Next

        For Each detailRow In result.Details
            detailRow.CalculationId = calculationId
        Next

        _auditService.Log(currentUser, "Calculate", "Bonus", "Bonus Calculation", calculationId.ToString(CultureInfo.InvariantCulture), "Bonus calculation completed.", "Bonus calculation run for " & periodType & " period " & fromDate.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture) & " to " & toDate.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture) & ".")
        validationMessage = Nothing
        Return result
    End Function

    ''' <summary>
    ''' Each rule adds into the shared maps through AddInvoiceBonus, and unrecognised rule types are
    ''' skipped. Flat pays BonusPercent on every invoice. ThresholdRetroactive pays it on every
    ''' invoice once totalSales reaches the threshold. TargetBased pays the percent and/or a fixed
    ''' amount once totalSales reaches TargetAmount.
    ''' </summary>
    Private Shared Sub ApplyBonusRules(ByVal salesRows As List(Of BonusRepository.BonusSalesInvoiceData), ByVal rules As List(Of BonusRuleRecord), ByVal totalSales As Decimal, ByVal invoiceBonusMap As Dictionary(Of Integer, Decimal), ByVal invoiceRuleMap As Dictionary(Of Integer, List(Of String)))
        For Each rule In rules
            Select Case rule.RuleType
                Case "Flat"
                    For Each row In salesRows
                        AddInvoiceBonus(invoiceBonusMap, invoiceRuleMap, row.InvoiceId, row.NetAmount * (rule.BonusPercent / 100D), rule.RuleName)
                    Next

                ' Only invoices that start after the running total has reached the threshold earn
                ' bonus; the invoice that crosses it does not. Example: threshold 1000, invoices
                ' 600, 500, 300 at 2%: totals before each are 0, 600 and 1100, so only the 300
                ' invoice earns 6.00.
                Case "ThresholdSuccessive"
                    Dim runningTotal As Decimal = 0D
                    For Each row In salesRows
                        If runningTotal >= rule.ThresholdAmount Then
                            AddInvoiceBonus(invoiceBonusMap, invoiceRuleMap, row.InvoiceId, row.NetAmount * (rule.BonusPercent / 100D), rule.RuleName)
                        End If

                        runningTotal += row.NetAmount
                    Next

                Case "ThresholdRetroactive"
                    If totalSales >= rule.ThresholdAmount Then
                        For Each row In salesRows
                            AddInvoiceBonus(invoiceBonusMap, invoiceRuleMap, row.InvoiceId, row.NetAmount * (rule.BonusPercent / 100D), rule.RuleName)
                        Next
                    End If

                Case "TargetBased"
                    If totalSales >= rule.TargetAmount Then
                        If rule.BonusPercent > 0D Then
                            For Each row In salesRows
                                AddInvoiceBonus(invoiceBonusMap, invoiceRuleMap, row.InvoiceId, row.NetAmount * (rule.BonusPercent / 100D), rule.RuleName)
                            Next
                        End If

                        If rule.FixedBonusAmount > 0D AndAlso salesRows.Count > 0 Then
                            ' The fixed amount goes on the latest invoice, so returns against that
                            ' invoice deduct proportionally from the fixed part too.
                            AddInvoiceBonus(invoiceBonusMap, invoiceRuleMap, salesRows.Last().InvoiceId, rule.FixedBonusAmount, rule.RuleName & " (fixed)")
                        End If
                    End If
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Works like the TargetBased rule case, using the target's own threshold, percent and fixed
    ''' amount. Each target whose TargetAmount is met pays independently, so several met targets all
    ''' add.
    ''' </summary>
    Private Shared Sub ApplyTargets(ByVal salesRows As List(Of BonusRepository.BonusSalesInvoiceData), ByVal targets As List(Of BonusTargetRecord), ByVal totalSales As Decimal, ByVal invoiceBonusMap As Dictionary(Of Integer, Decimal), ByVal invoiceRuleMap As Dictionary(Of Integer, List(Of String)))
        For Each target In targets
            If totalSales < target.TargetAmount Then
                Continue For
            End If

            If target.BonusPercent > 0D Then
                For Each row In salesRows
                    AddInvoiceBonus(invoiceBonusMap, invoiceRuleMap, row.InvoiceId, row.NetAmount * (target.BonusPercent / 100D), target.TargetName)
                Next
            End If

            If target.FixedBonusAmount > 0D AndAlso salesRows.Count > 0 Then
                AddInvoiceBonus(invoiceBonusMap, invoiceRuleMap, salesRows.Last().InvoiceId, target.FixedBonusAmount, target.TargetName & " (fixed)")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Each contribution is rounded to two decimals before it is added. Contributions of zero or
    ''' less after rounding are ignored, so they create no map entry and no rule name. Example:
    ''' 0.004 rounds to 0.00 and is dropped.
    ''' </summary>
    Private Shared Sub AddInvoiceBonus(ByVal invoiceBonusMap As Dictionary(Of Integer, Decimal), ByVal invoiceRuleMap As Dictionary(Of Integer, List(Of String)), ByVal invoiceId As Integer, ByVal amount As Decimal, ByVal ruleName As String)
        Dim roundedAmount As Decimal = Math.Round(amount, 2)
        If roundedAmount <= 0D Then
            Return
        End If

        If Not invoiceBonusMap.ContainsKey(invoiceId) Then
            invoiceBonusMap(invoiceId) = 0D
        End If

        ' Re-rounding the running sum keeps each stored value at two decimals, so the gross bonus
        ' sums those figures.
        invoiceBonusMap(invoiceId) = Math.Round(invoiceBonusMap(invoiceId) + roundedAmount, 2)
        If Not invoiceRuleMap.ContainsKey(invoiceId) Then
            invoiceRuleMap(invoiceId) = New List(Of String)()
        End If

        invoiceRuleMap(invoiceId).Add(ruleName)
    End Sub

    ''' <summary>
    ''' Returns the largest positive TargetAmount across rules and targets, or 0 when there is none.
    ''' Example: a rule target of 5000 and targets of 8000 and 0 give 8000.
    ''' </summary>
    Private Shared Function GetHighestTargetAmount(ByVal rules As List(Of BonusRuleRecord), ByVal targets As List(Of BonusTargetRecord)) As Decimal
        Dim targetValues As List(Of Decimal) = rules.Where(Function(item) item.TargetAmount > 0D).Select(Function(item) item.TargetAmount). _
            Concat(targets.Where(Function(item) item.TargetAmount > 0D).Select(Function(item) item.TargetAmount)). _
            ToList()
        If targetValues.Count = 0 Then
            Return 0D
        End If

        Return targetValues.Max()
    End Function

    ''' <summary>
    ''' Checks run in order and stop at the first failure, so the message shown reflects the
    ''' earliest missing field. A salesman id is required only when the rule is not applied to all
    ''' salesmen.
    ''' </summary>
    Private Shared Function ValidateRule(ByVal rule As BonusRuleRecord, ByRef validationMessage As String) As Boolean
        If rule Is Nothing Then
            validationMessage = "Rule details are missing."
            Return False
        End If

        If String.IsNullOrWhiteSpace(rule.RuleName) Then
            validationMessage = "Enter rule name."
            Return False
        End If

        If String.IsNullOrWhiteSpace(rule.RuleType) Then
            validationMessage = "Select rule type."
            Return False
        End If

        If String.IsNullOrWhiteSpace(rule.PeriodType) Then
            validationMessage = "Select period type."
            Return False
        End If

        If Not rule.ApplyToAllSalesPersons AndAlso rule.SalesPersonId <= 0 Then
            validationMessage = "Select salesman or enable global assignment."
            Return False
        End If

        validationMessage = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Same pattern as ValidateRule, and it also requires a positive TargetAmount, which
    ''' ApplyTargets and GetHighestTargetAmount rely on.
    ''' </summary>
    Private Shared Function ValidateTarget(ByVal target As BonusTargetRecord, ByRef validationMessage As String) As Boolean
        If target Is Nothing Then
            validationMessage = "Target details are missing."
            Return False
        End If

        If String.IsNullOrWhiteSpace(target.TargetName) Then
            validationMessage = "Enter target name."
            Return False
        End If

        If String.IsNullOrWhiteSpace(target.PeriodType) Then
            validationMessage = "Select period type."
            Return False
        End If

        If target.TargetAmount <= 0D Then
            validationMessage = "Target amount must be greater than zero."
            Return False
        End If

        If Not target.ApplyToAllSalesPersons AndAlso target.SalesPersonId <= 0 Then
            validationMessage = "Select salesman or enable global assignment."
            Return False
        End If

        validationMessage = Nothing
        Return True
    End Function

    Private Shared Function ValidatePeriod(ByVal periodType As String, ByVal fromDate As Date, ByVal toDate As Date, ByRef validationMessage As String) As Boolean
        If String.IsNullOrWhiteSpace(periodType) Then
            validationMessage = "Select period type."
            Return False
        End If

        ' Date.MinValue is treated as an unset date from the caller.
        If fromDate = Date.MinValue OrElse toDate = Date.MinValue Then
            validationMessage = "Select a valid date range."
            Return False
        End If

        ' Only the date parts are compared, so a range starting and ending on the same day is
        ' accepted whatever the times are.
        If fromDate.Date > toDate.Date Then
            validationMessage = "From date cannot be greater than to date."
            Return False
        End If

        validationMessage = Nothing
        Return True
    End Function
End Class
