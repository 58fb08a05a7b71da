' Reads and writes cash drawer sessions and their deposits in SQL Server, always limited to the
' enterprise and branch of the calling UserIdentity. Each method opens its own connection from
' DatabaseFactory and disposes it before returning. Every session read shares the SELECT built by
' BuildSessionSelectSql, which works out sales, receipts, payments, deposits and the expected
' closing amount from other tables at query time; MapSession or an inline initializer turns each
' row into a record. Writes go through SaveSession (insert, or UpdateSession for an existing id),
' AddDeposit and CloseSession, and blank remarks are stored as NULL through NullIfEmpty.
Imports System.Data.SqlClient

Public Class CashSessionRepository
    ''' <summary>
    ''' These three type codes are concatenated as literal text into the subqueries of
    ''' BuildSessionSelectSql, so changing one changes every computed session total, not just one
    ''' query.
    ''' </summary>
    Private Const SalesInvoiceType As Integer = 4
    Private Const PaymentVoucherType As Integer = 1
    Private Const CustomerReceiptType As Integer = 2
    ''' <summary>
    ''' Used both as a bound parameter and as literal SQL text, to limit Accounts rows to this
    ''' category in the option list, the session join, the voucher match and the deposit name
    ''' lookup.
    ''' </summary>
    Private Const CashAccountCategory As Integer = 8

    ''' <summary>
    ''' Lists the branch's logins for a cashier picker, sorted by name. A NULL Deleted counts as not
    ''' deleted, and a NULL Status counts as active because ISNULL defaults it to 1.
    ''' </summary>
    Public Function GetCashierOptions(currentUser As UserIdentity) As List(Of LookupItemRecord)
        Dim result As New List(Of LookupItemRecord)()
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT LoginId, LoginName FROM Logins WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND ISNULL(Deleted,0)=0 AND ISNULL([Status],1)=1 ORDER BY LoginName", connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)

                connection.Open()
                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        result.Add(New LookupItemRecord With {
                            .Id = Convert.ToInt32(reader("LoginId")),
                            .Name = Convert.ToString(reader("LoginName"))
                        })
                    End While
                End Using
            End Using
        End Using

        Return result
    End Function

    ''' <summary>
    ''' Unlike the login query, Deleted=0 and Inactive=0 have no ISNULL here, so an account with
    ''' NULL in either column is left out, since NULL=0 is not true in SQL.
    ''' </summary>
    Public Function GetCashAccountOptions(currentUser As UserIdentity) As List(Of LookupItemRecord)
        Dim result As New List(Of LookupItemRecord)()
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT Id, Name FROM Accounts WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND Category=@Category AND Deleted=0 AND Inactive=0 ORDER BY Name", connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@Category", CashAccountCategory)

                connection.Open()
                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        result.Add(New LookupItemRecord With {
                            .Id = Convert.ToInt32(reader("Id")),
                            .Name = Convert.ToString(reader("Name"))
                        })
                    End While
                End Using
            End Using
        End Using

        Return result
    End Function

    ''' <summary>
    ''' The key is matched without regard to case, so "bankaccounts" also works; any other key,
    ''' including Nothing, gives an empty list rather than an error. These two keys are the same
    ''' strings that GetDeposits' CASE expression compares against to resolve account names.
    ''' </summary>
    Public Function GetDepositTargetOptions(currentUser As UserIdentity, categoryKey As String) As List(Of LookupItemRecord)
        If String.Equals(categoryKey, "BankAccounts", StringComparison.OrdinalIgnoreCase) Then
            ' The table name is a fixed literal here, which is the only way GetLookupTableOptions
            ' is called in this class.
            Return GetLookupTableOptions("BankAccounts", currentUser.EnterpriseId, currentUser.BranchId)
        ElseIf String.Equals(categoryKey, "CashAccounts", StringComparison.OrdinalIgnoreCase) Then
            Return GetCashAccountOptions(currentUser)
        End If

        Return New List(Of LookupItemRecord)()
    End Function

    ''' <summary>
    ''' Finds the open, non-deleted session assigned to the current user. If several are open, only
    ''' the first row is read, and the ordering makes that the one opened most recently. Returns
    ''' Nothing when there is none.
    ''' </summary>
    Public Function GetOpenSession(currentUser As UserIdentity) As CashSessionRecord
        Dim sql As String = BuildSessionSelectSql() & " WHERE s.EnterpriseId=@EnterpriseId AND s.BranchId=@BranchId AND ISNULL(s.Deleted,0)=0 AND ISNULL(s.IsClosed,0)=0 AND s.AssignedLoginId=@LoginId ORDER BY s.OpenedTime DESC"

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@LoginId", currentUser.UserId)

                connection.Open()
                Using reader As SqlDataReader = command.ExecuteReader()
                    ' Returning from inside the Using blocks still disposes the reader, command
                    ' and connection in order.
                    If reader.Read() Then
                        Return MapSession(reader)
                    End If
                End Using
            End Using
        End Using

        Return Nothing
    End Function

    ''' <summary>
    ''' Looks a session up by Id within the branch whether it is open or closed and whoever it is
    ''' assigned to. Only deleted sessions are hidden. Returns Nothing when no row matches.
    ''' </summary>
    Public Function GetSession(currentUser As UserIdentity, sessionId As Integer) As CashSessionRecord
        Dim sql As String = BuildSessionSelectSql() & " WHERE s.EnterpriseId=@EnterpriseId AND s.BranchId=@BranchId AND s.Id=@SessionId AND ISNULL(s.Deleted,0)=0"

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@SessionId", sessionId)

                connection.Open()
                Using reader As SqlDataReader = command.ExecuteReader()
                    If reader.Read() Then
                        Return MapSession(reader)
                    End If
                End Using
            End Using
        End Using

        Return Nothing
    End Function

    ''' <summary>
    ''' Same query as GetOpenSession, except the login comes from the argument instead of the
    ''' current user, so callers can check any login in the branch.
    ''' </summary>
    Public Function GetOpenSessionForAssignedUser(currentUser As UserIdentity, assignedLoginId As Integer) As CashSessionRecord
        Dim sql As String = BuildSessionSelectSql() & " WHERE s.EnterpriseId=@EnterpriseId AND s.BranchId=@BranchId AND ISNULL(s.Deleted,0)=0 AND ISNULL(s.IsClosed,0)=0 AND s.AssignedLoginId=@AssignedLoginId ORDER BY s.OpenedTime DESC"

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@AssignedLoginId", assignedLoginId)

                connection.Open()
                Using reader As SqlDataReader = command.ExecuteReader()
                    If reader.Read() Then
                        Return MapSession(reader)
                    End If
                End Using
            End Using
        End Using

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the current user's assigned sessions whose SessionDate falls within the range, with
    ''' both end days included, newest first. Totals come live from BuildSessionSelectSql, so an
    ''' open session's figures grow as new transactions arrive.
    ''' </summary>
    Public Function GetSessionHistory(currentUser As UserIdentity, fromDate As Date, toDate As Date, keyword As String) As List(Of CashSessionHistoryRecord)
        Dim result As New List(Of CashSessionHistoryRecord)()
        ' A Nothing keyword becomes empty, and a keyword of only spaces trims to empty, so both
        ' mean no text filter.
        Dim searchText As String = If(keyword, String.Empty).Trim()
        Dim sql As String =
            BuildSessionSelectSql() &
            " WHERE s.EnterpriseId=@EnterpriseId AND s.BranchId=@BranchId AND ISNULL(s.Deleted,0)=0 " &
            "AND s.SessionDate>=@FromDate AND s.SessionDate<@ToDate AND s.AssignedLoginId=@LoginId"

        ' The search looks for the text anywhere in the Id, the serial, the cash account name,
        ' either login name or either remark. The aliases cashAccount, assignedLogin and
        ' openedLogin come from BuildSessionSelectSql's joins, so renaming them there breaks this
        ' clause.
        If searchText.Length > 0 Then
            sql &= " AND (" &
                "CAST(s.Id AS nvarchar(20)) LIKE @Search OR " &
                "CAST(s.SerialId AS nvarchar(20)) LIKE @Search OR " &
                "ISNULL(cashAccount.Name,'') LIKE @Search OR " &
                "ISNULL(assignedLogin.LoginName,'') LIKE @Search OR " &
                "ISNULL(openedLogin.LoginName,'') LIKE @Search OR " &
                "ISNULL(s.OpeningRemarks,'') LIKE @Search OR " &
                "ISNULL(s.ClosingRemarks,'') LIKE @Search" &
                ")"
        End If

        ' Within one SessionDate, the higher serial comes first.
        sql &= " ORDER BY s.SessionDate DESC, s.SerialId DESC"

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@FromDate", fromDate.Date)
                ' The upper bound is exclusive and set to midnight after toDate. For example, a
                ' toDate with time 15:30 becomes the start of the next day, so the whole last day
                ' is included and nothing after it.
                command.Parameters.AddWithValue("@ToDate", toDate.Date.AddDays(1))
                command.Parameters.AddWithValue("@LoginId", currentUser.UserId)
                ' The parameter is added under the same condition that put @Search into the SQL,
                ' so the text and the parameter list stay in step.
                If searchText.Length > 0 Then
                    command.Parameters.AddWithValue("@Search", "%" & searchText & "%")
                End If

                connection.Open()
                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        ' AssignedLoginId NULL maps to 0, and ActualClosingAmount stays Nothing
                        ' while a session is open; DifferenceAmount is 0 for such rows because the
                        ' SQL CASE returns 0 when no actual amount exists. Remarks, closing and
                        ' modification fields are not mapped into history records.
                        result.Add(New CashSessionHistoryRecord With {
                            .SessionId = Convert.ToInt32(reader("Id")),
                            .SerialId = Convert.ToInt32(reader("SerialId")),
                            .SessionDate = Convert.ToDateTime(reader("SessionDate")),
                            .CashAccountName = Convert.ToString(reader("CashAccountName")),
                            .AssignedLoginId = If(reader("AssignedLoginId") Is DBNull.Value, 0, Convert.ToInt32(reader("AssignedLoginId"))),
                            .AssignedLoginName = Convert.ToString(reader("AssignedLoginName")),
                            .OpeningAmount = Convert.ToDecimal(reader("OpeningAmount")),
                            .SalesAmount = Convert.ToDecimal(reader("SalesAmount")),
                            .ReceiptAmount = Convert.ToDecimal(reader("ReceiptAmount")),
                            .PaymentVoucherAmount = Convert.ToDecimal(reader("PaymentVoucherAmount")),
                            .DepositAmount = Convert.ToDecimal(reader("DepositAmount")),
                            .ExpectedClosingAmount = Convert.ToDecimal(reader("ExpectedClosingAmount")),
                            .ActualClosingAmount = If(reader("ActualClosingAmount") Is DBNull.Value, CType(Nothing, Decimal?), Convert.ToDecimal(reader("ActualClosingAmount"))),
                            .DifferenceAmount = Convert.ToDecimal(reader("DifferenceAmount")),
                            .IsClosed = Convert.ToBoolean(reader("IsClosed")),
                            .OpenedByLoginId = Convert.ToInt32(reader("OpenedBy")),
                            .OpenedByName = Convert.ToString(reader("OpenedByName"))
                        })
                    End While
                End Using
            End Using
        End Using

        Return result
    End Function

    ''' <summary>
    ''' Same as GetSessionHistory but without the assigned-login filter, so every session of the
    ''' branch in the range is returned, whichever cashier it belongs to.
    ''' </summary>
    Public Function GetBranchSessionHistory(currentUser As UserIdentity, fromDate As Date, toDate As Date, keyword As String) As List(Of CashSessionHistoryRecord)
        Dim result As New List(Of CashSessionHistoryRecord)()
        Dim searchText As String = If(keyword, String.Empty).Trim()
        Dim sql As String =
            BuildSessionSelectSql() &
            " WHERE s.EnterpriseId=@EnterpriseId AND s.BranchId=@BranchId AND ISNULL(s.Deleted,0)=0 " &
            "AND s.SessionDate>=@FromDate AND s.SessionDate<@ToDate"

        If searchText.Length > 0 Then
            sql &= " AND (" &
                "CAST(s.Id AS nvarchar(20)) LIKE @Search OR " &
                "CAST(s.SerialId AS nvarchar(20)) LIKE @Search OR " &
                "ISNULL(cashAccount.Name,'') LIKE @Search OR " &
                "ISNULL(assignedLogin.LoginName,'') LIKE @Search OR " &
                "ISNULL(openedLogin.LoginName,'') LIKE @Search OR " &
                "ISNULL(s.OpeningRemarks,'') LIKE @Search OR " &
                "ISNULL(s.ClosingRemarks,'') LIKE @Search" &
                ")"
        End If

        sql &= " ORDER BY s.SessionDate DESC, s.SerialId DESC"

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@FromDate", fromDate.Date)
                command.Parameters.AddWithValue("@ToDate", toDate.Date.AddDays(1))
                If searchText.Length > 0 Then
                    command.Parameters.AddWithValue("@Search", "%" & searchText & "%")
                End If

                connection.Open()
                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        result.Add(New CashSessionHistoryRecord With {
                            .SessionId = Convert.ToInt32(reader("Id")),
                            .SerialId = Convert.ToInt32(reader("SerialId")),
                            .SessionDate = Convert.ToDateTime(reader("SessionDate")),
                            .CashAccountName = Convert.ToString(reader("CashAccountName")),
                            .AssignedLoginId = If(reader("AssignedLoginId") Is DBNull.Value, 0, Convert.ToInt32(reader("AssignedLoginId"))),
                            .AssignedLoginName = Convert.ToString(reader("AssignedLoginName")),
                            .OpeningAmount = Convert.ToDecimal(reader("OpeningAmount")),
                            .SalesAmount = Convert.ToDecimal(reader("SalesAmount")),
                            .ReceiptAmount = Convert.ToDecimal(reader("ReceiptAmount")),
                            .PaymentVoucherAmount = Convert.ToDecimal(reader("PaymentVoucherAmount")),
                            .DepositAmount = Convert.ToDecimal(reader("DepositAmount")),
                            .ExpectedClosingAmount = Convert.ToDecimal(reader("ExpectedClosingAmount")),
                            .ActualClosingAmount = If(reader("ActualClosingAmount") Is DBNull.Value, CType(Nothing, Decimal?), Convert.ToDecimal(reader("ActualClosingAmount"))),
                            .DifferenceAmount = Convert.ToDecimal(reader("DifferenceAmount")),
                            .IsClosed = Convert.ToBoolean(reader("IsClosed")),
                            .OpenedByLoginId = Convert.ToInt32(reader("OpenedBy")),
                            .OpenedByName = Convert.ToString(reader("OpenedByName"))
                        })
                    End While
                End Using
            End Using
        End Using

        Return result
    End Function

    ''' <summary>
    ''' Lists the non-deleted deposits of one session, newest first. The target account's name is
    ''' resolved by a subquery chosen by the stored category key; an unknown key or a missing
    ''' account gives an empty name, and a missing login gives an empty creator name through the
    ''' LEFT JOIN. The session itself is not checked for existence.
    ''' </summary>
    Public Function GetDeposits(currentUser As UserIdentity, sessionId As Integer) As List(Of CashSessionDepositRecord)
        Dim sql As String =
            "SELECT d.Id, d.SessionId, d.SerialId, d.DepositDate, d.DepositToCategory, d.DepositToAccountId, d.Amount, d.Remarks, " &
            "d.LoginId, d.EntryTime, ISNULL(l.LoginName,'') AS CreatedByName, " &
            "CASE  WHEN d.DepositToCategory='BankAccounts' THEN ISNULL(" &
            "(SELECT TOP 1 b.Name FROM BankAccounts b WHERE b.EnterpriseId=d.EnterpriseId AND b.BranchId=d.BranchId AND b.Id=d.DepositToAccountId)" &
            ",'')  WHEN d.DepositToCategory='CashAccounts' THEN ISNULL(" &
            "(SELECT TOP 1 a.Name FROM Accounts a WHERE a.EnterpriseId=d.EnterpriseId AND a.BranchId=d.BranchId AND a.Id=d.DepositToAccountId AND a.Category=@CashAccountCategory)" &
            ",'')  ELSE '' END AS DepositToAccountName " &
            "FROM CashSessionDeposits d " &
            "LEFT JOIN Logins l ON l.EnterpriseId=d.EnterpriseId AND l.BranchId=d.BranchId AND l.LoginId=d.LoginId " &
            "WHERE d.EnterpriseId=@EnterpriseId AND d.BranchId=@BranchId AND d.SessionId=@SessionId AND ISNULL(d.Deleted,0)=0 " &
            "ORDER BY d.DepositDate DESC, d.SerialId DESC"

        Dim result As New List(Of CashSessionDepositRecord)()
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@SessionId", sessionId)
                ' Used only by the CashAccounts branch of the CASE, so a cash account with another
                ' category resolves to an empty name.
                command.Parameters.AddWithValue("@CashAccountCategory", CashAccountCategory)

                connection.Open()
                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        ' Convert.ToString turns a NULL Remarks into an empty string, and a NULL
                        ' EntryTime becomes Nothing. DepositToAccountId and LoginId are converted
                        ' directly, so these columns are expected to hold values.
                        result.Add(New CashSessionDepositRecord With {
                            .DepositId = Convert.ToInt32(reader("Id")),
                            .SessionId = Convert.ToInt32(reader("SessionId")),
                            .SerialId = Convert.ToInt32(reader("SerialId")),
                            .DepositDate = Convert.ToDateTime(reader("DepositDate")),
                            .DepositToCategoryKey = Convert.ToString(reader("DepositToCategory")),
                            .DepositToAccountId = Convert.ToInt32(reader("DepositToAccountId")),
                            .DepositToAccountName = Convert.ToString(reader("DepositToAccountName")),
                            .Amount = Convert.ToDecimal(reader("Amount")),
                            .Remarks = Convert.ToString(reader("Remarks")),
                            .CreatedByLoginId = Convert.ToInt32(reader("LoginId")),
                            .CreatedByName = Convert.ToString(reader("CreatedByName")),
                            .EntryTime = If(reader("EntryTime") Is DBNull.Value, CType(Nothing, Date?), Convert.ToDateTime(reader("EntryTime")))
                        })
                    End While
                End Using
            End Using
        End Using

        Return result
    End Function

    ''' <summary>
    ''' A positive SessionId means the record already exists: UpdateSession runs and the same id is
    ''' returned. UpdateSession does not check how many rows changed, so a closed or deleted session
    ''' still returns its id with nothing written. Zero or a negative id inserts a new session.
    ''' </summary>
    Public Function SaveSession(currentUser As UserIdentity, session As CashSessionRecord) As Integer
        If session.SessionId > 0 Then
            UpdateSession(currentUser, session)
            Return session.SessionId
        End If

        Dim sessionId As Integer
        ' The serial is taken on its own connection before the insert's transaction begins.
        Dim serialId As Integer = GetNextSessionSerialId(currentUser.EnterpriseId, currentUser.BranchId)

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            ' XACT_ABORT makes any error roll back the whole batch. UPDLOCK with HOLDLOCK keeps
            ' the read range locked until COMMIT, so a second insert in the same branch waits
            ' instead of reading the same MAX. Existing Ids 1 to 7 give 8, and an empty branch
            ' gives ISNULL(NULL,0)+1 = 1. The trailing SELECT hands the new Id to ExecuteScalar.
            Using command As New SqlCommand(
                "SET XACT_ABORT ON; BEGIN TRAN; " &
                "DECLARE @Id int = (SELECT ISNULL(MAX(Id),0)+1 FROM CashSessions WITH (UPDLOCK, HOLDLOCK) WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId); " &
                "INSERT INTO CashSessions (EnterpriseId, BranchId, Id, SerialId, SessionDate, CashAccountId, AssignedLoginId, OpeningAmount, OpeningRemarks, ExpectedClosingAmount, ActualClosingAmount, DifferenceAmount, ClosingRemarks, IsClosed, OpenedBy, OpenedTime, ClosedBy, ClosedTime, ModifiedBy, ModifiedTime, Deleted, DeletedBy, DeletedTime, DeletedReason) " &
                "VALUES (@EnterpriseId, @BranchId, @Id, @SerialId, @SessionDate, @CashAccountId, @AssignedLoginId, @OpeningAmount, @OpeningRemarks, @ExpectedClosingAmount, NULL, 0, NULL, 0, @OpenedBy, @OpenedTime, 0, NULL, @ModifiedBy, @ModifiedTime, 0, 0, NULL, NULL); " &
                "COMMIT; SELECT @Id;", connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@SerialId", serialId)
                ' Only the date part is stored, and BuildSessionSelectSql uses it as midnight for
                ' the start of the transaction window.
                command.Parameters.AddWithValue("@SessionDate", session.SessionDate.Date)
                command.Parameters.AddWithValue("@CashAccountId", session.CashAccountId)
                command.Parameters.AddWithValue("@AssignedLoginId", session.AssignedLoginId)
                command.Parameters.AddWithValue("@OpeningAmount", session.OpeningAmount)
                command.Parameters.AddWithValue("@OpeningRemarks", NullIfEmpty(session.OpeningRemarks))
                ' The stored expected amount starts equal to the opening amount, but reads never
                ' return this column: BuildSessionSelectSql outputs a computed expression under
                ' the same name.
                command.Parameters.AddWithValue("@ExpectedClosingAmount", session.OpeningAmount)
                command.Parameters.AddWithValue("@OpenedBy", currentUser.UserId)
                ' Date.Now is called separately for the two times, so they can differ slightly.
                command.Parameters.AddWithValue("@OpenedTime", Date.Now)
                command.Parameters.AddWithValue("@ModifiedBy", currentUser.UserId)
                command.Parameters.AddWithValue("@ModifiedTime", Date.Now)

                connection.Open()
                sessionId = Convert.ToInt32(command.ExecuteScalar())
            End Using
        End Using

        Return sessionId
    End Function

    ''' <summary>
    ''' Inserts a deposit with the same locked MAX(Id)+1 scheme as SaveSession, in a per-branch
    ''' sequence shared by all sessions. Whether the session exists or is open is not checked here.
    ''' Once saved, the amount is subtracted from the session's expected amount whatever its
    ''' DepositDate, because the deposit sum is not limited by time.
    ''' </summary>
    Public Sub AddDeposit(currentUser As UserIdentity, deposit As CashSessionDepositRecord)
        Dim serialId As Integer = GetNextDepositSerialId(currentUser.EnterpriseId, currentUser.BranchId)

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(
                "SET XACT_ABORT ON; BEGIN TRAN; " &
                "DECLARE @Id int = (SELECT ISNULL(MAX(Id),0)+1 FROM CashSessionDeposits WITH (UPDLOCK, HOLDLOCK) WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId); " &
                "INSERT INTO CashSessionDeposits (EnterpriseId, BranchId, Id, SessionId, SerialId, DepositDate, DepositToCategory, DepositToAccountId, Amount, Remarks, LoginId, EntryTime, ModifiedBy, ModifiedTime, Deleted, DeletedBy, DeletedTime, DeletedReason) " &
                "VALUES (@EnterpriseId, @BranchId, @Id, @SessionId, @SerialId, @DepositDate, @DepositToCategory, @DepositToAccountId, @Amount, @Remarks, @LoginId, @EntryTime, @ModifiedBy, @ModifiedTime, 0, 0, NULL, NULL); " &
                "COMMIT;", connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@SessionId", deposit.SessionId)
                command.Parameters.AddWithValue("@SerialId", serialId)
                ' Stored exactly as given, with the time kept, unlike SessionDate which is cut to
                ' the date.
                command.Parameters.AddWithValue("@DepositDate", deposit.DepositDate)
                command.Parameters.AddWithValue("@DepositToCategory", deposit.DepositToCategoryKey)
                command.Parameters.AddWithValue("@DepositToAccountId", deposit.DepositToAccountId)
                command.Parameters.AddWithValue("@Amount", deposit.Amount)
                command.Parameters.AddWithValue("@Remarks", NullIfEmpty(deposit.Remarks))
                command.Parameters.AddWithValue("@LoginId", currentUser.UserId)
                command.Parameters.AddWithValue("@EntryTime", Date.Now)
                command.Parameters.AddWithValue("@ModifiedBy", currentUser.UserId)
                command.Parameters.AddWithValue("@ModifiedTime", Date.Now)

                connection.Open()
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Marks a session closed with caller-supplied amounts. ClosedTime also becomes the end of the
    ''' transaction window in BuildSessionSelectSql, so later sales no longer count. An already
    ''' closed session is not excluded, so calling again overwrites the amounts, closer and time.
    ''' </summary>
    Public Sub CloseSession(currentUser As UserIdentity, sessionId As Integer, expectedAmount As Decimal, actualAmount As Decimal, closingRemarks As String)
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(
                "UPDATE CashSessions SET ExpectedClosingAmount=@ExpectedClosingAmount, ActualClosingAmount=@ActualClosingAmount, DifferenceAmount=@DifferenceAmount, ClosingRemarks=@ClosingRemarks, IsClosed=1, ClosedBy=@ClosedBy, ClosedTime=@ClosedTime, ModifiedBy=@ModifiedBy, ModifiedTime=@ModifiedTime WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND Id=@SessionId AND ISNULL(Deleted,0)=0", connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@SessionId", sessionId)
                command.Parameters.AddWithValue("@ExpectedClosingAmount", expectedAmount)
                command.Parameters.AddWithValue("@ActualClosingAmount", actualAmount)
                ' Positive means more cash than expected, negative means short. For example,
                ' expected 1250.00 and actual 1230.00 store -20.00. Reads then recompute the
                ' difference as actual minus the live expected amount rather than returning this
                ' stored value.
                command.Parameters.AddWithValue("@DifferenceAmount", actualAmount - expectedAmount)
                command.Parameters.AddWithValue("@ClosingRemarks", NullIfEmpty(closingRemarks))
                command.Parameters.AddWithValue("@ClosedBy", currentUser.UserId)
                command.Parameters.AddWithValue("@ClosedTime", Date.Now)
                command.Parameters.AddWithValue("@ModifiedBy", currentUser.UserId)
                command.Parameters.AddWithValue("@ModifiedTime", Date.Now)

                connection.Open()
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Changes only the editable opening fields of an open, non-deleted session. Id, SerialId,
    ''' opener and expected amount stay unchanged, and a closed session is left untouched because of
    ''' the IsClosed condition.
    ''' </summary>
    Private Sub UpdateSession(currentUser As UserIdentity, session As CashSessionRecord)
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(
                "UPDATE CashSessions SET SessionDate=@SessionDate, CashAccountId=@CashAccountId, AssignedLoginId=@AssignedLoginId, OpeningAmount=@OpeningAmount, OpeningRemarks=@OpeningRemarks, ModifiedBy=@ModifiedBy, ModifiedTime=@ModifiedTime WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND Id=@SessionId AND ISNULL(Deleted,0)=0 AND ISNULL(IsClosed,0)=0", connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@SessionId", session.SessionId)
                command.Parameters.AddWithValue("@SessionDate", session.SessionDate.Date)
                command.Parameters.AddWithValue("@CashAccountId", session.CashAccountId)
                command.Parameters.AddWithValue("@AssignedLoginId", session.AssignedLoginId)
                command.Parameters.AddWithValue("@OpeningAmount", session.OpeningAmount)
                command.Parameters.AddWithValue("@OpeningRemarks", NullIfEmpty(session.OpeningRemarks))
                command.Parameters.AddWithValue("@ModifiedBy", currentUser.UserId)
                command.Parameters.AddWithValue("@ModifiedTime", Date.Now)

                connection.Open()
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' The table name becomes part of the SQL text, so the named table must have Id, Name,
    ''' EnterpriseId, BranchId and Deleted columns. Deleted=0 without ISNULL leaves out rows whose
    ''' Deleted is NULL.
    ''' </summary>
    Private Function GetLookupTableOptions(tableName As String, enterpriseId As Integer, branchId As Integer) As List(Of LookupItemRecord)
        Dim sql As String = "SELECT Id, Name FROM " & tableName & " WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND Deleted=0 ORDER BY Name"
        Dim result As New List(Of LookupItemRecord)()

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@BranchId", branchId)

                connection.Open()
                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        result.Add(New LookupItemRecord With {
                            .Id = Convert.ToInt32(reader("Id")),
                            .Name = Convert.ToString(reader("Name"))
                        })
                    End While
                End Using
            End Using
        End Using

        Return result
    End Function

    ''' <summary>
    ''' Passes the branch's distinct session serials, in ascending order, together with a callback
    ''' that binds their parameters, and 1 as the last argument. Deleted sessions are not filtered
    ''' out, so their serials stay in the list the helper receives.
    ''' </summary>
    Private Function GetNextSessionSerialId(enterpriseId As Integer, branchId As Integer) As Integer
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Return SequenceNumberHelper.GetNextMissingInteger(
                connection,
                "SELECT DISTINCT SerialId FROM CashSessions WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId ORDER BY SerialId",
                Sub(command)
                    command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                    command.Parameters.AddWithValue("@BranchId", branchId)
                End Sub,
                1)
        End Using
    End Function

    ''' <summary>
    ''' Same as the session serial lookup but over CashSessionDeposits. The serials form one
    ''' sequence per branch, not per session, and deleted deposits stay in the list.
    ''' </summary>
    Private Function GetNextDepositSerialId(enterpriseId As Integer, branchId As Integer) As Integer
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Return SequenceNumberHelper.GetNextMissingInteger(
                connection,
                "SELECT DISTINCT SerialId FROM CashSessionDeposits WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId ORDER BY SerialId",
                Sub(command)
                    command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                    command.Parameters.AddWithValue("@BranchId", branchId)
                End Sub,
                1)
        End Using
    End Function

    ''' <summary>
    ''' Each money column is a correlated subquery over its own source table, limited to the
    ''' session's assigned login and cash account and to a window from midnight of SessionDate up to
    ''' ClosedTime, or the current server time while the session is open. A transaction's EntryTime
    ''' is used when present and its Date otherwise.
    ''' </summary>
    Private Function BuildSessionSelectSql() As String
        ' Receipts match the cash account on the debit side and payments match it on the credit
        ' side.
        Dim drCashAccountMatchSql As String = BuildCashVoucherAccountMatchSql("DrAccountId")
        Dim crCashAccountMatchSql As String = BuildCashVoucherAccountMatchSql("CrAccountId")

        ' Sums CashReceived of non-deleted invoices of the sales type whose PaymentAccountId is
        ' the session's cash account. A NULL login or payment account becomes 0, which matches
        ' only a session stored with 0.
        Dim salesSql As String = "ISNULL((SELECT SUM(i.CashReceived) FROM Invoice01 i WHERE i.EnterpriseId=s.EnterpriseId AND i.BranchId=s.BranchId AND i.InvoiceType=" & SalesInvoiceType.ToString() & " AND ISNULL(i.Deleted,0)=0 AND ISNULL(i.LoginId,0)=s.AssignedLoginId AND ISNULL(i.PaymentAccountId,0)=s.CashAccountId AND ISNULL(i.EntryTime, i.[Date])>=CAST(s.SessionDate AS datetime) AND ISNULL(i.EntryTime, i.[Date])<=ISNULL(s.ClosedTime, GETDATE())),0)"
        ' Counts receipt vouchers whose debit category is CashAccounts, CashAccount, empty or
        ' NULL, and whose debit account passes the cash account match.
        Dim receiptSql As String = "ISNULL((SELECT SUM(v.Amount) FROM Vouchers v WHERE v.EnterpriseId=s.EnterpriseId AND v.BranchId=s.BranchId AND v.VoucherType=" & CustomerReceiptType.ToString() & " AND ISNULL(v.Deleted,0)=0 AND ISNULL(v.LoginId,0)=s.AssignedLoginId AND (ISNULL(v.DrAccountCategory,'') IN ('CashAccounts','') OR ISNULL(v.DrAccountCategory,'')='CashAccount') AND " & drCashAccountMatchSql & " AND ISNULL(v.EntryTime, v.[Date])>=CAST(s.SessionDate AS datetime) AND ISNULL(v.EntryTime, v.[Date])<=ISNULL(s.ClosedTime, GETDATE())),0)"
        ' Counts vouchers of the types in the IN list whose credit category is CashAccounts,
        ' CashAccount, empty or NULL, and whose credit account passes the cash account match.
        Dim paymentSql As String = "ISNULL((SELECT SUM(v.Amount) FROM Vouchers v WHERE v.EnterpriseId=s.EnterpriseId AND v.BranchId=s.BranchId AND v.VoucherType IN (" & PaymentVoucherType.ToString() & ",2) AND ISNULL(v.Deleted,0)=0 AND ISNULL(v.LoginId,0)=s.AssignedLoginId AND (ISNULL(v.CrAccountCategory,'') IN ('CashAccounts','') OR ISNULL(v.CrAccountCategory,'')='CashAccount') AND " & crCashAccountMatchSql & " AND ISNULL(v.EntryTime, v.[Date])>=CAST(s.SessionDate AS datetime) AND ISNULL(v.EntryTime, v.[Date])<=ISNULL(s.ClosedTime, GETDATE())),0)"
        ' Deposits are tied to the session by SessionId alone, with no time window.
        Dim depositSql As String = "ISNULL((SELECT SUM(d.Amount) FROM CashSessionDeposits d WHERE d.EnterpriseId=s.EnterpriseId AND d.BranchId=s.BranchId AND d.SessionId=s.Id AND ISNULL(d.Deleted,0)=0),0)"
        ' Opening plus sales plus receipts minus payments minus deposits. For example, 500 + 1200
        ' + 300 - 150 - 1000 = 850.
        Dim expectedSql As String = "(s.OpeningAmount + " & salesSql & " + " & receiptSql & " - " & paymentSql & " - " & depositSql & ")"

        ' The expected expression appears twice, once as its own column and once inside
        ' DifferenceAmount, which is 0 until an actual amount exists. All joins are LEFT, so a
        ' missing account or login gives an empty name instead of dropping the session; an account
        ' outside the cash category also shows an empty name. MapSession and the history mappers
        ' read these aliases by name.
        Return "SELECT s.Id, s.SerialId, s.SessionDate, s.CashAccountId, ISNULL(cashAccount.Name,'') AS CashAccountName, s.AssignedLoginId, ISNULL(assignedLogin.LoginName,'') AS AssignedLoginName, s.OpeningAmount, ISNULL(s.OpeningRemarks,'') AS OpeningRemarks, " &
               salesSql & " AS SalesAmount, " &
               receiptSql & " AS ReceiptAmount, " &
               paymentSql & " AS PaymentVoucherAmount, " &
               depositSql & " AS DepositAmount, " &
               expectedSql & " AS ExpectedClosingAmount, s.ActualClosingAmount, CASE WHEN s.ActualClosingAmount IS NULL THEN 0 ELSE s.ActualClosingAmount - " & expectedSql & " END AS DifferenceAmount, " &
               "ISNULL(s.ClosingRemarks,'') AS ClosingRemarks, ISNULL(s.IsClosed,0) AS IsClosed, s.OpenedBy, ISNULL(openedLogin.LoginName,'') AS OpenedByName, s.OpenedTime, s.ClosedBy, ISNULL(closedLogin.LoginName,'') AS ClosedByName, s.ClosedTime, s.ModifiedBy, ISNULL(modifiedLogin.LoginName,'') AS ModifiedByName, s.ModifiedTime " &
               "FROM CashSessions s " &
               "LEFT JOIN Accounts cashAccount ON cashAccount.EnterpriseId=s.EnterpriseId AND cashAccount.BranchId=s.BranchId AND cashAccount.Id=s.CashAccountId AND cashAccount.Category=" & CashAccountCategory.ToString() & " " &
               "LEFT JOIN Logins assignedLogin ON assignedLogin.EnterpriseId=s.EnterpriseId AND assignedLogin.BranchId=s.BranchId AND assignedLogin.LoginId=s.AssignedLoginId " &
               "LEFT JOIN Logins openedLogin ON openedLogin.EnterpriseId=s.EnterpriseId AND openedLogin.BranchId=s.BranchId AND openedLogin.LoginId=s.OpenedBy " &
               "LEFT JOIN Logins closedLogin ON closedLogin.EnterpriseId=s.EnterpriseId AND closedLogin.BranchId=s.BranchId AND closedLogin.LoginId=s.ClosedBy " &
               "LEFT JOIN Logins modifiedLogin ON modifiedLogin.EnterpriseId=s.EnterpriseId AND modifiedLogin.BranchId=s.BranchId AND modifiedLogin.LoginId=s.ModifiedBy"
    End Function

    ''' <summary>
    ''' A voucher matches when its account id equals the session's cash account id. Otherwise it
    ''' matches when that id is a non-deleted CashAccounts row whose trimmed name equals the trimmed
    ''' name of the session's account, and that account is a non-deleted, active account of the cash
    ''' category. For example, a session account named " Main Till" and a CashAccounts row "Main
    ''' Till" with Id 3 make a voucher with account 3 count.
    ''' </summary>
    Private Function BuildCashVoucherAccountMatchSql(accountIdColumn As String) As String
        Return "(" &
               "ISNULL(v." & accountIdColumn & ",0)=s.CashAccountId " &
               "OR EXISTS (" &
               "SELECT 1 FROM Accounts sessionCash " &
               "INNER JOIN CashAccounts legacy " &
               "ON legacy.EnterpriseId=sessionCash.EnterpriseId " &
               "AND legacy.BranchId=sessionCash.BranchId " &
               "AND ISNULL(legacy.Deleted,0)=0 " &
               "WHERE sessionCash.EnterpriseId=s.EnterpriseId " &
               "AND sessionCash.BranchId=s.BranchId " &
               "AND sessionCash.Id=s.CashAccountId " &
               "AND sessionCash.Category=" & CashAccountCategory.ToString() & " " &
               "AND ISNULL(sessionCash.Deleted,0)=0 " &
               "AND ISNULL(sessionCash.Inactive,0)=0 " &
               "AND legacy.Id=v." & accountIdColumn & " " &
               "AND LTRIM(RTRIM(ISNULL(legacy.Name,'')))=LTRIM(RTRIM(ISNULL(sessionCash.Name,'')))" &
               ")" &
               ")"
    End Function

    ''' <summary>
    ''' Needs every alias produced by BuildSessionSelectSql, because the reader indexer throws for
    ''' an unknown column name. NULL login ids become 0 and NULL times become Nothing. OpenedBy,
    ''' SerialId and CashAccountId are converted directly, so they are expected to hold values.
    ''' </summary>
    Private Function MapSession(reader As SqlDataReader) As CashSessionRecord
        Return New CashSessionRecord With {
            .SessionId = Convert.ToInt32(reader("Id")),
            .SerialId = Convert.ToInt32(reader("SerialId")),
            .SessionDate = Convert.ToDateTime(reader("SessionDate")),
            .CashAccountId = Convert.ToInt32(reader("CashAccountId")),
            .CashAccountName = Convert.ToString(reader("CashAccountName")),
            .AssignedLoginId = If(reader("AssignedLoginId") Is DBNull.Value, 0, Convert.ToInt32(reader("AssignedLoginId"))),
            .AssignedLoginName = Convert.ToString(reader("AssignedLoginName")),
            .OpeningAmount = Convert.ToDecimal(reader("OpeningAmount")),
            .OpeningRemarks = Convert.ToString(reader("OpeningRemarks")),
            .SalesAmount = Convert.ToDecimal(reader("SalesAmount")),
            .ReceiptAmount = Convert.ToDecimal(reader("ReceiptAmount")),
            .PaymentVoucherAmount = Convert.ToDecimal(reader("PaymentVoucherAmount")),
            .DepositAmount = Convert.ToDecimal(reader("DepositAmount")),
            .ExpectedClosingAmount = Convert.ToDecimal(reader("ExpectedClosingAmount")),
            .ActualClosingAmount = If(reader("ActualClosingAmount") Is DBNull.Value, CType(Nothing, Decimal?), Convert.ToDecimal(reader("ActualClosingAmount"))),
            .DifferenceAmount = Convert.ToDecimal(reader("DifferenceAmount")),
            .ClosingRemarks = Convert.ToString(reader("ClosingRemarks")),
            .IsClosed = Convert.ToBoolean(reader("IsClosed")),
            .OpenedByLoginId = Convert.ToInt32(reader("OpenedBy")),
            .OpenedByName = Convert.ToString(reader("OpenedByName")),
            .OpenedTime = If(reader("OpenedTime") Is DBNull.Value, CType(Nothing, Date?), Convert.ToDateTime(reader("OpenedTime"))),
            .ClosedByLoginId = If(reader("ClosedBy") Is DBNull.Value, 0, Convert.ToInt32(reader("ClosedBy"))),
            .ClosedByName = Convert.ToString(reader("ClosedByName")),
            .ClosedTime = If(reader("ClosedTime") Is DBNull.Value, CType(Nothing, Date?), Convert.ToDateTime(reader("ClosedTime"))),
            .ModifiedByLoginId = If(reader("ModifiedBy") Is DBNull.Value, 0, Convert.ToInt32(reader("ModifiedBy"))),
            .ModifiedByName = Convert.ToString(reader("ModifiedByName")),
            .ModifiedTime = If(reader("ModifiedTime") Is DBNull.Value, CType(Nothing, Date?), Convert.ToDateTime(reader("ModifiedTime")))
        }
    End Function

    ''' <summary>
    ''' Returns Object so AddWithValue can receive either DBNull.Value, which stores NULL for
    ''' Nothing, empty or whitespace-only text, or the trimmed string. Reads wrap remarks in ISNULL,
    ''' so a stored NULL comes back as an empty string.
    ''' </summary>
    Private Function NullIfEmpty(value As String) As Object
        If String.IsNullOrWhiteSpace(value) Then
            Return DBNull.Value
        End If
        Return value.Trim()
    End Function
End Class
