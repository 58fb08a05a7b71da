' Keeps in-progress transaction drafts in SQL Server: a header row per draft in TxnDraftHeader
' (type, owner, status, optional serialized context), item rows in TxnDraftItem ordered by LineNo,
' and event rows in TxnDraftLog. Each public method opens its own connection from DatabaseFactory,
' except that FinalizeDraftIntoTransaction can join a caller's connection and transaction.
' GetOrCreateDraft reuses an ACTIVE draft matching id, type and user, or otherwise starts a new
' one keyed by a 32-digit hex GUID. SaveDraftItems replaces all items at once inside a
' transaction, while AddItem, UpdateItemQty and RemoveItem edit single rows and then refresh the
' header's UpdatedOn. Item and context JSON are written and read through one shared
' JavaScriptSerializer.
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Web.Script.Serialization

Public Class TransactionDraftService
    ''' <summary>
    ''' Serializes both item JsonData and header ContextJson, and deserializes them back in the Load
    ''' methods, so writing and reading always use the same JSON format.
    ''' </summary>
    Private ReadOnly _serializer As JavaScriptSerializer = New JavaScriptSerializer()

    ''' <summary>
    ''' The GUID is new, so UpsertDraftHeader always takes its INSERT branch here. The header starts
    ''' ACTIVE with a NULL ContextJson, and the id is returned in "N" format (32 hex digits, no
    ''' hyphens).
    ''' </summary>
    Public Function CreateDraft(ByVal txnType As String, ByVal userId As Integer) As String
        Dim draftId = Guid.NewGuid().ToString("N")

        Using connection = DatabaseFactory.CreateConnection()
            connection.Open()
            UpsertDraftHeader(connection, Nothing, draftId, txnType, userId)
        End Using

        Return draftId
    End Function

    Public Function GetOrCreateDraft(ByVal txnType As String, ByVal userId As Integer, ByVal existingDraftId As String) As String
        Using connection = DatabaseFactory.CreateConnection()
            connection.Open()

            If Not String.IsNullOrWhiteSpace(existingDraftId) Then
                ' The draft is reused only when id, type, user and ACTIVE status all match. An id
                ' owned by another user, or one that is FINALIZED, falls through and a new draft
                ' is created instead.
                Using cmd = New SqlCommand("SELECT TOP 1 DraftId FROM TxnDraftHeader WHERE DraftId = @DraftId AND TxnType = @TxnType AND UserId = @UserId AND Status = 'ACTIVE'", connection)
                    cmd.Parameters.AddWithValue("@DraftId", existingDraftId)
                    cmd.Parameters.AddWithValue("@TxnType", txnType)
                    cmd.Parameters.AddWithValue("@UserId", userId)
                    Dim result = cmd.ExecuteScalar()
                    If result IsNot Nothing Then
                        ' Only a reused draft needs its UpdatedOn refreshed, because a new header
                        ' gets its timestamps from the INSERT.
                        TouchDraft(connection, existingDraftId)
                        Return Convert.ToString(result, CultureInfo.InvariantCulture)
                    End If
                End Using
            End If

            ' Reached when existingDraftId is blank or no matching ACTIVE draft exists. The id the
            ' caller passed is then abandoned and the new id is returned.
            Dim draftId = Guid.NewGuid().ToString("N")
            UpsertDraftHeader(connection, Nothing, draftId, txnType, userId)
            Return draftId
        End Using
    End Function

    ''' <summary>
    ''' Returns the raw item rows with every stored column, ordered by LineNo and then Id. An
    ''' unknown id yields an empty table with the column schema.
    ''' </summary>
    Public Function LoadDraftItems(ByVal draftId As String) As DataTable
        Dim dt = New DataTable()

        Using connection = DatabaseFactory.CreateConnection()
            Using cmd = New SqlCommand("SELECT Id, DraftId, ItemId, Qty, Rate, Amount, UnitId, WarehouseId, BatchNo, Remarks, JsonData, [LineNo], CreatedOn, UpdatedOn FROM TxnDraftItem WHERE DraftId = @DraftId ORDER BY [LineNo], Id", connection)
                cmd.Parameters.AddWithValue("@DraftId", draftId)
                connection.Open()
                Using da = New SqlDataAdapter(cmd)
                    da.Fill(dt)
                End Using
            End Using
        End Using

        Return dt
    End Function

    ''' <summary>
    ''' Rebuilds typed items from JsonData alone. Rows whose JsonData is NULL or blank are skipped:
    ''' Convert.ToString turns DBNull into an empty string. Rows written by AddItem carry no
    ''' JsonData, so they never appear in this list, and its count can be lower than the row count.
    ''' </summary>
    Public Function LoadDraftItems(Of T)(ByVal draftId As String) As List(Of T)
        Dim items = New List(Of T)()

        Using connection = DatabaseFactory.CreateConnection()
            Using cmd = New SqlCommand("SELECT JsonData FROM TxnDraftItem WHERE DraftId = @DraftId ORDER BY [LineNo], Id", connection)
                cmd.Parameters.AddWithValue("@DraftId", draftId)
                connection.Open()

                Using reader = cmd.ExecuteReader()
                    While reader.Read()
                        Dim json = Convert.ToString(reader("JsonData"), CultureInfo.InvariantCulture)
                        If Not String.IsNullOrWhiteSpace(json) Then
                            items.Add(_serializer.Deserialize(Of T)(json))
                        End If
                    End While
                End Using
            End Using
        End Using

        Return items
    End Function

    ''' <summary>
    ''' Maps each invoice line to a row. UnitId and WarehouseId are passed as 0, which become
    ''' non-null Integer? values and are stored as 0, not NULL. ProductName is stored in Remarks,
    ''' and the whole record is serialized into JsonData.
    ''' </summary>
    Public Sub SaveDraftItems(ByVal draftId As String, ByVal txnType As String, ByVal userId As Integer, ByVal items As List(Of SalesInvoiceLineRecord))
        SaveDraftItemsInternal(draftId, txnType, userId, items,
            Function(item, lineNo) BuildDraftItem(item.ProductId, item.Qty, item.Rate, item.Amount, 0, 0, item.BatchNo, item.ProductName, lineNo, _serializer.Serialize(item)))
    End Sub

    Public Sub SaveDraftItems(ByVal draftId As String, ByVal txnType As String, ByVal userId As Integer, ByVal items As List(Of InventoryTransferLineRecord))
        SaveDraftItemsInternal(draftId, txnType, userId, items,
            Function(item, lineNo) BuildDraftItem(item.ProductId, item.Qty, item.Rate, item.Amount, 0, 0, item.BatchNo, item.ProductName, lineNo, _serializer.Serialize(item)))
    End Sub

    ''' <summary>
    ''' Also upserts the header, so a missing draft is created and an existing one is set back to
    ''' ACTIVE. A Nothing context becomes DBNull, and COALESCE then keeps the stored context, so it
    ''' cannot clear it. ClearDraft is the path that sets ContextJson to NULL.
    ''' </summary>
    Public Sub SaveDraftContext(Of T)(ByVal draftId As String, ByVal txnType As String, ByVal userId As Integer, ByVal context As T)
        Dim contextJson As String = If(context Is Nothing, Nothing, _serializer.Serialize(context))

        Using connection = DatabaseFactory.CreateConnection()
            connection.Open()
            UpsertDraftHeader(connection, Nothing, draftId, txnType, userId, contextJson)
        End Using
    End Sub

    ''' <summary>
    ''' Returns Nothing (the default of T) when no header row exists or ContextJson is NULL or
    ''' blank. ExecuteScalar gives Nothing for a missing row and Convert.ToString maps that to an
    ''' empty string. Status is not checked, so FINALIZED drafts still load.
    ''' </summary>
    Public Function LoadDraftContext(Of T)(ByVal draftId As String) As T
        Using connection = DatabaseFactory.CreateConnection()
            Using cmd = New SqlCommand("SELECT ContextJson FROM TxnDraftHeader WHERE DraftId = @DraftId", connection)
                cmd.Parameters.AddWithValue("@DraftId", draftId)
                connection.Open()
                Dim json = Convert.ToString(cmd.ExecuteScalar(), CultureInfo.InvariantCulture)
                If String.IsNullOrWhiteSpace(json) Then
                    Return Nothing
                End If

                Return _serializer.Deserialize(Of T)(json)
            End Using
        End Using
    End Function

    Public Sub AddItem(ByVal draftId As String, ByVal itemId As Integer, ByVal qty As Decimal, ByVal rate As Decimal, Optional ByVal batchNo As String = Nothing, Optional ByVal remarks As String = Nothing)
        Using connection = DatabaseFactory.CreateConnection()
            connection.Open()

            Dim nextLineNo As Integer
            Using lineCmd = New SqlCommand("SELECT ISNULL(MAX([LineNo]), 0) + 1 FROM TxnDraftItem WHERE DraftId = @DraftId", connection)
                lineCmd.Parameters.AddWithValue("@DraftId", draftId)
                nextLineNo = Convert.ToInt32(lineCmd.ExecuteScalar(), CultureInfo.InvariantCulture)
            End Using

            Using cmd = New SqlCommand("INSERT INTO TxnDraftItem (DraftId, ItemId, Qty, Rate, Amount, BatchNo, Remarks, [LineNo], CreatedOn, UpdatedOn) VALUES (@DraftId, @ItemId, @Qty, @Rate, @Amount, @BatchNo, @Remarks, @LineNo, GETDATE(), GETDATE())", connection)
                cmd.Parameters.AddWithValue("@DraftId", draftId)
                cmd.Parameters.AddWithValue("@ItemId", itemId)
                cmd.Parameters.AddWithValue("@Qty", qty)
                cmd.Parameters.AddWithValue("@Rate", rate)
                ' Math.Round defaults to banker's rounding: qty 3 and rate 2.335 give 7.005,
                ' stored as 7.00. UpdateItemQty instead uses SQL ROUND, which gives 7.01 for the
                ' same values.
                cmd.Parameters.AddWithValue("@Amount", Math.Round(qty * rate, 2))
                cmd.Parameters.AddWithValue("@BatchNo", NullIfEmpty(batchNo))
                cmd.Parameters.AddWithValue("@Remarks", NullIfEmpty(remarks))
                cmd.Parameters.AddWithValue("@LineNo", nextLineNo)
                cmd.ExecuteNonQuery()
            End Using

            TouchDraft(connection, draftId)
        End Using
    End Sub

    ''' <summary>
    ''' Changes every row of the draft that has this ItemId and recomputes Amount from each row's
    ''' stored Rate. When no row matches, nothing changes, but the header's UpdatedOn is still
    ''' refreshed.
    ''' </summary>
    Public Sub UpdateItemQty(ByVal draftId As String, ByVal itemId As Integer, ByVal qty As Decimal)
        Using connection = DatabaseFactory.CreateConnection()
            Using cmd = New SqlCommand("UPDATE TxnDraftItem SET Qty = @Qty, Amount = ROUND(@Qty * Rate, 2), UpdatedOn = GETDATE() WHERE DraftId = @DraftId AND ItemId = @ItemId", connection)
                cmd.Parameters.AddWithValue("@DraftId", draftId)
                cmd.Parameters.AddWithValue("@ItemId", itemId)
                cmd.Parameters.AddWithValue("@Qty", qty)
                connection.Open()
                cmd.ExecuteNonQuery()
                TouchDraft(connection, draftId)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Deletes all rows for the ItemId without renumbering the rest, so LineNo can have gaps.
    ''' AddItem keeps counting from the highest remaining number.
    ''' </summary>
    Public Sub RemoveItem(ByVal draftId As String, ByVal itemId As Integer)
        Using connection = DatabaseFactory.CreateConnection()
            Using cmd = New SqlCommand("DELETE FROM TxnDraftItem WHERE DraftId = @DraftId AND ItemId = @ItemId", connection)
                cmd.Parameters.AddWithValue("@DraftId", draftId)
                cmd.Parameters.AddWithValue("@ItemId", itemId)
                connection.Open()
                cmd.ExecuteNonQuery()
                TouchDraft(connection, draftId)
            End Using
        End Using
    End Sub

    Public Sub ClearDraft(ByVal draftId As String)
        Using connection = DatabaseFactory.CreateConnection()
            connection.Open()
            ' Both statements run as one batch without an explicit transaction. Resetting Status
            ' to ACTIVE makes a FINALIZED draft reusable by GetOrCreateDraft, and clearing
            ' ContextJson is the only way this class empties the stored context.
            Using cmd = New SqlCommand("DELETE FROM TxnDraftItem WHERE DraftId = @DraftId; UPDATE TxnDraftHeader SET ContextJson = NULL, Status = 'ACTIVE', UpdatedOn = GETDATE() WHERE DraftId = @DraftId;", connection)
                cmd.Parameters.AddWithValue("@DraftId", draftId)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Removes every log row, item row and header row for the user in a single transaction. If any
    ''' delete throws, Commit is never reached and disposing the transaction rolls all three back.
    ''' </summary>
    Public Sub ClearUserDrafts(ByVal userId As Integer)
        Using connection = DatabaseFactory.CreateConnection()
            connection.Open()

            Using transaction = connection.BeginTransaction()
                Using cmd = New SqlCommand("DELETE FROM TxnDraftLog WHERE UserId = @UserId", connection, transaction)
                    cmd.Parameters.AddWithValue("@UserId", userId)
                    cmd.ExecuteNonQuery()
                End Using

                ' Item rows have no UserId column, so they are found through their header. They
                ' must be deleted before the headers or this join would match nothing.
                Using cmd = New SqlCommand("DELETE item FROM TxnDraftItem item INNER JOIN TxnDraftHeader header ON header.DraftId = item.DraftId WHERE header.UserId = @UserId", connection, transaction)
                    cmd.Parameters.AddWithValue("@UserId", userId)
                    cmd.ExecuteNonQuery()
                End Using

                Using cmd = New SqlCommand("DELETE FROM TxnDraftHeader WHERE UserId = @UserId", connection, transaction)
                    cmd.Parameters.AddWithValue("@UserId", userId)
                    cmd.ExecuteNonQuery()
                End Using

                transaction.Commit()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Marks the header FINALIZED only when id, type and user all match, and leaves items
    ''' untouched. With a caller's connection, the update is enlisted in the caller's transaction so
    ''' it commits or rolls back with their work. That connection must already be open, and it stays
    ''' the caller's to dispose.
    ''' </summary>
    Public Sub FinalizeDraftIntoTransaction(ByVal draftId As String, ByVal txnType As String, ByVal userId As Integer, Optional ByVal connection As SqlConnection = Nothing, Optional ByVal transaction As SqlTransaction = Nothing)
        If connection Is Nothing Then
            Using standaloneConnection = DatabaseFactory.CreateConnection()
                standaloneConnection.Open()
                Using cmd = New SqlCommand("UPDATE TxnDraftHeader SET Status = 'FINALIZED', UpdatedOn = GETDATE() WHERE DraftId = @DraftId AND TxnType = @TxnType AND UserId = @UserId", standaloneConnection)
                    cmd.Parameters.AddWithValue("@DraftId", draftId)
                    cmd.Parameters.AddWithValue("@TxnType", txnType)
                    cmd.Parameters.AddWithValue("@UserId", userId)
                    cmd.ExecuteNonQuery()
                End Using
            End Using

            ' Stops here so the shared-connection branch below does not run a second time.
            Return
        End If

        Using cmd = New SqlCommand("UPDATE TxnDraftHeader SET Status = 'FINALIZED', UpdatedOn = GETDATE() WHERE DraftId = @DraftId AND TxnType = @TxnType AND UserId = @UserId", connection, transaction)
            cmd.Parameters.AddWithValue("@DraftId", draftId)
            cmd.Parameters.AddWithValue("@TxnType", txnType)
            cmd.Parameters.AddWithValue("@UserId", userId)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Replaces the draft's items wholesale: upsert header, delete all items, insert each mapped
    ''' item, commit. A Nothing list still upserts the header and leaves the draft empty. An
    ''' exception before Commit rolls everything back, leaving the previous items in place.
    ''' </summary>
    Private Sub SaveDraftItemsInternal(Of T)(ByVal draftId As String, ByVal txnType As String, ByVal userId As Integer, ByVal items As List(Of T), ByVal mapItem As Func(Of T, Integer, DraftItemPayload))
        Dim sourceItems = If(items, New List(Of T)())

        Using connection = DatabaseFactory.CreateConnection()
            connection.Open()

            Using transaction = connection.BeginTransaction()
                UpsertDraftHeader(connection, transaction, draftId, txnType, userId)

                Using deleteCmd = New SqlCommand("DELETE FROM TxnDraftItem WHERE DraftId = @DraftId", connection, transaction)
                    deleteCmd.Parameters.AddWithValue("@DraftId", draftId)
                    deleteCmd.ExecuteNonQuery()
                End Using

                Dim lineNo As Integer = 1
                For Each entry In sourceItems
                    Dim item = mapItem(entry, lineNo)

                    Using insertCmd = New SqlCommand("INSERT INTO TxnDraftItem (DraftId, ItemId, Qty, Rate, Amount, UnitId, WarehouseId, BatchNo, Remarks, JsonData, [LineNo], CreatedOn, UpdatedOn) VALUES (@DraftId, @ItemId, @Qty, @Rate, @Amount, @UnitId, @WarehouseId, @BatchNo, @Remarks, @JsonData, @LineNo, GETDATE(), GETDATE())", connection, transaction)
                        insertCmd.Parameters.AddWithValue("@DraftId", draftId)
                        insertCmd.Parameters.AddWithValue("@ItemId", item.ItemId)
                        insertCmd.Parameters.AddWithValue("@Qty", item.Qty)
                        insertCmd.Parameters.AddWithValue("@Rate", item.Rate)
                        insertCmd.Parameters.AddWithValue("@Amount", item.Amount)
                        ' CObj makes both branches of If typed as Object, so an empty nullable
                        ' goes in as DBNull.Value.
                        insertCmd.Parameters.AddWithValue("@UnitId", If(item.UnitId.HasValue, CObj(item.UnitId.Value), DBNull.Value))
                        insertCmd.Parameters.AddWithValue("@WarehouseId", If(item.WarehouseId.HasValue, CObj(item.WarehouseId.Value), DBNull.Value))
                        insertCmd.Parameters.AddWithValue("@BatchNo", NullIfEmpty(item.BatchNo))
                        insertCmd.Parameters.AddWithValue("@Remarks", NullIfEmpty(item.Remarks))
                        insertCmd.Parameters.AddWithValue("@JsonData", item.JsonData)
                        insertCmd.Parameters.AddWithValue("@LineNo", item.LineNo)
                        insertCmd.ExecuteNonQuery()
                    End Using

                    lineNo += 1
                Next

                transaction.Commit()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' A plain field-by-field copy into the payload that SaveDraftItemsInternal inserts. The typed
    ''' overloads use it to turn their records into rows.
    ''' </summary>
    Private Shared Function BuildDraftItem(ByVal itemId As Integer, ByVal qty As Decimal, ByVal rate As Decimal, ByVal amount As Decimal, ByVal unitId As Integer?, ByVal warehouseId As Integer?, ByVal batchNo As String, ByVal remarks As String, ByVal lineNo As Integer, ByVal jsonData As String) As DraftItemPayload
        Return New DraftItemPayload() With {
            .ItemId = itemId,
            .Qty = qty,
            .Rate = rate,
            .Amount = amount,
            .UnitId = unitId,
            .WarehouseId = warehouseId,
            .BatchNo = batchNo,
            .Remarks = remarks,
            .LineNo = lineNo,
            .JsonData = jsonData
        }
    End Function

    ''' <summary>
    ''' Checks for the header by DraftId alone. On update, it overwrites TxnType and UserId with the
    ''' new values and forces Status back to ACTIVE. transaction may be Nothing when the caller has
    ''' none open.
    ''' </summary>
    Private Sub UpsertDraftHeader(ByVal connection As SqlConnection, ByVal transaction As SqlTransaction, ByVal draftId As String, ByVal txnType As String, ByVal userId As Integer, Optional ByVal contextJson As String = Nothing)
        ' COALESCE keeps the existing ContextJson whenever no new context is supplied, so only a
        ' non-blank value replaces it. On insert, a missing context is stored as NULL.
        Using cmd = New SqlCommand("IF EXISTS (SELECT 1 FROM TxnDraftHeader WHERE DraftId = @DraftId) UPDATE TxnDraftHeader SET TxnType = @TxnType, UserId = @UserId, Status = 'ACTIVE', ContextJson = COALESCE(@ContextJson, ContextJson), UpdatedOn = GETDATE() WHERE DraftId = @DraftId ELSE INSERT INTO TxnDraftHeader (DraftId, TxnType, UserId, Status, ContextJson, CreatedOn, UpdatedOn) VALUES (@DraftId, @TxnType, @UserId, 'ACTIVE', @ContextJson, GETDATE(), GETDATE())", connection, transaction)
            cmd.Parameters.AddWithValue("@DraftId", draftId)
            cmd.Parameters.AddWithValue("@TxnType", txnType)
            cmd.Parameters.AddWithValue("@UserId", userId)
            ' A whitespace-only contextJson counts as absent, just like Nothing.
            cmd.Parameters.AddWithValue("@ContextJson", If(String.IsNullOrWhiteSpace(contextJson), CObj(DBNull.Value), CObj(contextJson)))
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' The command is not enlisted in a transaction. Callers therefore use it only on connections
    ''' with no transaction open: after a lookup, an insert or a single-row change.
    ''' </summary>
    Private Sub TouchDraft(ByVal connection As SqlConnection, ByVal draftId As String)
        Using cmd = New SqlCommand("UPDATE TxnDraftHeader SET UpdatedOn = GETDATE() WHERE DraftId = @DraftId", connection)
            cmd.Parameters.AddWithValue("@DraftId", draftId)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Converts blank, whitespace or Nothing to DBNull so the column stores NULL; other text is
    ''' trimmed, so "  B12 " is stored as "B12".
    ''' </summary>
    Private Shared Function NullIfEmpty(ByVal value As String) As Object
        If String.IsNullOrWhiteSpace(value) Then
            Return DBNull.Value
        End If

        Return value.Trim()
    End Function

    ''' <summary>
    ''' Carries one mapped row from the SaveDraftItems mappers to the INSERT in
    ''' SaveDraftItemsInternal.
    ''' </summary>
    Private Class DraftItemPayload
        Public Property ItemId As Integer
        Public Property Qty As Decimal
        Public Property Rate As Decimal
        Public Property Amount As Decimal
        Public Property UnitId As Integer?
        Public Property WarehouseId As Integer?
        Public Property BatchNo As String
        Public Property Remarks As String
        Public Property LineNo As Integer
        Public Property JsonData As String
    End Class

    ''' <summary>
    ''' Writes one TxnDraftLog row, storing the item counts as CartCountBefore and CartCountAfter.
    ''' Blank page, session or extra info become NULL while eventName is stored as given. The
    ''' draft's existence is not checked, and ClearUserDrafts later removes these rows by UserId.
    ''' </summary>
    Public Sub LogDraftEvent(ByVal draftId As String, ByVal txnType As String, ByVal userId As Integer, ByVal eventName As String, ByVal itemCountBefore As Integer, ByVal itemCountAfter As Integer, ByVal extraInfo As String, ByVal pageName As String, ByVal sessionId As String, ByVal isPostBack As Boolean)
        Using connection = DatabaseFactory.CreateConnection()
            Using cmd = New SqlCommand("INSERT INTO TxnDraftLog (DraftId, TxnType, UserId, PageName, SessionId, EventName, IsPostBack, CartCountBefore, CartCountAfter, ExtraInfo, CreatedOn) VALUES (@DraftId, @TxnType, @UserId, @PageName, @SessionId, @EventName, @IsPostBack, @BeforeCount, @AfterCount, @ExtraInfo, GETDATE())", connection)
                cmd.Parameters.AddWithValue("@DraftId", draftId)
                cmd.Parameters.AddWithValue("@TxnType", txnType)
                cmd.Parameters.AddWithValue("@UserId", userId)
                cmd.Parameters.AddWithValue("@PageName", NullIfEmpty(pageName))
                cmd.Parameters.AddWithValue("@SessionId", NullIfEmpty(sessionId))
                cmd.Parameters.AddWithValue("@EventName", eventName)
                cmd.Parameters.AddWithValue("@IsPostBack", isPostBack)
                cmd.Parameters.AddWithValue("@BeforeCount", itemCountBefore)
                cmd.Parameters.AddWithValue("@AfterCount", itemCountAfter)
                cmd.Parameters.AddWithValue("@ExtraInfo", NullIfEmpty(extraInfo))

                connection.Open()
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

End Class
