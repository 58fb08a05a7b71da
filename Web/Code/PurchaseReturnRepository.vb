' Reads and writes supplier purchase returns, keeping headers in Invoice01 and lines in Invoice11.
' Every query here filters by the caller's enterprise and branch, except the next-Id lookup, which
' spans the whole enterprise. A return starts from a purchase invoice whose lines come back with
' the quantity still returnable after earlier non-deleted returns. Saving writes a return header
' that stores the purchase's Id in its InvoiceId column, plus one line row per item, all in a
' single transaction. Editing soft-deletes the old line rows and inserts the new list, while
' deleting flags the header and its lines. For non-admin callers, the history, detail and delete
' calls only reach returns they created.
Imports System.Data.SqlClient
Imports System.Globalization

Public Class PurchaseReturnRepository
    ''' <summary>
    ''' InvoiceType value of the purchase invoices that returns are raised against. It filters both
    ''' the header lookup and the purchased-line query.
    ''' </summary>
    Private Const PurchaseInvoiceType As Integer = 2
    ''' <summary>
    ''' InvoiceType value written on every return header and line row. Every read, update and soft
    ''' delete of a return filters on it.
    ''' </summary>
    Private Const PurchaseReturnType As Integer = 3
    ''' <summary>
    ''' Status stored on newly inserted return headers. Edits never rewrite the Status column.
    ''' </summary>
    Private Const CompletedStatus As Integer = 2

    ''' <summary>
    ''' Returns the supplier list for the caller's enterprise and branch by passing both ids to the
    ''' purchase invoice repository.
    ''' </summary>
    Public Function GetSuppliers(currentUser As UserIdentity) As List(Of CustomerRecord)
        Dim repo As New PurchaseInvoiceRepository
        Return repo.GetSuppliers(currentUser.EnterpriseId, currentUser.BranchId)
    End Function

    ''' <summary>
    ''' Looks up one purchase invoice by the number a user typed and attaches its still-returnable
    ''' lines. Returns Nothing when the input is blank or no purchase matches. Pass
    ''' excludeReturnInvoiceId when editing an existing return, so that return's own quantities
    ''' count as available again instead of already returned.
    ''' </summary>
    Public Function GetPurchaseInvoiceForReturn(currentUser As UserIdentity, invoiceNumber As String, Optional excludeReturnInvoiceId As Integer = 0) As PurchaseReturnSourceInvoiceRecord
        ' Blank or whitespace input returns early, so no query runs for an empty search.
        If String.IsNullOrWhiteSpace(invoiceNumber) Then Return Nothing

        Using connection = DatabaseFactory.CreateConnection()
            ' The typed text is compared as a string against SerialId, Id and ManualInvoiceNo at
            ' once. When several rows match, ORDER BY Id DESC picks the newest. For example, "15"
            ' can match serial 15 of one invoice and Id 15 of another, and the one with the higher
            ' Id wins. Only non-deleted purchase invoices of the caller's branch qualify.
            Using command As New SqlCommand("SELECT TOP 1 Id, SerialId, [Date], ManualInvoiceNo, AccountId, CustomerName, MobileNo " & _
                                            "FROM Invoice01 WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId " & _
                                            "AND InvoiceType=@InvoiceType AND Deleted=0 " & _
                                            "AND (CONVERT(nvarchar(30), SerialId)=@InvoiceNumber OR CONVERT(nvarchar(30), Id)=@InvoiceNumber " & _
                                            "OR ISNULL(ManualInvoiceNo,'')=@InvoiceNumber) ORDER BY Id DESC", connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@InvoiceType", PurchaseInvoiceType)
                ' Trimming makes " 15 " match the same invoice as "15".
                command.Parameters.AddWithValue("@InvoiceNumber", invoiceNumber.Trim())

                connection.Open()
                Using reader = command.ExecuteReader()
                    ' Leaving here disposes the reader, command and connection through the
                    ' enclosing Using blocks.
                    If Not reader.Read() Then Return Nothing

                    Dim invoice As New PurchaseReturnSourceInvoiceRecord With {
                        .InvoiceId = Convert.ToInt32(reader("Id"), CultureInfo.InvariantCulture),
                        .SerialId = Convert.ToInt32(reader("SerialId"), CultureInfo.InvariantCulture),
                        .InvoiceDate = Convert.ToDateTime(reader("Date"), CultureInfo.InvariantCulture),
                        .ManualInvoiceNo = Convert.ToString(reader("ManualInvoiceNo"), CultureInfo.InvariantCulture),
                        .AccountId = If(reader("AccountId") Is DBNull.Value, 0, Convert.ToInt32(reader("AccountId"), CultureInfo.InvariantCulture)),
                        .SupplierName = Convert.ToString(reader("CustomerName"), CultureInfo.InvariantCulture),
                        .MobileNo = Convert.ToString(reader("MobileNo"), CultureInfo.InvariantCulture),
                        .Lines = New List(Of SalesInvoiceLineRecord)
                    }
                    ' The reader must be closed before GetReturnableLines runs its own command on
                    ' this same connection. A connection without multiple active result sets
                    ' rejects a second command while a reader is still open.
                    reader.Close()
                    ' Replaces the empty placeholder list with the grouped purchase lines. Fully
                    ' returned lines are already filtered out.
                    invoice.Lines = GetReturnableLines(connection, currentUser, invoice.InvoiceId, excludeReturnInvoiceId)
                    Return invoice
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Lists up to 300 non-deleted return headers, newest entry first, with optional date range and
    ''' text filters. Non-admins only see returns they entered. The SQL text and its parameters are
    ''' built together, so each optional clause comes with exactly the parameter it uses.
    ''' </summary>
    Public Function GetReturnInvoiceHistory(currentUser As UserIdentity, isAdmin As Boolean, fromDate As Date?, toDate As Date?, searchText As String) As List(Of InvoiceHistoryRecord)
        ' The LEFT JOIN keeps returns whose login row is missing; LoginName is then an empty
        ' string. TOP 300 is applied after ORDER BY EntryTime DESC, so the most recent 300 are
        ' kept.
        Dim sql As String = "SELECT TOP 300 i.Id, i.SerialId, i.Date, i.CustomerName, i.ManualInvoiceNo, i.Total, i.LoginId, " & _
                            "ISNULL(l.LoginName, '') AS LoginName, ISNULL(i.DeletedReason, '') AS DeletedReason " & _
                            "FROM Invoice01 i LEFT JOIN Logins l ON l.EnterpriseId=i.EnterpriseId AND l.LoginId=i.LoginId " & _
                            "WHERE i.EnterpriseId=@EnterpriseId AND i.BranchId=@BranchId " & _
                            "AND i.InvoiceType=@InvoiceType AND ISNULL(i.Deleted,0)=0"

        ' Restricts non-admins to rows whose LoginId is their own user id. The matching parameter
        ' is added further down under the same condition.
        If Not isAdmin Then sql &= " AND i.LoginId=@LoginId"

        Dim history As New List(Of InvoiceHistoryRecord)
        Using connection = DatabaseFactory.CreateConnection()
            ' The command starts with empty text because the WHERE clause is still being extended.
            ' CommandText is assigned only after every filter and the ORDER BY are appended.
            Using command As New SqlCommand(String.Empty, connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@InvoiceType", PurchaseReturnType)
                If Not isAdmin Then command.Parameters.AddWithValue("@LoginId", currentUser.UserId)
                If fromDate.HasValue Then
                    ' Both sides are cast to date, so the bounds are inclusive whole days. For
                    ' example, from the 1st to the 3rd includes returns stamped any time on the
                    ' 3rd.
                    sql &= " AND CAST(i.Date AS date) >= @FromDate"
                    command.Parameters.AddWithValue("@FromDate", fromDate.Value.Date)
                End If
                If toDate.HasValue Then
                    sql &= " AND CAST(i.Date AS date) <= @ToDate"
                    command.Parameters.AddWithValue("@ToDate", toDate.Value.Date)
                End If
                If Not String.IsNullOrWhiteSpace(searchText) Then
                    sql &= " AND (ISNULL(i.CustomerName,'') LIKE @Search OR ISNULL(i.ManualInvoiceNo,'') LIKE @Search OR CONVERT(nvarchar(30), i.SerialId) LIKE @Search OR CONVERT(nvarchar(30), i.InvoiceId) LIKE @Search)"
                    ' The trimmed text is wrapped in % so each listed column is matched as a
                    ' substring. Searching "12" finds serial 112 as well as 120.
                    command.Parameters.AddWithValue("@Search", "%" & searchText.Trim() & "%")
                End If
                ' Ordering is appended last because it must follow every WHERE condition in the
                ' statement text.
                sql &= " ORDER BY i.EntryTime DESC"
                command.CommandText = sql

                connection.Open()
                Using reader = command.ExecuteReader()
                    While reader.Read()
                        history.Add(New InvoiceHistoryRecord With {
                            .InvoiceId = Convert.ToInt32(reader("Id"), CultureInfo.InvariantCulture),
                            .SerialId = Convert.ToInt32(reader("SerialId"), CultureInfo.InvariantCulture),
                            .InvoiceDate = Convert.ToDateTime(reader("Date"), CultureInfo.InvariantCulture),
                            .CustomerName = Convert.ToString(reader("CustomerName"), CultureInfo.InvariantCulture),
                            .ManualInvoiceNo = Convert.ToString(reader("ManualInvoiceNo"), CultureInfo.InvariantCulture),
                            .Total = Convert.ToDecimal(reader("Total"), CultureInfo.InvariantCulture),
                            .LoginId = Convert.ToInt32(reader("LoginId"), CultureInfo.InvariantCulture),
                            .LoginName = Convert.ToString(reader("LoginName"), CultureInfo.InvariantCulture),
                            .DeletedReason = Convert.ToString(reader("DeletedReason"), CultureInfo.InvariantCulture)
                        })
                    End While
                End Using
            End Using
        End Using
        Return history
    End Function

    ''' <summary>
    ''' Loads one non-deleted return with its audit names and saved lines. Returns Nothing when the
    ''' Id does not exist, is another type, is deleted, or, for a non-admin, was entered by someone
    ''' else.
    ''' </summary>
    Public Function GetReturnInvoiceById(currentUser As UserIdentity, invoiceId As Integer, isAdmin As Boolean) As SalesReturnInvoiceRecord
        ' The self-join on Invoice01 through i.InvoiceId fetches the serial number of the purchase
        ' the return was raised against. Three LEFT JOINs to Logins resolve the creator, last
        ' modifier and deleter names, each defaulting to an empty string when no login matches.
        Dim sql As String = "SELECT TOP 1 i.Id, i.SerialId, i.InvoiceId, source.SerialId AS SourceSerialId, i.AccountId, i.CustomerName, i.ManualInvoiceNo, i.Remarks, i.Date, i.LoginId, " & _
                            "ISNULL(createdUser.LoginName, '') AS CreatedByName, i.EntryTime, i.ModifiedBy, ISNULL(modifiedUser.LoginName, '') AS ModifiedByName, i.ModifiedTime, " & _
                            "i.DeletedBy, ISNULL(deletedUser.LoginName, '') AS DeletedByName, i.DeletedTime, i.DeletedReason FROM Invoice01 i " & _
                            "LEFT JOIN Invoice01 source ON source.EnterpriseId=i.EnterpriseId AND source.BranchId=i.BranchId AND source.Id=i.InvoiceId " & _
                            "LEFT JOIN Logins createdUser ON createdUser.EnterpriseId=i.EnterpriseId AND createdUser.LoginId=i.LoginId " & _
                            "LEFT JOIN Logins modifiedUser ON modifiedUser.EnterpriseId=i.EnterpriseId AND modifiedUser.LoginId=i.ModifiedBy " & _
                            "LEFT JOIN Logins deletedUser ON deletedUser.EnterpriseId=i.EnterpriseId AND deletedUser.LoginId=i.DeletedBy " & _
                            "WHERE i.EnterpriseId=@EnterpriseId AND i.BranchId=@BranchId " & _
                            "AND i.Id=@InvoiceId AND i.InvoiceType=@InvoiceType AND ISNULL(i.Deleted,0)=0"
        ' Same ownership rule as the history list: non-admins can open only returns whose LoginId
        ' equals their user id.
        If Not isAdmin Then sql &= " AND i.LoginId=@LoginId"

        Using connection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@InvoiceId", invoiceId)
                command.Parameters.AddWithValue("@InvoiceType", PurchaseReturnType)
                If Not isAdmin Then command.Parameters.AddWithValue("@LoginId", currentUser.UserId)
                connection.Open()
                Using reader = command.ExecuteReader()
                    If Not reader.Read() Then Return Nothing
                    Dim invoice As New SalesReturnInvoiceRecord With {
                        .InvoiceId = Convert.ToInt32(reader("Id"), CultureInfo.InvariantCulture),
                        .SerialId = Convert.ToInt32(reader("SerialId"), CultureInfo.InvariantCulture),
                        .SourceInvoiceId = If(reader("InvoiceId") Is DBNull.Value, 0, Convert.ToInt32(reader("InvoiceId"), CultureInfo.InvariantCulture)),
                        .SourceInvoiceSerialId = If(reader("SourceSerialId") Is DBNull.Value, 0, Convert.ToInt32(reader("SourceSerialId"), CultureInfo.InvariantCulture)),
                        .AccountId = If(reader("AccountId") Is DBNull.Value, 0, Convert.ToInt32(reader("AccountId"), CultureInfo.InvariantCulture)),
                        .CustomerName = Convert.ToString(reader("CustomerName"), CultureInfo.InvariantCulture),
                        .ManualInvoiceNo = Convert.ToString(reader("ManualInvoiceNo"), CultureInfo.InvariantCulture),
                        .Remarks = Convert.ToString(reader("Remarks"), CultureInfo.InvariantCulture),
                        .EntryDate = Convert.ToDateTime(reader("Date"), CultureInfo.InvariantCulture),
                        .CreatedByLoginId = If(reader("LoginId") Is DBNull.Value, 0, Convert.ToInt32(reader("LoginId"), CultureInfo.InvariantCulture)),
                        .CreatedByName = Convert.ToString(reader("CreatedByName"), CultureInfo.InvariantCulture),
                        .CreatedOn = If(reader("EntryTime") Is DBNull.Value, CType(Nothing, Date?), Convert.ToDateTime(reader("EntryTime"), CultureInfo.InvariantCulture)),
                        .ModifiedByLoginId = If(reader("ModifiedBy") Is DBNull.Value, 0, Convert.ToInt32(reader("ModifiedBy"), CultureInfo.InvariantCulture)),
                        .ModifiedByName = Convert.ToString(reader("ModifiedByName"), CultureInfo.InvariantCulture),
                        .ModifiedOn = If(reader("ModifiedTime") Is DBNull.Value, CType(Nothing, Date?), Convert.ToDateTime(reader("ModifiedTime"), CultureInfo.InvariantCulture)),
                        .DeletedByLoginId = If(reader("DeletedBy") Is DBNull.Value, 0, Convert.ToInt32(reader("DeletedBy"), CultureInfo.InvariantCulture)),
                        .DeletedByName = Convert.ToString(reader("DeletedByName"), CultureInfo.InvariantCulture),
                        .DeletedOn = If(reader("DeletedTime") Is DBNull.Value, CType(Nothing, Date?), Convert.ToDateTime(reader("DeletedTime"), CultureInfo.InvariantCulture)),
                        .DeletedReason = Convert.ToString(reader("DeletedReason"), CultureInfo.InvariantCulture),
                        .Lines = New List(Of SalesInvoiceLineRecord)
                    }
                    ' Closed before the line query for the same one-reader-per-connection reason
                    ' as in the purchase lookup.
                    reader.Close()
                    ' Loads this return's own active lines. Each line's quantity doubles as its
                    ' returnable quantity.
                    invoice.Lines = GetExistingReturnLines(connection, currentUser, invoiceId)
                    Return invoice
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Writes a return and returns its Id. A returnInvoiceId greater than 0 edits that return;
    ''' otherwise a new one is created. All header and line writes share one transaction, so a
    ''' failure leaves neither a header without lines nor a partial line set.
    ''' </summary>
    Public Function SaveReturnInvoice(currentUser As UserIdentity, returnInvoiceId As Integer, sourceInvoiceId As Integer, supplierId As Integer, supplierName As String, mobileNo As String, manualInvoiceNo As String, remarks As String, lines As List(Of SalesInvoiceLineRecord)) As Integer
        ' An edit keeps the existing Id and SerialId. A new return gets the next Id across the
        ' whole enterprise, read inside the transaction, and a serial scoped to enterprise, branch
        ' and return type, read on its own connection before the transaction starts.
        Dim invoiceId As Integer = returnInvoiceId
        ' For an edit, the stored SerialId is reread so the rewritten lines keep the header's
        ' serial.
        Dim serialId As Integer = If(returnInvoiceId > 0, GetSerialId(currentUser, returnInvoiceId, PurchaseReturnType), GetNextSerialId(currentUser.EnterpriseId, currentUser.BranchId, PurchaseReturnType))
        ' Line rows get today's date, while the header's date comes from nowValue in
        ' FillHeaderParameters. Both use the local clock.
        Dim invoiceDate As Date = Date.Today
        ' One timestamp is taken once and reused for the header's entry and modified times and for
        ' every line.
        Dim nowValue As Date = Date.Now
        ' Header totals are sums over the submitted lines. For example, lines with Amount 40 and
        ' 60 give Total 100, which is also stored as NetAmount and Cost. An empty list gives zero
        ' totals and a header with no lines.
        Dim grossTotal As Decimal = lines.Sum(Function(item) item.GrossAmount)
        Dim discountTotal As Decimal = lines.Sum(Function(item) item.TotalDiscount)
        Dim total As Decimal = lines.Sum(Function(item) item.Amount)

        Using connection = DatabaseFactory.CreateConnection()
            connection.Open()
            Using transaction = connection.BeginTransaction()
                Try
                    If returnInvoiceId > 0 Then
                        ' The edit path rewrites header fields and totals but leaves SerialId,
                        ' Date and the creator untouched. It then retires every current line,
                        ' because the submitted list replaces them all.
                        UpdateHeader(connection, transaction, currentUser, invoiceId, sourceInvoiceId, supplierId, supplierName, mobileNo, manualInvoiceNo, remarks, grossTotal, discountTotal, total, nowValue)
                        MarkReturnLinesDeleted(connection, transaction, currentUser, invoiceId)
                    Else
                        ' The Id is read under UPDLOCK and HOLDLOCK inside this transaction, so
                        ' the locks are held until commit or rollback while the header is
                        ' inserted.
                        invoiceId = GetNextInvoiceId(connection, transaction, currentUser.EnterpriseId)
                        InsertHeader(connection, transaction, currentUser, invoiceId, serialId, sourceInvoiceId, supplierId, supplierName, mobileNo, manualInvoiceNo, remarks, grossTotal, discountTotal, total, nowValue)
                    End If
                    ' SrNo is numbered 1..n in list order, which is the order
                    ' GetExistingReturnLines reads the lines back in.
                    For index As Integer = 0 To lines.Count - 1
                        InsertLine(connection, transaction, currentUser, invoiceId, serialId, invoiceDate, supplierId, index + 1, lines(index), nowValue)
                    Next
                    transaction.Commit()
                Catch
                    transaction.Rollback()
                    Throw
                End Try
            End Using
        End Using
        Return invoiceId
    End Function

    ''' <summary>
    ''' Flags one return as deleted, records who deleted it, when and why, and retires its lines in
    ''' the same transaction. Returns False when no header row was changed: the Id is missing,
    ''' already deleted, another type, or, for a non-admin, not their own. deleteReason is trimmed,
    ''' so it must not be Nothing.
    ''' </summary>
    Public Function SoftDeleteReturnInvoice(currentUser As UserIdentity, invoiceId As Integer, deleteReason As String, isAdmin As Boolean) As Boolean
        ' The deleter and time are also written to ModifiedBy and ModifiedTime, so the
        ' last-modified audit reflects the deletion.
        Dim sql As String = "UPDATE Invoice01 SET Deleted=1, DeletedBy=@DeletedBy, DeletedTime=@DeletedTime, " & _
                            "DeletedReason=@DeletedReason, ModifiedBy=@DeletedBy, ModifiedTime=@DeletedTime " & _
                            "WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId " & _
                            "AND Id=@InvoiceId AND InvoiceType=@InvoiceType AND ISNULL(Deleted,0)=0"
        If Not isAdmin Then sql &= " AND LoginId=@LoginId"

        Using connection = DatabaseFactory.CreateConnection()
            connection.Open()
            Using transaction = connection.BeginTransaction()
                Using command As New SqlCommand(sql, connection, transaction)
                    command.Parameters.AddWithValue("@DeletedBy", currentUser.UserId)
                    command.Parameters.AddWithValue("@DeletedTime", Date.Now)
                    command.Parameters.AddWithValue("@DeletedReason", deleteReason.Trim())
                    command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                    command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                    command.Parameters.AddWithValue("@InvoiceId", invoiceId)
                    command.Parameters.AddWithValue("@InvoiceType", PurchaseReturnType)
                    If Not isAdmin Then command.Parameters.AddWithValue("@LoginId", currentUser.UserId)
                    Dim affectedRows As Integer = command.ExecuteNonQuery()
                    ' Lines are retired only when the header update actually hit a row. A rejected
                    ' delete therefore leaves the lines active.
                    If affectedRows > 0 Then MarkReturnLinesDeleted(connection, transaction, currentUser, invoiceId)
                    transaction.Commit()
                    Return affectedRows > 0
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Returns the stored date of a non-deleted return in the caller's branch, or Nothing when none
    ''' matches. Unlike the history and detail queries, it applies no ownership filter.
    ''' </summary>
    Public Function GetInvoiceDate(currentUser As UserIdentity, invoiceId As Integer) As Date?
        Using connection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT TOP 1 [Date] FROM Invoice01 WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND Id=@InvoiceId AND InvoiceType=@InvoiceType AND ISNULL(Deleted,0)=0", connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@InvoiceId", invoiceId)
                command.Parameters.AddWithValue("@InvoiceType", PurchaseReturnType)
                connection.Open()
                Dim result = command.ExecuteScalar()
                ' ExecuteScalar yields Nothing when no row matches and DBNull when the column is
                ' NULL; both map to Nothing.
                If result Is Nothing OrElse result Is DBNull.Value Then Return Nothing
                Return Convert.ToDateTime(result, CultureInfo.InvariantCulture)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Public access to the stored serial of a return in the caller's branch.
    ''' </summary>
    Public Function GetReturnSerialId(currentUser As UserIdentity, invoiceId As Integer) As Integer
        Return GetSerialId(currentUser, invoiceId, PurchaseReturnType)
    End Function

    ''' <summary>
    ''' Builds the list of purchase lines that can still be returned. Purchased rows are grouped by
    ''' product, batch and expiry, and quantity already taken back by non-deleted returns of this
    ''' purchase is subtracted. Groups with nothing left are dropped. The connection must already be
    ''' open, and no other reader may be active on it.
    ''' </summary>
    Private Function GetReturnableLines(connection As SqlConnection, currentUser As UserIdentity, sourceInvoiceId As Integer, excludeReturnInvoiceId As Integer) As List(Of SalesInvoiceLineRecord)
        ' The correlated subquery matches return lines to a purchase group by product, trimmed
        ' batch number and expiry date. A NULL batch compares as an empty string and a NULL expiry
        ' as 1900-01-01, which is what InsertLine writes when a line has no expiry. This lets a
        ' return saved without an expiry match a purchase line whose expiry is NULL.
        Dim sql As String = "SELECT d.ProductId, p.Name AS ProductName, p.Barcode, d.BatchNo, d.ExpiryDate, " & _
                            "SUM(d.Qty) AS PurchaseQty, MAX(d.Rate) AS Rate, MAX(d.DiscountPer) AS DiscountPercent, " & _
                            "MAX(d.DiscountPerUnit) AS DiscountPerUnit, MAX(d.MarketSalePrice) AS MarketSalePrice, MAX(d.Cost) AS LineCost, " & _
                            "ISNULL((SELECT SUM(r.Qty) FROM Invoice11 r " & _
                            "INNER JOIN Invoice01 rh ON rh.EnterpriseId=r.EnterpriseId AND rh.BranchId=r.BranchId AND rh.Id=r.Id " & _
                            "WHERE rh.InvoiceType=@ReturnInvoiceType AND rh.InvoiceId=@SourceInvoiceId " & _
                            "AND rh.EnterpriseId=@EnterpriseId AND rh.BranchId=@BranchId " & _
                            "AND ISNULL(LTRIM(RTRIM(r.BatchNo)),'')=ISNULL(LTRIM(RTRIM(d.BatchNo)),'') " & _
                            "AND ISNULL(CAST(r.ExpiryDate AS date),'19000101')=ISNULL(CAST(d.ExpiryDate AS date),'19000101') " & _
                            "AND r.ProductId=d.ProductId AND ISNULL(r.Deleted,0)=0 AND ISNULL(rh.Deleted,0)=0), 0) AS ReturnedQty " & _
                            "FROM Invoice11 d INNER JOIN Products p ON p.EnterpriseId=d.EnterpriseId AND p.Id=d.ProductId " & _
                            "WHERE d.EnterpriseId=@EnterpriseId AND d.BranchId=@BranchId AND d.Id=@SourceInvoiceId " & _
                            "AND d.InvoiceType=@InvoiceType AND ISNULL(d.Deleted,0)=0 " & _
                            "GROUP BY d.ProductId, p.Name, p.Barcode, d.BatchNo, d.ExpiryDate ORDER BY p.Name"
        ' Adds the edited return's Id to the subquery's conditions so its own lines are not
        ' counted as already returned. The search text must match the SQL string exactly; if
        ' either is changed without the other, the exclusion is silently left out.
        If excludeReturnInvoiceId > 0 Then
            sql = sql.Replace("AND ISNULL(r.Deleted,0)=0 AND ISNULL(rh.Deleted,0)=0)", "AND ISNULL(r.Deleted,0)=0 AND ISNULL(rh.Deleted,0)=0 AND rh.Id<>@ExcludeReturnInvoiceId)")
        End If

        Dim lines As New List(Of SalesInvoiceLineRecord)
        Using command As New SqlCommand(sql, connection)
            command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
            command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
            command.Parameters.AddWithValue("@SourceInvoiceId", sourceInvoiceId)
            command.Parameters.AddWithValue("@InvoiceType", PurchaseInvoiceType)
            command.Parameters.AddWithValue("@ReturnInvoiceType", PurchaseReturnType)
            ' The parameter is added under the same condition as the text replacement, so the
            ' statement never references it without a value.
            If excludeReturnInvoiceId > 0 Then command.Parameters.AddWithValue("@ExcludeReturnInvoiceId", excludeReturnInvoiceId)
            Using reader = command.ExecuteReader()
                While reader.Read()
                    Dim purchaseQty As Decimal = Convert.ToDecimal(reader("PurchaseQty"), CultureInfo.InvariantCulture)
                    Dim returnedQty As Decimal = Convert.ToDecimal(reader("ReturnedQty"), CultureInfo.InvariantCulture)
                    ' Worked case: 10 purchased, 3 returned elsewhere gives 7. Over-returned
                    ' groups, such as 10 purchased and 12 returned, clamp to 0 and are skipped on
                    ' the next line.
                    Dim returnableQty As Decimal = Math.Max(purchaseQty - returnedQty, 0D)
                    ' Fully returned groups produce no line at all, so the caller only sees
                    ' products that still have quantity to send back.
                    If returnableQty <= 0D Then Continue While
                    ' A NULL cost is treated as 0, which makes the derived purchase price 0 for
                    ' that group.
                    Dim lineCost As Decimal = If(reader("LineCost") Is DBNull.Value, 0D, Convert.ToDecimal(reader("LineCost"), CultureInfo.InvariantCulture))
                    ' Qty starts at the full returnable amount, which the caller can lower.
                    ' ReturnableQty keeps the ceiling.
                    lines.Add(New SalesInvoiceLineRecord With {
                        .ProductId = Convert.ToInt32(reader("ProductId"), CultureInfo.InvariantCulture),
                        .ProductName = Convert.ToString(reader("ProductName"), CultureInfo.InvariantCulture),
                        .Barcode = Convert.ToString(reader("Barcode"), CultureInfo.InvariantCulture),
                        .BatchNo = Convert.ToString(reader("BatchNo"), CultureInfo.InvariantCulture),
                        .ExpiryDate = ReadNullableDate(reader("ExpiryDate")),
                        .Qty = returnableQty,
                        .ReturnableQty = returnableQty,
                        .Rate = Convert.ToDecimal(reader("Rate"), CultureInfo.InvariantCulture),
                        .DiscountPercent = Convert.ToDecimal(reader("DiscountPercent"), CultureInfo.InvariantCulture),
                        .DiscountPerUnit = Convert.ToDecimal(reader("DiscountPerUnit"), CultureInfo.InvariantCulture),
                        .MarketSalePrice = Convert.ToDecimal(reader("MarketSalePrice"), CultureInfo.InvariantCulture),
                        .PurchasePrice = If(purchaseQty > 0D, Math.Round(lineCost / purchaseQty, 2), Convert.ToDecimal(reader("Rate"), CultureInfo.InvariantCulture))
                    })
                End While
            End Using
        End Using
        Return lines
    End Function

    ''' <summary>
    ''' Reads the active lines of a saved return in SrNo order, reusing the caller's open
    ''' connection. ReturnableQty is set to each line's own quantity.
    ''' </summary>
    Private Function GetExistingReturnLines(connection As SqlConnection, currentUser As UserIdentity, returnInvoiceId As Integer) As List(Of SalesInvoiceLineRecord)
        Dim lines As New List(Of SalesInvoiceLineRecord)
        Using command As New SqlCommand("SELECT d.ProductId, p.Name AS ProductName, p.Barcode, d.BatchNo, d.ExpiryDate, " & _
                                        "d.Qty, d.Rate, d.DiscountPer, d.DiscountPerUnit, d.MarketSalePrice, d.Cost " & _
                                        "FROM Invoice11 d INNER JOIN Products p ON p.EnterpriseId=d.EnterpriseId AND p.Id=d.ProductId " & _
                                        "WHERE d.EnterpriseId=@EnterpriseId AND d.BranchId=@BranchId " & _
                                        "AND d.Id=@InvoiceId AND d.InvoiceType=@InvoiceType AND ISNULL(d.Deleted,0)=0 ORDER BY d.SrNo", connection)
            command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
            command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
            command.Parameters.AddWithValue("@InvoiceId", returnInvoiceId)
            command.Parameters.AddWithValue("@InvoiceType", PurchaseReturnType)
            Using reader = command.ExecuteReader()
                While reader.Read()
                    Dim qty As Decimal = Convert.ToDecimal(reader("Qty"), CultureInfo.InvariantCulture)
                    Dim lineCost As Decimal = If(reader("Cost") Is DBNull.Value, 0D, Convert.ToDecimal(reader("Cost"), CultureInfo.InvariantCulture))
                    lines.Add(New SalesInvoiceLineRecord With {
                        .ProductId = Convert.ToInt32(reader("ProductId"), CultureInfo.InvariantCulture),
                        .ProductName = Convert.ToString(reader("ProductName"), CultureInfo.InvariantCulture),
                        .Barcode = Convert.ToString(reader("Barcode"), CultureInfo.InvariantCulture),
                        .BatchNo = Convert.ToString(reader("BatchNo"), CultureInfo.InvariantCulture),
                        .ExpiryDate = ReadNullableDate(reader("ExpiryDate")),
                        .Qty = qty,
                        .ReturnableQty = qty,
                        .Rate = Convert.ToDecimal(reader("Rate"), CultureInfo.InvariantCulture),
                        .DiscountPercent = Convert.ToDecimal(reader("DiscountPer"), CultureInfo.InvariantCulture),
                        .DiscountPerUnit = Convert.ToDecimal(reader("DiscountPerUnit"), CultureInfo.InvariantCulture),
                        .MarketSalePrice = Convert.ToDecimal(reader("MarketSalePrice"), CultureInfo.InvariantCulture),
                        .PurchasePrice = If(qty > 0D, Math.Round(lineCost / qty, 2), 0D)
                    })
                End While
            End Using
        End Using
        Return lines
    End Function

    ''' <summary>
    ''' Inserts a new return header within the caller's transaction. Columns unused by returns, such
    ''' as payment, market-sale and GP fields, are written as literal zeros or NULL. NetAmount and
    ''' Cost receive the same total as Total, and InvoiceId stores the source purchase Id. The
    ''' placeholders must stay in step with the parameters FillHeaderParameters adds.
    ''' </summary>
    Private Sub InsertHeader(connection As SqlConnection, transaction As SqlTransaction, currentUser As UserIdentity, invoiceId As Integer, serialId As Integer, sourceInvoiceId As Integer, supplierId As Integer, supplierName As String, mobileNo As String, manualInvoiceNo As String, remarks As String, grossTotal As Decimal, discountTotal As Decimal, total As Decimal, nowValue As Date)
        Using command As New SqlCommand("INSERT INTO Invoice01 (EnterpriseId, BranchId, Id, SerialId, Date, StaffShiftId, CashierId, InvoiceType, " & _
                                        "AccountId, CustomerName, MobileNo, ManualInvoiceNo, GrossAmountTotal, ProductWiseDiscountTotal, Total, " & _
                                        "TotalMarketSaleValue, TotalOurSaleValue, TotalAnticipatedGP, Discount, NetAmount, CashReceived, ChangeReturned, " & _
                                        "Payment, Balance, PaymentAccountId, CustomerSaving, Remarks, SpecialRemarks, InvoiceId, Status, LoginId, EntryTime, " & _
                                        "ModifiedBy, ModifiedTime, Deleted, DeletedBy, DeletedTime, DeletedReason, Restricted, Cost) " & _
                                        "VALUES (@EnterpriseId, @BranchId, @Id, @SerialId, @Date, 0, @CashierId, @InvoiceType, " & _
                                        "@AccountId, @CustomerName, @MobileNo, @ManualInvoiceNo, @GrossAmountTotal, @ProductWiseDiscountTotal, @Total, " & _
                                        "0, @TotalOurSaleValue, 0, 0, @Total, 0, 0, " & _
                                        "0, 0, 0, 0, @Remarks, NULL, @SourceInvoiceId, @Status, @LoginId, @EntryTime, " & _
                                        "@ModifiedBy, @ModifiedTime, 0, 0, @DeletedTime, NULL, 0, @Cost)", connection, transaction)
            ' The VALUES list reuses @Total for both Total and NetAmount, and a single parameter
            ' value serves both.
            FillHeaderParameters(command, currentUser, invoiceId, serialId, sourceInvoiceId, supplierId, supplierName, mobileNo, manualInvoiceNo, remarks, grossTotal, discountTotal, total, nowValue)
            command.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Updates an existing return header within the caller's transaction. SerialId, Date, Status,
    ''' LoginId and EntryTime are left unchanged, so the original creator and entry time survive
    ''' edits. The WHERE clause also checks InvoiceType, so an Id belonging to another invoice type
    ''' is not touched.
    ''' </summary>
    Private Sub UpdateHeader(connection As SqlConnection, transaction As SqlTransaction, currentUser As UserIdentity, invoiceId As Integer, sourceInvoiceId As Integer, supplierId As Integer, supplierName As String, mobileNo As String, manualInvoiceNo As String, remarks As String, grossTotal As Decimal, discountTotal As Decimal, total As Decimal, nowValue As Date)
        Using command As New SqlCommand("UPDATE Invoice01 SET AccountId=@AccountId, CustomerName=@CustomerName, MobileNo=@MobileNo, " & _
                                        "ManualInvoiceNo=@ManualInvoiceNo, GrossAmountTotal=@GrossAmountTotal, ProductWiseDiscountTotal=@ProductWiseDiscountTotal, Total=@Total, " & _
                                        "TotalOurSaleValue=@TotalOurSaleValue, NetAmount=@Total, Remarks=@Remarks, InvoiceId=@SourceInvoiceId, ModifiedBy=@ModifiedBy, ModifiedTime=@ModifiedTime, Cost=@Cost " & _
                                        "WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND Id=@Id AND InvoiceType=@InvoiceType", connection, transaction)
            command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
            command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
            command.Parameters.AddWithValue("@Id", invoiceId)
            command.Parameters.AddWithValue("@InvoiceType", PurchaseReturnType)
            command.Parameters.AddWithValue("@AccountId", supplierId)
            ' Whitespace-only text is stored as NULL; any other text is trimmed. The same rule
            ' applies to mobile number, manual number and remarks here and in
            ' FillHeaderParameters.
            command.Parameters.AddWithValue("@CustomerName", If(Not String.IsNullOrWhiteSpace(supplierName), supplierName.Trim(), CType(DBNull.Value, Object)))
            command.Parameters.AddWithValue("@MobileNo", If(Not String.IsNullOrWhiteSpace(mobileNo), mobileNo.Trim(), CType(DBNull.Value, Object)))
            command.Parameters.AddWithValue("@ManualInvoiceNo", If(Not String.IsNullOrWhiteSpace(manualInvoiceNo), manualInvoiceNo.Trim(), CType(DBNull.Value, Object)))
            command.Parameters.AddWithValue("@GrossAmountTotal", grossTotal)
            command.Parameters.AddWithValue("@ProductWiseDiscountTotal", discountTotal)
            command.Parameters.AddWithValue("@Total", total)
            command.Parameters.AddWithValue("@TotalOurSaleValue", total)
            command.Parameters.AddWithValue("@Remarks", If(Not String.IsNullOrWhiteSpace(remarks), remarks.Trim(), CType(DBNull.Value, Object)))
            command.Parameters.AddWithValue("@SourceInvoiceId", sourceInvoiceId)
            command.Parameters.AddWithValue("@ModifiedBy", currentUser.UserId)
            command.Parameters.AddWithValue("@ModifiedTime", nowValue)
            ' Cost is set to the line total, matching what InsertHeader writes.
            command.Parameters.AddWithValue("@Cost", total)
            command.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Supplies every parameter InsertHeader's statement expects. Its names must match that
    ''' statement's placeholders, since a missing one fails the insert.
    ''' </summary>
    Private Sub FillHeaderParameters(command As SqlCommand, currentUser As UserIdentity, invoiceId As Integer, serialId As Integer, sourceInvoiceId As Integer, supplierId As Integer, supplierName As String, mobileNo As String, manualInvoiceNo As String, remarks As String, grossTotal As Decimal, discountTotal As Decimal, total As Decimal, nowValue As Date)
        command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
        command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
        command.Parameters.AddWithValue("@Id", invoiceId)
        command.Parameters.AddWithValue("@SerialId", serialId)
        ' The header date drops the time part of the save timestamp.
        command.Parameters.AddWithValue("@Date", nowValue.Date)
        ' CashierId, LoginId and ModifiedBy all take the saving user's id.
        command.Parameters.AddWithValue("@CashierId", currentUser.UserId)
        command.Parameters.AddWithValue("@InvoiceType", PurchaseReturnType)
        command.Parameters.AddWithValue("@AccountId", supplierId)
        command.Parameters.AddWithValue("@CustomerName", If(Not String.IsNullOrWhiteSpace(supplierName), supplierName.Trim(), CType(DBNull.Value, Object)))
        command.Parameters.AddWithValue("@MobileNo", If(Not String.IsNullOrWhiteSpace(mobileNo), mobileNo.Trim(), CType(DBNull.Value, Object)))
        command.Parameters.AddWithValue("@ManualInvoiceNo", If(Not String.IsNullOrWhiteSpace(manualInvoiceNo), manualInvoiceNo.Trim(), CType(DBNull.Value, Object)))
        command.Parameters.AddWithValue("@GrossAmountTotal", grossTotal)
        command.Parameters.AddWithValue("@ProductWiseDiscountTotal", discountTotal)
        command.Parameters.AddWithValue("@Total", total)
        command.Parameters.AddWithValue("@TotalOurSaleValue", total)
        command.Parameters.AddWithValue("@Remarks", If(Not String.IsNullOrWhiteSpace(remarks), remarks.Trim(), CType(DBNull.Value, Object)))
        command.Parameters.AddWithValue("@SourceInvoiceId", sourceInvoiceId)
        command.Parameters.AddWithValue("@Status", CompletedStatus)
        command.Parameters.AddWithValue("@LoginId", currentUser.UserId)
        command.Parameters.AddWithValue("@EntryTime", nowValue)
        command.Parameters.AddWithValue("@ModifiedBy", currentUser.UserId)
        command.Parameters.AddWithValue("@ModifiedTime", nowValue)
        ' DeletedTime is filled with the entry timestamp even though the row is inserted with
        ' Deleted set to 0.
        command.Parameters.AddWithValue("@DeletedTime", nowValue)
        command.Parameters.AddWithValue("@Cost", total)
    End Sub

    ''' <summary>
    ''' Inserts one return line under the header's Id and SerialId within the caller's transaction.
    ''' The line's own InvoiceId column is written as 0, and the link to the purchase lives only on
    ''' the header.
    ''' </summary>
    Private Sub InsertLine(connection As SqlConnection, transaction As SqlTransaction, currentUser As UserIdentity, invoiceId As Integer, serialId As Integer, invoiceDate As Date, supplierId As Integer, srNo As Integer, line As SalesInvoiceLineRecord, nowValue As Date)
        Using command As New SqlCommand("INSERT INTO Invoice11 (EnterpriseId, BranchId, Id, SerialId, Date, StaffShiftId, CashierId, InvoiceType, " & _
                                        "PriceEditingMode, PricePER, AccountId, SrNo, ProductId, BatchNo, ExpiryDate, Qty, Rate, GrossAmount, " & _
                                        "DiscountPer, DiscountPerUnit, TotalDiscount, TaxPer, Tax, Amount, MarketSalePrice, MarketSaleValue, OurSalePrice, " & _
                                        "OurSaleValue, AnticipatedGP, AnticipatedGPPer, EntryTime, ModifiedTime, Deleted, InvoiceId, Cost, BonusQty) " & _
                                        "VALUES (@EnterpriseId, @BranchId, @Id, @SerialId, @Date, 0, @CashierId, @InvoiceType, " & _
                                        "0, 1, @AccountId, @SrNo, @ProductId, @BatchNo, @ExpiryDate, @Qty, @Rate, @GrossAmount, " & _
                                        "@DiscountPer, @DiscountPerUnit, @TotalDiscount, 0, 0, @Amount, 0, 0, 0, " & _
                                        "0, 0, 0, @EntryTime, @ModifiedTime, 0, 0, @Cost, 0)", connection, transaction)
            command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
            command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
            command.Parameters.AddWithValue("@Id", invoiceId)
            command.Parameters.AddWithValue("@SerialId", serialId)
            command.Parameters.AddWithValue("@Date", invoiceDate)
            command.Parameters.AddWithValue("@CashierId", currentUser.UserId)
            command.Parameters.AddWithValue("@InvoiceType", PurchaseReturnType)
            command.Parameters.AddWithValue("@AccountId", supplierId)
            command.Parameters.AddWithValue("@SrNo", srNo)
            command.Parameters.AddWithValue("@ProductId", line.ProductId)
            ' A blank batch is stored as NULL. The returnable-quantity subquery treats that the
            ' same as an empty or NULL batch on the purchase side.
            command.Parameters.AddWithValue("@BatchNo", If(Not String.IsNullOrWhiteSpace(line.BatchNo), line.BatchNo.Trim(), CType(DBNull.Value, Object)))
            ' A missing expiry is stored as 1900-01-01 rather than NULL. ReadNullableDate turns
            ' any date in year 1900 or earlier back into no date when the line is read.
            command.Parameters.AddWithValue("@ExpiryDate", If(line.ExpiryDate.HasValue, CType(line.ExpiryDate.Value.Date, Object), New Date(1900, 1, 1)))
            command.Parameters.AddWithValue("@Qty", line.Qty)
            command.Parameters.AddWithValue("@Rate", line.Rate)
            command.Parameters.AddWithValue("@GrossAmount", line.GrossAmount)
            command.Parameters.AddWithValue("@DiscountPer", line.DiscountPercent)
            command.Parameters.AddWithValue("@DiscountPerUnit", line.DiscountPerUnit)
            command.Parameters.AddWithValue("@TotalDiscount", line.TotalDiscount)
            command.Parameters.AddWithValue("@Amount", line.Amount)
            command.Parameters.AddWithValue("@EntryTime", nowValue)
            command.Parameters.AddWithValue("@ModifiedTime", nowValue)
            ' Line cost is the line's Amount, so a later read derives the unit price as Amount
            ' divided by Qty.
            command.Parameters.AddWithValue("@Cost", line.Amount)
            command.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Soft-deletes all active lines of a return within the caller's transaction. The save path
    ''' uses it to clear lines before rewriting them, and the delete path uses it to retire them
    ''' with the header. Lines that are already deleted are skipped, so their ModifiedTime is kept.
    ''' </summary>
    Private Sub MarkReturnLinesDeleted(connection As SqlConnection, transaction As SqlTransaction, currentUser As UserIdentity, invoiceId As Integer)
        Using command As New SqlCommand("UPDATE Invoice11 SET Deleted=1, ModifiedTime=@ModifiedTime " & _
                                        "WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND Id=@InvoiceId " & _
                                        "AND InvoiceType=@InvoiceType AND ISNULL(Deleted,0)=0", connection, transaction)
            ' Takes its own timestamp instead of the caller's nowValue, so it can differ slightly
            ' from the header's times.
            command.Parameters.AddWithValue("@ModifiedTime", Date.Now)
            command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
            command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
            command.Parameters.AddWithValue("@InvoiceId", invoiceId)
            command.Parameters.AddWithValue("@InvoiceType", PurchaseReturnType)
            command.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Returns one more than the largest header Id across the whole enterprise, or 1 when there are
    ''' none. The update and range locks are held until the caller's transaction ends, which keeps
    ''' the chosen Id reserved while the header is inserted.
    ''' </summary>
    Private Function GetNextInvoiceId(connection As SqlConnection, transaction As SqlTransaction, enterpriseId As Integer) As Integer
        Using command As New SqlCommand("SELECT ISNULL(MAX(Id),0)+1 FROM Invoice01 WITH (UPDLOCK, HOLDLOCK) WHERE EnterpriseId=@EnterpriseId", connection, transaction)
            command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
            Return Convert.ToInt32(command.ExecuteScalar(), CultureInfo.InvariantCulture)
        End Using
    End Function

    ''' <summary>
    ''' Gets a new serial from SequenceNumberHelper, passing the distinct serials already used for
    ''' this enterprise, branch and invoice type in ascending order, plus 1 as the last argument.
    ''' The query has no Deleted filter, so serials of deleted invoices are included.
    ''' </summary>
    Private Function GetNextSerialId(enterpriseId As Integer, branchId As Integer, invoiceType As Integer) As Integer
        Using connection = DatabaseFactory.CreateConnection()
            Return SequenceNumberHelper.GetNextMissingInteger(connection, "SELECT DISTINCT SerialId FROM Invoice01 WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND InvoiceType=@InvoiceType ORDER BY SerialId", Sub(command)
                                                                                                                                                                                                                   command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                                                                                                                                                                                                                   command.Parameters.AddWithValue("@BranchId", branchId)
                                                                                                                                                                                                                   command.Parameters.AddWithValue("@InvoiceType", invoiceType)
                                                                                                                                                                                                               End Sub, 1)
        End Using
    End Function

    ''' <summary>
    ''' Reads the stored serial of one header by Id and type in the caller's branch, deleted or not.
    ''' When no row matches, ExecuteScalar returns Nothing, which Convert.ToInt32 turns into 0.
    ''' </summary>
    Private Function GetSerialId(currentUser As UserIdentity, invoiceId As Integer, invoiceType As Integer) As Integer
        Using connection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT TOP 1 SerialId FROM Invoice01 WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND Id=@InvoiceId AND InvoiceType=@InvoiceType", connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@InvoiceId", invoiceId)
                command.Parameters.AddWithValue("@InvoiceType", invoiceType)
                connection.Open()
                Return Convert.ToInt32(command.ExecuteScalar(), CultureInfo.InvariantCulture)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Converts a database date to Date?. DBNull, Nothing and any date in year 1900 or earlier all
    ''' become no date, which undoes the 1900-01-01 value InsertLine stores for a missing expiry.
    ''' </summary>
    Private Function ReadNullableDate(value As Object) As Date?
        If value Is Nothing OrElse value Is DBNull.Value Then Return Nothing
        Dim resultValue As Date = Convert.ToDateTime(value, CultureInfo.InvariantCulture)
        If resultValue.Year <= 1900 Then Return Nothing
        Return resultValue
    End Function
End Class
