' Reads and writes one enterprise branch's sales bonus data in SQL Server: bonus rules and
' targets, the invoices and returns a bonus run is built from, saved calculation runs with their
' per-salesperson lines and per-entry details, and the payments made against those runs. Every
' query filters on the EnterpriseId and BranchId of the passed UserIdentity, and UserId is stamped
' on writes. Most queries open their own connection; SaveCalculationResult is the exception,
' running its writes in one transaction. SaveCalculationResult stores a result passed in and marks
' it current. GetCurrentCalculation and GetBonusVoucherCandidates read that run back.
' PostBonusPayment saves a payment voucher through PaymentVoucherRepository, records it, and
' refreshes the run line's paid and pending totals.
Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Linq

''' <summary>
''' Holds no fields, so one instance can serve any number of calls. Each method gets its scope from
''' the UserIdentity it is given, never from instance state.
''' </summary>
Public Class BonusRepository

    ''' <summary>
    ''' Builds the salesperson pick list for the branch, ordered by name, and returns an empty list
    ''' when nothing matches. An account qualifies when its Category is 3, it is neither deleted nor
    ''' inactive (NULL counts as 0 for both), and either its master category has IsSalesPerson set
    ''' or its own EmployeeCategory is 'Salesman'.
    ''' </summary>
    Public Function GetSalesPersonOptions(currentUser As UserIdentity) As List(Of LookupItemRecord)
        Dim salesPersons As New List(Of LookupItemRecord)()

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            ' The category join is LEFT, so an account whose master category is missing or deleted
            ' can still qualify through EmployeeCategory alone. The join tests c.Deleted=0 without
            ' ISNULL, so a category row whose Deleted is NULL does not join at all.
            Using command As New SqlCommand("SELECT a.Id, a.Name FROM Accounts a LEFT JOIN AccountMasterCategories c ON c.EnterpriseId=a.EnterpriseId AND c.BranchId=a.BranchId AND c.Id=a.MasterCategoryId AND c.Deleted=0 WHERE a.EnterpriseId = @EnterpriseId AND a.BranchId = @BranchId AND a.Category = 3 AND ISNULL(a.Deleted, 0) = 0 AND ISNULL(a.Inactive, 0) = 0 AND (ISNULL(c.IsSalesPerson,0)=1 OR ISNULL(a.EmployeeCategory, '') = 'Salesman') ORDER BY a.Name", connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                connection.Open()

                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        ' Convert.ToString turns a NULL Name into an empty string, but a NULL Id
                        ' would make Convert.ToInt32 throw InvalidCastException.
                        salesPersons.Add(New LookupItemRecord With {.Id = Convert.ToInt32(reader("Id"), CultureInfo.InvariantCulture), .Name = Convert.ToString(reader("Name"), CultureInfo.InvariantCulture)})
                    End While
                End Using
            End Using
        End Using

        Return salesPersons
    End Function

    ''' <summary>
    ''' Lists every non-deleted rule of the branch, active ones first and then by name, with the
    ''' salesperson name joined in. The name is an empty string when no account matches
    ''' SalesPersonId, as for rules saved for all salespersons, which BindBonusRuleParameters stores
    ''' with SalesPersonId 0. The query needs no parameters beyond enterprise and branch, so the
    ''' binder is Nothing.
    ''' </summary>
    Public Function GetBonusRules(currentUser As UserIdentity) As List(Of BonusRuleRecord)
        Return ReadBonusRules(
            "SELECT r.Id, r.RuleName, r.RuleType, r.PeriodType, r.BonusPercent, r.FixedBonusAmount, r.ThresholdAmount, r.TargetAmount, r.SalesPersonId, ISNULL(sp.Name, '') AS SalesPersonName, " &
            "r.ApplyToAllSalesPersons, r.IsActive, r.StartDate, r.EndDate, r.LoginId, r.EntryTime, r.ModifiedBy, r.ModifiedTime " &
            "FROM BonusRules r " &
            "LEFT JOIN Accounts sp ON sp.EnterpriseId = r.EnterpriseId AND sp.BranchId = r.BranchId AND sp.Id = r.SalesPersonId " &
            "WHERE r.EnterpriseId = @EnterpriseId AND r.BranchId = @BranchId AND ISNULL(r.Deleted, 0) = 0 " &
            "ORDER BY r.IsActive DESC, r.RuleName",
            currentUser,
            Nothing)
    End Function

    ''' <summary>
    ''' The column list must match the names that ReadBonusRules reads, including the
    ''' SalesPersonName alias. FirstOrDefault on the empty list gives Nothing when the Id is
    ''' unknown, soft-deleted, or belongs to another branch.
    ''' </summary>
    Public Function GetBonusRuleById(currentUser As UserIdentity, ruleId As Integer) As BonusRuleRecord
        Dim rule = ReadBonusRules(
            "SELECT TOP 1 r.Id, r.RuleName, r.RuleType, r.PeriodType, r.BonusPercent, r.FixedBonusAmount, r.ThresholdAmount, r.TargetAmount, r.SalesPersonId, ISNULL(sp.Name, '') AS SalesPersonName, " &
            "r.ApplyToAllSalesPersons, r.IsActive, r.StartDate, r.EndDate, r.LoginId, r.EntryTime, r.ModifiedBy, r.ModifiedTime " &
            "FROM BonusRules r " &
            "LEFT JOIN Accounts sp ON sp.EnterpriseId = r.EnterpriseId AND sp.BranchId = r.BranchId AND sp.Id = r.SalesPersonId " &
            "WHERE r.EnterpriseId = @EnterpriseId AND r.BranchId = @BranchId AND r.Id = @Id AND ISNULL(r.Deleted, 0) = 0",
            currentUser,
            Sub(command)
                ' This runs inside ReadBonusRules after it has added @EnterpriseId and @BranchId,
                ' so only the extra @Id is bound here.
                command.Parameters.AddWithValue("@Id", ruleId)
            End Sub).FirstOrDefault()

        Return rule
    End Function

    ''' <summary>
    ''' Acts as an upsert. A positive RuleId goes to UpdateBonusRule, and that same Id is returned
    ''' whether or not a row matched. Zero or a negative RuleId inserts a new row with a freshly
    ''' computed Id.
    ''' </summary>
    Public Function SaveBonusRule(currentUser As UserIdentity, rule As BonusRuleRecord) As Integer
        If rule.RuleId > 0 Then
            UpdateBonusRule(currentUser, rule)
            Return rule.RuleId
        End If

        ' The Id is MAX(Id)+1 within this enterprise and branch, taken from a separate query
        ' before the insert opens its own connection. With existing Ids 1 to 7 the new rule gets
        ' 8; an empty branch gets 1.
        Dim newId As Integer = GetNextId("BonusRules", currentUser.EnterpriseId, currentUser.BranchId)

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("INSERT INTO BonusRules (EnterpriseId, BranchId, Id, RuleName, RuleType, PeriodType, BonusPercent, FixedBonusAmount, ThresholdAmount, TargetAmount, SalesPersonId, ApplyToAllSalesPersons, IsActive, StartDate, EndDate, LoginId, EntryTime, ModifiedBy, ModifiedTime, Deleted) " &
                                            "VALUES (@EnterpriseId, @BranchId, @Id, @RuleName, @RuleType, @PeriodType, @BonusPercent, @FixedBonusAmount, @ThresholdAmount, @TargetAmount, @SalesPersonId, @ApplyToAllSalesPersons, @IsActive, @StartDate, @EndDate, @LoginId, @EntryTime, @ModifiedBy, @ModifiedTime, 0)", connection)
                ' Passing isUpdate False makes the binder also add @LoginId and @EntryTime, which
                ' only the INSERT text uses. Deleted is written as a literal 0, so the new rule is
                ' visible to every reader here.
                BindBonusRuleParameters(command, currentUser, rule, newId, False)
                connection.Open()
                command.ExecuteNonQuery()
            End Using
        End Using

        Return newId
    End Function

    ''' <summary>
    ''' Soft delete: the row stays and only Deleted, ModifiedBy and ModifiedTime change. The readers
    ''' in this class filter on ISNULL(Deleted, 0) = 0, so the rule disappears from lists, lookups
    ''' and applicability checks. An unknown Id updates nothing and raises no error. Deleting an
    ''' already deleted rule simply stamps the modifier again.
    ''' </summary>
    Public Sub DeleteBonusRule(currentUser As UserIdentity, ruleId As Integer)
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("UPDATE BonusRules SET Deleted = 1, ModifiedBy = @ModifiedBy, ModifiedTime = @ModifiedTime WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND Id = @Id", connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@Id", ruleId)
                command.Parameters.AddWithValue("@ModifiedBy", currentUser.UserId)
                command.Parameters.AddWithValue("@ModifiedTime", DateTime.Now)
                connection.Open()
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Same shape as GetBonusRules but over BonusTargets: all non-deleted targets of the branch,
    ''' active first and then by TargetName, with an empty salesperson name when no account matches.
    ''' </summary>
    Public Function GetBonusTargets(currentUser As UserIdentity) As List(Of BonusTargetRecord)
        Return ReadBonusTargets(
            "SELECT t.Id, t.TargetName, t.PeriodType, t.SalesPersonId, ISNULL(sp.Name, '') AS SalesPersonName, t.ApplyToAllSalesPersons, t.TargetAmount, t.BonusPercent, t.FixedBonusAmount, " &
            "t.IsActive, t.StartDate, t.EndDate, t.LoginId, t.EntryTime, t.ModifiedBy, t.ModifiedTime " &
            "FROM BonusTargets t " &
            "LEFT JOIN Accounts sp ON sp.EnterpriseId = t.EnterpriseId AND sp.BranchId = t.BranchId AND sp.Id = t.SalesPersonId " &
            "WHERE t.EnterpriseId = @EnterpriseId AND t.BranchId = @BranchId AND ISNULL(t.Deleted, 0) = 0 " &
            "ORDER BY t.IsActive DESC, t.TargetName",
            currentUser,
            Nothing)
    End Function

    ''' <summary>
    ''' Returns Nothing when the target is unknown, deleted or outside the branch. The selected
    ''' columns must match the names that ReadBonusTargets reads.
    ''' </summary>
    Public Function GetBonusTargetById(currentUser As UserIdentity, targetId As Integer) As BonusTargetRecord
        Dim target = ReadBonusTargets(
            "SELECT TOP 1 t.Id, t.TargetName, t.PeriodType, t.SalesPersonId, ISNULL(sp.Name, '') AS SalesPersonName, t.ApplyToAllSalesPersons, t.TargetAmount, t.BonusPercent, t.FixedBonusAmount, " &
            "t.IsActive, t.StartDate, t.EndDate, t.LoginId, t.EntryTime, t.ModifiedBy, t.ModifiedTime " &
            "FROM BonusTargets t " &
            "LEFT JOIN Accounts sp ON sp.EnterpriseId = t.EnterpriseId AND sp.BranchId = t.BranchId AND sp.Id = t.SalesPersonId " &
            "WHERE t.EnterpriseId = @EnterpriseId AND t.BranchId = @BranchId AND t.Id = @Id AND ISNULL(t.Deleted, 0) = 0",
            currentUser,
            Sub(command)
                command.Parameters.AddWithValue("@Id", targetId)
            End Sub).FirstOrDefault()

        Return target
    End Function

    ''' <summary>
    ''' Same upsert rule as SaveBonusRule. A positive TargetId updates in place and returns that Id.
    ''' Otherwise a row is inserted with the next Id of BonusTargets for the branch.
    ''' </summary>
    Public Function SaveBonusTarget(currentUser As UserIdentity, target As BonusTargetRecord) As Integer
        If target.TargetId > 0 Then
            UpdateBonusTarget(currentUser, target)
            Return target.TargetId
        End If

        Dim newId As Integer = GetNextId("BonusTargets", currentUser.EnterpriseId, currentUser.BranchId)

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("INSERT INTO BonusTargets (EnterpriseId, BranchId, Id, TargetName, PeriodType, SalesPersonId, ApplyToAllSalesPersons, TargetAmount, BonusPercent, FixedBonusAmount, IsActive, StartDate, EndDate, LoginId, EntryTime, ModifiedBy, ModifiedTime, Deleted) " &
                                            "VALUES (@EnterpriseId, @BranchId, @Id, @TargetName, @PeriodType, @SalesPersonId, @ApplyToAllSalesPersons, @TargetAmount, @BonusPercent, @FixedBonusAmount, @IsActive, @StartDate, @EndDate, @LoginId, @EntryTime, @ModifiedBy, @ModifiedTime, 0)", connection)
                ' The new Id is passed explicitly because target.TargetId is not positive here.
                ' isUpdate False adds the creation stamps that the INSERT needs.
                BindBonusTargetParameters(command, currentUser, target, newId, False)
                connection.Open()
                command.ExecuteNonQuery()
            End Using
        End Using

        Return newId
    End Function

    ''' <summary>
    ''' Soft delete with the same behaviour as DeleteBonusRule: the row is kept, and unknown Ids
    ''' update nothing without error.
    ''' </summary>
    Public Sub DeleteBonusTarget(currentUser As UserIdentity, targetId As Integer)
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("UPDATE BonusTargets SET Deleted = 1, ModifiedBy = @ModifiedBy, ModifiedTime = @ModifiedTime WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND Id = @Id", connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@Id", targetId)
                command.Parameters.AddWithValue("@ModifiedBy", currentUser.UserId)
                command.Parameters.AddWithValue("@ModifiedTime", DateTime.Now)
                connection.Open()
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Returns the rules that apply to one salesperson over one range. A rule qualifies when it is
    ''' active and not deleted, its PeriodType matches case-insensitively (a NULL PeriodType becomes
    ''' '' and matches only an empty argument), and it is either flagged for all salespersons or
    ''' tied to this salesperson. Its StartDate to EndDate span must overlap fromDate to toDate, and
    ''' a missing bound is treated as open. Example, requesting days 1 to 31: a rule starting on day
    ''' 10 with no EndDate passes, because its NULL end becomes 31 and 31 &gt;= 10.
    ''' </summary>
    Public Function GetApplicableRules(currentUser As UserIdentity, periodType As String, fromDate As DateTime, toDate As DateTime, salesPersonId As Integer) As List(Of BonusRuleRecord)
        Return ReadBonusRules(
            "SELECT r.Id, r.RuleName, r.RuleType, r.PeriodType, r.BonusPercent, r.FixedBonusAmount, r.ThresholdAmount, r.TargetAmount, r.SalesPersonId, ISNULL(sp.Name, '') AS SalesPersonName, " &
            "r.ApplyToAllSalesPersons, r.IsActive, r.StartDate, r.EndDate, r.LoginId, r.EntryTime, r.ModifiedBy, r.ModifiedTime " &
            "FROM BonusRules r " &
            "LEFT JOIN Accounts sp ON sp.EnterpriseId = r.EnterpriseId AND sp.BranchId = r.BranchId AND sp.Id = r.SalesPersonId " &
            "WHERE r.EnterpriseId = @EnterpriseId AND r.BranchId = @BranchId AND ISNULL(r.Deleted, 0) = 0 AND ISNULL(r.IsActive, 0) = 1 " &
            "AND UPPER(ISNULL(r.PeriodType, '')) = UPPER(@PeriodType) " &
            "AND (ISNULL(r.ApplyToAllSalesPersons, 0) = 1 OR r.SalesPersonId = @SalesPersonId) " &
            "AND (@FromDate <= ISNULL(r.EndDate, @ToDate)) AND (@ToDate >= ISNULL(r.StartDate, @FromDate))",
            currentUser,
            Sub(command)
                ' Only the extra parameters are bound here; ReadBonusRules has already added
                ' enterprise and branch.
                command.Parameters.AddWithValue("@PeriodType", periodType)
                command.Parameters.AddWithValue("@SalesPersonId", salesPersonId)
                ' The time of day is dropped from both bounds, matching how
                ' BindBonusRuleParameters stores StartDate and EndDate as bare dates.
                command.Parameters.AddWithValue("@FromDate", fromDate.Date)
                command.Parameters.AddWithValue("@ToDate", toDate.Date)
            End Sub)
    End Function

    ''' <summary>
    ''' Applies exactly the filters of GetApplicableRules to BonusTargets: active, not deleted,
    ''' matching PeriodType, all-salespersons or this salesperson, and an overlapping date span with
    ''' open missing bounds.
    ''' </summary>
    Public Function GetApplicableTargets(currentUser As UserIdentity, periodType As String, fromDate As DateTime, toDate As DateTime, salesPersonId As Integer) As List(Of BonusTargetRecord)
        Return ReadBonusTargets(
            "SELECT t.Id, t.TargetName, t.PeriodType, t.SalesPersonId, ISNULL(sp.Name, '') AS SalesPersonName, t.ApplyToAllSalesPersons, t.TargetAmount, t.BonusPercent, t.FixedBonusAmount, " &
            "t.IsActive, t.StartDate, t.EndDate, t.LoginId, t.EntryTime, t.ModifiedBy, t.ModifiedTime " &
            "FROM BonusTargets t " &
            "LEFT JOIN Accounts sp ON sp.EnterpriseId = t.EnterpriseId AND sp.BranchId = t.BranchId AND sp.Id = t.SalesPersonId " &
            "WHERE t.EnterpriseId = @EnterpriseId AND t.BranchId = @BranchId AND ISNULL(t.Deleted, 0) = 0 AND ISNULL(t.IsActive, 0) = 1 " &
            "AND UPPER(ISNULL(t.PeriodType, '')) = UPPER(@PeriodType) " &
            "AND (ISNULL(t.ApplyToAllSalesPersons, 0) = 1 OR t.SalesPersonId = @SalesPersonId) " &
            "AND (@FromDate <= ISNULL(t.EndDate, @ToDate)) AND (@ToDate >= ISNULL(t.StartDate, @FromDate))",
            currentUser,
            Sub(command)
                ' The same four parameters as in GetApplicableRules, with dates truncated to
                ' midnight to match the stored StartDate and EndDate.
                command.Parameters.AddWithValue("@PeriodType", periodType)
                command.Parameters.AddWithValue("@SalesPersonId", salesPersonId)
                command.Parameters.AddWithValue("@FromDate", fromDate.Date)
                command.Parameters.AddWithValue("@ToDate", toDate.Date)
            End Sub)
    End Function

    ''' <summary>
    ''' Reads the branch's non-deleted invoices of type 4 that carry a positive SalesPersonId. The
    ''' INNER JOIN to Accounts drops invoices whose salesperson has no account row. The effective
    ''' date is EntryTime, falling back to Date when EntryTime is NULL; it is returned as EntryDate
    ''' and drives both the range filter and the ordering. InvoiceDate is always the Date column.
    ''' NULL Total and ProductWiseDiscountTotal read as 0.
    ''' </summary>
    Public Function GetSalesInvoices(currentUser As UserIdentity, fromDate As DateTime, toDate As DateTime, salesPersonId As Integer?) As List(Of BonusSalesInvoiceData)
        Dim sql As String = "SELECT i.Id, i.SerialId, ISNULL(i.EntryTime, i.[Date]) AS EntryDate, i.[Date] AS InvoiceDate, i.SalesPersonId, ISNULL(sp.Name, '') AS SalesPersonName, " &
                            "ISNULL(i.Total, 0) AS NetAmount, ISNULL(i.ProductWiseDiscountTotal, 0) AS DiscountAmount " &
                            "FROM Invoice01 i " &
                            "INNER JOIN Accounts sp ON sp.EnterpriseId = i.EnterpriseId AND sp.BranchId = i.BranchId AND sp.Id = i.SalesPersonId " &
                            "WHERE i.EnterpriseId = @EnterpriseId AND i.BranchId = @BranchId AND i.InvoiceType = 4 AND ISNULL(i.Deleted, 0) = 0 " &
                            "AND ISNULL(i.SalesPersonId, 0) > 0 AND ISNULL(i.EntryTime, i.[Date]) >= @FromDate AND ISNULL(i.EntryTime, i.[Date]) < @ToDate "

        ' A null, zero or negative salesPersonId means all salespersons. This test and the one
        ' that binds @SalesPersonId must stay identical, so the SQL never names a parameter that
        ' was not added.
        If salesPersonId.HasValue AndAlso salesPersonId.Value > 0 Then
            sql &= "AND i.SalesPersonId = @SalesPersonId "
        End If

        ' Ordering by effective date and then Id gives a stable chronological sequence even when
        ' several invoices share the same time.
        sql &= "ORDER BY ISNULL(i.EntryTime, i.[Date]), i.Id"

        Dim rows As New List(Of BonusSalesInvoiceData)()

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                ' The window is half-open: from midnight of fromDate up to, but excluding,
                ' midnight after toDate. For fromDate and toDate both on day 5 at 15:30, @FromDate
                ' becomes day 5 at 00:00 and @ToDate becomes day 6 at 00:00. Every entry made at
                ' any time on day 5 is therefore included.
                command.Parameters.AddWithValue("@FromDate", fromDate.Date)
                command.Parameters.AddWithValue("@ToDate", toDate.Date.AddDays(1))
                If salesPersonId.HasValue AndAlso salesPersonId.Value > 0 Then
                    command.Parameters.AddWithValue("@SalesPersonId", salesPersonId.Value)
                End If
                connection.Open()
                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        ' A NULL SerialId, SalesPersonId or Date would make the conversions throw,
                        ' because only the name and the amounts are guarded with ISNULL in the
                        ' SQL.
                        rows.Add(New BonusSalesInvoiceData With {
                            .InvoiceId = Convert.ToInt32(reader("Id"), CultureInfo.InvariantCulture),
                            .SerialId = Convert.ToInt32(reader("SerialId"), CultureInfo.InvariantCulture),
                            .EntryDate = Convert.ToDateTime(reader("EntryDate"), CultureInfo.InvariantCulture),
                            .InvoiceDate = Convert.ToDateTime(reader("InvoiceDate"), CultureInfo.InvariantCulture),
                            .SalesPersonId = Convert.ToInt32(reader("SalesPersonId"), CultureInfo.InvariantCulture),
                            .SalesPersonName = Convert.ToString(reader("SalesPersonName"), CultureInfo.InvariantCulture),
                            .NetAmount = Convert.ToDecimal(reader("NetAmount"), CultureInfo.InvariantCulture),
                            .DiscountAmount = Convert.ToDecimal(reader("DiscountAmount"), CultureInfo.InvariantCulture)
                        })
                    End While
                End Using
            End Using
        End Using

        Return rows
    End Function

    ''' <summary>
    ''' Reads the branch's non-deleted invoices of type 5 whose InvoiceId points at a non-deleted
    ''' type-4 invoice of the same branch; returns without such a source are dropped by the INNER
    ''' JOIN. The salesperson, their name and the source amount come from the source invoice, so a
    ''' return counts against whoever made the original sale. SalesPersonId becomes 0 when the
    ''' source invoice has none. The range is applied to the return's own effective date, so a
    ''' return can fall in a different period from its source invoice.
    ''' </summary>
    Public Function GetSalesReturns(currentUser As UserIdentity, fromDate As DateTime, toDate As DateTime, salesPersonId As Integer?) As List(Of BonusSalesReturnData)
        Dim sql As String = "SELECT r.Id, r.SerialId, ISNULL(r.EntryTime, r.[Date]) AS EntryDate, r.InvoiceId AS SourceInvoiceId, ISNULL(r.Total, 0) AS ReturnAmount, ISNULL(src.SalesPersonId, 0) AS SalesPersonId, " &
                            "ISNULL(sp.Name, '') AS SalesPersonName, ISNULL(src.Total, 0) AS SourceInvoiceAmount " &
                            "FROM Invoice01 r " &
                            "INNER JOIN Invoice01 src ON src.EnterpriseId = r.EnterpriseId AND src.BranchId = r.BranchId AND src.Id = r.InvoiceId AND src.InvoiceType = 4 AND ISNULL(src.Deleted, 0) = 0 " &
                            "LEFT JOIN Accounts sp ON sp.EnterpriseId = src.EnterpriseId AND sp.BranchId = src.BranchId AND sp.Id = src.SalesPersonId " &
                            "WHERE r.EnterpriseId = @EnterpriseId AND r.BranchId = @BranchId AND r.InvoiceType = 5 AND ISNULL(r.Deleted, 0) = 0 " &
                            "AND ISNULL(r.EntryTime, r.[Date]) >= @FromDate AND ISNULL(r.EntryTime, r.[Date]) < @ToDate "

        ' The salesperson filter is on src.SalesPersonId, the seller of the source invoice,
        ' because that is where this query takes the salesperson from.
        If salesPersonId.HasValue AndAlso salesPersonId.Value > 0 Then
            sql &= "AND src.SalesPersonId = @SalesPersonId "
        End If

        sql &= "ORDER BY ISNULL(r.EntryTime, r.[Date]), r.Id"

        Dim rows As New List(Of BonusSalesReturnData)()

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@FromDate", fromDate.Date)
                ' The window is half-open, exactly as in GetSalesInvoices, so invoices and returns
                ' are selected over identical ranges for the same arguments.
                command.Parameters.AddWithValue("@ToDate", toDate.Date.AddDays(1))
                If salesPersonId.HasValue AndAlso salesPersonId.Value > 0 Then
                    command.Parameters.AddWithValue("@SalesPersonId", salesPersonId.Value)
                End If
                connection.Open()
                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        ' SourceInvoiceId is the return's InvoiceId, which the INNER JOIN
                        ' guarantees is non-NULL for every row read here.
                        rows.Add(New BonusSalesReturnData With {
                            .ReturnInvoiceId = Convert.ToInt32(reader("Id"), CultureInfo.InvariantCulture),
                            .SerialId = Convert.ToInt32(reader("SerialId"), CultureInfo.InvariantCulture),
                            .EntryDate = Convert.ToDateTime(reader("EntryDate"), CultureInfo.InvariantCulture),
                            .SourceInvoiceId = Convert.ToInt32(reader("SourceInvoiceId"), CultureInfo.InvariantCulture),
                            .SalesPersonId = Convert.ToInt32(reader("SalesPersonId"), CultureInfo.InvariantCulture),
                            .SalesPersonName = Convert.ToString(reader("SalesPersonName"), CultureInfo.InvariantCulture),
                            .ReturnAmount = Convert.ToDecimal(reader("ReturnAmount"), CultureInfo.InvariantCulture),
                            .SourceInvoiceAmount = Convert.ToDecimal(reader("SourceInvoiceAmount"), CultureInfo.InvariantCulture)
                        })
                    End While
                End Using
            End Using
        End Using

        Return rows
    End Function

    ''' <summary>
    ''' Returns the bonus stored for one invoice of the user's branch in the newest calculation of
    ''' that branch that holds an Invoice detail for it, whether or not that run is current. When
    ''' entry times are equal, the larger bonus wins. Returns 0 when there is no such detail or its
    ''' amount is NULL.
    ''' </summary>
    Public Function GetStoredInvoiceBonus(currentUser As UserIdentity, sourceInvoiceId As Integer, salesPersonId As Integer) As Decimal
        ' A bonus stored under a different SalesPersonId for the same invoice is not found,
        ' because the detail must match both the invoice and the salesperson. EntryType must equal
        ' 'Invoice' exactly, as the rows written by SaveCalculationResult carry whatever EntryType
        ' the detail record held.
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT TOP 1 ISNULL(d.BonusAmount, 0) FROM BonusCalculationDetails d INNER JOIN BonusCalculationHeaders h ON h.EnterpriseId = d.EnterpriseId AND h.BranchId = d.BranchId AND h.Id = d.CalculationId WHERE d.EnterpriseId = @EnterpriseId AND d.BranchId = @BranchId AND d.SourceInvoiceId = @SourceInvoiceId AND d.SalesPersonId = @SalesPersonId AND d.EntryType = 'Invoice' ORDER BY h.EntryTime DESC, d.BonusAmount DESC", connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@SourceInvoiceId", sourceInvoiceId)
                command.Parameters.AddWithValue("@SalesPersonId", salesPersonId)
                connection.Open()
                ' ExecuteScalar returns Nothing when no detail row matches. ISNULL in the select
                ' already turns a NULL BonusAmount into 0, so the DBNull test covers only the
                ' scalar itself.
                Dim value = command.ExecuteScalar()
                If value Is Nothing OrElse value Is DBNull.Value Then Return 0D
                Return Convert.ToDecimal(value, CultureInfo.InvariantCulture)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Stores one calculation run and makes it the current run for its period and scope. The new
    ''' header Id is computed first, outside the transaction. Then, in one transaction, earlier
    ''' headers for the same scope lose their current flag, the new header is inserted as current,
    ''' and every line and detail is inserted under the new Id. If any step throws before Commit,
    ''' disposing the uncommitted transaction rolls it back. In that case neither a partial run is
    ''' saved nor the old current flag cleared.
    ''' </summary>
    Public Function SaveCalculationResult(currentUser As UserIdentity, result As BonusCalculationResultRecord, remarks As String) As Integer
        Dim calculationId As Integer = GetNextId("BonusCalculationHeaders", currentUser.EnterpriseId, currentUser.BranchId)
        ' Taken once, so the header's EntryTime is a single value. GetStoredInvoiceBonus,
        ' GetCalculationHistory and GetCurrentCalculationHeader order runs by it.
        Dim entryTime As DateTime = DateTime.Now

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            connection.Open()
            ' The connection is opened before BeginTransaction, as the transaction requires. Every
            ' command below must be given this transaction to run on the same connection.
            Using transaction As SqlTransaction = connection.BeginTransaction()
                ' The reset must run before the header insert, because its filter would otherwise
                ' also match the new header and clear its IsCurrent. It matches PeriodType,
                ' PeriodStart, PeriodEnd and RequestedSalesPersonId exactly, so a run for all
                ' salespersons (0) and a run for one salesperson stay current independently.
                Using resetCommand As New SqlCommand("UPDATE BonusCalculationHeaders SET IsCurrent = 0 WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND PeriodType = @PeriodType AND PeriodStart = @PeriodStart AND PeriodEnd = @PeriodEnd AND RequestedSalesPersonId = @RequestedSalesPersonId", connection, transaction)
                    resetCommand.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                    resetCommand.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                    resetCommand.Parameters.AddWithValue("@PeriodType", result.Header.PeriodType)
                    resetCommand.Parameters.AddWithValue("@PeriodStart", result.Header.PeriodStart.Date)
                    resetCommand.Parameters.AddWithValue("@PeriodEnd", result.Header.PeriodEnd.Date)
                    resetCommand.Parameters.AddWithValue("@RequestedSalesPersonId", result.Header.RequestedSalesPersonId)
                    resetCommand.ExecuteNonQuery()
                End Using

                Using headerCommand As New SqlCommand("INSERT INTO BonusCalculationHeaders (EnterpriseId, BranchId, Id, PeriodType, PeriodStart, PeriodEnd, RequestedSalesPersonId, IsCurrent, Remarks, LoginId, EntryTime) VALUES (@EnterpriseId, @BranchId, @Id, @PeriodType, @PeriodStart, @PeriodEnd, @RequestedSalesPersonId, 1, @Remarks, @LoginId, @EntryTime)", connection, transaction)
                    headerCommand.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                    headerCommand.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                    headerCommand.Parameters.AddWithValue("@Id", calculationId)
                    headerCommand.Parameters.AddWithValue("@PeriodType", result.Header.PeriodType)
                    headerCommand.Parameters.AddWithValue("@PeriodStart", result.Header.PeriodStart.Date)
                    headerCommand.Parameters.AddWithValue("@PeriodEnd", result.Header.PeriodEnd.Date)
                    headerCommand.Parameters.AddWithValue("@RequestedSalesPersonId", result.Header.RequestedSalesPersonId)
                    ' Blank or whitespace-only remarks are stored as NULL and other remarks are
                    ' trimmed. The DirectCast to Object gives both branches of If one common type.
                    headerCommand.Parameters.AddWithValue("@Remarks", If(String.IsNullOrWhiteSpace(remarks), DirectCast(DBNull.Value, Object), remarks.Trim()))
                    headerCommand.Parameters.AddWithValue("@LoginId", currentUser.UserId)
                    headerCommand.Parameters.AddWithValue("@EntryTime", entryTime)
                    headerCommand.ExecuteNonQuery()
                End Using

                ' result.Lines and result.Details must not be Nothing, or the loop throws and the
                ' whole transaction rolls back. Empty lists save a header with no lines or
                ' details.
                For Each line As BonusCalculationLineRecord In result.Lines
                    Using lineCommand As New SqlCommand("INSERT INTO BonusCalculationLines (EnterpriseId, BranchId, CalculationId, SalesPersonId, SalesPersonName, TotalSales, TotalInvoices, ReturnsAmount, AdjustedSales, TargetAmount, AchievedPercent, AppliedRule, GrossBonus, ReturnDeduction, NetBonus, PaidAmount, PendingAmount) VALUES (@EnterpriseId, @BranchId, @CalculationId, @SalesPersonId, @SalesPersonName, @TotalSales, @TotalInvoices, @ReturnsAmount, @AdjustedSales, @TargetAmount, @AchievedPercent, @AppliedRule, @GrossBonus, @ReturnDeduction, @NetBonus, @PaidAmount, @PendingAmount)", connection, transaction)
                        lineCommand.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                        lineCommand.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                        lineCommand.Parameters.AddWithValue("@CalculationId", calculationId)
                        lineCommand.Parameters.AddWithValue("@SalesPersonId", line.SalesPersonId)
                        lineCommand.Parameters.AddWithValue("@SalesPersonName", line.SalesPersonName)
                        lineCommand.Parameters.AddWithValue("@TotalSales", line.TotalSales)
                        lineCommand.Parameters.AddWithValue("@TotalInvoices", line.TotalInvoices)
                        lineCommand.Parameters.AddWithValue("@ReturnsAmount", line.ReturnsAmount)
                        lineCommand.Parameters.AddWithValue("@AdjustedSales", line.AdjustedSales)
                        lineCommand.Parameters.AddWithValue("@TargetAmount", line.TargetAmount)
                        lineCommand.Parameters.AddWithValue("@AchievedPercent", line.AchievedPercent)
                        ' A blank AppliedRule is stored as NULL. GetCalculationLines later reads
                        ' that back as an empty string through Convert.ToString.
                        lineCommand.Parameters.AddWithValue("@AppliedRule", If(String.IsNullOrWhiteSpace(line.AppliedRule), DirectCast(DBNull.Value, Object), line.AppliedRule))
                        lineCommand.Parameters.AddWithValue("@GrossBonus", line.GrossBonus)
                        lineCommand.Parameters.AddWithValue("@ReturnDeduction", line.ReturnDeduction)
                        lineCommand.Parameters.AddWithValue("@NetBonus", line.NetBonus)
                        lineCommand.Parameters.AddWithValue("@PaidAmount", line.PaidAmount)
                        lineCommand.Parameters.AddWithValue("@PendingAmount", line.PendingAmount)
                        lineCommand.ExecuteNonQuery()
                    End Using
                Next

                ' Details are written exactly as supplied, including RowNo and EntryType.
                ' GetCalculationDetails orders by EntryDate then RowNo, and GetStoredInvoiceBonus
                ' looks only at rows whose EntryType is 'Invoice'.
                For Each detail As BonusCalculationDetailRecord In result.Details
                    Using detailCommand As New SqlCommand("INSERT INTO BonusCalculationDetails (EnterpriseId, BranchId, CalculationId, SalesPersonId, RowNo, EntryType, SourceInvoiceId, SourceSerialId, EntryDate, SourceAmount, BonusAmount, ReturnDeductionAmount, NetAmount, RuleName, DetailText) VALUES (@EnterpriseId, @BranchId, @CalculationId, @SalesPersonId, @RowNo, @EntryType, @SourceInvoiceId, @SourceSerialId, @EntryDate, @SourceAmount, @BonusAmount, @ReturnDeductionAmount, @NetAmount, @RuleName, @DetailText)", connection, transaction)
                        detailCommand.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                        detailCommand.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                        detailCommand.Parameters.AddWithValue("@CalculationId", calculationId)
                        detailCommand.Parameters.AddWithValue("@SalesPersonId", detail.SalesPersonId)
                        detailCommand.Parameters.AddWithValue("@RowNo", detail.RowNo)
                        detailCommand.Parameters.AddWithValue("@EntryType", detail.EntryType)
                        detailCommand.Parameters.AddWithValue("@SourceInvoiceId", detail.SourceInvoiceId)
                        detailCommand.Parameters.AddWithValue("@SourceSerialId", detail.SourceSerialId)
                        detailCommand.Parameters.AddWithValue("@EntryDate", detail.EntryDate)
                        detailCommand.Parameters.AddWithValue("@SourceAmount", detail.SourceAmount)
                        detailCommand.Parameters.AddWithValue("@BonusAmount", detail.BonusAmount)
                        detailCommand.Parameters.AddWithValue("@ReturnDeductionAmount", detail.ReturnDeductionAmount)
                        detailCommand.Parameters.AddWithValue("@NetAmount", detail.NetAmount)
                        detailCommand.Parameters.AddWithValue("@RuleName", If(String.IsNullOrWhiteSpace(detail.RuleName), DirectCast(DBNull.Value, Object), detail.RuleName))
                        detailCommand.Parameters.AddWithValue("@DetailText", If(String.IsNullOrWhiteSpace(detail.DetailText), DirectCast(DBNull.Value, Object), detail.DetailText))
                        detailCommand.ExecuteNonQuery()
                    End Using
                Next

                ' Commit comes only after every insert has succeeded; nothing written above is
                ' visible to other connections before this point.
                transaction.Commit()
            End Using
        End Using

        ' Returns the new header Id, which is also the CalculationId on every line and detail just
        ' written.
        Return calculationId
    End Function

    ''' <summary>
    ''' Assembles the current run from three queries: the header, then all of its lines, then its
    ''' details. The details are filtered to salesPersonId when it is positive, while the lines are
    ''' not filtered here. Returns Nothing when no current header matches the period and scope.
    ''' </summary>
    Public Function GetCurrentCalculation(currentUser As UserIdentity, periodType As String, fromDate As DateTime, toDate As DateTime, salesPersonId As Integer?) As BonusCalculationResultRecord
        Dim header = GetCurrentCalculationHeader(currentUser, periodType, fromDate, toDate, salesPersonId)
        ' Returning before the line and detail queries avoids two round trips when no current run
        ' exists.
        If header Is Nothing Then Return Nothing

        Dim result As New BonusCalculationResultRecord()
        result.Header = header
        result.Lines = GetCalculationLines(currentUser, header.CalculationId)
        result.Details = GetCalculationDetails(currentUser, header.CalculationId, salesPersonId)
        Return result
    End Function

    ''' <summary>
    ''' Lists every calculation header of the branch, current or superseded, newest EntryTime first
    ''' and then higher Id. The requested salesperson name and the creator's login name become empty
    ''' strings when no matching Accounts or Logins row exists.
    ''' </summary>
    Public Function GetCalculationHistory(currentUser As UserIdentity) As List(Of BonusCalculationHeaderRecord)
        Dim history As New List(Of BonusCalculationHeaderRecord)()

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            ' Logins is joined on EnterpriseId and LoginId only, not BranchId. A NULL Remarks
            ' reads as an empty string, while a NULL LoginId or RequestedSalesPersonId would make
            ' the integer conversion throw.
            Using command As New SqlCommand("SELECT h.Id, h.PeriodType, h.PeriodStart, h.PeriodEnd, h.RequestedSalesPersonId, ISNULL(sp.Name, '') AS RequestedSalesPersonName, h.IsCurrent, h.Remarks, h.LoginId, ISNULL(l.LoginName, '') AS CreatedByName, h.EntryTime " &
                                            "FROM BonusCalculationHeaders h " &
                                            "LEFT JOIN Accounts sp ON sp.EnterpriseId = h.EnterpriseId AND sp.BranchId = h.BranchId AND sp.Id = h.RequestedSalesPersonId " &
                                            "LEFT JOIN Logins l ON l.EnterpriseId = h.EnterpriseId AND l.LoginId = h.LoginId " &
                                            "WHERE h.EnterpriseId = @EnterpriseId AND h.BranchId = @BranchId " &
                                            "ORDER BY h.EntryTime DESC, h.Id DESC", connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                connection.Open()
                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        history.Add(New BonusCalculationHeaderRecord With {
                            .CalculationId = Convert.ToInt32(reader("Id"), CultureInfo.InvariantCulture),
                            .PeriodType = Convert.ToString(reader("PeriodType"), CultureInfo.InvariantCulture),
                            .PeriodStart = Convert.ToDateTime(reader("PeriodStart"), CultureInfo.InvariantCulture),
                            .PeriodEnd = Convert.ToDateTime(reader("PeriodEnd"), CultureInfo.InvariantCulture),
                            .RequestedSalesPersonId = Convert.ToInt32(reader("RequestedSalesPersonId"), CultureInfo.InvariantCulture),
                            .RequestedSalesPersonName = Convert.ToString(reader("RequestedSalesPersonName"), CultureInfo.InvariantCulture),
                            .IsCurrent = Convert.ToBoolean(reader("IsCurrent"), CultureInfo.InvariantCulture),
                            .Remarks = Convert.ToString(reader("Remarks"), CultureInfo.InvariantCulture),
                            .CreatedByLoginId = Convert.ToInt32(reader("LoginId"), CultureInfo.InvariantCulture),
                            .CreatedByName = Convert.ToString(reader("CreatedByName"), CultureInfo.InvariantCulture),
                            .CreatedOn = Convert.ToDateTime(reader("EntryTime"), CultureInfo.InvariantCulture)
                        })
                    End While
                End Using
            End Using
        End Using

        Return history
    End Function

    ''' <summary>
    ''' Turns the current run's lines into payment candidates that carry the run Id. Returns an
    ''' empty list, never Nothing, when there is no current run. Amounts are the ones
    ''' GetCalculationLines produces: NetBonus recomputed from GrossBonus and ReturnDeduction, and
    ''' PendingAmount derived from it and the stored PaidAmount.
    ''' </summary>
    Public Function GetBonusVoucherCandidates(currentUser As UserIdentity, periodType As String, fromDate As DateTime, toDate As DateTime, salesPersonId As Integer?) As List(Of BonusVoucherCandidateRecord)
        Dim calculationResult = GetCurrentCalculation(currentUser, periodType, fromDate, toDate, salesPersonId)
        If calculationResult Is Nothing Then Return New List(Of BonusVoucherCandidateRecord)()

        ' The lines keep the NetBonus-descending then name order from GetCalculationLines, and one
        ' candidate is produced per line.
        Return calculationResult.Lines.Select(Function(line) New BonusVoucherCandidateRecord With {
            .CalculationId = calculationResult.Header.CalculationId,
            .SalesPersonId = line.SalesPersonId,
            .SalesPersonName = line.SalesPersonName,
            .GrossBonus = line.GrossBonus,
            .ReturnDeduction = line.ReturnDeduction,
            .NetBonus = line.NetBonus,
            .PaidAmount = line.PaidAmount,
            .PendingAmount = line.PendingAmount
        }).ToList()
    End Function

    ''' <summary>
    ''' Records a bonus payment against one salesperson's line of a stored run. The run need not be
    ''' the current one, since the header is fetched by Id. The steps run on separate connections in
    ''' this order: validate the header and line, check the amount against the unpaid balance, save
    ''' a payment voucher, reload it for its serial number, insert a BonusPayments row, then refresh
    ''' the line's paid totals. Returns the voucher Id, not the BonusPayments Id.
    ''' </summary>
    Public Function PostBonusPayment(currentUser As UserIdentity, calculationId As Integer, salesPersonId As Integer, paidAmount As Decimal, paymentDate As DateTime, paidFromCategoryKey As String, paidFromAccountId As Integer, remarks As String) As Integer
        Dim header = GetCalculationHeaderById(currentUser, calculationId)
        ' The line is picked by SalesPersonId from the run's lines. Both the missing-header and
        ' missing-line cases raise the same InvalidOperationException.
        Dim line = GetCalculationLines(currentUser, calculationId).FirstOrDefault(Function(item) item.SalesPersonId = salesPersonId)
        If header Is Nothing OrElse line Is Nothing Then
            Throw New InvalidOperationException("Bonus calculation record was not found.")
        End If

        ' Payments are summed by period and salesperson, not by calculation Id. A payment made
        ' against an earlier run for the same period therefore reduces what can be paid against
        ' this run.
        Dim alreadyPaid As Decimal = GetPaidAmountForPeriod(currentUser, header.PeriodType, header.PeriodStart, header.PeriodEnd, salesPersonId)
        ' Example: NetBonus 500 and 320 already paid give a balance of 180, so paying 180 succeeds
        ' and 180.01 throws. If 620 has already been paid against a NetBonus of 500, Math.Max
        ' yields 0 and every amount is rejected. Math.Round to 2 digits uses the default to-even
        ' midpoint rule.
        Dim payableBalance As Decimal = Math.Round(Math.Max(line.NetBonus - alreadyPaid, 0D), 2)
        If paidAmount <= 0D OrElse paidAmount > payableBalance Then
            Throw New InvalidOperationException("Bonus payment exceeds the payable balance.")
        End If

        Dim paymentRepository As New PaymentVoucherRepository()
        ' Dates are formatted with the invariant culture as yyyy-MM-dd, so the default voucher
        ' text is the same whatever the server's culture.
        Dim defaultRemarks As String = "Sales bonus payment for " & line.SalesPersonName & " (" & header.PeriodType & ": " & header.PeriodStart.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture) & " to " & header.PeriodEnd.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture) & ")"
        ' The voucher pays the salesperson's account under the "Employee" category from the
        ' account the caller chose. Caller remarks replace the default text and are passed
        ' untrimmed.
        Dim voucherId As Integer = paymentRepository.SaveVoucher(currentUser, New PaymentVoucherRecord With {
            .VoucherDate = paymentDate,
            .PaidToCategoryKey = "Employee",
            .PaidToAccountId = salesPersonId,
            .PaidFromCategoryKey = paidFromCategoryKey,
            .PaidFromAccountId = paidFromAccountId,
            .Amount = paidAmount,
            .Remarks = If(String.IsNullOrWhiteSpace(remarks), defaultRemarks, remarks)
        })
        ' The saved voucher is read back only for its SerialId. If it cannot be found, 0 is stored
        ' as VoucherSerialId.
        Dim voucher = paymentRepository.GetVoucherById(currentUser, voucherId)
        ' The payment Id is computed after the voucher is saved, with the same MAX(Id)+1 scheme
        ' used elsewhere in this class.
        Dim paymentId As Integer = GetNextId("BonusPayments", currentUser.EnterpriseId, currentUser.BranchId)

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("INSERT INTO BonusPayments (EnterpriseId, BranchId, Id, CalculationId, SalesPersonId, PeriodType, PeriodStart, PeriodEnd, VoucherId, VoucherSerialId, PaidAmount, PaymentDate, Remarks, LoginId, EntryTime) VALUES (@EnterpriseId, @BranchId, @Id, @CalculationId, @SalesPersonId, @PeriodType, @PeriodStart, @PeriodEnd, @VoucherId, @VoucherSerialId, @PaidAmount, @PaymentDate, @Remarks, @LoginId, @EntryTime)", connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@Id", paymentId)
                command.Parameters.AddWithValue("@CalculationId", calculationId)
                command.Parameters.AddWithValue("@SalesPersonId", salesPersonId)
                command.Parameters.AddWithValue("@PeriodType", header.PeriodType)
                command.Parameters.AddWithValue("@PeriodStart", header.PeriodStart.Date)
                command.Parameters.AddWithValue("@PeriodEnd", header.PeriodEnd.Date)
                command.Parameters.AddWithValue("@VoucherId", voucherId)
                command.Parameters.AddWithValue("@VoucherSerialId", If(voucher Is Nothing, 0, voucher.SerialId))
                command.Parameters.AddWithValue("@PaidAmount", paidAmount)
                command.Parameters.AddWithValue("@PaymentDate", paymentDate)
                ' Only the caller's remarks are stored here, trimmed, or NULL when they are blank;
                ' the default voucher text is not copied into BonusPayments.
                command.Parameters.AddWithValue("@Remarks", If(String.IsNullOrWhiteSpace(remarks), DirectCast(DBNull.Value, Object), remarks.Trim()))
                command.Parameters.AddWithValue("@LoginId", currentUser.UserId)
                command.Parameters.AddWithValue("@EntryTime", DateTime.Now)
                connection.Open()
                command.ExecuteNonQuery()
            End Using
        End Using

        ' This must run after the insert, so the period total it recomputes includes the payment
        ' just recorded.
        UpdateLinePaymentTotals(currentUser, calculationId, salesPersonId)
        Return voucherId
    End Function

    ''' <summary>
    ''' Lists payments for one exact period. PeriodType, PeriodStart and PeriodEnd must all equal
    ''' the stored values, so a range that only overlaps a period returns nothing. Payments whose
    ''' voucher is marked deleted are excluded. Payments with no matching voucher row are kept,
    ''' because the LEFT JOIN gives NULL, which ISNULL turns into 0. Newest payment date comes
    ''' first, then higher Id.
    ''' </summary>
    Public Function GetBonusPayments(currentUser As UserIdentity, periodType As String, fromDate As DateTime, toDate As DateTime, salesPersonId As Integer?) As List(Of BonusPaymentRecord)
        Dim sql As String = "SELECT p.Id, p.CalculationId, p.SalesPersonId, ISNULL(sp.Name, '') AS SalesPersonName, p.PeriodType, p.PeriodStart, p.PeriodEnd, p.VoucherId, p.VoucherSerialId, p.PaidAmount, p.PaymentDate, p.LoginId, ISNULL(l.LoginName, '') AS CreatedByName, p.EntryTime, p.Remarks " &
                            "FROM BonusPayments p " &
                            "LEFT JOIN Accounts sp ON sp.EnterpriseId = p.EnterpriseId AND sp.BranchId = p.BranchId AND sp.Id = p.SalesPersonId " &
                            "LEFT JOIN Logins l ON l.EnterpriseId = p.EnterpriseId AND l.LoginId = p.LoginId " &
                            "LEFT JOIN Vouchers v ON v.EnterpriseId = p.EnterpriseId AND v.BranchId = p.BranchId AND v.Id = p.VoucherId " &
                            "WHERE p.EnterpriseId = @EnterpriseId AND p.BranchId = @BranchId AND p.PeriodType = @PeriodType AND p.PeriodStart = @PeriodStart AND p.PeriodEnd = @PeriodEnd AND ISNULL(v.Deleted, 0) = 0 "

        ' A null or non-positive salesPersonId lists every salesperson's payments for the period.
        ' The binding test below must match this one.
        If salesPersonId.HasValue AndAlso salesPersonId.Value > 0 Then
            sql &= "AND p.SalesPersonId = @SalesPersonId "
        End If

        sql &= "ORDER BY p.PaymentDate DESC, p.Id DESC"

        Dim payments As New List(Of BonusPaymentRecord)()

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@PeriodType", periodType)
                ' The dates are truncated to midnight because PostBonusPayment stores PeriodStart
                ' and PeriodEnd as bare dates, and the comparison is an exact equality.
                command.Parameters.AddWithValue("@PeriodStart", fromDate.Date)
                command.Parameters.AddWithValue("@PeriodEnd", toDate.Date)
                If salesPersonId.HasValue AndAlso salesPersonId.Value > 0 Then
                    command.Parameters.AddWithValue("@SalesPersonId", salesPersonId.Value)
                End If
                connection.Open()
                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        payments.Add(New BonusPaymentRecord With {
                            .PaymentId = Convert.ToInt32(reader("Id"), CultureInfo.InvariantCulture),
                            .CalculationId = Convert.ToInt32(reader("CalculationId"), CultureInfo.InvariantCulture),
                            .SalesPersonId = Convert.ToInt32(reader("SalesPersonId"), CultureInfo.InvariantCulture),
                            .SalesPersonName = Convert.ToString(reader("SalesPersonName"), CultureInfo.InvariantCulture),
                            .PeriodType = Convert.ToString(reader("PeriodType"), CultureInfo.InvariantCulture),
                            .PeriodStart = Convert.ToDateTime(reader("PeriodStart"), CultureInfo.InvariantCulture),
                            .PeriodEnd = Convert.ToDateTime(reader("PeriodEnd"), CultureInfo.InvariantCulture),
                            .VoucherId = Convert.ToInt32(reader("VoucherId"), CultureInfo.InvariantCulture),
                            .VoucherSerialId = Convert.ToInt32(reader("VoucherSerialId"), CultureInfo.InvariantCulture),
                            .PaidAmount = Convert.ToDecimal(reader("PaidAmount"), CultureInfo.InvariantCulture),
                            .PaymentDate = Convert.ToDateTime(reader("PaymentDate"), CultureInfo.InvariantCulture),
                            .CreatedByLoginId = Convert.ToInt32(reader("LoginId"), CultureInfo.InvariantCulture),
                            .CreatedByName = Convert.ToString(reader("CreatedByName"), CultureInfo.InvariantCulture),
                            .CreatedOn = Convert.ToDateTime(reader("EntryTime"), CultureInfo.InvariantCulture),
                            .Remarks = Convert.ToString(reader("Remarks"), CultureInfo.InvariantCulture)
                        })
                    End While
                End Using
            End Using
        End Using

        Return payments
    End Function

    ''' <summary>
    ''' Totals every payment for one salesperson and exact period across all calculation runs.
    ''' Payments whose voucher is marked deleted are skipped; those without a voucher row still
    ''' count. Example: payments of 200 and 150, where the 150 voucher is marked deleted, total 200.
    ''' </summary>
    Public Function GetPaidAmountForPeriod(currentUser As UserIdentity, periodType As String, fromDate As DateTime, toDate As DateTime, salesPersonId As Integer) As Decimal
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT ISNULL(SUM(p.PaidAmount), 0) FROM BonusPayments p LEFT JOIN Vouchers v ON v.EnterpriseId = p.EnterpriseId AND v.BranchId = p.BranchId AND v.Id = p.VoucherId WHERE p.EnterpriseId = @EnterpriseId AND p.BranchId = @BranchId AND p.PeriodType = @PeriodType AND p.PeriodStart = @PeriodStart AND p.PeriodEnd = @PeriodEnd AND p.SalesPersonId = @SalesPersonId AND ISNULL(v.Deleted, 0) = 0", connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@PeriodType", periodType)
                command.Parameters.AddWithValue("@PeriodStart", fromDate.Date)
                command.Parameters.AddWithValue("@PeriodEnd", toDate.Date)
                command.Parameters.AddWithValue("@SalesPersonId", salesPersonId)
                connection.Open()
                ' SUM over no rows yields NULL, which ISNULL turns into 0. The scalar therefore
                ' always converts, and the result is 0 when nothing has been paid.
                Return Convert.ToDecimal(command.ExecuteScalar(), CultureInfo.InvariantCulture)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Writes the period's paid total into this salesperson's line of the given run only; lines of
    ''' other runs for the same period are not updated. Returns without changes when the header no
    ''' longer exists.
    ''' </summary>
    Private Sub UpdateLinePaymentTotals(currentUser As UserIdentity, calculationId As Integer, salesPersonId As Integer)
        Dim header = GetCalculationHeaderById(currentUser, calculationId)
        If header Is Nothing Then Return

        Dim paidAmount As Decimal = GetPaidAmountForPeriod(currentUser, header.PeriodType, header.PeriodStart, header.PeriodEnd, salesPersonId)
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            ' PendingAmount is derived here from the stored NetBonus column and clamped at zero.
            ' With NetBonus 500 and 620 paid, PaidAmount becomes 620 and PendingAmount 0.
            ' GetCalculationLines recomputes both NetBonus and PendingAmount when reading, so what
            ' callers see depends on GrossBonus, ReturnDeduction and PaidAmount.
            Using command As New SqlCommand("UPDATE BonusCalculationLines SET PaidAmount = @PaidAmount, PendingAmount = CASE WHEN NetBonus - @PaidAmount > 0 THEN NetBonus - @PaidAmount ELSE 0 END WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND CalculationId = @CalculationId AND SalesPersonId = @SalesPersonId", connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@CalculationId", calculationId)
                command.Parameters.AddWithValue("@SalesPersonId", salesPersonId)
                command.Parameters.AddWithValue("@PaidAmount", paidAmount)
                connection.Open()
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Finds the current header for an exact period match. A positive salesPersonId selects the run
    ''' requested for that salesperson. Otherwise it selects the run for all salespersons, whose
    ''' RequestedSalesPersonId is 0 or NULL. If more than one header is flagged current, the newest
    ''' EntryTime wins, then the higher Id. Returns Nothing when none matches.
    ''' </summary>
    Private Function GetCurrentCalculationHeader(currentUser As UserIdentity, periodType As String, fromDate As DateTime, toDate As DateTime, salesPersonId As Integer?) As BonusCalculationHeaderRecord
        Dim sql As String = "SELECT TOP 1 h.Id, h.PeriodType, h.PeriodStart, h.PeriodEnd, h.RequestedSalesPersonId, ISNULL(sp.Name, '') AS RequestedSalesPersonName, h.IsCurrent, h.Remarks, h.LoginId, ISNULL(l.LoginName, '') AS CreatedByName, h.EntryTime " &
                            "FROM BonusCalculationHeaders h " &
                            "LEFT JOIN Accounts sp ON sp.EnterpriseId = h.EnterpriseId AND sp.BranchId = h.BranchId AND sp.Id = h.RequestedSalesPersonId " &
                            "LEFT JOIN Logins l ON l.EnterpriseId = h.EnterpriseId AND l.LoginId = h.LoginId " &
                            "WHERE h.EnterpriseId = @EnterpriseId AND h.BranchId = @BranchId AND h.PeriodType = @PeriodType AND h.PeriodStart = @PeriodStart AND h.PeriodEnd = @PeriodEnd AND h.IsCurrent = 1 "

        If salesPersonId.HasValue AndAlso salesPersonId.Value > 0 Then
            sql &= "AND h.RequestedSalesPersonId = @RequestedSalesPersonId "
        Else
            ' ISNULL makes a header stored with a NULL RequestedSalesPersonId count as the
            ' all-salespersons scope, the same as 0.
            sql &= "AND ISNULL(h.RequestedSalesPersonId, 0) = 0 "
        End If

        sql &= "ORDER BY h.EntryTime DESC, h.Id DESC"

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@PeriodType", periodType)
                command.Parameters.AddWithValue("@PeriodStart", fromDate.Date)
                command.Parameters.AddWithValue("@PeriodEnd", toDate.Date)
                ' The parameter is added only on the branch that put @RequestedSalesPersonId into
                ' the SQL.
                If salesPersonId.HasValue AndAlso salesPersonId.Value > 0 Then
                    command.Parameters.AddWithValue("@RequestedSalesPersonId", salesPersonId.Value)
                End If
                connection.Open()
                Using reader As SqlDataReader = command.ExecuteReader()
                    ' Only the first row is read. Returning from inside the Using blocks still
                    ' disposes the reader, command and connection.
                    If reader.Read() Then
                        Return ReadCalculationHeader(reader)
                    End If
                End Using
            End Using
        End Using

        Return Nothing
    End Function

    ''' <summary>
    ''' Looks a header up by Id alone, current or superseded, so payments can be posted against any
    ''' stored run of the branch. Returns Nothing when the Id is not found in this branch.
    ''' </summary>
    Private Function GetCalculationHeaderById(currentUser As UserIdentity, calculationId As Integer) As BonusCalculationHeaderRecord
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT TOP 1 h.Id, h.PeriodType, h.PeriodStart, h.PeriodEnd, h.RequestedSalesPersonId, ISNULL(sp.Name, '') AS RequestedSalesPersonName, h.IsCurrent, h.Remarks, h.LoginId, ISNULL(l.LoginName, '') AS CreatedByName, h.EntryTime " &
                                            "FROM BonusCalculationHeaders h " &
                                            "LEFT JOIN Accounts sp ON sp.EnterpriseId = h.EnterpriseId AND sp.BranchId = h.BranchId AND sp.Id = h.RequestedSalesPersonId " &
                                            "LEFT JOIN Logins l ON l.EnterpriseId = h.EnterpriseId AND l.LoginId = h.LoginId " &
                                            "WHERE h.EnterpriseId = @EnterpriseId AND h.BranchId = @BranchId AND h.Id = @Id", connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@Id", calculationId)
                connection.Open()
                Using reader As SqlDataReader = command.ExecuteReader()
                    If reader.Read() Then
                        Return ReadCalculationHeader(reader)
                    End If
                End Using
            End Using
        End Using

        Return Nothing
    End Function

    ''' <summary>
    ''' Reads all lines of one run, highest stored NetBonus first and then by name. NetBonus and
    ''' PendingAmount are not taken from their columns but recomputed from GrossBonus,
    ''' ReturnDeduction and PaidAmount. The sort order uses the stored NetBonus.
    ''' </summary>
    Private Function GetCalculationLines(currentUser As UserIdentity, calculationId As Integer) As List(Of BonusCalculationLineRecord)
        Dim lines As New List(Of BonusCalculationLineRecord)()

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT CalculationId, SalesPersonId, SalesPersonName, TotalSales, TotalInvoices, ReturnsAmount, AdjustedSales, TargetAmount, AchievedPercent, AppliedRule, GrossBonus, ReturnDeduction, NetBonus, PaidAmount, PendingAmount FROM BonusCalculationLines WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND CalculationId = @CalculationId ORDER BY NetBonus DESC, SalesPersonName", connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@CalculationId", calculationId)
                connection.Open()
                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        Dim grossBonus As Decimal = Convert.ToDecimal(reader("GrossBonus"), CultureInfo.InvariantCulture)
                        Dim returnDeduction As Decimal = Convert.ToDecimal(reader("ReturnDeduction"), CultureInfo.InvariantCulture)
                        Dim paidAmount As Decimal = Convert.ToDecimal(reader("PaidAmount"), CultureInfo.InvariantCulture)
                        ' The deduction is clamped so the net is never negative, and the result is
                        ' rounded to cents. GrossBonus 120.456 with ReturnDeduction 20 gives
                        ' 100.46; GrossBonus 50 with ReturnDeduction 80 gives 0.
                        Dim netBonus As Decimal = Math.Round(Math.Max(grossBonus - returnDeduction, 0D), 2)
                        ' PendingAmount uses the recomputed net. With NetBonus 100.46 and 150
                        ' paid, PendingAmount is 0; with 40 paid, it is 60.46. A NULL AppliedRule
                        ' reads as an empty string, while a NULL numeric column would make its
                        ' conversion throw.
                        lines.Add(New BonusCalculationLineRecord With {
                            .CalculationId = Convert.ToInt32(reader("CalculationId"), CultureInfo.InvariantCulture),
                            .SalesPersonId = Convert.ToInt32(reader("SalesPersonId"), CultureInfo.InvariantCulture),
                            .SalesPersonName = Convert.ToString(reader("SalesPersonName"), CultureInfo.InvariantCulture),
                            .TotalSales = Convert.ToDecimal(reader("TotalSales"), CultureInfo.InvariantCulture),
                            .TotalInvoices = Convert.ToInt32(reader("TotalInvoices"), CultureInfo.InvariantCulture),
                            .ReturnsAmount = Convert.ToDecimal(reader("ReturnsAmount"), CultureInfo.InvariantCulture),
                            .AdjustedSales = Convert.ToDecimal(reader("AdjustedSales"), CultureInfo.InvariantCulture),
                            .TargetAmount = Convert.ToDecimal(reader("TargetAmount"), CultureInfo.InvariantCulture),
                            .AchievedPercent = Convert.ToDecimal(reader("AchievedPercent"), CultureInfo.InvariantCulture),
                            .AppliedRule = Convert.ToString(reader("AppliedRule"), CultureInfo.InvariantCulture),
                            .GrossBonus = grossBonus,
                            .ReturnDeduction = returnDeduction,
                            .NetBonus = netBonus,
                            .PaidAmount = paidAmount,
                            .PendingAmount = Math.Round(Math.Max(netBonus - paidAmount, 0D), 2)
                        })
                    End While
                End Using
            End Using
        End Using

        Return lines
    End Function

    ''' <summary>
    ''' Reads a run's details, optionally limited to one salesperson when the id is positive. Rows
    ''' come back in EntryDate order, with RowNo breaking ties between entries on the same date.
    ''' </summary>
    Private Function GetCalculationDetails(currentUser As UserIdentity, calculationId As Integer, salesPersonId As Integer?) As List(Of BonusCalculationDetailRecord)
        Dim sql As String = "SELECT CalculationId, SalesPersonId, RowNo, EntryType, SourceInvoiceId, SourceSerialId, EntryDate, SourceAmount, BonusAmount, ReturnDeductionAmount, NetAmount, RuleName, DetailText " &
                            "FROM BonusCalculationDetails WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND CalculationId = @CalculationId "

        ' This check and the binding check below must stay identical, so @SalesPersonId is added
        ' exactly when the SQL uses it.
        If salesPersonId.HasValue AndAlso salesPersonId.Value > 0 Then
            sql &= "AND SalesPersonId = @SalesPersonId "
        End If

        sql &= "ORDER BY EntryDate, RowNo"
        Dim details As New List(Of BonusCalculationDetailRecord)()

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@CalculationId", calculationId)
                If salesPersonId.HasValue AndAlso salesPersonId.Value > 0 Then
                    command.Parameters.AddWithValue("@SalesPersonId", salesPersonId.Value)
                End If
                connection.Open()
                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        details.Add(New BonusCalculationDetailRecord With {
                            .CalculationId = Convert.ToInt32(reader("CalculationId"), CultureInfo.InvariantCulture),
                            .SalesPersonId = Convert.ToInt32(reader("SalesPersonId"), CultureInfo.InvariantCulture),
                            .RowNo = Convert.ToInt32(reader("RowNo"), CultureInfo.InvariantCulture),
                            .EntryType = Convert.ToString(reader("EntryType"), CultureInfo.InvariantCulture),
                            .SourceInvoiceId = Convert.ToInt32(reader("SourceInvoiceId"), CultureInfo.InvariantCulture),
                            .SourceSerialId = Convert.ToInt32(reader("SourceSerialId"), CultureInfo.InvariantCulture),
                            .EntryDate = Convert.ToDateTime(reader("EntryDate"), CultureInfo.InvariantCulture),
                            .SourceAmount = Convert.ToDecimal(reader("SourceAmount"), CultureInfo.InvariantCulture),
                            .BonusAmount = Convert.ToDecimal(reader("BonusAmount"), CultureInfo.InvariantCulture),
                            .ReturnDeductionAmount = Convert.ToDecimal(reader("ReturnDeductionAmount"), CultureInfo.InvariantCulture),
                            .NetAmount = Convert.ToDecimal(reader("NetAmount"), CultureInfo.InvariantCulture),
                            .RuleName = Convert.ToString(reader("RuleName"), CultureInfo.InvariantCulture),
                            .DetailText = Convert.ToString(reader("DetailText"), CultureInfo.InvariantCulture)
                        })
                    End While
                End Using
            End Using
        End Using

        Return details
    End Function

    ''' <summary>
    ''' Maps the current row to a header record and is shared by GetCurrentCalculationHeader and
    ''' GetCalculationHeaderById. Both queries must therefore select these exact names, including
    ''' the RequestedSalesPersonName and CreatedByName aliases. A NULL Remarks becomes an empty
    ''' string; a NULL LoginId, RequestedSalesPersonId or EntryTime would make its conversion throw.
    ''' </summary>
    Private Function ReadCalculationHeader(reader As SqlDataReader) As BonusCalculationHeaderRecord
        Return New BonusCalculationHeaderRecord With {
            .CalculationId = Convert.ToInt32(reader("Id"), CultureInfo.InvariantCulture),
            .PeriodType = Convert.ToString(reader("PeriodType"), CultureInfo.InvariantCulture),
            .PeriodStart = Convert.ToDateTime(reader("PeriodStart"), CultureInfo.InvariantCulture),
            .PeriodEnd = Convert.ToDateTime(reader("PeriodEnd"), CultureInfo.InvariantCulture),
            .RequestedSalesPersonId = Convert.ToInt32(reader("RequestedSalesPersonId"), CultureInfo.InvariantCulture),
            .RequestedSalesPersonName = Convert.ToString(reader("RequestedSalesPersonName"), CultureInfo.InvariantCulture),
            .IsCurrent = Convert.ToBoolean(reader("IsCurrent"), CultureInfo.InvariantCulture),
            .Remarks = Convert.ToString(reader("Remarks"), CultureInfo.InvariantCulture),
            .CreatedByLoginId = Convert.ToInt32(reader("LoginId"), CultureInfo.InvariantCulture),
            .CreatedByName = Convert.ToString(reader("CreatedByName"), CultureInfo.InvariantCulture),
            .CreatedOn = Convert.ToDateTime(reader("EntryTime"), CultureInfo.InvariantCulture)
        }
    End Function

    ''' <summary>
    ''' Overwrites every editable column of the rule with the record's values and stamps ModifiedBy
    ''' and ModifiedTime. LoginId and EntryTime keep their original values. The WHERE clause does
    ''' not test Deleted, so updating a soft-deleted rule changes its values but leaves it deleted.
    ''' </summary>
    Private Sub UpdateBonusRule(currentUser As UserIdentity, rule As BonusRuleRecord)
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("UPDATE BonusRules SET RuleName = @RuleName, RuleType = @RuleType, PeriodType = @PeriodType, BonusPercent = @BonusPercent, FixedBonusAmount = @FixedBonusAmount, ThresholdAmount = @ThresholdAmount, TargetAmount = @TargetAmount, SalesPersonId = @SalesPersonId, ApplyToAllSalesPersons = @ApplyToAllSalesPersons, IsActive = @IsActive, StartDate = @StartDate, EndDate = @EndDate, ModifiedBy = @ModifiedBy, ModifiedTime = @ModifiedTime WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND Id = @Id", connection)
                BindBonusRuleParameters(command, currentUser, rule, rule.RuleId, True)
                connection.Open()
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Overwrites the editable target columns and the modification stamp, keeping the creation
    ''' stamp. As with rules, the row is matched by Id within the branch whatever its Deleted flag.
    ''' </summary>
    Private Sub UpdateBonusTarget(currentUser As UserIdentity, target As BonusTargetRecord)
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("UPDATE BonusTargets SET TargetName = @TargetName, PeriodType = @PeriodType, SalesPersonId = @SalesPersonId, ApplyToAllSalesPersons = @ApplyToAllSalesPersons, TargetAmount = @TargetAmount, BonusPercent = @BonusPercent, FixedBonusAmount = @FixedBonusAmount, IsActive = @IsActive, StartDate = @StartDate, EndDate = @EndDate, ModifiedBy = @ModifiedBy, ModifiedTime = @ModifiedTime WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND Id = @Id", connection)
                BindBonusTargetParameters(command, currentUser, target, target.TargetId, True)
                connection.Open()
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Binds the same parameter names for the INSERT in SaveBonusRule and the UPDATE in
    ''' UpdateBonusRule; ruleId is passed separately because a new rule has no Id yet. AddWithValue
    ''' infers each SQL type from the .NET value. RuleName must not be Nothing, because Trim is
    ''' called on it.
    ''' </summary>
    Private Sub BindBonusRuleParameters(command As SqlCommand, currentUser As UserIdentity, rule As BonusRuleRecord, ruleId As Integer, isUpdate As Boolean)
        command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
        command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
        command.Parameters.AddWithValue("@Id", ruleId)
        command.Parameters.AddWithValue("@RuleName", rule.RuleName.Trim())
        command.Parameters.AddWithValue("@RuleType", rule.RuleType)
        command.Parameters.AddWithValue("@PeriodType", rule.PeriodType)
        command.Parameters.AddWithValue("@BonusPercent", rule.BonusPercent)
        command.Parameters.AddWithValue("@FixedBonusAmount", rule.FixedBonusAmount)
        command.Parameters.AddWithValue("@ThresholdAmount", rule.ThresholdAmount)
        command.Parameters.AddWithValue("@TargetAmount", rule.TargetAmount)
        ' A rule for all salespersons is stored with SalesPersonId 0 whatever the record held.
        ' GetApplicableRules then finds it through ApplyToAllSalesPersons rather than by id.
        command.Parameters.AddWithValue("@SalesPersonId", If(rule.ApplyToAllSalesPersons, 0, rule.SalesPersonId))
        command.Parameters.AddWithValue("@ApplyToAllSalesPersons", rule.ApplyToAllSalesPersons)
        command.Parameters.AddWithValue("@IsActive", rule.IsActive)
        ' Dates are stored without their time part, and a missing date becomes NULL.
        ' GetApplicableRules treats that NULL as an open bound.
        command.Parameters.AddWithValue("@StartDate", If(rule.StartDate.HasValue, DirectCast(rule.StartDate.Value.Date, Object), DBNull.Value))
        command.Parameters.AddWithValue("@EndDate", If(rule.EndDate.HasValue, DirectCast(rule.EndDate.Value.Date, Object), DBNull.Value))
        ' Creation stamps are bound only on insert, since the UPDATE text has no @LoginId or
        ' @EntryTime and must not change them.
        If Not isUpdate Then
            command.Parameters.AddWithValue("@LoginId", currentUser.UserId)
            command.Parameters.AddWithValue("@EntryTime", DateTime.Now)
        End If
        ' ModifiedBy and ModifiedTime are set on insert too, so a brand-new rule already shows its
        ' creator as its last modifier.
        command.Parameters.AddWithValue("@ModifiedBy", currentUser.UserId)
        command.Parameters.AddWithValue("@ModifiedTime", DateTime.Now)
    End Sub

    ''' <summary>
    ''' Counterpart of BindBonusRuleParameters for targets, with the same rules. TargetName is
    ''' trimmed and must not be Nothing, SalesPersonId is forced to 0 for all-salesperson targets,
    ''' dates are stored bare or as NULL, and creation stamps are bound on insert only.
    ''' </summary>
    Private Sub BindBonusTargetParameters(command As SqlCommand, currentUser As UserIdentity, target As BonusTargetRecord, targetId As Integer, isUpdate As Boolean)
        command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
        command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
        command.Parameters.AddWithValue("@Id", targetId)
        command.Parameters.AddWithValue("@TargetName", target.TargetName.Trim())
        command.Parameters.AddWithValue("@PeriodType", target.PeriodType)
        command.Parameters.AddWithValue("@SalesPersonId", If(target.ApplyToAllSalesPersons, 0, target.SalesPersonId))
        command.Parameters.AddWithValue("@ApplyToAllSalesPersons", target.ApplyToAllSalesPersons)
        command.Parameters.AddWithValue("@TargetAmount", target.TargetAmount)
        command.Parameters.AddWithValue("@BonusPercent", target.BonusPercent)
        command.Parameters.AddWithValue("@FixedBonusAmount", target.FixedBonusAmount)
        command.Parameters.AddWithValue("@IsActive", target.IsActive)
        command.Parameters.AddWithValue("@StartDate", If(target.StartDate.HasValue, DirectCast(target.StartDate.Value.Date, Object), DBNull.Value))
        command.Parameters.AddWithValue("@EndDate", If(target.EndDate.HasValue, DirectCast(target.EndDate.Value.Date, Object), DBNull.Value))
        If Not isUpdate Then
            command.Parameters.AddWithValue("@LoginId", currentUser.UserId)
            command.Parameters.AddWithValue("@EntryTime", DateTime.Now)
        End If
        command.Parameters.AddWithValue("@ModifiedBy", currentUser.UserId)
        command.Parameters.AddWithValue("@ModifiedTime", DateTime.Now)
    End Sub

    Private Function ReadBonusRules(sql As String, currentUser As UserIdentity, parameterBinder As Action(Of SqlCommand)) As List(Of BonusRuleRecord)
        Dim rules As New List(Of BonusRuleRecord)

        Using connection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                ' The list queries pass Nothing because they need no extra parameters; lookups and
                ' applicability checks pass a lambda that adds theirs.
                If parameterBinder IsNot Nothing Then
                    parameterBinder(command)
                End If

                connection.Open()
                Using reader = command.ExecuteReader()
                    While reader.Read()
                        rules.Add(New BonusRuleRecord With {
                            .RuleId = Convert.ToInt32(reader("Id"), CultureInfo.InvariantCulture),
                            .RuleName = Convert.ToString(reader("RuleName"), CultureInfo.InvariantCulture),
                            .RuleType = Convert.ToString(reader("RuleType"), CultureInfo.InvariantCulture),
                            .PeriodType = Convert.ToString(reader("PeriodType"), CultureInfo.InvariantCulture),
                            .BonusPercent = Convert.ToDecimal(reader("BonusPercent"), CultureInfo.InvariantCulture),
                            .FixedBonusAmount = Convert.ToDecimal(reader("FixedBonusAmount"), CultureInfo.InvariantCulture),
                            .ThresholdAmount = Convert.ToDecimal(reader("ThresholdAmount"), CultureInfo.InvariantCulture),
                            .TargetAmount = Convert.ToDecimal(reader("TargetAmount"), CultureInfo.InvariantCulture),
                            .SalesPersonId = Convert.ToInt32(reader("SalesPersonId"), CultureInfo.InvariantCulture),
                            .SalesPersonName = Convert.ToString(reader("SalesPersonName"), CultureInfo.InvariantCulture),
                            .ApplyToAllSalesPersons = Convert.ToBoolean(reader("ApplyToAllSalesPersons"), CultureInfo.InvariantCulture),
                            .IsActive = Convert.ToBoolean(reader("IsActive"), CultureInfo.InvariantCulture),
                            .StartDate = If(reader("StartDate") IsNot DBNull.Value, CType(Convert.ToDateTime(reader("StartDate"), CultureInfo.InvariantCulture), DateTime?), Nothing),
                            .EndDate = If(reader("EndDate") IsNot DBNull.Value, CType(Convert.ToDateTime(reader("EndDate"), CultureInfo.InvariantCulture), DateTime?), Nothing),
                            .CreatedByLoginId = Convert.ToInt32(reader("LoginId"), CultureInfo.InvariantCulture),
                            .CreatedOn = If(reader("EntryTime") IsNot DBNull.Value, CType(Convert.ToDateTime(reader("EntryTime"), CultureInfo.InvariantCulture), DateTime?), Nothing),
                            .ModifiedByLoginId = Convert.ToInt32(reader("ModifiedBy"), CultureInfo.InvariantCulture),
                            .ModifiedOn = If(reader("ModifiedTime") IsNot DBNull.Value, CType(Convert.ToDateTime(reader("ModifiedTime"), CultureInfo.InvariantCulture), DateTime?), Nothing)
                        })
                    End While
                End Using
            End Using
        End Using

        Return rules
    End Function

    ''' <summary>
    ''' Same contract as ReadBonusRules, for BonusTargets. Enterprise and branch are bound here,
    ''' extra parameters come through the optional binder, and the SQL must select every column read
    ''' by name. Nullable dates map DBNull to Nothing, and LoginId and ModifiedBy must not be NULL.
    ''' </summary>
    Private Function ReadBonusTargets(sql As String, currentUser As UserIdentity, parameterBinder As Action(Of SqlCommand)) As List(Of BonusTargetRecord)
        Dim targets As New List(Of BonusTargetRecord)

        Using connection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                If parameterBinder IsNot Nothing Then
                    parameterBinder(command)
                End If

                connection.Open()
                Using reader = command.ExecuteReader()
                    While reader.Read()
                        targets.Add(New BonusTargetRecord With {
                            .TargetId = Convert.ToInt32(reader("Id"), CultureInfo.InvariantCulture),
                            .TargetName = Convert.ToString(reader("TargetName"), CultureInfo.InvariantCulture),
                            .PeriodType = Convert.ToString(reader("PeriodType"), CultureInfo.InvariantCulture),
                            .SalesPersonId = Convert.ToInt32(reader("SalesPersonId"), CultureInfo.InvariantCulture),
                            .SalesPersonName = Convert.ToString(reader("SalesPersonName"), CultureInfo.InvariantCulture),
                            .ApplyToAllSalesPersons = Convert.ToBoolean(reader("ApplyToAllSalesPersons"), CultureInfo.InvariantCulture),
                            .TargetAmount = Convert.ToDecimal(reader("TargetAmount"), CultureInfo.InvariantCulture),
                            .BonusPercent = Convert.ToDecimal(reader("BonusPercent"), CultureInfo.InvariantCulture),
                            .FixedBonusAmount = Convert.ToDecimal(reader("FixedBonusAmount"), CultureInfo.InvariantCulture),
                            .IsActive = Convert.ToBoolean(reader("IsActive"), CultureInfo.InvariantCulture),
                            .StartDate = If(reader("StartDate") IsNot DBNull.Value, CType(Convert.ToDateTime(reader("StartDate"), CultureInfo.InvariantCulture), DateTime?), Nothing),
                            .EndDate = If(reader("EndDate") IsNot DBNull.Value, CType(Convert.ToDateTime(reader("EndDate"), CultureInfo.InvariantCulture), DateTime?), Nothing),
                            .CreatedByLoginId = Convert.ToInt32(reader("LoginId"), CultureInfo.InvariantCulture),
                            .CreatedOn = If(reader("EntryTime") IsNot DBNull.Value, CType(Convert.ToDateTime(reader("EntryTime"), CultureInfo.InvariantCulture), DateTime?), Nothing),
                            .ModifiedByLoginId = Convert.ToInt32(reader("ModifiedBy"), CultureInfo.InvariantCulture),
                            .ModifiedOn = If(reader("ModifiedTime") IsNot DBNull.Value, CType(Convert.ToDateTime(reader("ModifiedTime"), CultureInfo.InvariantCulture), DateTime?), Nothing)
                        })
                    End While
                End Using
            End Using
        End Using

        Return targets
    End Function

    ''' <summary>
    ''' Computes the next Id as the highest Id of the branch plus one. Example: with Ids 1, 2 and 41
    ''' present, the result is 42, and an empty branch gets 1. Soft-deleted rows still count toward
    ''' MAX, so their Ids are not handed out again.
    ''' </summary>
    Private Function GetNextId(tableName As String, enterpriseId As Integer, branchId As Integer) As Integer
        ' tableName becomes part of the SQL text itself rather than a parameter. Every call in
        ' this class passes one of four fixed table names.
        Dim sql As String = "SELECT ISNULL(MAX(Id), 0) + 1 FROM " & tableName & " WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId"
        Using connection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@BranchId", branchId)
                connection.Open()
                Return Convert.ToInt32(command.ExecuteScalar(), CultureInfo.InvariantCulture)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Plain holder for one row of GetSalesInvoices, with no logic of its own.
    ''' </summary>
    Public Class BonusSalesInvoiceData
        Public Property InvoiceId As Integer
        Public Property SerialId As Integer
        ''' <summary>
        ''' EntryDate is EntryTime, or Date when EntryTime is NULL, and is the value the period
        ''' window was applied to. InvoiceDate is always the invoice's Date column.
        ''' </summary>
        Public Property EntryDate As DateTime
        Public Property InvoiceDate As DateTime
        Public Property SalesPersonId As Integer
        Public Property SalesPersonName As String
        ''' <summary>
        ''' NetAmount is the invoice Total and DiscountAmount its ProductWiseDiscountTotal, each 0
        ''' when NULL in the database.
        ''' </summary>
        Public Property NetAmount As Decimal
        Public Property DiscountAmount As Decimal
    End Class

    ''' <summary>
    ''' Plain holder for one row of GetSalesReturns, with no logic of its own.
    ''' </summary>
    Public Class BonusSalesReturnData
        Public Property ReturnInvoiceId As Integer
        Public Property SerialId As Integer
        Public Property EntryDate As DateTime
        ''' <summary>
        ''' Id of the sales invoice the return points to; only returns whose source invoice exists
        ''' and is not deleted are read.
        ''' </summary>
        Public Property SourceInvoiceId As Integer
        ''' <summary>
        ''' Taken from the source invoice, not the return, and 0 when that invoice has no
        ''' salesperson.
        ''' </summary>
        Public Property SalesPersonId As Integer
        Public Property SalesPersonName As String
        Public Property ReturnAmount As Decimal
        Public Property SourceInvoiceAmount As Decimal
    End Class
End Class

''' <summary>
''' Header of a stored calculation run, filled by ReadCalculationHeader and GetCalculationHistory
''' and saved by SaveCalculationResult.
''' </summary>
Public Class BonusCalculationHeaderRecord
    Public Property CalculationId As Integer
    Public Property PeriodType As String
    Public Property PeriodStart As DateTime
    Public Property PeriodEnd As DateTime
    ''' <summary>
    ''' 0 marks a run for all salespersons. SaveCalculationResult and GetCurrentCalculationHeader
    ''' keep that scope apart from runs for a single salesperson.
    ''' </summary>
    Public Property RequestedSalesPersonId As Integer
    Public Property RequestedSalesPersonName As String
    ''' <summary>
    ''' True for at most one run per period and scope after each SaveCalculationResult, which clears
    ''' the flag on older matching runs before inserting.
    ''' </summary>
    Public Property IsCurrent As Boolean
    Public Property Remarks As String
    Public Property CreatedByLoginId As Integer
    Public Property CreatedByName As String
    ''' <summary>
    ''' Nullable by type, but every reader in BonusRepository fills it from EntryTime, which must
    ''' not be NULL there.
    ''' </summary>
    Public Property CreatedOn As DateTime?
End Class

''' <summary>
''' Per-salesperson payment candidate that GetBonusVoucherCandidates copies from a current run's
''' line, together with that run's CalculationId.
''' </summary>
Public Class BonusVoucherCandidateRecord
    Public Property CalculationId As Integer
    Public Property SalesPersonId As Integer
    Public Property SalesPersonName As String
    Public Property GrossBonus As Decimal
    Public Property ReturnDeduction As Decimal
    Public Property NetBonus As Decimal
    Public Property PaidAmount As Decimal
    Public Property PendingAmount As Decimal
End Class

''' <summary>
''' Plain data holder with settable properties and no logic.
''' </summary>
Public Class InvestorRecord
    Public Property AccountId As Integer
    Public Property EnterpriseId As Integer
    Public Property BranchId As Integer
    Public Property Name As String
    Public Property PhoneNo As String
    Public Property MobileNo As String
    Public Property Address As String
    Public Property InvestmentAmount As Decimal
    Public Property BalanceSide As String
    Public Property IsInactive As Boolean
    Public Property CreatedByLoginId As Integer
    Public Property EntryTime As DateTime
    Public Property SharePercent As Decimal
End Class

''' <summary>
''' Plain data holder with settable properties and no logic.
''' </summary>
Public Class CategoryBrandPerformanceRecord
    Public Property DimensionName As String
    Public Property InvoiceCount As Integer
    Public Property QuantitySold As Decimal
    Public Property SalesAmount As Decimal
    Public Property ProfitAmount As Decimal
    Public Property ContributionPercent As Decimal
End Class
