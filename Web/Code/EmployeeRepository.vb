' Reads and writes employee accounts, which are rows of the Accounts table whose Category equals
' EmployeeCategory, scoped by enterprise and usually by branch. The list and single-record reads
' share one column list joined to AccountMasterCategories and pass each row through MapRecord,
' which splits the signed AccountOB into an absolute amount and a Dr/Cr side. Save reverses that
' split with NormalizeOpeningBalance, then inside one transaction assigns an id to a new record,
' checks whether the id exists and either updates or inserts, both filled by FillCommonParameters.
' Delete only sets the Deleted flag, which the list, lookup and name-check queries filter out.
Imports System.Data.SqlClient

Public Class EmployeeRepository
    ''' <summary>
    ''' Category value that every query in this class filters on and that every save writes, so a
    ''' record saved here always reads back as an employee.
    ''' </summary>
    Private Const EmployeeCategory As Integer = 3

    ''' <summary>
    ''' Returns the branch's non-deleted employees, inactive ones included, sorted by name; an empty
    ''' list when none match.
    ''' </summary>
    Public Function GetEmployees(ByVal enterpriseId As Integer, ByVal branchId As Integer) As List(Of EmployeeRecord)
        Dim records As New List(Of EmployeeRecord)()

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            ' The LEFT JOIN keeps employees with no master category, and ISNULL turns the missing
            ' values into '' and 0 so MapRecord's conversions get plain values for those three
            ' columns.
            Using command As New SqlCommand("SELECT a.Id, a.Name, a.UrduName, a.ContactPerson, a.CPContactNo, a.CNICNo, a.PhoneNo, a.MobileNo, a.EmailAddress, a.Address, a.AccountOB, a.BasicSalary, a.FuelAllowance, a.MobileAllowance, a.Inactive, ISNULL(a.EmployeeCategory,'') AS EmployeeCategory, ISNULL(a.MasterCategoryId,0) AS MasterCategoryId, ISNULL(c.CategoryName,'') AS CategoryName FROM Accounts a LEFT JOIN AccountMasterCategories c ON c.EnterpriseId=a.EnterpriseId AND c.BranchId=a.BranchId AND c.Id=a.MasterCategoryId AND c.Deleted=0 WHERE a.EnterpriseId=@EnterpriseId AND a.BranchId=@BranchId AND a.Category=@Category AND a.Deleted=0 ORDER BY a.Name", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@BranchId", branchId)
                command.Parameters.AddWithValue("@Category", EmployeeCategory)

                connection.Open()

                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        ' MapRecord is given the caller's enterprise and branch rather than
                        ' reading them from the row; the WHERE clause guarantees they match.
                        records.Add(MapRecord(reader, enterpriseId, branchId))
                    End While
                End Using
            End Using
        End Using

        Return records
    End Function

    ''' <summary>
    ''' Returns Nothing when the id is absent, deleted, in another branch or belongs to an account
    ''' of another category.
    ''' </summary>
    Public Function GetEmployee(ByVal enterpriseId As Integer, ByVal branchId As Integer, ByVal accountId As Integer) As EmployeeRecord
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT TOP 1 a.Id, a.Name, a.UrduName, a.ContactPerson, a.CPContactNo, a.CNICNo, a.PhoneNo, a.MobileNo, a.EmailAddress, a.Address, a.AccountOB, a.BasicSalary, a.FuelAllowance, a.MobileAllowance, a.Inactive, ISNULL(a.EmployeeCategory,'') AS EmployeeCategory, ISNULL(a.MasterCategoryId,0) AS MasterCategoryId, ISNULL(c.CategoryName,'') AS CategoryName FROM Accounts a LEFT JOIN AccountMasterCategories c ON c.EnterpriseId=a.EnterpriseId AND c.BranchId=a.BranchId AND c.Id=a.MasterCategoryId AND c.Deleted=0 WHERE a.EnterpriseId=@EnterpriseId AND a.BranchId=@BranchId AND a.Id=@AccountId AND a.Category=@Category AND a.Deleted=0", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@BranchId", branchId)
                command.Parameters.AddWithValue("@AccountId", accountId)
                command.Parameters.AddWithValue("@Category", EmployeeCategory)

                connection.Open()

                Using reader As SqlDataReader = command.ExecuteReader()
                    If Not reader.Read() Then
                        Return Nothing
                    End If

                    ' Returning inside the Using blocks still disposes the reader, command and
                    ' connection.
                    Return MapRecord(reader, enterpriseId, branchId)
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Checks the whole enterprise, across all branches and account categories, skipping the
    ''' record's own id so an edit that keeps its name is not a clash; a new record passing 0 is
    ''' compared with every live account.
    ''' </summary>
    Public Function NameExists(ByVal enterpriseId As Integer, ByVal name As String, ByVal accountId As Integer) As Boolean
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT TOP 1 1 FROM Accounts WHERE EnterpriseId=@EnterpriseId AND Name=@Name AND Id<>@AccountId AND Deleted=0", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@Name", name)
                command.Parameters.AddWithValue("@AccountId", accountId)

                connection.Open()
                ' ExecuteScalar yields Nothing when the query returns no row, so any match gives
                ' True.
                Return command.ExecuteScalar() IsNot Nothing
            End Using
        End Using
    End Function

    ''' <summary>
    ''' MAX covers every account of the enterprise, deleted rows and other categories included, so
    ''' ids are not reused; with ids 1, 2 and 7 the result is 8, and with no rows it is 1. It runs
    ''' on its own connection.
    ''' </summary>
    Public Function GetNextAccountId(ByVal enterpriseId As Integer) As Integer
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT ISNULL(MAX(Id),0)+1 FROM Accounts WHERE EnterpriseId=@EnterpriseId", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)

                connection.Open()
                Return Convert.ToInt32(command.ExecuteScalar())
            End Using
        End Using
    End Function

    ''' <summary>
    ''' An active employee qualifies through either route: a master category flagged IsSalesPerson,
    ''' or an EmployeeCategory text of exactly 'Salesman'.
    ''' </summary>
    Public Function GetSalesPersons(ByVal enterpriseId As Integer, ByVal branchId As Integer) As List(Of LookupItemRecord)
        Dim records As New List(Of LookupItemRecord)()

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT a.Id, a.Name FROM Accounts a LEFT JOIN AccountMasterCategories c ON c.EnterpriseId=a.EnterpriseId AND c.BranchId=a.BranchId AND c.Id=a.MasterCategoryId AND c.Deleted=0 WHERE a.EnterpriseId=@EnterpriseId AND a.BranchId=@BranchId AND a.Category=@Category AND a.Deleted=0 AND a.Inactive=0 AND (ISNULL(c.IsSalesPerson,0)=1 OR ISNULL(a.EmployeeCategory,'')='Salesman') ORDER BY a.Name", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@BranchId", branchId)
                command.Parameters.AddWithValue("@Category", EmployeeCategory)

                connection.Open()

                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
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

    Public Sub Save(ByVal record As EmployeeRecord)
        ' For example 500 with side "Cr" becomes -500, while "Dr" or any other side stays 500.
        Dim normalizedOpeningBalance As Decimal = NormalizeOpeningBalance(record.OpeningBalance, record.BalanceSide)

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            connection.Open()

            ' Everything below commits together; an exception before Commit disposes the
            ' transaction, which rolls it back.
            Using transaction As SqlTransaction = connection.BeginTransaction()
                ' A new employee, with an AccountId of 0 or less, takes its id here under the lock that
                ' every new account takes, so two saves at once never share an id.
                If record.AccountId <= 0 Then
                    SequenceNumberHelper.LockSequence(connection, transaction, "Accounts:" & record.EnterpriseId)
                    ' The id is written back into the caller's record, so it is known once Save
                    ' returns.
                    record.AccountId = GetNextAccountId(record.EnterpriseId)
                End If
                ' AccountExists ignores Deleted and Category, so a positive id matching a
                ' soft-deleted row is updated, and the update's Deleted=0 restores it; a positive
                ' id with no row is inserted under that id.
                If AccountExists(connection, transaction, record.EnterpriseId, record.AccountId) Then
                    UpdateAccount(connection, transaction, record, normalizedOpeningBalance)
                Else
                    InsertAccount(connection, transaction, record, normalizedOpeningBalance)
                End If

                transaction.Commit()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Soft delete matched by enterprise and id alone; the row stays, so GetNextAccountId still
    ''' counts its id.
    ''' </summary>
    Public Sub Delete(ByVal enterpriseId As Integer, ByVal accountId As Integer)
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            connection.Open()

            Using command As New SqlCommand("UPDATE Accounts SET Deleted=1 WHERE EnterpriseId=@EnterpriseId AND Id=@AccountId", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@AccountId", accountId)
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Private Function AccountExists(ByVal connection As SqlConnection, ByVal transaction As SqlTransaction, ByVal enterpriseId As Integer, ByVal accountId As Integer) As Boolean
        ' A command on a connection with an open transaction must be given that transaction, or
        ' SqlClient refuses to run it.
        Using command As New SqlCommand("SELECT TOP 1 1 FROM Accounts WHERE EnterpriseId=@EnterpriseId AND Id=@AccountId", connection, transaction)
            command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
            command.Parameters.AddWithValue("@AccountId", accountId)
            Return command.ExecuteScalar() IsNot Nothing
        End Using
    End Function

    Private Sub InsertAccount(ByVal connection As SqlConnection, ByVal transaction As SqlTransaction, ByVal record As EmployeeRecord, ByVal accountOb As Decimal)
        ' Columns not held by EmployeeRecord get fixed values on insert: AssociatedCategory 0,
        ' SalesTaxRegNo, NTN, Picture and PictureURL NULL, Deleted 0.
        Using command As New SqlCommand("INSERT INTO Accounts " & _
                                       "(EnterpriseId, BranchId, Category, Id, Name, UrduName, ContactPerson, CPContactNo, AssociatedCategory, SalesTaxRegNo, CNICNo, NTN, PhoneNo, MobileNo, EmailAddress, Address, MasterCategoryId, AccountOB, AccountCB, BasicSalary, FuelAllowance, MobileAllowance, EmployeeCategory, Picture, PictureURL, Inactive, LoginId, EntryTime, Deleted) " & _
                                       "VALUES (@EnterpriseId,@BranchId,@Category,@Id,@Name,@UrduName,@ContactPerson,@CPContactNo,0,NULL,@CNICNo,NULL,@PhoneNo,@MobileNo,@EmailAddress,@Address,@MasterCategoryId,@AccountOB,@AccountCB,@BasicSalary,@FuelAllowance,@MobileAllowance,@EmployeeCategory,NULL,NULL,@Inactive,@LoginId,@EntryTime,0)", connection, transaction)
            FillCommonParameters(command, record, accountOb)
            command.ExecuteNonQuery()
        End Using
    End Sub

    Private Sub UpdateAccount(ByVal connection As SqlConnection, ByVal transaction As SqlTransaction, ByVal record As EmployeeRecord, ByVal accountOb As Decimal)
        ' Leaves the columns the insert fixes untouched, but overwrites LoginId and EntryTime with
        ' the current save's values and resets AccountCB to the opening balance.
        Using command As New SqlCommand("UPDATE Accounts SET BranchId=@BranchId, Category=@Category, Name=@Name, UrduName=@UrduName, ContactPerson=@ContactPerson, CPContactNo=@CPContactNo, CNICNo=@CNICNo, PhoneNo=@PhoneNo, MobileNo=@MobileNo, EmailAddress=@EmailAddress, Address=@Address, MasterCategoryId=@MasterCategoryId, AccountOB=@AccountOB, AccountCB=@AccountCB, BasicSalary=@BasicSalary, FuelAllowance=@FuelAllowance, MobileAllowance=@MobileAllowance, EmployeeCategory=@EmployeeCategory, Inactive=@Inactive, LoginId=@LoginId, EntryTime=@EntryTime, Deleted=0 WHERE EnterpriseId=@EnterpriseId AND Id=@Id", connection, transaction)
            FillCommonParameters(command, record, accountOb)
            command.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Shared by insert and update, so the parameter names here must match the placeholders in both
    ''' statements.
    ''' </summary>
    Private Sub FillCommonParameters(ByVal command As SqlCommand, ByVal record As EmployeeRecord, ByVal accountOb As Decimal)
        command.Parameters.AddWithValue("@EnterpriseId", record.EnterpriseId)
        command.Parameters.AddWithValue("@BranchId", record.BranchId)
        command.Parameters.AddWithValue("@Category", EmployeeCategory)
        command.Parameters.AddWithValue("@Id", record.AccountId)
        ' Name is written as given, not trimmed, unlike the optional text fields passed through
        ' NullIfEmpty.
        command.Parameters.AddWithValue("@Name", record.Name)
        command.Parameters.AddWithValue("@UrduName", NullIfEmpty(record.UrduName))
        command.Parameters.AddWithValue("@ContactPerson", NullIfEmpty(record.ContactPerson))
        command.Parameters.AddWithValue("@CPContactNo", NullIfEmpty(record.ContactNo))
        command.Parameters.AddWithValue("@CNICNo", NullIfEmpty(record.CnicNo))
        command.Parameters.AddWithValue("@PhoneNo", NullIfEmpty(record.PhoneNo))
        command.Parameters.AddWithValue("@MobileNo", NullIfEmpty(record.MobileNo))
        command.Parameters.AddWithValue("@EmailAddress", NullIfEmpty(record.EmailAddress))
        command.Parameters.AddWithValue("@Address", NullIfEmpty(record.Address))
        ' A MasterCategoryId of 0 or less is stored as NULL, which the reads turn back into 0.
        command.Parameters.AddWithValue("@MasterCategoryId", If(record.MasterCategoryId > 0, CType(record.MasterCategoryId, Object), DBNull.Value))
        command.Parameters.AddWithValue("@AccountOB", accountOb)
        ' The closing balance is set equal to the opening balance on every save, edits included.
        command.Parameters.AddWithValue("@AccountCB", accountOb)
        command.Parameters.AddWithValue("@BasicSalary", record.BasicSalary)
        command.Parameters.AddWithValue("@FuelAllowance", record.FuelAllowance)
        command.Parameters.AddWithValue("@MobileAllowance", record.MobileAllowance)
        command.Parameters.AddWithValue("@EmployeeCategory", NullIfEmpty(record.EmployeeCategory))
        command.Parameters.AddWithValue("@Inactive", record.IsInactive)
        command.Parameters.AddWithValue("@LoginId", record.CreatedByLoginId)
        command.Parameters.AddWithValue("@EntryTime", record.EntryTime)
    End Sub

    ''' <summary>
    ''' AccountOB -250 maps to OpeningBalance 250 with side "Cr"; 0 or any positive amount maps to
    ''' side "Dr".
    ''' </summary>
    Private Function MapRecord(ByVal reader As SqlDataReader, ByVal enterpriseId As Integer, ByVal branchId As Integer) As EmployeeRecord
        Dim accountOb As Decimal = Convert.ToDecimal(reader("AccountOB"))

        Return New EmployeeRecord With {
            .AccountId = Convert.ToInt32(reader("Id")),
            .EnterpriseId = enterpriseId,
            .BranchId = branchId,
            .Name = Convert.ToString(reader("Name")),
            .UrduName = Convert.ToString(reader("UrduName")),
            .ContactPerson = Convert.ToString(reader("ContactPerson")),
            .ContactNo = Convert.ToString(reader("CPContactNo")),
            .CnicNo = Convert.ToString(reader("CNICNo")),
            .PhoneNo = Convert.ToString(reader("PhoneNo")),
            .MobileNo = Convert.ToString(reader("MobileNo")),
            .EmailAddress = Convert.ToString(reader("EmailAddress")),
            .Address = Convert.ToString(reader("Address")),
            .MasterCategoryId = Convert.ToInt32(reader("MasterCategoryId")),
            .CategoryName = Convert.ToString(reader("CategoryName")),
            .EmployeeCategory = Convert.ToString(reader("EmployeeCategory")),
            .OpeningBalance = Math.Abs(accountOb),
            .BalanceSide = If(accountOb < 0D, "Cr", "Dr"),
            .BasicSalary = Convert.ToDecimal(reader("BasicSalary")),
            .FuelAllowance = Convert.ToDecimal(reader("FuelAllowance")),
            .MobileAllowance = Convert.ToDecimal(reader("MobileAllowance")),
            .IsInactive = Convert.ToBoolean(reader("Inactive"))
        }
    End Function

    ''' <summary>
    ''' The side is compared without case, so "cr" also means credit; Nothing or any other text
    ''' leaves the amount positive.
    ''' </summary>
    Private Function NormalizeOpeningBalance(ByVal openingBalance As Decimal, ByVal balanceSide As String) As Decimal
        Dim amount As Decimal = Math.Abs(openingBalance)
        Return If(String.Equals(balanceSide, "Cr", StringComparison.OrdinalIgnoreCase), amount * -1D, amount)
    End Function

    ''' <summary>
    ''' Blank, whitespace-only or Nothing text becomes a database NULL; anything else is stored
    ''' trimmed.
    ''' </summary>
    Private Function NullIfEmpty(ByVal value As String) As Object
        If String.IsNullOrWhiteSpace(value) Then
            Return DBNull.Value
        End If

        Return value.Trim()
    End Function
End Class
