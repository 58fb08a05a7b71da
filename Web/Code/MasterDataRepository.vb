' Reads and writes simple Id/Name master data tables whose table name, branch scoping and optional
' abbreviation column come from a MasterDataDefinition, so one repository serves every table of
' that shape. Each public method gets its own connection from DatabaseFactory and builds its SQL
' by appending the branch filter and abbreviation column only when the definition asks for them,
' adding @BranchId under the same condition. Rows are never physically removed: Delete sets
' Deleted = 1, reads skip such rows, and Save on an existing key clears the flag again.
' NameExists, GetNextId and CanDelete are separate checks that Save and Delete do not call
' themselves.
Imports System.Data.SqlClient

Public Class MasterDataRepository
    ''' <summary>
    ''' Returns all live rows for the enterprise, and for the branch when the table is branch
    ''' scoped, sorted by Name; the list is empty when nothing matches.
    ''' </summary>
    Public Function GetRecords(definition As MasterDataDefinition, enterpriseId As Integer, branchId As Integer) As List(Of MasterDataRecord)
        Dim records As New List(Of MasterDataRecord)()
        ' ISNULL turns a NULL abbreviation into an empty string so the reader never yields DBNull,
        ' and the column is selected only when the definition has it, matching the guarded read of
        ' reader("Abbreviation") below.
        Dim sql As String = "SELECT Id, Name" & If(definition.HasAbbreviation, ", ISNULL(Abbreviation, '') AS Abbreviation", String.Empty) & " FROM " & definition.TableName & " WHERE EnterpriseId = @EnterpriseId" & If(definition.HasBranchScope, " AND BranchId = @BranchId", String.Empty) & " AND Deleted = 0 ORDER BY Name"

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                If definition.HasBranchScope Then
                    command.Parameters.AddWithValue("@BranchId", branchId)
                End If

                connection.Open()
                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        ' EnterpriseId and BranchId are copied from the arguments rather than read
                        ' from the row, so branchId is stored on each record even for tables
                        ' without branch scope.
                        records.Add(New MasterDataRecord() With {
                            .EnterpriseId = enterpriseId,
                            .BranchId = branchId,
                            .Id = Convert.ToInt32(reader("Id")),
                            .Name = Convert.ToString(reader("Name")),
                            .Abbreviation = If(definition.HasAbbreviation, Convert.ToString(reader("Abbreviation")), String.Empty)
                        })
                    End While
                End Using
            End Using
        End Using

        Return records
    End Function

    ''' <summary>
    ''' Returns Nothing when no live row matches, which also covers rows that are soft-deleted or
    ''' that belong to another enterprise or branch.
    ''' </summary>
    Public Function GetRecord(definition As MasterDataDefinition, enterpriseId As Integer, branchId As Integer, id As Integer) As MasterDataRecord
        Dim sql As String = "SELECT TOP 1 Id, Name" & If(definition.HasAbbreviation, ", ISNULL(Abbreviation, '') AS Abbreviation", String.Empty) & " FROM " & definition.TableName & " WHERE EnterpriseId = @EnterpriseId" & If(definition.HasBranchScope, " AND BranchId = @BranchId", String.Empty) & " AND Id = @Id AND Deleted = 0"

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                If definition.HasBranchScope Then
                    command.Parameters.AddWithValue("@BranchId", branchId)
                End If
                command.Parameters.AddWithValue("@Id", id)

                connection.Open()
                Using reader As SqlDataReader = command.ExecuteReader()
                    ' Returning from inside the Using blocks still disposes the reader, command
                    ' and connection.
                    If Not reader.Read() Then
                        Return Nothing
                    End If

                    Return New MasterDataRecord() With {
                        .EnterpriseId = enterpriseId,
                        .BranchId = branchId,
                        .Id = Convert.ToInt32(reader("Id")),
                        .Name = Convert.ToString(reader("Name")),
                        .Abbreviation = If(definition.HasAbbreviation, Convert.ToString(reader("Abbreviation")), String.Empty)
                    }
                End Using
            End Using
        End Using
    End Function

    Public Function NameExists(definition As MasterDataDefinition, enterpriseId As Integer, branchId As Integer, name As String, id As Integer) As Boolean
        Dim sql As String = "SELECT TOP 1 1 FROM " & definition.TableName & " WHERE EnterpriseId = @EnterpriseId" & If(definition.HasBranchScope, " AND BranchId = @BranchId", String.Empty) & " AND Name = @Name AND Id <> @Id AND Deleted = 0"

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                If definition.HasBranchScope Then
                    command.Parameters.AddWithValue("@BranchId", branchId)
                End If
                command.Parameters.AddWithValue("@Name", name.Trim())
                command.Parameters.AddWithValue("@Id", id)

                connection.Open()
                ' SELECT TOP 1 1 yields a row only when a match exists, and ExecuteScalar returns
                ' Nothing when there are no rows.
                Return command.ExecuteScalar() IsNot Nothing
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Returns one more than the highest Id in the scope, counting soft-deleted rows because there
    ''' is no Deleted filter, so a deleted Id is not handed out again. Example: Ids 1, 2 and 7 (7
    ''' deleted) give 8; an empty scope gives ISNULL(NULL, 0) + 1 = 1.
    ''' </summary>
    Public Function GetNextId(definition As MasterDataDefinition, enterpriseId As Integer, branchId As Integer) As Integer
        Dim sql As String = "SELECT ISNULL(MAX(Id), 0) + 1 FROM " & definition.TableName & " WHERE EnterpriseId = @EnterpriseId" & If(definition.HasBranchScope, " AND BranchId = @BranchId", String.Empty)

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                If definition.HasBranchScope Then
                    command.Parameters.AddWithValue("@BranchId", branchId)
                End If

                connection.Open()
                Return Convert.ToInt32(command.ExecuteScalar())
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Inserts or updates by the key of enterprise, branch when scoped, and Id. The connection is
    ''' opened here and shared because Exists, InsertRecord and UpdateRecord expect an already open
    ''' connection and never open it themselves.
    ''' </summary>
    Public Sub Save(definition As MasterDataDefinition, record As MasterDataRecord)
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            connection.Open()
            ' Exists ignores the Deleted flag, so a soft-deleted row with the same key is updated
            ' and restored instead of being inserted a second time.
            If Exists(definition, connection, record.EnterpriseId, record.BranchId, record.Id) Then
                UpdateRecord(definition, connection, record)
            Else
                InsertRecord(definition, connection, record)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Soft delete only: it performs no dependency check of its own, and a key that matches no row
    ''' simply affects zero rows without raising an error.
    ''' </summary>
    Public Sub Delete(definition As MasterDataDefinition, enterpriseId As Integer, branchId As Integer, id As Integer)
        Dim sql As String = "UPDATE " & definition.TableName & " SET Deleted = 1 WHERE EnterpriseId = @EnterpriseId" & If(definition.HasBranchScope, " AND BranchId = @BranchId", String.Empty) & " AND Id = @Id"

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                If definition.HasBranchScope Then
                    command.Parameters.AddWithValue("@BranchId", branchId)
                End If
                command.Parameters.AddWithValue("@Id", id)

                connection.Open()
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Returns True with reason set to Nothing when Key has no dependency query or no live
    ''' dependent row exists. Otherwise it returns False with a message. Example: a ProductGroups
    ''' row referenced by a product family gives "This " &amp; DisplaySingular &amp; " is already
    ''' used in product families and cannot be deleted."
    ''' </summary>
    Public Function CanDelete(definition As MasterDataDefinition, enterpriseId As Integer, branchId As Integer, id As Integer, ByRef reason As String) As Boolean
        Dim sql As String = BuildDependencyCheckSql(definition)
        If String.IsNullOrWhiteSpace(sql) Then
            reason = Nothing
            Return True
        End If

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                If definition.HasBranchScope Then
                    command.Parameters.AddWithValue("@BranchId", branchId)
                End If
                command.Parameters.AddWithValue("@Id", id)

                connection.Open()
                ' ExecuteScalar returns Nothing when the dependency query produces no row, meaning
                ' nothing references this Id.
                Dim dependency As Object = command.ExecuteScalar()
                If dependency Is Nothing Then
                    reason = Nothing
                    Return True
                End If

                Dim label As String = Convert.ToString(dependency).Trim()
                ' Falls back to a generic phrase so the message still reads as a sentence if the
                ' label comes back blank.
                If String.IsNullOrWhiteSpace(label) Then
                    label = "existing records"
                End If

                reason = "This " & definition.DisplaySingular & " is already used in " & label & " and cannot be deleted."
                Return False
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Maps definition.Key to a query returning the label of one live dependent, using TOP 1 over a
    ''' UNION ALL when several tables are checked. Product group, subgroup and company keys filter
    ''' only by EnterpriseId, while the account and expense keys also filter by BranchId. Vouchers
    ''' and CashSessionDeposits store account Ids next to a category column, so the category literal
    ''' selects which kind of account the Id refers to.
    ''' </summary>
    Private Function BuildDependencyCheckSql(definition As MasterDataDefinition) As String
        Select Case definition.Key
            Case "ProductGroups"
                Return "SELECT TOP 1 DependencyLabel FROM (SELECT 'product families' AS DependencyLabel FROM ProductFamilies WHERE EnterpriseId=@EnterpriseId AND GroupId=@Id AND ISNULL(Deleted,0)=0 UNION ALL SELECT 'products' AS DependencyLabel FROM Products WHERE EnterpriseId=@EnterpriseId AND GroupId=@Id AND ISNULL(Deleted,0)=0) dependencies"
            Case "ProductSubGroups"
                Return "SELECT TOP 1 DependencyLabel FROM (SELECT 'product families' AS DependencyLabel FROM ProductFamilies WHERE EnterpriseId=@EnterpriseId AND SubGroupId=@Id AND ISNULL(Deleted,0)=0 UNION ALL SELECT 'products' AS DependencyLabel FROM Products WHERE EnterpriseId=@EnterpriseId AND SubGroupId=@Id AND ISNULL(Deleted,0)=0) dependencies"
            Case "Companies"
                Return "SELECT TOP 1 DependencyLabel FROM (SELECT 'product families' AS DependencyLabel FROM ProductFamilies WHERE EnterpriseId=@EnterpriseId AND CompanyId=@Id AND ISNULL(Deleted,0)=0 UNION ALL SELECT 'products' AS DependencyLabel FROM Products WHERE EnterpriseId=@EnterpriseId AND CompanyId=@Id AND ISNULL(Deleted,0)=0) dependencies"
            Case "ExpenseCategories"
                Return "SELECT TOP 1 'expenses' AS DependencyLabel FROM Expenses WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND ExpenseCategoryId=@Id AND ISNULL(Deleted,0)=0"
            Case "Expenses"
                Return "SELECT TOP 1 'payment vouchers' AS DependencyLabel FROM Vouchers WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND DrAccountCategory='Expenses' AND DrAccountId=@Id AND ISNULL(Deleted,0)=0"
            Case "CashAccounts"
                ' Vouchers is checked twice for cash accounts: the debit side is reported as
                ' customer receipts and the credit side as payment vouchers.
                Return "SELECT TOP 1 DependencyLabel FROM (SELECT 'cash sessions' AS DependencyLabel FROM CashSessions WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND CashAccountId=@Id AND ISNULL(Deleted,0)=0 UNION ALL SELECT 'cash deposits' AS DependencyLabel FROM CashSessionDeposits WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND DepositToCategory='CashAccounts' AND DepositToAccountId=@Id AND ISNULL(Deleted,0)=0 UNION ALL SELECT 'customer receipts' AS DependencyLabel FROM Vouchers WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND DrAccountCategory='CashAccounts' AND DrAccountId=@Id AND ISNULL(Deleted,0)=0 UNION ALL SELECT 'payment vouchers' AS DependencyLabel FROM Vouchers WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND CrAccountCategory='CashAccounts' AND CrAccountId=@Id AND ISNULL(Deleted,0)=0 UNION ALL SELECT 'sales invoices' AS DependencyLabel FROM Invoice01 WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND PaymentAccountId=@Id AND ISNULL(Deleted,0)=0) dependencies"
            Case "BankAccounts"
                Return "SELECT TOP 1 DependencyLabel FROM (SELECT 'bank deposits' AS DependencyLabel FROM CashSessionDeposits WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND DepositToCategory='BankAccounts' AND DepositToAccountId=@Id AND ISNULL(Deleted,0)=0 UNION ALL SELECT 'customer receipts' AS DependencyLabel FROM Vouchers WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND DrAccountCategory='BankAccounts' AND DrAccountId=@Id AND ISNULL(Deleted,0)=0 UNION ALL SELECT 'payment vouchers' AS DependencyLabel FROM Vouchers WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND CrAccountCategory='BankAccounts' AND CrAccountId=@Id AND ISNULL(Deleted,0)=0) dependencies"
            Case "FixedAssets"
                Return "SELECT TOP 1 'payment vouchers' AS DependencyLabel FROM Vouchers WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND DrAccountCategory='FixedAssets' AND DrAccountId=@Id AND ISNULL(Deleted,0)=0"
            Case "MiscellaneousCategories"
                Return "SELECT TOP 1 'payment vouchers' AS DependencyLabel FROM Vouchers WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND DrAccountCategory='MiscellaneousCategories' AND DrAccountId=@Id AND ISNULL(Deleted,0)=0"
            ' Keys without an entry yield an empty string, which CanDelete treats as always
            ' deletable without running a query.
            Case Else
                Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' Runs on the caller's open connection and, unlike the public reads, also matches soft-deleted
    ''' rows.
    ''' </summary>
    Private Function Exists(definition As MasterDataDefinition, connection As SqlConnection, enterpriseId As Integer, branchId As Integer, id As Integer) As Boolean
        Dim sql As String = "SELECT TOP 1 1 FROM " & definition.TableName & " WHERE EnterpriseId = @EnterpriseId" & If(definition.HasBranchScope, " AND BranchId = @BranchId", String.Empty) & " AND Id = @Id"
        Using command As New SqlCommand(sql, connection)
            command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
            If definition.HasBranchScope Then
                command.Parameters.AddWithValue("@BranchId", branchId)
            End If
            command.Parameters.AddWithValue("@Id", id)

            Return command.ExecuteScalar() IsNot Nothing
        End Using
    End Function

    ''' <summary>
    ''' The column list and the value list are built under the same conditions so their positions
    ''' line up; Deleted is written as the literal 0 rather than as a parameter.
    ''' </summary>
    Private Sub InsertRecord(definition As MasterDataDefinition, connection As SqlConnection, record As MasterDataRecord)
        Dim fields As String = "EnterpriseId, " & If(definition.HasBranchScope, "BranchId, ", String.Empty) & "Id, Name" & If(definition.HasAbbreviation, ", Abbreviation", String.Empty) & ", Deleted"
        Dim values As String = "@EnterpriseId, " & If(definition.HasBranchScope, "@BranchId, ", String.Empty) & "@Id, @Name" & If(definition.HasAbbreviation, ", @Abbreviation", String.Empty) & ", 0"
        Dim sql As String = "INSERT INTO " & definition.TableName & " (" & fields & ") VALUES (" & values & ")"

        Using command As New SqlCommand(sql, connection)
            FillParameters(definition, command, record)
            command.ExecuteNonQuery()
        End Using
    End Sub

    Private Sub UpdateRecord(definition As MasterDataDefinition, connection As SqlConnection, record As MasterDataRecord)
        ' Only Name, Abbreviation and Deleted change; the key columns appear only in the WHERE
        ' clause, and Deleted = 0 revives a soft-deleted row.
        Dim sql As String = "UPDATE " & definition.TableName & " SET Name = @Name" & If(definition.HasAbbreviation, ", Abbreviation = @Abbreviation", String.Empty) & ", Deleted = 0 WHERE EnterpriseId = @EnterpriseId" & If(definition.HasBranchScope, " AND BranchId = @BranchId", String.Empty) & " AND Id = @Id"
        Using command As New SqlCommand(sql, connection)
            FillParameters(definition, command, record)
            command.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Adds every parameter that the insert or update text may reference, under the same
    ''' HasBranchScope and HasAbbreviation conditions. record.Name must not be Nothing because it is
    ''' trimmed.
    ''' </summary>
    Private Sub FillParameters(definition As MasterDataDefinition, command As SqlCommand, record As MasterDataRecord)
        command.Parameters.AddWithValue("@EnterpriseId", record.EnterpriseId)
        If definition.HasBranchScope Then
            command.Parameters.AddWithValue("@BranchId", record.BranchId)
        End If
        command.Parameters.AddWithValue("@Id", record.Id)
        command.Parameters.AddWithValue("@Name", record.Name.Trim())
        If definition.HasAbbreviation Then
            ' A blank or whitespace abbreviation is stored as NULL; the DirectCast to Object gives
            ' both branches of If a common type.
            command.Parameters.AddWithValue("@Abbreviation", If(String.IsNullOrWhiteSpace(record.Abbreviation), DirectCast(DBNull.Value, Object), DirectCast(record.Abbreviation.Trim(), Object)))
        End If
    End Sub
End Class
