' Reads and writes investor accounts, which are rows of the Accounts table with category 5, scoped
' by enterprise and branch and soft-deleted through the Deleted flag. Reads go through MapRecord,
' which splits the signed opening balance into a positive amount and a Dr or Cr side; Save does
' the reverse with NormalizeOpeningBalance and, in one transaction, gives a new record an id and
' then updates or inserts it. CanDelete reports voucher usage while Delete does not check it, so a
' caller must ask CanDelete first. GetInvestors also works out each investor's share of the
' branch's total investment.
Imports System.Data.SqlClient

Public Class InvestorRepository
    ''' <summary>
    ''' Every query here filters on this code, which keeps investor rows apart from other account
    ''' kinds stored in the same table.
    ''' </summary>
    Private Const InvestorCategory As Integer = 5

    Public Function GetInvestors(enterpriseId As Integer, branchId As Integer) As List(Of InvestorRecord)
        Dim items As New List(Of InvestorRecord)()

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            ' ShareBase is the absolute opening balance, with NULL counted as 0. With balances
            ' 3000 and -1000 the bases are 3000 and 1000, the total is 4000, and the shares come
            ' out as 75.00 and 25.00. When the total is 0 every share is 0 rather than a division
            ' by zero. Inactive investors count in the total because only deleted rows are
            ' filtered out.
            Using command As New SqlCommand(
                "WITH InvestorData AS (
                    SELECT Id, Name, PhoneNo, MobileNo, Address, AccountOB, Inactive, ABS(ISNULL(AccountOB, 0)) AS ShareBase
                    FROM Accounts
                    WHERE EnterpriseId=@EnterpriseId
                      AND BranchId=@BranchId
                      AND Category=@Category
                      AND Deleted=0
                ),
                Totals AS (
                    SELECT SUM(ShareBase) AS TotalShareBase
                    FROM InvestorData
                )
                SELECT d.Id, d.Name, d.PhoneNo, d.MobileNo, d.Address, d.AccountOB, d.Inactive,
                       CASE WHEN ISNULL(t.TotalShareBase, 0) <= 0 THEN 0
                            ELSE ROUND((d.ShareBase / t.TotalShareBase) * 100, 2) END AS SharePercent
                FROM InvestorData d
                CROSS JOIN Totals t
                ORDER BY d.Name", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@BranchId", branchId)
                command.Parameters.AddWithValue("@Category", InvestorCategory)

                connection.Open()
                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        ' The query does not return the enterprise and branch columns, so
                        ' MapRecord takes them from the arguments.
                        items.Add(MapRecord(reader, enterpriseId, branchId))
                    End While
                End Using
            End Using
        End Using

        Return items
    End Function

    Public Function GetInvestor(enterpriseId As Integer, branchId As Integer, accountId As Integer) As InvestorRecord
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            ' No SharePercent column is selected here, so MapRecord gives a single investor a
            ' share of 0.
            Using command As New SqlCommand(
                "SELECT TOP 1 Id, Name, PhoneNo, MobileNo, Address, AccountOB, Inactive
                 FROM Accounts
                 WHERE EnterpriseId=@EnterpriseId
                   AND BranchId=@BranchId
                   AND Id=@AccountId
                   AND Category=@Category
                   AND Deleted=0", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@BranchId", branchId)
                command.Parameters.AddWithValue("@AccountId", accountId)
                command.Parameters.AddWithValue("@Category", InvestorCategory)

                connection.Open()
                Using reader As SqlDataReader = command.ExecuteReader()
                    If reader.Read() Then
                        Return MapRecord(reader, enterpriseId, branchId)
                    End If
                End Using
            End Using
        End Using

        ' Reached when no active investor row matches, including a soft-deleted one or one from
        ' another branch.
        Return Nothing
    End Function

    Public Function NameExists(enterpriseId As Integer, branchId As Integer, name As String, accountId As Integer) As Boolean
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            ' The match is exact after trimming and excludes the record's own id, so re-saving an
            ' investor does not flag itself. It is limited to this branch and the investor
            ' category, so the same name may exist in another branch or category.
            Using command As New SqlCommand(
                "SELECT TOP 1 1
                 FROM Accounts
                 WHERE EnterpriseId=@EnterpriseId
                   AND BranchId=@BranchId
                   AND Name=@Name
                   AND Id<>@AccountId
                   AND Category=@Category
                   AND Deleted=0", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@BranchId", branchId)
                command.Parameters.AddWithValue("@Name", name.Trim())
                command.Parameters.AddWithValue("@AccountId", accountId)
                command.Parameters.AddWithValue("@Category", InvestorCategory)

                connection.Open()
                Return command.ExecuteScalar() IsNot Nothing
            End Using
        End Using
    End Function

    Public Function GetNextAccountId(enterpriseId As Integer) As Integer
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            ' The maximum covers every Accounts row of the enterprise across all branches and
            ' categories, deleted ones included. A highest id of 41 gives 42, and an enterprise
            ' with no rows gets 1.
            Using command As New SqlCommand("SELECT ISNULL(MAX(Id),0)+1 FROM Accounts WHERE EnterpriseId=@EnterpriseId", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                connection.Open()
                Return Convert.ToInt32(command.ExecuteScalar())
            End Using
        End Using
    End Function

    Public Sub Save(record As InvestorRecord)
        ' A "Cr" side in any letter case stores the amount as negative, so 500 Cr becomes -500;
        ' "Dr" or any other side stays 500.
        Dim investmentAmount As Decimal = NormalizeOpeningBalance(record.InvestmentAmount, record.BalanceSide)

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            connection.Open()
            Using transaction As SqlTransaction = connection.BeginTransaction()
                ' A new investor, with an AccountId of 0 or less, takes its id here under the lock
                ' that every new account takes, so two saves at once never share an id.
                If record.AccountId <= 0 Then
                    SequenceNumberHelper.LockSequence(connection, transaction, "Accounts:" & record.EnterpriseId)
                    record.AccountId = GetNextAccountId(record.EnterpriseId)
                End If
                ' The check is made within the record's own branch, so an id from another branch
                ' is treated as new here and inserted.
                If AccountExists(connection, transaction, record.EnterpriseId, record.BranchId, record.AccountId) Then
                    UpdateAccount(connection, transaction, record, investmentAmount)
                Else
                    InsertAccount(connection, transaction, record, investmentAmount)
                End If
                ' Disposing an uncommitted SqlTransaction rolls it back, so a failed insert or
                ' update leaves no partial change.
                transaction.Commit()
            End Using
        End Using
    End Sub

    Public Function CanDelete(enterpriseId As Integer, branchId As Integer, accountId As Integer, ByRef reason As String) As Boolean
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            ' Only non-deleted vouchers of the same branch count, and only where the investor id
            ' sits on the debit or credit side labelled 'Investor'.
            Using command As New SqlCommand(
                "SELECT TOP 1 1
                 FROM Vouchers
                 WHERE EnterpriseId=@EnterpriseId
                   AND BranchId=@BranchId
                   AND ISNULL(Deleted,0)=0
                   AND ((DrAccountCategory='Investor' AND DrAccountId=@AccountId)
                     OR (CrAccountCategory='Investor' AND CrAccountId=@AccountId))", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@BranchId", branchId)
                command.Parameters.AddWithValue("@AccountId", accountId)
                connection.Open()
                If command.ExecuteScalar() IsNot Nothing Then
                    reason = "Cannot delete this investor because it is used in vouchers."
                    Return False
                End If
            End Using
        End Using

        reason = Nothing
        Return True
    End Function

    Public Sub Delete(enterpriseId As Integer, branchId As Integer, accountId As Integer)
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            connection.Open()
            ' Soft delete: the row stays, so its id is never handed out again by GetNextAccountId,
            ' and AccountExists still finds it, which lets a later save with that id restore the
            ' row.
            Using command As New SqlCommand(
                "UPDATE Accounts
                 SET Deleted=1
                 WHERE EnterpriseId=@EnterpriseId
                   AND BranchId=@BranchId
                   AND Id=@AccountId
                   AND Category=@Category", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@BranchId", branchId)
                command.Parameters.AddWithValue("@AccountId", accountId)
                command.Parameters.AddWithValue("@Category", InvestorCategory)
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' There is no Deleted filter. Any investor row with this id in the branch counts as
    ''' existing, including a soft-deleted one, which UpdateAccount then restores with Deleted=0.
    ''' </summary>
    Private Function AccountExists(connection As SqlConnection, transaction As SqlTransaction, enterpriseId As Integer, branchId As Integer, accountId As Integer) As Boolean
        Using command As New SqlCommand(
            "SELECT TOP 1 1
             FROM Accounts
             WHERE EnterpriseId=@EnterpriseId
               AND BranchId=@BranchId
               AND Id=@AccountId
               AND Category=@Category", connection, transaction)
            command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
            command.Parameters.AddWithValue("@BranchId", branchId)
            command.Parameters.AddWithValue("@AccountId", accountId)
            command.Parameters.AddWithValue("@Category", InvestorCategory)
            Return command.ExecuteScalar() IsNot Nothing
        End Using
    End Function

    Private Sub InsertAccount(connection As SqlConnection, transaction As SqlTransaction, record As InvestorRecord, investmentAmount As Decimal)
        ' Fields that investors do not use are stored as NULL or 0, and a new row always starts
        ' with Deleted=0.
        Using command As New SqlCommand(
            "INSERT INTO Accounts
             (EnterpriseId, BranchId, Category, Id, Name, UrduName, ContactPerson, CPContactNo, AssociatedCategory,
              SalesTaxRegNo, CNICNo, NTN, PhoneNo, MobileNo, Address,
              AccountOB, AccountCB, BasicSalary, FuelAllowance, MobileAllowance,
              Picture, PictureURL, Inactive, LoginId, EntryTime, Deleted)
             VALUES
             (@EnterpriseId,@BranchId,@Category,@Id,@Name,NULL,NULL,NULL,0,
              NULL,NULL,NULL,@PhoneNo,@MobileNo,@Address,
              @AccountOB,@AccountCB,0,0,0,
              NULL,NULL,@Inactive,@LoginId,@EntryTime,0)", connection, transaction)
            FillCommonParameters(command, record, investmentAmount)
            command.ExecuteNonQuery()
        End Using
    End Sub

    Private Sub UpdateAccount(connection As SqlConnection, transaction As SqlTransaction, record As InvestorRecord, investmentAmount As Decimal)
        ' Example: with an old AccountOB of 1000, an AccountCB of 1500 and a new opening balance
        ' of 1200, AccountCB becomes 1500 + 1200 - 1000 = 1700. LoginId and EntryTime are
        ' overwritten with the latest saver's values.
        Using command As New SqlCommand(
            "UPDATE Accounts
             SET Name=@Name, PhoneNo=@PhoneNo, MobileNo=@MobileNo, Address=@Address,
                 AccountOB=@AccountOB, AccountCB=ISNULL(AccountCB,0)+@AccountOB-ISNULL(AccountOB,0), Inactive=@Inactive,
                 LoginId=@LoginId, EntryTime=@EntryTime, Deleted=0
             WHERE EnterpriseId=@EnterpriseId
               AND BranchId=@BranchId
               AND Id=@Id
               AND Category=@Category", connection, transaction)
            FillCommonParameters(command, record, investmentAmount)
            command.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Insert and update share these values, so both paths trim the name the same way and store
    ''' blank optional text as NULL.
    ''' </summary>
    Private Sub FillCommonParameters(command As SqlCommand, record As InvestorRecord, investmentAmount As Decimal)
        command.Parameters.AddWithValue("@EnterpriseId", record.EnterpriseId)
        command.Parameters.AddWithValue("@BranchId", record.BranchId)
        command.Parameters.AddWithValue("@Category", InvestorCategory)
        command.Parameters.AddWithValue("@Id", record.AccountId)
        command.Parameters.AddWithValue("@Name", record.Name.Trim())
        command.Parameters.AddWithValue("@PhoneNo", NullIfEmpty(record.PhoneNo))
        command.Parameters.AddWithValue("@MobileNo", NullIfEmpty(record.MobileNo))
        command.Parameters.AddWithValue("@Address", NullIfEmpty(record.Address))
        command.Parameters.AddWithValue("@AccountOB", investmentAmount)
        ' On insert the closing balance equals the opening balance; an update shifts AccountCB by the change in AccountOB.
        command.Parameters.AddWithValue("@AccountCB", investmentAmount)
        command.Parameters.AddWithValue("@Inactive", record.IsInactive)
        command.Parameters.AddWithValue("@LoginId", record.CreatedByLoginId)
        command.Parameters.AddWithValue("@EntryTime", record.EntryTime)
    End Sub

    Private Function MapRecord(reader As SqlDataReader, enterpriseId As Integer, branchId As Integer) As InvestorRecord
        ' The sign carries the side: -250 maps to 250 Cr, while 0 or any positive value maps to
        ' Dr.
        Dim accountBalance As Decimal = Convert.ToDecimal(reader("AccountOB"))
        Dim hasSharePercent As Boolean = False
        ' The column names are scanned because GetInvestor's query has no SharePercent, and
        ' indexing a SqlDataReader by a missing column name throws.
        For i As Integer = 0 To reader.FieldCount - 1
            If String.Equals(reader.GetName(i), "SharePercent", StringComparison.OrdinalIgnoreCase) Then
                hasSharePercent = True
            End If
        Next
        Return New InvestorRecord() With {
            .AccountId = Convert.ToInt32(reader("Id")),
            .EnterpriseId = enterpriseId,
            .BranchId = branchId,
            .Name = Convert.ToString(reader("Name")),
            .PhoneNo = Convert.ToString(reader("PhoneNo")),
            .MobileNo = Convert.ToString(reader("MobileNo")),
            .Address = Convert.ToString(reader("Address")),
            .InvestmentAmount = Math.Abs(accountBalance),
            .BalanceSide = If(accountBalance < 0D, "Cr", "Dr"),
            .IsInactive = Convert.ToBoolean(reader("Inactive")),
            .SharePercent = If(Not hasSharePercent OrElse reader("SharePercent") Is DBNull.Value, 0D, Convert.ToDecimal(reader("SharePercent")))
        }
    End Function

    ''' <summary>
    ''' Inverse of MapRecord, so 250 Cr is stored as -250 and read back as 250 Cr. The sign of the
    ''' entered amount is dropped first, so only the side decides the sign.
    ''' </summary>
    Private Function NormalizeOpeningBalance(investmentAmount As Decimal, balanceSide As String) As Decimal
        Dim amount As Decimal = Math.Abs(investmentAmount)
        Return If(String.Equals(balanceSide, "Cr", StringComparison.OrdinalIgnoreCase), amount * -1D, amount)
    End Function

    ''' <summary>
    ''' Text that is only whitespace is stored as NULL, and any other text is trimmed first.
    ''' </summary>
    Private Function NullIfEmpty(value As String) As Object
        If String.IsNullOrWhiteSpace(value) Then
            Return DBNull.Value
        Else
            Return value.Trim()
        End If
    End Function
End Class
