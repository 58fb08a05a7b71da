Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports System.Globalization
Imports System.Linq

''' <summary>
''' Every query is scoped to the caller's EnterpriseId and BranchId. Rows are soft-deleted through
''' Deleted, and reads skip Deleted=1.
''' </summary>
Public Class LoyaltyRepository

    ''' <summary>
    ''' When several non-deleted rules exist, the highest Id wins. GetExistingRuleId uses the same
    ''' ordering, so SaveRule updates the row this method reads.
    ''' </summary>
    Public Function GetRule(ByVal currentUser As UserIdentity) As LoyaltyRuleRecord
        ' Each public method opens its own connection from DatabaseFactory and disposes it when
        ' its Using block ends. The class declares no fields, so every call works only from its
        ' arguments and the current database rows.
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(
                "SELECT TOP 1 Id, RuleName, IsActive, PointsPerAmount, AmountPerPointStep, FixedPointsPerInvoice, MinimumInvoiceAmount, PointsExpiryDays, RedemptionValuePerPoint, MinimumRedemptionPoints, MaximumRedemptionAmountPerInvoice, EnableTierBenefits, SpecialBonusPoints, SpecialBonusProductId, SpecialBonusCategory, SpecialBonusStartDate, SpecialBonusEndDate, LoginId, EntryTime, ModifiedBy, ModifiedTime " &
                "FROM LoyaltyRules WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND ISNULL(Deleted,0)=0 ORDER BY Id DESC",
                connection)

                ' EnterpriseId and BranchId from the caller's identity are bound as parameters on
                ' every query in this class. Rows of other enterprises or branches are never read
                ' or written through these methods.
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                connection.Open()

                Using reader As SqlDataReader = command.ExecuteReader()
                    If reader.Read() Then
                        ' Returning from inside the nested Using blocks still disposes the reader,
                        ' the command and then the connection, innermost first. The caller
                        ' receives a detached record that holds no database resources.
                        Return MapRule(reader)
                    End If
                End Using
            End Using
        End Using

        ' The fallback is not persisted and has RuleId 0, so saving it goes down the insert path.
        ' It is inactive, with 1 point per 100 of amount and 365-day expiry.
        Return New LoyaltyRuleRecord With {
            .RuleName = "Default Loyalty Rule",
            .IsActive = False,
            .PointsPerAmount = 1D,
            .AmountPerPointStep = 100D,
            .FixedPointsPerInvoice = 0D,
            .MinimumInvoiceAmount = 0D,
            .PointsExpiryDays = 365,
            .RedemptionValuePerPoint = 1D,
            .MinimumRedemptionPoints = 100D,
            .MaximumRedemptionAmountPerInvoice = 0D,
            .EnableTierBenefits = False,
            .SpecialBonusPoints = 0D
        }
    End Function

    ''' <summary>
    ''' A RuleId of 0 falls back to the branch's current rule. Saving therefore keeps updating one
    ''' row instead of adding a new rule on every save.
    ''' </summary>
    Public Function SaveRule(ByVal currentUser As UserIdentity, ByVal rule As LoyaltyRuleRecord) As Integer
        ' A positive RuleId on the incoming record is trusted as the target row. Otherwise the
        ' lookup repeats GetRule's ordering and yields the newest non-deleted Id, or 0 when the
        ' branch has none.
        Dim ruleId As Integer = If(rule.RuleId > 0, rule.RuleId, GetExistingRuleId(currentUser))

        ' Zero means no non-deleted rule exists for this enterprise and branch. That is the case
        ' when GetRule returned its unsaved fallback, so control falls through to the INSERT
        ' below.
        If ruleId > 0 Then
            Using connection As SqlConnection = DatabaseFactory.CreateConnection()
                Using command As New SqlCommand(
                    "UPDATE LoyaltyRules SET RuleName=@RuleName, IsActive=@IsActive, PointsPerAmount=@PointsPerAmount, " &
                    "AmountPerPointStep=@AmountPerPointStep, FixedPointsPerInvoice=@FixedPointsPerInvoice, " &
                    "MinimumInvoiceAmount=@MinimumInvoiceAmount, PointsExpiryDays=@PointsExpiryDays, " &
                    "RedemptionValuePerPoint=@RedemptionValuePerPoint, MinimumRedemptionPoints=@MinimumRedemptionPoints, " &
                    "MaximumRedemptionAmountPerInvoice=@MaximumRedemptionAmountPerInvoice, EnableTierBenefits=@EnableTierBenefits, " &
                    "SpecialBonusPoints=@SpecialBonusPoints, SpecialBonusProductId=@SpecialBonusProductId, " &
                    "SpecialBonusCategory=@SpecialBonusCategory, SpecialBonusStartDate=@SpecialBonusStartDate, " &
                    "SpecialBonusEndDate=@SpecialBonusEndDate, ModifiedBy=@ModifiedBy, ModifiedTime=@ModifiedTime, Deleted=0 " &
                    "WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND Id=@Id",
                    connection)

                    ' The UPDATE also sets Deleted=0, so saving against a soft-deleted Id restores
                    ' it.
                    BindRuleParameters(command, currentUser, rule, ruleId, False)
                    ' All parameters are bound before the connection opens. Binding needs no live
                    ' connection, so this keeps the connection open only for the single statement.
                    connection.Open()
                    ' The row count from ExecuteNonQuery is discarded. The method reports ruleId
                    ' whether the UPDATE touched one row or none.
                    command.ExecuteNonQuery()
                End Using
            End Using

            ' The caller gets back the Id the UPDATE targeted. This is either the one it passed in
            ' or the branch's current rule.
            Return ruleId
        End If

        ' Ids are per enterprise and branch, taken as MAX(Id)+1 rather than from an identity
        ' column.
        Dim newId As Integer = GetNextId("LoyaltyRules", currentUser.EnterpriseId, currentUser.BranchId)
        ' GetNextId ran on its own connection before this one is created. The Id lookup and the
        ' INSERT are two separate commands with no transaction spanning them. GetNextId does not
        ' filter on Deleted, so Ids of soft-deleted rules are not handed out again. For example,
        ' with rows 1 to 3 all deleted, the new rule gets Id 4.
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(
                "INSERT INTO LoyaltyRules (EnterpriseId, BranchId, Id, RuleName, IsActive, PointsPerAmount, AmountPerPointStep, " &
                "FixedPointsPerInvoice, MinimumInvoiceAmount, PointsExpiryDays, RedemptionValuePerPoint, MinimumRedemptionPoints, " &
                "MaximumRedemptionAmountPerInvoice, EnableTierBenefits, SpecialBonusPoints, SpecialBonusProductId, SpecialBonusCategory, " &
                "SpecialBonusStartDate, SpecialBonusEndDate, LoginId, EntryTime, ModifiedBy, ModifiedTime, Deleted) " &
                "VALUES (@EnterpriseId, @BranchId, @Id, @RuleName, @IsActive, @PointsPerAmount, @AmountPerPointStep, @FixedPointsPerInvoice, " &
                "@MinimumInvoiceAmount, @PointsExpiryDays, @RedemptionValuePerPoint, @MinimumRedemptionPoints, @MaximumRedemptionAmountPerInvoice, " &
                "@EnableTierBenefits, @SpecialBonusPoints, @SpecialBonusProductId, @SpecialBonusCategory, @SpecialBonusStartDate, @SpecialBonusEndDate, " &
                "@LoginId, @EntryTime, @ModifiedBy, @ModifiedTime, 0)",
                connection)

                ' Passing True adds @LoginId and @EntryTime, which the INSERT text references.
                ' Without them SQL Server rejects the statement because those variables are
                ' undeclared.
                BindRuleParameters(command, currentUser, rule, newId, True)
                connection.Open()
                command.ExecuteNonQuery()
            End Using
        End Using

        ' Returning newId lets the caller store it as RuleId. The next save then takes the UPDATE
        ' path for the same row.
        Return newId
    End Function

    ''' <summary>
    ''' All non-deleted tiers, inactive ones included, in ascending threshold order. Callers filter
    ''' on IsActive themselves.
    ''' </summary>
    Public Function GetTiers(ByVal currentUser As UserIdentity) As List(Of LoyaltyTierRecord)
        ' The list starts empty, so a branch without tiers gets an empty list rather than Nothing.
        Dim tiers As New List(Of LoyaltyTierRecord)()
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(
                "SELECT Id, TierName, MinLifetimeSales, MinPointsBalance, EarnMultiplier, RedemptionMultiplier, IsActive " &
                "FROM LoyaltyTiers WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND ISNULL(Deleted,0)=0 ORDER BY MinLifetimeSales, MinPointsBalance",
                connection)

                ' This query sorts by MinLifetimeSales and then MinPointsBalance. Two tiers with
                ' the same sales threshold therefore appear in ascending points-threshold order.
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                connection.Open()

                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        ' Each column is converted without a DBNull check. A NULL in a numeric or
                        ' boolean column makes Convert throw. A NULL TierName becomes an empty
                        ' string, because Convert.ToString returns that for DBNull.
                        tiers.Add(New LoyaltyTierRecord With {
                            .TierId = Convert.ToInt32(reader("Id"), CultureInfo.InvariantCulture),
                            .TierName = Convert.ToString(reader("TierName"), CultureInfo.InvariantCulture),
                            .MinLifetimeSales = Convert.ToDecimal(reader("MinLifetimeSales"), CultureInfo.InvariantCulture),
                            .MinPointsBalance = Convert.ToDecimal(reader("MinPointsBalance"), CultureInfo.InvariantCulture),
                            .EarnMultiplier = Convert.ToDecimal(reader("EarnMultiplier"), CultureInfo.InvariantCulture),
                            .RedemptionMultiplier = Convert.ToDecimal(reader("RedemptionMultiplier"), CultureInfo.InvariantCulture),
                            .IsActive = Convert.ToBoolean(reader("IsActive"), CultureInfo.InvariantCulture)
                        })
                    End While
                End Using
            End Using
        End Using

        ' The tiers are returned in query order. ResolveTierName re-sorts them itself, so it does
        ' not depend on this order.
        Return tiers
    End Function

    ''' <summary>
    ''' Replaces the whole tier set. Every existing tier is soft-deleted, then the list is inserted
    ''' again, dropping entries with blank names. Disposing the transaction without Commit rolls it
    ''' back, so a failed insert leaves the previous tiers in place.
    ''' </summary>
    Public Sub SaveTiers(ByVal currentUser As UserIdentity, ByVal tiers As List(Of LoyaltyTierRecord))
        ' One connection carries the soft delete and every insert, so all of them can join a
        ' single local transaction.
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            ' BeginTransaction needs an open connection, so Open must come first.
            connection.Open()
            ' The transaction object is passed to each SqlCommand below. A command on this
            ' connection without it would be refused while the transaction is pending.
            Using transaction As SqlTransaction = connection.BeginTransaction()
                Using softDeleteCmd As New SqlCommand(
                    "UPDATE LoyaltyTiers SET Deleted=1 WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId",
                    connection,
                    transaction)
                    softDeleteCmd.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                    softDeleteCmd.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                    ' This UPDATE marks every tier row of the branch, including rows already
                    ' deleted by earlier saves. Old rows stay in the table and only drop out of
                    ' reads. If the list below is empty, the branch ends up with no active tiers
                    ' once the transaction commits.
                    softDeleteCmd.ExecuteNonQuery()
                End Using

                ' Ids restart at 1 on every save and follow list order, so a tier's Id changes
                ' whenever the list is reordered or an entry is dropped. Do not keep tier Ids
                ' elsewhere.
                Dim nextId As Integer = 1
                ' Blank and whitespace-only names are skipped and do not use up an Id. For
                ' example, the list Silver, blank, Gold is stored as Silver with Id 1 and Gold
                ' with Id 2.
                For Each tier In tiers.Where(Function(item) Not String.IsNullOrWhiteSpace(item.TierName))
                    Using tierCmd As New SqlCommand(
                        "INSERT INTO LoyaltyTiers (EnterpriseId, BranchId, Id, TierName, MinLifetimeSales, MinPointsBalance, " &
                        "EarnMultiplier, RedemptionMultiplier, IsActive, LoginId, EntryTime, ModifiedBy, ModifiedTime, Deleted) " &
                        "VALUES (@EnterpriseId, @BranchId, @Id, @TierName, @MinLifetimeSales, @MinPointsBalance, @EarnMultiplier, " &
                        "@RedemptionMultiplier, @IsActive, @LoginId, @EntryTime, @ModifiedBy, @ModifiedTime, 0)",
                        connection,
                        transaction)
                        tierCmd.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                        tierCmd.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                        tierCmd.Parameters.AddWithValue("@Id", nextId)
                        ' The filter above has already excluded Nothing and blank names, so Trim
                        ' always has a string to work on. Surrounding spaces are not stored.
                        tierCmd.Parameters.AddWithValue("@TierName", tier.TierName.Trim())
                        ' Thresholds and multipliers are stored exactly as given, with no
                        ' clamping. This differs from the way BindRuleParameters treats rule
                        ' values.
                        tierCmd.Parameters.AddWithValue("@MinLifetimeSales", tier.MinLifetimeSales)
                        tierCmd.Parameters.AddWithValue("@MinPointsBalance", tier.MinPointsBalance)
                        tierCmd.Parameters.AddWithValue("@EarnMultiplier", tier.EarnMultiplier)
                        tierCmd.Parameters.AddWithValue("@RedemptionMultiplier", tier.RedemptionMultiplier)
                        tierCmd.Parameters.AddWithValue("@IsActive", tier.IsActive)
                        tierCmd.Parameters.AddWithValue("@LoginId", currentUser.UserId)
                        ' EntryTime and ModifiedTime each call DateTime.Now separately. They come
                        ' from the web server's local clock, not the database clock.
                        tierCmd.Parameters.AddWithValue("@EntryTime", DateTime.Now)
                        tierCmd.Parameters.AddWithValue("@ModifiedBy", currentUser.UserId)
                        tierCmd.Parameters.AddWithValue("@ModifiedTime", DateTime.Now)
                        tierCmd.ExecuteNonQuery()
                    End Using

                    ' The counter advances only after a row has been inserted. The stored Ids are
                    ' therefore 1, 2, 3 and so on, with no gaps.
                    nextId += 1
                Next

                ' Commit is the last step. An exception anywhere above skips it, and disposing the
                ' transaction undoes the soft delete together with any inserts already made.
                transaction.Commit()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' EarnedPoints counts only positive Earn/BonusEarn rows. RedeemedPoints and ExpiredPoints are
    ''' reported as positive magnitudes. AdjustedPoints keeps the sign of ManualAdjust,
    ''' RedeemRestore and ReturnReverse rows. LifetimeSales sums the totals of all non-deleted sale
    ''' invoices and is not reduced by returns.
    ''' </summary>
    Public Function GetCustomerBalance(ByVal currentUser As UserIdentity, ByVal accountId As Integer) As LoyaltyBalanceRecord
        ' A single statement computes every category sum through correlated subqueries against
        ' LoyaltyLedger and Invoice01. All of them are keyed on the account row's own enterprise,
        ' branch and Id.
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(
                "SELECT a.Id AS AccountId, " &
                "a.Name AS CustomerName, " &
                "ISNULL((SELECT SUM(CASE WHEN ll.PointsDelta > 0 AND ll.TransactionType IN ('Earn','BonusEarn') THEN ll.PointsDelta ELSE 0 END) FROM LoyaltyLedger ll WHERE ll.EnterpriseId=a.EnterpriseId AND ll.BranchId=a.BranchId AND ll.AccountId=a.Id AND ISNULL(ll.Deleted,0)=0),0) AS EarnedPoints, " &
                "ISNULL((SELECT SUM(CASE WHEN ll.PointsDelta < 0 AND ll.TransactionType='Redeem' THEN ABS(ll.PointsDelta) ELSE 0 END) FROM LoyaltyLedger ll WHERE ll.EnterpriseId=a.EnterpriseId AND ll.BranchId=a.BranchId AND ll.AccountId=a.Id AND ISNULL(ll.Deleted,0)=0),0) AS RedeemedPoints, " &
                "ISNULL((SELECT SUM(CASE WHEN ll.PointsDelta < 0 AND ll.TransactionType='Expire' THEN ABS(ll.PointsDelta) ELSE 0 END) FROM LoyaltyLedger ll WHERE ll.EnterpriseId=a.EnterpriseId AND ll.BranchId=a.BranchId AND ll.AccountId=a.Id AND ISNULL(ll.Deleted,0)=0),0) AS ExpiredPoints, " &
                "ISNULL((SELECT SUM(CASE WHEN ll.TransactionType IN ('ManualAdjust','RedeemRestore','ReturnReverse') THEN ll.PointsDelta ELSE 0 END) FROM LoyaltyLedger ll WHERE ll.EnterpriseId=a.EnterpriseId AND ll.BranchId=a.BranchId AND ll.AccountId=a.Id AND ISNULL(ll.Deleted,0)=0),0) AS AdjustedPoints, " &
                "ISNULL((SELECT SUM(i.Total) FROM Invoice01 i WHERE i.EnterpriseId=a.EnterpriseId AND i.BranchId=a.BranchId AND i.AccountId=a.Id AND i.InvoiceType=4 AND ISNULL(i.Deleted,0)=0),0) AS LifetimeSales, " &
                "(SELECT MAX(ll.EntryDate) FROM LoyaltyLedger ll WHERE ll.EnterpriseId=a.EnterpriseId AND ll.BranchId=a.BranchId AND ll.AccountId=a.Id AND ISNULL(ll.Deleted,0)=0) AS LastActivityDate " &
                "FROM Accounts a WHERE a.EnterpriseId=@EnterpriseId AND a.BranchId=@BranchId AND a.Id=@AccountId",
                connection)

                ' Only the Accounts lookup uses these parameters. The subqueries reuse
                ' a.EnterpriseId and a.BranchId from the matched account row.
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@AccountId", accountId)
                connection.Open()

                ' At most one Accounts row can match, since the filter fixes EnterpriseId,
                ' BranchId and Id, so only the first Read is used.
                Using reader As SqlDataReader = command.ExecuteReader()
                    ' An unknown account still yields a record carrying the requested Id, with
                    ' zero points and no tier.
                    If Not reader.Read() Then
                        Return New LoyaltyBalanceRecord() With {.AccountId = accountId}
                    End If

                    ' Each sum is wrapped in ISNULL, so an account with no ledger rows reads 0
                    ' rather than DBNull. LastActivityDate is not wrapped, which is why it alone
                    ' is checked for DBNull here. For example, rows Earn +100, Redeem −40, Expire
                    ' −20 and ManualAdjust −10 give Earned 100, Redeemed 40, Expired 20 and
                    ' Adjusted −10.
                    Dim balance As New LoyaltyBalanceRecord() With {
                        .AccountId = Convert.ToInt32(reader("AccountId"), CultureInfo.InvariantCulture),
                        .CustomerName = Convert.ToString(reader("CustomerName"), CultureInfo.InvariantCulture),
                        .EarnedPoints = Convert.ToDecimal(reader("EarnedPoints"), CultureInfo.InvariantCulture),
                        .RedeemedPoints = Convert.ToDecimal(reader("RedeemedPoints"), CultureInfo.InvariantCulture),
                        .ExpiredPoints = Convert.ToDecimal(reader("ExpiredPoints"), CultureInfo.InvariantCulture),
                        .AdjustedPoints = Convert.ToDecimal(reader("AdjustedPoints"), CultureInfo.InvariantCulture),
                        .LifetimeSales = Convert.ToDecimal(reader("LifetimeSales"), CultureInfo.InvariantCulture),
                        .LastActivityDate = If(reader("LastActivityDate") Is DBNull.Value, CType(Nothing, Date?), Convert.ToDateTime(reader("LastActivityDate"), CultureInfo.InvariantCulture))
                    }
                    ' Available points come from a separate query over all transaction types
                    ' rather than from the category sums above. The tier is then resolved from
                    ' that floored balance.
                    balance.AvailablePoints = GetAvailablePoints(currentUser, accountId)
                    ' GetAvailablePoints runs on a second connection while this reader is still
                    ' open on the first. For the rows in the example above, it sums 100 − 40 − 20
                    ' − 10 = 30. ResolveTierName then reloads the tiers through GetTiers and
                    ' matches them against LifetimeSales and that balance of 30.
                    balance.TierName = ResolveTierName(currentUser, balance.LifetimeSales, balance.AvailablePoints)
                    Return balance
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Each customer costs several extra round trips: the balance, the available points and a tier
    ''' reload. The list is capped at the 300 customers returned by GetCustomerOptions and sorted by
    ''' available points, highest first.
    ''' </summary>
    Public Function GetBalances(ByVal currentUser As UserIdentity, ByVal keyword As String) As List(Of LoyaltyBalanceRecord)
        ' Passing Nothing or a blank keyword returns the first 300 customers by name. Every other
        ' part of this method depends on that capped list.
        Dim customers = GetCustomerOptions(currentUser, keyword)
        ' GetCustomerBalance keeps the requested AccountId even when the account is missing, so
        ' the Where only drops customers whose AccountId is 0 or negative. Ties on points are
        ' broken by name. For example, A with 50, B with 50 and C with 80 come out as C, A, B.
        Return customers.Select(Function(item) GetCustomerBalance(currentUser, item.AccountId)) _
            .Where(Function(item) item.AccountId > 0) _
            .OrderByDescending(Function(item) item.AvailablePoints) _
            .ThenBy(Function(item) item.CustomerName) _
            .ToList()
    End Function

    ''' <summary>
    ''' Returns at most the 500 newest rows that match. Each supplied filter adds an AND clause, and
    ''' the keyword is matched against the customer name, the transaction type, and both source
    ''' invoice ids as text.
    ''' </summary>
    Public Function GetLedger(ByVal currentUser As UserIdentity, ByVal fromDate As Date?, ByVal toDate As Date?, ByVal accountId As Integer?, ByVal keyword As String) As List(Of LoyaltyLedgerRecord)
        ' The base text ends in a space so that each appended AND clause joins cleanly. Every join
        ' is a LEFT JOIN, so a ledger row still appears when its account, invoice or login is
        ' missing, with ISNULL supplying '' or 0. Logins is joined on EnterpriseId and LoginId
        ' only, not on BranchId. TOP 500 applies after the final ORDER BY.
        Dim sql As String = "SELECT TOP 500 ll.Id, ll.EntryDate, ll.AccountId, ISNULL(a.Name,'') AS CustomerName, ll.TransactionType, " &
                            "ll.PointsDelta, ll.MonetaryValue, ll.BalanceAfter, ll.SourceInvoiceId, ISNULL(src.SerialId,0) AS SourceInvoiceSerialId, " &
                            "ll.SourceReturnInvoiceId, ISNULL(r.SerialId,0) AS SourceReturnSerialId, ll.Remarks, ll.ExpiryDate, ll.IsExpired, " &
                            "ll.LoginId, ISNULL(l.LoginName,'') AS LoginName, ll.EntryTime " &
                            "FROM LoyaltyLedger ll " &
                            "LEFT JOIN Accounts a ON a.EnterpriseId=ll.EnterpriseId AND a.BranchId=ll.BranchId AND a.Id=ll.AccountId " &
                            "LEFT JOIN Invoice01 src ON src.EnterpriseId=ll.EnterpriseId AND src.BranchId=ll.BranchId AND src.Id=ll.SourceInvoiceId " &
                            "LEFT JOIN Invoice01 r ON r.EnterpriseId=ll.EnterpriseId AND r.BranchId=ll.BranchId AND r.Id=ll.SourceReturnInvoiceId " &
                            "LEFT JOIN Logins l ON l.EnterpriseId=ll.EnterpriseId AND l.LoginId=ll.LoginId " &
                            "WHERE ll.EnterpriseId=@EnterpriseId AND ll.BranchId=@BranchId AND ISNULL(ll.Deleted,0)=0 "
        Dim entries As New List(Of LoyaltyLedgerRecord)()

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            ' CommandText is assigned only after every clause has been appended. Each parameter is
            ' added alongside the clause that uses it, so each @name in the final text has a bound
            ' value.
            Using command As New SqlCommand()
                command.Connection = connection
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)

                ' Both bounds compare calendar days only, so toDate includes entries at any time
                ' on that day.
                If fromDate.HasValue Then
                    sql += "AND CAST(ll.EntryDate AS date) >= @FromDate "
                    ' Only the date part is bound. A fromDate of 10 March at 15:30 is compared as
                    ' 10 March, so entries from earlier that day are still included.
                    command.Parameters.AddWithValue("@FromDate", fromDate.Value.Date)
                End If

                If toDate.HasValue Then
                    sql += "AND CAST(ll.EntryDate AS date) <= @ToDate "
                    ' The comparison is inclusive on the cast date. A toDate of 12 March keeps
                    ' entries stamped 12 March 23:59.
                    command.Parameters.AddWithValue("@ToDate", toDate.Value.Date)
                End If

                ' A missing or non-positive accountId means all accounts.
                If accountId.HasValue AndAlso accountId.Value > 0 Then
                    sql += "AND ll.AccountId=@AccountId "
                    ' When this clause is added, the keyword clause below still searches only
                    ' within this account's rows.
                    command.Parameters.AddWithValue("@AccountId", accountId.Value)
                End If

                If Not String.IsNullOrWhiteSpace(keyword) Then
                    sql += "AND (ISNULL(a.Name,'') LIKE @Search OR ISNULL(ll.TransactionType,'') LIKE @Search OR CONVERT(nvarchar(20),ll.SourceInvoiceId) LIKE @Search OR CONVERT(nvarchar(20),ll.SourceReturnInvoiceId) LIKE @Search) "
                    ' The keyword is wrapped in % for a contains-match, and any % or _ typed into
                    ' it also act as LIKE wildcards. The keyword is matched against invoice Ids,
                    ' not serial numbers. For example, "12" matches source invoice Id 112 or 1203.
                    command.Parameters.AddWithValue("@Search", "%" & keyword.Trim() & "%")
                End If

                ' Id DESC breaks ties between rows with the same EntryDate. This keeps the order
                ' fixed and decides which rows fall inside the 500 limit.
                sql += "ORDER BY ll.EntryDate DESC, ll.Id DESC"
                command.CommandText = sql
                connection.Open()

                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        ' MapLedger reads the aliased columns of this SELECT, including
                        ' CustomerName, SourceInvoiceSerialId, SourceReturnSerialId and LoginName.
                        entries.Add(MapLedger(reader))
                    End While
                End Using
            End Using
        End Using

        ' No matching rows gives an empty list, never Nothing.
        Return entries
    End Function

    ''' <summary>
    ''' The point totals come from GetLedger, so they cover at most the 500 newest rows in the
    ''' range. TotalPointsEarned counts every positive delta, including positive adjustments and
    ''' restores. Liability is total available points times the current redemption value: 2,500
    ''' points at 0.5 per point gives 1,250.
    ''' </summary>
    Public Function GetActivitySummary(ByVal currentUser As UserIdentity, ByVal fromDate As Date?, ByVal toDate As Date?) As LoyaltyActivitySummaryRecord
        ' Nothing for accountId and keyword means every account and no text filter. Only the date
        ' range narrows these rows.
        Dim ledger = GetLedger(currentUser, fromDate, toDate, Nothing, Nothing)
        ' The balances ignore fromDate and toDate. TotalCustomersWithPoints and the liability
        ' reflect current balances of the first 300 customers by name, whatever range is chosen.
        ' Each of those customers adds the per-customer queries of GetCustomerBalance.
        Dim balances = GetBalances(currentUser, Nothing)

        ' Redeemed and expired totals use Math.Abs on each row. For example, in-range rows Earn
        ' +100, ManualAdjust +20, Redeem −40 and Expire −10 give earned 120, redeemed 40 and
        ' expired 10. GetCurrentRedemptionValue reads the rule again through GetRule.
        Return New LoyaltyActivitySummaryRecord With {
            .TotalCustomersWithPoints = balances.Where(Function(item) item.AvailablePoints > 0D).Count(),
            .TotalPointsEarned = ledger.Where(Function(item) item.PointsDelta > 0D).Sum(Function(item) item.PointsDelta),
            .TotalPointsRedeemed = ledger.Where(Function(item) item.TransactionType = "Redeem").Sum(Function(item) Math.Abs(item.PointsDelta)),
            .TotalPointsExpired = ledger.Where(Function(item) item.TransactionType = "Expire").Sum(Function(item) Math.Abs(item.PointsDelta)),
            .OutstandingLiabilityAmount = balances.Sum(Function(item) item.AvailablePoints) * GetCurrentRedemptionValue(currentUser)
        }
    End Function

    ''' <summary>
    ''' Returns at most 300 customers, ordered by name. A keyword matches case-insensitively
    ''' anywhere in the name or the mobile number.
    ''' </summary>
    Public Function GetCustomerOptions(ByVal currentUser As UserIdentity, ByVal keyword As String) As List(Of CustomerRecord)
        ' A new CustomerRepository is created per call. All of the branch's customers are loaded,
        ' and the keyword filter, sorting and 300-row cap are then applied in memory.
        Dim customerRepository As New CustomerRepository()
        Dim customers = customerRepository.GetCustomers(currentUser.EnterpriseId, currentUser.BranchId)
        If String.IsNullOrWhiteSpace(keyword) Then
            ' The sort happens before Take, so the 300 kept are the first alphabetically, not an
            ' arbitrary 300.
            Return customers.OrderBy(Function(item) item.Name).Take(300).ToList()
        End If

        ' Trimming means a keyword of " 98 " searches for "98".
        Dim search As String = keyword.Trim()
        ' IndexOf is called on Name and MobileNo directly, so both are expected to be non-Nothing
        ' for every customer returned by GetCustomers. An empty string is matched by neither
        ' unless the search text is also empty, which the blank check above already handled.
        Return customers _
            .Where(Function(item) item.Name.IndexOf(search, StringComparison.OrdinalIgnoreCase) >= 0 OrElse
                                    item.MobileNo.IndexOf(search, StringComparison.OrdinalIgnoreCase) >= 0) _
            .OrderBy(Function(item) item.Name) _
            .Take(300) _
            .ToList()
    End Function

    ''' <summary>
    ''' Only sale invoices (InvoiceType 4) are found; anything else returns Nothing. Deleted
    ''' invoices are still returned with Deleted set, and the caller decides what to do with them.
    ''' </summary>
    Public Function GetInvoiceForProcessing(ByVal currentUser As UserIdentity, ByVal invoiceId As Integer) As LoyaltyInvoiceProcessRecord
        ' The lookup is by invoice Id, not SerialId, so the caller must pass the internal Id.
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(
                "SELECT TOP 1 Id, SerialId, [Date], AccountId, ISNULL(CustomerName,'') AS CustomerName, ISNULL(Total,0) AS Total, " &
                "ISNULL(LoyaltyPointsEarned,0) AS LoyaltyPointsEarned, ISNULL(LoyaltyPointsRedeemed,0) AS LoyaltyPointsRedeemed, ISNULL(LoyaltyRedemptionAmount,0) AS LoyaltyRedemptionAmount, ISNULL(Deleted,0) AS Deleted " &
                "FROM Invoice01 WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND Id=@InvoiceId AND InvoiceType=4",
                connection)

                ' The sale must belong to the caller's enterprise and branch. An Id from another
                ' branch is treated the same as a missing one.
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@InvoiceId", invoiceId)
                connection.Open()

                Using reader As SqlDataReader = command.ExecuteReader()
                    ' Nothing covers three cases: no row with that Id, a row in another branch, or
                    ' a row that is not a sale.
                    If Not reader.Read() Then
                        Return Nothing
                    End If

                    ' The loyalty columns are wrapped in ISNULL in the SELECT, so an invoice never
                    ' touched by loyalty reads as zero points. A NULL AccountId maps to 0, so a
                    ' sale with no account gives 0. SerialId and Date have no DBNull guard and
                    ' must be present.
                    Return New LoyaltyInvoiceProcessRecord With {
                        .InvoiceId = Convert.ToInt32(reader("Id"), CultureInfo.InvariantCulture),
                        .SerialId = Convert.ToInt32(reader("SerialId"), CultureInfo.InvariantCulture),
                        .InvoiceDate = Convert.ToDateTime(reader("Date"), CultureInfo.InvariantCulture),
                        .AccountId = If(reader("AccountId") Is DBNull.Value, 0, Convert.ToInt32(reader("AccountId"), CultureInfo.InvariantCulture)),
                        .CustomerName = Convert.ToString(reader("CustomerName"), CultureInfo.InvariantCulture),
                        .NetAmount = Convert.ToDecimal(reader("Total"), CultureInfo.InvariantCulture),
                        .LoyaltyPointsEarned = Convert.ToDecimal(reader("LoyaltyPointsEarned"), CultureInfo.InvariantCulture),
                        .LoyaltyPointsRedeemed = Convert.ToDecimal(reader("LoyaltyPointsRedeemed"), CultureInfo.InvariantCulture),
                        .LoyaltyRedemptionAmount = Convert.ToDecimal(reader("LoyaltyRedemptionAmount"), CultureInfo.InvariantCulture),
                        .Deleted = Convert.ToBoolean(reader("Deleted"), CultureInfo.InvariantCulture)
                    }
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Returns Nothing unless the return (InvoiceType 5) points through InvoiceId to a sale invoice
    ''' in the same branch.
    ''' </summary>
    Public Function GetReturnForProcessing(ByVal currentUser As UserIdentity, ByVal returnInvoiceId As Integer) As LoyaltyReturnProcessRecord
        ' A single statement reads the return and its source sale together, so the result reflects
        ' both rows at the same moment.
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            ' The INNER JOIN requires the source to be a sale (InvoiceType 4) in the same
            ' enterprise and branch. A return whose InvoiceId is NULL or points anywhere else
            ' yields no row.
            Using command As New SqlCommand(
                "SELECT TOP 1 r.Id, r.SerialId, r.[Date], ISNULL(r.Total,0) AS ReturnAmount, r.InvoiceId AS SourceInvoiceId, " &
                "ISNULL(src.SerialId,0) AS SourceInvoiceSerialId, ISNULL(src.Total,0) AS SourceInvoiceAmount, ISNULL(src.AccountId,0) AS AccountId, " &
                "ISNULL(src.CustomerName,'') AS CustomerName, ISNULL(src.LoyaltyPointsEarned,0) AS SourceEarnedPoints, " &
                "ISNULL(src.LoyaltyPointsRedeemed,0) AS SourceRedeemedPoints, ISNULL(src.LoyaltyRedemptionAmount,0) AS SourceRedemptionAmount, ISNULL(r.Deleted,0) AS Deleted " &
                "FROM Invoice01 r " &
                "INNER JOIN Invoice01 src ON src.EnterpriseId=r.EnterpriseId AND src.BranchId=r.BranchId AND src.Id=r.InvoiceId AND src.InvoiceType=4 " &
                "WHERE r.EnterpriseId=@EnterpriseId AND r.BranchId=@BranchId AND r.Id=@InvoiceId AND r.InvoiceType=5",
                connection)

                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                ' The value is the return's own Id. The source sale is reached through the
                ' return's InvoiceId column.
                command.Parameters.AddWithValue("@InvoiceId", returnInvoiceId)
                connection.Open()

                Using reader As SqlDataReader = command.ExecuteReader()
                    ' Nothing here also covers a valid return whose source sale is missing or is
                    ' not a sale.
                    If Not reader.Read() Then
                        Return Nothing
                    End If

                    ' The customer, account and loyalty figures are taken from the source sale,
                    ' not the return. AccountId is 0 when the sale has no account. Deleted
                    ' reflects only the return row, and the source sale's deleted state is not
                    ' read.
                    Return New LoyaltyReturnProcessRecord With {
                        .ReturnInvoiceId = Convert.ToInt32(reader("Id"), CultureInfo.InvariantCulture),
                        .ReturnSerialId = Convert.ToInt32(reader("SerialId"), CultureInfo.InvariantCulture),
                        .ReturnDate = Convert.ToDateTime(reader("Date"), CultureInfo.InvariantCulture),
                        .ReturnAmount = Convert.ToDecimal(reader("ReturnAmount"), CultureInfo.InvariantCulture),
                        .SourceInvoiceId = Convert.ToInt32(reader("SourceInvoiceId"), CultureInfo.InvariantCulture),
                        .SourceInvoiceSerialId = Convert.ToInt32(reader("SourceInvoiceSerialId"), CultureInfo.InvariantCulture),
                        .SourceInvoiceAmount = Convert.ToDecimal(reader("SourceInvoiceAmount"), CultureInfo.InvariantCulture),
                        .AccountId = Convert.ToInt32(reader("AccountId"), CultureInfo.InvariantCulture),
                        .CustomerName = Convert.ToString(reader("CustomerName"), CultureInfo.InvariantCulture),
                        .SourceEarnedPoints = Convert.ToDecimal(reader("SourceEarnedPoints"), CultureInfo.InvariantCulture),
                        .SourceRedeemedPoints = Convert.ToDecimal(reader("SourceRedeemedPoints"), CultureInfo.InvariantCulture),
                        .SourceRedemptionAmount = Convert.ToDecimal(reader("SourceRedemptionAmount"), CultureInfo.InvariantCulture),
                        .Deleted = Convert.ToBoolean(reader("Deleted"), CultureInfo.InvariantCulture)
                    }
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Both helpers match the other source id as 0. A ledger row that carries both ids therefore
    ''' matches neither lookup.
    ''' </summary>
    Public Function HasLedgerEntryForInvoice(ByVal currentUser As UserIdentity, ByVal invoiceId As Integer, ByVal transactionType As String) As Boolean
        ' The return side is passed as 0, so only rows with no return id or a NULL return id can
        ' match.
        Return HasLedgerEntry(currentUser, invoiceId, 0, transactionType)
    End Function

    ''' <summary>
    ''' The mirror of the invoice check: the sale side is fixed at 0 and the return id must match
    ''' exactly.
    ''' </summary>
    Public Function HasLedgerEntryForReturn(ByVal currentUser As UserIdentity, ByVal returnInvoiceId As Integer, ByVal transactionType As String) As Boolean
        Return HasLedgerEntry(currentUser, 0, returnInvoiceId, transactionType)
    End Function

    ''' <summary>
    ''' The new balance is the current available balance plus pointsDelta, and the row is refused if
    ''' that would go below zero. For example, 40 available with a delta of −50 throws, and nothing
    ''' is inserted.
    ''' </summary>
    Public Sub AddLedgerEntry(ByVal currentUser As UserIdentity, ByVal accountId As Integer, ByVal entryDate As Date, ByVal transactionType As String, ByVal pointsDelta As Decimal, ByVal monetaryValue As Decimal, ByVal sourceInvoiceId As Integer, ByVal sourceReturnInvoiceId As Integer, ByVal remarks As String, ByVal expiryDate As Date?)
        ' GetCustomerBalance runs the full balance query and a tier lookup just to obtain
        ' AvailablePoints. That value is floored at zero, so with a raw ledger sum of −5 and a
        ' delta of +3, balanceAfter is 3 rather than −2.
        Dim balanceAfter As Decimal = GetCustomerBalance(currentUser, accountId).AvailablePoints + pointsDelta
        ' Exactly zero is allowed. For example, 40 available with a delta of −40 gives 0, and the
        ' entry is written.
        If balanceAfter < 0D Then
            Throw New InvalidOperationException("Loyalty points balance cannot go negative.")
        End If

        ' The Id comes from MAX(Id)+1 over all ledger rows of the branch, deleted ones included.
        ' This is a separate round trip before the INSERT connection opens.
        Dim newId As Integer = GetNextId("LoyaltyLedger", currentUser.EnterpriseId, currentUser.BranchId)
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(
                "INSERT INTO LoyaltyLedger (EnterpriseId, BranchId, Id, EntryDate, AccountId, TransactionType, PointsDelta, MonetaryValue, BalanceAfter, " &
                "SourceInvoiceId, SourceReturnInvoiceId, Remarks, ExpiryDate, IsExpired, LoginId, EntryTime, Deleted) " &
                "VALUES (@EnterpriseId, @BranchId, @Id, @EntryDate, @AccountId, @TransactionType, @PointsDelta, @MonetaryValue, @BalanceAfter, " &
                "@SourceInvoiceId, @SourceReturnInvoiceId, @Remarks, @ExpiryDate, 0, @LoginId, @EntryTime, 0)",
                connection)

                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@Id", newId)
                ' The entry date is stored with its time of day, unlike the expiry date further
                ' down.
                command.Parameters.AddWithValue("@EntryDate", entryDate)
                command.Parameters.AddWithValue("@AccountId", accountId)
                command.Parameters.AddWithValue("@TransactionType", transactionType)
                command.Parameters.AddWithValue("@PointsDelta", pointsDelta)
                command.Parameters.AddWithValue("@MonetaryValue", monetaryValue)
                ' BalanceAfter is a snapshot taken at write time. Later inserts or soft deletes do
                ' not recompute it on existing rows.
                command.Parameters.AddWithValue("@BalanceAfter", balanceAfter)
                ' A source id of 0 or less means no source and is stored as NULL. The
                ' ISNULL(...,0) filters read it back as 0.
                command.Parameters.AddWithValue("@SourceInvoiceId", If(sourceInvoiceId > 0, CType(sourceInvoiceId, Object), DBNull.Value))
                command.Parameters.AddWithValue("@SourceReturnInvoiceId", If(sourceReturnInvoiceId > 0, CType(sourceReturnInvoiceId, Object), DBNull.Value))
                ' Blank remarks become NULL and others are trimmed. MapLedger reads a NULL remark
                ' back as an empty string.
                command.Parameters.AddWithValue("@Remarks", If(String.IsNullOrWhiteSpace(remarks), CType(DBNull.Value, Object), remarks.Trim()))
                ' Only the date part of the expiry is stored. Expiry checks compare against
                ' today's date.
                command.Parameters.AddWithValue("@ExpiryDate", If(expiryDate.HasValue, CType(expiryDate.Value.Date, Object), DBNull.Value))
                command.Parameters.AddWithValue("@LoginId", currentUser.UserId)
                ' EntryTime is the server's current time. The caller may pass a different
                ' entryDate, such as the invoice date.
                command.Parameters.AddWithValue("@EntryTime", DateTime.Now)
                connection.Open()
                ' The row is inserted with IsExpired 0 and Deleted 0, so ExpirePoints and the
                ' balance queries see it immediately.
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' No expiry date is stored, so a positive manual adjustment made here is never picked up by
    ''' ExpirePoints or GetExpiryCandidates.
    ''' </summary>
    Public Sub AddManualAdjustment(ByVal currentUser As UserIdentity, ByVal accountId As Integer, ByVal pointsDelta As Decimal, ByVal remarks As String)
        ' The date is the current moment, the monetary value is 0, and both source ids are 0, so
        ' they are stored as NULL. A negative delta larger than the available balance throws from
        ' AddLedgerEntry, and nothing is written.
        AddLedgerEntry(currentUser, accountId, DateTime.Now, "ManualAdjust", pointsDelta, 0D, 0, 0, remarks, Nothing)
    End Sub

    ''' <summary>
    ''' Finds positive earn-type rows past their expiry that are not yet flagged. For each one it
    ''' writes an Expire entry for the row's unapplied points, capped at the available balance, then flags the row. The
    ''' cutoff is strictly before today, so points expiring today remain usable until tomorrow.
    ''' </summary>
    Public Sub ExpirePoints(ByVal currentUser As UserIdentity)
        ' Item1 is the AccountId, Item2 the PointsDelta, Item3 the ExpiryDate, Item4 the ledger Id
        ' and Item5 the ExpiredAppliedPoints. All rows are read into memory and the reader is
        ' closed before any write below starts.
        Dim expiryBuckets As New List(Of Tuple(Of Integer, Decimal, Date, Integer, Decimal))()

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(
                "SELECT AccountId, PointsDelta, ExpiryDate, Id, ISNULL(ExpiredAppliedPoints,0) AS ExpiredAppliedPoints FROM LoyaltyLedger " &
                "WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND TransactionType IN ('Earn','BonusEarn','RedeemRestore','ManualAdjust') " &
                "AND PointsDelta > 0 AND ExpiryDate IS NOT NULL AND ExpiryDate < CAST(GETDATE() AS date) AND ISNULL(IsExpired,0)=0 AND ISNULL(Deleted,0)=0",
                connection)

                ' Only the caller's enterprise and branch are processed. Other branches need their
                ' own call.
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                connection.Open()

                ' The list is filled in whatever order SQL Server returns rows, since this query
                ' has no ORDER BY.
                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        expiryBuckets.Add(Tuple.Create(
                            Convert.ToInt32(reader("AccountId"), CultureInfo.InvariantCulture),
                            Convert.ToDecimal(reader("PointsDelta"), CultureInfo.InvariantCulture),
                            Convert.ToDateTime(reader("ExpiryDate"), CultureInfo.InvariantCulture),
                            Convert.ToInt32(reader("Id"), CultureInfo.InvariantCulture),
                            Convert.ToDecimal(reader("ExpiredAppliedPoints"), CultureInfo.InvariantCulture)))
                    End While
                End Using
            End Using
        End Using

        ' Each bucket is written through AddLedgerEntry, so each expiry is checked against the
        ' balance as it stands at that moment.
        For Each item In expiryBuckets
            ' The unapplied part of the bucket is capped by the account's current balance. For
            ' example, a bucket of 100 with 30 already applied and 50 available expires min(70,
            ' 50) = 50. With 0 available, nothing is expired.
            Dim pointsToExpire As Decimal = Math.Min(item.Item2 - item.Item5, GetAvailablePoints(currentUser, item.Item1))
            ' Skipping non-positive amounts avoids zero-point Expire rows. It also keeps
            ' AddLedgerEntry from being asked for a delta that it would reject.
            If pointsToExpire > 0D Then
                ' The Expire entry carries no source ids and no expiry date, and its delta is
                ' negative, so it never becomes an expiry candidate itself. The remark shows the
                ' bucket's expiry date in invariant yyyy-MM-dd form.
                AddLedgerEntry(currentUser, item.Item1, DateTime.Now, "Expire", -pointsToExpire, 0D, 0, 0, "Points expired on " & item.Item3.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture), Nothing)
            End If
            ' The full PointsDelta is written as the applied amount, not pointsToExpire.
            ' ExpiredAppliedPoints then equals PointsDelta, and UpdateExpiredAppliedPoints sets
            ' IsExpired even when the cap expired fewer points or none. In the example above, the
            ' bucket records 100 applied and is flagged.
            UpdateExpiredAppliedPoints(currentUser, item.Item4, item.Item2)
        Next

        ' This uses the same filter as the read above, so it flags any matching row still left
        ' unflagged. The Expire entries are written before the flags are set.
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            ' Rows already handled in the loop are flagged by now and fall outside this filter.
            Using command As New SqlCommand(
                "UPDATE LoyaltyLedger SET IsExpired=1 WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND TransactionType IN ('Earn','BonusEarn','RedeemRestore','ManualAdjust') " &
                "AND PointsDelta > 0 AND ExpiryDate IS NOT NULL AND ExpiryDate < CAST(GETDATE() AS date) AND ISNULL(IsExpired,0)=0 AND ISNULL(Deleted,0)=0",
                connection)

                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                connection.Open()
                ' The count of rows flagged here is discarded.
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' A negative stored value is read as 0.
    ''' </summary>
    Public Function GetCurrentRedemptionValue(ByVal currentUser As UserIdentity) As Decimal
        ' With no saved rule, GetRule's fallback supplies a value of 1, so an unconfigured branch
        ' values each point at 1.
        Return Math.Max(GetRule(currentUser).RedemptionValuePerPoint, 0D)
    End Function

    ''' <summary>
    ''' The sum of all non-deleted deltas for the account, floored at zero.
    ''' </summary>
    Public Function GetAvailablePoints(ByVal currentUser As UserIdentity, ByVal accountId As Integer) As Decimal
        ' This is the balance figure used by AddLedgerEntry's negative check, ExpirePoints' cap
        ' and GetCustomerBalance. All three therefore agree on what is available.
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT ISNULL(SUM(PointsDelta),0) FROM LoyaltyLedger WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND AccountId=@AccountId AND ISNULL(Deleted,0)=0", connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@AccountId", accountId)
                connection.Open()
                ' Every transaction type counts at its signed delta. For example, +100 and −130
                ' sum to −30, which is returned as 0. ISNULL makes an account with no rows read 0
                ' as well.
                Return Math.Max(Convert.ToDecimal(command.ExecuteScalar(), CultureInfo.InvariantCulture), 0D)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' The total magnitude of one transaction type linked to a sale. For example, two rows of −30
    ''' and −20 give 50.
    ''' </summary>
    Public Function GetPreviouslyAdjustedPoints(ByVal currentUser As UserIdentity, ByVal sourceInvoiceId As Integer, ByVal transactionType As String) As Decimal
        ' Only SourceInvoiceId is filtered. Rows carrying this sale id are counted whatever their
        ' return id is.
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(
                "SELECT ISNULL(SUM(ABS(PointsDelta)),0) FROM LoyaltyLedger " &
                "WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND ISNULL(SourceInvoiceId,0)=@SourceInvoiceId AND TransactionType=@TransactionType AND ISNULL(Deleted,0)=0",
                connection)

                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                ' Passing 0 matches rows whose SourceInvoiceId is NULL, because of the ISNULL on
                ' the column.
                command.Parameters.AddWithValue("@SourceInvoiceId", sourceInvoiceId)
                command.Parameters.AddWithValue("@TransactionType", transactionType)
                connection.Open()
                ' ABS makes the sign irrelevant, so +30 and −20 also give 50. No matching rows
                ' gives 0.
                Return Convert.ToDecimal(command.ExecuteScalar(), CultureInfo.InvariantCulture)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Uses the same filter as ExpirePoints but also includes rows already flagged IsExpired. Rows
    ''' are grouped by account, with the earliest expiry first and then the earliest entry.
    ''' </summary>
    Public Function GetExpiryCandidates(ByVal currentUser As UserIdentity) As List(Of LoyaltyExpiryCandidateRecord)
        ' The returned list is empty, never Nothing, when no row qualifies.
        Dim candidates As New List(Of LoyaltyExpiryCandidateRecord)()

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(
                "SELECT Id, AccountId, ISNULL(SourceInvoiceId,0) AS SourceInvoiceId, ISNULL(SourceReturnInvoiceId,0) AS SourceReturnInvoiceId, " &
                "EntryDate, ExpiryDate, PointsDelta, ISNULL(ExpiredAppliedPoints,0) AS ExpiredAppliedPoints " &
                "FROM LoyaltyLedger " &
                "WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND TransactionType IN ('Earn','BonusEarn','RedeemRestore','ManualAdjust') " &
                "AND PointsDelta > 0 AND ExpiryDate IS NOT NULL AND ExpiryDate < CAST(GETDATE() AS date) AND ISNULL(Deleted,0)=0 " &
                "ORDER BY AccountId, ExpiryDate, EntryDate, Id",
                connection)

                ' Scoped to the caller's branch, like ExpirePoints. The date cutoff is the
                ' database server's current date.
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                connection.Open()

                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        ' PointsDelta − ExpiredAppliedPoints is the part not yet applied, the same
                        ' figure ExpirePoints takes as Item2 − Item5. For example, 100 and 60
                        ' leave 40. Both source ids read 0 when NULL.
                        candidates.Add(New LoyaltyExpiryCandidateRecord With {
                            .LedgerId = Convert.ToInt32(reader("Id"), CultureInfo.InvariantCulture),
                            .AccountId = Convert.ToInt32(reader("AccountId"), CultureInfo.InvariantCulture),
                            .SourceInvoiceId = Convert.ToInt32(reader("SourceInvoiceId"), CultureInfo.InvariantCulture),
                            .SourceReturnInvoiceId = Convert.ToInt32(reader("SourceReturnInvoiceId"), CultureInfo.InvariantCulture),
                            .EntryDate = Convert.ToDateTime(reader("EntryDate"), CultureInfo.InvariantCulture),
                            .ExpiryDate = Convert.ToDateTime(reader("ExpiryDate"), CultureInfo.InvariantCulture),
                            .PointsDelta = Convert.ToDecimal(reader("PointsDelta"), CultureInfo.InvariantCulture),
                            .ExpiredAppliedPoints = Convert.ToDecimal(reader("ExpiredAppliedPoints"), CultureInfo.InvariantCulture)
                        })
                    End While
                End Using
            End Using
        End Using

        Return candidates
    End Function

    ''' <summary>
    ''' IsExpired is set only once the applied amount reaches PointsDelta, and is never cleared
    ''' here. With PointsDelta 100, applying 60 leaves the flag unchanged; applying 100 sets it.
    ''' </summary>
    Public Sub UpdateExpiredAppliedPoints(ByVal currentUser As UserIdentity, ByVal ledgerId As Integer, ByVal expiredAppliedPoints As Decimal)
        ' The update is keyed by branch and ledger Id. An Id that does not exist in this branch
        ' changes nothing and raises no error.
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(
                "UPDATE LoyaltyLedger SET ExpiredAppliedPoints=@ExpiredAppliedPoints, IsExpired=CASE WHEN @ExpiredAppliedPoints >= PointsDelta THEN 1 ELSE IsExpired END " &
                "WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND Id=@Id",
                connection)

                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@Id", ledgerId)
                ' The value replaces the stored amount rather than adding to it. Passing 60 twice
                ' leaves 60, not 120.
                command.Parameters.AddWithValue("@ExpiredAppliedPoints", expiredAppliedPoints)
                connection.Open()
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Both source ids are compared after ISNULL. Pass 0 for the side that does not apply, because
    ''' a non-zero value must match exactly.
    ''' </summary>
    Private Function HasLedgerEntry(ByVal currentUser As UserIdentity, ByVal sourceInvoiceId As Integer, ByVal sourceReturnInvoiceId As Integer, ByVal transactionType As String) As Boolean
        ' The query only checks for existence, so a single row with TOP 1 is enough.
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(
                "SELECT TOP 1 1 FROM LoyaltyLedger " &
                "WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND ISNULL(Deleted,0)=0 AND TransactionType=@TransactionType " &
                "AND ISNULL(SourceInvoiceId,0)=@SourceInvoiceId AND ISNULL(SourceReturnInvoiceId,0)=@SourceReturnInvoiceId",
                connection)

                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                ' The transaction type must match exactly as stored, for example 'Earn' or
                ' 'Redeem'.
                command.Parameters.AddWithValue("@TransactionType", transactionType)
                command.Parameters.AddWithValue("@SourceInvoiceId", sourceInvoiceId)
                command.Parameters.AddWithValue("@SourceReturnInvoiceId", sourceReturnInvoiceId)
                connection.Open()
                ' SELECT TOP 1 1 returns the value 1 or no row at all. ExecuteScalar gives Nothing
                ' when there is no row, which maps to False. Soft-deleted rows are excluded, so a
                ' deleted entry does not count.
                Return command.ExecuteScalar() IsNot Nothing
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Both thresholds must be met, with ties broken by the higher MinPointsBalance; returns
    ''' Nothing when no active tier qualifies. For example, with Silver at (0, 0) and Gold at
    ''' (50,000, 500), a customer with 60,000 in sales but 300 points gets Silver.
    ''' </summary>
    Private Function ResolveTierName(ByVal currentUser As UserIdentity, ByVal lifetimeSales As Decimal, ByVal availablePoints As Decimal) As String
        ' Inactive tiers are dropped here, since GetTiers returns them too. The highest sales
        ' threshold among the qualifying tiers wins, even if another qualifying tier has a higher
        ' points threshold. For example, A at (10,000, 900) and B at (20,000, 100) both qualify
        ' for 25,000 in sales and 1,000 points, and B is chosen.
        Dim matchingTier = GetTiers(currentUser).
            Where(Function(item) item.IsActive AndAlso lifetimeSales >= item.MinLifetimeSales AndAlso availablePoints >= item.MinPointsBalance).
            OrderByDescending(Function(item) item.MinLifetimeSales).
            ThenByDescending(Function(item) item.MinPointsBalance).
            Select(Function(item) item.TierName).
            FirstOrDefault()

        ' Only the name is returned. Callers needing the tier's multipliers must look it up again
        ' through GetTiers.
        Return matchingTier
    End Function

    ''' <summary>
    ''' The column names must match GetRule's SELECT list. The conversions in the initializer have
    ''' no DBNull guard, so those columns must be non-NULL.
    ''' </summary>
    Private Shared Function MapRule(ByVal reader As SqlDataReader) As LoyaltyRuleRecord
        Dim rule As New LoyaltyRuleRecord() With {
            .RuleId = Convert.ToInt32(reader("Id"), CultureInfo.InvariantCulture),
            .RuleName = Convert.ToString(reader("RuleName"), CultureInfo.InvariantCulture),
            .IsActive = Convert.ToBoolean(reader("IsActive"), CultureInfo.InvariantCulture),
            .PointsPerAmount = Convert.ToDecimal(reader("PointsPerAmount"), CultureInfo.InvariantCulture),
            .AmountPerPointStep = Convert.ToDecimal(reader("AmountPerPointStep"), CultureInfo.InvariantCulture),
            .FixedPointsPerInvoice = Convert.ToDecimal(reader("FixedPointsPerInvoice"), CultureInfo.InvariantCulture),
            .MinimumInvoiceAmount = Convert.ToDecimal(reader("MinimumInvoiceAmount"), CultureInfo.InvariantCulture),
            .PointsExpiryDays = Convert.ToInt32(reader("PointsExpiryDays"), CultureInfo.InvariantCulture),
            .RedemptionValuePerPoint = Convert.ToDecimal(reader("RedemptionValuePerPoint"), CultureInfo.InvariantCulture),
            .MinimumRedemptionPoints = Convert.ToDecimal(reader("MinimumRedemptionPoints"), CultureInfo.InvariantCulture),
            .MaximumRedemptionAmountPerInvoice = Convert.ToDecimal(reader("MaximumRedemptionAmountPerInvoice"), CultureInfo.InvariantCulture),
            .EnableTierBenefits = Convert.ToBoolean(reader("EnableTierBenefits"), CultureInfo.InvariantCulture),
            .SpecialBonusPoints = Convert.ToDecimal(reader("SpecialBonusPoints"), CultureInfo.InvariantCulture)
        }
        ' These columns are nullable: a missing product becomes 0, and missing dates become
        ' Nothing.
        rule.SpecialBonusProductId = If(reader("SpecialBonusProductId") IsNot DBNull.Value, Convert.ToInt32(reader("SpecialBonusProductId"), CultureInfo.InvariantCulture), 0)
        ' A NULL category becomes an empty string rather than Nothing. BindRuleParameters turns a
        ' blank category back into NULL on save, so the round trip is stable.
        rule.SpecialBonusCategory = Convert.ToString(reader("SpecialBonusCategory"), CultureInfo.InvariantCulture)
        rule.SpecialBonusStartDate = If(reader("SpecialBonusStartDate") IsNot DBNull.Value, (CType(Convert.ToDateTime(reader("SpecialBonusStartDate"), CultureInfo.InvariantCulture), Date?)), CType(Nothing, Date?))
        rule.SpecialBonusEndDate = If(reader("SpecialBonusEndDate") IsNot DBNull.Value, (CType(Convert.ToDateTime(reader("SpecialBonusEndDate"), CultureInfo.InvariantCulture), Date?)), CType(Nothing, Date?))
        ' RuleId is set from the row's Id, so a later SaveRule with this record takes the update
        ' path.
        Return rule
    End Function

    ''' <summary>
    ''' Only GetLedger's SELECT supplies the joined aliases this mapper reads. Another query would
    ''' need to return the same column names.
    ''' </summary>
    Private Shared Function MapLedger(ByVal reader As SqlDataReader) As LoyaltyLedgerRecord
        Dim entry As New LoyaltyLedgerRecord() With {
            .LedgerId = Convert.ToInt32(reader("Id"), CultureInfo.InvariantCulture),
            .EntryDate = Convert.ToDateTime(reader("EntryDate"), CultureInfo.InvariantCulture),
            .AccountId = Convert.ToInt32(reader("AccountId"), CultureInfo.InvariantCulture),
            .CustomerName = Convert.ToString(reader("CustomerName"), CultureInfo.InvariantCulture),
            .TransactionType = Convert.ToString(reader("TransactionType"), CultureInfo.InvariantCulture),
            .PointsDelta = Convert.ToDecimal(reader("PointsDelta"), CultureInfo.InvariantCulture),
            .MonetaryValue = Convert.ToDecimal(reader("MonetaryValue"), CultureInfo.InvariantCulture),
            .BalanceAfter = Convert.ToDecimal(reader("BalanceAfter"), CultureInfo.InvariantCulture)
        }
        ' Source ids and serials may be NULL and map to 0.
        entry.SourceInvoiceId = If(reader("SourceInvoiceId") IsNot DBNull.Value, Convert.ToInt32(reader("SourceInvoiceId"), CultureInfo.InvariantCulture), 0)
        ' The serial columns are already ISNULL'd in the SELECT, so their DBNull guards matter
        ' only if that query changes.
        entry.SourceInvoiceSerialId = If(reader("SourceInvoiceSerialId") IsNot DBNull.Value, Convert.ToInt32(reader("SourceInvoiceSerialId"), CultureInfo.InvariantCulture), 0)
        entry.SourceReturnInvoiceId = If(reader("SourceReturnInvoiceId") IsNot DBNull.Value, Convert.ToInt32(reader("SourceReturnInvoiceId"), CultureInfo.InvariantCulture), 0)
        entry.SourceReturnSerialId = If(reader("SourceReturnSerialId") IsNot DBNull.Value, Convert.ToInt32(reader("SourceReturnSerialId"), CultureInfo.InvariantCulture), 0)
        ' A NULL remark becomes an empty string.
        entry.Remarks = Convert.ToString(reader("Remarks"), CultureInfo.InvariantCulture)
        entry.ExpiryDate = If(reader("ExpiryDate") IsNot DBNull.Value, (CType(Convert.ToDateTime(reader("ExpiryDate"), CultureInfo.InvariantCulture), Date?)), CType(Nothing, Date?))
        ' IsExpired and LoginId have no DBNull guard. AddLedgerEntry always writes both, with
        ' IsExpired as 0 and LoginId as the current user's id.
        entry.IsExpired = Convert.ToBoolean(reader("IsExpired"), CultureInfo.InvariantCulture)
        entry.LoginId = Convert.ToInt32(reader("LoginId"), CultureInfo.InvariantCulture)
        entry.LoginName = Convert.ToString(reader("LoginName"), CultureInfo.InvariantCulture)
        ' EntryTime is the write time, while EntryDate above is the business date supplied by the
        ' caller.
        entry.EntryTime = Convert.ToDateTime(reader("EntryTime"), CultureInfo.InvariantCulture)
        Return entry
    End Function

    ''' <summary>
    ''' The UPDATE and INSERT paths of SaveRule share this binding. Normalizing values here means
    ''' both paths store the same cleaned-up rule.
    ''' </summary>
    Private Shared Sub BindRuleParameters(ByVal command As SqlCommand, ByVal currentUser As UserIdentity, ByVal rule As LoyaltyRuleRecord, ByVal ruleId As Integer, ByVal includeInsertMeta As Boolean)
        command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
        command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
        ' @Id is the WHERE key in the UPDATE and a column value in the INSERT.
        command.Parameters.AddWithValue("@Id", ruleId)
        ' A blank name is stored as the default name, and a step of zero or less is stored as 1.
        ' Negative expiry days, redemption values, limits and bonus points are stored as 0.
        ' PointsPerAmount, FixedPointsPerInvoice and MinimumInvoiceAmount are stored exactly as
        ' given.
        command.Parameters.AddWithValue("@RuleName", If(String.IsNullOrWhiteSpace(rule.RuleName), "Default Loyalty Rule", rule.RuleName.Trim()))
        command.Parameters.AddWithValue("@IsActive", rule.IsActive)
        command.Parameters.AddWithValue("@PointsPerAmount", rule.PointsPerAmount)
        ' A step of zero or less is stored as 1. For example, 0 or −5 both become 1.
        command.Parameters.AddWithValue("@AmountPerPointStep", If(rule.AmountPerPointStep <= 0D, 1D, rule.AmountPerPointStep))
        command.Parameters.AddWithValue("@FixedPointsPerInvoice", rule.FixedPointsPerInvoice)
        command.Parameters.AddWithValue("@MinimumInvoiceAmount", rule.MinimumInvoiceAmount)
        ' Math.Max clamps negative values to zero, and zero itself is kept. For example, −30
        ' expiry days are stored as 0.
        command.Parameters.AddWithValue("@PointsExpiryDays", Math.Max(rule.PointsExpiryDays, 0))
        command.Parameters.AddWithValue("@RedemptionValuePerPoint", Math.Max(rule.RedemptionValuePerPoint, 0D))
        command.Parameters.AddWithValue("@MinimumRedemptionPoints", Math.Max(rule.MinimumRedemptionPoints, 0D))
        command.Parameters.AddWithValue("@MaximumRedemptionAmountPerInvoice", Math.Max(rule.MaximumRedemptionAmountPerInvoice, 0D))
        command.Parameters.AddWithValue("@EnableTierBenefits", rule.EnableTierBenefits)
        command.Parameters.AddWithValue("@SpecialBonusPoints", Math.Max(rule.SpecialBonusPoints, 0D))
        ' A product id of zero or less is stored as NULL. MapRule reads NULL back as 0, so the
        ' value survives a save and reload unchanged.
        command.Parameters.AddWithValue("@SpecialBonusProductId", If(rule.SpecialBonusProductId > 0, CType(rule.SpecialBonusProductId, Object), DBNull.Value))
        command.Parameters.AddWithValue("@SpecialBonusCategory", If(String.IsNullOrWhiteSpace(rule.SpecialBonusCategory), CType(DBNull.Value, Object), rule.SpecialBonusCategory.Trim()))
        ' Only the date part of each bonus date is stored, so times set on the record are dropped.
        command.Parameters.AddWithValue("@SpecialBonusStartDate", If(rule.SpecialBonusStartDate.HasValue, CType(rule.SpecialBonusStartDate.Value.Date, Object), DBNull.Value))
        command.Parameters.AddWithValue("@SpecialBonusEndDate", If(rule.SpecialBonusEndDate.HasValue, CType(rule.SpecialBonusEndDate.Value.Date, Object), DBNull.Value))
        command.Parameters.AddWithValue("@ModifiedBy", currentUser.UserId)
        ' ModifiedBy and ModifiedTime are refreshed on both the update and insert paths.
        command.Parameters.AddWithValue("@ModifiedTime", DateTime.Now)
        ' Only the INSERT uses these values, so an update keeps the original creator and entry
        ' time.
        If includeInsertMeta Then
            ' Both metadata values are set only for the INSERT, which is the only statement that
            ' references them.
            command.Parameters.AddWithValue("@LoginId", currentUser.UserId)
            command.Parameters.AddWithValue("@EntryTime", DateTime.Now)
        End If
    End Sub

    ''' <summary>
    ''' This repeats GetRule's filter and ordering but reads only the Id. SaveRule uses it so the
    ''' row it updates is the same row GetRule reads.
    ''' </summary>
    Private Function GetExistingRuleId(ByVal currentUser As UserIdentity) As Integer
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT TOP 1 Id FROM LoyaltyRules WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND ISNULL(Deleted,0)=0 ORDER BY Id DESC", connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                connection.Open()
                Dim result As Object = command.ExecuteScalar()
                ' ExecuteScalar gives Nothing when no row matches. That 0 sends SaveRule down the
                ' insert path.
                If result Is Nothing OrElse result Is DBNull.Value Then
                    Return 0
                End If

                ' The Id column is converted with invariant culture, as elsewhere in this class.
                Return Convert.ToInt32(result, CultureInfo.InvariantCulture)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' tableName is concatenated into the SQL text rather than passed as a parameter. Callers here
    ''' pass fixed table names. Ids start at 1 for each enterprise and branch.
    ''' </summary>
    Private Function GetNextId(ByVal tableName As String, ByVal enterpriseId As Integer, ByVal branchId As Integer) As Integer
        ' ISNULL makes an empty table, or a branch with no rows, start at 1. Deleted rows still
        ' count toward MAX. For example, a highest Id of 7, deleted or not, gives 8.
        Dim sql As String = "SELECT ISNULL(MAX(Id),0)+1 FROM " & tableName & " WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId"
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@BranchId", branchId)
                connection.Open()
                ' The value is read in its own round trip. It is not reserved, and the caller
                ' inserts it with a separate command.
                Return Convert.ToInt32(command.ExecuteScalar(), CultureInfo.InvariantCulture)
            End Using
        End Using
    End Function
End Class
