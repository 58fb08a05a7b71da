' Reads and writes expense rows that are always scoped by enterprise and branch, and hides removed
' rows through a Deleted flag instead of removing them. Reads attach a category name through an
' OUTER APPLY that prefers the category row from the expense's own branch. A missing category
' comes back as id 0 with an empty name. Save is an upsert keyed by enterprise, branch and a
' caller-supplied Id, for which GetNextId offers the next free number. Each public method opens
' and disposes its own connection, so no call depends on another having run first.
Imports System.Data.SqlClient

Public Class ExpenseRepository
    ''' <summary>
    ''' Returns the live expenses of one branch ordered by name, or an empty list when there are
    ''' none; MapExpense takes the enterprise and branch from these arguments because the query does
    ''' not select them.
    ''' </summary>
    Public Function GetExpenses(enterpriseId As Integer, branchId As Integer) As List(Of ExpenseRecord)
        Dim items As New List(Of ExpenseRecord)()

        Using connection = DatabaseFactory.CreateConnection()
            ' Categories are keyed by enterprise and Id and may exist in several branches, so the
            ' apply sorts the expense's own branch first, then the lowest BranchId, and TOP 1
            ' keeps one name per expense; e.g. category 5 in branches 1 and 3 names a branch-3
            ' expense from branch 3 and a branch-2 expense from branch 1.
            Using command As New SqlCommand("SELECT e.Id, e.Name, ISNULL(e.ExpenseCategoryId, 0) AS ExpenseCategoryId, ISNULL(c.Name, '') AS ExpenseCategoryName FROM Expenses e OUTER APPLY (SELECT TOP 1 ec.Name FROM ExpenseCategories ec WHERE ec.EnterpriseId = e.EnterpriseId AND ec.Id = e.ExpenseCategoryId AND ec.Deleted = 0 ORDER BY CASE WHEN ec.BranchId = e.BranchId THEN 0 ELSE 1 END, ec.BranchId) c WHERE e.EnterpriseId = @EnterpriseId AND e.BranchId = @BranchId AND e.Deleted = 0 ORDER BY e.Name", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@BranchId", branchId)
                connection.Open()

                Using reader = command.ExecuteReader()
                    While reader.Read()
                        items.Add(MapExpense(reader, enterpriseId, branchId))
                    End While
                End Using
            End Using
        End Using

        Return items
    End Function

    ''' <summary>
    ''' Returns Nothing when no live expense has this id in the branch, so a soft-deleted row reads
    ''' as absent.
    ''' </summary>
    Public Function GetExpense(enterpriseId As Integer, branchId As Integer, id As Integer) As ExpenseRecord
        Using connection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT TOP 1 e.Id, e.Name, ISNULL(e.ExpenseCategoryId, 0) AS ExpenseCategoryId, ISNULL(c.Name, '') AS ExpenseCategoryName FROM Expenses e OUTER APPLY (SELECT TOP 1 ec.Name FROM ExpenseCategories ec WHERE ec.EnterpriseId = e.EnterpriseId AND ec.Id = e.ExpenseCategoryId AND ec.Deleted = 0 ORDER BY CASE WHEN ec.BranchId = e.BranchId THEN 0 ELSE 1 END, ec.BranchId) c WHERE e.EnterpriseId = @EnterpriseId AND e.BranchId = @BranchId AND e.Id = @Id AND e.Deleted = 0", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@BranchId", branchId)
                command.Parameters.AddWithValue("@Id", id)
                connection.Open()

                Using reader = command.ExecuteReader()
                    If reader.Read() Then
                        Return MapExpense(reader, enterpriseId, branchId)
                    End If
                End Using
            End Using
        End Using

        Return Nothing
    End Function

    ''' <summary>
    ''' Lists each live category id once for the branch's lookup. ROW_NUMBER ranks copies of the
    ''' same Id with the same branch preference as the expense reads and keeps rank 1; e.g. id 5 in
    ''' branches 1 and 3, queried for branch 3, yields branch 3's name.
    ''' </summary>
    Public Function GetExpenseCategories(enterpriseId As Integer, branchId As Integer) As List(Of LookupItemRecord)
        Dim items As New List(Of LookupItemRecord)()

        Using connection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT Id, Name FROM (SELECT Id, Name, ROW_NUMBER() OVER (PARTITION BY Id ORDER BY CASE WHEN BranchId = @BranchId THEN 0 ELSE 1 END, BranchId) AS RowPriority FROM ExpenseCategories WHERE EnterpriseId = @EnterpriseId AND Deleted = 0) categories WHERE RowPriority = 1 ORDER BY Name", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@BranchId", branchId)
                connection.Open()

                Using reader = command.ExecuteReader()
                    While reader.Read()
                        items.Add(New LookupItemRecord With {
                            .Id = Convert.ToInt32(reader("Id")),
                            .Name = Convert.ToString(reader("Name"))
                        })
                    End While
                End Using
            End Using
        End Using

        Return items
    End Function

    ''' <summary>
    ''' True when another live expense in the same branch already uses the trimmed name; pass the
    ''' edited record's id to exclude it, or an id no row has to check against all rows. Name must
    ''' not be Nothing because Trim is called on it, and case sensitivity follows the column's
    ''' collation.
    ''' </summary>
    Public Function NameExists(enterpriseId As Integer, branchId As Integer, name As String, id As Integer) As Boolean
        Using connection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT TOP 1 1 FROM Expenses WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND Name = @Name AND Id <> @Id AND Deleted = 0", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@BranchId", branchId)
                command.Parameters.AddWithValue("@Name", name.Trim())
                command.Parameters.AddWithValue("@Id", id)
                connection.Open()
                ' ExecuteScalar yields Nothing when the query returns no row, which is what turns
                ' "no match" into False.
                Return command.ExecuteScalar() IsNot Nothing
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Returns the branch's highest Id plus one, or 1 when the branch has no rows; e.g. a maximum
    ''' of 7 gives 8. Deleted rows are not filtered out, so their ids are still counted and are not
    ''' handed out again.
    ''' </summary>
    Public Function GetNextId(enterpriseId As Integer, branchId As Integer) As Integer
        Using connection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT ISNULL(MAX(Id), 0) + 1 FROM Expenses WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@BranchId", branchId)
                connection.Open()
                Return Convert.ToInt32(command.ExecuteScalar())
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Upserts one expense; record.Name must not be Nothing because FillParameters trims it.
    ''' </summary>
    Public Sub Save(record As ExpenseRecord)
        Using connection = DatabaseFactory.CreateConnection()
            connection.Open()

            ' Exists ignores the Deleted flag, so a soft-deleted row with this key is updated and
            ' revived instead of a second row being inserted with the same key.
            If Exists(connection, record.EnterpriseId, record.BranchId, record.Id) Then
                Using command As New SqlCommand("UPDATE Expenses SET Name = @Name, ExpenseCategoryId = @ExpenseCategoryId, Deleted = 0 WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND Id = @Id", connection)
                    FillParameters(command, record)
                    command.ExecuteNonQuery()
                End Using
            Else
                Using command As New SqlCommand("INSERT INTO Expenses (EnterpriseId, BranchId, Id, Name, ExpenseCategoryId, Deleted) VALUES (@EnterpriseId, @BranchId, @Id, @Name, @ExpenseCategoryId, 0)", connection)
                    FillParameters(command, record)
                    command.ExecuteNonQuery()
                End Using
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Soft-deletes by setting the flag: the row stays, reads skip it, GetNextId still counts its
    ''' id, and a later Save with the same id revives it. A key that matches nothing updates no row
    ''' and raises no error.
    ''' </summary>
    Public Sub Delete(enterpriseId As Integer, branchId As Integer, id As Integer)
        Using connection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("UPDATE Expenses SET Deleted = 1 WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND Id = @Id", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@BranchId", branchId)
                command.Parameters.AddWithValue("@Id", id)
                connection.Open()
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Runs on the caller's already opened connection, so Save makes one round of open and close
    ''' for both the check and the write.
    ''' </summary>
    Private Function Exists(connection As SqlConnection, enterpriseId As Integer, branchId As Integer, id As Integer) As Boolean
        Using command As New SqlCommand("SELECT TOP 1 1 FROM Expenses WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND Id = @Id", connection)
            command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
            command.Parameters.AddWithValue("@BranchId", branchId)
            command.Parameters.AddWithValue("@Id", id)
            Return command.ExecuteScalar() IsNot Nothing
        End Using
    End Function

    ''' <summary>
    ''' Shared by the UPDATE and the INSERT, so both statements must use exactly these parameter
    ''' names; the name is stored trimmed to match the trimmed comparison in NameExists.
    ''' </summary>
    Private Sub FillParameters(command As SqlCommand, record As ExpenseRecord)
        command.Parameters.AddWithValue("@EnterpriseId", record.EnterpriseId)
        command.Parameters.AddWithValue("@BranchId", record.BranchId)
        command.Parameters.AddWithValue("@Id", record.Id)
        command.Parameters.AddWithValue("@Name", record.Name.Trim())
        command.Parameters.AddWithValue("@ExpenseCategoryId", record.ExpenseCategoryId)
    End Sub

    ''' <summary>
    ''' Enterprise and branch come from the arguments rather than the row. ISNULL in the queries
    ''' makes a missing category arrive here as 0 and an empty string, never DBNull.
    ''' </summary>
    Private Function MapExpense(reader As SqlDataReader, enterpriseId As Integer, branchId As Integer) As ExpenseRecord
        Return New ExpenseRecord With {
            .EnterpriseId = enterpriseId,
            .BranchId = branchId,
            .Id = Convert.ToInt32(reader("Id")),
            .Name = Convert.ToString(reader("Name")),
            .ExpenseCategoryId = Convert.ToInt32(reader("ExpenseCategoryId")),
            .ExpenseCategoryName = Convert.ToString(reader("ExpenseCategoryName"))
        }
    End Function
End Class
