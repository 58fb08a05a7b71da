' Reads and writes a product catalog of families and their variants in SQL Server, with every
' query scoped to one enterprise id. Each public method gets its own connection from
' DatabaseFactory, runs one parameterized command and maps the rows into ProductFamilyRecord,
' ProductVariantRecord or LookupOption objects. Variants are rows of the Products table linked by
' ProductFamilyId, and SaveVariant copies the family's description, category, group, subgroup and
' company into each product row, so SaveFamily on its own leaves those copies unchanged. Both
' saves are upserts that check for the row on the same open connection before choosing UPDATE or
' INSERT. New ids come from separate MAX+1 queries that the caller must put on the record before
' saving. Deletion is soft (Deleted = 1), and most reads filter Deleted = 0.
Imports System
Imports System.Collections.Generic
Imports System.Data.SqlClient

''' <summary>
''' Holds no fields, so no state is kept between calls; each method opens and disposes its own
''' connection.
''' </summary>
Public Class ProductCatalogRepository
    ''' <summary>
    ''' Returns live families ordered by name, each with VariantCount from the LEFT JOIN, so a
    ''' family with no live variants still appears with a count of 0 because COUNT(p.Id) skips the
    ''' NULL product columns.
    ''' </summary>
    Public Function GetFamilies(enterpriseId As Integer, searchTerm As String) As List(Of ProductFamilyRecord)
        Dim sql As String = "SELECT pf.FamilyId, pf.EnterpriseId, pf.FamilyName, pf.Description, pf.Category, pf.GroupId, pf.SubGroupId, pf.CompanyId, pf.EntryTime, pf.ModifiedTime, COUNT(p.Id) AS VariantCount FROM ProductFamilies pf LEFT JOIN Products p ON p.EnterpriseId = pf.EnterpriseId AND p.ProductFamilyId = pf.FamilyId AND p.Deleted = 0 WHERE pf.EnterpriseId = @EnterpriseId AND pf.Deleted = 0 "
        ' The search filter runs in WHERE, before GROUP BY, so it also changes VariantCount: with
        ' variants Red and Blue under family Shirt, the term "red" keeps only the Red row and
        ' gives VariantCount 1, while a match on the family name keeps every joined row.
        If Not String.IsNullOrWhiteSpace(searchTerm) Then
            sql &= "AND (pf.FamilyName LIKE @SearchTerm OR pf.Description LIKE @SearchTerm OR p.Name LIKE @SearchTerm OR ISNULL(p.VariantName, '') LIKE @SearchTerm OR ISNULL(p.Barcode, '') LIKE @SearchTerm OR ISNULL(p.ProductCode, '') LIKE @SearchTerm OR ISNULL(p.VariantCode, '') LIKE @SearchTerm) "
        End If
        ' Every non-aggregated pf column must be listed in GROUP BY for SQL Server to accept the
        ' SELECT list.
        sql &= "GROUP BY pf.FamilyId, pf.EnterpriseId, pf.FamilyName, pf.Description, pf.Category, pf.GroupId, pf.SubGroupId, pf.CompanyId, pf.EntryTime, pf.ModifiedTime ORDER BY pf.FamilyName"

        Dim records As New List(Of ProductFamilyRecord)()
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                If Not String.IsNullOrWhiteSpace(searchTerm) Then
                    ' The term is trimmed and wrapped in % so LIKE matches it anywhere in the
                    ' column; the parameter is only added when the SQL above contains @SearchTerm.
                    command.Parameters.AddWithValue("@SearchTerm", "%" & searchTerm.Trim() & "%")
                End If
                connection.Open()
                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        ' Convert.ToString turns a NULL Description into an empty string, while
                        ' the integer columns must be non-NULL because Convert.ToInt32 rejects
                        ' DBNull; only ModifiedTime is mapped to a nullable value.
                        records.Add(New ProductFamilyRecord() With {
                            .FamilyId = Convert.ToInt32(reader("FamilyId")),
                            .EnterpriseId = Convert.ToInt32(reader("EnterpriseId")),
                            .FamilyName = Convert.ToString(reader("FamilyName")),
                            .Description = Convert.ToString(reader("Description")),
                            .CategoryId = Convert.ToInt32(reader("Category")),
                            .GroupId = Convert.ToInt32(reader("GroupId")),
                            .SubGroupId = Convert.ToInt32(reader("SubGroupId")),
                            .CompanyId = Convert.ToInt32(reader("CompanyId")),
                            .VariantCount = Convert.ToInt32(reader("VariantCount")),
                            .EntryTime = Convert.ToDateTime(reader("EntryTime")),
                            .ModifiedTime = If(reader("ModifiedTime") Is DBNull.Value, Nothing, CType(Convert.ToDateTime(reader("ModifiedTime")), DateTime?))
                        })
                    End While
                End Using
            End Using
        End Using

        Return records
    End Function

    ''' <summary>
    ''' Returns Nothing when the family is missing or soft-deleted; VariantCount is not filled here
    ''' and keeps its default.
    ''' </summary>
    Public Function GetFamily(enterpriseId As Integer, familyId As Integer) As ProductFamilyRecord
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT TOP 1 FamilyId, EnterpriseId, FamilyName, Description, Category, GroupId, SubGroupId, CompanyId, EntryTime, ModifiedTime FROM ProductFamilies WHERE EnterpriseId = @EnterpriseId AND FamilyId = @FamilyId AND Deleted = 0", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@FamilyId", familyId)
                connection.Open()
                Using reader As SqlDataReader = command.ExecuteReader()
                    ' Returning from inside the Using blocks still disposes the reader, command
                    ' and connection.
                    If Not reader.Read() Then
                        Return Nothing
                    End If

                    Return New ProductFamilyRecord() With {
                        .FamilyId = Convert.ToInt32(reader("FamilyId")),
                        .EnterpriseId = Convert.ToInt32(reader("EnterpriseId")),
                        .FamilyName = Convert.ToString(reader("FamilyName")),
                        .Description = Convert.ToString(reader("Description")),
                        .CategoryId = Convert.ToInt32(reader("Category")),
                        .GroupId = Convert.ToInt32(reader("GroupId")),
                        .SubGroupId = Convert.ToInt32(reader("SubGroupId")),
                        .CompanyId = Convert.ToInt32(reader("CompanyId")),
                        .EntryTime = Convert.ToDateTime(reader("EntryTime")),
                        .ModifiedTime = If(reader("ModifiedTime") Is DBNull.Value, Nothing, CType(Convert.ToDateTime(reader("ModifiedTime")), DateTime?))
                    }
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Orders by VariantSortOrder and then by Id, so variants with equal sort orders still come
    ''' back in a fixed order.
    ''' </summary>
    Public Function GetVariants(enterpriseId As Integer, familyId As Integer) As List(Of ProductVariantRecord)
        Dim variants As New List(Of ProductVariantRecord)()
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            ' The ISNULL defaults mean a NULL IsServiceItem reads as false, a NULL TrackInventory
            ' as true, and the alternate-sale columns as empty or 0, so MapProductVariant's
            ' conversions don't meet DBNull for those columns.
            Using command As New SqlCommand("SELECT Id, ProductFamilyId, VariantName, VariantCode, Barcode, ProductTaxPercent, PurchasePrice, SalePrice, CurrentDiscountPER, CurrentDiscount, NetSalePrice, MarketSalePrice, MinimumStockLimit, UnitOfMeasure, ISNULL(IsServiceItem, 0) AS IsServiceItem, ISNULL(TrackInventory, 1) AS TrackInventory, ISNULL(AlternateSaleUnit, '') AS AlternateSaleUnit, ISNULL(AlternateSaleQty, 0) AS AlternateSaleQty, ISNULL(AlternateSalePrice, 0) AS AlternateSalePrice, Status, Expirable, IsPrimaryVariant, VariantSortOrder, Deleted FROM Products WHERE EnterpriseId = @EnterpriseId AND ProductFamilyId = @FamilyId AND Deleted = 0 ORDER BY VariantSortOrder, Id", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@FamilyId", familyId)
                connection.Open()
                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        variants.Add(MapProductVariant(reader))
                    End While
                End Using
            End Using
        End Using
        Return variants
    End Function

    ''' <summary>
    ''' Unlike the other variant reads, this has no Deleted filter, so a soft-deleted variant is
    ''' still returned, with Deleted set to true.
    ''' </summary>
    Public Function GetVariant(enterpriseId As Integer, productId As Integer) As ProductVariantRecord
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT TOP 1 Id, ProductFamilyId, VariantName, VariantCode, Barcode, ProductTaxPercent, PurchasePrice, SalePrice, CurrentDiscountPER, CurrentDiscount, NetSalePrice, MarketSalePrice, MinimumStockLimit, UnitOfMeasure, ISNULL(IsServiceItem, 0) AS IsServiceItem, ISNULL(TrackInventory, 1) AS TrackInventory, ISNULL(AlternateSaleUnit, '') AS AlternateSaleUnit, ISNULL(AlternateSaleQty, 0) AS AlternateSaleQty, ISNULL(AlternateSalePrice, 0) AS AlternateSalePrice, Status, Expirable, IsPrimaryVariant, VariantSortOrder, Deleted FROM Products WHERE EnterpriseId = @EnterpriseId AND Id = @ProductId", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@ProductId", productId)
                connection.Open()
                Using reader As SqlDataReader = command.ExecuteReader()
                    If Not reader.Read() Then
                        Return Nothing
                    End If

                    Return MapProductVariant(reader)
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Like the other two lookups, the list starts with an Id 0 "Select" entry ahead of the rows.
    ''' </summary>
    Public Function GetGroups(enterpriseId As Integer) As List(Of LookupOption)
        Return GetLookupOptions("ProductGroups", enterpriseId)
    End Function

    Public Function GetSubGroups(enterpriseId As Integer) As List(Of LookupOption)
        Return GetLookupOptions("ProductSubGroups", enterpriseId)
    End Function

    Public Function GetCompanies(enterpriseId As Integer) As List(Of LookupOption)
        Return GetLookupOptions("Companies", enterpriseId)
    End Function

    ''' <summary>
    ''' Computes MAX+1 per enterprise, with ISNULL giving 1 when the enterprise has no families;
    ''' with ids 3 and 7 present it returns 8. Soft-deleted rows are counted, so their ids aren't
    ''' handed out again.
    ''' </summary>
    Public Function GetNextFamilyId(enterpriseId As Integer) As Integer
        Return GetNextInteger("SELECT ISNULL(MAX(FamilyId), 0) + 1 FROM ProductFamilies WHERE EnterpriseId = @EnterpriseId", enterpriseId)
    End Function

    ''' <summary>
    ''' Same MAX+1 rule over Products, including soft-deleted rows; the value is only a suggestion
    ''' until SaveVariant inserts a row with it.
    ''' </summary>
    Public Function GetNextProductId(enterpriseId As Integer) As Integer
        Return GetNextInteger("SELECT ISNULL(MAX(Id), 0) + 1 FROM Products WHERE EnterpriseId = @EnterpriseId", enterpriseId)
    End Function

    ''' <summary>
    ''' Uses the reverse of GetVariants' ordering, so it returns the last item that GetVariants
    ''' would list, or Nothing when the family has no live variants.
    ''' </summary>
    Public Function GetLastVariantForFamily(enterpriseId As Integer, familyId As Integer) As ProductVariantRecord
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT TOP 1 Id, ProductFamilyId, VariantName, VariantCode, Barcode, ProductTaxPercent, PurchasePrice, SalePrice, CurrentDiscountPER, CurrentDiscount, NetSalePrice, MarketSalePrice, MinimumStockLimit, UnitOfMeasure, ISNULL(IsServiceItem, 0) AS IsServiceItem, ISNULL(TrackInventory, 1) AS TrackInventory, ISNULL(AlternateSaleUnit, '') AS AlternateSaleUnit, ISNULL(AlternateSaleQty, 0) AS AlternateSaleQty, ISNULL(AlternateSalePrice, 0) AS AlternateSalePrice, Status, Expirable, IsPrimaryVariant, VariantSortOrder, Deleted FROM Products WHERE EnterpriseId = @EnterpriseId AND ProductFamilyId = @FamilyId AND Deleted = 0 ORDER BY VariantSortOrder DESC, Id DESC", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@FamilyId", familyId)
                connection.Open()
                Using reader As SqlDataReader = command.ExecuteReader()
                    If Not reader.Read() Then
                        Return Nothing
                    End If

                    Return MapProductVariant(reader)
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Supplies SequenceNumberHelper.GetNextMissingLong with the sorted, distinct numeric barcodes
    ''' at or above startingNumber, a callback that binds the two parameters, and startingNumber
    ''' itself. The connection is passed unopened.
    ''' </summary>
    Public Function GetNextBarcodeNumber(enterpriseId As Integer, startingNumber As Long) As Long
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            ' NOT LIKE '%[^0-9]%' drops any barcode containing a non-digit, and TRY_CONVERT also
            ' drops digit strings too long for BIGINT. Leading zeros are ignored by the
            ' conversion, so "0123" and "123" both yield 123 and DISTINCT keeps one.
            Return SequenceNumberHelper.GetNextMissingLong(
                connection,
                "SELECT DISTINCT TRY_CONVERT(BIGINT, Barcode) AS BarcodeNumber " &
                "FROM Products " &
                "WHERE EnterpriseId = @EnterpriseId " &
                "AND Deleted = 0 " &
                "AND Barcode IS NOT NULL " &
                "AND Barcode <> '' " &
                "AND Barcode NOT LIKE '%[^0-9]%' " &
                "AND TRY_CONVERT(BIGINT, Barcode) IS NOT NULL " &
                "AND TRY_CONVERT(BIGINT, Barcode) >= @StartingNumber " &
                "ORDER BY TRY_CONVERT(BIGINT, Barcode)",
                Sub(command)
                    ' These parameters are added by the helper through this callback, because the
                    ' helper creates the command.
                    command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                    command.Parameters.AddWithValue("@StartingNumber", startingNumber)
                End Sub,
                startingNumber
            )
        End Using
    End Function

    ''' <summary>
    ''' Picks the digit width for generated barcodes: the shortest length among live, digit-only
    ''' barcodes that start with 0 and are worth at least startingNumber, but never fewer digits
    ''' than startingNumber has.
    ''' </summary>
    Public Function GetAutoBarcodeWidth(enterpriseId As Integer, startingNumber As Long) As Integer
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(
                "SELECT ISNULL(MIN(LEN(Barcode)), 0) " &
                "FROM Products " &
                "WHERE EnterpriseId = @EnterpriseId " &
                "AND Deleted = 0 " &
                "AND Barcode IS NOT NULL " &
                "AND Barcode <> '' " &
                "AND Barcode NOT LIKE '%[^0-9]%' " &
                "AND Barcode LIKE '0%' " &
                "AND TRY_CONVERT(BIGINT, Barcode) IS NOT NULL " &
                "AND TRY_CONVERT(BIGINT, Barcode) >= @StartingNumber",
                connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@StartingNumber", startingNumber)
                connection.Open()

                ' With startingNumber 1000 this is 4. A stored "000001500" gives a stored width of
                ' 9 and a result of 9, and if there are no zero-led barcodes, ISNULL yields 0 and
                ' the result is 4.
                Dim minimumWidth As Integer = startingNumber.ToString().Length
                ' MIN over no rows is NULL, and ISNULL turns it into 0, so the scalar is always an
                ' integer.
                Dim storedWidth As Integer = Convert.ToInt32(command.ExecuteScalar())
                Return Math.Max(minimumWidth, storedWidth)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Tests for another live family with exactly this name; excluding familyId lets an edited
    ''' family keep its own name, and passing an id no family has checks against all of them.
    ''' </summary>
    Public Function FamilyNameExists(enterpriseId As Integer, familyName As String, familyId As Integer) As Boolean
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT TOP 1 1 FROM ProductFamilies WHERE EnterpriseId = @EnterpriseId AND FamilyName = @FamilyName AND FamilyId <> @FamilyId AND Deleted = 0", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@FamilyName", familyName)
                command.Parameters.AddWithValue("@FamilyId", familyId)
                connection.Open()
                ' ExecuteScalar returns Nothing when the query yields no row, so a non-Nothing
                ' result means a match exists.
                Return command.ExecuteScalar() IsNot Nothing
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Same pattern as FamilyNameExists: a live product other than productId with this barcode.
    ''' Barcodes of soft-deleted products don't count.
    ''' </summary>
    Public Function BarcodeExists(enterpriseId As Integer, barcode As String, productId As Integer) As Boolean
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT TOP 1 1 FROM Products WHERE EnterpriseId = @EnterpriseId AND Barcode = @Barcode AND Id <> @ProductId AND Deleted = 0", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@Barcode", barcode)
                command.Parameters.AddWithValue("@ProductId", productId)
                connection.Open()
                Return command.ExecuteScalar() IsNot Nothing
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Upserts a family keyed by EnterpriseId and FamilyId; it doesn't touch the family fields
    ''' already copied into Products rows.
    ''' </summary>
    Public Sub SaveFamily(productFamily As ProductFamilyRecord)
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            connection.Open()

            Dim commandText As String
            ' FamilyExists ignores Deleted, so saving the id of a soft-deleted family updates that
            ' row and sets Deleted back to 0 instead of inserting a duplicate key.
            If FamilyExists(connection, productFamily.EnterpriseId, productFamily.FamilyId) Then
                ' The UPDATE leaves CreatedByLoginId and EntryTime unchanged; their parameters are
                ' still added below but only the INSERT uses them.
                commandText = "UPDATE ProductFamilies SET FamilyName = @FamilyName, Description = @Description, Category = @Category, GroupId = @GroupId, SubGroupId = @SubGroupId, CompanyId = @CompanyId, Deleted = 0, ModifiedTime = @ModifiedTime WHERE EnterpriseId = @EnterpriseId AND FamilyId = @FamilyId"
            Else
                commandText = "INSERT INTO ProductFamilies (EnterpriseId, FamilyId, FamilyName, Description, Category, GroupId, SubGroupId, CompanyId, Deleted, CreatedByLoginId, EntryTime, ModifiedTime) VALUES (@EnterpriseId, @FamilyId, @FamilyName, @Description, @Category, @GroupId, @SubGroupId, @CompanyId, 0, @CreatedByLoginId, @EntryTime, @ModifiedTime)"
            End If

            Using command As New SqlCommand(commandText, connection)
                command.Parameters.AddWithValue("@EnterpriseId", productFamily.EnterpriseId)
                command.Parameters.AddWithValue("@FamilyId", productFamily.FamilyId)
                command.Parameters.AddWithValue("@FamilyName", productFamily.FamilyName)
                ' NullIfEmpty stores a blank description as NULL and trims any other value.
                command.Parameters.AddWithValue("@Description", CObj(NullIfEmpty(productFamily.Description)))
                command.Parameters.AddWithValue("@Category", productFamily.CategoryId)
                command.Parameters.AddWithValue("@GroupId", productFamily.GroupId)
                command.Parameters.AddWithValue("@SubGroupId", productFamily.SubGroupId)
                command.Parameters.AddWithValue("@CompanyId", productFamily.CompanyId)
                command.Parameters.AddWithValue("@CreatedByLoginId", productFamily.CreatedByLoginId)
                command.Parameters.AddWithValue("@EntryTime", productFamily.EntryTime)
                ' ModifiedTime is always the web server's local clock at save time; the record's
                ' own ModifiedTime is ignored.
                command.Parameters.AddWithValue("@ModifiedTime", DateTime.Now)
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Recomputes the discount and net price on the caller's productVariant before writing, so the
    ''' caller sees the stored values afterwards. With SalePrice 250 and 10%, DiscountAmount is
    ''' 25.00 and NetSalePrice 225.00.
    ''' </summary>
    Public Sub SaveVariant(enterpriseId As Integer, productFamily As ProductFamilyRecord, productVariant As ProductVariantRecord)
        ' Math.Round defaults to round-half-to-even: SalePrice 1.25 at 10% gives 0.125, which
        ' rounds to 0.12, and NetSalePrice becomes 1.13.
        productVariant.DiscountAmount = Math.Round((productVariant.SalePrice * productVariant.DiscountPercent) / 100D, 2)
        productVariant.NetSalePrice = Math.Round(productVariant.SalePrice - productVariant.DiscountAmount, 2)

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            connection.Open()

            Dim commandText As String
            ' ProductExists returns false for an id of 0 or less without querying, and it ignores
            ' Deleted, so a soft-deleted product id is updated and revived. The INSERT stores
            ' ProductId as Id, so a new variant needs its id set, for example from
            ' GetNextProductId.
            If ProductExists(connection, enterpriseId, productVariant.ProductId) Then
                commandText = "UPDATE Products SET Name = @Name, Description = @Description, ProductCode = @ProductCode, Barcode = @Barcode, Category = @Category, GroupId = @GroupId, SubGroupId = @SubGroupId, CompanyId = @CompanyId, ProductTaxPercent = @ProductTaxPercent, PurchasePrice = @PurchasePrice, SalePrice = @SalePrice, CurrentDiscountPER = @DiscountPercent, CurrentDiscount = @DiscountAmount, NetSalePrice = @NetSalePrice, MaximumDiscountPer = @MaximumDiscountPer, MarketSalePrice = @MarketSalePrice, MinimumStockLimit = @MinimumStockLimit, UnitOfMeasure = @UnitOfMeasure, IsServiceItem = @IsServiceItem, TrackInventory = @TrackInventory, AlternateSaleUnit = @AlternateSaleUnit, AlternateSaleQty = @AlternateSaleQty, AlternateSalePrice = @AlternateSalePrice, Status = @Status, Expirable = @Expirable, Deleted = 0, ProductFamilyId = @ProductFamilyId, VariantName = @VariantName, VariantCode = @VariantCode, IsPrimaryVariant = @IsPrimaryVariant, VariantSortOrder = @VariantSortOrder WHERE EnterpriseId = @EnterpriseId AND Id = @ProductId"
            Else
                commandText = "INSERT INTO Products (EnterpriseId, Id, Name, Description, ProductCode, Barcode, Category, GroupId, SubGroupId, CompanyId, ProductTaxPercent, PurchasePrice, SalePrice, CurrentDiscountPER, CurrentDiscount, NetSalePrice, MaximumDiscountPer, MarketSalePrice, MinimumStockLimit, UnitOfMeasure, IsServiceItem, TrackInventory, AlternateSaleUnit, AlternateSaleQty, AlternateSalePrice, Status, Expirable, Deleted, ProductFamilyId, VariantName, VariantCode, IsPrimaryVariant, VariantSortOrder) VALUES (@EnterpriseId, @ProductId, @Name, @Description, @ProductCode, @Barcode, @Category, @GroupId, @SubGroupId, @CompanyId, @ProductTaxPercent, @PurchasePrice, @SalePrice, @DiscountPercent, @DiscountAmount, @NetSalePrice, @MaximumDiscountPer, @MarketSalePrice, @MinimumStockLimit, @UnitOfMeasure, @IsServiceItem, @TrackInventory, @AlternateSaleUnit, @AlternateSaleQty, @AlternateSalePrice, @Status, @Expirable, 0, @ProductFamilyId, @VariantName, @VariantCode, @IsPrimaryVariant, @VariantSortOrder)"
            End If

            Using command As New SqlCommand(commandText, connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@ProductId", productVariant.ProductId)
                ' The Name column holds the combined family and variant name; changing a family
                ' name later only reaches a product's Name when that variant is saved again.
                command.Parameters.AddWithValue("@Name", BuildLegacyProductName(productFamily.FamilyName, productVariant.VariantName))
                command.Parameters.AddWithValue("@Description", CObj(NullIfEmpty(productFamily.Description)))
                ' VariantCode is written to both ProductCode and VariantCode, blank becoming NULL
                ' in both.
                command.Parameters.AddWithValue("@ProductCode", CObj(NullIfEmpty(productVariant.VariantCode)))
                ' The barcode is stored as given, without trimming or blank-to-NULL conversion,
                ' unlike the text fields around it.
                command.Parameters.AddWithValue("@Barcode", productVariant.Barcode)
                command.Parameters.AddWithValue("@Category", productFamily.CategoryId)
                command.Parameters.AddWithValue("@GroupId", productFamily.GroupId)
                command.Parameters.AddWithValue("@SubGroupId", productFamily.SubGroupId)
                command.Parameters.AddWithValue("@CompanyId", productFamily.CompanyId)
                ' A missing tax percent is stored as NULL, which MapProductVariant reads back as
                ' Nothing.
                command.Parameters.AddWithValue("@ProductTaxPercent", If(productVariant.TaxPercent.HasValue, CObj(productVariant.TaxPercent.Value), DBNull.Value))
                command.Parameters.AddWithValue("@PurchasePrice", productVariant.PurchasePrice)
                command.Parameters.AddWithValue("@SalePrice", productVariant.SalePrice)
                command.Parameters.AddWithValue("@DiscountPercent", productVariant.DiscountPercent)
                command.Parameters.AddWithValue("@DiscountAmount", productVariant.DiscountAmount)
                command.Parameters.AddWithValue("@NetSalePrice", productVariant.NetSalePrice)
                ' MaximumDiscountPer is always written as 0, on updates as well as inserts.
                command.Parameters.AddWithValue("@MaximumDiscountPer", 0D)
                command.Parameters.AddWithValue("@MarketSalePrice", productVariant.MarketSalePrice)
                command.Parameters.AddWithValue("@MinimumStockLimit", productVariant.MinimumStockLimit)
                command.Parameters.AddWithValue("@UnitOfMeasure", CObj(NullIfEmpty(productVariant.UnitOfMeasure)))
                command.Parameters.AddWithValue("@IsServiceItem", productVariant.IsServiceItem)
                command.Parameters.AddWithValue("@TrackInventory", productVariant.TrackInventory)
                command.Parameters.AddWithValue("@AlternateSaleUnit", CObj(NullIfEmpty(productVariant.AlternateSaleUnit)))
                command.Parameters.AddWithValue("@AlternateSaleQty", productVariant.AlternateSaleQty)
                command.Parameters.AddWithValue("@AlternateSalePrice", productVariant.AlternateSalePrice)
                command.Parameters.AddWithValue("@Status", productVariant.StatusId)
                command.Parameters.AddWithValue("@Expirable", productVariant.Expirable)
                command.Parameters.AddWithValue("@ProductFamilyId", productFamily.FamilyId)
                command.Parameters.AddWithValue("@VariantName", productVariant.VariantName)
                command.Parameters.AddWithValue("@VariantCode", CObj(NullIfEmpty(productVariant.VariantCode)))
                command.Parameters.AddWithValue("@IsPrimaryVariant", productVariant.IsPrimaryVariant)
                command.Parameters.AddWithValue("@VariantSortOrder", productVariant.VariantSortOrder)
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Refuses deletion when any Invoice11 row for this enterprise references the product,
    ''' returning the message through reason; otherwise reason is set to Nothing and the result is
    ''' true. It doesn't check that the product exists.
    ''' </summary>
    Public Function CanDeleteVariant(enterpriseId As Integer, productId As Integer, ByRef reason As String) As Boolean
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT TOP 1 1 FROM Invoice11 WHERE EnterpriseId = @EnterpriseId AND ProductId = @ProductId", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@ProductId", productId)
                connection.Open()
                If command.ExecuteScalar() IsNot Nothing Then
                    reason = "Cannot delete this variant because related invoice records exist."
                    Return False
                End If
            End Using
        End Using

        reason = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Only flags the row, leaving it in place. This doesn't call CanDeleteVariant, so that check
    ''' has to be made by the caller first. Afterwards the row drops out of the live reads and
    ''' BarcodeExists, but GetNextProductId still counts its id.
    ''' </summary>
    Public Sub SoftDeleteVariant(enterpriseId As Integer, productId As Integer)
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("UPDATE Products SET Deleted = 1 WHERE EnterpriseId = @EnterpriseId AND Id = @ProductId", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@ProductId", productId)
                connection.Open()
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Maps the table name to one of three fixed SQL strings, so the name is never concatenated
    ''' into SQL; any other name throws before a connection is opened.
    ''' </summary>
    Private Function GetLookupOptions(tableName As String, enterpriseId As Integer) As List(Of LookupOption)
        Dim sql As String
        Select Case tableName
            Case "ProductGroups"
                sql = "SELECT Id, Name FROM ProductGroups WHERE EnterpriseId = @EnterpriseId AND Deleted = 0 ORDER BY Name"
            Case "ProductSubGroups"
                sql = "SELECT Id, Name FROM ProductSubGroups WHERE EnterpriseId = @EnterpriseId AND Deleted = 0 ORDER BY Name"
            Case "Companies"
                sql = "SELECT Id, Name FROM Companies WHERE EnterpriseId = @EnterpriseId AND Deleted = 0 ORDER BY Name"
            Case Else
                Throw New InvalidOperationException("Unsupported lookup table.")
        End Select

        Dim options As New List(Of LookupOption)()
        ' The placeholder with Id 0 is always first, so a list is never empty even when the table
        ' has no live rows.
        options.Add(New LookupOption() With {.Id = 0, .Name = "Select"})

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                connection.Open()
                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        options.Add(New LookupOption() With {
                            .Id = Convert.ToInt32(reader("Id")),
                            .Name = Convert.ToString(reader("Name"))
                        })
                    End While
                End Using
            End Using
        End Using

        Return options
    End Function

    Private Function GetNextInteger(sql As String, enterpriseId As Integer) As Integer
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                connection.Open()
                Dim value As Object = command.ExecuteScalar()
                Return Convert.ToInt32(value)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Runs on the caller's already-open connection and, unlike the reads, ignores Deleted, so any
    ''' row with this key counts.
    ''' </summary>
    Private Function FamilyExists(connection As SqlConnection, enterpriseId As Integer, familyId As Integer) As Boolean
        Using command As New SqlCommand("SELECT TOP 1 1 FROM ProductFamilies WHERE EnterpriseId = @EnterpriseId AND FamilyId = @FamilyId", connection)
            command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
            command.Parameters.AddWithValue("@FamilyId", familyId)
            Return command.ExecuteScalar() IsNot Nothing
        End Using
    End Function

    ''' <summary>
    ''' Also uses the caller's open connection; ids of 0 or less are treated as new without a
    ''' database round trip.
    ''' </summary>
    Private Function ProductExists(connection As SqlConnection, enterpriseId As Integer, productId As Integer) As Boolean
        If productId <= 0 Then
            Return False
        End If

        Using command As New SqlCommand("SELECT TOP 1 1 FROM Products WHERE EnterpriseId = @EnterpriseId AND Id = @ProductId", connection)
            command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
            command.Parameters.AddWithValue("@ProductId", productId)
            Return command.ExecuteScalar() IsNot Nothing
        End Using
    End Function

    ''' <summary>
    ''' Expects the column set shared by the three variant SELECTs. Convert.ToString turns NULL
    ''' VariantName, VariantCode, Barcode or UnitOfMeasure into an empty string, while the numeric
    ''' and flag columns not wrapped in ISNULL must be non-NULL for the conversions to succeed.
    ''' </summary>
    Private Function MapProductVariant(reader As SqlDataReader) As ProductVariantRecord
        Return New ProductVariantRecord() With {
            .ProductId = Convert.ToInt32(reader("Id")),
            .ProductFamilyId = Convert.ToInt32(reader("ProductFamilyId")),
            .VariantName = Convert.ToString(reader("VariantName")),
            .VariantCode = Convert.ToString(reader("VariantCode")),
            .Barcode = Convert.ToString(reader("Barcode")),
            .TaxPercent = If(reader("ProductTaxPercent") Is DBNull.Value, Nothing, CType(Convert.ToDecimal(reader("ProductTaxPercent")), Decimal?)),
            .PurchasePrice = Convert.ToDecimal(reader("PurchasePrice")),
            .SalePrice = Convert.ToDecimal(reader("SalePrice")),
            .DiscountPercent = Convert.ToDecimal(reader("CurrentDiscountPER")),
            .DiscountAmount = Convert.ToDecimal(reader("CurrentDiscount")),
            .NetSalePrice = Convert.ToDecimal(reader("NetSalePrice")),
            .MarketSalePrice = Convert.ToDecimal(reader("MarketSalePrice")),
            .MinimumStockLimit = Convert.ToDecimal(reader("MinimumStockLimit")),
            .UnitOfMeasure = Convert.ToString(reader("UnitOfMeasure")),
            .IsServiceItem = Convert.ToBoolean(reader("IsServiceItem")),
            .TrackInventory = Convert.ToBoolean(reader("TrackInventory")),
            .AlternateSaleUnit = Convert.ToString(reader("AlternateSaleUnit")),
            .AlternateSaleQty = Convert.ToDecimal(reader("AlternateSaleQty")),
            .AlternateSalePrice = Convert.ToDecimal(reader("AlternateSalePrice")),
            .StatusId = Convert.ToInt32(reader("Status")),
            .Expirable = Convert.ToBoolean(reader("Expirable")),
            .IsPrimaryVariant = Convert.ToBoolean(reader("IsPrimaryVariant")),
            .VariantSortOrder = Convert.ToInt32(reader("VariantSortOrder")),
            .Deleted = Convert.ToBoolean(reader("Deleted"))
        }
    End Function

    ''' <summary>
    ''' Gives "Shirt - Red" for family "Shirt" and variant "Red", but just "Shirt" when the variant
    ''' name is blank or equals the family name ignoring case and surrounding spaces, as with "
    ''' shirt ". familyName must not be Nothing because it is trimmed unconditionally.
    ''' </summary>
    Private Function BuildLegacyProductName(familyName As String, variantName As String) As String
        If String.IsNullOrWhiteSpace(variantName) OrElse String.Equals(familyName.Trim(), variantName.Trim(), StringComparison.OrdinalIgnoreCase) Then
            Return familyName.Trim()
        End If

        Return familyName.Trim() & " - " & variantName.Trim()
    End Function

    ''' <summary>
    ''' Returns Object so callers can pass the result straight to AddWithValue: DBNull.Value for
    ''' Nothing, empty or whitespace, otherwise the trimmed text.
    ''' </summary>
    Private Function NullIfEmpty(value As String) As Object
        If String.IsNullOrWhiteSpace(value) Then
            Return DBNull.Value
        End If

        Return value.Trim()
    End Function
End Class
