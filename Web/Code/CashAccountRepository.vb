' Reads and writes cash accounts, which are rows of the Accounts table with Category 8, mapped to
' CustomerRecord. Reads are scoped to an enterprise and branch and skip rows flagged Deleted.
' MapRecord splits the stored signed opening balance into an unsigned amount and a Dr/Cr side, and
' NormalizeOpeningBalance recombines them on save. Save runs in one transaction: a new record with
' AccountId 0 gets the next id under a sequence lock, then AccountExists chooses between
' UpdateAccount and InsertAccount, which both bind values through FillCommonParameters. CanDelete
' is a separate invoice check, and Delete only flags the row.
Imports System.Data.SqlClient

Public Class CashAccountRepository
    ''' <summary>
    ''' Category value that marks an Accounts row as a cash account; every query and write in this
    ''' class filters on or stores it.
    ''' </summary>
    Private Const CashAccountCategory As Integer = 8

    ''' <summary>
    ''' Returns all non-deleted cash accounts of the branch ordered by name, inactive ones included,
    ''' or an empty list when there are none.
    ''' </summary>
    Public Function GetCashAccounts(enterpriseId As Integer, branchId As Integer) As List(Of CustomerRecord)
        Dim records As New List(Of CustomerRecord)()

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT Id, Name, PhoneNo, MobileNo, Address, AccountOB, Inactive, ISNULL(IsCashCounterAccount, 0) AS IsCashCounterAccount FROM Accounts WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND Category=@Category AND Deleted=0 ORDER BY Name", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@BranchId", branchId)
                command.Parameters.AddWithValue("@Category", CashAccountCategory)
                connection.Open()

                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        records.Add(MapRecord(reader, enterpriseId, branchId))
                    End While
                End Using
            End Using
        End Using

        Return records
    End Function

    ''' <summary>
    ''' Returns active cash accounts for payment selection. Counter-flagged accounts are returned if
    ''' the branch has any; only when it has none are all active cash accounts returned. Both
    ''' queries share one open connection. Example: with Till A flagged as a counter account and
    ''' Bank Cash not flagged, only Till A is returned.
    ''' </summary>
    Public Function GetSalesPaymentCashAccounts(enterpriseId As Integer, branchId As Integer) As List(Of CustomerRecord)
        Dim records As New List(Of CustomerRecord)()

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            connection.Open()

            ' ISNULL treats a null IsCashCounterAccount as 0, so such rows never count as counter
            ' accounts.
            records = ReadCashAccounts(connection,
                                      "SELECT Id, Name, PhoneNo, MobileNo, Address, AccountOB, Inactive, ISNULL(IsCashCounterAccount, 0) AS IsCashCounterAccount FROM Accounts WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND Category=@Category AND Deleted=0 AND Inactive=0 AND ISNULL(IsCashCounterAccount, 0)=1 ORDER BY Name",
                                      enterpriseId,
                                      branchId)

            ' The fallback query is the first one without the counter-account filter.
            If records.Count = 0 Then
                records = ReadCashAccounts(connection,
                                          "SELECT Id, Name, PhoneNo, MobileNo, Address, AccountOB, Inactive, ISNULL(IsCashCounterAccount, 0) AS IsCashCounterAccount FROM Accounts WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND Category=@Category AND Deleted=0 AND Inactive=0 ORDER BY Name",
                                          enterpriseId,
                                          branchId)
            End If
        End Using

        Return records
    End Function

    ''' <summary>
    ''' Returns Nothing when the id is absent, deleted, in another branch or not a cash account.
    ''' Inactive accounts are still returned.
    ''' </summary>
    Public Function GetCashAccount(enterpriseId As Integer, branchId As Integer, accountId As Integer) As CustomerRecord
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT TOP 1 Id, Name, PhoneNo, MobileNo, Address, AccountOB, Inactive, ISNULL(IsCashCounterAccount, 0) AS IsCashCounterAccount FROM Accounts WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND Id=@AccountId AND Category=@Category AND Deleted=0", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@BranchId", branchId)
                command.Parameters.AddWithValue("@AccountId", accountId)
                command.Parameters.AddWithValue("@Category", CashAccountCategory)
                connection.Open()

                Using reader As SqlDataReader = command.ExecuteReader()
                    If Not reader.Read() Then
                        Return Nothing
                    End If

                    Return MapRecord(reader, enterpriseId, branchId)
                End Using
            End Using
        End Using
    End Function

    Public Function NameExists(enterpriseId As Integer, name As String, accountId As Integer) As Boolean
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT TOP 1 1 FROM Accounts WHERE EnterpriseId=@EnterpriseId AND Name=@Name AND Id<>@AccountId AND Category=@Category AND Deleted=0", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@Name", name)
                command.Parameters.AddWithValue("@AccountId", accountId)
                command.Parameters.AddWithValue("@Category", CashAccountCategory)
                connection.Open()

                Return command.ExecuteScalar() IsNot Nothing
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Returns the largest Id among the enterprise's Accounts rows plus one, counting all
    ''' categories and deleted rows. Example: ids 1, 5 and 9 give 10, and no rows gives 1.
    ''' </summary>
    Public Function GetNextAccountId(enterpriseId As Integer) As Integer
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT ISNULL(MAX(Id),0)+1 FROM Accounts WHERE EnterpriseId=@EnterpriseId", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                connection.Open()
                Return Convert.ToInt32(command.ExecuteScalar())
            End Using
        End Using
    End Function

    ''' <summary>
    ''' The opening balance is normalized before any database work. For a new account,
    ''' record.AccountId is assigned in place, so the caller sees the new id after Save returns.
    ''' </summary>
    Public Sub Save(record As CustomerRecord)
        Dim accountOb As Decimal = NormalizeOpeningBalance(record.OpeningBalance, record.BalanceSide)

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            connection.Open()
            Using transaction As SqlTransaction = connection.BeginTransaction()
                ' A new cash account, with AccountId 0, takes its id here under the lock that every
                ' new account takes, so two saves at once never share an id.
                If record.AccountId = 0 Then
                    SequenceNumberHelper.LockSequence(connection, transaction, "Accounts:" & record.EnterpriseId)
                    record.AccountId = GetNextAccountId(record.EnterpriseId)
                End If
                ' Existence is checked by enterprise and id only, ignoring category and Deleted,
                ' so a soft-deleted row with this id is updated and revived (UpdateAccount sets
                ' Deleted=0) rather than inserted again.
                If AccountExists(connection, transaction, record.EnterpriseId, record.AccountId) Then
                    UpdateAccount(connection, transaction, record, accountOb)
                Else
                    InsertAccount(connection, transaction, record, accountOb)
                End If

                ' Nothing is kept unless Commit runs; an exception before it disposes the
                ' uncommitted transaction, which rolls it back.
                transaction.Commit()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Sets reason to a user message and returns False when the account is in use, or sets reason
    ''' to Nothing and returns True. Only Invoice01 rows of the same enterprise and branch with this
    ''' PaymentAccountId are checked.
    ''' </summary>
    Public Function CanDelete(enterpriseId As Integer, branchId As Integer, accountId As Integer, ByRef reason As String) As Boolean
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT TOP 1 1 FROM Invoice01 WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND PaymentAccountId=@AccountId", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@BranchId", branchId)
                command.Parameters.AddWithValue("@AccountId", accountId)
                connection.Open()

                If command.ExecuteScalar() IsNot Nothing Then
                    reason = "Cannot delete this cash account because it is used in invoices."
                    Return False
                End If
            End Using
        End Using

        reason = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Soft delete: sets Deleted=1 by enterprise and id, with no category or branch filter. Every
    ''' read in this class then skips the row, and a later Save with the same id clears the flag
    ''' again.
    ''' </summary>
    Public Sub Delete(enterpriseId As Integer, accountId As Integer)
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            connection.Open()
            Using command As New SqlCommand("UPDATE Accounts SET Deleted=1 WHERE EnterpriseId=@EnterpriseId AND Id=@AccountId", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@AccountId", accountId)
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Runs inside Save's transaction and matches rows of any category, deleted ones included.
    ''' </summary>
    Private Function AccountExists(connection As SqlConnection, transaction As SqlTransaction, enterpriseId As Integer, accountId As Integer) As Boolean
        Using command As New SqlCommand("SELECT TOP 1 1 FROM Accounts WHERE EnterpriseId=@EnterpriseId AND Id=@AccountId", connection, transaction)
            command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
            command.Parameters.AddWithValue("@AccountId", accountId)
            Return command.ExecuteScalar() IsNot Nothing
        End Using
    End Function

    Private Sub InsertAccount(connection As SqlConnection, transaction As SqlTransaction, record As CustomerRecord, accountOb As Decimal)
        ' Columns that cash accounts don't use are written as NULL or 0, and Deleted starts at 0.
        Using command As New SqlCommand("INSERT INTO Accounts (EnterpriseId, BranchId, Category, Id, Name, UrduName, ContactPerson, CPContactNo, AssociatedCategory, SalesTaxRegNo, CNICNo, NTN, PhoneNo, MobileNo, Address, AccountOB, AccountCB, BasicSalary, FuelAllowance, MobileAllowance, Picture, PictureURL, Inactive, IsCashCounterAccount, LoginId, EntryTime, Deleted) VALUES (@EnterpriseId,@BranchId,@Category,@Id,@Name,NULL,NULL,NULL,0,NULL,NULL,NULL,@PhoneNo,@MobileNo,@Address,@AccountOB,@AccountCB,0,0,0,NULL,NULL,@Inactive,@IsCashCounterAccount,@LoginId,@EntryTime,0)", connection, transaction)
            FillCommonParameters(command, record, accountOb)
            command.ExecuteNonQuery()
        End Using
    End Sub

    Private Sub UpdateAccount(connection As SqlConnection, transaction As SqlTransaction, record As CustomerRecord, accountOb As Decimal)
        ' Overwrites branch, category, name and contact fields, rewrites LoginId and EntryTime
        ' from the record, and resets Deleted to 0.
        Using command As New SqlCommand("UPDATE Accounts SET BranchId=@BranchId, Category=@Category, Name=@Name, PhoneNo=@PhoneNo, MobileNo=@MobileNo, Address=@Address, AccountOB=@AccountOB, AccountCB=@AccountCB, Inactive=@Inactive, IsCashCounterAccount=@IsCashCounterAccount, LoginId=@LoginId, EntryTime=@EntryTime, Deleted=0 WHERE EnterpriseId=@EnterpriseId AND Id=@Id", connection, transaction)
            FillCommonParameters(command, record, accountOb)
            command.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Shared by insert and update so both bind the same parameter names; a parameter whose name a
    ''' statement doesn't use is sent but ignored. AccountOB and AccountCB both receive the signed
    ''' opening balance, so each save sets the closing balance equal to the opening balance.
    ''' </summary>
    Private Sub FillCommonParameters(command As SqlCommand, record As CustomerRecord, accountOb As Decimal)
        command.Parameters.AddWithValue("@EnterpriseId", record.EnterpriseId)
        command.Parameters.AddWithValue("@BranchId", record.BranchId)
        command.Parameters.AddWithValue("@Category", CashAccountCategory)
        command.Parameters.AddWithValue("@Id", record.AccountId)
        command.Parameters.AddWithValue("@Name", record.Name)
        ' Blank phone, mobile and address values are stored as NULL instead of empty strings.
        command.Parameters.AddWithValue("@PhoneNo", NullIfEmpty(record.PhoneNo))
        command.Parameters.AddWithValue("@MobileNo", NullIfEmpty(record.MobileNo))
        command.Parameters.AddWithValue("@Address", NullIfEmpty(record.Address))
        command.Parameters.AddWithValue("@AccountOB", accountOb)
        command.Parameters.AddWithValue("@AccountCB", accountOb)
        command.Parameters.AddWithValue("@Inactive", record.IsInactive)
        command.Parameters.AddWithValue("@IsCashCounterAccount", record.IsCashCounterAccount)
        command.Parameters.AddWithValue("@LoginId", record.CreatedByLoginId)
        command.Parameters.AddWithValue("@EntryTime", record.EntryTime)
    End Sub

    ''' <summary>
    ''' EnterpriseId and BranchId are taken from the caller's filter values, not from the row, and
    ''' null text columns come back as empty strings. The signed AccountOB is split into an amount
    ''' and a side: -250 gives OpeningBalance 250 with side Cr, while 250 or 0 gives side Dr.
    ''' </summary>
    Private Function MapRecord(reader As SqlDataReader, enterpriseId As Integer, branchId As Integer) As CustomerRecord
        Dim accountOb As Decimal = Convert.ToDecimal(reader("AccountOB"))
        Return New CustomerRecord() With {
            .AccountId = Convert.ToInt32(reader("Id")),
            .EnterpriseId = enterpriseId,
            .BranchId = branchId,
            .Name = Convert.ToString(reader("Name")),
            .PhoneNo = Convert.ToString(reader("PhoneNo")),
            .MobileNo = Convert.ToString(reader("MobileNo")),
            .Address = Convert.ToString(reader("Address")),
            .OpeningBalance = Math.Abs(accountOb),
            .BalanceSide = If(accountOb < 0D, "Cr", "Dr"),
            .IsInactive = Convert.ToBoolean(reader("Inactive")),
            .IsCashCounterAccount = Convert.ToBoolean(reader("IsCashCounterAccount"))
        }
    End Function

    ''' <summary>
    ''' Binds the three standard parameters, runs the query on the already-open connection and maps
    ''' every row; both steps of GetSalesPaymentCashAccounts use it.
    ''' </summary>
    Private Function ReadCashAccounts(connection As SqlConnection, sql As String, enterpriseId As Integer, branchId As Integer) As List(Of CustomerRecord)
        Dim records As New List(Of CustomerRecord)()

        Using command As New SqlCommand(sql, connection)
            command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
            command.Parameters.AddWithValue("@BranchId", branchId)
            command.Parameters.AddWithValue("@Category", CashAccountCategory)

            Using reader As SqlDataReader = command.ExecuteReader()
                While reader.Read()
                    records.Add(MapRecord(reader, enterpriseId, branchId))
                End While
            End Using
        End Using

        Return records
    End Function

    ''' <summary>
    ''' Reverses MapRecord's split: takes the absolute amount and negates it when the side is "Cr"
    ''' in any letter case. Any other side, including Nothing, stays positive. Example: 250 with
    ''' "cr" gives -250, and -250 with "Dr" gives 250.
    ''' </summary>
    Private Function NormalizeOpeningBalance(openingBalance As Decimal, balanceSide As String) As Decimal
        Dim amount As Decimal = Math.Abs(openingBalance)
        Return If(String.Equals(balanceSide, "Cr", StringComparison.OrdinalIgnoreCase), amount * -1D, amount)
    End Function

    ''' <summary>
    ''' Whitespace-only text is stored as NULL, and other text is trimmed, so " 555 " is saved as
    ''' "555".
    ''' </summary>
    Private Function NullIfEmpty(ByVal value As String) As Object
        If String.IsNullOrWhiteSpace(value) Then
            Return DBNull.Value
        End If

        Return value.Trim()
    End Function
End Class
