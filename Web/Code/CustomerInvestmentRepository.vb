Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Linq

''' <summary>
''' Reads and writes customer investments and their benchmarks, and builds a per-customer analysis
''' of sales against investment. Every query is scoped by the current user's EnterpriseId and
''' BranchId. Each public method opens and disposes its own connection, and only SaveBenchmark wraps
''' its steps in a transaction. New Ids are computed per enterprise and branch as the current
''' maximum plus one, not by the database.
''' </summary>
Public Class CustomerInvestmentRepository
    ''' <summary>
    ''' This is the invoice type the analysis counts as sales.
    ''' </summary>
    Private Const SalesInvoiceType As Integer = 4

    ''' <summary>
    ''' Returns Id and name pairs for customer pickers, sorted by name, and an empty list when no
    ''' account matches. The nested Using blocks dispose the reader, the command and then the
    ''' connection, even when reading throws.
    ''' </summary>
    Public Function GetCustomerOptions(currentUser As UserIdentity) As List(Of LookupItemRecord)
        Dim records As New List(Of LookupItemRecord)()

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            ' Only undeleted, active accounts of category 1 for the user's enterprise and branch
            ' are offered.
            Using command As New SqlCommand("SELECT Id, Name FROM Accounts WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND Category=1 AND Deleted=0 AND Inactive=0 ORDER BY Name", connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                connection.Open()

                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        ' Convert.ToString turns a NULL name into an empty string. A NULL Id would
                        ' make Convert.ToInt32 throw, because it cannot convert DBNull.
                        records.Add(New LookupItemRecord With {
                            .Id = Convert.ToInt32(reader("Id")),
                            .Name = Convert.ToString(reader("Name"))
                        })
                    End While
                End Using
            End Using
        End Using

        Return records
    End Function

    ''' <summary>
    ''' Lists benchmarks with the login name of their creator. Both SQL variants use only fixed text
    ''' and the same two parameters, so includeInactive changes the statement but never the
    ''' parameter list.
    ''' </summary>
    Public Function GetBenchmarks(currentUser As UserIdentity, includeInactive As Boolean) As List(Of CustomerInvestmentBenchmarkRecord)
        ' The LEFT JOIN on Logins keeps a benchmark whose creator login is missing, and ISNULL
        ' then gives an empty CreatedByName. Each fragment ends with a space because the next
        ' fragment is appended directly after it.
        Dim sql As String = "SELECT b.Id, b.BenchmarkName, b.ExpectedSalesMultiple, b.IsDefault, b.IsActive, b.LoginId, b.EntryTime, ISNULL(l.LoginName,'') AS CreatedByName FROM CustomerInvestmentBenchmarks b LEFT JOIN Logins l ON l.EnterpriseId=b.EnterpriseId AND l.BranchId=b.BranchId AND l.LoginId=b.LoginId WHERE b.EnterpriseId=@EnterpriseId AND b.BranchId=@BranchId AND ISNULL(b.Deleted,0)=0 "
        If Not includeInactive Then
            ' Without this condition, inactive benchmarks are listed too. Deleted ones are always
            ' excluded.
            sql += "AND ISNULL(b.IsActive,0)=1 "
        End If
        ' The default benchmark comes first, then the rest by ascending multiple and then by name.
        sql += "ORDER BY CASE WHEN ISNULL(b.IsDefault,0)=1 THEN 0 ELSE 1 END, b.ExpectedSalesMultiple, b.BenchmarkName"

        Dim records As New List(Of CustomerInvestmentBenchmarkRecord)()

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                connection.Open()

                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        ' MapBenchmark reads columns by the names selected above, so this column
                        ' list and the mapper must change together.
                        records.Add(MapBenchmark(reader))
                    End While
                End Using
            End Using
        End Using

        Return records
    End Function

    ''' <summary>
    ''' Returns Nothing when the Id is unknown or deleted. Inactive benchmarks are still returned.
    ''' </summary>
    Public Function GetBenchmarkById(currentUser As UserIdentity, benchmarkId As Integer) As CustomerInvestmentBenchmarkRecord
        ' This uses the same column list as GetBenchmarks so that MapBenchmark can read it. The Id
        ' filter together with TOP 1 yields at most one row.
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT TOP 1 b.Id, b.BenchmarkName, b.ExpectedSalesMultiple, b.IsDefault, b.IsActive, b.LoginId, b.EntryTime, ISNULL(l.LoginName,'') AS CreatedByName FROM CustomerInvestmentBenchmarks b LEFT JOIN Logins l ON l.EnterpriseId=b.EnterpriseId AND l.BranchId=b.BranchId AND l.LoginId=b.LoginId WHERE b.EnterpriseId=@EnterpriseId AND b.BranchId=@BranchId AND b.Id=@Id AND ISNULL(b.Deleted,0)=0", connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@Id", benchmarkId)
                connection.Open()

                Using reader As SqlDataReader = command.ExecuteReader()
                    If reader.Read() Then
                        ' Returning from inside the Using blocks still disposes the reader, the
                        ' command and the connection.
                        Return MapBenchmark(reader)
                    End If
                End Using
            End Using
        End Using

        Return Nothing
    End Function

    ''' <summary>
    ''' Inserts or updates a benchmark and returns its Id. For example, a new benchmark (BenchmarkId
    ''' 0) in a branch whose Ids are 1 and 3 gets Id 4. An update returns the Id it was given.
    ''' </summary>
    Public Function SaveBenchmark(currentUser As UserIdentity, benchmark As CustomerInvestmentBenchmarkRecord) As Integer
        ' A new Id is taken inside the transaction below, just before the insert.
        Dim benchmarkId As Integer = benchmark.BenchmarkId
        ' The time is read once, so the default reset, ModifiedTime and, on insert, EntryTime all
        ' carry the same value.
        Dim nowValue As DateTime = DateTime.Now

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            ' The connection must be open before BeginTransaction. Every command below passes the
            ' transaction, because SqlClient requires it for commands on a connection that has a
            ' pending transaction.
            connection.Open()
            Using transaction As SqlTransaction = connection.BeginTransaction()
                ' Clearing the default flag on every row, including this one, keeps at most one
                ' default per enterprise and branch. The save below then sets this row's own flag.
                ' Both steps share the transaction, so a failure leaves the previous default in
                ' place.
                If benchmark.IsDefault Then
                    ' This reset also rewrites ModifiedBy and ModifiedTime on every undeleted
                    ' benchmark in the branch, including rows that were not the default. Deleted
                    ' rows keep their IsDefault value.
                    Using command As New SqlCommand("UPDATE CustomerInvestmentBenchmarks SET IsDefault=0, ModifiedBy=@ModifiedBy, ModifiedTime=@ModifiedTime WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND ISNULL(Deleted,0)=0", connection, transaction)
                        command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                        command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                        command.Parameters.AddWithValue("@ModifiedBy", currentUser.UserId)
                        command.Parameters.AddWithValue("@ModifiedTime", nowValue)
                        command.ExecuteNonQuery()
                    End Using
                End If

                ' A BenchmarkId above zero means update. Zero or less means insert with an Id
                ' generated within this transaction.
                If benchmark.BenchmarkId > 0 Then
                    ' LoginId and EntryTime are not in this statement, so an update keeps the
                    ' original creator and creation time.
                    Using command As New SqlCommand("UPDATE CustomerInvestmentBenchmarks SET BenchmarkName=@BenchmarkName, ExpectedSalesMultiple=@ExpectedSalesMultiple, IsDefault=@IsDefault, IsActive=@IsActive, ModifiedBy=@ModifiedBy, ModifiedTime=@ModifiedTime WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND Id=@Id", connection, transaction)
                        FillBenchmarkParameters(command, currentUser, benchmark, benchmarkId, nowValue)
                        command.ExecuteNonQuery()
                    End Using
                Else
                    ' UPDLOCK with HOLDLOCK keeps the read range locked until commit, so a
                    ' concurrent insert in the same branch waits instead of reading the same
                    ' maximum. With no rows, ISNULL gives 0 and the first Id is 1.
                    Using command As New SqlCommand("SELECT ISNULL(MAX(Id),0)+1 FROM CustomerInvestmentBenchmarks WITH (UPDLOCK, HOLDLOCK) WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId", connection, transaction)
                        command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                        command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                        benchmarkId = Convert.ToInt32(command.ExecuteScalar(), CultureInfo.InvariantCulture)
                    End Using
                    Using command As New SqlCommand("INSERT INTO CustomerInvestmentBenchmarks (EnterpriseId, BranchId, Id, BenchmarkName, ExpectedSalesMultiple, IsDefault, IsActive, LoginId, EntryTime, ModifiedBy, ModifiedTime, Deleted) VALUES (@EnterpriseId, @BranchId, @Id, @BenchmarkName, @ExpectedSalesMultiple, @IsDefault, @IsActive, @LoginId, @EntryTime, @ModifiedBy, @ModifiedTime, 0)", connection, transaction)
                        ' FillBenchmarkParameters supplies @Id with the Id just computed. The two
                        ' creation parameters are added only here, because the UPDATE statement
                        ' has no placeholders for them.
                        FillBenchmarkParameters(command, currentUser, benchmark, benchmarkId, nowValue)
                        command.Parameters.AddWithValue("@LoginId", currentUser.UserId)
                        command.Parameters.AddWithValue("@EntryTime", nowValue)
                        command.ExecuteNonQuery()
                    End Using
                End If

                ' Commit is reached only when every command has succeeded. An exception leaves the
                ' Using block, and disposing an uncommitted SqlTransaction rolls it back, which
                ' also undoes the default reset.
                transaction.Commit()
            End Using
        End Using

        ' On insert this is the Id generated inside the transaction. On update it is the caller's
        ' BenchmarkId.
        Return benchmarkId
    End Function

    ''' <summary>
    ''' Lists undeleted investments, newest first, with optional filters on date range, customer and
    ''' type. Each optional filter appears twice, once as SQL text and once as a parameter, under
    ''' the same condition. The two places must stay in step, or the statement will reference a
    ''' parameter that was never supplied.
    ''' </summary>
    Public Function GetInvestments(currentUser As UserIdentity, fromDate As DateTime?, toDate As DateTime?, accountId As Integer?, typeKey As String) As List(Of CustomerInvestmentRecord)
        ' The inner join on Accounts drops investments whose account row does not exist.
        Dim sql As String = "SELECT ci.Id, ci.AccountId, ci.InvestmentDate, ci.PeriodStartDate, ci.PeriodEndDate, ci.InvestmentTypeKey, ci.CustomTypeName, ci.ReferenceNo, ci.Remarks, ci.InvestedAmount, ci.BenchmarkId, ci.LoginId, ci.EntryTime, ci.ModifiedBy, ci.ModifiedTime, ISNULL(a.Name,'') AS CustomerName, ISNULL(b.BenchmarkName,'') AS BenchmarkName, ISNULL(l.LoginName,'') AS CreatedByName FROM CustomerInvestments ci INNER JOIN Accounts a ON a.EnterpriseId=ci.EnterpriseId AND a.BranchId=ci.BranchId AND a.Id=ci.AccountId LEFT JOIN CustomerInvestmentBenchmarks b ON b.EnterpriseId=ci.EnterpriseId AND b.BranchId=ci.BranchId AND b.Id=ci.BenchmarkId LEFT JOIN Logins l ON l.EnterpriseId=ci.EnterpriseId AND l.BranchId=ci.BranchId AND l.LoginId=ci.LoginId WHERE ci.EnterpriseId=@EnterpriseId AND ci.BranchId=@BranchId AND ISNULL(ci.Deleted,0)=0 "
        If fromDate.HasValue Then
            ' @FromDate is the date part of fromDate, so the whole start day is included from
            ' midnight.
            sql += "AND ci.InvestmentDate >= @FromDate "
        End If
        If toDate.HasValue Then
            ' The to-date is inclusive. Its time part is dropped and the query uses the next
            ' midnight as an exclusive bound.
            sql += "AND ci.InvestmentDate < @ToDateExclusive "
        End If
        ' An account Id of 0 or less means all customers, and a blank type key means all types.
        If accountId.HasValue AndAlso accountId.Value > 0 Then
            sql += "AND ci.AccountId=@AccountId "
        End If
        ' The blank check ignores whitespace, but a non-blank key is compared exactly as passed,
        ' without trimming.
        If Not String.IsNullOrWhiteSpace(typeKey) Then
            sql += "AND ci.InvestmentTypeKey=@InvestmentTypeKey "
        End If
        ' Id breaks ties between investments on the same date, which keeps the order stable from
        ' one call to the next.
        sql += "ORDER BY ci.InvestmentDate DESC, ci.Id DESC"

        Dim records As New List(Of CustomerInvestmentRecord)()

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                If fromDate.HasValue Then
                    command.Parameters.AddWithValue("@FromDate", fromDate.Value.Date)
                End If
                If toDate.HasValue Then
                    ' For example, a toDate of 31 March 15:20 becomes 1 April 00:00, so
                    ' investments at any time on 31 March are included.
                    command.Parameters.AddWithValue("@ToDateExclusive", toDate.Value.Date.AddDays(1))
                End If
                If accountId.HasValue AndAlso accountId.Value > 0 Then
                    command.Parameters.AddWithValue("@AccountId", accountId.Value)
                End If
                If Not String.IsNullOrWhiteSpace(typeKey) Then
                    command.Parameters.AddWithValue("@InvestmentTypeKey", typeKey)
                End If
                connection.Open()

                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        ' MapInvestment expects exactly these column aliases, including the joined
                        ' CustomerName, BenchmarkName and CreatedByName.
                        records.Add(MapInvestment(reader))
                    End While
                End Using
            End Using
        End Using

        Return records
    End Function

    ''' <summary>
    ''' Returns Nothing when the Id is unknown or deleted, or when its account row is missing,
    ''' because of the inner join.
    ''' </summary>
    Public Function GetInvestmentById(currentUser As UserIdentity, investmentId As Integer) As CustomerInvestmentRecord
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            ' The LEFT JOIN on benchmarks has no Deleted condition, so a benchmark deleted after
            ' it was linked still supplies its name.
            Using command As New SqlCommand("SELECT TOP 1 ci.Id, ci.AccountId, ci.InvestmentDate, ci.PeriodStartDate, ci.PeriodEndDate, ci.InvestmentTypeKey, ci.CustomTypeName, ci.ReferenceNo, ci.Remarks, ci.InvestedAmount, ci.BenchmarkId, ci.LoginId, ci.EntryTime, ci.ModifiedBy, ci.ModifiedTime, ISNULL(a.Name,'') AS CustomerName, ISNULL(b.BenchmarkName,'') AS BenchmarkName, ISNULL(l.LoginName,'') AS CreatedByName FROM CustomerInvestments ci INNER JOIN Accounts a ON a.EnterpriseId=ci.EnterpriseId AND a.BranchId=ci.BranchId AND a.Id=ci.AccountId LEFT JOIN CustomerInvestmentBenchmarks b ON b.EnterpriseId=ci.EnterpriseId AND b.BranchId=ci.BranchId AND b.Id=ci.BenchmarkId LEFT JOIN Logins l ON l.EnterpriseId=ci.EnterpriseId AND l.BranchId=ci.BranchId AND l.LoginId=ci.LoginId WHERE ci.EnterpriseId=@EnterpriseId AND ci.BranchId=@BranchId AND ci.Id=@Id AND ISNULL(ci.Deleted,0)=0", connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@Id", investmentId)
                connection.Open()

                Using reader As SqlDataReader = command.ExecuteReader()
                    If reader.Read() Then
                        Return MapInvestment(reader)
                    End If
                End Using
            End Using
        End Using

        Return Nothing
    End Function

    ''' <summary>
    ''' Saves one investment and returns its Id. For a new record, the Id is read by
    ''' GetNextInvestmentId on its own connection before the insert runs on another.
    ''' </summary>
    Public Function SaveInvestment(currentUser As UserIdentity, record As CustomerInvestmentRecord) As Integer
        ' If evaluates only the branch it selects, so GetNextInvestmentId runs only when
        ' InvestmentId is zero or less.
        Dim investmentId As Integer = If(record.InvestmentId > 0, record.InvestmentId, GetNextInvestmentId(currentUser))
        ' One timestamp serves as ModifiedTime and, on insert, also as EntryTime, so a new row
        ' starts with both values equal.
        Dim nowValue As DateTime = DateTime.Now

        ' An Id above zero means update. Zero or less means insert with a newly generated Id.
        If record.InvestmentId > 0 Then
            Using connection As SqlConnection = DatabaseFactory.CreateConnection()
                ' The update leaves LoginId, EntryTime and Deleted as they are, and it targets the
                ' row by enterprise, branch and Id.
                Using command As New SqlCommand("UPDATE CustomerInvestments SET AccountId=@AccountId, InvestmentDate=@InvestmentDate, PeriodStartDate=@PeriodStartDate, PeriodEndDate=@PeriodEndDate, InvestmentTypeKey=@InvestmentTypeKey, CustomTypeName=@CustomTypeName, BenchmarkId=@BenchmarkId, InvestedAmount=@InvestedAmount, ReferenceNo=@ReferenceNo, Remarks=@Remarks, ModifiedBy=@ModifiedBy, ModifiedTime=@ModifiedTime WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND Id=@Id", connection)
                    FillInvestmentParameters(command, currentUser, record, investmentId, nowValue)
                    connection.Open()
                    command.ExecuteNonQuery()
                End Using
            End Using
            ' Returning here leaves the code below for new records only.
            Return investmentId
        End If

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            ' Deleted is written as the literal 0, so a new row is visible to every query that
            ' filters on ISNULL(Deleted,0)=0.
            Using command As New SqlCommand("INSERT INTO CustomerInvestments (EnterpriseId, BranchId, Id, AccountId, InvestmentDate, PeriodStartDate, PeriodEndDate, InvestmentTypeKey, CustomTypeName, BenchmarkId, InvestedAmount, ReferenceNo, Remarks, LoginId, EntryTime, ModifiedBy, ModifiedTime, Deleted) VALUES (@EnterpriseId, @BranchId, @Id, @AccountId, @InvestmentDate, @PeriodStartDate, @PeriodEndDate, @InvestmentTypeKey, @CustomTypeName, @BenchmarkId, @InvestedAmount, @ReferenceNo, @Remarks, @LoginId, @EntryTime, @ModifiedBy, @ModifiedTime, 0)", connection)
                FillInvestmentParameters(command, currentUser, record, investmentId, nowValue)
                ' LoginId and EntryTime are set only on insert, so later updates keep the original
                ' creator and creation time.
                command.Parameters.AddWithValue("@LoginId", currentUser.UserId)
                command.Parameters.AddWithValue("@EntryTime", nowValue)
                connection.Open()
                command.ExecuteNonQuery()
            End Using
        End Using

        Return investmentId
    End Function

    Public Sub DeleteInvestment(currentUser As UserIdentity, investmentId As Integer, deleteReason As String)
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            ' This is a soft delete. The Deleted=0 condition means a second delete of the same row
            ' changes nothing, which keeps the first deleter, time and reason. An unknown Id is
            ' silently ignored.
            Using command As New SqlCommand("UPDATE CustomerInvestments SET Deleted=1, DeletedBy=@DeletedBy, DeletedTime=@DeletedTime, DeletedReason=@DeletedReason, ModifiedBy=@ModifiedBy, ModifiedTime=@ModifiedTime WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND Id=@Id AND ISNULL(Deleted,0)=0", connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@Id", investmentId)
                command.Parameters.AddWithValue("@DeletedBy", currentUser.UserId)
                ' DeletedTime and ModifiedTime come from two separate DateTime.Now reads, so they
                ' can differ slightly.
                command.Parameters.AddWithValue("@DeletedTime", DateTime.Now)
                command.Parameters.AddWithValue("@DeletedReason", deleteReason)
                command.Parameters.AddWithValue("@ModifiedBy", currentUser.UserId)
                command.Parameters.AddWithValue("@ModifiedTime", DateTime.Now)
                connection.Open()
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Builds one SQL statement of CTEs that run in order. FilteredInvestments applies the same
    ''' filters as GetInvestments and fills in missing period dates. InvestmentSummary totals these
    ''' per customer. BenchmarkChoice picks one benchmark per customer. SalesSummary sums sales
    ''' invoices inside the investment periods. The final SELECT derives the ratios and the status.
    ''' The filters narrow on InvestmentDate only, while the sales window and the month counts use
    ''' the period dates, which can lie outside the filter range.
    ''' </summary>
    Public Function GetAnalysis(currentUser As UserIdentity, fromDate As DateTime?, toDate As DateTime?, accountId As Integer?, typeKey As String, benchmarkId As Integer?) As List(Of CustomerInvestmentAnalysisRecord)
        ' Each investment's period defaults to its investment date. A missing end date falls back
        ' to the start date, so an investment with neither date covers only its own day.
        Dim sql As String = "WITH FilteredInvestments AS ( SELECT ci.AccountId, a.Name AS CustomerName, ci.InvestmentDate, ISNULL(ci.PeriodStartDate, ci.InvestmentDate) AS PeriodStartDate, ISNULL(ci.PeriodEndDate, ISNULL(ci.PeriodStartDate, ci.InvestmentDate)) AS PeriodEndDate, ci.InvestmentTypeKey, ci.BenchmarkId, ci.InvestedAmount FROM CustomerInvestments ci INNER JOIN Accounts a ON a.EnterpriseId=ci.EnterpriseId AND a.BranchId=ci.BranchId AND a.Id=ci.AccountId WHERE ci.EnterpriseId=@EnterpriseId AND ci.BranchId=@BranchId AND ISNULL(ci.Deleted,0)=0" & If(fromDate.HasValue, " AND ci.InvestmentDate >= @FromDate", String.Empty) & If(toDate.HasValue, " AND ci.InvestmentDate < @ToDateExclusive", String.Empty) & If(accountId.HasValue AndAlso accountId.Value > 0, " AND ci.AccountId=@AccountId", String.Empty) & If(String.IsNullOrWhiteSpace(typeKey), String.Empty, " AND ci.InvestmentTypeKey=@InvestmentTypeKey") & " ), InvestmentSummary AS ( SELECT AccountId, MAX(CustomerName) AS CustomerName, SUM(InvestedAmount) AS TotalInvestment, MIN(PeriodStartDate) AS FirstInvestmentDate, MAX(PeriodEndDate) AS LastInvestmentDate FROM FilteredInvestments GROUP BY AccountId ), BenchmarkChoice AS ( SELECT s.AccountId, COALESCE(" & If(benchmarkId.HasValue AndAlso benchmarkId.Value > 0, "@BenchmarkId, ", String.Empty) & " (SELECT TOP 1 fi.BenchmarkId FROM FilteredInvestments fi WHERE fi.AccountId=s.AccountId AND ISNULL(fi.BenchmarkId,0) > 0 ORDER BY fi.InvestmentDate DESC, fi.BenchmarkId DESC), (SELECT TOP 1 b.Id FROM CustomerInvestmentBenchmarks b WHERE b.EnterpriseId=@EnterpriseId AND b.BranchId=@BranchId AND ISNULL(b.Deleted,0)=0 AND ISNULL(b.IsActive,0)=1 AND ISNULL(b.IsDefault,0)=1 ORDER BY b.Id) ) AS BenchmarkId FROM InvestmentSummary s ), SalesSummary AS ( SELECT s.AccountId, COUNT(i.Id) AS InvoiceCount, ISNULL(SUM(i.Total),0) AS TotalSales FROM InvestmentSummary s LEFT JOIN Invoice01 i ON i.EnterpriseId=@EnterpriseId AND i.BranchId=@BranchId AND i.AccountId=s.AccountId AND i.InvoiceType=@SalesInvoiceType AND ISNULL(i.Deleted,0)=0 AND EXISTS (SELECT 1 FROM FilteredInvestments fi WHERE fi.AccountId=s.AccountId AND i.Date >= fi.PeriodStartDate AND i.Date < DATEADD(DAY, 1, fi.PeriodEndDate)) GROUP BY s.AccountId ) SELECT s.AccountId, s.CustomerName, ISNULL(b.Id,0) AS BenchmarkId, ISNULL(b.BenchmarkName,'No benchmark') AS BenchmarkName, ISNULL(b.ExpectedSalesMultiple,0) AS ExpectedSalesMultiple, s.TotalInvestment, ISNULL(ss.TotalSales,0) AS TotalSales, CASE WHEN s.TotalInvestment > 0 THEN ROUND(ISNULL(ss.TotalSales,0) / s.TotalInvestment, 4) ELSE 0 END AS SalesToInvestmentRatio, ROUND(ISNULL(ss.TotalSales,0) - s.TotalInvestment, 2) AS NetReturnValue, CASE WHEN (DATEDIFF(MONTH, s.FirstInvestmentDate, s.LastInvestmentDate) + 1) > 0 THEN ROUND((s.TotalInvestment * ISNULL(b.ExpectedSalesMultiple,0)) / (DATEDIFF(MONTH, s.FirstInvestmentDate, s.LastInvestmentDate) + 1), 2) ELSE ROUND(s.TotalInvestment * ISNULL(b.ExpectedSalesMultiple,0), 2) END AS MonthlyTargetSalesAmount, CASE WHEN (DATEDIFF(MONTH, s.FirstInvestmentDate, " & If(toDate.HasValue, "@ToDateInclusive", "GETDATE()") & ") + 1) > 0 THEN ROUND(ISNULL(ss.TotalSales,0) / (DATEDIFF(MONTH, s.FirstInvestmentDate, " & If(toDate.HasValue, "@ToDateInclusive", "GETDATE()") & ") + 1), 2) ELSE ISNULL(ss.TotalSales,0) END AS AverageMonthlySalesAfterInvestment, CASE WHEN (CASE WHEN (DATEDIFF(MONTH, s.FirstInvestmentDate, s.LastInvestmentDate) + 1) > 0 THEN ROUND((s.TotalInvestment * ISNULL(b.ExpectedSalesMultiple,0)) / (DATEDIFF(MONTH, s.FirstInvestmentDate, s.LastInvestmentDate) + 1), 2) ELSE ROUND(s.TotalInvestment * ISNULL(b.ExpectedSalesMultiple,0), 2) END) > 0 THEN ROUND((CASE WHEN (DATEDIFF(MONTH, s.FirstInvestmentDate, " & If(toDate.HasValue, "@ToDateInclusive", "GETDATE()") & ") + 1) > 0 THEN ROUND(ISNULL(ss.TotalSales,0) / (DATEDIFF(MONTH, s.FirstInvestmentDate, " & If(toDate.HasValue, "@ToDateInclusive", "GETDATE()") & ") + 1), 2) ELSE ISNULL(ss.TotalSales,0) END) * 100.0 / (CASE WHEN (DATEDIFF(MONTH, s.FirstInvestmentDate, s.LastInvestmentDate) + 1) > 0 THEN ROUND((s.TotalInvestment * ISNULL(b.ExpectedSalesMultiple,0)) / (DATEDIFF(MONTH, s.FirstInvestmentDate, s.LastInvestmentDate) + 1), 2) ELSE ROUND(s.TotalInvestment * ISNULL(b.ExpectedSalesMultiple,0), 2) END), 2) ELSE 0 END AS TargetVsActualSalesPercentage, ISNULL(ss.InvoiceCount,0) AS InvoiceCount, s.FirstInvestmentDate, s.LastInvestmentDate, CASE WHEN ISNULL(b.ExpectedSalesMultiple,0) <= 0 THEN 'No Benchmark' WHEN (CASE WHEN s.TotalInvestment > 0 THEN ISNULL(ss.TotalSales,0) / s.TotalInvestment ELSE 0 END) < ISNULL(b.ExpectedSalesMultiple,0) - 0.01 THEN 'Below Target' WHEN ABS((CASE WHEN s.TotalInvestment > 0 THEN ISNULL(ss.TotalSales,0) / s.TotalInvestment ELSE 0 END) - ISNULL(b.ExpectedSalesMultiple,0)) <= 0.01 THEN 'On Target' ELSE 'Above Target' END AS PerformanceStatus FROM InvestmentSummary s LEFT JOIN BenchmarkChoice bc ON bc.AccountId=s.AccountId LEFT JOIN CustomerInvestmentBenchmarks b ON b.EnterpriseId=@EnterpriseId AND b.BranchId=@BranchId AND b.Id=bc.BenchmarkId LEFT JOIN SalesSummary ss ON ss.AccountId=s.AccountId ORDER BY SalesToInvestmentRatio DESC, s.CustomerName"

        ' BenchmarkChoice takes the first non-null of three values. First is the benchmarkId
        ' argument when it is above zero; otherwise its COALESCE slot is left out of the SQL.
        ' Second is the BenchmarkId of the customer's latest filtered investment that has one,
        ' latest by InvestmentDate and then by higher BenchmarkId. Third is the active default
        ' benchmark with the lowest Id. When all are null, the result is BenchmarkId 0, name 'No
        ' benchmark', multiple 0, a monthly target of 0, a percentage of 0 and status 'No
        ' Benchmark'.
        Dim records As New List(Of CustomerInvestmentAnalysisRecord)()

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                ' SalesSummary counts undeleted invoices of this type for the customer, dated from
                ' a period's start day through its end day, with the next midnight as the
                ' exclusive end. EXISTS counts an invoice once even when it falls inside several
                ' overlapping periods. A customer with no matching invoice still gets a row from
                ' the LEFT JOIN, where COUNT(i.Id) gives 0 and the NULL sum becomes 0.
                command.Parameters.AddWithValue("@SalesInvoiceType", SalesInvoiceType)
                If fromDate.HasValue Then
                    command.Parameters.AddWithValue("@FromDate", fromDate.Value.Date)
                End If
                If toDate.HasValue Then
                    ' Both to-date parameters are added together because the SQL text references
                    ' both whenever toDate has a value. Without a to-date, the month count for
                    ' average sales runs to GETDATE().
                    command.Parameters.AddWithValue("@ToDateExclusive", toDate.Value.Date.AddDays(1))
                    ' The inclusive to-date is used only to count months for the average monthly
                    ' sales.
                    command.Parameters.AddWithValue("@ToDateInclusive", toDate.Value.Date)
                End If
                If accountId.HasValue AndAlso accountId.Value > 0 Then
                    command.Parameters.AddWithValue("@AccountId", accountId.Value)
                End If
                If Not String.IsNullOrWhiteSpace(typeKey) Then
                    command.Parameters.AddWithValue("@InvestmentTypeKey", typeKey)
                End If
                ' @BenchmarkId is added only when its COALESCE slot was written into the SQL. When
                ' present, it overrides every customer's own benchmark, whether or not that
                ' benchmark is active or the default.
                If benchmarkId.HasValue AndAlso benchmarkId.Value > 0 Then
                    command.Parameters.AddWithValue("@BenchmarkId", benchmarkId.Value)
                End If

                connection.Open()

                ' Months are DATEDIFF(MONTH, start, end)+1, which counts calendar-month
                ' boundaries, not elapsed days. For example, take an investment of 10,000 with
                ' multiple 3 and periods from 15 Jan to 10 Mar of one year. That gives 2+1 = 3
                ' months and a monthly target of 30,000 / 3 = 10,000. Sales of 24,000 with a
                ' to-date of 31 Mar also give 3 months, so the average is 8,000. The percentage is
                ' then 80.00, the ratio 2.4 and the net return 14,000. The status is 'Below
                ' Target' because 2.4 < 3 - 0.01.
                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        ' The status compares the unrounded ratio with the multiple, so anything
                        ' within 0.01 of it is 'On Target'. The percentage divides the rounded
                        ' average by the rounded target. When the first period start is after the
                        ' to-date, for example 1 May against 31 Mar, DATEDIFF+1 is -1, so the test
                        ' fails and the average becomes the total sales instead of a quotient.
                        records.Add(New CustomerInvestmentAnalysisRecord With {
                            .AccountId = Convert.ToInt32(reader("AccountId")),
                            .CustomerName = Convert.ToString(reader("CustomerName")),
                            .BenchmarkId = Convert.ToInt32(reader("BenchmarkId")),
                            .BenchmarkName = Convert.ToString(reader("BenchmarkName")),
                            .ExpectedSalesMultiple = Convert.ToDecimal(reader("ExpectedSalesMultiple")),
                            .TotalInvestment = Convert.ToDecimal(reader("TotalInvestment")),
                            .TotalSales = Convert.ToDecimal(reader("TotalSales")),
                            .SalesToInvestmentRatio = Convert.ToDecimal(reader("SalesToInvestmentRatio")),
                            .NetReturnValue = Convert.ToDecimal(reader("NetReturnValue")),
                            .MonthlyTargetSalesAmount = Convert.ToDecimal(reader("MonthlyTargetSalesAmount")),
                            .AverageMonthlySalesAfterInvestment = Convert.ToDecimal(reader("AverageMonthlySalesAfterInvestment")),
                            .TargetVsActualSalesPercentage = Convert.ToDecimal(reader("TargetVsActualSalesPercentage")),
                            .InvoiceCount = Convert.ToInt32(reader("InvoiceCount")),
                            .FirstInvestmentDate = If(reader("FirstInvestmentDate") Is DBNull.Value, New DateTime?(), CType(Convert.ToDateTime(reader("FirstInvestmentDate")), Date?)),
                            .LastInvestmentDate = If(reader("LastInvestmentDate") Is DBNull.Value, New DateTime?(), CType(Convert.ToDateTime(reader("LastInvestmentDate")), Date?)),
                            .PerformanceStatus = Convert.ToString(reader("PerformanceStatus"))
                        })
                    End While
                End Using
            End Using
        End Using

        ' The list keeps the SQL order: highest SalesToInvestmentRatio first, ties by customer
        ' name. It is empty when no investment passes the filters, because InvestmentSummary then
        ' has no rows.
        Return records
    End Function

    ''' <summary>
    ''' Re-sorts the analysis in memory instead of relying on its SQL order. Ascending puts the
    ''' lowest ratios first, so the same method serves both best and worst lists. For example, a
    ''' topCount of 5 returns 5 of 12 customers, but all 3 when only 3 exist, because Take stops at
    ''' the end of the sequence.
    ''' </summary>
    Public Function GetDashboardSummary(currentUser As UserIdentity, fromDate As DateTime?, toDate As DateTime?, topCount As Integer, ascending As Boolean) As List(Of CustomerInvestmentDashboardRecord)
        ' The dashboard always analyses every customer, every type and each customer's own
        ' benchmark. Only the date range narrows it.
        Dim dataItems = GetAnalysis(currentUser, fromDate, toDate, Nothing, Nothing, Nothing)
        ' Ties on the ratio are broken by total sales in the same direction as the main sort.
        Dim orderedItems = If(ascending, dataItems.OrderBy(Function(item) item.SalesToInvestmentRatio).ThenBy(Function(item) item.TotalSales), dataItems.OrderByDescending(Function(item) item.SalesToInvestmentRatio).ThenByDescending(Function(item) item.TotalSales))

        ' A negative or zero topCount returns an empty list.
        Return orderedItems.Take(Math.Max(topCount, 0)).Select(Function(item) New CustomerInvestmentDashboardRecord With {
            .AccountId = item.AccountId,
            .CustomerName = item.CustomerName,
            .TotalInvestment = item.TotalInvestment,
            .TotalSales = item.TotalSales,
            .SalesToInvestmentRatio = item.SalesToInvestmentRatio,
            .PerformanceStatus = item.PerformanceStatus,
            .BenchmarkName = item.BenchmarkName
        }).ToList()
    End Function

    ''' <summary>
    ''' Supplies the nine parameters shared by the benchmark UPDATE and INSERT, and both statements
    ''' use all of them. The benchmark name is stored exactly as given, without trimming.
    ''' </summary>
    Private Shared Sub FillBenchmarkParameters(command As SqlCommand, currentUser As UserIdentity, benchmark As CustomerInvestmentBenchmarkRecord, benchmarkId As Integer, nowValue As DateTime)
        command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
        command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
        command.Parameters.AddWithValue("@Id", benchmarkId)
        command.Parameters.AddWithValue("@BenchmarkName", benchmark.BenchmarkName)
        command.Parameters.AddWithValue("@ExpectedSalesMultiple", benchmark.ExpectedSalesMultiple)
        command.Parameters.AddWithValue("@IsDefault", benchmark.IsDefault)
        command.Parameters.AddWithValue("@IsActive", benchmark.IsActive)
        command.Parameters.AddWithValue("@ModifiedBy", currentUser.UserId)
        command.Parameters.AddWithValue("@ModifiedTime", nowValue)
    End Sub

    ''' <summary>
    ''' Supplies every parameter that both the investment UPDATE and INSERT use. The Id is passed
    ''' separately because it may have just been generated.
    ''' </summary>
    Private Shared Sub FillInvestmentParameters(command As SqlCommand, currentUser As UserIdentity, record As CustomerInvestmentRecord, investmentId As Integer, nowValue As DateTime)
        command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
        command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
        command.Parameters.AddWithValue("@Id", investmentId)
        command.Parameters.AddWithValue("@AccountId", record.AccountId)
        ' InvestmentDate keeps its time part, unlike the period dates. The date filters elsewhere
        ' still cover whole days because they use midnight bounds.
        command.Parameters.AddWithValue("@InvestmentDate", record.InvestmentDate)
        ' Period dates are stored without their time part.
        command.Parameters.AddWithValue("@PeriodStartDate", If(record.PeriodStartDate.HasValue, CType(record.PeriodStartDate.Value.Date, Object), CType(DBNull.Value, Object)))
        command.Parameters.AddWithValue("@PeriodEndDate", If(record.PeriodEndDate.HasValue, CType(record.PeriodEndDate.Value.Date, Object), CType(DBNull.Value, Object)))
        ' The type key is stored as given. ResolveInvestmentTypeName trims it and ignores its case
        ' only when the name is built for display.
        command.Parameters.AddWithValue("@InvestmentTypeKey", record.InvestmentTypeKey)
        ' Blank optional text is stored as NULL, and any other text is trimmed.
        command.Parameters.AddWithValue("@CustomTypeName", If(String.IsNullOrWhiteSpace(record.CustomTypeName), CType(DBNull.Value, Object), CType(record.CustomTypeName.Trim(), Object)))
        ' A BenchmarkId of 0 or less is stored as NULL, so the analysis falls back to a later
        ' benchmark choice for this investment.
        command.Parameters.AddWithValue("@BenchmarkId", If(record.BenchmarkId > 0, CType(record.BenchmarkId, Object), CType(DBNull.Value, Object)))
        command.Parameters.AddWithValue("@InvestedAmount", record.InvestedAmount)
        command.Parameters.AddWithValue("@ReferenceNo", If(String.IsNullOrWhiteSpace(record.ReferenceNo), CType(DBNull.Value, Object), CType(record.ReferenceNo.Trim(), Object)))
        command.Parameters.AddWithValue("@Remarks", If(String.IsNullOrWhiteSpace(record.Remarks), CType(DBNull.Value, Object), CType(record.Remarks.Trim(), Object)))
        command.Parameters.AddWithValue("@ModifiedBy", currentUser.UserId)
        command.Parameters.AddWithValue("@ModifiedTime", nowValue)
    End Sub

    ''' <summary>
    ''' EntryTime is the only column here with a DBNull check. CreatedByName cannot be NULL because
    ''' the query wraps it in ISNULL.
    ''' </summary>
    Private Shared Function MapBenchmark(reader As SqlDataReader) As CustomerInvestmentBenchmarkRecord
        Return New CustomerInvestmentBenchmarkRecord With {
            .BenchmarkId = Convert.ToInt32(reader("Id")),
            .BenchmarkName = Convert.ToString(reader("BenchmarkName")),
            .ExpectedSalesMultiple = Convert.ToDecimal(reader("ExpectedSalesMultiple")),
            .IsDefault = Convert.ToBoolean(reader("IsDefault")),
            .IsActive = Convert.ToBoolean(reader("IsActive")),
            .CreatedByLoginId = Convert.ToInt32(reader("LoginId")),
            .CreatedByName = Convert.ToString(reader("CreatedByName")),
            .EntryTime = If(reader("EntryTime") Is DBNull.Value, New DateTime?(), CType(Convert.ToDateTime(reader("EntryTime")), Date?))
        }
    End Function

    ''' <summary>
    ''' Fills an investment record from one row of GetInvestments or GetInvestmentById. A NULL
    ''' BenchmarkId becomes 0, which mirrors FillInvestmentParameters storing 0 or less as NULL, so
    ''' a save and reload keeps 0. A NULL ModifiedBy also becomes 0.
    ''' </summary>
    Private Shared Function MapInvestment(reader As SqlDataReader) As CustomerInvestmentRecord
        ' The key is read once and reused for both the stored key and the display name.
        Dim typeKey As String = Convert.ToString(reader("InvestmentTypeKey"))
        ' Convert.ToString turns a DBNull column into an empty string, so the optional text fields
        ' never come back as Nothing.
        Dim customTypeName As String = Convert.ToString(reader("CustomTypeName"))
        Return New CustomerInvestmentRecord With {
            .InvestmentId = Convert.ToInt32(reader("Id")),
            .AccountId = Convert.ToInt32(reader("AccountId")),
            .CustomerName = Convert.ToString(reader("CustomerName")),
            .InvestmentDate = Convert.ToDateTime(reader("InvestmentDate")),
            .PeriodStartDate = If(reader("PeriodStartDate") Is DBNull.Value, New DateTime?(), CType(Convert.ToDateTime(reader("PeriodStartDate")), Date?)),
            .PeriodEndDate = If(reader("PeriodEndDate") Is DBNull.Value, New DateTime?(), CType(Convert.ToDateTime(reader("PeriodEndDate")), Date?)),
            .InvestmentTypeKey = typeKey,
            .CustomTypeName = customTypeName,
            .InvestmentTypeName = ResolveInvestmentTypeName(typeKey, customTypeName),
            .BenchmarkId = If(reader("BenchmarkId") Is DBNull.Value, 0, Convert.ToInt32(reader("BenchmarkId"))),
            .BenchmarkName = Convert.ToString(reader("BenchmarkName")),
            .InvestedAmount = Convert.ToDecimal(reader("InvestedAmount")),
            .ReferenceNo = Convert.ToString(reader("ReferenceNo")),
            .Remarks = Convert.ToString(reader("Remarks")),
            .CreatedByLoginId = Convert.ToInt32(reader("LoginId")),
            .CreatedByName = Convert.ToString(reader("CreatedByName")),
            .EntryTime = If(reader("EntryTime") Is DBNull.Value, New DateTime?(), CType(Convert.ToDateTime(reader("EntryTime")), Date?)),
            .ModifiedByLoginId = If(reader("ModifiedBy") Is DBNull.Value, 0, Convert.ToInt32(reader("ModifiedBy"))),
            .ModifiedTime = If(reader("ModifiedTime") Is DBNull.Value, New DateTime?(), CType(Convert.ToDateTime(reader("ModifiedTime")), Date?))
        }
    End Function

    ''' <summary>
    ''' Builds the display name for an investment type. For example, " cash_bonus " matches
    ''' CASH_BONUS and shows "Cash bonus". An unknown key "gift" with the custom name " Hamper "
    ''' shows "Hamper", and without a custom name it shows "gift" exactly as stored.
    ''' </summary>
    Private Shared Function ResolveInvestmentTypeName(typeKey As String, customTypeName As String) As String
        ' Keys match after trimming and ignoring case. An unknown key shows the custom name when
        ' one is set, otherwise the raw key.
        Select Case If(typeKey, String.Empty).Trim().ToUpperInvariant()
            Case "CASH_BONUS"
                Return "Cash bonus"
            Case "SHOPPING_VOUCHER"
                Return "Shopping voucher"
            Case "DISCOUNT_SUPPORT"
                Return "Discount support"
            Case "CUSTOM"
                ' A CUSTOM entry without a name shows the word "Custom".
                Return If(String.IsNullOrWhiteSpace(customTypeName), "Custom", customTypeName.Trim())
            Case Else
                Return If(String.IsNullOrWhiteSpace(customTypeName), typeKey, customTypeName.Trim())
        End Select
    End Function

    Private Function GetNextInvestmentId(currentUser As UserIdentity) As Integer
        ' The next Id is the highest Id for this enterprise and branch plus one, or 1 when there
        ' are none. Deleted rows count, so their Ids are not reused.
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT ISNULL(MAX(Id),0)+1 FROM CustomerInvestments WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId", connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                connection.Open()
                ' For example, Ids 1, 2 and 7 in the branch give 8, and gaps are never filled. The
                ' query runs on its own connection, separate from the insert in SaveInvestment.
                Return Convert.ToInt32(command.ExecuteScalar(), CultureInfo.InvariantCulture)
            End Using
        End Using
    End Function
End Class
