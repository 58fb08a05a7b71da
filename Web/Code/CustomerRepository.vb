' Reads and writes customer rows of the Accounts table and maps each row to a CustomerRecord,
' scoping every query by enterprise and most by branch as well. Each public read or check opens
' its own short-lived connection from DatabaseFactory. Save reads the stored closing balance
' first, then decides between insert and update inside one transaction. Balances are stored as one
' signed amount with credit negative, and on read they are split back into a positive amount plus
' a Dr or Cr side. Delete only sets a flag: the customer lookups and duplicate checks skip flagged
' rows, but id generation and the existence check in Save still see them.
Imports System.Data.SqlClient

Public Class CustomerRepository
    ''' <summary>
    ''' Category marks an Accounts row as a customer, and AssociatedCategory then separates the two
    ''' kinds below. CustomerCategory and CashCustomerCategory share the value 1, but they filter
    ''' different columns.
    ''' </summary>
    Private Const CustomerCategory As Integer = 1
    Private Const CashCustomerCategory As Integer = 1
    Private Const RegularCustomerCategory As Integer = 2

    ''' <summary>
    ''' Lists both cash and regular customers of one branch, sorted by name, including inactive
    ''' ones, so callers that need only active customers must filter on IsInactive themselves.
    ''' </summary>
    Public Function GetCustomers(enterpriseId As Integer, branchId As Integer) As List(Of CustomerRecord)
        Dim items As New List(Of CustomerRecord)()
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            ' The Deleted=0 test sits in the join condition rather than the WHERE clause, so a
            ' customer whose category was deleted is still listed, with CategoryName '' and the
            ' stored MasterCategoryId.
            Using command As New SqlCommand(
                "SELECT a.Id, a.Name, a.UrduName, a.CNICNo, a.PhoneNo, a.MobileNo, a.EmailAddress, a.Address, a.AccountOB, a.Inactive, ISNULL(a.MasterCategoryId,0) AS MasterCategoryId, ISNULL(c.CategoryName,'') AS CategoryName " &
                "FROM Accounts a LEFT JOIN AccountMasterCategories c ON c.EnterpriseId=a.EnterpriseId AND c.BranchId=a.BranchId AND c.Id=a.MasterCategoryId AND c.Deleted=0 " &
                "WHERE a.EnterpriseId = @EnterpriseId AND a.BranchId = @BranchId AND a.Category = @Category " &
                "AND a.AssociatedCategory IN (@CashCustomerCategory, @RegularCustomerCategory) AND a.Deleted = 0 ORDER BY a.Name", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@BranchId", branchId)
                command.Parameters.AddWithValue("@Category", CustomerCategory)
                command.Parameters.AddWithValue("@CashCustomerCategory", CashCustomerCategory)
                command.Parameters.AddWithValue("@RegularCustomerCategory", RegularCustomerCategory)
                connection.Open()
                Using reader As SqlDataReader = command.ExecuteReader()
                    Do While reader.Read()
                        ' The record takes EnterpriseId and BranchId from the arguments rather
                        ' than from the row, and these are the same values the WHERE clause
                        ' matched on.
                        items.Add(MapCustomerSummary(reader, enterpriseId, branchId))
                    Loop
                End Using
            End Using
        End Using
        Return items
    End Function

    ''' <summary>
    ''' Unlike GetCustomers, this filters only on Category and not on AssociatedCategory, so it
    ''' finds any non-deleted customer row by id, and it returns Nothing when none matches.
    ''' </summary>
    Public Function GetCustomer(enterpriseId As Integer, branchId As Integer, accountId As Integer) As CustomerRecord
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(
                "SELECT TOP 1 a.Id, a.Name, a.UrduName, a.CNICNo, a.PhoneNo, a.MobileNo, a.EmailAddress, a.Address, a.AccountOB, a.Inactive, ISNULL(a.MasterCategoryId,0) AS MasterCategoryId, ISNULL(c.CategoryName,'') AS CategoryName " &
                "FROM Accounts a LEFT JOIN AccountMasterCategories c ON c.EnterpriseId=a.EnterpriseId AND c.BranchId=a.BranchId AND c.Id=a.MasterCategoryId AND c.Deleted=0 " &
                "WHERE a.EnterpriseId = @EnterpriseId AND a.BranchId = @BranchId AND a.Id = @AccountId AND a.Category = @Category AND a.Deleted = 0", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@BranchId", branchId)
                command.Parameters.AddWithValue("@AccountId", accountId)
                command.Parameters.AddWithValue("@Category", CustomerCategory)
                connection.Open()
                Using reader As SqlDataReader = command.ExecuteReader()
                    ' Returning from inside the Using blocks still disposes the reader, the
                    ' command and the connection.
                    If Not reader.Read() Then
                        Return Nothing
                    End If
                    Return MapCustomerSummary(reader, enterpriseId, branchId)
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Checks name uniqueness across the whole enterprise and every Category, not one branch.
    ''' Excluding accountId lets an edit keep its own name. A new record passes 0, and since
    ''' GetNextAccountId never hands out 0, no real row is excluded.
    ''' </summary>
    Public Function NameExists(enterpriseId As Integer, name As String, accountId As Integer) As Boolean
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(
                "SELECT TOP 1 1 FROM Accounts WHERE EnterpriseId = @EnterpriseId AND Name = @Name AND Id <> @AccountId AND Deleted = 0", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@Name", name)
                command.Parameters.AddWithValue("@AccountId", accountId)
                connection.Open()
                ' TOP 1 1 returns one row holding the constant 1 when any match exists, and
                ' ExecuteScalar returns Nothing when there is no row.
                Return command.ExecuteScalar() IsNot Nothing
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Matches the mobile exactly as passed. ISNULL treats a stored null as an empty string. The
    ''' query has no ORDER BY, so if several customers share the number, which one TOP 1 returns is
    ''' not fixed.
    ''' </summary>
    Public Function GetCustomerByMobile(enterpriseId As Integer, branchId As Integer, mobileNo As String) As CustomerRecord
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(
                "SELECT TOP 1 a.Id, a.Name, a.UrduName, a.CNICNo, a.PhoneNo, a.MobileNo, a.EmailAddress, a.Address, a.AccountOB, a.Inactive, ISNULL(a.MasterCategoryId,0) AS MasterCategoryId, ISNULL(c.CategoryName,'') AS CategoryName " &
                "FROM Accounts a LEFT JOIN AccountMasterCategories c ON c.EnterpriseId=a.EnterpriseId AND c.BranchId=a.BranchId AND c.Id=a.MasterCategoryId AND c.Deleted=0 " &
                "WHERE a.EnterpriseId = @EnterpriseId AND a.BranchId = @BranchId AND a.Category = @Category AND ISNULL(a.MobileNo,'') = @MobileNo AND a.Deleted = 0", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@BranchId", branchId)
                command.Parameters.AddWithValue("@Category", CustomerCategory)
                command.Parameters.AddWithValue("@MobileNo", mobileNo)
                connection.Open()
                Using reader As SqlDataReader = command.ExecuteReader()
                    If Not reader.Read() Then
                        Return Nothing
                    End If
                    Return MapCustomerSummary(reader, enterpriseId, branchId)
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Unlike NameExists, this is scoped to one branch and to customer rows only. It excludes
    ''' accountId so an edit does not collide with itself.
    ''' </summary>
    Public Function MobileExists(enterpriseId As Integer, branchId As Integer, mobileNo As String, accountId As Integer) As Boolean
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(
                "SELECT TOP 1 1 FROM Accounts WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND Category=@Category AND ISNULL(MobileNo,'')=@MobileNo AND Id<>@AccountId AND Deleted=0", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@BranchId", branchId)
                command.Parameters.AddWithValue("@Category", CustomerCategory)
                command.Parameters.AddWithValue("@MobileNo", mobileNo)
                command.Parameters.AddWithValue("@AccountId", accountId)
                connection.Open()
                Return command.ExecuteScalar() IsNot Nothing
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Takes the highest id in the enterprise, across every branch and category and including
    ''' soft-deleted rows, and adds 1. For example, a maximum of 41 gives 42, and an enterprise with
    ''' no rows gets ISNULL(NULL,0)+1 = 1. Since deleted rows still count, ids are never reused.
    ''' </summary>
    Public Function GetNextAccountId(enterpriseId As Integer) As Integer
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(
                "SELECT ISNULL(MAX(Id), 0) + 1 FROM Accounts WHERE EnterpriseId = @EnterpriseId", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                connection.Open()
                Return Convert.ToInt32(command.ExecuteScalar())
            End Using
        End Using
    End Function

    ''' <summary>
    ''' A CustomerRecord whose AccountId is 0 is inserted and gets its new id written back into
    ''' customer.AccountId. A nonzero id updates the row with that id, or inserts it under that id
    ''' if no such row exists.
    ''' </summary>
    Public Sub Save(customer As CustomerRecord)
        Dim accountCb As Decimal
        Dim accountOb As Decimal
        ' This runs on its own connection before the transaction starts. For a new customer with
        ' id 0 it normally finds no row and returns Nothing.
        Dim existingClosingBalance As Decimal? = GetExistingAccountClosingBalance(customer.EnterpriseId, customer.AccountId)

        ' Turns the amount plus side into one signed value. For example, 200 with side "Cr"
        ' becomes -200.
        accountOb = NormalizeOpeningBalance(customer.OpeningBalance, customer.BalanceSide)
        ' An existing account keeps its stored closing balance, so an edit that changes the
        ' opening balance leaves the closing balance as it was. For example, stored OB 100 and CB
        ' 300, edited to 150 Dr, saves OB 150 and CB 300. A new account starts with CB equal to
        ' its OB.
        accountCb = If(existingClosingBalance.HasValue, existingClosingBalance.Value, accountOb)

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            connection.Open()
            Using transaction As SqlTransaction = connection.BeginTransaction()
                Try
                    ' A new customer, with AccountId 0, takes its id here under the lock that every
                    ' new account takes, so two saves at once never share an id.
                    If customer.AccountId = 0 Then
                        SequenceNumberHelper.LockSequence(connection, transaction, "Accounts:" & customer.EnterpriseId)
                        customer.AccountId = GetNextAccountId(customer.EnterpriseId)
                    End If
                    ' AccountExists ignores the Deleted flag. So saving the id of a soft-deleted
                    ' row updates and revives that row instead of inserting a second row with the
                    ' same key.
                    If AccountExists(connection, transaction, customer.EnterpriseId, customer.AccountId) Then
                        UpdateAccount(connection, transaction, customer, accountOb, accountCb)
                    Else
                        InsertAccount(connection, transaction, customer, accountOb, accountCb)
                    End If

                    ' Both the insert or update and the id assignment commit together, so a
                    ' failure leaves no partial row.
                    transaction.Commit()
                Catch
                    ' The bare Throw rethrows the original exception with its stack, after the
                    ' rollback undoes the transaction's work.
                    transaction.Rollback()
                    Throw
                End Try
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Reports only the first blocker found, checking invoices before vouchers, and sets reason to
    ''' Nothing when deletion is allowed. Delete does not call this itself.
    ''' </summary>
    Public Function CanDelete(enterpriseId As Integer, branchId As Integer, accountId As Integer, ByRef reason As String) As Boolean
        If HasRelatedInvoice(enterpriseId, branchId, accountId) Then
            reason = "Cannot delete this customer because related records exist in invoices."
            Return False
        End If

        ' A voucher counts whether the account sits on its debit or its credit side, within the
        ' same enterprise and branch.
        If HasRelatedVoucher(enterpriseId, branchId, accountId) Then
            reason = "Cannot delete this customer because related records exist in vouchers."
            Return False
        End If

        reason = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Soft delete: the row stays in place with Deleted = 1, so its id still counts in
    ''' GetNextAccountId. The match is on enterprise and id only, not on branch.
    ''' </summary>
    Public Sub Delete(enterpriseId As Integer, accountId As Integer)
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            connection.Open()
            Using command As New SqlCommand("UPDATE Accounts SET Deleted = 1 WHERE EnterpriseId = @EnterpriseId AND Id = @AccountId", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@AccountId", accountId)
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Runs on the caller's connection and transaction, because SqlClient requires a command on a
    ''' connection with an open transaction to carry that transaction.
    ''' </summary>
    Private Function AccountExists(connection As SqlConnection, transaction As SqlTransaction, enterpriseId As Integer, accountId As Integer) As Boolean
        Using command As New SqlCommand("SELECT TOP 1 1 FROM Accounts WHERE EnterpriseId = @EnterpriseId AND Id = @AccountId", connection, transaction)
            command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
            command.Parameters.AddWithValue("@AccountId", accountId)
            Return command.ExecuteScalar() IsNot Nothing
        End Using
    End Function

    ''' <summary>
    ''' Fills the columns the customer form does not carry with nulls or zeros, and always writes
    ''' the regular associated category and Deleted = 0.
    ''' </summary>
    Private Sub InsertAccount(connection As SqlConnection, transaction As SqlTransaction, customer As CustomerRecord, accountOb As Decimal, accountCb As Decimal)
        Using command As New SqlCommand(
            "INSERT INTO Accounts (EnterpriseId, BranchId, Category, Id, Name, UrduName, ContactPerson, CPContactNo, AssociatedCategory, SalesTaxRegNo, CNICNo, NTN, PhoneNo, MobileNo, EmailAddress, Address, MasterCategoryId, AccountOB, AccountCB, BasicSalary, FuelAllowance, MobileAllowance, Picture, PictureURL, Inactive, LoginId, EntryTime, Deleted) " &
            "VALUES (@EnterpriseId, @BranchId, @Category, @Id, @Name, @UrduName, @ContactPerson, @CPContactNo, @AssociatedCategory, @SalesTaxRegNo, @CNICNo, @NTN, @PhoneNo, @MobileNo, @EmailAddress, @Address, @MasterCategoryId, @AccountOB, @AccountCB, @BasicSalary, @FuelAllowance, @MobileAllowance, @Picture, @PictureURL, @Inactive, @LoginId, @EntryTime, @Deleted)", connection, transaction)
            command.Parameters.AddWithValue("@EnterpriseId", customer.EnterpriseId)
            command.Parameters.AddWithValue("@BranchId", customer.BranchId)
            command.Parameters.AddWithValue("@Category", CustomerCategory)
            command.Parameters.AddWithValue("@Id", customer.AccountId)
            command.Parameters.AddWithValue("@Name", customer.Name)
            command.Parameters.AddWithValue("@UrduName", NullIfEmpty(customer.UrduName))
            command.Parameters.AddWithValue("@ContactPerson", DBNull.Value)
            command.Parameters.AddWithValue("@CPContactNo", DBNull.Value)
            command.Parameters.AddWithValue("@AssociatedCategory", RegularCustomerCategory)
            command.Parameters.AddWithValue("@SalesTaxRegNo", DBNull.Value)
            command.Parameters.AddWithValue("@CNICNo", NullIfEmpty(customer.CnicNo))
            command.Parameters.AddWithValue("@NTN", DBNull.Value)
            command.Parameters.AddWithValue("@PhoneNo", NullIfEmpty(customer.PhoneNo))
            command.Parameters.AddWithValue("@MobileNo", NullIfEmpty(customer.MobileNo))
            command.Parameters.AddWithValue("@EmailAddress", NullIfEmpty(customer.EmailAddress))
            command.Parameters.AddWithValue("@Address", NullIfEmpty(customer.Address))
            ' A MasterCategoryId of 0 or less is stored as null. MapCustomerSummary reads it back
            ' as 0 through the ISNULL in the queries.
            command.Parameters.AddWithValue("@MasterCategoryId", If(customer.MasterCategoryId > 0, CType(customer.MasterCategoryId, Object), DBNull.Value))
            command.Parameters.AddWithValue("@AccountOB", accountOb)
            command.Parameters.AddWithValue("@AccountCB", accountCb)
            command.Parameters.AddWithValue("@BasicSalary", 0D)
            command.Parameters.AddWithValue("@FuelAllowance", 0D)
            command.Parameters.AddWithValue("@MobileAllowance", 0D)
            ' The type is set explicitly so the null is sent as binary. A parameter left to infer
            ' its type from DBNull would go out as a character type, which a varbinary column does
            ' not implicitly accept.
            command.Parameters.Add("@Picture", SqlDbType.VarBinary).Value = DBNull.Value
            command.Parameters.AddWithValue("@PictureURL", DBNull.Value)
            command.Parameters.AddWithValue("@Inactive", customer.IsInactive)
            command.Parameters.AddWithValue("@LoginId", customer.CreatedByLoginId)
            command.Parameters.AddWithValue("@EntryTime", customer.EntryTime)
            command.Parameters.AddWithValue("@Deleted", False)
            command.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Rewrites only the customer-facing columns. ContactPerson, NTN, salary fields and picture
    ''' keep whatever they held. LoginId and EntryTime take the record's current values, so they are
    ''' replaced on every save.
    ''' </summary>
    Private Sub UpdateAccount(connection As SqlConnection, transaction As SqlTransaction, customer As CustomerRecord, accountOb As Decimal, accountCb As Decimal)
        Using command As New SqlCommand(
            "UPDATE Accounts SET BranchId = @BranchId, Category = @Category, Name = @Name, UrduName = @UrduName, AssociatedCategory = @AssociatedCategory, CNICNo = @CNICNo, PhoneNo = @PhoneNo, MobileNo = @MobileNo, EmailAddress = @EmailAddress, Address = @Address, MasterCategoryId = @MasterCategoryId, AccountOB = @AccountOB, AccountCB = @AccountCB, Inactive = @Inactive, LoginId = @LoginId, EntryTime = @EntryTime, Deleted = @Deleted WHERE EnterpriseId = @EnterpriseId AND Id = @Id", connection, transaction)
            command.Parameters.AddWithValue("@EnterpriseId", customer.EnterpriseId)
            command.Parameters.AddWithValue("@Id", customer.AccountId)
            command.Parameters.AddWithValue("@BranchId", customer.BranchId)
            command.Parameters.AddWithValue("@Category", CustomerCategory)
            command.Parameters.AddWithValue("@Name", customer.Name)
            command.Parameters.AddWithValue("@UrduName", NullIfEmpty(customer.UrduName))
            ' Every save writes RegularCustomerCategory, so a row listed with the cash associated
            ' category becomes regular once it is saved here.
            command.Parameters.AddWithValue("@AssociatedCategory", RegularCustomerCategory)
            command.Parameters.AddWithValue("@CNICNo", NullIfEmpty(customer.CnicNo))
            command.Parameters.AddWithValue("@PhoneNo", NullIfEmpty(customer.PhoneNo))
            command.Parameters.AddWithValue("@MobileNo", NullIfEmpty(customer.MobileNo))
            command.Parameters.AddWithValue("@EmailAddress", NullIfEmpty(customer.EmailAddress))
            command.Parameters.AddWithValue("@Address", NullIfEmpty(customer.Address))
            command.Parameters.AddWithValue("@MasterCategoryId", If(customer.MasterCategoryId > 0, CType(customer.MasterCategoryId, Object), DBNull.Value))
            command.Parameters.AddWithValue("@AccountOB", accountOb)
            command.Parameters.AddWithValue("@AccountCB", accountCb)
            command.Parameters.AddWithValue("@Inactive", customer.IsInactive)
            command.Parameters.AddWithValue("@LoginId", customer.CreatedByLoginId)
            command.Parameters.AddWithValue("@EntryTime", customer.EntryTime)
            ' Clears the Deleted flag, so this is the step that brings a soft-deleted row back
            ' when its id is saved again.
            command.Parameters.AddWithValue("@Deleted", False)
            command.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Any invoice of this account in the same enterprise and branch blocks deletion, with no
    ''' Deleted filter on the invoices.
    ''' </summary>
    Private Function HasRelatedInvoice(enterpriseId As Integer, branchId As Integer, accountId As Integer) As Boolean
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT TOP 1 1 FROM Invoice01 WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND AccountId = @AccountId", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@BranchId", branchId)
                command.Parameters.AddWithValue("@AccountId", accountId)
                connection.Open()
                Return command.ExecuteScalar() IsNot Nothing
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Uses a separate connection from HasRelatedInvoice, so CanDelete opens up to two connections,
    ''' one after the other.
    ''' </summary>
    Private Function HasRelatedVoucher(enterpriseId As Integer, branchId As Integer, accountId As Integer) As Boolean
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT TOP 1 1 FROM Vouchers WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND (DrAccountId = @AccountId OR CrAccountId = @AccountId)", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@BranchId", branchId)
                command.Parameters.AddWithValue("@AccountId", accountId)
                connection.Open()
                Return command.ExecuteScalar() IsNot Nothing
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Returns Nothing both when no row matches and when AccountCB is null, and Save then falls
    ''' back to the opening balance in either case.
    ''' </summary>
    Private Function GetExistingAccountClosingBalance(enterpriseId As Integer, accountId As Integer) As Decimal?
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT TOP 1 AccountCB FROM Accounts WHERE EnterpriseId = @EnterpriseId AND Id = @AccountId", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@AccountId", accountId)
                connection.Open()
                Dim result As Object = command.ExecuteScalar()
                ' ExecuteScalar gives Nothing when there is no row and DBNull.Value when the
                ' column is null, so both must be tested before converting.
                If result Is Nothing OrElse result Is DBNull.Value Then Return Nothing
                Return Convert.ToDecimal(result)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Convert.ToString turns DBNull columns into empty strings, so the text fields of the record
    ''' are never Nothing after mapping.
    ''' </summary>
    Private Function MapCustomerSummary(reader As SqlDataReader, enterpriseId As Integer, branchId As Integer) As CustomerRecord
        ' This reverses NormalizeOpeningBalance. A stored -250 maps to OpeningBalance 250 with
        ' side "Cr", while 250 or 0 maps to side "Dr", so saving the record unchanged writes back
        ' the same signed value.
        Dim accountOb As Decimal = Convert.ToDecimal(reader("AccountOB"))
        Return New CustomerRecord() With {
            .AccountId = Convert.ToInt32(reader("Id")),
            .EnterpriseId = enterpriseId,
            .BranchId = branchId,
            .Name = Convert.ToString(reader("Name")),
            .UrduName = Convert.ToString(reader("UrduName")),
            .CnicNo = Convert.ToString(reader("CNICNo")),
            .PhoneNo = Convert.ToString(reader("PhoneNo")),
            .MobileNo = Convert.ToString(reader("MobileNo")),
            .EmailAddress = Convert.ToString(reader("EmailAddress")),
            .Address = Convert.ToString(reader("Address")),
            .MasterCategoryId = Convert.ToInt32(reader("MasterCategoryId")),
            .CategoryName = Convert.ToString(reader("CategoryName")),
            .OpeningBalance = Math.Abs(accountOb),
            .BalanceSide = If(accountOb < 0D, "Cr", "Dr"),
            .IsInactive = Convert.ToBoolean(reader("Inactive"))
        }
    End Function

    ''' <summary>
    ''' Drops any sign the caller put on the amount and lets the side alone decide it. For example,
    ''' -80 with "Dr" gives 80, and 80 with "cr" gives -80. Any side other than Cr in any case,
    ''' including Nothing, counts as debit.
    ''' </summary>
    Private Function NormalizeOpeningBalance(openingBalance As Decimal, balanceSide As String) As Decimal
        Dim normalizedOpeningBalance As Decimal = Math.Abs(openingBalance)
        If String.Equals(balanceSide, "Cr", StringComparison.OrdinalIgnoreCase) Then
            Return normalizedOpeningBalance * -1D
        End If

        Return normalizedOpeningBalance
    End Function

    ''' <summary>
    ''' Text that is empty, only whitespace or Nothing is stored as a database null, so reads turn
    ''' it back into an empty string. Other text is stored trimmed, so "  0300 " is saved as "0300".
    ''' </summary>
    Private Function NullIfEmpty(value As String) As Object
        If String.IsNullOrWhiteSpace(value) Then
            Return DBNull.Value
        End If

        Return value.Trim()
    End Function
End Class
