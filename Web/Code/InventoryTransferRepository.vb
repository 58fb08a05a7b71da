' Reads and writes inventory transfers sent out from the signed-in user's branch, and looks up
' products with their stock at that branch. Most queries take EnterpriseId, BranchId and UserId
' from the UserIdentity passed in. Product lookups share one query shape: BuildOnHandExpression
' supplies the branch stock total, and MapProduct turns each row into a SalesProductRecord.
' SaveTransfer writes the header and replaces all of its lines inside one transaction; new Ids and
' serials are drawn only after SequenceNumberHelper.LockSequence. GetTransferById reads the
' header, then the lines on the same connection, then product names and per-line stock. Deletion
' only flags the header, and the readers skip flagged rows.
Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Globalization

''' <summary>
''' Inventory transfer persistence.
''' </summary>
Public Class InventoryTransferRepository

    ''' <summary>
    ''' Returns the product with this Id in the user's enterprise, or Nothing when it is missing,
    ''' flagged deleted or in another enterprise.
    ''' </summary>
    Public Function GetProduct(currentUser As UserIdentity, productId As Integer) As SalesProductRecord
        ' The stockinfo apply picks one InvoiceType 2 line of this product at this branch, from an
        ' undeleted line and header, to supply BatchNo and ExpiryDate. Lines with a real expiry
        ' come before those with none or one in 1900 or earlier. The earliest expiry wins, and
        ' ties go to the highest SrNo. A product with no such line gets an empty BatchNo, a null
        ' expiry and, through ISNULL, a QtyOnHand of 0 if the sum is null.
        Dim sql As String = _
            "SELECT TOP 1 p.Id, p.Name, ISNULL(p.Barcode,'') AS Barcode, ISNULL(p.VariantCode, p.ProductCode) AS VariantCode, " & _
            "ISNULL(stock.BatchNo,'') AS BatchNo, stock.ExpiryDate, ISNULL(stock.OnHandQty,0) AS QtyOnHand, ISNULL(p.PurchasePrice,0) AS PurchasePrice, ISNULL(p.IsServiceItem,0) AS IsServiceItem " & _
            "FROM Products p " & _
            "OUTER APPLY (SELECT TOP 1 line.BatchNo, line.ExpiryDate FROM Invoice11 line INNER JOIN Invoice01 head ON head.EnterpriseId=line.EnterpriseId AND head.BranchId=line.BranchId AND head.Id=line.Id WHERE line.EnterpriseId=p.EnterpriseId AND line.ProductId=p.Id AND line.BranchId=@BranchId AND line.InvoiceType=2 AND ISNULL(line.Deleted,0)=0 AND ISNULL(head.Deleted,0)=0 ORDER BY CASE WHEN line.ExpiryDate IS NULL OR line.ExpiryDate <= '1900-01-01' THEN 1 ELSE 0 END, line.ExpiryDate, line.SrNo DESC) stockinfo " & _
            "OUTER APPLY (SELECT " & BuildOnHandExpression("p.Id") & " AS OnHandQty, stockinfo.BatchNo, stockinfo.ExpiryDate) stock " & _
            "WHERE p.EnterpriseId=@EnterpriseId AND ISNULL(p.Deleted,0)=0 AND p.Id=@ProductId"

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                ' @BranchId is used twice: by the stockinfo apply and inside every sum that
                ' BuildOnHandExpression writes into the text.
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@ProductId", productId)
                connection.Open()

                Using reader As SqlDataReader = command.ExecuteReader()
                    If reader.Read() Then
                        Return MapProduct(reader)
                    End If
                End Using
            End Using
        End Using

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns up to 20 products, ordered by name, whose name, barcode, product code or variant
    ''' code contains the term anywhere. Each one carries its batch, expiry and branch stock, as in
    ''' GetProduct.
    ''' </summary>
    Public Function SearchProducts(currentUser As UserIdentity, searchTerm As String) As List(Of SalesProductRecord)
        Dim sql As String = _
            "SELECT TOP 20 p.Id, p.Name, ISNULL(p.Barcode,'') AS Barcode, ISNULL(p.VariantCode, p.ProductCode) AS VariantCode, " & _
            "ISNULL(stock.BatchNo,'') AS BatchNo, stock.ExpiryDate, ISNULL(stock.OnHandQty,0) AS QtyOnHand, ISNULL(p.PurchasePrice,0) AS PurchasePrice, ISNULL(p.IsServiceItem,0) AS IsServiceItem " & _
            "FROM Products p " & _
            "OUTER APPLY (SELECT TOP 1 line.BatchNo, line.ExpiryDate FROM Invoice11 line INNER JOIN Invoice01 head ON head.EnterpriseId=line.EnterpriseId AND head.BranchId=line.BranchId AND head.Id=line.Id WHERE line.EnterpriseId=p.EnterpriseId AND line.ProductId=p.Id AND line.BranchId=@BranchId AND line.InvoiceType=2 AND ISNULL(line.Deleted,0)=0 AND ISNULL(head.Deleted,0)=0 ORDER BY CASE WHEN line.ExpiryDate IS NULL OR line.ExpiryDate <= '1900-01-01' THEN 1 ELSE 0 END, line.ExpiryDate, line.SrNo DESC) stockinfo " & _
            "OUTER APPLY (SELECT " & BuildOnHandExpression("p.Id") & " AS OnHandQty, stockinfo.BatchNo, stockinfo.ExpiryDate) stock " & _
            "WHERE p.EnterpriseId=@EnterpriseId AND ISNULL(p.Deleted,0)=0 " & _
            "AND (p.Name LIKE @Search OR ISNULL(p.Barcode,'') LIKE @Search OR ISNULL(p.ProductCode,'') LIKE @Search OR ISNULL(p.VariantCode,'') LIKE @Search) " & _
            "ORDER BY p.Name"

        Dim records As New List(Of SalesProductRecord)()

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                ' The term is wrapped in % on both sides and sent as a parameter, so %, _ and [
                ' inside it still act as LIKE wildcards. A blank term becomes "%%", which matches
                ' every product, so the first 20 by name come back. searchTerm must not be
                ' Nothing, because Trim is called on it.
                command.Parameters.AddWithValue("@Search", "%" & searchTerm.Trim() & "%")
                connection.Open()

                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        records.Add(MapProduct(reader))
                    End While
                End Using
            End Using
        End Using

        Return records
    End Function

    ''' <summary>
    ''' Matches the barcode exactly after trimming. If several undeleted products share it, the one
    ''' with the lowest Id is returned. Returns Nothing when none match, and barcode must not be
    ''' Nothing.
    ''' </summary>
    Public Function GetProductByBarcode(currentUser As UserIdentity, barcode As String) As SalesProductRecord
        Dim sql As String = _
            "SELECT TOP 1 p.Id, p.Name, ISNULL(p.Barcode,'') AS Barcode, ISNULL(p.VariantCode, p.ProductCode) AS VariantCode, " & _
            "ISNULL(stock.BatchNo,'') AS BatchNo, stock.ExpiryDate, ISNULL(stock.OnHandQty,0) AS QtyOnHand, ISNULL(p.PurchasePrice,0) AS PurchasePrice, ISNULL(p.IsServiceItem,0) AS IsServiceItem " & _
            "FROM Products p " & _
            "OUTER APPLY (SELECT TOP 1 line.BatchNo, line.ExpiryDate FROM Invoice11 line INNER JOIN Invoice01 head ON head.EnterpriseId=line.EnterpriseId AND head.BranchId=line.BranchId AND head.Id=line.Id WHERE line.EnterpriseId=p.EnterpriseId AND line.ProductId=p.Id AND line.BranchId=@BranchId AND line.InvoiceType=2 AND ISNULL(line.Deleted,0)=0 AND ISNULL(head.Deleted,0)=0 ORDER BY CASE WHEN line.ExpiryDate IS NULL OR line.ExpiryDate <= '1900-01-01' THEN 1 ELSE 0 END, line.ExpiryDate, line.SrNo DESC) stockinfo " & _
            "OUTER APPLY (SELECT " & BuildOnHandExpression("p.Id") & " AS OnHandQty, stockinfo.BatchNo, stockinfo.ExpiryDate) stock " & _
            "WHERE p.EnterpriseId=@EnterpriseId AND ISNULL(p.Deleted,0)=0 AND p.Barcode=@Barcode ORDER BY p.Id"

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@Barcode", barcode.Trim())
                connection.Open()

                Using reader As SqlDataReader = command.ExecuteReader()
                    If reader.Read() Then
                        Return MapProduct(reader)
                    End If
                End Using
            End Using
        End Using

        Return Nothing
    End Function

    ''' <summary>
    ''' Lists up to 300 undeleted transfers sent from the user's branch, newest EntryTime first.
    ''' Non-admins see only the transfers they entered. Lines are not loaded here, and
    ''' ModifiedByName is not selected, so both keep the constructor's empty values.
    ''' </summary>
    Public Function GetTransferHistory(currentUser As UserIdentity, isAdmin As Boolean, fromDate As DateTime?, toDate As DateTime?, searchText As String) As List(Of InventoryTransferRecord)
        Dim sql As String = _
            "SELECT TOP 300 h.Id, h.SerialId, h.TransferDate, h.FromBranchId, ISNULL(fb.BranchName,'') AS FromBranchName, " & _
            "h.ToBranchId, ISNULL(tb.BranchName,'') AS ToBranchName, h.Remarks, h.TotalAmount, h.LoginId, ISNULL(l.LoginName,'') AS LoginName, " & _
            "h.EntryTime, h.ModifiedBy, h.ModifiedTime, h.DeletedReason " & _
            "FROM InventoryTransferHeaders h " & _
            "LEFT JOIN AppBranches fb ON fb.EnterpriseId=h.EnterpriseId AND fb.BranchId=h.FromBranchId " & _
            "LEFT JOIN AppBranches tb ON tb.EnterpriseId=h.EnterpriseId AND tb.BranchId=h.ToBranchId " & _
            "LEFT JOIN Logins l ON l.EnterpriseId=h.EnterpriseId AND l.LoginId=h.LoginId " & _
            "WHERE h.EnterpriseId=@EnterpriseId AND h.FromBranchId=@BranchId AND ISNULL(h.Deleted,0)=0"

        If Not isAdmin Then
            sql &= " AND h.LoginId=@LoginId"
        End If

        Dim records As New List(Of InventoryTransferRecord)()

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            ' The command starts with empty text because the date and search filters below append
            ' to sql while their parameters are added. CommandText is assigned only after the last
            ' append.
            Using command As New SqlCommand(String.Empty, connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)

                If Not isAdmin Then
                    command.Parameters.AddWithValue("@LoginId", currentUser.UserId)
                End If

                If fromDate.HasValue Then
                    ' Casting to date compares whole calendar days. With toDate at 15:00 on a
                    ' given day, a transfer dated 18:00 that same day still passes the upper
                    ' bound, because both sides reduce to the date.
                    sql &= " AND CAST(h.TransferDate AS date) >= @FromDate"
                    command.Parameters.AddWithValue("@FromDate", fromDate.Value.Date)
                End If

                If toDate.HasValue Then
                    sql &= " AND CAST(h.TransferDate AS date) <= @ToDate"
                    command.Parameters.AddWithValue("@ToDate", toDate.Value.Date)
                End If

                If Not String.IsNullOrWhiteSpace(searchText) Then
                    ' The serial is converted to text, so searching "12" matches serials 12, 112
                    ' and 120. The search also matches the destination branch name and the
                    ' remarks, but not the source branch.
                    sql &= " AND (CONVERT(nvarchar(30), h.SerialId) LIKE @Search OR ISNULL(tb.BranchName,'') LIKE @Search OR ISNULL(h.Remarks,'') LIKE @Search)"
                    command.Parameters.AddWithValue("@Search", "%" & searchText.Trim() & "%")
                End If

                ' ORDER BY is appended last so it follows every WHERE condition. TOP 300 then
                ' keeps the 300 newest rows by EntryTime.
                sql &= " ORDER BY h.EntryTime DESC"
                command.CommandText = sql
                connection.Open()

                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        ' Convert.ToString turns a DBNull Remarks or DeletedReason into an empty
                        ' string. A null ModifiedBy becomes 0, and null EntryTime or ModifiedTime
                        ' stay Nothing.
                        records.Add(New InventoryTransferRecord() With { _
                            .TransferId = Convert.ToInt32(reader("Id"), CultureInfo.InvariantCulture), _
                            .SerialId = Convert.ToInt32(reader("SerialId"), CultureInfo.InvariantCulture), _
                            .TransferDate = Convert.ToDateTime(reader("TransferDate"), CultureInfo.InvariantCulture), _
                            .FromBranchId = Convert.ToInt32(reader("FromBranchId"), CultureInfo.InvariantCulture), _
                            .FromBranchName = Convert.ToString(reader("FromBranchName"), CultureInfo.InvariantCulture), _
                            .ToBranchId = Convert.ToInt32(reader("ToBranchId"), CultureInfo.InvariantCulture), _
                            .ToBranchName = Convert.ToString(reader("ToBranchName"), CultureInfo.InvariantCulture), _
                            .Remarks = Convert.ToString(reader("Remarks"), CultureInfo.InvariantCulture), _
                            .TotalAmount = Convert.ToDecimal(reader("TotalAmount"), CultureInfo.InvariantCulture), _
                            .LoginId = Convert.ToInt32(reader("LoginId"), CultureInfo.InvariantCulture), _
                            .LoginName = Convert.ToString(reader("LoginName"), CultureInfo.InvariantCulture), _
                            .EntryTime = If(reader("EntryTime") IsNot DBNull.Value, CType(Convert.ToDateTime(reader("EntryTime"), CultureInfo.InvariantCulture), DateTime?), Nothing), _
                            .ModifiedByLoginId = If(reader("ModifiedBy") IsNot DBNull.Value, Convert.ToInt32(reader("ModifiedBy"), CultureInfo.InvariantCulture), 0), _
                            .ModifiedTime = If(reader("ModifiedTime") IsNot DBNull.Value, CType(Convert.ToDateTime(reader("ModifiedTime"), CultureInfo.InvariantCulture), DateTime?), Nothing), _
                            .DeletedReason = Convert.ToString(reader("DeletedReason"), CultureInfo.InvariantCulture) _
                        })
                    End While
                End Using
            End Using
        End Using

        Return records
    End Function

    ''' <summary>
    ''' Returns one transfer with its lines, or Nothing when the Id is not an undeleted transfer
    ''' from the user's branch. For non-admins it also returns Nothing when the transfer was entered
    ''' by someone else. Unlike the history query, it joins Logins a second time to fill
    ''' ModifiedByName.
    ''' </summary>
    Public Function GetTransferById(currentUser As UserIdentity, transferId As Integer, isAdmin As Boolean) As InventoryTransferRecord
        Dim sql As String = _
            "SELECT TOP 1 h.Id, h.SerialId, h.TransferDate, h.FromBranchId, ISNULL(fb.BranchName,'') AS FromBranchName, " & _
            "h.ToBranchId, ISNULL(tb.BranchName,'') AS ToBranchName, h.Remarks, h.TotalAmount, h.LoginId, ISNULL(l.LoginName,'') AS LoginName, " & _
            "h.EntryTime, h.ModifiedBy, ISNULL(ml.LoginName,'') AS ModifiedByName, h.ModifiedTime, h.DeletedReason " & _
            "FROM InventoryTransferHeaders h " & _
            "LEFT JOIN AppBranches fb ON fb.EnterpriseId=h.EnterpriseId AND fb.BranchId=h.FromBranchId " & _
            "LEFT JOIN AppBranches tb ON tb.EnterpriseId=h.EnterpriseId AND tb.BranchId=h.ToBranchId " & _
            "LEFT JOIN Logins l ON l.EnterpriseId=h.EnterpriseId AND l.LoginId=h.LoginId " & _
            "LEFT JOIN Logins ml ON ml.EnterpriseId=h.EnterpriseId AND ml.LoginId=h.ModifiedBy " & _
            "WHERE h.EnterpriseId=@EnterpriseId AND h.FromBranchId=@BranchId AND h.Id=@TransferId AND ISNULL(h.Deleted,0)=0"

        If Not isAdmin Then
            sql &= " AND h.LoginId=@LoginId"
        End If

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@TransferId", transferId)

                If Not isAdmin Then
                    command.Parameters.AddWithValue("@LoginId", currentUser.UserId)
                End If

                connection.Open()

                Using reader As SqlDataReader = command.ExecuteReader()
                    If Not reader.Read() Then
                        Return Nothing
                    End If

                    Dim record As New InventoryTransferRecord() With { _
                        .TransferId = Convert.ToInt32(reader("Id"), CultureInfo.InvariantCulture), _
                        .SerialId = Convert.ToInt32(reader("SerialId"), CultureInfo.InvariantCulture), _
                        .TransferDate = Convert.ToDateTime(reader("TransferDate"), CultureInfo.InvariantCulture), _
                        .FromBranchId = Convert.ToInt32(reader("FromBranchId"), CultureInfo.InvariantCulture), _
                        .FromBranchName = Convert.ToString(reader("FromBranchName"), CultureInfo.InvariantCulture), _
                        .ToBranchId = Convert.ToInt32(reader("ToBranchId"), CultureInfo.InvariantCulture), _
                        .ToBranchName = Convert.ToString(reader("ToBranchName"), CultureInfo.InvariantCulture), _
                        .Remarks = Convert.ToString(reader("Remarks"), CultureInfo.InvariantCulture), _
                        .TotalAmount = Convert.ToDecimal(reader("TotalAmount"), CultureInfo.InvariantCulture), _
                        .LoginId = Convert.ToInt32(reader("LoginId"), CultureInfo.InvariantCulture), _
                        .LoginName = Convert.ToString(reader("LoginName"), CultureInfo.InvariantCulture), _
                        .EntryTime = If(reader("EntryTime") IsNot DBNull.Value, CType(Convert.ToDateTime(reader("EntryTime"), CultureInfo.InvariantCulture), DateTime?), Nothing), _
                        .ModifiedByLoginId = If(reader("ModifiedBy") IsNot DBNull.Value, Convert.ToInt32(reader("ModifiedBy"), CultureInfo.InvariantCulture), 0), _
                        .ModifiedByName = Convert.ToString(reader("ModifiedByName"), CultureInfo.InvariantCulture), _
                        .ModifiedTime = If(reader("ModifiedTime") IsNot DBNull.Value, CType(Convert.ToDateTime(reader("ModifiedTime"), CultureInfo.InvariantCulture), DateTime?), Nothing), _
                        .DeletedReason = Convert.ToString(reader("DeletedReason"), CultureInfo.InvariantCulture) _
                    }

                    ' The reader is closed before GetTransferLines runs its commands on the same
                    ' connection. Without MARS, a SqlConnection allows only one open reader at a
                    ' time.
                    reader.Close()
                    record.Lines = GetTransferLines(connection, currentUser, transferId)
                    Return record
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Applies exactly the same branch, ownership and deletion rules as GetTransferById, and
    ''' returns the same fully loaded record.
    ''' </summary>
    Public Function GetTransferPrintRecord(currentUser As UserIdentity, transferId As Integer, isAdmin As Boolean) As InventoryTransferRecord
        Return GetTransferById(currentUser, transferId, isAdmin)
    End Function

    ''' <summary>
    ''' A transferId above 0 edits that transfer, and any other value creates a new one. Either way
    ''' the lines are rewritten from the list, and the Id used is returned. lines must not be
    ''' Nothing. An empty list saves a header with a total of 0 and no lines.
    ''' </summary>
    Public Function SaveTransfer(currentUser As UserIdentity, transferId As Integer, transferDate As DateTime, toBranchId As Integer, remarks As String, lines As List(Of InventoryTransferLineRecord)) As Integer
        ' New Ids and serials are read on separate connections once the transaction holds the
        ' branch lock below.
        Dim finalTransferId As Integer = transferId
        Dim serialId As Integer = If(transferId > 0, GetSerialId(currentUser, transferId), 0)
        ' One timestamp from the server's local clock fills EntryTime and ModifiedTime on insert,
        ' and ModifiedTime on update.
        Dim entryTime As DateTime = DateTime.Now
        ' Each line's Amount is its Qty times Rate (InventoryTransferLineRecord), so the total is
        ' their sum: lines of 2 x 5 and 3 x 4 give 22.
        Dim totalAmount As Decimal = lines.Sum(Function(item) item.Amount)

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            connection.Open()

            Using transaction As SqlTransaction = connection.BeginTransaction()
                Try
                    ' When editing, the header's date, destination, remarks, total and modifier
                    ' are overwritten. LoginId, EntryTime and SerialId keep their stored values.
                    ' The update is limited to the user's own source branch.
                    If transferId > 0 Then
                        Using command As New SqlCommand( _
                            "UPDATE InventoryTransferHeaders SET TransferDate=@TransferDate, ToBranchId=@ToBranchId, Remarks=@Remarks, TotalAmount=@TotalAmount, ModifiedBy=@ModifiedBy, ModifiedTime=@ModifiedTime " & _
                            "WHERE EnterpriseId=@EnterpriseId AND FromBranchId=@BranchId AND Id=@Id", connection, transaction)
                            command.Parameters.AddWithValue("@TransferDate", transferDate.Date)
                            command.Parameters.AddWithValue("@ToBranchId", toBranchId)
                            command.Parameters.AddWithValue("@Remarks", If(Not String.IsNullOrWhiteSpace(remarks), CType(remarks.Trim(), Object), DBNull.Value))
                            command.Parameters.AddWithValue("@TotalAmount", totalAmount)
                            command.Parameters.AddWithValue("@ModifiedBy", currentUser.UserId)
                            command.Parameters.AddWithValue("@ModifiedTime", entryTime)
                            command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                            command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                            command.Parameters.AddWithValue("@Id", finalTransferId)
                            command.ExecuteNonQuery()
                        End Using

                        ' Every existing line is removed so that the loop below can reinsert the
                        ' list in full. Lines dropped in the editor therefore disappear, and SrNo
                        ' is renumbered from 1.
                        Using command As New SqlCommand("DELETE FROM InventoryTransferLines WHERE EnterpriseId=@EnterpriseId AND FromBranchId=@BranchId AND TransferId=@TransferId", connection, transaction)
                            command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                            command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                            command.Parameters.AddWithValue("@TransferId", finalTransferId)
                            command.ExecuteNonQuery()
                        End Using
                    Else
                        ' The lock key joins the table name, enterprise and branch. Enterprise 3
                        ' and branch 7 give "InventoryTransferHeaders:3:7", so the key is per
                        ' enterprise and branch. It is taken inside the transaction, before the
                        ' next Id and serial are read.
                        SequenceNumberHelper.LockSequence(connection, transaction, String.Format(CultureInfo.InvariantCulture, "InventoryTransferHeaders:{0}:{1}", currentUser.EnterpriseId, currentUser.BranchId))

                        finalTransferId = GetNextTransferId(currentUser.EnterpriseId, currentUser.BranchId)
                        serialId = GetNextSerialId(currentUser.EnterpriseId, currentUser.BranchId)

                        ' A new header starts undeleted, with DeletedBy 0 and a null time and
                        ' reason. The creator is also recorded as the first modifier.
                        Using command As New SqlCommand( _
                            "INSERT INTO InventoryTransferHeaders (EnterpriseId, FromBranchId, Id, SerialId, TransferDate, ToBranchId, Remarks, TotalAmount, LoginId, EntryTime, ModifiedBy, ModifiedTime, Deleted, DeletedBy, DeletedTime, DeletedReason) " & _
                            "VALUES (@EnterpriseId, @FromBranchId, @Id, @SerialId, @TransferDate, @ToBranchId, @Remarks, @TotalAmount, @LoginId, @EntryTime, @ModifiedBy, @ModifiedTime, 0, 0, NULL, NULL)", connection, transaction)
                            command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                            command.Parameters.AddWithValue("@FromBranchId", currentUser.BranchId)
                            command.Parameters.AddWithValue("@Id", finalTransferId)
                            command.Parameters.AddWithValue("@SerialId", serialId)
                            command.Parameters.AddWithValue("@TransferDate", transferDate.Date)
                            command.Parameters.AddWithValue("@ToBranchId", toBranchId)
                            command.Parameters.AddWithValue("@Remarks", If(Not String.IsNullOrWhiteSpace(remarks), CType(remarks.Trim(), Object), DBNull.Value))
                            command.Parameters.AddWithValue("@TotalAmount", totalAmount)
                            command.Parameters.AddWithValue("@LoginId", currentUser.UserId)
                            command.Parameters.AddWithValue("@EntryTime", entryTime)
                            command.Parameters.AddWithValue("@ModifiedBy", currentUser.UserId)
                            command.Parameters.AddWithValue("@ModifiedTime", entryTime)
                            command.ExecuteNonQuery()
                        End Using
                    End If

                    ' SrNo is the list position plus 1, so the list order is stored.
                    ' GetTransferLines reads the lines back in that order.
                    For index As Integer = 0 To lines.Count - 1
                        Dim line As InventoryTransferLineRecord = lines(index)

                        Using command As New SqlCommand( _
                            "INSERT INTO InventoryTransferLines (EnterpriseId, FromBranchId, TransferId, SrNo, ProductId, Barcode, BatchNo, ExpiryDate, Qty, Rate, Amount) " & _
                            "VALUES (@EnterpriseId, @FromBranchId, @TransferId, @SrNo, @ProductId, @Barcode, @BatchNo, @ExpiryDate, @Qty, @Rate, @Amount)", connection, transaction)
                            command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                            command.Parameters.AddWithValue("@FromBranchId", currentUser.BranchId)
                            command.Parameters.AddWithValue("@TransferId", finalTransferId)
                            command.Parameters.AddWithValue("@SrNo", index + 1)
                            command.Parameters.AddWithValue("@ProductId", line.ProductId)
                            ' A blank or whitespace-only Barcode or BatchNo is stored as NULL. It
                            ' comes back from GetTransferLines as an empty string through ISNULL.
                            command.Parameters.AddWithValue("@Barcode", If(Not String.IsNullOrWhiteSpace(line.Barcode), CType(line.Barcode.Trim(), Object), DBNull.Value))
                            command.Parameters.AddWithValue("@BatchNo", If(Not String.IsNullOrWhiteSpace(line.BatchNo), CType(line.BatchNo.Trim(), Object), DBNull.Value))
                            ' Only the date part of the expiry is stored.
                            command.Parameters.AddWithValue("@ExpiryDate", If(line.ExpiryDate.HasValue, CType(line.ExpiryDate.Value.Date, Object), DBNull.Value))
                            command.Parameters.AddWithValue("@Qty", line.Qty)
                            command.Parameters.AddWithValue("@Rate", line.Rate)
                            ' Amount is whatever the line computes from Qty and Rate at this
                            ' moment, so the stored line amounts add up to the header's
                            ' TotalAmount.
                            command.Parameters.AddWithValue("@Amount", line.Amount)
                            command.ExecuteNonQuery()
                        End Using
                    Next

                    transaction.Commit()
                Catch ex As Exception
                    ' Rolling back undoes the header change, the line deletion and any inserted
                    ' lines together. Throw then rethrows the original exception with its stack
                    ' trace.
                    transaction.Rollback()
                    Throw
                End Try
            End Using
        End Using

        Return finalTransferId
    End Function

    ''' <summary>
    ''' Flags one transfer as deleted and records who deleted it, when and why; the same user and
    ''' time also become the last modification. It returns False when no row matched: the transfer
    ''' is already deleted, belongs to another branch, or, for non-admins, was entered by someone
    ''' else. A second delete therefore returns False. deleteReason must not be Nothing, because
    ''' Trim is called on it.
    ''' </summary>
    Public Function SoftDeleteTransfer(currentUser As UserIdentity, transferId As Integer, deleteReason As String, isAdmin As Boolean) As Boolean
        Dim sql As String = _
            "UPDATE InventoryTransferHeaders SET Deleted=1, DeletedBy=@DeletedBy, DeletedTime=@DeletedTime, DeletedReason=@DeletedReason, ModifiedBy=@DeletedBy, ModifiedTime=@DeletedTime " & _
            "WHERE EnterpriseId=@EnterpriseId AND FromBranchId=@BranchId AND Id=@Id AND ISNULL(Deleted,0)=0"

        If Not isAdmin Then
            sql &= " AND LoginId=@LoginId"
        End If

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@DeletedBy", currentUser.UserId)
                command.Parameters.AddWithValue("@DeletedTime", DateTime.Now)
                command.Parameters.AddWithValue("@DeletedReason", deleteReason.Trim())
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@Id", transferId)

                If Not isAdmin Then
                    command.Parameters.AddWithValue("@LoginId", currentUser.UserId)
                End If

                connection.Open()
                ' ExecuteNonQuery returns the number of rows updated, so True means this call
                ' flagged the transfer.
                Return command.ExecuteNonQuery() > 0
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Returns the stored TransferDate of an undeleted transfer from the user's branch, regardless
    ''' of who entered it. It returns Nothing when no row matches, because ExecuteScalar then
    ''' returns Nothing.
    ''' </summary>
    Public Function GetTransferDate(currentUser As UserIdentity, transferId As Integer) As DateTime?
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand( _
                "SELECT TOP 1 TransferDate FROM InventoryTransferHeaders WHERE EnterpriseId=@EnterpriseId AND FromBranchId=@BranchId AND Id=@Id AND ISNULL(Deleted,0)=0", connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@Id", transferId)
                connection.Open()

                Dim value As Object = command.ExecuteScalar()
                If value Is Nothing OrElse value Is DBNull.Value Then
                    Return Nothing
                End If

                Return Convert.ToDateTime(value, CultureInfo.InvariantCulture)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Expects the connection passed in to be open and free of any open reader. Each line's
    ''' ProductName and QtyOnHand are filled after the rows are read.
    ''' </summary>
    Private Function GetTransferLines(connection As SqlConnection, currentUser As UserIdentity, transferId As Integer) As List(Of InventoryTransferLineRecord)
        Dim lines As New List(Of InventoryTransferLineRecord)()

        Using command As New SqlCommand( _
            "SELECT ProductId, ISNULL(Barcode,'') AS Barcode, ISNULL(BatchNo,'') AS BatchNo, ExpiryDate, Qty, Rate, Amount " & _
            "FROM InventoryTransferLines WHERE EnterpriseId=@EnterpriseId AND FromBranchId=@BranchId AND TransferId=@TransferId ORDER BY SrNo", connection)
            command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
            command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
            command.Parameters.AddWithValue("@TransferId", transferId)

            Using reader As SqlDataReader = command.ExecuteReader()
                While reader.Read()
                    lines.Add(New InventoryTransferLineRecord() With { _
                        .ProductId = Convert.ToInt32(reader("ProductId"), CultureInfo.InvariantCulture), _
                        .Barcode = Convert.ToString(reader("Barcode"), CultureInfo.InvariantCulture), _
                        .BatchNo = Convert.ToString(reader("BatchNo"), CultureInfo.InvariantCulture), _
                        .ExpiryDate = ReadNullableDate(reader("ExpiryDate")), _
                        .Qty = Convert.ToDecimal(reader("Qty"), CultureInfo.InvariantCulture), _
                        .Rate = Convert.ToDecimal(reader("Rate"), CultureInfo.InvariantCulture), _
                        .Amount = Convert.ToDecimal(reader("Amount"), CultureInfo.InvariantCulture) _
                    })
                End While
            End Using
        End Using

        If lines.Count = 0 Then
            Return lines
        End If

        ' The dictionary starts with an empty name for each distinct product, so products missing
        ' from the name query keep an empty name. It also means the lookup by ProductId below
        ' never fails. Lines for products 4, 4 and 9 give the keys 4 and 9, and the text "4,9".
        Dim productNames As Dictionary(Of Integer, String) = lines.Select(Function(item) item.ProductId).Distinct().ToDictionary(Function(id) id, Function(id) String.Empty)
        Dim productIds As String = String.Join(",", productNames.Keys.Select(Function(id) id.ToString(CultureInfo.InvariantCulture)))

        If productIds.Length = 0 Then
            Return lines
        End If

        ' The Ids are integers formatted with the invariant culture and written into the IN list.
        ' Product names are found whether or not the product is flagged deleted.
        Using command As New SqlCommand("SELECT Id, Name FROM Products WHERE EnterpriseId=@EnterpriseId AND Id IN (" & productIds & ")", connection)
            command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)

            Using reader As SqlDataReader = command.ExecuteReader()
                While reader.Read()
                    productNames(Convert.ToInt32(reader("Id"), CultureInfo.InvariantCulture)) = Convert.ToString(reader("Name"), CultureInfo.InvariantCulture)
                End While
            End Using
        End Using

        For Each item In lines
            item.ProductName = productNames(item.ProductId)
            ' GetProductQtyOnHand opens its own connection, so a transfer with n lines makes n
            ' more round trips. A product repeated on several lines is queried each time. The
            ' stock shown is the branch's current total, which already counts this transfer's own
            ' quantities as sent out.
            item.QtyOnHand = GetProductQtyOnHand(currentUser, item.ProductId)
        Next

        Return lines
    End Function

    ''' <summary>
    ''' Computes the same branch stock total as BuildOnHandExpression, but as a stand-alone query
    ''' for one product. InvoiceType 2 and 5 quantities are added, and InvoiceType 3 quantities are
    ''' subtracted. InvoiceType 4 quantities are subtracted with their BonusQty. Damaged quantities
    ''' are subtracted. Transfers into the branch are added and transfers out of it are subtracted,
    ''' counting only undeleted headers. For example, 100 - (10 + 2) - 5 + 3 - 4 + 20 - 30 gives 72.
    ''' </summary>
    Private Function GetProductQtyOnHand(currentUser As UserIdentity, productId As Integer) As Decimal
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand( _
                "SELECT " & vbCrLf & _
                "(ISNULL((SELECT SUM(q.Qty) FROM Invoice11 q INNER JOIN Invoice01 qh ON qh.EnterpriseId=q.EnterpriseId AND qh.BranchId=q.BranchId AND qh.Id=q.Id WHERE q.ProductId=@ProductId AND qh.BranchId=@BranchId AND q.InvoiceType=2 AND ISNULL(q.Deleted,0)=0 AND ISNULL(qh.Deleted,0)=0),0)" & _
                " - ISNULL((SELECT SUM(q.Qty + ISNULL(q.BonusQty, 0)) FROM Invoice11 q INNER JOIN Invoice01 qh ON qh.EnterpriseId=q.EnterpriseId AND qh.BranchId=q.BranchId AND qh.Id=q.Id WHERE q.ProductId=@ProductId AND qh.BranchId=@BranchId AND q.InvoiceType=4 AND ISNULL(q.Deleted,0)=0 AND ISNULL(qh.Deleted,0)=0),0)" & _
                " - ISNULL((SELECT SUM(q.Qty) FROM Invoice11 q INNER JOIN Invoice01 qh ON qh.EnterpriseId=q.EnterpriseId AND qh.BranchId=q.BranchId AND qh.Id=q.Id WHERE q.ProductId=@ProductId AND qh.BranchId=@BranchId AND q.InvoiceType=3 AND ISNULL(q.Deleted,0)=0 AND ISNULL(qh.Deleted,0)=0),0)" & _
                " + ISNULL((SELECT SUM(q.Qty) FROM Invoice11 q INNER JOIN Invoice01 qh ON qh.EnterpriseId=q.EnterpriseId AND qh.BranchId=q.BranchId AND qh.Id=q.Id WHERE q.ProductId=@ProductId AND qh.BranchId=@BranchId AND q.InvoiceType=5 AND ISNULL(q.Deleted,0)=0 AND ISNULL(qh.Deleted,0)=0),0)" & _
                " - ISNULL((SELECT SUM(d.Qty) FROM DamageItemLines d INNER JOIN DamageItemHeaders h ON h.EnterpriseId=d.EnterpriseId AND h.BranchId=d.BranchId AND h.Id=d.DamageId WHERE d.ProductId=@ProductId AND h.BranchId=@BranchId AND ISNULL(h.Deleted,0)=0),0)" & _
                " + ISNULL((SELECT SUM(t.Qty) FROM InventoryTransferLines t INNER JOIN InventoryTransferHeaders h ON h.EnterpriseId=t.EnterpriseId AND h.FromBranchId=t.FromBranchId AND h.Id=t.TransferId WHERE t.ProductId=@ProductId AND h.ToBranchId=@BranchId AND ISNULL(h.Deleted,0)=0),0)" & _
                " - ISNULL((SELECT SUM(t.Qty) FROM InventoryTransferLines t INNER JOIN InventoryTransferHeaders h ON h.EnterpriseId=t.EnterpriseId AND h.FromBranchId=t.FromBranchId AND h.Id=t.TransferId WHERE t.ProductId=@ProductId AND h.FromBranchId=@BranchId AND ISNULL(h.Deleted,0)=0),0))", connection)
                command.Parameters.AddWithValue("@ProductId", productId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                connection.Open()
                ' Each sum is wrapped in ISNULL(...,0), so a product with no movements returns 0
                ' rather than DBNull.
                Return Convert.ToDecimal(command.ExecuteScalar(), CultureInfo.InvariantCulture)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Returns one more than the highest Id used by the enterprise and branch, counting deleted
    ''' transfers too. Ids 1, 2 and 5 give 6, and no transfers give 1. SaveTransfer calls this on
    ''' its own connection after taking the sequence lock.
    ''' </summary>
    Private Function GetNextTransferId(enterpriseId As Integer, branchId As Integer) As Integer
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand( _
                "SELECT ISNULL(MAX(Id),0)+1 FROM InventoryTransferHeaders WHERE EnterpriseId=@EnterpriseId AND FromBranchId=@BranchId", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@BranchId", branchId)
                connection.Open()
                Return Convert.ToInt32(command.ExecuteScalar(), CultureInfo.InvariantCulture)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Hands SequenceNumberHelper.GetNextMissingInteger the distinct SerialIds of this enterprise
    ''' and branch in ascending order. The query has no Deleted filter, so it includes deleted
    ''' transfers. The helper also gets a callback that binds the two parameters, and the value 1.
    ''' </summary>
    Private Function GetNextSerialId(enterpriseId As Integer, branchId As Integer) As Integer
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Return SequenceNumberHelper.GetNextMissingInteger( _
                connection, _
                "SELECT DISTINCT SerialId FROM InventoryTransferHeaders WHERE EnterpriseId=@EnterpriseId AND FromBranchId=@BranchId ORDER BY SerialId", _
                Sub(command)
                    command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                    command.Parameters.AddWithValue("@BranchId", branchId)
                End Sub, 1)
        End Using
    End Function

    ''' <summary>
    ''' Reads the stored SerialId of a transfer, deleted or not. When no row matches, ExecuteScalar
    ''' returns Nothing and Convert.ToInt32 turns that into 0.
    ''' </summary>
    Private Function GetSerialId(currentUser As UserIdentity, transferId As Integer) As Integer
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand( _
                "SELECT TOP 1 SerialId FROM InventoryTransferHeaders WHERE EnterpriseId=@EnterpriseId AND FromBranchId=@BranchId AND Id=@Id", connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@Id", transferId)
                connection.Open()
                Return Convert.ToInt32(command.ExecuteScalar(), CultureInfo.InvariantCulture)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Expects the column names produced by the three product queries. VariantCode already falls
    ''' back to ProductCode in SQL, and IsServiceItem arrives as 0 when null.
    ''' </summary>
    Private Function MapProduct(reader As SqlDataReader) As SalesProductRecord
        Dim product As New SalesProductRecord()
        product.ProductId = Convert.ToInt32(reader("Id"), CultureInfo.InvariantCulture)
        product.ProductName = Convert.ToString(reader("Name"), CultureInfo.InvariantCulture)
        product.Barcode = Convert.ToString(reader("Barcode"), CultureInfo.InvariantCulture)
        product.VariantCode = Convert.ToString(reader("VariantCode"), CultureInfo.InvariantCulture)
        product.BatchNo = Convert.ToString(reader("BatchNo"), CultureInfo.InvariantCulture)
        product.ExpiryDate = ReadNullableDate(reader("ExpiryDate"))
        product.QtyOnHand = Convert.ToDecimal(reader("QtyOnHand"), CultureInfo.InvariantCulture)
        product.PurchasePrice = Convert.ToDecimal(reader("PurchasePrice"), CultureInfo.InvariantCulture)
        product.IsServiceItem = Convert.ToBoolean(reader("IsServiceItem"), CultureInfo.InvariantCulture)
        Return product
    End Function

    ''' <summary>
    ''' Treats DBNull, Nothing and any date in the year 1900 or earlier as no date. This matches the
    ''' product queries, which rank such expiries last.
    ''' </summary>
    Private Function ReadNullableDate(value As Object) As DateTime?
        If value Is Nothing OrElse value Is DBNull.Value Then
            Return Nothing
        End If

        Dim dateValue As DateTime = Convert.ToDateTime(value, CultureInfo.InvariantCulture)
        If dateValue.Year <= 1900 Then
            Return Nothing
        End If

        Return dateValue
    End Function

    Private Function BuildOnHandExpression(productIdExpression As String) As String
        Return _
            "(ISNULL((SELECT SUM(q.Qty) FROM Invoice11 q INNER JOIN Invoice01 qh ON qh.EnterpriseId=q.EnterpriseId AND qh.BranchId=q.BranchId AND qh.Id=q.Id WHERE q.ProductId=" & productIdExpression & " AND qh.BranchId=@BranchId AND q.InvoiceType=2 AND ISNULL(q.Deleted,0)=0 AND ISNULL(qh.Deleted,0)=0),0)" & _
            " - ISNULL((SELECT SUM(q.Qty + ISNULL(q.BonusQty, 0)) FROM Invoice11 q INNER JOIN Invoice01 qh ON qh.EnterpriseId=q.EnterpriseId AND qh.BranchId=q.BranchId AND qh.Id=q.Id WHERE q.ProductId=" & productIdExpression & " AND qh.BranchId=@BranchId AND q.InvoiceType=4 AND ISNULL(q.Deleted,0)=0 AND ISNULL(qh.Deleted,0)=0),0)" & _
            " - ISNULL((SELECT SUM(q.Qty) FROM Invoice11 q INNER JOIN Invoice01 qh ON qh.EnterpriseId=q.EnterpriseId AND qh.BranchId=q.BranchId AND qh.Id=q.Id WHERE q.ProductId=" & productIdExpression & " AND qh.BranchId=@BranchId AND q.InvoiceType=3 AND ISNULL(q.Deleted,0)=0 AND ISNULL(qh.Deleted,0)=0),0)" & _
            " + ISNULL((SELECT SUM(q.Qty) FROM Invoice11 q INNER JOIN Invoice01 qh ON qh.EnterpriseId=q.EnterpriseId AND qh.BranchId=q.BranchId AND qh.Id=q.Id WHERE q.ProductId=" & productIdExpression & " AND qh.BranchId=@BranchId AND q.InvoiceType=5 AND ISNULL(q.Deleted,0)=0 AND ISNULL(qh.Deleted,0)=0),0)" & _
            " - ISNULL((SELECT SUM(d.Qty) FROM DamageItemLines d INNER JOIN DamageItemHeaders h ON h.EnterpriseId=d.EnterpriseId AND h.BranchId=d.BranchId AND h.Id=d.DamageId WHERE d.ProductId=" & productIdExpression & " AND h.BranchId=@BranchId AND ISNULL(h.Deleted,0)=0),0)" & _
            " + ISNULL((SELECT SUM(t.Qty) FROM InventoryTransferLines t INNER JOIN InventoryTransferHeaders h ON h.EnterpriseId=t.EnterpriseId AND h.FromBranchId=t.FromBranchId AND h.Id=t.TransferId WHERE t.ProductId=" & productIdExpression & " AND h.ToBranchId=@BranchId AND ISNULL(h.Deleted,0)=0),0)" & _
            " - ISNULL((SELECT SUM(t.Qty) FROM InventoryTransferLines t INNER JOIN InventoryTransferHeaders h ON h.EnterpriseId=t.EnterpriseId AND h.FromBranchId=t.FromBranchId AND h.Id=t.TransferId WHERE t.ProductId=" & productIdExpression & " AND h.FromBranchId=@BranchId AND ISNULL(h.Deleted,0)=0),0))"
    End Function

End Class
