''' <summary>
''' Coordinates point-of-sale work for one user's enterprise and branch. Lookups for customers,
''' products, sales persons and loyalty data are passed straight to repositories and services, while
''' saves, returns, exchanges and soft deletes are checked here first. Each save path runs the same
''' steps in order: reset each line's default discount from the stored product, validate the lines,
''' check header fields and payment, take the customer name and mobile from GetCustomers, persist
''' through the repository, then post loyalty. Exceptions from the loyalty step are discarded, so a
''' persisted invoice still reports success. Totals come from CalculateInvoiceTotal, which sums the
''' amount and tax already set on each line.
''' </summary>
Public Class SalesInvoiceService
    ''' <summary>
    ''' Each collaborator is created with New along with the service, so every service instance
    ''' holds its own repositories and services and no other state.
    ''' </summary>
    Private ReadOnly _repository As New SalesInvoiceRepository()
    Private ReadOnly _discountPolicyRepository As New SalesDiscountPolicyRepository()
    Private ReadOnly _branchSettingsService As New BranchSettingsService()
    Private ReadOnly _cashAccountService As New CashAccountService()
    Private ReadOnly _loyaltyService As New LoyaltyService()

    ''' <summary>
    ''' Customers are scoped to the user's enterprise and branch. The save methods also search this
    ''' list to get the name and mobile number stored on the invoice.
    ''' </summary>
    Public Function GetCustomers(currentUser As UserIdentity) As List(Of CustomerRecord)
        Return _repository.GetCustomers(currentUser.EnterpriseId, currentUser.BranchId)
    End Function

    ''' <summary>
    ''' Payment cash accounts come back as CustomerRecord items, taken entirely from
    ''' CashAccountService.
    ''' </summary>
    Public Function GetCashAccounts(currentUser As UserIdentity) As List(Of CustomerRecord)
        Return _cashAccountService.GetSalesPaymentCashAccounts(currentUser)
    End Function

    Public Function GetSalesPersons(currentUser As UserIdentity) As List(Of LookupItemRecord)
        ' A new EmployeeService is created on each call rather than held in a field.
        Dim employeeService As New EmployeeService()
        Return employeeService.GetSalesPersons(currentUser)
    End Function

    Public Function GetLoyaltyBalance(currentUser As UserIdentity, accountId As Integer) As LoyaltyBalanceRecord
        Return _loyaltyService.GetCustomerBalance(currentUser, accountId)
    End Function

    Public Function GetLoyaltyRule(currentUser As UserIdentity) As LoyaltyRuleRecord
        Return _loyaltyService.GetRule(currentUser)
    End Function

    ''' <summary>
    ''' The quote is priced on the total of the given lines (amount plus tax), so the lines passed
    ''' in must match the ones being saved. SaveInvoice calls this with its own lines to get the
    ''' points and the amount it stores.
    ''' </summary>
    Public Function GetLoyaltyRedemptionQuote(currentUser As UserIdentity, accountId As Integer, requestedPoints As Decimal, lines As List(Of SalesInvoiceLineRecord)) As LoyaltyRedemptionQuoteRecord
        Return _loyaltyService.GetRedemptionQuote(currentUser, accountId, CalculateInvoiceTotal(currentUser, lines), requestedPoints)
    End Function

    Public Function FindProductByBarcode(currentUser As UserIdentity, barcode As String) As SalesProductRecord
        ' A blank or whitespace-only barcode returns Nothing without a query. Otherwise the
        ' barcode is trimmed, so input padded with spaces still matches.
        If String.IsNullOrWhiteSpace(barcode) Then
            Return Nothing
        End If

        Return _repository.GetProductByBarcode(currentUser.EnterpriseId, currentUser.BranchId, barcode.Trim())
    End Function

    Public Function SearchProducts(currentUser As UserIdentity, searchTerm As String) As List(Of SalesProductRecord)
        ' A blank term gives an empty list, not Nothing, and never reaches the repository.
        If String.IsNullOrWhiteSpace(searchTerm) Then
            Return New List(Of SalesProductRecord)()
        End If

        Return _repository.SearchProducts(currentUser.EnterpriseId, currentUser.BranchId, searchTerm.Trim())
    End Function

    Public Function GetProduct(currentUser As UserIdentity, productId As Integer) As SalesProductRecord
        ' A zero or negative id returns Nothing without a query.
        If productId <= 0 Then
            Return Nothing
        End If

        Return _repository.GetProduct(currentUser.EnterpriseId, currentUser.BranchId, productId)
    End Function

    Public Function GetInvoiceHistory(currentUser As UserIdentity, isAdmin As Boolean, fromDate As Date?, toDate As Date?, searchText As String) As List(Of InvoiceHistoryRecord)
        Return _repository.GetInvoiceHistory(currentUser, isAdmin, fromDate, toDate, searchText)
    End Function

    Public Function GetDiscountPolicy() As SalesDiscountPolicyRecord
        Return _discountPolicyRepository.GetPolicy()
    End Function

    ''' <summary>
    ''' This overload checks nothing and returns whatever the repository finds. The ByRef overload
    ''' adds checks for existence, remaining lines and the return-days limit.
    ''' </summary>
    Public Function GetSalesInvoiceForReturn(currentUser As UserIdentity, invoiceNumber As String, Optional excludeReturnInvoiceId As Integer = 0) As SalesReturnSourceInvoiceRecord
        Return _repository.GetSalesInvoiceForReturn(currentUser, invoiceNumber, excludeReturnInvoiceId)
    End Function

    ''' <summary>
    ''' Checks run in order: the invoice must exist, must still have lines and, for
    ''' non-administrators, must fall within the branch's return-days limit. Any failure returns
    ''' Nothing with validationMessage set. On success the message stays Nothing.
    ''' </summary>
    Public Function GetSalesInvoiceForReturn(currentUser As UserIdentity, invoiceNumber As String, excludeReturnInvoiceId As Integer, ByRef validationMessage As String) As SalesReturnSourceInvoiceRecord
        validationMessage = Nothing

        Dim sourceInvoice = _repository.GetSalesInvoiceForReturn(currentUser, invoiceNumber, excludeReturnInvoiceId)
        If sourceInvoice Is Nothing Then
            validationMessage = "Sales invoice was not found."
            Return Nothing
        End If

        ' A missing or empty Lines collection is treated as an invoice that has been fully
        ' returned.
        If sourceInvoice.Lines Is Nothing OrElse sourceInvoice.Lines.Count = 0 Then
            validationMessage = "This invoice is already returned."
            Return Nothing
        End If

        Dim branchSettings = _branchSettingsService.GetCurrentBranchSettings(currentUser)
        ' The limit applies only when branch settings exist and the limit is positive. A zero or
        ' negative limit turns it off, and administrators are always exempt.
        If Not _branchSettingsService.IsAdministrator(currentUser) AndAlso branchSettings IsNot Nothing AndAlso branchSettings.SalesReturnDaysLimit > 0 Then
            ' Days are counted between calendar dates, ignoring the time of day. Example: with a
            ' limit of 7 and an invoice dated the 1st, the 8th gives 7 days and is allowed, while
            ' the 9th gives 8 and is rejected.
            Dim daysOld = (Date.Today - sourceInvoice.InvoiceDate.Date).TotalDays
            If daysOld > branchSettings.SalesReturnDaysLimit Then
                validationMessage = "Sales return is only allowed within " & branchSettings.SalesReturnDaysLimit.ToString() & " day(s) from invoice date."
                Return Nothing
            End If
        End If

        Return sourceInvoice
    End Function

    Public Function GetReturnInvoiceHistory(currentUser As UserIdentity, isAdmin As Boolean, fromDate As Date?, toDate As Date?, searchText As String) As List(Of InvoiceHistoryRecord)
        Return _repository.GetReturnInvoiceHistory(currentUser, isAdmin, fromDate, toDate, searchText)
    End Function

    Public Function GetReturnInvoiceById(currentUser As UserIdentity, invoiceId As Integer, isAdmin As Boolean) As SalesReturnInvoiceRecord
        Return _repository.GetReturnInvoiceById(currentUser, invoiceId, isAdmin)
    End Function

    ''' <summary>
    ''' Returns False without touching data when the id is not positive, the reason is blank, or the
    ''' branch's delete-date window rejects a non-administrator. Otherwise the repository's result
    ''' is returned.
    ''' </summary>
    Public Function SoftDeleteInvoice(currentUser As UserIdentity, invoiceId As Integer, deleteReason As String, isAdmin As Boolean) As Boolean
        If invoiceId <= 0 OrElse String.IsNullOrWhiteSpace(deleteReason) Then
            Return False
        End If

        ' The False argument selects the sales-invoice date lookup, not the return-invoice one.
        If Not CanDeleteInvoiceWithinLimit(currentUser, invoiceId, False) Then
            Return False
        End If

        Return _repository.SoftDeleteInvoice(currentUser, invoiceId, deleteReason, isAdmin)
    End Function

    ''' <summary>
    ''' Scanning a product already on the list adds one to that line's displayed quantity instead of
    ''' adding a duplicate line. Lines match by ProductId only, so another batch of the same product
    ''' merges into the existing line.
    ''' </summary>
    Public Sub AddOrIncrementLine(lines As List(Of SalesInvoiceLineRecord), product As SalesProductRecord)
        Dim normalizedBatchNo = NormalizeBatchNo(product.BatchNo)
        Dim normalizedExpiryDate = NormalizeNullableDate(product.ExpiryDate)
        Dim existing = lines.FirstOrDefault(Function(item) item.ProductId = product.ProductId)
        If existing IsNot Nothing Then
            ' Qty is held in base units: DisplayQty times the unit factor, with the factor floored
            ' at 1. Example: a line sold in a unit of factor 12 with DisplayQty 2 becomes
            ' DisplayQty 3 and Qty 36.
            Dim currentFactor = Math.Max(existing.SaleUnitFactor, 1D)
            existing.DisplayQty += 1D
            existing.Qty = Math.Round(existing.DisplayQty * currentFactor, 2)
            ' Batch and expiry from the scanned product only fill empty values; values already on
            ' the line are kept.
            existing.BatchNo = If(String.IsNullOrWhiteSpace(existing.BatchNo), normalizedBatchNo, existing.BatchNo)
            If Not existing.ExpiryDate.HasValue AndAlso normalizedExpiryDate.HasValue Then
                existing.ExpiryDate = normalizedExpiryDate
            End If
            Return
        End If

        ' The per-unit discount comes from the product's default percent. Example: a price of 250
        ' at 4 percent gives 10.00 off each unit.
        Dim discountPerUnit = Math.Round(product.SalePrice * (product.DiscountPercent / 100D), 2)
        ' A new line starts at one base unit with factor 1 and no bonus, using the product price
        ' as both BaseSalePrice and Rate. A missing or negative tax becomes 0, and a blank unit of
        ' measure becomes "Unit".
        lines.Add(New SalesInvoiceLineRecord() With {
            .ProductId = product.ProductId,
            .ProductName = product.ProductName,
            .Barcode = product.Barcode,
            .BatchNo = product.BatchNo,
            .ExpiryDate = product.ExpiryDate,
            .Qty = 1D,
            .DisplayQty = 1D,
            .BonusQty = 0D,
            .BonusDisplayQty = 0D,
            .TaxPercent = If(product.TaxPercent.HasValue, Math.Max(product.TaxPercent.Value, 0D), 0D),
            .BaseUnitOfMeasure = If(String.IsNullOrWhiteSpace(product.UnitOfMeasure), "Unit", product.UnitOfMeasure),
            .BaseSalePrice = product.SalePrice,
            .SaleUnitName = If(String.IsNullOrWhiteSpace(product.UnitOfMeasure), "Unit", product.UnitOfMeasure),
            .SaleUnitFactor = 1D,
            .Rate = product.SalePrice,
            .DefaultDiscountPercent = product.DiscountPercent,
            .DiscountPercent = product.DiscountPercent,
            .DiscountPerUnit = discountPerUnit,
            .MarketSalePrice = product.MarketSalePrice,
            .PurchasePrice = product.PurchasePrice,
            .QtyOnHand = product.QtyOnHand,
            .TrackInventory = product.TrackInventory,
            .IsServiceItem = product.IsServiceItem,
            .AlternateSaleUnit = product.AlternateSaleUnit,
            .AlternateSaleQty = product.AlternateSaleQty,
            .AlternateSalePrice = product.AlternateSalePrice
        })
    End Sub

    ''' <summary>
    ''' All checks run before anything is written. Each failure returns False with a message and
    ''' leaves savedInvoiceId unchanged. On success the invoice is stored with the approved points,
    ''' the redemption amount and the points estimated on the net payable.
    ''' </summary>
    Public Function SaveInvoice(currentUser As UserIdentity, accountId As Integer, paymentAccountId As Integer, salesPersonId As Integer, manualInvoiceNo As String, remarks As String, cashReceived As Decimal, requestedRedeemPoints As Decimal, lines As List(Of SalesInvoiceLineRecord), ByRef savedInvoiceId As Integer, ByRef validationMessage As String) As Boolean
        ' This must run before validation, because ValidateLines measures extra discount against
        ' the stored product's percent, not against any default sent with the lines.
        NormalizeLineDiscountDefaults(currentUser, lines)

        If Not ValidateLines(currentUser, lines, validationMessage) Then
            Return False
        End If
        If salesPersonId <= 0 Then
            validationMessage = "Select a sales person before saving the invoice."
            Return False
        End If

        ' Clears both bonus fields for users without bonus permission. ValidateLines only checks
        ' BonusQty, so this also resets a leftover BonusDisplayQty.
        If Not currentUser.AllowBonusItems Then
            For Each item In lines
                item.BonusQty = 0D
                item.BonusDisplayQty = 0D
            Next
        End If

        ' An account that is not in the branch's customer list, including ids of zero or less, is
        ' saved with an empty name and mobile number.
        Dim customer = GetCustomers(currentUser).FirstOrDefault(Function(item) item.AccountId = accountId)
        Dim customerName = If(customer Is Nothing, String.Empty, customer.Name)
        Dim customerMobileNo = If(customer Is Nothing, String.Empty, customer.MobileNo)
        Dim total = CalculateInvoiceTotal(currentUser, lines)
        Dim loyaltyQuote = GetLoyaltyRedemptionQuote(currentUser, accountId, requestedRedeemPoints, lines)
        ' The save is rejected only when points were requested and none were approved. A partial
        ' approval goes ahead with the approved amount.
        If requestedRedeemPoints > 0D AndAlso loyaltyQuote.ApprovedPoints <= 0D Then
            validationMessage = If(String.IsNullOrWhiteSpace(loyaltyQuote.ValidationMessage), "Requested loyalty redemption is not allowed.", loyaltyQuote.ValidationMessage)
            Return False
        End If

        ' The net payable never drops below zero. Example: a total of 500 with a 120 redemption
        ' gives 380. An account id of zero or less must then receive at least 380 in cash, while a
        ' real account may pay less.
        Dim invoiceNetPayable = Math.Max(total - loyaltyQuote.RedemptionAmount, 0D)
        If accountId <= 0 AndAlso cashReceived < invoiceNetPayable Then
            validationMessage = "Walk-in customer invoices require amount paid equal to or greater than the invoice total."
            Return False
        End If

        ' Earned points are estimated from the amount after redemption and stored with the
        ' invoice.
        Dim estimatedEarnedPoints = _loyaltyService.CalculateEarnedPoints(currentUser, accountId, invoiceNetPayable)
        savedInvoiceId = _repository.SaveInvoice(currentUser, accountId, paymentAccountId, salesPersonId, customerName, customerMobileNo, manualInvoiceNo, remarks, cashReceived, loyaltyQuote.ApprovedPoints, loyaltyQuote.RedemptionAmount, estimatedEarnedPoints, lines)
        ' Loyalty posting runs after the invoice is persisted. Any exception is discarded, so the
        ' call still returns True with the saved id.
        Try
            _loyaltyService.ProcessInvoice(currentUser, savedInvoiceId)
        Catch
        End Try
        validationMessage = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Passes returnInvoiceId 0 to the full overload, which normalizes the lines again itself.
    ''' </summary>
    Public Function SaveSalesReturn(currentUser As UserIdentity, sourceInvoiceId As Integer, accountId As Integer, manualInvoiceNo As String, remarks As String, lines As List(Of SalesInvoiceLineRecord), ByRef savedInvoiceId As Integer, ByRef validationMessage As String) As Boolean
        NormalizeLineDiscountDefaults(currentUser, lines)
        Return SaveSalesReturn(currentUser, 0, sourceInvoiceId, accountId, manualInvoiceNo, remarks, lines, savedInvoiceId, validationMessage)
    End Function

    ''' <summary>
    ''' Returns use the same line rules as sales, except the branch stock restriction. Line
    ''' validation runs before the source invoice check.
    ''' </summary>
    Public Function SaveSalesReturn(currentUser As UserIdentity, returnInvoiceId As Integer, sourceInvoiceId As Integer, accountId As Integer, manualInvoiceNo As String, remarks As String, lines As List(Of SalesInvoiceLineRecord), ByRef savedInvoiceId As Integer, ByRef validationMessage As String) As Boolean
        NormalizeLineDiscountDefaults(currentUser, lines)

        If Not ValidateLines(currentUser, lines, validationMessage) Then
            Return False
        End If
        If sourceInvoiceId <= 0 Then
            validationMessage = "Load a sales invoice before saving the return."
            Return False
        End If

        ' Uses the same customer lookup as SaveInvoice. No payment or cash check applies to a
        ' plain return.
        Dim customer = GetCustomers(currentUser).FirstOrDefault(Function(item) item.AccountId = accountId)
        Dim customerName = If(customer Is Nothing, String.Empty, customer.Name)
        Dim customerMobileNo = If(customer Is Nothing, String.Empty, customer.MobileNo)
        savedInvoiceId = _repository.SaveReturnInvoice(currentUser, returnInvoiceId, sourceInvoiceId, accountId, customerName, customerMobileNo, manualInvoiceNo, remarks, lines)
        ' Loyalty reversal uses the id the repository returned, and its failures are discarded as
        ' in SaveInvoice.
        Try
            _loyaltyService.ProcessReturn(currentUser, savedInvoiceId)
        Catch
        End Try
        validationMessage = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Saves a return against a source invoice together with a replacement sale in one repository
    ''' call that sets both ids. Unlike SaveSalesReturn, the source invoice is checked first, and
    ''' the sale needs at least one line, a sales person and a payment account. No loyalty
    ''' redemption is applied to the replacement sale.
    ''' </summary>
    Public Function SaveSalesReturnExchange(currentUser As UserIdentity, sourceInvoiceId As Integer, accountId As Integer, returnRemarks As String, returnLines As List(Of SalesInvoiceLineRecord), paymentAccountId As Integer, salesPersonId As Integer, saleRemarks As String, cashReceived As Decimal, replacementLines As List(Of SalesInvoiceLineRecord), ByRef savedReturnInvoiceId As Integer, ByRef savedSaleInvoiceId As Integer, ByRef validationMessage As String) As Boolean
        NormalizeLineDiscountDefaults(currentUser, returnLines)
        NormalizeLineDiscountDefaults(currentUser, replacementLines)

        If sourceInvoiceId <= 0 Then
            validationMessage = "Load a sales invoice before saving the exchange."
            Return False
        End If

        ' A Nothing or empty return list fails here with ValidateLines' general message, so every
        ' exchange returns at least one item.
        If Not ValidateLines(currentUser, returnLines, validationMessage) Then
            Return False
        End If

        ' This is checked separately so the message names replacement items rather than using
        ' ValidateLines' general text.
        If replacementLines Is Nothing OrElse replacementLines.Count = 0 Then
            validationMessage = "Add at least one replacement sale item."
            Return False
        End If

        If Not ValidateLines(currentUser, replacementLines, validationMessage) Then
            Return False
        End If

        If salesPersonId <= 0 Then
            validationMessage = "Select a sales person for the replacement sale."
            Return False
        End If

        If paymentAccountId <= 0 Then
            validationMessage = "Select a payment method for the replacement sale."
            Return False
        End If

        ' Both totals are line amount plus tax. Example: returning 300 and buying 450 leaves 150
        ' to pay. If the return is worth more, the net payable is 0, and no refund is worked out
        ' here.
        Dim returnTotal = CalculateSalesReturnTotal(currentUser, returnLines)
        Dim saleTotal = CalculateInvoiceTotal(currentUser, replacementLines)
        Dim netPayable = Math.Max(saleTotal - returnTotal, 0D)
        If accountId <= 0 AndAlso cashReceived < netPayable Then
            validationMessage = "Walk-in customer exchanges require amount received equal to or greater than the net payable."
            Return False
        End If

        Dim customer = GetCustomers(currentUser).FirstOrDefault(Function(item) item.AccountId = accountId)
        Dim customerName = If(customer Is Nothing, String.Empty, customer.Name)
        Dim customerMobileNo = If(customer Is Nothing, String.Empty, customer.MobileNo)
        ' Both saved ids come back through the repository call's ByRef arguments.
        _repository.SaveReturnExchange(currentUser, sourceInvoiceId, accountId, customerName, customerMobileNo, returnRemarks, returnLines, paymentAccountId, salesPersonId, saleRemarks, cashReceived, replacementLines, savedReturnInvoiceId, savedSaleInvoiceId)
        ' The return is posted to loyalty before the sale. Each call has its own Try, so a failure
        ' in the first does not skip the second.
        Try
            _loyaltyService.ProcessReturn(currentUser, savedReturnInvoiceId)
        Catch
        End Try
        Try
            _loyaltyService.ProcessInvoice(currentUser, savedSaleInvoiceId)
        Catch
        End Try
        validationMessage = Nothing
        Return True
    End Function

    Public Function GetInvoiceSerialId(currentUser As UserIdentity, invoiceId As Integer) As Integer
        ' Returns 0 for a missing user or a non-positive id instead of querying.
        If currentUser Is Nothing OrElse invoiceId <= 0 Then
            Return 0
        End If

        Return _repository.GetInvoiceSerialId(currentUser.EnterpriseId, currentUser.BranchId, invoiceId)
    End Function

    Private Function NormalizeUnitName(value As String) As String
        Dim normalized = If(value, String.Empty).Trim()
        Return If(String.IsNullOrWhiteSpace(normalized), "Unit", normalized)
    End Function
    Private Function NormalizeBatchNo(value As String) As String
        ' Nothing becomes an empty string, and surrounding spaces are removed, so comparisons with
        ' IsNullOrWhiteSpace treat both alike.
        Dim normalized = If(value, String.Empty).Trim()
        Return normalized
    End Function

    ''' <summary>
    ''' Drops the time part so expiry dates compare by day. Nothing stays Nothing.
    ''' </summary>
    Private Function NormalizeNullableDate(value As Date?) As Date?
        If Not value.HasValue Then
            Return Nothing
        End If

        Return value.Value.Date
    End Function

    ''' <summary>
    ''' Mirrors SoftDeleteInvoice, with True selecting the return-invoice date lookup.
    ''' </summary>
    Public Function SoftDeleteReturnInvoice(currentUser As UserIdentity, invoiceId As Integer, deleteReason As String, isAdmin As Boolean) As Boolean
        If invoiceId <= 0 OrElse String.IsNullOrWhiteSpace(deleteReason) Then
            Return False
        End If

        If Not CanDeleteInvoiceWithinLimit(currentUser, invoiceId, True) Then
            Return False
        End If

        Return _repository.SoftDeleteReturnInvoice(currentUser, invoiceId, deleteReason, isAdmin)
    End Function
    ''' <summary>
    ''' Sums the Amount and TaxAmount already stored on each line and rounds the result to two
    ''' decimals. Nothing is recomputed from Qty or Rate here, and a Nothing list totals 0.
    ''' </summary>
    Public Function CalculateInvoiceTotal(currentUser As UserIdentity, lines As List(Of SalesInvoiceLineRecord)) As Decimal
        Dim items = If(lines, New List(Of SalesInvoiceLineRecord)())
        Return Math.Round(items.Sum(Function(line) line.Amount + line.TaxAmount), 2)
    End Function

    ''' <summary>
    ''' Uses the same formula as CalculateInvoiceTotal and serves as the return side of an exchange.
    ''' </summary>
    Public Function CalculateSalesReturnTotal(currentUser As UserIdentity, lines As List(Of SalesInvoiceLineRecord)) As Decimal
        Dim items = If(lines, New List(Of SalesInvoiceLineRecord)())
        Return Math.Round(items.Sum(Function(line) line.Amount + line.TaxAmount), 2)
    End Function
    ''' <summary>
    ''' Administrators skip the check entirely. For everyone else, the invoice date is read with a
    ''' type code chosen by isReturn and judged against the branch's deletion window. The message
    ''' from that check is discarded, so callers only see False.
    ''' </summary>
    Private Function CanDeleteInvoiceWithinLimit(currentUser As UserIdentity, invoiceId As Integer, isReturn As Boolean) As Boolean
        If _branchSettingsService.IsAdministrator(currentUser) Then
            Return True
        End If

        Dim invoiceDate = _repository.GetInvoiceDate(currentUser, invoiceId, If(isReturn, 5, 4))
        Dim message As String = Nothing
        Return _branchSettingsService.CanDeleteTransactionDate(currentUser, invoiceDate, message)
    End Function
    ''' <summary>
    ''' Checks every line and stops at the first failure, setting validationMessage. It returns True
    ''' only when all lines pass. The discount policy is loaded before the empty check, so it is
    ''' read even for an empty list.
    ''' </summary>
    Private Function ValidateLines(currentUser As UserIdentity, lines As List(Of SalesInvoiceLineRecord), ByRef validationMessage As String) As Boolean
        Dim policy = _discountPolicyRepository.GetPolicy()
        If lines Is Nothing OrElse lines.Count = 0 Then
            validationMessage = "Add at least one product line before saving the invoice."
            Return False
        End If

        Dim branchSettings = _branchSettingsService.GetCurrentBranchSettings(currentUser)
        ' Without branch settings the stock restriction is off.
        Dim restrictSalesToAvailableQty = branchSettings IsNot Nothing AndAlso branchSettings.RestrictSalesToAvailableQty

        For Each lineItem In lines
            If lineItem.Qty <= 0D Then
                validationMessage = "Each product line must have a quantity greater than zero."
                Return False
            End If

            If lineItem.BonusQty < 0D Then
                validationMessage = "Bonus quantity cannot be negative."
                Return False
            End If

            If lineItem.BonusQty > 0D AndAlso Not currentUser.AllowBonusItems Then
                validationMessage = "You are not allowed to add bonus items."
                Return False
            End If

            ' Applies only when the branch restricts sales to available stock and the item tracks
            ' inventory. Return lines (ReturnableQty above zero) add stock and are not restricted.
            If restrictSalesToAvailableQty AndAlso lineItem.ReturnableQty <= 0D AndAlso lineItem.TrackInventory AndAlso lineItem.QtyOnHand <= 0D Then
                validationMessage = "Only items with available quantity can be sold."
                Return False
            End If

            ' For restricted sale lines, the line's TotalStockQty must not exceed QtyOnHand.
            If restrictSalesToAvailableQty AndAlso lineItem.ReturnableQty <= 0D AndAlso lineItem.TrackInventory AndAlso lineItem.TotalStockQty > lineItem.QtyOnHand Then
                validationMessage = "Sale quantity cannot be greater than available quantity for one or more items."
                Return False
            End If

            If lineItem.Rate < 0D OrElse lineItem.DiscountPerUnit < 0D Then
                validationMessage = "Rates and discounts cannot be negative."
                Return False
            End If

            ' A discount equal to the rate is allowed, which leaves a net price of zero before the
            ' margin check below.
            If lineItem.DiscountPerUnit > lineItem.Rate Then
                validationMessage = "Discount per unit cannot be greater than the sale rate."
                Return False
            End If

            ' Only discount above the product's stored default counts against the user's limit.
            ' Example: with a default of 5 and a limit of 5, a line at 12 has 7 extra and is
            ' rejected, while a line at 10 passes.
            Dim baselineDiscountPercent = GetBaselineDiscountPercent(currentUser, lineItem)
            Dim enteredAdditionalDiscountPercent = Math.Max(Math.Round(lineItem.DiscountPercent, 2) - baselineDiscountPercent, 0D)
            If enteredAdditionalDiscountPercent > currentUser.MaxSalesDiscountPercent Then
                validationMessage = "Additional discount percent exceeds the allowed limit for your login."
                Return False
            End If

            ' The margin floor applies only when extra discount was entered. Example: a purchase
            ' price of 100 with a 20 percent minimum margin requires 120. A rate of 150 less 35
            ' nets 115 and fails, while 150 less 30 nets 120 and passes.
            Dim requiredSalePrice = Math.Round(lineItem.PurchasePrice * (1D + (policy.MinimumMarginPercent / 100D)), 2)
            If enteredAdditionalDiscountPercent > 0D AndAlso Math.Round(lineItem.Rate - lineItem.DiscountPerUnit, 2) < requiredSalePrice Then
                validationMessage = "Discount percent would reduce one or more items below cost plus the required margin."
                Return False
            End If

            ' Lines with ReturnableQty above zero are return lines, and their quantity is capped
            ' at what can still be returned.
            If lineItem.ReturnableQty > 0D AndAlso lineItem.Qty > lineItem.ReturnableQty Then
                validationMessage = "Return quantity cannot be greater than the sold quantity for one or more items."
                Return False
            End If
        Next

        validationMessage = Nothing
        Return True
    End Function
    ''' <summary>
    ''' Overwrites each line's DefaultDiscountPercent with the baseline worked out on the server, so
    ''' any default that came with the line is ignored. A missing user or an empty list is left as
    ''' it is.
    ''' </summary>
    Private Sub NormalizeLineDiscountDefaults(currentUser As UserIdentity, lines As List(Of SalesInvoiceLineRecord))
        If currentUser Is Nothing OrElse lines Is Nothing OrElse lines.Count = 0 Then
            Return
        End If

        For Each lineItem In lines
            lineItem.DefaultDiscountPercent = GetBaselineDiscountPercent(currentUser, lineItem)
        Next
    End Sub

    Private Function GetBaselineDiscountPercent(currentUser As UserIdentity, lineItem As SalesInvoiceLineRecord) As Decimal
        If lineItem Is Nothing Then Return 0D
        Dim baselineDiscountPercent = 0D
        If lineItem.ProductId > 0 Then
            Dim product = _repository.GetProduct(currentUser.EnterpriseId, currentUser.BranchId, lineItem.ProductId)
            If product IsNot Nothing Then
                baselineDiscountPercent = Math.Max(Math.Round(product.DiscountPercent, 2), 0D)
            End If
        End If
        If baselineDiscountPercent > Math.Round(lineItem.DiscountPercent, 2) Then
            baselineDiscountPercent = Math.Round(lineItem.DiscountPercent, 2)
        End If
        Return baselineDiscountPercent
    End Function

End Class
