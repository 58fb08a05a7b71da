' Stores and reads error log rows in the SystemErrorLogs table through SQL Server commands. Insert
' writes one record and returns the identity value generated for it, using NullIfEmpty to turn
' blank text fields into database nulls. GetLogs builds its query step by step, adding each
' optional date or keyword filter together with its parameter. It then maps the rows back into
' records, and null text columns come back as empty strings. Each method opens its own connection
' from DatabaseFactory and disposes it on exit.
Imports Microsoft.VisualBasic
Imports System.Collections.Generic
Imports System.Data.SqlClient

Public Class SystemErrorLogRepository
    Public Function Insert(ByVal record As SystemErrorLogRecord) As Integer
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            ' SCOPE_IDENTITY is read in the same batch, so it returns the key generated by this
            ' insert in this scope rather than one from another session or a trigger.
            Using command As SqlCommand = New SqlCommand("INSERT INTO SystemErrorLogs (ReferenceCode, EnterpriseId, BranchId, LoginId, LoginName, RequestUrl, HttpMethod, ErrorMessage, InnerErrorMessage, StackTrace, SourcePage, SourceIp, UserAgent, CreatedOn) VALUES (@ReferenceCode, @EnterpriseId, @BranchId, @LoginId, @LoginName, @RequestUrl, @HttpMethod, @ErrorMessage, @InnerErrorMessage, @StackTrace, @SourcePage, @SourceIp, @UserAgent, @CreatedOn);SELECT CAST(SCOPE_IDENTITY() AS int);", connection)
                command.CommandTimeout = 60
                command.Parameters.AddWithValue("@ReferenceCode", record.ReferenceCode)
                command.Parameters.AddWithValue("@EnterpriseId", record.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", record.BranchId)
                command.Parameters.AddWithValue("@LoginId", record.LoginId)
                ' Text fields go through NullIfEmpty, so empty or whitespace-only values are
                ' stored as NULL and the others are trimmed. The id fields and CreatedOn are
                ' passed as given.
                command.Parameters.AddWithValue("@LoginName", NullIfEmpty(record.LoginName))
                command.Parameters.AddWithValue("@RequestUrl", NullIfEmpty(record.RequestUrl))
                command.Parameters.AddWithValue("@HttpMethod", NullIfEmpty(record.HttpMethod))
                command.Parameters.AddWithValue("@ErrorMessage", NullIfEmpty(record.ErrorMessage))
                command.Parameters.AddWithValue("@InnerErrorMessage", NullIfEmpty(record.InnerErrorMessage))
                command.Parameters.AddWithValue("@StackTrace", NullIfEmpty(record.StackTrace))
                command.Parameters.AddWithValue("@SourcePage", NullIfEmpty(record.SourcePage))
                command.Parameters.AddWithValue("@SourceIp", NullIfEmpty(record.SourceIp))
                command.Parameters.AddWithValue("@UserAgent", NullIfEmpty(record.UserAgent))
                command.Parameters.AddWithValue("@CreatedOn", record.CreatedOn)
                connection.Open()
                ' ExecuteScalar returns the first column of the first row of the trailing SELECT,
                ' which is the new row's identity already cast to int.
                Return Convert.ToInt32(command.ExecuteScalar())
            End Using
        End Using
    End Function

    Public Function GetLogs(ByVal enterpriseId As Integer, ByVal branchId As Integer, ByVal fromDate As Date?, ByVal toDate As Date?, ByVal keyword As String) As List(Of SystemErrorLogRecord)
        ' ISNULL maps null text columns to empty strings for the Convert.ToString calls below. TOP
        ' 300 caps the result, and together with the ORDER BY added later it keeps the 300 newest
        ' entries.
        Dim sql As String = "SELECT TOP 300 ErrorLogId, ReferenceCode, EnterpriseId, BranchId, LoginId, " & _
                            "ISNULL(LoginName, '') AS LoginName, " & _
                            "ISNULL(RequestUrl, '') AS RequestUrl, " & _
                            "ISNULL(HttpMethod, '') AS HttpMethod, " & _
                            "ISNULL(ErrorMessage, '') AS ErrorMessage, " & _
                            "ISNULL(InnerErrorMessage, '') AS InnerErrorMessage, " & _
                            "ISNULL(StackTrace, '') AS StackTrace, " & _
                            "ISNULL(SourcePage, '') AS SourcePage, " & _
                            "ISNULL(SourceIp, '') AS SourceIp, " & _
                            "ISNULL(UserAgent, '') AS UserAgent, " & _
                            "CreatedOn " & _
                            "FROM SystemErrorLogs WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId"
        Dim rows As New List(Of SystemErrorLogRecord)

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            ' The command starts with empty text because the SQL is complete only after the
            ' optional filters are appended, and CommandText is set just before execution.
            Using command As SqlCommand = New SqlCommand(String.Empty, connection)
                command.CommandTimeout = 60
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@BranchId", branchId)

                ' The from date is cut to midnight, so the whole first day is included.
                If fromDate.HasValue Then
                    sql &= " AND CreatedOn >= @FromDate"
                    command.Parameters.AddWithValue("@FromDate", fromDate.Value.Date)
                End If

                ' The to date becomes an exclusive bound at the next midnight. For example, a
                ' toDate of 5 May at 14:00 yields CreatedOn < 6 May 00:00, which keeps every entry
                ' logged during 5 May.
                If toDate.HasValue Then
                    sql &= " AND CreatedOn < @ToDate"
                    command.Parameters.AddWithValue("@ToDate", toDate.Value.Date.AddDays(1))
                End If

                ' The keyword is trimmed and wrapped in % so it matches anywhere in the text. One
                ' @Search parameter serves all four LIKE tests.
                If Not String.IsNullOrWhiteSpace(keyword) Then
                    sql &= " AND (ReferenceCode LIKE @Search OR LoginName LIKE @Search OR ErrorMessage LIKE @Search OR RequestUrl LIKE @Search)"
                    command.Parameters.AddWithValue("@Search", "%" & keyword.Trim() & "%")
                End If

                ' Ordering is appended last because ORDER BY must follow every WHERE condition.
                sql &= " ORDER BY CreatedOn DESC"
                command.CommandText = sql
                connection.Open()

                Using reader As SqlDataReader = command.ExecuteReader()
                    Do While reader.Read()
                        ' The id columns and CreatedOn are converted directly, so a NULL in any of
                        ' them would throw during conversion.
                        rows.Add(New SystemErrorLogRecord With {
                            .ErrorLogId = Convert.ToInt32(reader("ErrorLogId")),
                            .ReferenceCode = Convert.ToString(reader("ReferenceCode")),
                            .EnterpriseId = Convert.ToInt32(reader("EnterpriseId")),
                            .BranchId = Convert.ToInt32(reader("BranchId")),
                            .LoginId = Convert.ToInt32(reader("LoginId")),
                            .LoginName = Convert.ToString(reader("LoginName")),
                            .RequestUrl = Convert.ToString(reader("RequestUrl")),
                            .HttpMethod = Convert.ToString(reader("HttpMethod")),
                            .ErrorMessage = Convert.ToString(reader("ErrorMessage")),
                            .InnerErrorMessage = Convert.ToString(reader("InnerErrorMessage")),
                            .StackTrace = Convert.ToString(reader("StackTrace")),
                            .SourcePage = Convert.ToString(reader("SourcePage")),
                            .SourceIp = Convert.ToString(reader("SourceIp")),
                            .UserAgent = Convert.ToString(reader("UserAgent")),
                            .CreatedOn = Convert.ToDateTime(reader("CreatedOn"))
                        })
                    Loop
                End Using
            End Using
        End Using

        Return rows
    End Function

    ''' <summary>
    ''' Returns DBNull.Value for null, empty or whitespace-only text so the column receives NULL.
    ''' Any other value is returned without leading or trailing whitespace, so " GET " becomes
    ''' "GET".
    ''' </summary>
    Private Shared Function NullIfEmpty(ByVal value As String) As Object
        If String.IsNullOrWhiteSpace(value) Then
            Return DBNull.Value
        End If

        Return value.Trim()
    End Function
End Class
