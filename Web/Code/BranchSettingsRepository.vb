' Reads and writes per-branch settings that are split across two tables: branch identity lives in
' AppBranches, and tax, invoice and limit settings live in Vitals. The reads left-join the two
' tables, so a branch with no live Vitals row still comes back, with ISNULL supplying the zero or
' empty defaults that MapBranch converts. SaveBranch upserts both rows inside one transaction and
' chooses insert or update for each table separately. BindVitalParameters feeds one parameter set
' to either Vitals statement. GetNextBranchId and BranchNameExists are standalone checks run on
' their own connections, outside the save transaction.
Imports System.Data.SqlClient

Public Class BranchSettingsRepository
    ''' <summary>
    ''' Returns every non-deleted branch of the enterprise, or an empty list when there are none.
    ''' Settings come from the branch's Vitals row, or default to 0 and empty strings.
    ''' </summary>
    Public Function GetBranches(enterpriseId As Integer) As List(Of BranchSettingsRecord)
        Dim items As New List(Of BranchSettingsRecord)()

        Using connection = DatabaseFactory.CreateConnection()
            ' The Vitals Deleted filter sits in the join condition rather than in WHERE, so a
            ' soft-deleted Vitals row only blanks the settings instead of dropping the branch.
            ' Sorting by BranchId after BranchName keeps the order stable when two branches share
            ' a name.
            Using command As New SqlCommand("SELECT b.EnterpriseId, b.BranchId, b.BranchName, ISNULL(v.GSTPercentage, 0) AS GSTPercentage, ISNULL(v.IncludeGstOnSalesReturnAmount, 0) AS IncludeGstOnSalesReturnAmount, ISNULL(v.ShowBatchOnSalesInvoice, 0) AS ShowBatchOnSalesInvoice, ISNULL(v.ShowExpiryOnSalesInvoice, 0) AS ShowExpiryOnSalesInvoice, ISNULL(v.RestrictSalesToAvailableQty, 0) AS RestrictSalesToAvailableQty, ISNULL(v.ContactNumber, '') AS ContactNumber, ISNULL(v.EmailAddress, '') AS EmailAddress, ISNULL(v.Address, '') AS Address, ISNULL(v.LogoUrl, '') AS LogoUrl, ISNULL(v.SalesInvoiceTerms1, '') AS SalesInvoiceTerms1, ISNULL(v.SalesInvoiceTerms2, '') AS SalesInvoiceTerms2, ISNULL(v.SalesReturnDaysLimit, 0) AS SalesReturnDaysLimit, ISNULL(v.InvoiceDeleteDaysLimit, 0) AS InvoiceDeleteDaysLimit, ISNULL(v.BackEntryDaysLimit, 0) AS BackEntryDaysLimit " _
                                        & "FROM AppBranches b " _
                                        & "LEFT JOIN Vitals v ON v.EnterpriseId = b.EnterpriseId AND v.BranchId = b.BranchId AND ISNULL(v.Deleted, 0) = 0 " _
                                        & "WHERE b.EnterpriseId = @EnterpriseId AND ISNULL(b.Deleted, 0) = 0 ORDER BY b.BranchName, b.BranchId", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                connection.Open()

                Using reader = command.ExecuteReader()
                    While reader.Read()
                        items.Add(MapBranch(reader))
                    End While
                End Using
            End Using
        End Using

        Return items
    End Function

    ''' <summary>
    ''' Returns Nothing when the branch does not exist, belongs to another enterprise, or is
    ''' soft-deleted.
    ''' </summary>
    Public Function GetBranch(enterpriseId As Integer, branchId As Integer) As BranchSettingsRecord
        Using connection = DatabaseFactory.CreateConnection()
            ' TOP 1 caps the result at one row if more than one live Vitals row joins to the
            ' branch. With no ORDER BY, which of those rows is returned is not fixed.
            Using command As New SqlCommand("SELECT TOP 1 b.EnterpriseId, b.BranchId, b.BranchName, ISNULL(v.GSTPercentage, 0) AS GSTPercentage, ISNULL(v.IncludeGstOnSalesReturnAmount, 0) AS IncludeGstOnSalesReturnAmount, ISNULL(v.ShowBatchOnSalesInvoice, 0) AS ShowBatchOnSalesInvoice, ISNULL(v.ShowExpiryOnSalesInvoice, 0) AS ShowExpiryOnSalesInvoice, ISNULL(v.RestrictSalesToAvailableQty, 0) AS RestrictSalesToAvailableQty, ISNULL(v.ContactNumber, '') AS ContactNumber, ISNULL(v.EmailAddress, '') AS EmailAddress, ISNULL(v.Address, '') AS Address, ISNULL(v.LogoUrl, '') AS LogoUrl, ISNULL(v.SalesInvoiceTerms1, '') AS SalesInvoiceTerms1, ISNULL(v.SalesInvoiceTerms2, '') AS SalesInvoiceTerms2, ISNULL(v.SalesReturnDaysLimit, 0) AS SalesReturnDaysLimit, ISNULL(v.InvoiceDeleteDaysLimit, 0) AS InvoiceDeleteDaysLimit, ISNULL(v.BackEntryDaysLimit, 0) AS BackEntryDaysLimit " _
                                        & "FROM AppBranches b " _
                                        & "LEFT JOIN Vitals v ON v.EnterpriseId = b.EnterpriseId AND v.BranchId = b.BranchId AND ISNULL(v.Deleted, 0) = 0 " _
                                        & "WHERE b.EnterpriseId = @EnterpriseId AND b.BranchId = @BranchId AND ISNULL(b.Deleted, 0) = 0", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@BranchId", branchId)
                connection.Open()

                Using reader = command.ExecuteReader()
                    If Not reader.Read() Then
                        Return Nothing
                    End If

                    Return MapBranch(reader)
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Computes a branch id one higher than any id the enterprise has used in AppBranches, Vitals
    ''' or Logins.
    ''' </summary>
    Public Function GetNextBranchId(enterpriseId As Integer) As Integer
        Using connection = DatabaseFactory.CreateConnection()
            ' No Deleted filter is applied, so ids of soft-deleted rows also count and are not
            ' handed out again. Example: with AppBranches max 3, Vitals max 5 and Logins max 2,
            ' UNION merges the lists, MAX gives 5 and the result is 6. With no rows at all, MAX is
            ' NULL, ISNULL makes it 0 and the result is 1.
            Using command As New SqlCommand("SELECT ISNULL(MAX(BranchId), 0) + 1 FROM (SELECT BranchId FROM AppBranches WHERE EnterpriseId = @EnterpriseId UNION SELECT BranchId FROM Vitals WHERE EnterpriseId = @EnterpriseId UNION SELECT BranchId FROM Logins WHERE EnterpriseId = @EnterpriseId) x", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                connection.Open()
                Return Convert.ToInt32(command.ExecuteScalar())
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Reports whether another live branch in the enterprise already uses this name. The given
    ''' branchId is excluded, so a branch being re-saved does not collide with itself, and a new
    ''' branch can pass an id that no row has yet.
    ''' </summary>
    Public Function BranchNameExists(enterpriseId As Integer, branchName As String, branchId As Integer) As Boolean
        Using connection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT TOP 1 1 FROM AppBranches WHERE EnterpriseId = @EnterpriseId AND BranchName = @BranchName AND BranchId <> @BranchId AND ISNULL(Deleted, 0) = 0", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                ' The name is trimmed the same way InsertBranch and UpdateBranch store it, so "
                ' Main " matches a stored "Main". A Nothing name throws here.
                command.Parameters.AddWithValue("@BranchName", branchName.Trim())
                command.Parameters.AddWithValue("@BranchId", branchId)
                connection.Open()

                ' ExecuteScalar returns Nothing when no row matches and the constant 1 when one
                ' does.
                Return command.ExecuteScalar() IsNot Nothing
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Creates or updates the branch and its Vitals row together. The caller supplies the BranchId,
    ''' for example from GetNextBranchId.
    ''' </summary>
    Public Sub SaveBranch(currentUser As UserIdentity, record As BranchSettingsRecord)
        Using connection = DatabaseFactory.CreateConnection()
            connection.Open()
            ' All four helper calls share this connection and transaction, so the existence checks
            ' and the writes see the same state. If any step throws, disposing the uncommitted
            ' transaction rolls back both tables.
            Using transaction = connection.BeginTransaction()
                ' BranchExists ignores Deleted, so a soft-deleted branch with the same id is
                ' updated rather than inserted a second time. UpdateBranch then sets Deleted to 0,
                ' which restores the branch.
                If BranchExists(connection, transaction, record.EnterpriseId, record.BranchId) Then
                    UpdateBranch(connection, transaction, currentUser, record)
                Else
                    InsertBranch(connection, transaction, currentUser, record)
                End If

                ' Vitals is checked independently of the branch, so an existing branch can still
                ' receive its first Vitals row. A soft-deleted Vitals row is restored the same way
                ' as a soft-deleted branch.
                If VitalExists(connection, transaction, record.EnterpriseId, record.BranchId) Then
                    UpdateVital(connection, transaction, record)
                Else
                    InsertVital(connection, transaction, record)
                End If

                transaction.Commit()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Matches deleted and live rows alike. The transaction must be passed because the connection
    ''' already has an open local transaction.
    ''' </summary>
    Private Function BranchExists(connection As SqlConnection, transaction As SqlTransaction, enterpriseId As Integer, branchId As Integer) As Boolean
        Using command As New SqlCommand("SELECT TOP 1 1 FROM AppBranches WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId", connection, transaction)
            command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
            command.Parameters.AddWithValue("@BranchId", branchId)
            Return command.ExecuteScalar() IsNot Nothing
        End Using
    End Function

    ''' <summary>
    ''' Like BranchExists, this counts soft-deleted Vitals rows, which lets SaveBranch update and
    ''' restore them instead of inserting duplicates.
    ''' </summary>
    Private Function VitalExists(connection As SqlConnection, transaction As SqlTransaction, enterpriseId As Integer, branchId As Integer) As Boolean
        Using command As New SqlCommand("SELECT TOP 1 1 FROM Vitals WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId", connection, transaction)
            command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
            command.Parameters.AddWithValue("@BranchId", branchId)
            Return command.ExecuteScalar() IsNot Nothing
        End Using
    End Function

    ''' <summary>
    ''' The current user is recorded both as creator (LoginId) and as last modifier. DateTime.Now is
    ''' read twice, so EntryTime and ModifiedTime can differ by a few ticks.
    ''' </summary>
    Private Sub InsertBranch(connection As SqlConnection, transaction As SqlTransaction, currentUser As UserIdentity, record As BranchSettingsRecord)
        Using command As New SqlCommand("INSERT INTO AppBranches (EnterpriseId, BranchId, BranchName, Deleted, LoginId, EntryTime, ModifiedBy, ModifiedTime) VALUES (@EnterpriseId, @BranchId, @BranchName, 0, @LoginId, @EntryTime, @ModifiedBy, @ModifiedTime)", connection, transaction)
            command.Parameters.AddWithValue("@EnterpriseId", record.EnterpriseId)
            command.Parameters.AddWithValue("@BranchId", record.BranchId)
            command.Parameters.AddWithValue("@BranchName", record.BranchName.Trim())
            command.Parameters.AddWithValue("@LoginId", currentUser.UserId)
            command.Parameters.AddWithValue("@EntryTime", DateTime.Now)
            command.Parameters.AddWithValue("@ModifiedBy", currentUser.UserId)
            command.Parameters.AddWithValue("@ModifiedTime", DateTime.Now)
            command.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Leaves LoginId and EntryTime untouched, so the creator and creation time survive edits.
    ''' Deleted is cleared to restore a soft-deleted branch.
    ''' </summary>
    Private Sub UpdateBranch(connection As SqlConnection, transaction As SqlTransaction, currentUser As UserIdentity, record As BranchSettingsRecord)
        Using command As New SqlCommand("UPDATE AppBranches SET BranchName = @BranchName, Deleted = 0, ModifiedBy = @ModifiedBy, ModifiedTime = @ModifiedTime WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId", connection, transaction)
            command.Parameters.AddWithValue("@EnterpriseId", record.EnterpriseId)
            command.Parameters.AddWithValue("@BranchId", record.BranchId)
            command.Parameters.AddWithValue("@BranchName", record.BranchName.Trim())
            command.Parameters.AddWithValue("@ModifiedBy", currentUser.UserId)
            command.Parameters.AddWithValue("@ModifiedTime", DateTime.Now)
            command.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Besides the bound settings, a new Vitals row gets fixed values: CustomerProfileCase 0,
    ''' UpdateSalePricesOnNewPurchaseInvoice 0, OurSalePriceTitle NULL and Deleted 0.
    ''' </summary>
    Private Sub InsertVital(connection As SqlConnection, transaction As SqlTransaction, record As BranchSettingsRecord)
        Using command As New SqlCommand("INSERT INTO Vitals (EnterpriseId, BranchId, GSTPercentage, CustomerProfileCase, SalesInvoiceTerms1, SalesInvoiceTerms2, UpdateSalePricesOnNewPurchaseInvoice, OurSalePriceTitle, Deleted, LogoUrl, ContactNumber, EmailAddress, Address, SalesReturnDaysLimit, InvoiceDeleteDaysLimit, BackEntryDaysLimit, IncludeGstOnSalesReturnAmount, ShowBatchOnSalesInvoice, ShowExpiryOnSalesInvoice, RestrictSalesToAvailableQty) VALUES (@EnterpriseId, @BranchId, @GSTPercentage, 0, @SalesInvoiceTerms1, @SalesInvoiceTerms2, 0, NULL, 0, @LogoUrl, @ContactNumber, @EmailAddress, @Address, @SalesReturnDaysLimit, @InvoiceDeleteDaysLimit, @BackEntryDaysLimit, @IncludeGstOnSalesReturnAmount, @ShowBatchOnSalesInvoice, @ShowExpiryOnSalesInvoice, @RestrictSalesToAvailableQty)", connection, transaction)
            BindVitalParameters(command, record)
            command.ExecuteNonQuery()
        End Using
    End Sub

    Private Sub UpdateVital(connection As SqlConnection, transaction As SqlTransaction, record As BranchSettingsRecord)
        ' Apart from Deleted, the columns that InsertVital fills with fixed values are not in this
        ' SET list, so an update keeps their existing values.
        Using command As New SqlCommand("UPDATE Vitals SET GSTPercentage = @GSTPercentage, SalesInvoiceTerms1 = @SalesInvoiceTerms1, SalesInvoiceTerms2 = @SalesInvoiceTerms2, Deleted = 0, LogoUrl = @LogoUrl, ContactNumber = @ContactNumber, EmailAddress = @EmailAddress, Address = @Address, SalesReturnDaysLimit = @SalesReturnDaysLimit, InvoiceDeleteDaysLimit = @InvoiceDeleteDaysLimit, BackEntryDaysLimit = @BackEntryDaysLimit, IncludeGstOnSalesReturnAmount = @IncludeGstOnSalesReturnAmount, ShowBatchOnSalesInvoice = @ShowBatchOnSalesInvoice, ShowExpiryOnSalesInvoice = @ShowExpiryOnSalesInvoice, RestrictSalesToAvailableQty = @RestrictSalesToAvailableQty WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId", connection, transaction)
            BindVitalParameters(command, record)
            command.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Binds the same 17 parameters for InsertVital and UpdateVital, and both statements reference
    ''' every one of them. A new setting column has to be added here and to both SQL statements.
    ''' </summary>
    Private Sub BindVitalParameters(command As SqlCommand, record As BranchSettingsRecord)
        command.Parameters.AddWithValue("@EnterpriseId", record.EnterpriseId)
        command.Parameters.AddWithValue("@BranchId", record.BranchId)
        command.Parameters.AddWithValue("@GSTPercentage", record.GSTPercentage)
        ' Blank or whitespace-only text is stored as NULL, and other text is trimmed. Because the
        ' reads wrap these columns in ISNULL(..., ''), a saved "   " comes back as an empty
        ' string. The DirectCast to Object gives both branches of If a common type.
        command.Parameters.AddWithValue("@SalesInvoiceTerms1", If(String.IsNullOrWhiteSpace(record.SalesInvoiceTerms1), DirectCast(DBNull.Value, Object), record.SalesInvoiceTerms1.Trim()))
        command.Parameters.AddWithValue("@SalesInvoiceTerms2", If(String.IsNullOrWhiteSpace(record.SalesInvoiceTerms2), DirectCast(DBNull.Value, Object), record.SalesInvoiceTerms2.Trim()))
        command.Parameters.AddWithValue("@LogoUrl", If(String.IsNullOrWhiteSpace(record.LogoUrl), DirectCast(DBNull.Value, Object), record.LogoUrl.Trim()))
        command.Parameters.AddWithValue("@ContactNumber", If(String.IsNullOrWhiteSpace(record.ContactNumber), DirectCast(DBNull.Value, Object), record.ContactNumber.Trim()))
        command.Parameters.AddWithValue("@EmailAddress", If(String.IsNullOrWhiteSpace(record.EmailAddress), DirectCast(DBNull.Value, Object), record.EmailAddress.Trim()))
        command.Parameters.AddWithValue("@Address", If(String.IsNullOrWhiteSpace(record.Address), DirectCast(DBNull.Value, Object), record.Address.Trim()))
        ' Day limits are clamped at zero: -5 is stored as 0, and 30 stays 30.
        command.Parameters.AddWithValue("@SalesReturnDaysLimit", Math.Max(record.SalesReturnDaysLimit, 0))
        command.Parameters.AddWithValue("@InvoiceDeleteDaysLimit", Math.Max(record.InvoiceDeleteDaysLimit, 0))
        command.Parameters.AddWithValue("@BackEntryDaysLimit", Math.Max(record.BackEntryDaysLimit, 0))
        command.Parameters.AddWithValue("@IncludeGstOnSalesReturnAmount", record.IncludeGstOnSalesReturnAmount)
        command.Parameters.AddWithValue("@ShowBatchOnSalesInvoice", record.ShowBatchOnSalesInvoice)
        command.Parameters.AddWithValue("@ShowExpiryOnSalesInvoice", record.ShowExpiryOnSalesInvoice)
        command.Parameters.AddWithValue("@RestrictSalesToAvailableQty", record.RestrictSalesToAvailableQty)
    End Sub

    ''' <summary>
    ''' Expects every column selected by GetBranches and GetBranch. The ISNULL defaults in those
    ''' queries keep DBNull away from Convert.ToInt32, ToDecimal and ToBoolean, which cannot convert
    ''' it.
    ''' </summary>
    Private Function MapBranch(reader As SqlDataReader) As BranchSettingsRecord
        Return New BranchSettingsRecord() With {
            .EnterpriseId = Convert.ToInt32(reader("EnterpriseId")),
            .BranchId = Convert.ToInt32(reader("BranchId")),
            .BranchName = Convert.ToString(reader("BranchName")),
            .GSTPercentage = Convert.ToDecimal(reader("GSTPercentage")),
            .IncludeGstOnSalesReturnAmount = Convert.ToBoolean(reader("IncludeGstOnSalesReturnAmount")),
            .LogoUrl = Convert.ToString(reader("LogoUrl")),
            .ContactNumber = Convert.ToString(reader("ContactNumber")),
            .EmailAddress = Convert.ToString(reader("EmailAddress")),
            .Address = Convert.ToString(reader("Address")),
            .SalesInvoiceTerms1 = Convert.ToString(reader("SalesInvoiceTerms1")),
            .SalesInvoiceTerms2 = Convert.ToString(reader("SalesInvoiceTerms2")),
            .SalesReturnDaysLimit = Convert.ToInt32(reader("SalesReturnDaysLimit")),
            .InvoiceDeleteDaysLimit = Convert.ToInt32(reader("InvoiceDeleteDaysLimit")),
            .BackEntryDaysLimit = Convert.ToInt32(reader("BackEntryDaysLimit")),
            .ShowBatchOnSalesInvoice = Convert.ToBoolean(reader("ShowBatchOnSalesInvoice")),
            .ShowExpiryOnSalesInvoice = Convert.ToBoolean(reader("ShowExpiryOnSalesInvoice")),
            .RestrictSalesToAvailableQty = Convert.ToBoolean(reader("RestrictSalesToAvailableQty"))
        }
    End Function
End Class
