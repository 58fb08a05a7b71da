' Stores and reads damaged-stock entries for the current user's enterprise and branch. Each entry
' is a header row in DamageItemHeaders with numbered rows in DamageItemLines, and product rows
' from Products are looked up to build those lines. DamageItemRecord and DamageItemLineRecord
' carry the data, while DamageItemRepository opens a fresh connection from DatabaseFactory for
' each public call. GetDamage reads the header and then its lines on the same connection.
' SaveDamage either updates a header and replaces all its lines, or inserts a new header with its
' lines, inside one transaction; SoftDeleteDamage only flags the header. When isAdmin is False,
' reads and deletes are limited to rows whose LoginId equals the caller's UserId.
Imports System.Data.SqlClient

''' <summary>
''' Header of one damage entry as read back. Lines is filled only by GetDamage; GetHistory leaves it
''' Nothing.
''' </summary>
Public Class DamageItemRecord
    Public Property DamageId As Integer
    Public Property SerialId As Integer
    Public Property EntryDate As Date
    Public Property Remarks As String
    Public Property TotalAmount As Decimal
    Public Property LoginId As Integer
    Public Property LoginName As String
    Public Property CreatedOn As Nullable(Of DateTime)
    Public Property ModifiedOn As Nullable(Of DateTime)
    Public Property Lines As List(Of DamageItemLineRecord)

    ''' <summary>
    ''' Summed on demand rather than stored, and 0 when Lines is Nothing; for example, lines of 2
    ''' and 3.5 give 5.5.
    ''' </summary>
    Public ReadOnly Property TotalQty As Decimal
        Get
            Dim total As Decimal = 0D
            If Lines IsNot Nothing Then
                For Each line In Lines
                    total += line.Qty
                Next
            End If
            Return total
        End Get
    End Property
End Class

''' <summary>
''' One product row of an entry. ProductName and Barcode are filled only when lines are read back;
''' SaveDamage writes only ProductId, Qty, Rate and Amount.
''' </summary>
Public Class DamageItemLineRecord
    Public Property ProductId As Integer
    Public Property ProductName As String
    Public Property Barcode As String
    Public Property Qty As Decimal
    Public Property Rate As Decimal
    ''' <summary>
    ''' Always derived and never set directly; for example, Qty 3 at Rate 12.50 gives 37.50.
    ''' SaveDamage stores this value in the Amount column and sums it into the header total.
    ''' </summary>
    Public ReadOnly Property Amount As Decimal
        Get
            Return Qty * Rate
        End Get
    End Property
End Class

Public Class DamageItemRepository
    ''' <summary>
    ''' Returns up to 30 non-deleted products of the enterprise, sorted by name, whose name,
    ''' barcode, product code or variant code contains the trimmed keyword. Trim is called on
    ''' keyword, so it must not be Nothing. An empty keyword gives the pattern "%%", which matches
    ''' every row, so the first 30 products by name come back.
    ''' </summary>
    Public Function SearchProducts(ByVal currentUser As UserIdentity, ByVal keyword As String) As List(Of SalesProductRecord)
        Dim items As New List(Of SalesProductRecord)()
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            ' ISNULL falls back to ProductCode when VariantCode is NULL, so the record's
            ' VariantCode holds whichever code exists.
            Using command As New SqlCommand("SELECT TOP 30 Id, Name, Barcode, ISNULL(VariantCode, ProductCode) AS VariantCode, SalePrice, CurrentDiscountPER, CurrentDiscount, NetSalePrice, MarketSalePrice, PurchasePrice FROM Products WHERE EnterpriseId=@EnterpriseId AND Deleted=0 AND (Name LIKE @Search OR Barcode LIKE @Search OR ISNULL(ProductCode, '') LIKE @Search OR ISNULL(VariantCode, '') LIKE @Search) ORDER BY Name", connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                ' The wildcards are added here, so any % or _ typed by the user also act as LIKE
                ' wildcards.
                command.Parameters.AddWithValue("@Search", "%" & keyword.Trim() & "%")
                connection.Open()
                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        items.Add(New SalesProductRecord() With {
                            .ProductId = Convert.ToInt32(reader("Id")),
                            .ProductName = Convert.ToString(reader("Name")),
                            .Barcode = Convert.ToString(reader("Barcode")),
                            .VariantCode = Convert.ToString(reader("VariantCode")),
                            .SalePrice = Convert.ToDecimal(reader("SalePrice")),
                            .DiscountPercent = Convert.ToDecimal(reader("CurrentDiscountPER")),
                            .DiscountAmount = Convert.ToDecimal(reader("CurrentDiscount")),
                            .NetSalePrice = Convert.ToDecimal(reader("NetSalePrice")),
                            .MarketSalePrice = Convert.ToDecimal(reader("MarketSalePrice")),
                            .PurchasePrice = Convert.ToDecimal(reader("PurchasePrice"))
                        })
                    End While
                End Using
            End Using
        End Using
        Return items
    End Function

    ''' <summary>
    ''' Reads the same columns as SearchProducts for a single product id in the enterprise, skipping
    ''' deleted products. Returns Nothing when no row matches.
    ''' </summary>
    Public Function GetProduct(ByVal currentUser As UserIdentity, ByVal productId As Integer) As SalesProductRecord
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT TOP 1 Id, Name, Barcode, ISNULL(VariantCode, ProductCode) AS VariantCode, SalePrice, CurrentDiscountPER, CurrentDiscount, NetSalePrice, MarketSalePrice, PurchasePrice FROM Products WHERE EnterpriseId=@EnterpriseId AND Id=@ProductId AND Deleted=0", connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@ProductId", productId)
                connection.Open()
                Using reader As SqlDataReader = command.ExecuteReader()
                    If Not reader.Read() Then Return Nothing
                    Return New SalesProductRecord() With {
                        .ProductId = Convert.ToInt32(reader("Id")),
                        .ProductName = Convert.ToString(reader("Name")),
                        .Barcode = Convert.ToString(reader("Barcode")),
                        .VariantCode = Convert.ToString(reader("VariantCode")),
                        .SalePrice = Convert.ToDecimal(reader("SalePrice")),
                        .DiscountPercent = Convert.ToDecimal(reader("CurrentDiscountPER")),
                        .DiscountAmount = Convert.ToDecimal(reader("CurrentDiscount")),
                        .NetSalePrice = Convert.ToDecimal(reader("NetSalePrice")),
                        .MarketSalePrice = Convert.ToDecimal(reader("MarketSalePrice")),
                        .PurchasePrice = Convert.ToDecimal(reader("PurchasePrice"))
                    }
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Builds the SQL in steps and adds each parameter together with its clause, so the query text
    ''' and the parameter set always agree. CommandText is assigned only after the last clause is
    ''' appended. Results are capped at 300 rows, newest EntryTime first.
    ''' </summary>
    Public Function GetHistory(ByVal currentUser As UserIdentity, ByVal isAdmin As Boolean, ByVal fromDate As Date?, ByVal toDate As Date?, ByVal searchText As String) As List(Of DamageItemRecord)
        ' The LEFT JOIN keeps entries whose login row is missing; their LoginName then becomes an
        ' empty string rather than NULL.
        Dim sql As String = "SELECT TOP 300 h.Id, h.SerialId, h.[Date], h.Remarks, h.TotalAmount, h.LoginId, ISNULL(l.LoginName, '') AS LoginName, h.EntryTime, h.ModifiedTime FROM DamageItemHeaders h LEFT JOIN Logins l ON l.EnterpriseId=h.EnterpriseId AND l.LoginId=h.LoginId WHERE h.EnterpriseId=@EnterpriseId AND h.BranchId=@BranchId AND ISNULL(h.Deleted,0)=0"
        If Not isAdmin Then sql &= " AND h.LoginId=@LoginId"

        Dim items As New List(Of DamageItemRecord)()
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(String.Empty, connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                If Not isAdmin Then command.Parameters.AddWithValue("@LoginId", currentUser.UserId)
                ' Both date bounds are inclusive and compare dates only, because h.[Date] is cast
                ' to date and the parameter is reduced with .Date. A toDate that carries a time of
                ' day still includes every entry on that day.
                If fromDate.HasValue Then
                    sql &= " AND CAST(h.[Date] AS date) >= @FromDate"
                    command.Parameters.AddWithValue("@FromDate", fromDate.Value.Date)
                End If
                If toDate.HasValue Then
                    sql &= " AND CAST(h.[Date] AS date) <= @ToDate"
                    command.Parameters.AddWithValue("@ToDate", toDate.Value.Date)
                End If
                ' The search text is matched against the serial number as text, the remarks, or
                ' the login name. For example, "12" matches serials 12, 112 and 120.
                If Not String.IsNullOrWhiteSpace(searchText) Then
                    sql &= " AND (CAST(h.SerialId AS nvarchar(20)) LIKE @Search OR ISNULL(h.Remarks, '') LIKE @Search OR ISNULL(l.LoginName, '') LIKE @Search)"
                    command.Parameters.AddWithValue("@Search", "%" & searchText.Trim() & "%")
                End If
                sql &= " ORDER BY h.EntryTime DESC"
                command.CommandText = sql
                connection.Open()
                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        ' EntryTime and ModifiedTime may be NULL and map to Nothing. Remarks goes
                        ' through Convert.ToString, which turns a NULL into an empty string.
                        items.Add(New DamageItemRecord() With {
                            .DamageId = Convert.ToInt32(reader("Id")),
                            .SerialId = Convert.ToInt32(reader("SerialId")),
                            .EntryDate = Convert.ToDateTime(reader("Date")),
                            .Remarks = Convert.ToString(reader("Remarks")),
                            .TotalAmount = Convert.ToDecimal(reader("TotalAmount")),
                            .LoginId = Convert.ToInt32(reader("LoginId")),
                            .LoginName = Convert.ToString(reader("LoginName")),
                            .CreatedOn = If(reader("EntryTime") Is DBNull.Value, CType(Nothing, Nullable(Of DateTime)), Convert.ToDateTime(reader("EntryTime"))),
                            .ModifiedOn = If(reader("ModifiedTime") Is DBNull.Value, CType(Nothing, Nullable(Of DateTime)), Convert.ToDateTime(reader("ModifiedTime")))
                        })
                    End While
                End Using
            End Using
        End Using
        Return items
    End Function

    ''' <summary>
    ''' Applies the same enterprise, branch, deleted and non-admin scoping as GetHistory, plus the
    ''' id. Returns Nothing when the entry is absent, deleted, or owned by another login for a
    ''' non-admin caller.
    ''' </summary>
    Public Function GetDamage(ByVal currentUser As UserIdentity, ByVal damageId As Integer, ByVal isAdmin As Boolean) As DamageItemRecord
        Dim sql As String = "SELECT TOP 1 h.Id, h.SerialId, h.[Date], h.Remarks, h.TotalAmount, h.LoginId, ISNULL(l.LoginName, '') AS LoginName, h.EntryTime, h.ModifiedTime FROM DamageItemHeaders h LEFT JOIN Logins l ON l.EnterpriseId=h.EnterpriseId AND l.LoginId=h.LoginId WHERE h.EnterpriseId=@EnterpriseId AND h.BranchId=@BranchId AND h.Id=@Id AND ISNULL(h.Deleted,0)=0"
        If Not isAdmin Then sql &= " AND h.LoginId=@LoginId"
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@Id", damageId)
                If Not isAdmin Then command.Parameters.AddWithValue("@LoginId", currentUser.UserId)
                connection.Open()
                Using reader As SqlDataReader = command.ExecuteReader()
                    If Not reader.Read() Then Return Nothing
                    Dim record As New DamageItemRecord() With {
                        .DamageId = Convert.ToInt32(reader("Id")),
                        .SerialId = Convert.ToInt32(reader("SerialId")),
                        .EntryDate = Convert.ToDateTime(reader("Date")),
                        .Remarks = Convert.ToString(reader("Remarks")),
                        .TotalAmount = Convert.ToDecimal(reader("TotalAmount")),
                        .LoginId = Convert.ToInt32(reader("LoginId")),
                        .LoginName = Convert.ToString(reader("LoginName")),
                        .CreatedOn = If(reader("EntryTime") Is DBNull.Value, CType(Nothing, Nullable(Of DateTime)), Convert.ToDateTime(reader("EntryTime"))),
                        .ModifiedOn = If(reader("ModifiedTime") Is DBNull.Value, CType(Nothing, Nullable(Of DateTime)), Convert.ToDateTime(reader("ModifiedTime")))
                    }
                    record.Lines = New List(Of DamageItemLineRecord)()
                    ' The reader must be closed before GetDamageLines runs a second command on
                    ' this connection, because a SqlConnection without MARS allows only one open
                    ' reader at a time.
                    reader.Close()
                    record.Lines = GetDamageLines(connection, currentUser, damageId)
                    Return record
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' A damageId above 0 edits that entry; 0 or below creates a new one. The id of the saved
    ''' header is returned. lines must not be Nothing. The header total is the sum of line Amounts;
    ''' for example, lines of 2×10 and 1×5.5 give 25.5.
    ''' </summary>
    Public Function SaveDamage(ByVal currentUser As UserIdentity, ByVal damageId As Integer, ByVal entryDate As Date, ByVal remarks As String, ByVal lines As List(Of DamageItemLineRecord)) As Integer
        Dim newId As Integer = damageId
        ' An edit keeps its stored SerialId, since the UPDATE below never changes it. A new entry
        ' takes its serial from GetNextSerialId. Both helpers run on their own connections before
        ' the transaction begins.
        Dim serialId As Integer = If(damageId > 0, GetSerialId(currentUser, newId), GetNextSerialId(currentUser))
        Dim totalAmount As Decimal = lines.Sum(Function(item) item.Amount)
        ' One timestamp is used for both EntryTime and ModifiedTime, so the two match on insert.
        Dim currentTime As Date = Date.Now
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            connection.Open()
            Using transaction As SqlTransaction = connection.BeginTransaction()
                ' The edit path changes date, remarks, total, ModifiedBy and ModifiedTime, leaving
                ' SerialId and LoginId as stored. It matches by enterprise, branch and id only.
                If damageId > 0 Then
                    Using command As New SqlCommand("UPDATE DamageItemHeaders SET [Date]=@Date, Remarks=@Remarks, TotalAmount=@TotalAmount, ModifiedBy=@ModifiedBy, ModifiedTime=@ModifiedTime WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND Id=@Id", connection, transaction)
                        command.Parameters.AddWithValue("@Date", entryDate.Date)
                        ' Blank or whitespace-only remarks are stored as NULL; any other text is
                        ' stored trimmed.
                        command.Parameters.AddWithValue("@Remarks", If(String.IsNullOrWhiteSpace(remarks), CType(DBNull.Value, Object), remarks.Trim()))
                        command.Parameters.AddWithValue("@TotalAmount", totalAmount)
                        command.Parameters.AddWithValue("@ModifiedBy", currentUser.UserId)
                        command.Parameters.AddWithValue("@ModifiedTime", currentTime)
                        command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                        command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                        command.Parameters.AddWithValue("@Id", newId)
                        command.ExecuteNonQuery()
                    End Using
                    ' All stored lines are deleted and then rewritten from the list below. As a
                    ' result, the saved lines always equal the list passed in, renumbered from 1.
                    Using command As New SqlCommand("DELETE FROM DamageItemLines WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND DamageId=@DamageId", connection, transaction)
                        command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                        command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                        command.Parameters.AddWithValue("@DamageId", newId)
                        command.ExecuteNonQuery()
                    End Using
                Else
                    ' The new Id is the highest Id in the whole enterprise plus 1, or 1 when none
                    ' exist. Id is therefore unique per enterprise, while SerialId is per branch.
                    ' UPDLOCK and HOLDLOCK hold the locks until the transaction ends, so a
                    ' concurrent save waits instead of reading the same maximum.
                    Using command As New SqlCommand("SELECT ISNULL(MAX(Id),0)+1 FROM DamageItemHeaders WITH (UPDLOCK, HOLDLOCK) WHERE EnterpriseId=@EnterpriseId", connection, transaction)
                        command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                        newId = Convert.ToInt32(command.ExecuteScalar())
                    End Using
                    ' A new header starts with Deleted 0 and DeletedBy 0. DeletedTime and
                    ' DeletedReason stay NULL until SoftDeleteDamage sets them.
                    Using command As New SqlCommand("INSERT INTO DamageItemHeaders (EnterpriseId, BranchId, Id, SerialId, [Date], Remarks, TotalAmount, LoginId, EntryTime, ModifiedBy, ModifiedTime, Deleted, DeletedBy, DeletedTime, DeletedReason) VALUES (@EnterpriseId,@BranchId,@Id,@SerialId,@Date,@Remarks,@TotalAmount,@LoginId,@EntryTime,@ModifiedBy,@ModifiedTime,0,0,NULL,NULL)", connection, transaction)
                        command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                        command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                        command.Parameters.AddWithValue("@Id", newId)
                        command.Parameters.AddWithValue("@SerialId", serialId)
                        command.Parameters.AddWithValue("@Date", entryDate.Date)
                        command.Parameters.AddWithValue("@Remarks", If(String.IsNullOrWhiteSpace(remarks), CType(DBNull.Value, Object), remarks.Trim()))
                        command.Parameters.AddWithValue("@TotalAmount", totalAmount)
                        command.Parameters.AddWithValue("@LoginId", currentUser.UserId)
                        command.Parameters.AddWithValue("@EntryTime", currentTime)
                        command.Parameters.AddWithValue("@ModifiedBy", currentUser.UserId)
                        command.Parameters.AddWithValue("@ModifiedTime", currentTime)
                        command.ExecuteNonQuery()
                    End Using
                End If

                ' SrNo follows list order starting at 1, which is the order GetDamageLines reads
                ' lines back. An empty list saves a header with total 0 and no lines.
                For index As Integer = 0 To lines.Count - 1
                    Dim line As DamageItemLineRecord = lines(index)
                    Using command As New SqlCommand("INSERT INTO DamageItemLines (EnterpriseId, BranchId, DamageId, SrNo, ProductId, Qty, Rate, Amount) VALUES (@EnterpriseId,@BranchId,@DamageId,@SrNo,@ProductId,@Qty,@Rate,@Amount)", connection, transaction)
                        command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                        command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                        command.Parameters.AddWithValue("@DamageId", newId)
                        command.Parameters.AddWithValue("@SrNo", index + 1)
                        command.Parameters.AddWithValue("@ProductId", line.ProductId)
                        command.Parameters.AddWithValue("@Qty", line.Qty)
                        command.Parameters.AddWithValue("@Rate", line.Rate)
                        command.Parameters.AddWithValue("@Amount", line.Amount)
                        command.ExecuteNonQuery()
                    End Using
                Next
                ' The commit happens only after the header and every line succeed. If an exception
                ' escapes earlier, disposing the uncommitted transaction rolls all of it back.
                transaction.Commit()
            End Using
        End Using
        Return newId
    End Function

    ''' <summary>
    ''' Flags the header as deleted and records who deleted it, when and why; line rows are left in
    ''' place. Returns True only when a row changed, so it returns False for an unknown id, an
    ''' already-deleted entry, or another login's entry when isAdmin is False. deleteReason must not
    ''' be Nothing, because it is trimmed.
    ''' </summary>
    Public Function SoftDeleteDamage(ByVal currentUser As UserIdentity, ByVal damageId As Integer, ByVal deleteReason As String, ByVal isAdmin As Boolean) As Boolean
        Dim sql As String = "UPDATE DamageItemHeaders SET Deleted=1, DeletedBy=@DeletedBy, DeletedTime=@DeletedTime, DeletedReason=@DeletedReason WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND Id=@Id AND ISNULL(Deleted,0)=0"
        If Not isAdmin Then sql &= " AND LoginId=@LoginId"
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@DeletedBy", currentUser.UserId)
                command.Parameters.AddWithValue("@DeletedTime", Date.Now)
                command.Parameters.AddWithValue("@DeletedReason", deleteReason.Trim())
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@Id", damageId)
                If Not isAdmin Then command.Parameters.AddWithValue("@LoginId", currentUser.UserId)
                connection.Open()
                Return command.ExecuteNonQuery() > 0
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Runs on the caller's already-open connection and neither opens nor closes it. The INNER JOIN
    ''' drops any line whose product row is absent, while products flagged as deleted still appear.
    ''' Rate comes from the saved line, not from the product's current price.
    ''' </summary>
    Private Function GetDamageLines(ByVal connection As SqlConnection, ByVal currentUser As UserIdentity, ByVal damageId As Integer) As List(Of DamageItemLineRecord)
        Dim lines As New List(Of DamageItemLineRecord)()
        Using command As New SqlCommand("SELECT l.ProductId, p.Name AS ProductName, ISNULL(p.Barcode,'') AS Barcode, l.Qty, l.Rate FROM DamageItemLines l INNER JOIN Products p ON p.EnterpriseId=l.EnterpriseId AND p.Id=l.ProductId WHERE l.EnterpriseId=@EnterpriseId AND l.BranchId=@BranchId AND l.DamageId=@DamageId ORDER BY l.SrNo", connection)
            command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
            command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
            command.Parameters.AddWithValue("@DamageId", damageId)
            Using reader As SqlDataReader = command.ExecuteReader()
                While reader.Read()
                    lines.Add(New DamageItemLineRecord() With {
                        .ProductId = Convert.ToInt32(reader("ProductId")),
                        .ProductName = Convert.ToString(reader("ProductName")),
                        .Barcode = Convert.ToString(reader("Barcode")),
                        .Qty = Convert.ToDecimal(reader("Qty")),
                        .Rate = Convert.ToDecimal(reader("Rate"))
                    })
                End While
            End Using
        End Using
        Return lines
    End Function

    ''' <summary>
    ''' Reads the stored serial even for a deleted header. When no row matches, ExecuteScalar
    ''' returns Nothing and Convert.ToInt32 turns that into 0.
    ''' </summary>
    Private Function GetSerialId(ByVal currentUser As UserIdentity, ByVal damageId As Integer) As Integer
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT TOP 1 SerialId FROM DamageItemHeaders WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND Id=@Id", connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@Id", damageId)
                connection.Open()
                Return Convert.ToInt32(command.ExecuteScalar())
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Passes the branch's distinct serials, in ascending order, to
    ''' SequenceNumberHelper.GetNextMissingInteger, along with a callback that binds the enterprise
    ''' and branch parameters and a final argument of 1. Soft-deleted headers are included in the
    ''' query, so their serials stay taken.
    ''' </summary>
    Private Function GetNextSerialId(ByVal currentUser As UserIdentity) As Integer
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Return SequenceNumberHelper.GetNextMissingInteger(connection, "SELECT DISTINCT SerialId FROM DamageItemHeaders WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId ORDER BY SerialId", Sub(command)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
            End Sub, 1)
        End Using
    End Function
End Class
