' Reads and writes fixed asset rows in the FixedAssets table, with each data query scoped to the
' current user's enterprise and branch. EnsureSchema adds the detail and audit columns when they
' are absent, so it has to have run before the reads and writes that name those columns. Both
' reads turn rows into records through MapRecord. Save either updates an existing row or inserts
' one under an id from GetNextId, and both paths bind values through FillParameters. Delete only
' flags a row as deleted, and the reads skip flagged rows. Every method opens and disposes its own
' connection from DatabaseFactory.
Imports System.Data.SqlClient

Public Class FixedAssetRegisterRepository

    ''' <summary>
    ''' COL_LENGTH returns NULL only for a missing column, so each ALTER runs just once and the
    ''' batch can be called again without harm. The NOT NULL columns (Cost, LoginId and ModifiedBy)
    ''' get named defaults of 0, so rows already in the table can take the new column.
    ''' </summary>
    Public Sub EnsureSchema()
        Using connection As SqlConnection = DatabaseFactory.CreateConnection(),
              command As New SqlCommand("IF COL_LENGTH('dbo.FixedAssets', 'AssetCode') IS NULL " &
                                        "BEGIN ALTER TABLE dbo.FixedAssets ADD AssetCode nvarchar(50) NULL; END " &
                                        "IF COL_LENGTH('dbo.FixedAssets', 'PurchaseDate') IS NULL " &
                                        "BEGIN ALTER TABLE dbo.FixedAssets ADD PurchaseDate datetime NULL; END " &
                                        "IF COL_LENGTH('dbo.FixedAssets', 'Cost') IS NULL " &
                                        "BEGIN ALTER TABLE dbo.FixedAssets ADD Cost decimal(18,2) NOT NULL CONSTRAINT DF_FixedAssets_Cost DEFAULT(0); END " &
                                        "IF COL_LENGTH('dbo.FixedAssets', 'Remarks') IS NULL " &
                                        "BEGIN ALTER TABLE dbo.FixedAssets ADD Remarks nvarchar(500) NULL; END " &
                                        "IF COL_LENGTH('dbo.FixedAssets', 'LoginId') IS NULL " &
                                        "BEGIN ALTER TABLE dbo.FixedAssets ADD LoginId int NOT NULL CONSTRAINT DF_FixedAssets_LoginId DEFAULT(0); END " &
                                        "IF COL_LENGTH('dbo.FixedAssets', 'EntryTime') IS NULL " &
                                        "BEGIN ALTER TABLE dbo.FixedAssets ADD EntryTime datetime NULL; END " &
                                        "IF COL_LENGTH('dbo.FixedAssets', 'ModifiedBy') IS NULL " &
                                        "BEGIN ALTER TABLE dbo.FixedAssets ADD ModifiedBy int NOT NULL CONSTRAINT DF_FixedAssets_ModifiedBy DEFAULT(0); END " &
                                        "IF COL_LENGTH('dbo.FixedAssets', 'ModifiedTime') IS NULL " &
                                        "BEGIN ALTER TABLE dbo.FixedAssets ADD ModifiedTime datetime NULL; END", connection)
            connection.Open()
            command.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Returns the non-deleted assets of the user's enterprise and branch, sorted by name, or an
    ''' empty list when there are none. The ISNULL wrappers hand MapRecord an empty string or 0 in
    ''' place of NULL for code, cost, remarks and audit ids, while the three dates stay nullable.
    ''' </summary>
    Public Function GetAssets(ByVal currentUser As UserIdentity) As List(Of FixedAssetRegisterRecord)
        Dim records As New List(Of FixedAssetRegisterRecord)()

        Using connection As SqlConnection = DatabaseFactory.CreateConnection(),
              command As New SqlCommand("SELECT Id, ISNULL(AssetCode, '') AS AssetCode, Name, PurchaseDate, ISNULL(Cost, 0) AS Cost, " &
                                        "ISNULL(Remarks, '') AS Remarks, ISNULL(LoginId, 0) AS LoginId, EntryTime, " &
                                        "ISNULL(ModifiedBy, 0) AS ModifiedBy, ModifiedTime " &
                                        "FROM FixedAssets WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId " &
                                        "AND ISNULL(Deleted, 0) = 0 ORDER BY Name", connection)
            command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
            command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)

            connection.Open()

            ' The reader is disposed before the connection, and each row is mapped while the
            ' reader is still positioned on it.
            Using reader As SqlDataReader = command.ExecuteReader()
                While reader.Read()
                    records.Add(MapRecord(reader))
                End While
            End Using
        End Using

        Return records
    End Function

    ''' <summary>
    ''' Returns Nothing when no row in the user's scope has this id, or when the matching row is
    ''' soft-deleted, so callers must check for Nothing before using the result.
    ''' </summary>
    Public Function GetAsset(ByVal currentUser As UserIdentity, ByVal assetId As Integer) As FixedAssetRegisterRecord
        Using connection As SqlConnection = DatabaseFactory.CreateConnection(),
              command As New SqlCommand("SELECT TOP 1 Id, ISNULL(AssetCode, '') AS AssetCode, Name, PurchaseDate, ISNULL(Cost, 0) AS Cost, " &
                                        "ISNULL(Remarks, '') AS Remarks, ISNULL(LoginId, 0) AS LoginId, EntryTime, " &
                                        "ISNULL(ModifiedBy, 0) AS ModifiedBy, ModifiedTime " &
                                        "FROM FixedAssets WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId " &
                                        "AND Id = @Id AND ISNULL(Deleted, 0) = 0", connection)
            command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
            command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
            command.Parameters.AddWithValue("@Id", assetId)

            connection.Open()

            Using reader As SqlDataReader = command.ExecuteReader()
                ' A false Read means the filtered query found no row.
                If Not reader.Read() Then
                    Return Nothing
                End If

                Return MapRecord(reader)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' An Id above zero selects the UPDATE path, and 0 or a negative Id selects the INSERT path.
    ''' The UPDATE also resets Deleted to 0, so saving the id of a soft-deleted asset brings it
    ''' back. It leaves LoginId and EntryTime alone, which keeps the original creator and entry
    ''' time.
    ''' </summary>
    Public Function Save(ByVal currentUser As UserIdentity, ByVal record As FixedAssetRegisterRecord) As Integer
        If record.Id > 0 Then
            Using connection As SqlConnection = DatabaseFactory.CreateConnection(),
                  command As New SqlCommand("UPDATE FixedAssets SET AssetCode = @AssetCode, Name = @Name, PurchaseDate = @PurchaseDate, " &
                                            "Cost = @Cost, Remarks = @Remarks, ModifiedBy = @ModifiedBy, ModifiedTime = @ModifiedTime, " &
                                            "Deleted = 0 " &
                                            "WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND Id = @Id", connection)
                ' Passing False means the creator parameters are not added, and the UPDATE does
                ' not use them.
                FillParameters(command, currentUser, record, False)
                connection.Open()
                command.ExecuteNonQuery()
            End Using

            Return record.Id
        End If

        ' The id is fetched on its own connection before the insert runs. For example, if the
        ' highest Id in this branch is 7, the new asset gets 8.
        Dim newId As Integer = GetNextId(currentUser)

        Using connection As SqlConnection = DatabaseFactory.CreateConnection(),
              insertCommand As New SqlCommand("INSERT INTO FixedAssets (EnterpriseId, BranchId, Id, Name, Deleted, AssetCode, PurchaseDate, Cost, Remarks, LoginId, EntryTime, ModifiedBy, ModifiedTime) " &
                                             "VALUES (@EnterpriseId, @BranchId, @Id, @Name, 0, @AssetCode, @PurchaseDate, @Cost, @Remarks, @LoginId, @EntryTime, @ModifiedBy, @ModifiedTime)", connection)
            ' The new id is written back into the caller's record before binding, so @Id carries
            ' it and the caller sees the assigned id afterwards.
            record.Id = newId
            FillParameters(insertCommand, currentUser, record, True)
            connection.Open()
            insertCommand.ExecuteNonQuery()
        End Using

        Return newId
    End Function

    ''' <summary>
    ''' Soft delete: the row stays in the table with Deleted = 1 and fresh modifier fields, and
    ''' GetAssets and GetAsset then leave it out.
    ''' </summary>
    Public Sub Delete(ByVal currentUser As UserIdentity, ByVal assetId As Integer)
        Using connection As SqlConnection = DatabaseFactory.CreateConnection(),
              command As New SqlCommand("UPDATE FixedAssets SET Deleted = 1, ModifiedBy = @ModifiedBy, ModifiedTime = @ModifiedTime " &
                                        "WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND Id = @Id", connection)
            command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
            command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
            command.Parameters.AddWithValue("@Id", assetId)
            command.Parameters.AddWithValue("@ModifiedBy", currentUser.UserId)
            command.Parameters.AddWithValue("@ModifiedTime", DateTime.Now)
            connection.Open()
            command.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' MAX(Id) + 1 within the enterprise and branch, with ISNULL making the first asset of an empty
    ''' branch 0 + 1 = 1. Soft-deleted rows still count toward MAX because there is no Deleted
    ''' filter, so their ids are not handed out again.
    ''' </summary>
    Private Function GetNextId(ByVal currentUser As UserIdentity) As Integer
        Using connection As SqlConnection = DatabaseFactory.CreateConnection(),
              command As New SqlCommand("SELECT ISNULL(MAX(Id), 0) + 1 FROM FixedAssets WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId", connection)
            command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
            command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
            connection.Open()
            Return Convert.ToInt32(command.ExecuteScalar())
        End Using
    End Function

    ''' <summary>
    ''' Text fields that are blank or whitespace are stored as NULL, and other text is trimmed. Name
    ''' is trimmed without a check, so record.Name must not be Nothing. ModifiedBy and ModifiedTime
    ''' are set on inserts too, so a new row starts with its creator as its modifier.
    ''' </summary>
    Private Sub FillParameters(ByVal command As SqlCommand, ByVal currentUser As UserIdentity, ByVal record As FixedAssetRegisterRecord, ByVal isInsert As Boolean)
        command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
        command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
        command.Parameters.AddWithValue("@Id", record.Id)
        ' Casting DBNull.Value to Object gives both branches of If a common type.
        command.Parameters.AddWithValue("@AssetCode", If(Not String.IsNullOrWhiteSpace(record.AssetCode), record.AssetCode.Trim(), CType(DBNull.Value, Object)))
        command.Parameters.AddWithValue("@Name", record.Name.Trim())
        ' A PurchaseDate with no value is sent as NULL rather than a default date.
        command.Parameters.AddWithValue("@PurchaseDate", If(record.PurchaseDate.HasValue, CType(record.PurchaseDate.Value, Object), CType(DBNull.Value, Object)))
        command.Parameters.AddWithValue("@Cost", record.Cost)
        command.Parameters.AddWithValue("@Remarks", If(Not String.IsNullOrWhiteSpace(record.Remarks), record.Remarks.Trim(), CType(DBNull.Value, Object)))
        command.Parameters.AddWithValue("@ModifiedBy", currentUser.UserId)
        command.Parameters.AddWithValue("@ModifiedTime", DateTime.Now)

        ' Only inserts bind the creator columns. This matches the INSERT text, which names
        ' @LoginId and @EntryTime where the UPDATE does not.
        If isInsert Then
            command.Parameters.AddWithValue("@LoginId", currentUser.UserId)
            command.Parameters.AddWithValue("@EntryTime", DateTime.Now)
        End If
    End Sub

    ''' <summary>
    ''' Expects the column aliases produced by the two SELECTs above. It maps LoginId to
    ''' CreatedByLoginId, EntryTime to CreatedOn, ModifiedBy to ModifiedByLoginId and ModifiedTime
    ''' to ModifiedOn. The date columns are not wrapped in ISNULL, so each one is checked for DBNull
    ''' and becomes an empty Date? when NULL.
    ''' </summary>
    Private Function MapRecord(ByVal reader As SqlDataReader) As FixedAssetRegisterRecord
        Return New FixedAssetRegisterRecord With {
            .Id = Convert.ToInt32(reader("Id")),
            .AssetCode = Convert.ToString(reader("AssetCode")),
            .Name = Convert.ToString(reader("Name")),
            .PurchaseDate = If(reader("PurchaseDate") Is DBNull.Value, CType(Nothing, Date?), Convert.ToDateTime(reader("PurchaseDate"))),
            .Cost = Convert.ToDecimal(reader("Cost")),
            .Remarks = Convert.ToString(reader("Remarks")),
            .CreatedByLoginId = Convert.ToInt32(reader("LoginId")),
            .CreatedOn = If(reader("EntryTime") Is DBNull.Value, CType(Nothing, Date?), Convert.ToDateTime(reader("EntryTime"))),
            .ModifiedByLoginId = Convert.ToInt32(reader("ModifiedBy")),
            .ModifiedOn = If(reader("ModifiedTime") Is DBNull.Value, CType(Nothing, Date?), Convert.ToDateTime(reader("ModifiedTime")))
        }
    End Function

End Class
