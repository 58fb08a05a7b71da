' Manages supplier accounts, which live in the shared Accounts table as rows whose Category is 2,
' and maps them onto CustomerRecord. Opening balances are stored as one signed amount, negative
' for credit: Save builds it from amount and side, and MapRecord splits it back. Save runs inside
' one transaction that assigns a new id when needed, then inserts or updates and commits. Reads
' filter by enterprise, branch and category, while ids, name checks and deletes work across the
' whole enterprise. Deletes only set the Deleted flag.
Imports System.Data.SqlClient

Public Class SupplierRepository
    ''' <summary>
    ''' Every read here filters on this value and every write stores it, which is what separates
    ''' suppliers from other accounts in the table.
    ''' </summary>
    Private Const SupplierCategory As Integer = 2

    ''' <summary>
    ''' Returns the branch's live suppliers ordered by name. The LEFT JOIN matches master categories
    ''' in the same enterprise and branch that are not deleted, so a missing category still returns
    ''' the supplier, with 0 and an empty name.
    ''' </summary>
    Public Function GetSuppliers(enterpriseId As Integer, branchId As Integer) As List(Of CustomerRecord)
        Dim items As New List(Of CustomerRecord)()

        Using connection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT a.Id, a.Name, a.UrduName, a.CNICNo, a.PhoneNo, a.MobileNo, a.EmailAddress, a.Address, a.AccountOB, a.Inactive, ISNULL(a.MasterCategoryId,0) AS MasterCategoryId, ISNULL(c.CategoryName,'') AS CategoryName FROM Accounts a LEFT JOIN AccountMasterCategories c ON c.EnterpriseId=a.EnterpriseId AND c.BranchId=a.BranchId AND c.Id=a.MasterCategoryId AND c.Deleted=0 WHERE a.EnterpriseId=@EnterpriseId AND a.BranchId=@BranchId AND a.Category=@Category AND a.Deleted=0 ORDER BY a.Name", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@BranchId", branchId)
                command.Parameters.AddWithValue("@Category", SupplierCategory)
                connection.Open()

                Using reader = command.ExecuteReader()
                    While reader.Read()
                        items.Add(MapRecord(reader, enterpriseId, branchId))
                    End While
                End Using
            End Using
        End Using

        Return items
    End Function

    ''' <summary>
    ''' Returns Nothing when the id is not a live supplier of this branch, which includes an account
    ''' in the same enterprise stored under another category.
    ''' </summary>
    Public Function GetSupplier(enterpriseId As Integer, branchId As Integer, accountId As Integer) As CustomerRecord
        Using connection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT TOP 1 a.Id, a.Name, a.UrduName, a.CNICNo, a.PhoneNo, a.MobileNo, a.EmailAddress, a.Address, a.AccountOB, a.Inactive, ISNULL(a.MasterCategoryId,0) AS MasterCategoryId, ISNULL(c.CategoryName,'') AS CategoryName FROM Accounts a LEFT JOIN AccountMasterCategories c ON c.EnterpriseId=a.EnterpriseId AND c.BranchId=a.BranchId AND c.Id=a.MasterCategoryId AND c.Deleted=0 WHERE a.EnterpriseId=@EnterpriseId AND a.BranchId=@BranchId AND a.Id=@AccountId AND a.Category=@Category AND a.Deleted=0", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@BranchId", branchId)
                command.Parameters.AddWithValue("@AccountId", accountId)
                command.Parameters.AddWithValue("@Category", SupplierCategory)
                connection.Open()

                Using reader = command.ExecuteReader()
                    If reader.Read() Then
                        Return MapRecord(reader, enterpriseId, branchId)
                    End If
                End Using
            End Using
        End Using

        Return Nothing
    End Function

    ''' <summary>
    ''' Searches all live accounts of the enterprise regardless of branch or category and skips
    ''' accountId itself. The name is compared exactly as passed, without the trimming that
    ''' NullIfEmpty applies to other fields.
    ''' </summary>
    Public Function NameExists(enterpriseId As Integer, name As String, accountId As Integer) As Boolean
        Using connection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT TOP 1 1 FROM Accounts WHERE EnterpriseId=@EnterpriseId AND Name=@Name AND Id<>@AccountId AND Deleted=0", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@Name", name)
                command.Parameters.AddWithValue("@AccountId", accountId)
                connection.Open()
                Return command.ExecuteScalar() IsNot Nothing
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Takes the highest account id in the whole enterprise, including deleted rows and every
    ''' category, plus one; e.g. a maximum of 41 gives 42, and an empty table gives 1. It opens its
    ''' own connection rather than using a caller's.
    ''' </summary>
    Public Function GetNextAccountId(enterpriseId As Integer) As Integer
        Using connection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT ISNULL(MAX(Id),0)+1 FROM Accounts WHERE EnterpriseId=@EnterpriseId", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                connection.Open()
                Return Convert.ToInt32(command.ExecuteScalar())
            End Using
        End Using
    End Function

    Public Sub Save(record As CustomerRecord)
        ' Computed before any connection opens, so the signed value is ready for both the insert
        ' and the update paths.
        Dim normalizedOpeningBalance = NormalizeOpeningBalance(record.OpeningBalance, record.BalanceSide)

        Using connection = DatabaseFactory.CreateConnection()
            connection.Open()
            Using transaction = connection.BeginTransaction()
                ' A new supplier, with an AccountId of 0 or less, takes its id here under the lock
                ' that every new account takes, so two saves at once never share an id.
                If record.AccountId <= 0 Then
                    ' The lock key carries only the enterprise, e.g. "Accounts:4", matching the
                    ' enterprise-wide range that GetNextAccountId scans.
                    SequenceNumberHelper.LockSequence(connection, transaction, "Accounts:" & record.EnterpriseId)
                    record.AccountId = GetNextAccountId(record.EnterpriseId)
                End If
                ' AccountExists checks neither Deleted nor Category, so a matching id is always
                ' updated, and UpdateAccount rewrites that row as a live supplier.
                If AccountExists(connection, transaction, record.EnterpriseId, record.AccountId) Then
                    UpdateAccount(connection, transaction, record, normalizedOpeningBalance)
                Else
                    InsertAccount(connection, transaction, record, normalizedOpeningBalance)
                End If

                ' Reached only when every statement succeeded; an exception leaves the transaction
                ' uncommitted, and disposing it rolls the work back, though record.AccountId keeps
                ' any id assigned above.
                transaction.Commit()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Soft-deletes by enterprise and id alone, whatever the row's branch or category; no matching
    ''' row means nothing changes and no error is raised.
    ''' </summary>
    Public Sub Delete(enterpriseId As Integer, accountId As Integer)
        Using connection = DatabaseFactory.CreateConnection()
            connection.Open()
            Using command As New SqlCommand("UPDATE Accounts SET Deleted=1 WHERE EnterpriseId=@EnterpriseId AND Id=@AccountId", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@AccountId", accountId)
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Takes the transaction because a command on a connection with an open local transaction must
    ''' be enlisted in it, and so it sees rows written earlier in the same save.
    ''' </summary>
    Private Function AccountExists(connection As SqlConnection, transaction As SqlTransaction, enterpriseId As Integer, accountId As Integer) As Boolean
        Using command As New SqlCommand("SELECT TOP 1 1 FROM Accounts WHERE EnterpriseId=@EnterpriseId AND Id=@AccountId", connection, transaction)
            command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
            command.Parameters.AddWithValue("@AccountId", accountId)
            Return command.ExecuteScalar() IsNot Nothing
        End Using
    End Function

    ''' <summary>
    ''' Columns the record has no field for are written as NULL or 0, and the closing balance
    ''' AccountCB starts equal to the signed opening balance.
    ''' </summary>
    Private Sub InsertAccount(connection As SqlConnection, transaction As SqlTransaction, record As CustomerRecord, accountOb As Decimal)
        Using command As New SqlCommand("INSERT INTO Accounts (EnterpriseId, BranchId, Category, Id, Name, UrduName, ContactPerson, CPContactNo, AssociatedCategory, SalesTaxRegNo, CNICNo, NTN, PhoneNo, MobileNo, EmailAddress, Address, MasterCategoryId, AccountOB, AccountCB, BasicSalary, FuelAllowance, MobileAllowance, Picture, PictureURL, Inactive, LoginId, EntryTime, Deleted) VALUES (@EnterpriseId,@BranchId,@Category,@Id,@Name,@UrduName,NULL,NULL,0,NULL,@CNICNo,NULL,@PhoneNo,@MobileNo,@EmailAddress,@Address,@MasterCategoryId,@AccountOB,@AccountCB,0,0,0,NULL,NULL,@Inactive,@LoginId,@EntryTime,0)", connection, transaction)
            FillCommonParameters(command, record, accountOb)
            command.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Keyed by enterprise and id only, so it can move the row to another branch; AccountCB and the
    ''' columns the insert defaulted are left as they are, while LoginId and EntryTime are
    ''' overwritten.
    ''' </summary>
    Private Sub UpdateAccount(connection As SqlConnection, transaction As SqlTransaction, record As CustomerRecord, accountOb As Decimal)
        Using command As New SqlCommand("UPDATE Accounts SET BranchId=@BranchId, Category=@Category, Name=@Name, UrduName=@UrduName, CNICNo=@CNICNo, PhoneNo=@PhoneNo, MobileNo=@MobileNo, EmailAddress=@EmailAddress, Address=@Address, MasterCategoryId=@MasterCategoryId, AccountOB=@AccountOB, Inactive=@Inactive, LoginId=@LoginId, EntryTime=@EntryTime, Deleted=0 WHERE EnterpriseId=@EnterpriseId AND Id=@Id", connection, transaction)
            FillCommonParameters(command, record, accountOb)
            command.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Shared by the insert and the update, so both statements must use these parameter names;
    ''' blank text fields are sent as NULL, the rest trimmed.
    ''' </summary>
    Private Sub FillCommonParameters(command As SqlCommand, record As CustomerRecord, accountOb As Decimal)
        command.Parameters.AddWithValue("@EnterpriseId", record.EnterpriseId)
        command.Parameters.AddWithValue("@BranchId", record.BranchId)
        command.Parameters.AddWithValue("@Category", SupplierCategory)
        command.Parameters.AddWithValue("@Id", record.AccountId)
        command.Parameters.AddWithValue("@Name", record.Name)
        command.Parameters.AddWithValue("@UrduName", NullIfEmpty(record.UrduName))
        command.Parameters.AddWithValue("@CNICNo", NullIfEmpty(record.CnicNo))
        command.Parameters.AddWithValue("@PhoneNo", NullIfEmpty(record.PhoneNo))
        command.Parameters.AddWithValue("@MobileNo", NullIfEmpty(record.MobileNo))
        command.Parameters.AddWithValue("@EmailAddress", NullIfEmpty(record.EmailAddress))
        command.Parameters.AddWithValue("@Address", NullIfEmpty(record.Address))
        ' An id of 0 or less is stored as NULL. Boxing to Object gives both branches of If one
        ' type, since Integer and DBNull share none.
        command.Parameters.AddWithValue("@MasterCategoryId", If(record.MasterCategoryId > 0, CType(record.MasterCategoryId, Object), DBNull.Value))
        command.Parameters.AddWithValue("@AccountOB", accountOb)
        command.Parameters.AddWithValue("@AccountCB", accountOb)
        command.Parameters.AddWithValue("@Inactive", record.IsInactive)
        command.Parameters.AddWithValue("@LoginId", record.CreatedByLoginId)
        command.Parameters.AddWithValue("@EntryTime", record.EntryTime)
    End Sub

    Private Function MapRecord(reader As SqlDataReader, enterpriseId As Integer, branchId As Integer) As CustomerRecord
        ' A stored amount of -1500 maps to 1500 with side "Cr"; 0 or any positive amount maps to
        ' side "Dr".
        Dim signedOpeningBalance As Decimal = Convert.ToDecimal(reader("AccountOB"))

        Return New CustomerRecord With {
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
            .OpeningBalance = Math.Abs(signedOpeningBalance),
            .BalanceSide = If(signedOpeningBalance < 0, "Cr", "Dr"),
            .IsInactive = Convert.ToBoolean(reader("Inactive"))
        }
    End Function

    ''' <summary>
    ''' The sign comes only from the side: "Cr" in any case gives a negative amount, and any other
    ''' side, including Nothing, a positive one; e.g. -250 with "Dr" gives 250, and 250 with "cr"
    ''' gives -250.
    ''' </summary>
    Private Function NormalizeOpeningBalance(openingBalance As Decimal, balanceSide As String) As Decimal
        Dim absoluteOpeningBalance = Math.Abs(openingBalance)
        Dim isCreditBalance = String.Equals(balanceSide, "Cr", StringComparison.OrdinalIgnoreCase)
        Return If(isCreditBalance, absoluteOpeningBalance * -1D, absoluteOpeningBalance)
    End Function

    ''' <summary>
    ''' Blank, whitespace-only or Nothing becomes DBNull, and anything else is stored trimmed.
    ''' MapRecord reads such NULLs back as empty strings through Convert.ToString.
    ''' </summary>
    Private Function NullIfEmpty(value As String) As Object
        If String.IsNullOrWhiteSpace(value) Then
            Return DBNull.Value
        End If

        Return value.Trim()
    End Function
End Class
