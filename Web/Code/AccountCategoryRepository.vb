' Reads and writes account categories in AccountMasterCategories, always scoped to one enterprise
' and branch pair. Every read goes through MapRecord, which copies the caller's enterprise and
' branch onto each record because the select lists do not return those columns. Rows are
' soft-deleted: Delete sets Deleted=1, the reads skip such rows, and Save clears the flag again
' when it updates a row. Save takes an id from GetNextCategoryId when the record has none, then
' chooses UPDATE or INSERT through Exists on one opened connection, and both statements get their
' values from FillParameters.
Imports System.Data.SqlClient

Public Class AccountCategoryRepository

    Public Function GetCategories(enterpriseId As Integer, branchId As Integer, includeInactive As Boolean, entityArea As String) As List(Of AccountCategoryRecord)
        ' A null area becomes empty, and trimming plus upper-casing lets " customer " match
        ' CUSTOMER; any other value, empty included, adds no area condition, so every category is
        ' returned.
        Dim filter As String = If(entityArea, String.Empty).Trim().ToUpperInvariant()
        Dim query As String =
            "SELECT Id, CategoryName, AppliesToCustomer, AppliesToSupplier, AppliesToEmployee, IsSalesPerson, Inactive, LoginId, EntryTime " &
            "FROM AccountMasterCategories " &
            "WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND Deleted=0 "

        ' Only one applies-to flag is tested per call, so a category flagged for both customers
        ' and suppliers appears under either filter.
        If filter = "CUSTOMER" Then
            query &= "AND AppliesToCustomer=1 "
        ElseIf filter = "SUPPLIER" Then
            query &= "AND AppliesToSupplier=1 "
        ElseIf filter = "EMPLOYEE" Then
            query &= "AND AppliesToEmployee=1 "
        End If

        ' When inactive rows are included, callers can tell them apart through IsInactive on each
        ' record.
        If Not includeInactive Then
            query &= "AND Inactive=0 "
        End If

        ' The ordering is appended last so it follows every WHERE condition added above.
        query &= "ORDER BY CategoryName"

        Dim results As New List(Of AccountCategoryRecord)()

        Using conn As SqlConnection = DatabaseFactory.CreateConnection()
            Using cmd As New SqlCommand(query, conn)
                cmd.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                cmd.Parameters.AddWithValue("@BranchId", branchId)

                conn.Open()

                Using reader As SqlDataReader = cmd.ExecuteReader()
                    While reader.Read()
                        results.Add(MapRecord(reader, enterpriseId, branchId))
                    End While
                End Using
            End Using
        End Using

        Return results
    End Function

    Public Function GetCategory(enterpriseId As Integer, branchId As Integer, categoryId As Integer) As AccountCategoryRecord
        Using conn As SqlConnection = DatabaseFactory.CreateConnection()
            Using cmd As New SqlCommand("SELECT TOP 1 Id, CategoryName, AppliesToCustomer, AppliesToSupplier, AppliesToEmployee, IsSalesPerson, Inactive, LoginId, EntryTime FROM AccountMasterCategories WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND Id=@Id AND Deleted=0", conn)
                cmd.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                cmd.Parameters.AddWithValue("@BranchId", branchId)
                cmd.Parameters.AddWithValue("@Id", categoryId)

                conn.Open()

                Using reader As SqlDataReader = cmd.ExecuteReader()
                    ' A missing id, or an id whose row is soft-deleted, returns Nothing instead of
                    ' throwing.
                    If Not reader.Read() Then
                        Return Nothing
                    End If

                    Return MapRecord(reader, enterpriseId, branchId)
                End Using
            End Using
        End Using
    End Function

    Public Function GetNextCategoryId(enterpriseId As Integer, branchId As Integer) As Integer
        Using conn As SqlConnection = DatabaseFactory.CreateConnection()
            ' The next id is the maximum plus one within the enterprise and branch, with
            ' soft-deleted rows counted because Deleted is not filtered. With ids 1, 2 and 5 it
            ' returns 6, and an empty scope returns 1.
            Using cmd As New SqlCommand("SELECT ISNULL(MAX(Id),0)+1 FROM AccountMasterCategories WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId", conn)
                cmd.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                cmd.Parameters.AddWithValue("@BranchId", branchId)

                conn.Open()

                Return Convert.ToInt32(cmd.ExecuteScalar())
            End Using
        End Using
    End Function

    Public Function NameExists(enterpriseId As Integer, branchId As Integer, categoryName As String, categoryId As Integer) As Boolean
        Using conn As SqlConnection = DatabaseFactory.CreateConnection()
            ' Id<>@Id excludes the category being edited, so keeping its own name is not a clash;
            ' an id that no row has checks the name against every live category in the scope.
            Using cmd As New SqlCommand("SELECT TOP 1 1 FROM AccountMasterCategories WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND CategoryName=@CategoryName AND Id<>@Id AND Deleted=0", conn)
                cmd.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                cmd.Parameters.AddWithValue("@BranchId", branchId)
                cmd.Parameters.AddWithValue("@CategoryName", categoryName)
                cmd.Parameters.AddWithValue("@Id", categoryId)

                conn.Open()

                ' ExecuteScalar gives Nothing when no row matches and 1 when any row does.
                Return cmd.ExecuteScalar() IsNot Nothing
            End Using
        End Using
    End Function

    Public Sub Save(record As AccountCategoryRecord)
        ' An id of zero or below marks a new category; the id is written onto the record itself,
        ' so the caller sees it after Save returns.
        If record.CategoryId <= 0 Then
            record.CategoryId = GetNextCategoryId(record.EnterpriseId, record.BranchId)
        End If

        Using conn As SqlConnection = DatabaseFactory.CreateConnection()
            conn.Open()

            ' Exists ignores Deleted, so a soft-deleted row with this id is updated and revived
            ' instead of getting a second row inserted with the same key.
            If Exists(conn, record.EnterpriseId, record.BranchId, record.CategoryId) Then
                Using cmd As New SqlCommand(
                    "UPDATE AccountMasterCategories SET " &
                    "CategoryName=@CategoryName, " &
                    "AppliesToCustomer=@AppliesToCustomer, " &
                    "AppliesToSupplier=@AppliesToSupplier, " &
                    "AppliesToEmployee=@AppliesToEmployee, " &
                    "IsSalesPerson=@IsSalesPerson, " &
                    "Inactive=@Inactive, " &
                    "LoginId=@LoginId, " &
                    "EntryTime=@EntryTime, " &
                    "Deleted=0 " &
                    "WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND Id=@Id", conn)
                    FillParameters(cmd, record)
                    cmd.ExecuteNonQuery()
                End Using
            Else
                Using cmd As New SqlCommand(
                    "INSERT INTO AccountMasterCategories " &
                    "(EnterpriseId, BranchId, Id, CategoryName, AppliesToCustomer, AppliesToSupplier, AppliesToEmployee, IsSalesPerson, Inactive, LoginId, EntryTime, Deleted) " &
                    "VALUES (@EnterpriseId, @BranchId, @Id, @CategoryName, @AppliesToCustomer, @AppliesToSupplier, @AppliesToEmployee, @IsSalesPerson, @Inactive, @LoginId, @EntryTime, 0)", conn)
                    FillParameters(cmd, record)
                    cmd.ExecuteNonQuery()
                End Using
            End If
        End Using
    End Sub

    Public Sub Delete(enterpriseId As Integer, branchId As Integer, categoryId As Integer)
        Using conn As SqlConnection = DatabaseFactory.CreateConnection()
            Using cmd As New SqlCommand("UPDATE AccountMasterCategories SET Deleted=1 WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND Id=@Id", conn)
                cmd.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                cmd.Parameters.AddWithValue("@BranchId", branchId)
                cmd.Parameters.AddWithValue("@Id", categoryId)

                conn.Open()
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Uses the caller's already opened connection and neither opens nor closes it.
    ''' </summary>
    Private Function Exists(connection As SqlConnection, enterpriseId As Integer, branchId As Integer, categoryId As Integer) As Boolean
        Using cmd As New SqlCommand("SELECT TOP 1 1 FROM AccountMasterCategories WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND Id=@Id", connection)
            cmd.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
            cmd.Parameters.AddWithValue("@BranchId", branchId)
            cmd.Parameters.AddWithValue("@Id", categoryId)

            Return cmd.ExecuteScalar() IsNot Nothing
        End Using
    End Function

    Private Shared Sub FillParameters(command As SqlCommand, record As AccountCategoryRecord)
        command.Parameters.AddWithValue("@EnterpriseId", record.EnterpriseId)
        command.Parameters.AddWithValue("@BranchId", record.BranchId)
        command.Parameters.AddWithValue("@Id", record.CategoryId)
        command.Parameters.AddWithValue("@CategoryName", record.CategoryName)
        command.Parameters.AddWithValue("@AppliesToCustomer", record.AppliesToCustomer)
        command.Parameters.AddWithValue("@AppliesToSupplier", record.AppliesToSupplier)
        command.Parameters.AddWithValue("@AppliesToEmployee", record.AppliesToEmployee)
        command.Parameters.AddWithValue("@IsSalesPerson", record.IsSalesPerson)
        command.Parameters.AddWithValue("@Inactive", record.IsInactive)
        command.Parameters.AddWithValue("@LoginId", record.CreatedByLoginId)
        ' A missing EntryTime is stamped with the web server's local time at save; the record's
        ' own EntryTime stays Nothing.
        command.Parameters.AddWithValue("@EntryTime", If(record.EntryTime.HasValue, CType(record.EntryTime.Value, Object), CType(DateTime.Now, Object)))
    End Sub

    ''' <summary>
    ''' The reader must already be positioned on a row. Enterprise and branch come from the
    ''' arguments, not the row, and a DBNull EntryTime becomes Nothing.
    ''' </summary>
    Private Shared Function MapRecord(reader As SqlDataReader, enterpriseId As Integer, branchId As Integer) As AccountCategoryRecord
        Dim record As New AccountCategoryRecord() With {
            .CategoryId = Convert.ToInt32(reader("Id")),
            .EnterpriseId = enterpriseId,
            .BranchId = branchId,
            .CategoryName = Convert.ToString(reader("CategoryName")),
            .AppliesToCustomer = Convert.ToBoolean(reader("AppliesToCustomer")),
            .AppliesToSupplier = Convert.ToBoolean(reader("AppliesToSupplier")),
            .AppliesToEmployee = Convert.ToBoolean(reader("AppliesToEmployee")),
            .IsSalesPerson = Convert.ToBoolean(reader("IsSalesPerson")),
            .IsInactive = Convert.ToBoolean(reader("Inactive")),
            .CreatedByLoginId = Convert.ToInt32(reader("LoginId")),
            .EntryTime = If(reader("EntryTime") Is DBNull.Value, CType(Nothing, DateTime?), Convert.ToDateTime(reader("EntryTime")))
        }

        Return record
    End Function

End Class
