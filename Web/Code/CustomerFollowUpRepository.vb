' Reads and writes invoice follow-ups and one numeric setting in SQL Server, opening a new
' connection in each method. Every query is scoped by the caller's EnterpriseId and BranchId, and
' the two invoice reads also limit non-admins to invoices carrying their own LoginId.
' GetInvoiceFollowUps pairs each invoice with its latest follow-up, GetFollowUps returns the full
' history in the same newest-first order, and SaveFollowUp appends a row numbered within its
' enterprise and branch.
Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports System.Linq

Public Class CustomerFollowUpRepository
    ''' <summary>
    ''' GetAutoDays and SaveAutoDays both address the AppSystemSettings row under this key.
    ''' </summary>
    Private Const AutoDaysSettingKey As String = "CustomerFollowUp.AutoDays"

    ''' <summary>
    ''' A missing row, NULL, non-numeric text or a negative number all yield 0: ExecuteScalar gives
    ''' Nothing or DBNull, Convert.ToString turns that into an empty string, TryParse fails and
    ''' leaves parsed at 0, and Math.Max clamps negatives; a stored "-5" returns 0 and "7" returns
    ''' 7.
    ''' </summary>
    Public Function GetAutoDays() As Integer
        Using cn As SqlConnection = DatabaseFactory.CreateConnection()
            Using cmd As New SqlCommand("SELECT TOP 1 SettingValue FROM AppSystemSettings WHERE SettingKey=@SettingKey", cn)
                cmd.Parameters.AddWithValue("@SettingKey", AutoDaysSettingKey)
                cn.Open()
                Dim value As Object = cmd.ExecuteScalar()
                Dim parsed As Integer
                Integer.TryParse(Convert.ToString(value), parsed)
                Return Math.Max(parsed, 0)
            End Using
        End Using
    End Function

    Public Sub SaveAutoDays(ByVal autoDays As Integer)
        Using cn As SqlConnection = DatabaseFactory.CreateConnection()
            ' One batch updates the key if present and inserts it otherwise, so sequential saves
            ' keep a single row for the key.
            Using cmd As New SqlCommand("IF EXISTS (SELECT 1 FROM AppSystemSettings WHERE SettingKey=@SettingKey) UPDATE AppSystemSettings SET SettingValue=@SettingValue, ModifiedTime=GETDATE() WHERE SettingKey=@SettingKey ELSE INSERT INTO AppSystemSettings (SettingKey, SettingValue, ModifiedTime) VALUES (@SettingKey, @SettingValue, GETDATE())", cn)
                cmd.Parameters.AddWithValue("@SettingKey", AutoDaysSettingKey)
                ' Negatives are stored as "0", the same clamp GetAutoDays applies on read; the
                ' value is kept as text.
                cmd.Parameters.AddWithValue("@SettingValue", Math.Max(autoDays, 0).ToString())
                cn.Open()
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Lists at most 300 invoices of InvoiceType 4 with an AccountId above zero, newest EntryTime
    ''' first. The SQL grows in steps (optional user, date and search filters) and ORDER BY must be
    ''' appended after all of them.
    ''' </summary>
    Public Function GetInvoiceFollowUps(ByVal currentUser As UserIdentity, ByVal isAdmin As Boolean, ByVal fromDate? As DateTime, ByVal toDate? As DateTime, ByVal searchText As String) As List(Of CustomerFollowUpInvoiceRecord)
        ' The customer name falls back from invoice to account to a fixed label. OUTER APPLY takes
        ' the newest non-deleted follow-up by FollowUpDate then Id, so two on the same date
        ' resolve to the higher Id, and invoices with none still appear with NULL follow-up
        ' columns.
        Dim sql As String = "SELECT TOP 300 i.Id AS InvoiceId, i.SerialId, i.[Date], ISNULL(i.CustomerName, ISNULL(a.Name, 'Walk-in Customer')) AS CustomerName, ISNULL(i.MobileNo, ISNULL(a.MobileNo, '')) AS MobileNo, ISNULL(i.Total, 0) AS TotalAmount, i.LoginId, ISNULL(l.LoginName, '') AS LoginName, lastFollow.FollowUpDate AS LastFollowUpDate, ISNULL(lastFollow.Feedback, '') AS LastFeedback, lastFollow.NextFollowUpDate, ISNULL(lastFollow.Status, '') AS FollowUpStatus FROM Invoice01 i LEFT JOIN Accounts a ON a.EnterpriseId=i.EnterpriseId AND a.BranchId=i.BranchId AND a.Id=i.AccountId LEFT JOIN Logins l ON l.EnterpriseId=i.EnterpriseId AND l.LoginId=i.LoginId OUTER APPLY (SELECT TOP 1 f.FollowUpDate, f.Feedback, f.NextFollowUpDate, f.Status FROM CustomerFollowUps f WHERE f.EnterpriseId=i.EnterpriseId AND f.BranchId=i.BranchId AND f.InvoiceId=i.Id AND ISNULL(f.Deleted,0)=0 ORDER BY f.FollowUpDate DESC, f.Id DESC) lastFollow WHERE i.EnterpriseId=@EnterpriseId AND i.BranchId=@BranchId AND i.InvoiceType=4 AND ISNULL(i.Deleted,0)=0 AND ISNULL(i.AccountId,0)>0"
        If Not isAdmin Then
            sql &= " AND i.LoginId=@LoginId"
        End If

        Dim result As New List(Of CustomerFollowUpInvoiceRecord)()

        Using cn As SqlConnection = DatabaseFactory.CreateConnection()
            ' Text starts empty because filters are appended to sql while their parameters are
            ' added; CommandText is set once the string is complete.
            Using cmd As New SqlCommand(String.Empty, cn)
                cmd.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                cmd.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                If Not isAdmin Then
                    cmd.Parameters.AddWithValue("@LoginId", currentUser.UserId)
                End If

                If fromDate.HasValue Then
                    ' Both sides are cut to whole days, so the range is inclusive: a toDate
                    ' carrying an afternoon time still admits invoices from later that day.
                    sql &= " AND CAST(i.[Date] AS date) >= @FromDate"
                    cmd.Parameters.AddWithValue("@FromDate", fromDate.Value.Date)
                End If
                If toDate.HasValue Then
                    sql &= " AND CAST(i.[Date] AS date) <= @ToDate"
                    cmd.Parameters.AddWithValue("@ToDate", toDate.Value.Date)
                End If

                If Not String.IsNullOrWhiteSpace(searchText) Then
                    ' lastFollow can be referenced here because the OUTER APPLY sits in the FROM
                    ' clause.
                    sql &= " AND (CAST(i.SerialId AS nvarchar(20)) LIKE @Search OR ISNULL(i.CustomerName, '') LIKE @Search OR ISNULL(a.Name, '') LIKE @Search OR ISNULL(i.MobileNo, '') LIKE @Search OR ISNULL(lastFollow.Feedback, '') LIKE @Search)"
                    ' The trimmed term is wrapped in % for a contains match, so "  12 " becomes
                    ' "%12%" and matches serial 312 or a mobile number containing 12.
                    cmd.Parameters.AddWithValue("@Search", "%" & searchText.Trim() & "%")
                End If

                sql &= " ORDER BY i.EntryTime DESC"
                cmd.CommandText = sql

                cn.Open()
                Using dr As SqlDataReader = cmd.ExecuteReader()
                    While dr.Read()
                        ' An invoice without follow-ups yields DBNull in both follow-up dates,
                        ' mapped to Nothing here; text columns arrive as '' through ISNULL.
                        result.Add(New CustomerFollowUpInvoiceRecord() With {
                            .InvoiceId = Convert.ToInt32(dr("InvoiceId")),
                            .SerialId = Convert.ToInt32(dr("SerialId")),
                            .InvoiceDate = Convert.ToDateTime(dr("Date")),
                            .CustomerName = Convert.ToString(dr("CustomerName")),
                            .MobileNo = Convert.ToString(dr("MobileNo")),
                            .TotalAmount = Convert.ToDecimal(dr("TotalAmount")),
                            .LoginId = Convert.ToInt32(dr("LoginId")),
                            .LoginName = Convert.ToString(dr("LoginName")),
                            .LastFollowUpDate = If(dr("LastFollowUpDate") Is DBNull.Value, CType(Nothing, Date?), Convert.ToDateTime(dr("LastFollowUpDate"))),
                            .LastFeedback = Convert.ToString(dr("LastFeedback")),
                            .NextFollowUpDate = If(dr("NextFollowUpDate") Is DBNull.Value, CType(Nothing, Date?), Convert.ToDateTime(dr("NextFollowUpDate"))),
                            .FollowUpStatus = Convert.ToString(dr("FollowUpStatus"))
                        })
                    End While
                End Using
            End Using
        End Using

        Return result
    End Function

    ''' <summary>
    ''' Applies the same enterprise, branch, type and non-admin ownership rules as the listing but
    ''' without the AccountId check or follow-up columns. Returns Nothing when no row matches,
    ''' including a non-admin asking for another user's invoice.
    ''' </summary>
    Public Function GetInvoiceInfo(ByVal currentUser As UserIdentity, ByVal invoiceId As Integer, ByVal isAdmin As Boolean) As CustomerFollowUpInvoiceRecord
        Dim sql As String = "SELECT TOP 1 i.Id AS InvoiceId, i.SerialId, i.[Date], ISNULL(i.CustomerName, ISNULL(a.Name, 'Walk-in Customer')) AS CustomerName, ISNULL(i.MobileNo, ISNULL(a.MobileNo, '')) AS MobileNo, ISNULL(i.Total, 0) AS TotalAmount, i.LoginId, ISNULL(l.LoginName, '') AS LoginName FROM Invoice01 i LEFT JOIN Accounts a ON a.EnterpriseId=i.EnterpriseId AND a.BranchId=i.BranchId AND a.Id=i.AccountId LEFT JOIN Logins l ON l.EnterpriseId=i.EnterpriseId AND l.LoginId=i.LoginId WHERE i.EnterpriseId=@EnterpriseId AND i.BranchId=@BranchId AND i.Id=@InvoiceId AND i.InvoiceType=4 AND ISNULL(i.Deleted,0)=0"
        If Not isAdmin Then
            sql &= " AND i.LoginId=@LoginId"
        End If

        Using cn As SqlConnection = DatabaseFactory.CreateConnection()
            Using cmd As New SqlCommand(sql, cn)
                cmd.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                cmd.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                cmd.Parameters.AddWithValue("@InvoiceId", invoiceId)
                If Not isAdmin Then
                    cmd.Parameters.AddWithValue("@LoginId", currentUser.UserId)
                End If

                cn.Open()
                Using dr As SqlDataReader = cmd.ExecuteReader()
                    If Not dr.Read() Then Return Nothing
                    Return New CustomerFollowUpInvoiceRecord() With {
                        .InvoiceId = Convert.ToInt32(dr("InvoiceId")),
                        .SerialId = Convert.ToInt32(dr("SerialId")),
                        .InvoiceDate = Convert.ToDateTime(dr("Date")),
                        .CustomerName = Convert.ToString(dr("CustomerName")),
                        .MobileNo = Convert.ToString(dr("MobileNo")),
                        .TotalAmount = Convert.ToDecimal(dr("TotalAmount")),
                        .LoginId = Convert.ToInt32(dr("LoginId")),
                        .LoginName = Convert.ToString(dr("LoginName"))
                    }
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Uses the same FollowUpDate-then-Id descending order as the OUTER APPLY in
    ''' GetInvoiceFollowUps, so the first element is the one shown there as the latest. Rows are
    ''' filtered by enterprise, branch and invoice only.
    ''' </summary>
    Public Function GetFollowUps(ByVal currentUser As UserIdentity, ByVal invoiceId As Integer) As List(Of CustomerFollowUpRecord)
        Dim result As New List(Of CustomerFollowUpRecord)()

        Using cn As SqlConnection = DatabaseFactory.CreateConnection()
            Using cmd As New SqlCommand("SELECT f.Id, f.InvoiceId, f.FollowUpDate, ISNULL(f.Feedback, '') AS Feedback, f.NextFollowUpDate, ISNULL(f.Status, '') AS Status, f.LoginId, ISNULL(l.LoginName, '') AS LoginName, f.EntryTime FROM CustomerFollowUps f LEFT JOIN Logins l ON l.EnterpriseId=f.EnterpriseId AND l.LoginId=f.LoginId WHERE f.EnterpriseId=@EnterpriseId AND f.BranchId=@BranchId AND f.InvoiceId=@InvoiceId AND ISNULL(f.Deleted,0)=0 ORDER BY f.FollowUpDate DESC, f.Id DESC", cn)
                cmd.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                cmd.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                cmd.Parameters.AddWithValue("@InvoiceId", invoiceId)

                cn.Open()
                Using dr As SqlDataReader = cmd.ExecuteReader()
                    While dr.Read()
                        result.Add(New CustomerFollowUpRecord() With {
                            .FollowUpId = Convert.ToInt32(dr("Id")),
                            .InvoiceId = Convert.ToInt32(dr("InvoiceId")),
                            .FollowUpDate = Convert.ToDateTime(dr("FollowUpDate")),
                            .Feedback = Convert.ToString(dr("Feedback")),
                            .NextFollowUpDate = If(dr("NextFollowUpDate") Is DBNull.Value, CType(Nothing, Date?), Convert.ToDateTime(dr("NextFollowUpDate"))),
                            .Status = Convert.ToString(dr("Status")),
                            .LoginId = Convert.ToInt32(dr("LoginId")),
                            .LoginName = Convert.ToString(dr("LoginName")),
                            .EntryTime = If(dr("EntryTime") Is DBNull.Value, CType(Nothing, Date?), Convert.ToDateTime(dr("EntryTime")))
                        })
                    End While
                End Using
            End Using
        End Using

        Return result
    End Function

    ''' <summary>
    ''' Id is MAX(Id)+1 across the whole enterprise and branch, not per invoice: with a current
    ''' maximum of 41 the new row gets 42, and with no rows ISNULL makes it 1.
    ''' </summary>
    Public Sub SaveFollowUp(ByVal currentUser As UserIdentity, ByVal invoiceId As Integer, ByVal followUpDate As DateTime, ByVal feedback As String, ByVal nextFollowUpDate As DateTime?, ByVal status As String)
        Using cn As SqlConnection = DatabaseFactory.CreateConnection()
            ' UPDLOCK with HOLDLOCK makes the MAX read take update range locks held until the
            ' statement's transaction ends, so another insert of this shape for the same
            ' enterprise and branch blocks on them until then.
            Using cmd As New SqlCommand("INSERT INTO CustomerFollowUps (EnterpriseId, BranchId, Id, InvoiceId, FollowUpDate, Feedback, NextFollowUpDate, Status, LoginId, EntryTime, ModifiedBy, ModifiedTime, Deleted) SELECT @EnterpriseId,@BranchId,ISNULL(MAX(Id),0)+1,@InvoiceId,@FollowUpDate,@Feedback,@NextFollowUpDate,@Status,@LoginId,@EntryTime,@ModifiedBy,@ModifiedTime,0 FROM CustomerFollowUps WITH (UPDLOCK, HOLDLOCK) WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId", cn)
                cmd.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                cmd.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                cmd.Parameters.AddWithValue("@InvoiceId", invoiceId)
                cmd.Parameters.AddWithValue("@FollowUpDate", followUpDate.Date)
                ' Blank or whitespace feedback and status are stored as NULL, which the reads turn
                ' back into '' through ISNULL.
                cmd.Parameters.AddWithValue("@Feedback", If(String.IsNullOrWhiteSpace(feedback), CObj(DBNull.Value), feedback.Trim()))
                cmd.Parameters.AddWithValue("@NextFollowUpDate", If(nextFollowUpDate.HasValue, CObj(nextFollowUpDate.Value.Date), DBNull.Value))
                cmd.Parameters.AddWithValue("@Status", If(String.IsNullOrWhiteSpace(status), CObj(DBNull.Value), status.Trim()))
                cmd.Parameters.AddWithValue("@LoginId", currentUser.UserId)
                ' EntryTime and ModifiedTime come from separate calls to the application's local
                ' clock, so they can differ slightly.
                cmd.Parameters.AddWithValue("@EntryTime", DateTime.Now)
                cmd.Parameters.AddWithValue("@ModifiedBy", currentUser.UserId)
                cmd.Parameters.AddWithValue("@ModifiedTime", DateTime.Now)

                cn.Open()
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub
End Class
