' Writes audit entries into dbo.AuditLogs and reads them back for one enterprise and branch.
' InsertLog takes the enterprise, branch and login from the current user, falls back to zeros and
' no name when there is none, and lets the database stamp the time. GetAuditLogs builds its WHERE
' clause step by step from the optional filters, binding one parameter for each clause it adds,
' and returns the rows newest first. Blank text is stored as NULL on insert and turned back into
' empty strings by ISNULL on read, so callers of GetAuditLogs never get Nothing in the text
' fields.
Imports System.Collections.Generic
Imports System.Data.SqlClient

Public Class AuditTrailRepository

    Public Sub InsertLog(currentUser As UserIdentity, actionType As String, moduleName As String, entityType As String, entityId As String, summary As String, detail As String, ipAddress As String)
        ' A missing user is still logged: its ids become 0 and its name empty, which the LoginName
        ' parameter below then stores as NULL.
        Dim enterpriseId As Integer = If(currentUser Is Nothing, 0, currentUser.EnterpriseId)
        Dim branchId As Integer = If(currentUser Is Nothing, 0, currentUser.BranchId)
        Dim loginId As Integer = If(currentUser Is Nothing, 0, currentUser.UserId)
        Dim loginName As String = If(currentUser Is Nothing, String.Empty, currentUser.UserName)

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            ' EntryTime comes from GETDATE() inside the SQL, so it follows the database server's
            ' clock, not the web server's.
            Using command As New SqlCommand("INSERT INTO dbo.AuditLogs (EnterpriseId, BranchId, LoginId, LoginName, ActionType, ModuleName, EntityType, EntityId, Summary, Detail, IpAddress, EntryTime) " &
                                           "VALUES (@EnterpriseId, @BranchId, @LoginId, @LoginName, @ActionType, @ModuleName, @EntityType, @EntityId, @Summary, @Detail, @IpAddress, GETDATE())", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@BranchId", branchId)
                command.Parameters.AddWithValue("@LoginId", loginId)
                ' Empty or whitespace-only values go in as DBNull instead of blanks; the CType to
                ' Object lets both branches of If share one type.
                command.Parameters.AddWithValue("@LoginName", If(String.IsNullOrWhiteSpace(loginName), CType(DBNull.Value, Object), loginName))
                command.Parameters.AddWithValue("@ActionType", If(String.IsNullOrWhiteSpace(actionType), CType(DBNull.Value, Object), actionType))
                command.Parameters.AddWithValue("@ModuleName", If(String.IsNullOrWhiteSpace(moduleName), CType(DBNull.Value, Object), moduleName))
                command.Parameters.AddWithValue("@EntityType", If(String.IsNullOrWhiteSpace(entityType), CType(DBNull.Value, Object), entityType))
                command.Parameters.AddWithValue("@EntityId", If(String.IsNullOrWhiteSpace(entityId), CType(DBNull.Value, Object), entityId))
                command.Parameters.AddWithValue("@Summary", If(String.IsNullOrWhiteSpace(summary), CType(DBNull.Value, Object), summary))
                command.Parameters.AddWithValue("@Detail", If(String.IsNullOrWhiteSpace(detail), CType(DBNull.Value, Object), detail))
                command.Parameters.AddWithValue("@IpAddress", If(String.IsNullOrWhiteSpace(ipAddress), CType(DBNull.Value, Object), ipAddress))
                connection.Open()
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' currentUser must not be Nothing, since its ids are read without a check; the enterprise and
    ''' branch filters are always applied, so one call never returns rows from another branch.
    ''' </summary>
    Public Function GetAuditLogs(currentUser As UserIdentity, fromDate As Date?, toDate As Date?, keyword As String, loginId As Integer?) As List(Of AuditLogRecord)
        Dim sql As String = "SELECT AuditId, EnterpriseId, BranchId, LoginId, ISNULL(LoginName, '') AS LoginName, ISNULL(ActionType, '') AS ActionType, " &
                            "ISNULL(ModuleName, '') AS ModuleName, ISNULL(EntityType, '') AS EntityType, ISNULL(EntityId, '') AS EntityId, " &
                            "ISNULL(Summary, '') AS Summary, ISNULL(Detail, '') AS Detail, ISNULL(IpAddress, '') AS IpAddress, EntryTime " &
                            "FROM dbo.AuditLogs WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId"
        Dim result As New List(Of AuditLogRecord)
        Dim normalizedKeyword As String = If(keyword, String.Empty).Trim()

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            ' The command starts with empty text because the SQL grows as each filter is checked;
            ' CommandText is set only once ORDER BY has been appended.
            Using command As New SqlCommand(String.Empty, connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)

                If fromDate.HasValue Then
                    sql &= " AND EntryTime >= @FromDate"
                    ' Only the date part is used, so entries from midnight of fromDate onward
                    ' match.
                    command.Parameters.AddWithValue("@FromDate", fromDate.Value.Date)
                End If

                If toDate.HasValue Then
                    sql &= " AND EntryTime < @ToDate"
                    ' The end bound is exclusive and moved to the next midnight so all of toDate
                    ' is included: a toDate of any day at 15:30 becomes 00:00 of the following
                    ' day, and entries up to 23:59:59 match.
                    command.Parameters.AddWithValue("@ToDate", toDate.Value.Date.AddDays(1))
                End If

                ' Zero or negative ids mean no filter, so entries logged with LoginId 0 for a
                ' missing user cannot be singled out here.
                If loginId.HasValue AndAlso loginId.Value > 0 Then
                    sql &= " AND LoginId = @LoginId"
                    command.Parameters.AddWithValue("@LoginId", loginId.Value)
                End If

                ' The trimmed keyword is wrapped in % for a contains match over the text columns;
                ' IpAddress is not among them.
                If normalizedKeyword.Length > 0 Then
                    sql &= " AND (ISNULL(LoginName, '') LIKE @Search OR ISNULL(ActionType, '') LIKE @Search OR ISNULL(ModuleName, '') LIKE @Search OR ISNULL(EntityType, '') LIKE @Search OR ISNULL(EntityId, '') LIKE @Search OR ISNULL(Summary, '') LIKE @Search OR ISNULL(Detail, '') LIKE @Search)"
                    command.Parameters.AddWithValue("@Search", "%" & normalizedKeyword & "%")
                End If

                ' AuditId breaks ties between entries with the same EntryTime so the order is
                ' stable.
                sql &= " ORDER BY EntryTime DESC, AuditId DESC"
                command.CommandText = sql

                connection.Open()
                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        result.Add(New AuditLogRecord() With {
                            .AuditId = Convert.ToInt32(reader("AuditId")),
                            .EnterpriseId = Convert.ToInt32(reader("EnterpriseId")),
                            .BranchId = Convert.ToInt32(reader("BranchId")),
                            .LoginId = Convert.ToInt32(reader("LoginId")),
                            .LoginName = Convert.ToString(reader("LoginName")),
                            .ActionType = Convert.ToString(reader("ActionType")),
                            .ModuleName = Convert.ToString(reader("ModuleName")),
                            .EntityType = Convert.ToString(reader("EntityType")),
                            .EntityId = Convert.ToString(reader("EntityId")),
                            .Summary = Convert.ToString(reader("Summary")),
                            .Detail = Convert.ToString(reader("Detail")),
                            .IpAddress = Convert.ToString(reader("IpAddress")),
                            .EntryTime = Convert.ToDateTime(reader("EntryTime"))
                        })
                    End While
                End Using
            End Using
        End Using

        Return result
    End Function

End Class
