' Reads and writes sale and sale-return documents as header rows in Invoice01 and line rows in
' Invoice11, and looks up products with a per-branch stock figure. Each save first reads the
' serial, and when editing the stored date, on separate connections. Then, inside one transaction,
' it locks and reads the next Id, writes the header and inserts lines numbered from 1. A return
' points at its sale through the header's InvoiceId column, and GetReturnableLines subtracts
' earlier returns from sold quantities. Deletes only set Deleted flags, which every read filters
' out, and non-admin callers are narrowed to rows bearing their own LoginId.
Imports System.Data.SqlClient

''' <summary>
''' Every public method opens its own connection from DatabaseFactory, and so do the private lookups
''' that take no connection argument. Private helpers that take a connection and transaction run on
''' the caller's, inside whatever transaction the caller began.
''' </summary>
Public Class SalesInvoiceRepository
    ''' <summary>
    ''' Value written to and filtered on the InvoiceType column for sale documents. The stock
    ''' formula in the product queries subtracts lines of this type, and counts their BonusQty along
    ''' with Qty.
    ''' </summary>
    Private Const SalesInvoiceType As Integer = 4
    ''' <summary>
    ''' Type for return documents. Their headers keep the originating sale's Id in the InvoiceId
    ''' column, and the stock formula adds their line quantities back.
    ''' </summary>
    Private Const SalesReturnType As Integer = 5
    ''' <summary>
    ''' Written to Status on every header SaveInvoiceHeader inserts. No query in this class filters
    ''' on it.
    ''' </summary>
    Private Const CompletedStatus As Integer = 2

    ''' <summary>
    ''' The customer list comes from CustomerRepository unchanged. A new instance is made per call,
    ''' so nothing is cached here.
    ''' </summary>
    Public Function GetCustomers(enterpriseId As Integer, branchId As Integer) As List(Of CustomerRecord)
        Dim repository As New CustomerRepository()
        Return repository.GetCustomers(enterpriseId, branchId)
    End Function

    ''' <summary>
    ''' Returns Nothing when no non-deleted product of the enterprise has this barcode. When several
    ''' share it, TOP 1 with ORDER BY p.Id picks the lowest Id. The select list and OUTER APPLY are
    ''' repeated word for word in GetProduct and SearchProducts, so a change to the stock formula
    ''' must be made in all three.
    ''' </summary>
    Public Function GetProductByBarcode(enterpriseId As Integer, branchId As Integer, barcode As String) As SalesProductRecord
        Using connection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT TOP 1 p.Id, p.Name, p.Barcode, ISNULL(p.VariantCode, p.ProductCode) AS VariantCode, ISNULL(stock.BatchNo, '') AS BatchNo, stock.ExpiryDate, " &
                                            "CASE WHEN ISNULL(p.TrackInventory, CASE WHEN ISNULL(p.IsServiceItem, 0)=1 THEN 0 ELSE 1 END) = 1 THEN ISNULL(stock.OnHandQty, 0) ELSE 0 END AS QtyOnHand, " &
                                            "p.SalePrice, p.CurrentDiscountPER, p.CurrentDiscount, p.NetSalePrice, p.MarketSalePrice, p.PurchasePrice, p.ProductTaxPercent, ISNULL(p.UnitOfMeasure, '') AS UnitOfMeasure, " &
                                            "ISNULL(p.IsServiceItem, 0) AS IsServiceItem, ISNULL(p.TrackInventory, CASE WHEN ISNULL(p.IsServiceItem, 0)=1 THEN 0 ELSE 1 END) AS TrackInventory, " &
                                            "ISNULL(p.AlternateSaleUnit, '') AS AlternateSaleUnit, ISNULL(p.AlternateSaleQty, 0) AS AlternateSaleQty, ISNULL(p.AlternateSalePrice, 0) AS AlternateSalePrice " &
                                            "FROM Products p " &
                                            "OUTER APPLY (" &
                                            "SELECT TOP 1 line.BatchNo, line.ExpiryDate, (" &
                                            "ISNULL((SELECT SUM(q.Qty) FROM Invoice11 q INNER JOIN Invoice01 qh ON qh.EnterpriseId=q.EnterpriseId AND qh.BranchId=q.BranchId AND qh.Id=q.Id WHERE q.ProductId=p.Id AND qh.BranchId=@BranchId AND q.InvoiceType=2 AND ISNULL(q.Deleted,0)=0 AND ISNULL(qh.Deleted,0)=0),0) " &
                                            "- ISNULL((SELECT SUM(q.Qty + ISNULL(q.BonusQty, 0)) FROM Invoice11 q INNER JOIN Invoice01 qh ON qh.EnterpriseId=q.EnterpriseId AND qh.BranchId=q.BranchId AND qh.Id=q.Id WHERE q.ProductId=p.Id AND qh.BranchId=@BranchId AND q.InvoiceType=4 AND ISNULL(q.Deleted,0)=0 AND ISNULL(qh.Deleted,0)=0),0) " &
                                            "- ISNULL((SELECT SUM(q.Qty) FROM Invoice11 q INNER JOIN Invoice01 qh ON qh.EnterpriseId=q.EnterpriseId AND qh.BranchId=q.BranchId AND qh.Id=q.Id WHERE q.ProductId=p.Id AND qh.BranchId=@BranchId AND q.InvoiceType=3 AND ISNULL(q.Deleted,0)=0 AND ISNULL(qh.Deleted,0)=0),0) " &
                                            "+ ISNULL((SELECT SUM(q.Qty) FROM Invoice11 q INNER JOIN Invoice01 qh ON qh.EnterpriseId=q.EnterpriseId AND qh.BranchId=q.BranchId AND qh.Id=q.Id WHERE q.ProductId=p.Id AND qh.BranchId=@BranchId AND q.InvoiceType=5 AND ISNULL(q.Deleted,0)=0 AND ISNULL(qh.Deleted,0)=0),0) " &
                                            "- ISNULL((SELECT SUM(d.Qty) FROM DamageItemLines d INNER JOIN DamageItemHeaders h ON h.EnterpriseId=d.EnterpriseId AND h.BranchId=d.BranchId AND h.Id=d.DamageId WHERE d.ProductId=p.Id AND h.BranchId=@BranchId AND ISNULL(h.Deleted,0)=0),0) " &
                                            "+ ISNULL((SELECT SUM(t.Qty) FROM InventoryTransferLines t INNER JOIN InventoryTransferHeaders h ON h.EnterpriseId=t.EnterpriseId AND h.FromBranchId=t.FromBranchId AND h.Id=t.TransferId WHERE t.ProductId=p.Id AND h.ToBranchId=@BranchId AND ISNULL(h.Deleted,0)=0),0) " &
                                            "- ISNULL((SELECT SUM(t.Qty) FROM InventoryTransferLines t INNER JOIN InventoryTransferHeaders h ON h.EnterpriseId=t.EnterpriseId AND h.FromBranchId=t.FromBranchId AND h.Id=t.TransferId WHERE t.ProductId=p.Id AND h.FromBranchId=@BranchId AND ISNULL(h.Deleted,0)=0),0)" &
                                            ") AS OnHandQty " &
                                            "FROM Invoice11 line INNER JOIN Invoice01 head ON head.EnterpriseId=line.EnterpriseId AND head.BranchId=line.BranchId AND head.Id=line.Id " &
                                            "WHERE line.EnterpriseId=p.EnterpriseId AND line.ProductId=p.Id AND line.InvoiceType=2 AND ISNULL(line.Deleted,0)=0 AND ISNULL(head.Deleted,0)=0 " &
                                            "ORDER BY CASE WHEN line.ExpiryDate IS NULL OR line.ExpiryDate <= '1900-01-01' THEN 1 ELSE 0 END, line.ExpiryDate, line.SrNo DESC" &
                                            ") stock " &
                                            "WHERE p.EnterpriseId = @EnterpriseId AND p.Barcode = @Barcode AND p.Deleted = 0 ORDER BY p.Id", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@BranchId", branchId)
                ' The barcode is matched exactly, without trimming, unlike SearchProducts, which
                ' trims its term.
                command.Parameters.AddWithValue("@Barcode", barcode)

                connection.Open()
                Using reader = command.ExecuteReader()
                    ' Only the first row is mapped. A missing product yields Nothing rather than
                    ' an exception, so callers must check for it.
                    If Not reader.Read() Then Return Nothing
                    ' MapSalesProduct reads columns by name, so the select list above must keep
                    ' the aliases it expects, such as QtyOnHand, VariantCode and AlternateSaleQty.
                    Return MapSalesProduct(reader)
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Uses the same select list and stock APPLY as GetProductByBarcode, keyed by product Id within
    ''' the caller's enterprise. Returns Nothing when the product is missing or flagged deleted.
    ''' </summary>
    Public Function GetProduct(enterpriseId As Integer, branchId As Integer, productId As Integer) As SalesProductRecord
        Using connection = DatabaseFactory.CreateConnection()
            ' When the TrackInventory column is NULL it falls back to 0 for service items and 1
            ' otherwise. Only tracked products get the computed stock; untracked ones report 0 on
            ' hand. The invoice sub-sums skip rows whose line or header is flagged deleted, while
            ' the damage and transfer sums check only the header flag.
            Using command As New SqlCommand("SELECT TOP 1 p.Id, p.Name, p.Barcode, ISNULL(p.VariantCode, p.ProductCode) AS VariantCode, ISNULL(stock.BatchNo, '') AS BatchNo, stock.ExpiryDate, " &
                                            "CASE WHEN ISNULL(p.TrackInventory, CASE WHEN ISNULL(p.IsServiceItem, 0)=1 THEN 0 ELSE 1 END) = 1 THEN ISNULL(stock.OnHandQty, 0) ELSE 0 END AS QtyOnHand, " &
                                            "p.SalePrice, p.CurrentDiscountPER, p.CurrentDiscount, p.NetSalePrice, p.MarketSalePrice, p.PurchasePrice, p.ProductTaxPercent, ISNULL(p.UnitOfMeasure, '') AS UnitOfMeasure, " &
                                            "ISNULL(p.IsServiceItem, 0) AS IsServiceItem, ISNULL(p.TrackInventory, CASE WHEN ISNULL(p.IsServiceItem, 0)=1 THEN 0 ELSE 1 END) AS TrackInventory, " &
                                            "ISNULL(p.AlternateSaleUnit, '') AS AlternateSaleUnit, ISNULL(p.AlternateSaleQty, 0) AS AlternateSaleQty, ISNULL(p.AlternateSalePrice, 0) AS AlternateSalePrice " &
                                            "FROM Products p " &
                                            "OUTER APPLY (" &
                                            "SELECT TOP 1 line.BatchNo, line.ExpiryDate, (" &
                                            "ISNULL((SELECT SUM(q.Qty) FROM Invoice11 q INNER JOIN Invoice01 qh ON qh.EnterpriseId=q.EnterpriseId AND qh.BranchId=q.BranchId AND qh.Id=q.Id WHERE q.ProductId=p.Id AND qh.BranchId=@BranchId AND q.InvoiceType=2 AND ISNULL(q.Deleted,0)=0 AND ISNULL(qh.Deleted,0)=0),0) " &
                                            "- ISNULL((SELECT SUM(q.Qty + ISNULL(q.BonusQty, 0)) FROM Invoice11 q INNER JOIN Invoice01 qh ON qh.EnterpriseId=q.EnterpriseId AND qh.BranchId=q.BranchId AND qh.Id=q.Id WHERE q.ProductId=p.Id AND qh.BranchId=@BranchId AND q.InvoiceType=4 AND ISNULL(q.Deleted,0)=0 AND ISNULL(qh.Deleted,0)=0),0) " &
                                            "- ISNULL((SELECT SUM(q.Qty) FROM Invoice11 q INNER JOIN Invoice01 qh ON qh.EnterpriseId=q.EnterpriseId AND qh.BranchId=q.BranchId AND qh.Id=q.Id WHERE q.ProductId=p.Id AND qh.BranchId=@BranchId AND q.InvoiceType=3 AND ISNULL(q.Deleted,0)=0 AND ISNULL(qh.Deleted,0)=0),0) " &
                                            "+ ISNULL((SELECT SUM(q.Qty) FROM Invoice11 q INNER JOIN Invoice01 qh ON qh.EnterpriseId=q.EnterpriseId AND qh.BranchId=q.BranchId AND qh.Id=q.Id WHERE q.ProductId=p.Id AND qh.BranchId=@BranchId AND q.InvoiceType=5 AND ISNULL(q.Deleted,0)=0 AND ISNULL(qh.Deleted,0)=0),0) " &
                                            "- ISNULL((SELECT SUM(d.Qty) FROM DamageItemLines d INNER JOIN DamageItemHeaders h ON h.EnterpriseId=d.EnterpriseId AND h.BranchId=d.BranchId AND h.Id=d.DamageId WHERE d.ProductId=p.Id AND h.BranchId=@BranchId AND ISNULL(h.Deleted,0)=0),0) " &
                                            "+ ISNULL((SELECT SUM(t.Qty) FROM InventoryTransferLines t INNER JOIN InventoryTransferHeaders h ON h.EnterpriseId=t.EnterpriseId AND h.FromBranchId=t.FromBranchId AND h.Id=t.TransferId WHERE t.ProductId=p.Id AND h.ToBranchId=@BranchId AND ISNULL(h.Deleted,0)=0),0) " &
                                            "- ISNULL((SELECT SUM(t.Qty) FROM InventoryTransferLines t INNER JOIN InventoryTransferHeaders h ON h.EnterpriseId=t.EnterpriseId AND h.FromBranchId=t.FromBranchId AND h.Id=t.TransferId WHERE t.ProductId=p.Id AND h.FromBranchId=@BranchId AND ISNULL(h.Deleted,0)=0),0)" &
                                            ") AS OnHandQty " &
                                            "FROM Invoice11 line INNER JOIN Invoice01 head ON head.EnterpriseId=line.EnterpriseId AND head.BranchId=line.BranchId AND head.Id=line.Id " &
                                            "WHERE line.EnterpriseId=p.EnterpriseId AND line.ProductId=p.Id AND line.InvoiceType=2 AND ISNULL(line.Deleted,0)=0 AND ISNULL(head.Deleted,0)=0 " &
                                            "ORDER BY CASE WHEN line.ExpiryDate IS NULL OR line.ExpiryDate <= '1900-01-01' THEN 1 ELSE 0 END, line.ExpiryDate, line.SrNo DESC" &
                                            ") stock " &
                                            "WHERE p.EnterpriseId = @EnterpriseId AND p.Id = @ProductId AND p.Deleted = 0", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@BranchId", branchId)
                command.Parameters.AddWithValue("@ProductId", productId)

                connection.Open()
                Using reader = command.ExecuteReader()
                    ' Nothing is also returned for a product outside the caller's enterprise,
                    ' since the enterprise is part of the filter.
                    If Not reader.Read() Then Return Nothing
                    Return MapSalesProduct(reader)
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Returns at most 20 products whose name, barcode, product code or variant code contains the
    ''' trimmed term, ordered by name. Each carries the same stock figure as GetProductByBarcode.
    ''' The list is empty when nothing matches.
    ''' </summary>
    Public Function SearchProducts(enterpriseId As Integer, branchId As Integer, searchTerm As String) As List(Of SalesProductRecord)
        Dim results As New List(Of SalesProductRecord)()
        Using connection = DatabaseFactory.CreateConnection()
            ' The term is wrapped in % on both sides, so any % or _ the user types also acts as a
            ' LIKE wildcard. The TOP 20 cap is applied after the name ordering, so the first 20
            ' names alphabetically win.
            Using command As New SqlCommand("SELECT TOP 20 p.Id, p.Name, p.Barcode, ISNULL(p.VariantCode, p.ProductCode) AS VariantCode, ISNULL(stock.BatchNo, '') AS BatchNo, stock.ExpiryDate, " &
                                            "CASE WHEN ISNULL(p.TrackInventory, CASE WHEN ISNULL(p.IsServiceItem, 0)=1 THEN 0 ELSE 1 END) = 1 THEN ISNULL(stock.OnHandQty, 0) ELSE 0 END AS QtyOnHand, " &
                                            "p.SalePrice, p.CurrentDiscountPER, p.CurrentDiscount, p.NetSalePrice, p.MarketSalePrice, p.PurchasePrice, p.ProductTaxPercent, ISNULL(p.UnitOfMeasure, '') AS UnitOfMeasure, " &
                                            "ISNULL(p.IsServiceItem, 0) AS IsServiceItem, ISNULL(p.TrackInventory, CASE WHEN ISNULL(p.IsServiceItem, 0)=1 THEN 0 ELSE 1 END) AS TrackInventory, " &
                                            "ISNULL(p.AlternateSaleUnit, '') AS AlternateSaleUnit, ISNULL(p.AlternateSaleQty, 0) AS AlternateSaleQty, ISNULL(p.AlternateSalePrice, 0) AS AlternateSalePrice " &
                                            "FROM Products p " &
                                            "OUTER APPLY (" &
                                            "SELECT TOP 1 line.BatchNo, line.ExpiryDate, (" &
                                            "ISNULL((SELECT SUM(q.Qty) FROM Invoice11 q INNER JOIN Invoice01 qh ON qh.EnterpriseId=q.EnterpriseId AND qh.BranchId=q.BranchId AND qh.Id=q.Id WHERE q.ProductId=p.Id AND qh.BranchId=@BranchId AND q.InvoiceType=2 AND ISNULL(q.Deleted,0)=0 AND ISNULL(qh.Deleted,0)=0),0) " &
                                            "- ISNULL((SELECT SUM(q.Qty + ISNULL(q.BonusQty, 0)) FROM Invoice11 q INNER JOIN Invoice01 qh ON qh.EnterpriseId=q.EnterpriseId AND qh.BranchId=q.BranchId AND qh.Id=q.Id WHERE q.ProductId=p.Id AND qh.BranchId=@BranchId AND q.InvoiceType=4 AND ISNULL(q.Deleted,0)=0 AND ISNULL(qh.Deleted,0)=0),0) " &
                                            "- ISNULL((SELECT SUM(q.Qty) FROM Invoice11 q INNER JOIN Invoice01 qh ON qh.EnterpriseId=q.EnterpriseId AND qh.BranchId=q.BranchId AND qh.Id=q.Id WHERE q.ProductId=p.Id AND qh.BranchId=@BranchId AND q.InvoiceType=3 AND ISNULL(q.Deleted,0)=0 AND ISNULL(qh.Deleted,0)=0),0) " &
                                            "+ ISNULL((SELECT SUM(q.Qty) FROM Invoice11 q INNER JOIN Invoice01 qh ON qh.EnterpriseId=q.EnterpriseId AND qh.BranchId=q.BranchId AND qh.Id=q.Id WHERE q.ProductId=p.Id AND qh.BranchId=@BranchId AND q.InvoiceType=5 AND ISNULL(q.Deleted,0)=0 AND ISNULL(qh.Deleted,0)=0),0) " &
                                            "- ISNULL((SELECT SUM(d.Qty) FROM DamageItemLines d INNER JOIN DamageItemHeaders h ON h.EnterpriseId=d.EnterpriseId AND h.BranchId=d.BranchId AND h.Id=d.DamageId WHERE d.ProductId=p.Id AND h.BranchId=@BranchId AND ISNULL(h.Deleted,0)=0),0) " &
                                            "+ ISNULL((SELECT SUM(t.Qty) FROM InventoryTransferLines t INNER JOIN InventoryTransferHeaders h ON h.EnterpriseId=t.EnterpriseId AND h.FromBranchId=t.FromBranchId AND h.Id=t.TransferId WHERE t.ProductId=p.Id AND h.ToBranchId=@BranchId AND ISNULL(h.Deleted,0)=0),0) " &
                                            "- ISNULL((SELECT SUM(t.Qty) FROM InventoryTransferLines t INNER JOIN InventoryTransferHeaders h ON h.EnterpriseId=t.EnterpriseId AND h.FromBranchId=t.FromBranchId AND h.Id=t.TransferId WHERE t.ProductId=p.Id AND h.FromBranchId=@BranchId AND ISNULL(h.Deleted,0)=0),0)" &
                                            ") AS OnHandQty " &
                                            "FROM Invoice11 line INNER JOIN Invoice01 head ON head.EnterpriseId=line.EnterpriseId AND head.BranchId=line.BranchId AND head.Id=line.Id " &
                                            "WHERE line.EnterpriseId=p.EnterpriseId AND line.ProductId=p.Id AND line.InvoiceType=2 AND ISNULL(line.Deleted,0)=0 AND ISNULL(head.Deleted,0)=0 " &
                                            "ORDER BY CASE WHEN line.ExpiryDate IS NULL OR line.ExpiryDate <= '1900-01-01' THEN 1 ELSE 0 END, line.ExpiryDate, line.SrNo DESC" &
                                            ") stock " &
                                            "WHERE p.EnterpriseId = @EnterpriseId AND p.Deleted = 0 AND (p.Name LIKE @Search OR p.Barcode LIKE @Search OR p.ProductCode LIKE @Search OR ISNULL(p.VariantCode, '') LIKE @Search) " &
                                            "ORDER BY p.Name", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@BranchId", branchId)
                ' searchTerm must not be Nothing, because Trim is called on it before the query
                ' runs.
                command.Parameters.AddWithValue("@Search", "%" & searchTerm.Trim() & "%")

                connection.Open()
                Using reader = command.ExecuteReader()
                    ' Rows are mapped one by one and keep the query's name order.
                    While reader.Read()
                        results.Add(MapSalesProduct(reader))
                    End While
                End Using
            End Using
        End Using
        Return results
    End Function

    ''' <summary>
    ''' Finds a non-deleted sale in the caller's branch by the text the user typed, then loads what
    ''' can still be returned from it. excludeReturnInvoiceId is passed when an existing return is
    ''' being edited. That return's own quantities are then not counted as already returned, so the
    ''' user can keep or change them.
    ''' </summary>
    Public Function GetSalesInvoiceForReturn(currentUser As UserIdentity, invoiceNumber As String, Optional excludeReturnInvoiceId As Integer = 0) As SalesReturnSourceInvoiceRecord
        ' Blank or Nothing input returns Nothing without touching the database.
        If String.IsNullOrWhiteSpace(invoiceNumber) Then
            Return Nothing
        End If

        Dim normalizedNumber = invoiceNumber.Trim()
        Using connection = DatabaseFactory.CreateConnection()
            ' The typed text is compared with SerialId, Id and ManualInvoiceNo as strings. So '15'
            ' can match serial 15 of one invoice and Id 15 of another, and ORDER BY Id DESC then
            ' picks the higher Id. Input with leading zeros such as '015' matches no number, since
            ' CONVERT adds no padding.
            Using command As New SqlCommand("SELECT TOP 1 Id, SerialId, [Date], ManualInvoiceNo, AccountId, CustomerName, MobileNo FROM Invoice01 WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND InvoiceType = @InvoiceType AND Deleted = 0 AND (CONVERT(nvarchar(30), SerialId) = @InvoiceNumber OR CONVERT(nvarchar(30), Id) = @InvoiceNumber OR ISNULL(ManualInvoiceNo, '') = @InvoiceNumber) ORDER BY Id DESC", connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@InvoiceType", SalesInvoiceType)
                command.Parameters.AddWithValue("@InvoiceNumber", normalizedNumber)

                connection.Open()
                Using reader = command.ExecuteReader()
                    If Not reader.Read() Then
                        Return Nothing
                    End If

                    ' A NULL AccountId maps to 0. Lines starts empty and is replaced once the
                    ' reader is closed.
                    Dim header As New SalesReturnSourceInvoiceRecord() With {
                        .InvoiceId = Convert.ToInt32(reader("Id")),
                        .SerialId = Convert.ToInt32(reader("SerialId")),
                        .InvoiceDate = Convert.ToDateTime(reader("Date")),
                        .ManualInvoiceNo = Convert.ToString(reader("ManualInvoiceNo")),
                        .AccountId = If(reader("AccountId") Is DBNull.Value, 0, Convert.ToInt32(reader("AccountId"))),
                        .CustomerName = Convert.ToString(reader("CustomerName")),
                        .MobileNo = Convert.ToString(reader("MobileNo")),
                        .Lines = New List(Of SalesInvoiceLineRecord)()
                    }

                    ' The reader must be closed before GetReturnableLines runs its own command on
                    ' this connection. A SqlConnection without multiple active result sets allows
                    ' only one open reader at a time.
                    reader.Close()
                    ' An excludeReturnInvoiceId of 0 or less adds no exclusion, so every
                    ' non-deleted return of this sale counts against the sold quantities.
                    header.Lines = GetReturnableLines(connection, currentUser, header.InvoiceId, excludeReturnInvoiceId)
                    Return header
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' For an admin, the branch list is unfiltered. Anyone else first gets only the invoices they
    ''' entered; if that is empty, the unfiltered branch list is returned instead. An empty result
    ''' for a non-admin therefore means the branch has no matching invoices at all.
    ''' </summary>
    Public Function GetInvoiceHistory(currentUser As UserIdentity, isAdmin As Boolean, fromDate As Date?, toDate As Date?, searchText As String) As List(Of InvoiceHistoryRecord)
        Dim results = GetInvoiceHistoryInternal(currentUser, fromDate, toDate, searchText, Not isAdmin, SalesInvoiceType)

        If results.Count = 0 AndAlso Not isAdmin Then
            Return GetInvoiceHistoryInternal(currentUser, fromDate, toDate, searchText, False, SalesInvoiceType)
        End If

        Return results
    End Function

    ''' <summary>
    ''' Same two-step lookup as GetInvoiceHistory, over return documents. Here searchText also
    ''' matches the Id of the sale each return points to.
    ''' </summary>
    Public Function GetReturnInvoiceHistory(currentUser As UserIdentity, isAdmin As Boolean, fromDate As Date?, toDate As Date?, searchText As String) As List(Of InvoiceHistoryRecord)
        Dim results = GetInvoiceHistoryInternal(currentUser, fromDate, toDate, searchText, Not isAdmin, SalesReturnType)

        If results.Count = 0 AndAlso Not isAdmin Then
            Return GetInvoiceHistoryInternal(currentUser, fromDate, toDate, searchText, False, SalesReturnType)
        End If

        Return results
    End Function

    ''' <summary>
    ''' Builds the SQL by appending optional filters while adding the matching parameters to the
    ''' command. CommandText is assigned only after the last clause, so each clause and its
    ''' parameter must be appended together. Returns at most 300 rows, newest EntryTime first.
    ''' </summary>
    Private Function GetInvoiceHistoryInternal(currentUser As UserIdentity, fromDate As Date?, toDate As Date?, searchText As String, includeLoginFilter As Boolean, invoiceType As Integer) As List(Of InvoiceHistoryRecord)
        ' MobileNo falls back from the invoice's own number to the linked account's mobile, then
        ' its phone, then an empty string; NULLIF makes blank strings count as missing. Both joins
        ' are LEFT, so invoices with no matching login or account still appear with NULL name
        ' fields.
        Dim sql As String =
            "SELECT TOP 300 i.Id, i.SerialId, i.Date, i.CustomerName, " &
            "ISNULL(NULLIF(i.MobileNo, ''), ISNULL(NULLIF(a.MobileNo, ''), ISNULL(a.PhoneNo, ''))) AS MobileNo, " &
            "i.ManualInvoiceNo, i.Total, i.CashReceived, i.LoginId, l.LoginName, i.DeletedReason " &
            "FROM Invoice01 i " &
            "LEFT JOIN Logins l ON l.EnterpriseId = i.EnterpriseId AND l.LoginId = i.LoginId " &
            "LEFT JOIN Accounts a ON a.EnterpriseId = i.EnterpriseId AND a.BranchId = i.BranchId AND a.Id = i.AccountId " &
            "WHERE i.EnterpriseId = @EnterpriseId AND i.BranchId = @BranchId AND i.InvoiceType = @InvoiceType AND i.Deleted = 0"

        ' The LoginId clause and its parameter are added under the same flag, which is true only
        ' for the narrowed non-admin pass.
        If includeLoginFilter Then
            sql &= " AND i.LoginId = @LoginId"
        End If

        Dim results As New List(Of InvoiceHistoryRecord)()
        Using connection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand()
                command.Connection = connection
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@InvoiceType", invoiceType)
                If includeLoginFilter Then
                    command.Parameters.AddWithValue("@LoginId", currentUser.UserId)
                End If

                ' Dates are compared as whole days: CAST to date drops the stored time, and .Date
                ' drops it from the bound values. So a toDate of the 10th still includes an
                ' invoice entered at 23:59 that day.
                If fromDate.HasValue Then
                    sql &= " AND CAST(i.Date AS date) >= @FromDate"
                    command.Parameters.AddWithValue("@FromDate", fromDate.Value.Date)
                End If
                If toDate.HasValue Then
                    sql &= " AND CAST(i.Date AS date) <= @ToDate"
                    command.Parameters.AddWithValue("@ToDate", toDate.Value.Date)
                End If
                ' Search matches the customer name, manual number or serial as a substring. For
                ' returns, i.InvoiceId holds the sale's Id, so a return can also be found by the
                ' Id of the invoice it reverses.
                If Not String.IsNullOrWhiteSpace(searchText) Then
                    sql &= " AND (i.CustomerName LIKE @Search OR i.ManualInvoiceNo LIKE @Search OR CONVERT(nvarchar(30), i.SerialId) LIKE @Search"
                    If invoiceType = SalesReturnType Then
                        sql &= " OR CONVERT(nvarchar(30), i.InvoiceId) LIKE @Search"
                    End If
                    sql &= ")"
                    command.Parameters.AddWithValue("@Search", "%" & searchText.Trim() & "%")
                End If
                ' ORDER BY must stay last, after every optional WHERE clause has been appended.
                sql &= " ORDER BY i.EntryTime DESC"
                command.CommandText = sql

                connection.Open()
                Using reader = command.ExecuteReader()
                    While reader.Read()
                        ' A blank customer name is replaced with the walk-in label for display.
                        ' LoginName can be NULL from the LEFT JOIN, and Convert.ToString turns
                        ' DBNull into an empty string.
                        results.Add(New InvoiceHistoryRecord() With {
                            .InvoiceId = Convert.ToInt32(reader("Id")),
                            .SerialId = Convert.ToInt32(reader("SerialId")),
                            .InvoiceDate = Convert.ToDateTime(reader("Date")),
                            .CustomerName = ResolveCustomerDisplayName(reader("CustomerName")),
                            .MobileNo = Convert.ToString(reader("MobileNo")),
                            .ManualInvoiceNo = Convert.ToString(reader("ManualInvoiceNo")),
                            .Total = Convert.ToDecimal(reader("Total")),
                            .CashReceived = Convert.ToDecimal(reader("CashReceived")),
                            .LoginId = Convert.ToInt32(reader("LoginId")),
                            .LoginName = Convert.ToString(reader("LoginName")),
                            .DeletedReason = Convert.ToString(reader("DeletedReason"))
                        })
                    End While
                End Using
            End Using
        End Using
        Return results
    End Function

    ''' <summary>
    ''' Turns a NULL, empty or whitespace-only name into the walk-in label. Any other value is
    ''' returned as stored, without trimming.
    ''' </summary>
    Private Shared Function ResolveCustomerDisplayName(value As Object) As String
        Dim customerName = Convert.ToString(value)
        If String.IsNullOrWhiteSpace(customerName) Then
            Return "Cash / Walk-in customer"
        End If

        Return customerName
    End Function

    ''' <summary>
    ''' Flags one sale header as deleted, recording who, when and why; its lines keep Deleted = 0.
    ''' The stock sums still leave them out because they also check the header flag. Returns False
    ''' when no row matched: wrong Id or branch, already deleted, or, for a non-admin, another
    ''' user's invoice. deleteReason must not be Nothing, because it is trimmed.
    ''' </summary>
    Public Function SoftDeleteInvoice(currentUser As UserIdentity, invoiceId As Integer, deleteReason As String, isAdmin As Boolean) As Boolean
        Dim sql As String =
            "UPDATE Invoice01 SET Deleted = 1, DeletedBy = @DeletedBy, DeletedTime = @DeletedTime, DeletedReason = @DeletedReason " &
            "WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND Id = @InvoiceId AND InvoiceType = @InvoiceType AND Deleted = 0"
        If Not isAdmin Then
            sql &= " AND LoginId = @LoginId"
        End If

        Using connection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@DeletedBy", currentUser.UserId)
                ' Local server time, as with every timestamp this class writes.
                command.Parameters.AddWithValue("@DeletedTime", Date.Now)
                command.Parameters.AddWithValue("@DeletedReason", deleteReason.Trim())
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@InvoiceId", invoiceId)
                command.Parameters.AddWithValue("@InvoiceType", SalesInvoiceType)
                If Not isAdmin Then
                    command.Parameters.AddWithValue("@LoginId", currentUser.UserId)
                End If

                connection.Open()
                ' ExecuteNonQuery returns the affected row count. The Deleted = 0 guard makes a
                ' second delete of the same invoice return False.
                Return command.ExecuteNonQuery() > 0
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Like SoftDeleteInvoice, but for return documents. It also stamps ModifiedBy and
    ''' ModifiedTime, and then flags the return's lines. Once flagged, those quantities stop
    ''' counting in GetReturnableLines and become returnable from the sale again.
    ''' </summary>
    Public Function SoftDeleteReturnInvoice(currentUser As UserIdentity, invoiceId As Integer, deleteReason As String, isAdmin As Boolean) As Boolean
        Dim sql As String =
            "UPDATE Invoice01 SET Deleted = 1, DeletedBy = @DeletedBy, DeletedTime = @DeletedTime, DeletedReason = @DeletedReason, ModifiedBy = @DeletedBy, ModifiedTime = @DeletedTime " &
            "WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND Id = @InvoiceId AND InvoiceType = @InvoiceType AND Deleted = 0"
        If Not isAdmin Then
            sql &= " AND LoginId = @LoginId"
        End If

        Using connection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@DeletedBy", currentUser.UserId)
                command.Parameters.AddWithValue("@DeletedTime", Date.Now)
                command.Parameters.AddWithValue("@DeletedReason", deleteReason.Trim())
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@InvoiceId", invoiceId)
                command.Parameters.AddWithValue("@InvoiceType", SalesReturnType)
                If Not isAdmin Then
                    command.Parameters.AddWithValue("@LoginId", currentUser.UserId)
                End If

                connection.Open()
                Dim updated = command.ExecuteNonQuery() > 0
                ' Lines are flagged only when the header update hit a row, so a refused delete
                ' leaves them untouched. The two updates share this connection with no transaction
                ' open, which is why Nothing is passed.
                If updated Then
                    MarkReturnLinesDeleted(connection, Nothing, currentUser, invoiceId)
                End If
                Return updated
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Creates a new sale: passing 0 as the document Id sends SaveDocument down the insert path
    ''' with a fresh Id and serial. Returns the new Invoice01 Id.
    ''' </summary>
    Public Function SaveInvoice(currentUser As UserIdentity, accountId As Integer, paymentAccountId As Integer, salesPersonId As Integer, customerName As String, mobileNo As String, manualInvoiceNo As String, remarks As String, cashReceived As Decimal, loyaltyPointsRedeemed As Decimal, loyaltyRedemptionAmount As Decimal, loyaltyPointsEarned As Decimal, lines As List(Of SalesInvoiceLineRecord)) As Integer
        Return SaveDocument(currentUser, 0, 0, accountId, paymentAccountId, salesPersonId, customerName, mobileNo, manualInvoiceNo, remarks, cashReceived, loyaltyPointsRedeemed, loyaltyRedemptionAmount, loyaltyPointsEarned, lines, SalesInvoiceType, False)
    End Function

    ''' <summary>
    ''' A returnInvoiceId above 0 edits that return in place: the header is updated, the old lines
    ''' are flagged deleted and the new lines inserted. A value of 0 creates a new return. Payment
    ''' account, salesperson, cash and loyalty values are all zero for returns.
    ''' </summary>
    Public Function SaveReturnInvoice(currentUser As UserIdentity, returnInvoiceId As Integer, sourceInvoiceId As Integer, accountId As Integer, customerName As String, mobileNo As String, manualInvoiceNo As String, remarks As String, lines As List(Of SalesInvoiceLineRecord)) As Integer
        Return SaveDocument(currentUser, returnInvoiceId, sourceInvoiceId, accountId, 0, 0, customerName, mobileNo, manualInvoiceNo, remarks, 0D, 0D, 0D, 0D, lines, SalesReturnType, True)
    End Function

    ''' <summary>
    ''' Saves a return and its replacement sale in one transaction, so either both documents are
    ''' written or neither is. The return's value counts as payment toward the replacement. The two
    ''' new Ids come back through the ByRef arguments.
    ''' </summary>
    Public Sub SaveReturnExchange(currentUser As UserIdentity, sourceInvoiceId As Integer, accountId As Integer, customerName As String, mobileNo As String, returnRemarks As String, returnLines As List(Of SalesInvoiceLineRecord), paymentAccountId As Integer, salesPersonId As Integer, saleRemarks As String, cashReceived As Decimal, replacementLines As List(Of SalesInvoiceLineRecord), ByRef savedReturnInvoiceId As Integer, ByRef savedSaleInvoiceId As Integer)
        Dim nowValue As DateTime = DateTime.Now
        Dim invoiceDate As Date = nowValue.Date
        ' Serials for both documents are read on their own connections before the transaction
        ' below begins; the Ids are read inside it.
        Dim returnInvoiceId As Integer
        Dim returnInvoiceSerialId As Integer = GetNextSerialId(currentUser.EnterpriseId, currentUser.BranchId, SalesReturnType)
        Dim saleInvoiceId As Integer
        Dim saleInvoiceSerialId As Integer = GetNextSerialId(currentUser.EnterpriseId, currentUser.BranchId, SalesInvoiceType)
        ' Totals are summed from the lines as supplied. Unlike SaveDocument, the grand totals here
        ' add each line's own TaxAmount instead of applying the branch GST rate. Line cost is
        ' PurchasePrice times TotalStockQty, rounded to 2 places per line before summing.
        Dim returnGrossTotal = returnLines.Sum(Function(line) line.GrossAmount)
        Dim returnDiscountTotal = returnLines.Sum(Function(line) line.TotalDiscount)
        Dim returnGrandTotal = Math.Round(returnLines.Sum(Function(line) line.Amount + line.TaxAmount), 2)
        Dim returnCostTotal = returnLines.Sum(Function(line) Math.Round(line.PurchasePrice * line.TotalStockQty, 2))
        Dim returnMarketTotal = returnLines.Sum(Function(line) line.MarketSaleValue)
        Dim returnCustomerSaving = returnLines.Sum(Function(line) line.CustomerSaving)

        Dim replacementGrossTotal = replacementLines.Sum(Function(line) line.GrossAmount)
        Dim replacementDiscountTotal = replacementLines.Sum(Function(line) line.TotalDiscount)
        Dim replacementGrandTotal = Math.Round(replacementLines.Sum(Function(line) line.Amount + line.TaxAmount), 2)
        Dim replacementCostTotal = replacementLines.Sum(Function(line) Math.Round(line.PurchasePrice * line.TotalStockQty, 2))
        Dim replacementMarketTotal = replacementLines.Sum(Function(line) line.MarketSaleValue)
        Dim replacementCustomerSaving = replacementLines.Sum(Function(line) line.CustomerSaving)

        ' The return's value pays for the replacement up to the smaller of the two totals, and
        ' negative cash counts as 0. Example: return 500, replacement 800 and cash 300 give
        ' adjusted 500, received 800, pending 0, returned 800, change 0 and balance 0. With return
        ' 800, replacement 500 and no cash: adjusted 500, received 500, pending 0, change 0, and
        ' 300 stays as the return's balance.
        Dim adjustedPayment = Math.Min(returnGrandTotal, replacementGrandTotal)
        Dim totalCashReceived = adjustedPayment + Math.Max(cashReceived, 0D)
        Dim pendingPayment = Math.Max(replacementGrandTotal - totalCashReceived, 0D)
        ' returnedPayment is the part of the replacement total that is covered. It goes into the
        ' sale header's Payment column.
        Dim returnedPayment = Math.Max(replacementGrandTotal - pendingPayment, 0D)
        Dim changeValue = Math.Max(totalCashReceived - replacementGrandTotal, 0D)
        Dim balanceValue = Math.Max(returnGrandTotal - adjustedPayment, 0D)

        Using connection = DatabaseFactory.CreateConnection()
            connection.Open()

            Using transaction = connection.BeginTransaction()
                Try
                    ' Both Ids come from one locked read. The UPDLOCK and HOLDLOCK hints in
                    ' GetNextInvoiceId hold until commit or rollback, so the sale can take the
                    ' number right after the return's.
                    returnInvoiceId = GetNextInvoiceId(connection, transaction, currentUser.EnterpriseId)
                    saleInvoiceId = returnInvoiceId + 1
                    ' The return header stores the source sale in its InvoiceId column and gets no
                    ' manual number. Its cash, change and payment are 0, and balanceValue becomes
                    ' its Balance.
                    SaveInvoiceHeader(connection, transaction, currentUser, returnInvoiceId, returnInvoiceSerialId, invoiceDate, sourceInvoiceId, accountId, 0, 0, customerName, mobileNo, Nothing, returnRemarks, 0D, returnGrossTotal, returnDiscountTotal, returnGrandTotal, returnCostTotal, returnMarketTotal, returnCustomerSaving, 0D, 0D, balanceValue, nowValue, SalesReturnType, 0D, 0D, 0D)
                    For index = 0 To returnLines.Count - 1
                        ' SrNo restarts at 1 for each document. SaveInvoiceLine computes each
                        ' line's tax from that line's TaxPercent.
                        SaveInvoiceLine(connection, transaction, currentUser, returnInvoiceId, returnInvoiceSerialId, invoiceDate, accountId, index + 1, returnLines(index), nowValue, SalesReturnType, 0D)
                    Next

                    ' The sale header has source invoice 0. Its CashReceived includes the return
                    ' credit, and pendingPayment becomes its Balance.
                    SaveInvoiceHeader(connection, transaction, currentUser, saleInvoiceId, saleInvoiceSerialId, invoiceDate, 0, accountId, paymentAccountId, salesPersonId, customerName, mobileNo, Nothing, saleRemarks, totalCashReceived, replacementGrossTotal, replacementDiscountTotal, replacementGrandTotal, replacementCostTotal, replacementMarketTotal, replacementCustomerSaving, changeValue, returnedPayment, pendingPayment, nowValue, SalesInvoiceType, 0D, 0D, 0D)
                    For index = 0 To replacementLines.Count - 1
                        SaveInvoiceLine(connection, transaction, currentUser, saleInvoiceId, saleInvoiceSerialId, invoiceDate, accountId, index + 1, replacementLines(index), nowValue, SalesInvoiceType, 0D)
                    Next

                    ' The ByRef outputs are set only after commit, so on failure they keep
                    ' whatever the caller passed in.
                    transaction.Commit()
                    savedReturnInvoiceId = returnInvoiceId
                    savedSaleInvoiceId = saleInvoiceId
                Catch
                    ' Rolls back, then rethrows the original exception, so neither document
                    ' remains.
                    transaction.Rollback()
                    Throw
                End Try
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Returns the date of a non-deleted document of the given type in the caller's branch, or
    ''' Nothing when there is none. The private overload below takes three integers, skips the
    ''' Deleted and type filters, and is the one SaveDocument resolves to.
    ''' </summary>
    Public Function GetInvoiceDate(currentUser As UserIdentity, invoiceId As Integer, invoiceType As Integer) As Date?
        Using connection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT TOP 1 [Date] FROM Invoice01 WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND Id = @InvoiceId AND InvoiceType = @InvoiceType AND Deleted = 0", connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@InvoiceId", invoiceId)
                command.Parameters.AddWithValue("@InvoiceType", invoiceType)

                connection.Open()
                Dim result = command.ExecuteScalar()
                ' ExecuteScalar gives Nothing when no row matches and DBNull when the row's date
                ' is NULL; both map to Nothing.
                If result Is Nothing OrElse result Is DBNull.Value Then
                    Return Nothing
                End If

                Return Convert.ToDateTime(result)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Loads one non-deleted return with audit names and its lines, or Nothing. A non-admin only
    ''' sees returns they entered.
    ''' </summary>
    Public Function GetReturnInvoiceById(currentUser As UserIdentity, invoiceId As Integer, isAdmin As Boolean) As SalesReturnInvoiceRecord
        ' Three separate LEFT JOINs on Logins resolve the creator, last modifier and deleter
        ' names; a missing login gives an empty name. The self-join finds the source sale to show
        ' its serial, which is 0 when that row is missing.
        Dim sql As String =
            "SELECT TOP 1 i.Id, i.SerialId, i.Date, i.AccountId, i.CustomerName, i.ManualInvoiceNo, i.Remarks, i.InvoiceId AS SourceInvoiceId, " &
            "i.LoginId, i.EntryTime, i.ModifiedBy, i.ModifiedTime, i.DeletedBy, i.DeletedTime, i.DeletedReason, " &
            "ISNULL(createdLogin.LoginName, '') AS CreatedByName, ISNULL(modifiedLogin.LoginName, '') AS ModifiedByName, ISNULL(deletedLogin.LoginName, '') AS DeletedByName, " &
            "ISNULL(source.SerialId, 0) AS SourceInvoiceSerialId " &
            "FROM Invoice01 i " &
            "LEFT JOIN Logins createdLogin ON createdLogin.EnterpriseId = i.EnterpriseId AND createdLogin.LoginId = i.LoginId " &
            "LEFT JOIN Logins modifiedLogin ON modifiedLogin.EnterpriseId = i.EnterpriseId AND modifiedLogin.LoginId = i.ModifiedBy " &
            "LEFT JOIN Logins deletedLogin ON deletedLogin.EnterpriseId = i.EnterpriseId AND deletedLogin.LoginId = i.DeletedBy " &
            "LEFT JOIN Invoice01 source ON source.EnterpriseId = i.EnterpriseId AND source.BranchId = i.BranchId AND source.Id = i.InvoiceId " &
            "WHERE i.EnterpriseId = @EnterpriseId AND i.BranchId = @BranchId AND i.Id = @InvoiceId AND i.InvoiceType = @InvoiceType AND i.Deleted = 0"

        If Not isAdmin Then
            sql &= " AND i.LoginId = @LoginId"
        End If

        Using connection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@InvoiceId", invoiceId)
                command.Parameters.AddWithValue("@InvoiceType", SalesReturnType)
                If Not isAdmin Then
                    command.Parameters.AddWithValue("@LoginId", currentUser.UserId)
                End If

                connection.Open()
                Using reader = command.ExecuteReader()
                    If Not reader.Read() Then
                        Return Nothing
                    End If

                    ' Nullable audit columns map to 0 or Nothing. SaveInvoiceHeader writes
                    ' DeletedBy 0 and DeletedTime equal to the entry time. So for a live return,
                    ' DeletedByLoginId is 0 while DeletedOn holds the creation time.
                    Dim header As New SalesReturnInvoiceRecord() With {
                        .InvoiceId = Convert.ToInt32(reader("Id")),
                        .SerialId = Convert.ToInt32(reader("SerialId")),
                        .EntryDate = Convert.ToDateTime(reader("Date")),
                        .AccountId = If(reader("AccountId") IsNot DBNull.Value, Convert.ToInt32(reader("AccountId")), 0),
                        .CustomerName = Convert.ToString(reader("CustomerName")),
                        .ManualInvoiceNo = Convert.ToString(reader("ManualInvoiceNo")),
                        .Remarks = Convert.ToString(reader("Remarks")),
                        .SourceInvoiceId = If(reader("SourceInvoiceId") IsNot DBNull.Value, Convert.ToInt32(reader("SourceInvoiceId")), 0),
                        .SourceInvoiceSerialId = If(reader("SourceInvoiceSerialId") IsNot DBNull.Value, Convert.ToInt32(reader("SourceInvoiceSerialId")), 0),
                        .CreatedByLoginId = If(reader("LoginId") IsNot DBNull.Value, Convert.ToInt32(reader("LoginId")), 0),
                        .CreatedByName = Convert.ToString(reader("CreatedByName")),
                        .CreatedOn = If(reader("EntryTime") IsNot DBNull.Value, CType(Convert.ToDateTime(reader("EntryTime")), Date?), Nothing),
                        .ModifiedByLoginId = If(reader("ModifiedBy") IsNot DBNull.Value, Convert.ToInt32(reader("ModifiedBy")), 0),
                        .ModifiedByName = Convert.ToString(reader("ModifiedByName")),
                        .ModifiedOn = If(reader("ModifiedTime") IsNot DBNull.Value, CType(Convert.ToDateTime(reader("ModifiedTime")), Date?), Nothing),
                        .DeletedByLoginId = If(reader("DeletedBy") IsNot DBNull.Value, Convert.ToInt32(reader("DeletedBy")), 0),
                        .DeletedByName = Convert.ToString(reader("DeletedByName")),
                        .DeletedOn = If(reader("DeletedTime") IsNot DBNull.Value, CType(Convert.ToDateTime(reader("DeletedTime")), Date?), Nothing),
                        .DeletedReason = Convert.ToString(reader("DeletedReason"))
                    }

                    ' Closed before the second command on this connection, for the same reason as
                    ' in GetSalesInvoiceForReturn.
                    reader.Close()
                    ' Existing lines are loaded as stored: one record per line in SrNo order, not
                    ' grouped like the returnable lines.
                    header.Lines = GetExistingReturnLines(connection, currentUser, header.InvoiceId)
                    Return header
                End Using
            End Using
        End Using
    End Function

    Private Function SaveDocument(currentUser As UserIdentity, documentInvoiceId As Integer, sourceInvoiceId As Integer, accountId As Integer, paymentAccountId As Integer, salesPersonId As Integer, customerName As String, mobileNo As String, manualInvoiceNo As String, remarks As String, cashReceived As Decimal, loyaltyPointsRedeemed As Decimal, loyaltyRedemptionAmount As Decimal, loyaltyPointsEarned As Decimal, lines As List(Of SalesInvoiceLineRecord), invoiceType As Integer, isReturn As Boolean) As Integer
        ' A new document's Id is read inside the transaction below.
        Dim invoiceId As Integer = documentInvoiceId
        ' An existing document keeps its stored serial and date; a new one gets the next serial
        ' and today's date.
        Dim serialId As Integer = If(documentInvoiceId > 0, GetInvoiceSerialId(currentUser.EnterpriseId, currentUser.BranchId, invoiceId), GetNextSerialId(currentUser.EnterpriseId, currentUser.BranchId, invoiceType))
        Dim nowValue As DateTime = DateTime.Now
        Dim invoiceDate As Date = If(documentInvoiceId > 0, GetInvoiceDate(currentUser.EnterpriseId, currentUser.BranchId, invoiceId), nowValue.Date)
        Dim grossTotal = lines.Sum(Function(line) line.GrossAmount)
        Dim discountTotal = lines.Sum(Function(line) line.TotalDiscount)
        Dim subTotal = lines.Sum(Function(line) line.Amount)
        Dim gstPercent = GetBranchGstPercentage(currentUser.EnterpriseId, currentUser.BranchId, isReturn)
        ' Tax is rounded once on the total, not per line: 333.33 at 17% is 56.6661, stored as
        ' 56.67. Math.Round uses banker's rounding, so an exact half such as 0.125 becomes 0.12.
        Dim taxAmount = Math.Round(subTotal * (gstPercent / 100D), 2)
        Dim grandTotal = Math.Round(subTotal + taxAmount, 2)
        ' billPayableAmount, not grandTotal, is what goes into the header's Total and NetAmount.
        ' Redemption above the grand total clamps the payable amount at 0.
        Dim billPayableAmount = If(isReturn, grandTotal, Math.Max(grandTotal - loyaltyRedemptionAmount, 0D))
        Dim costTotal = lines.Sum(Function(line) Math.Round(line.PurchasePrice * line.TotalStockQty, 2))
        Dim marketTotal = lines.Sum(Function(line) line.MarketSaleValue)
        Dim customerSaving = lines.Sum(Function(line) line.CustomerSaving)
        ' Change arises only when cash exceeds the payable amount. Cash below it leaves the
        ' shortfall as the invoice balance: payable 1100 with cash 800 gives change 0, payment 800
        ' and balance 300.
        Dim changeReturned = If(isReturn, 0D, Math.Max(cashReceived - billPayableAmount, 0D))
        Dim payment = If(isReturn, 0D, Math.Max(cashReceived - changeReturned, 0D))
        ' balance is passed to the header's payment argument and invoiceBalance to its balance
        ' argument. So the Payment column holds the cash kept and the Balance column the unpaid
        ' remainder; for returns these are 0 and the grand total.
        Dim balance = If(isReturn, 0D, payment)
        Dim invoiceBalance = If(isReturn, grandTotal, Math.Max(billPayableAmount - balance, 0D))

        Using connection = DatabaseFactory.CreateConnection()
            connection.Open()

            Using transaction = connection.BeginTransaction()
                Try
                    ' When editing, the header is updated in place. For a return, its current
                    ' lines are flagged deleted before the new set is inserted, so the line set is
                    ' replaced rather than merged. The old rows stay in Invoice11 with Deleted =
                    ' 1.
                    If documentInvoiceId > 0 Then
                        UpdateInvoiceHeader(connection, transaction, currentUser, invoiceId, sourceInvoiceId, accountId, paymentAccountId, salesPersonId, customerName, mobileNo, manualInvoiceNo, remarks, cashReceived, grossTotal, discountTotal, billPayableAmount, costTotal, marketTotal, customerSaving, changeReturned, balance, invoiceBalance, nowValue, invoiceType, loyaltyPointsRedeemed, loyaltyRedemptionAmount, loyaltyPointsEarned)
                        If isReturn Then
                            MarkReturnLinesDeleted(connection, transaction, currentUser, invoiceId)
                        End If
                    Else
                        ' Read under lock inside the transaction, so a concurrent save reading
                        ' MAX(Id) waits until this one commits or rolls back.
                        invoiceId = GetNextInvoiceId(connection, transaction, currentUser.EnterpriseId)
                        SaveInvoiceHeader(connection, transaction, currentUser, invoiceId, serialId, invoiceDate, sourceInvoiceId, accountId, paymentAccountId, salesPersonId, customerName, mobileNo, manualInvoiceNo, remarks, cashReceived, grossTotal, discountTotal, billPayableAmount, costTotal, marketTotal, customerSaving, changeReturned, balance, invoiceBalance, nowValue, invoiceType, loyaltyPointsRedeemed, loyaltyRedemptionAmount, loyaltyPointsEarned)
                    End If
                    For index = 0 To lines.Count - 1
                        ' SaveInvoiceLine computes the tax stored on each Invoice11 line from that
                        ' line's own TaxPercent.
                        SaveInvoiceLine(connection, transaction, currentUser, invoiceId, serialId, invoiceDate, accountId, index + 1, lines(index), nowValue, invoiceType, gstPercent)
                    Next

                    ' The Id is returned only after commit; any exception rolls back the header
                    ' and lines together.
                    transaction.Commit()
                    Return invoiceId
                Catch
                    transaction.Rollback()
                    Throw
                End Try
            End Using
        End Using
    End Function

    ''' <summary>
    ''' The next Id is MAX(Id) + 1 across the whole enterprise, not per branch, and 1 when the
    ''' enterprise has no rows yet. UPDLOCK with HOLDLOCK keeps the range locked until the
    ''' transaction ends, so another save running this query waits. The command must be enlisted in
    ''' the caller's transaction for that lock to be held.
    ''' </summary>
    Private Function GetNextInvoiceId(connection As SqlConnection, transaction As SqlTransaction, enterpriseId As Integer) As Integer
        Using command As New SqlCommand("SELECT ISNULL(MAX(Id), 0) + 1 FROM Invoice01 WITH (UPDLOCK, HOLDLOCK) WHERE EnterpriseId = @EnterpriseId", connection, transaction)
            command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
            Return Convert.ToInt32(command.ExecuteScalar())
        End Using
    End Function

    ''' <summary>
    ''' Returns 0 when no row matches, because Convert.ToInt32 turns the Nothing from ExecuteScalar
    ''' into 0. Deleted documents are not excluded.
    ''' </summary>
    Public Function GetInvoiceSerialId(enterpriseId As Integer, branchId As Integer, invoiceId As Integer) As Integer
        Using connection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT TOP 1 SerialId FROM Invoice01 WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND Id = @InvoiceId", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@BranchId", branchId)
                command.Parameters.AddWithValue("@InvoiceId", invoiceId)
                connection.Open()
                Return Convert.ToInt32(command.ExecuteScalar())
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Private overload used by SaveDocument, with no Deleted or type filter. With no matching row,
    ''' Convert.ToDateTime(Nothing) yields DateTime.MinValue rather than an error.
    ''' </summary>
    Private Function GetInvoiceDate(enterpriseId As Integer, branchId As Integer, invoiceId As Integer) As Date
        Using connection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT TOP 1 [Date] FROM Invoice01 WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND Id = @InvoiceId", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@BranchId", branchId)
                command.Parameters.AddWithValue("@InvoiceId", invoiceId)
                connection.Open()
                Return Convert.ToDateTime(command.ExecuteScalar())
            End Using
        End Using
    End Function

    ''' <summary>
    ''' The serial is scoped to enterprise, branch and document type, so sales and returns are
    ''' numbered independently. The value comes from SequenceNumberHelper.GetNextMissingInteger over
    ''' the distinct serials in ascending order, with 1 as its final argument. It runs on its own
    ''' connection, outside any save transaction.
    ''' </summary>
    Private Function GetNextSerialId(enterpriseId As Integer, branchId As Integer, invoiceType As Integer) As Integer
        Using connection = DatabaseFactory.CreateConnection()
            Return SequenceNumberHelper.GetNextMissingInteger(
                connection,
                "SELECT DISTINCT SerialId FROM Invoice01 WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND InvoiceType = @InvoiceType ORDER BY SerialId",
                Sub(command)
                    command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                    command.Parameters.AddWithValue("@BranchId", branchId)
                    command.Parameters.AddWithValue("@InvoiceType", invoiceType)
                End Sub,
                1)
        End Using
    End Function

    ''' <summary>
    ''' Inserts one header row with every column set explicitly. Fixed values: StaffShiftId 0,
    ''' TotalAnticipatedGP and Discount 0, NetAmount equal to Total, and Status CompletedStatus.
    ''' Deleted is False, with DeletedBy 0 and DeletedTime set to the entry time. LoginId, CashierId
    ''' and ModifiedBy all take the current user.
    ''' </summary>
    Private Sub SaveInvoiceHeader(connection As SqlConnection, transaction As SqlTransaction, currentUser As UserIdentity, invoiceId As Integer, serialId As Integer, invoiceDate As Date, sourceInvoiceId As Integer, accountId As Integer, paymentAccountId As Integer, salesPersonId As Integer, customerName As String, mobileNo As String, manualInvoiceNo As String, remarks As String, cashReceived As Decimal, grossTotal As Decimal, discountTotal As Decimal, grandTotal As Decimal, costTotal As Decimal, marketTotal As Decimal, customerSaving As Decimal, changeReturned As Decimal, payment As Decimal, balance As Decimal, nowValue As DateTime, invoiceType As Integer, loyaltyPointsRedeemed As Decimal, loyaltyRedemptionAmount As Decimal, loyaltyPointsEarned As Decimal)
        Dim headerSql As String =
            "INSERT INTO Invoice01 (EnterpriseId, BranchId, Id, SerialId, Date, StaffShiftId, CashierId, InvoiceType, AccountId, CustomerName, MobileNo, ManualInvoiceNo, GrossAmountTotal, ProductWiseDiscountTotal, Total, TotalMarketSaleValue, TotalOurSaleValue, TotalAnticipatedGP, Discount, NetAmount, CashReceived, ChangeReturned, Payment, Balance, PaymentAccountId, CustomerSaving, Remarks, SpecialRemarks, InvoiceId, Status, LoginId, EntryTime, ModifiedBy, ModifiedTime, Deleted, DeletedBy, DeletedTime, DeletedReason, Restricted, Cost, SalesPersonId, LoyaltyPointsEarned, LoyaltyPointsRedeemed, LoyaltyRedemptionAmount) " &
            "VALUES (@EnterpriseId, @BranchId, @Id, @SerialId, @Date, @StaffShiftId, @CashierId, @InvoiceType, @AccountId, @CustomerName, @MobileNo, @ManualInvoiceNo, @GrossAmountTotal, @ProductWiseDiscountTotal, @Total, @TotalMarketSaleValue, @TotalOurSaleValue, @TotalAnticipatedGP, @Discount, @NetAmount, @CashReceived, @ChangeReturned, @Payment, @Balance, @PaymentAccountId, @CustomerSaving, @Remarks, @SpecialRemarks, @InvoiceId, @Status, @LoginId, @EntryTime, @ModifiedBy, @ModifiedTime, @Deleted, @DeletedBy, @DeletedTime, @DeletedReason, @Restricted, @Cost, @SalesPersonId, @LoyaltyPointsEarned, @LoyaltyPointsRedeemed, @LoyaltyRedemptionAmount)"

        Using command As New SqlCommand(headerSql, connection, transaction)
            command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
            command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
            command.Parameters.AddWithValue("@Id", invoiceId)
            command.Parameters.AddWithValue("@SerialId", serialId)
            command.Parameters.AddWithValue("@Date", invoiceDate)
            command.Parameters.AddWithValue("@StaffShiftId", 0)
            command.Parameters.AddWithValue("@CashierId", currentUser.UserId)
            command.Parameters.AddWithValue("@InvoiceType", invoiceType)
            command.Parameters.AddWithValue("@AccountId", accountId)
            ' Blank strings are stored as NULL and other values trimmed. Readers turn NULL back
            ' into an empty string through Convert.ToString.
            command.Parameters.AddWithValue("@CustomerName", If(Not String.IsNullOrWhiteSpace(customerName), customerName.Trim(), DirectCast(DBNull.Value, Object)))
            command.Parameters.AddWithValue("@MobileNo", If(Not String.IsNullOrWhiteSpace(mobileNo), mobileNo.Trim(), DirectCast(DBNull.Value, Object)))
            command.Parameters.AddWithValue("@ManualInvoiceNo", If(Not String.IsNullOrWhiteSpace(manualInvoiceNo), manualInvoiceNo.Trim(), DirectCast(DBNull.Value, Object)))
            command.Parameters.AddWithValue("@GrossAmountTotal", grossTotal)
            command.Parameters.AddWithValue("@ProductWiseDiscountTotal", discountTotal)
            command.Parameters.AddWithValue("@Total", grandTotal)
            command.Parameters.AddWithValue("@TotalMarketSaleValue", marketTotal)
            ' costTotal fills both TotalOurSaleValue and Cost.
            command.Parameters.AddWithValue("@TotalOurSaleValue", costTotal)
            command.Parameters.AddWithValue("@TotalAnticipatedGP", 0D)
            command.Parameters.AddWithValue("@Discount", 0D)
            command.Parameters.AddWithValue("@NetAmount", grandTotal)
            command.Parameters.AddWithValue("@CashReceived", cashReceived)
            command.Parameters.AddWithValue("@ChangeReturned", changeReturned)
            command.Parameters.AddWithValue("@Payment", payment)
            command.Parameters.AddWithValue("@Balance", balance)
            command.Parameters.AddWithValue("@PaymentAccountId", paymentAccountId)
            command.Parameters.AddWithValue("@CustomerSaving", customerSaving)
            command.Parameters.AddWithValue("@Remarks", If(Not String.IsNullOrWhiteSpace(remarks), remarks.Trim(), DirectCast(DBNull.Value, Object)))
            command.Parameters.AddWithValue("@SpecialRemarks", DBNull.Value)
            ' The header's InvoiceId links a return to its sale; sales pass 0.
            command.Parameters.AddWithValue("@InvoiceId", sourceInvoiceId)
            command.Parameters.AddWithValue("@Status", CompletedStatus)
            command.Parameters.AddWithValue("@LoginId", currentUser.UserId)
            command.Parameters.AddWithValue("@EntryTime", nowValue)
            command.Parameters.AddWithValue("@ModifiedBy", currentUser.UserId)
            command.Parameters.AddWithValue("@ModifiedTime", nowValue)
            command.Parameters.AddWithValue("@Deleted", False)
            command.Parameters.AddWithValue("@DeletedBy", 0)
            command.Parameters.AddWithValue("@DeletedTime", nowValue)
            command.Parameters.AddWithValue("@DeletedReason", DBNull.Value)
            command.Parameters.AddWithValue("@Restricted", False)
            command.Parameters.AddWithValue("@Cost", costTotal)
            command.Parameters.AddWithValue("@SalesPersonId", salesPersonId)
            command.Parameters.AddWithValue("@LoyaltyPointsEarned", loyaltyPointsEarned)
            command.Parameters.AddWithValue("@LoyaltyPointsRedeemed", loyaltyPointsRedeemed)
            command.Parameters.AddWithValue("@LoyaltyRedemptionAmount", loyaltyRedemptionAmount)
            command.ExecuteNonQuery()
        End Using

    End Sub

    ''' <summary>
    ''' Rewrites the editable fields of a live document of the given type. Date, SerialId, LoginId
    ''' and EntryTime are not in the SET list, so the original entry details survive an edit. The
    ''' Deleted = 0 guard keeps a deleted document from being changed.
    ''' </summary>
    Private Sub UpdateInvoiceHeader(connection As SqlConnection, transaction As SqlTransaction, currentUser As UserIdentity, invoiceId As Integer, sourceInvoiceId As Integer, accountId As Integer, paymentAccountId As Integer, salesPersonId As Integer, customerName As String, mobileNo As String, manualInvoiceNo As String, remarks As String, cashReceived As Decimal, grossTotal As Decimal, discountTotal As Decimal, grandTotal As Decimal, costTotal As Decimal, marketTotal As Decimal, customerSaving As Decimal, changeReturned As Decimal, payment As Decimal, balance As Decimal, nowValue As DateTime, invoiceType As Integer, loyaltyPointsRedeemed As Decimal, loyaltyRedemptionAmount As Decimal, loyaltyPointsEarned As Decimal)
        Using command As New SqlCommand("UPDATE Invoice01 SET AccountId=@AccountId, CustomerName=@CustomerName, MobileNo=@MobileNo, ManualInvoiceNo=@ManualInvoiceNo, GrossAmountTotal=@GrossAmountTotal, ProductWiseDiscountTotal=@ProductWiseDiscountTotal, Total=@Total, TotalMarketSaleValue=@TotalMarketSaleValue, TotalOurSaleValue=@TotalOurSaleValue, TotalAnticipatedGP=@TotalAnticipatedGP, Discount=@Discount, NetAmount=@NetAmount, CashReceived=@CashReceived, ChangeReturned=@ChangeReturned, Payment=@Payment, Balance=@Balance, PaymentAccountId=@PaymentAccountId, CustomerSaving=@CustomerSaving, Remarks=@Remarks, InvoiceId=@SourceInvoiceId, ModifiedBy=@ModifiedBy, ModifiedTime=@ModifiedTime, Cost=@Cost, SalesPersonId=@SalesPersonId, LoyaltyPointsEarned=@LoyaltyPointsEarned, LoyaltyPointsRedeemed=@LoyaltyPointsRedeemed, LoyaltyRedemptionAmount=@LoyaltyRedemptionAmount WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND Id=@Id AND InvoiceType=@InvoiceType AND Deleted=0", connection, transaction)
            command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
            command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
            command.Parameters.AddWithValue("@Id", invoiceId)
            command.Parameters.AddWithValue("@InvoiceType", invoiceType)
            command.Parameters.AddWithValue("@AccountId", accountId)
            command.Parameters.AddWithValue("@CustomerName", If(Not String.IsNullOrWhiteSpace(customerName), customerName.Trim(), DirectCast(DBNull.Value, Object)))
            command.Parameters.AddWithValue("@MobileNo", If(Not String.IsNullOrWhiteSpace(mobileNo), mobileNo.Trim(), DirectCast(DBNull.Value, Object)))
            command.Parameters.AddWithValue("@ManualInvoiceNo", If(Not String.IsNullOrWhiteSpace(manualInvoiceNo), manualInvoiceNo.Trim(), DirectCast(DBNull.Value, Object)))
            command.Parameters.AddWithValue("@GrossAmountTotal", grossTotal)
            command.Parameters.AddWithValue("@ProductWiseDiscountTotal", discountTotal)
            command.Parameters.AddWithValue("@Total", grandTotal)
            command.Parameters.AddWithValue("@TotalMarketSaleValue", marketTotal)
            command.Parameters.AddWithValue("@TotalOurSaleValue", costTotal)
            command.Parameters.AddWithValue("@TotalAnticipatedGP", 0D)
            command.Parameters.AddWithValue("@Discount", 0D)
            command.Parameters.AddWithValue("@NetAmount", grandTotal)
            command.Parameters.AddWithValue("@CashReceived", cashReceived)
            command.Parameters.AddWithValue("@ChangeReturned", changeReturned)
            command.Parameters.AddWithValue("@Payment", payment)
            command.Parameters.AddWithValue("@Balance", balance)
            command.Parameters.AddWithValue("@PaymentAccountId", paymentAccountId)
            command.Parameters.AddWithValue("@CustomerSaving", customerSaving)
            command.Parameters.AddWithValue("@Remarks", If(Not String.IsNullOrWhiteSpace(remarks), remarks.Trim(), DirectCast(DBNull.Value, Object)))
            command.Parameters.AddWithValue("@SourceInvoiceId", sourceInvoiceId)
            command.Parameters.AddWithValue("@ModifiedBy", currentUser.UserId)
            command.Parameters.AddWithValue("@ModifiedTime", nowValue)
            command.Parameters.AddWithValue("@Cost", costTotal)
            command.Parameters.AddWithValue("@SalesPersonId", salesPersonId)
            command.Parameters.AddWithValue("@LoyaltyPointsEarned", loyaltyPointsEarned)
            command.Parameters.AddWithValue("@LoyaltyPointsRedeemed", loyaltyPointsRedeemed)
            command.Parameters.AddWithValue("@LoyaltyRedemptionAmount", loyaltyRedemptionAmount)
            command.ExecuteNonQuery()
        End Using

    End Sub

    ''' <summary>
    ''' Inserts one line. Amount 200 with TaxPercent 5 gives Tax 10 and a stored Amount of 210; a
    ''' negative TaxPercent counts as 0. So Invoice11.Amount includes tax, while the line.Amount
    ''' passed in does not.
    ''' </summary>
    Private Sub SaveInvoiceLine(connection As SqlConnection, transaction As SqlTransaction, currentUser As UserIdentity, invoiceId As Integer, serialId As Integer, invoiceDate As Date, accountId As Integer, srNo As Integer, line As SalesInvoiceLineRecord, nowValue As DateTime, invoiceType As Integer, gstPercent As Decimal)
        Using command As New SqlCommand("INSERT INTO Invoice11 (EnterpriseId, BranchId, Id, SerialId, Date, StaffShiftId, CashierId, InvoiceType, PriceEditingMode, PricePER, AccountId, SrNo, ProductId, BatchNo, ExpiryDate, Qty, DisplayQty, SaleUnitName, SaleUnitFactor, TrackInventory, IsServiceItem, Rate, GrossAmount, DiscountPer, DiscountPerUnit, TotalDiscount, TaxPer, Tax, Amount, MarketSalePrice, MarketSaleValue, OurSalePrice, OurSaleValue, AnticipatedGP, AnticipatedGPPer, EntryTime, ModifiedTime, Deleted, InvoiceId, Cost, BonusQty) VALUES (@EnterpriseId, @BranchId, @Id, @SerialId, @Date, @StaffShiftId, @CashierId, @InvoiceType, @PriceEditingMode, @PricePER, @AccountId, @SrNo, @ProductId, @BatchNo, @ExpiryDate, @Qty, @DisplayQty, @SaleUnitName, @SaleUnitFactor, @TrackInventory, @IsServiceItem, @Rate, @GrossAmount, @DiscountPer, @DiscountPerUnit, @TotalDiscount, @TaxPer, @Tax, @Amount, @MarketSalePrice, @MarketSaleValue, @OurSalePrice, @OurSaleValue, @AnticipatedGP, @AnticipatedGPPer, @EntryTime, @ModifiedTime, @Deleted, @InvoiceId, @Cost, @BonusQty)", connection, transaction)
            Dim lineTaxPercent = Math.Max(line.TaxPercent, 0D)
            Dim lineTaxAmount = Math.Round(line.Amount * (lineTaxPercent / 100D), 2)
            command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
            command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
            command.Parameters.AddWithValue("@Id", invoiceId)
            command.Parameters.AddWithValue("@SerialId", serialId)
            command.Parameters.AddWithValue("@Date", invoiceDate)
            command.Parameters.AddWithValue("@StaffShiftId", 0)
            command.Parameters.AddWithValue("@CashierId", currentUser.UserId)
            command.Parameters.AddWithValue("@InvoiceType", invoiceType)
            command.Parameters.AddWithValue("@PriceEditingMode", 0)
            command.Parameters.AddWithValue("@PricePER", 1D)
            command.Parameters.AddWithValue("@AccountId", accountId)
            command.Parameters.AddWithValue("@SrNo", srNo)
            command.Parameters.AddWithValue("@ProductId", line.ProductId)
            command.Parameters.AddWithValue("@BatchNo", If(Not String.IsNullOrWhiteSpace(line.BatchNo), line.BatchNo.Trim(), DirectCast(DBNull.Value, Object)))
            ' A missing expiry is stored as 1900-01-01. Every reader here turns a year of 1900 or
            ' earlier back into Nothing, and the returned-quantity match treats NULL and this date
            ' alike.
            command.Parameters.AddWithValue("@ExpiryDate", If(Not line.ExpiryDate.HasValue, New Date(1900, 1, 1), line.ExpiryDate.Value.Date))
            command.Parameters.AddWithValue("@Qty", line.Qty)
            ' DisplayQty keeps the quantity in the chosen sale unit and Qty the base quantity. The
            ' return queries fall back to Qty when DisplayQty is 0.
            command.Parameters.AddWithValue("@DisplayQty", line.InvoiceQty)
            command.Parameters.AddWithValue("@SaleUnitName", If(Not String.IsNullOrWhiteSpace(line.SaleUnitName), line.SaleUnitName.Trim(), DirectCast(DBNull.Value, Object)))
            ' A factor of 0 or less is stored as 1, matching the fallback in the return queries.
            command.Parameters.AddWithValue("@SaleUnitFactor", If(line.SaleUnitFactor <= 0D, 1D, line.SaleUnitFactor))
            command.Parameters.AddWithValue("@TrackInventory", line.TrackInventory)
            command.Parameters.AddWithValue("@IsServiceItem", line.IsServiceItem)
            command.Parameters.AddWithValue("@Rate", line.Rate)
            command.Parameters.AddWithValue("@GrossAmount", line.GrossAmount)
            command.Parameters.AddWithValue("@DiscountPer", line.DiscountPercent)
            command.Parameters.AddWithValue("@DiscountPerUnit", line.DiscountPerUnit)
            command.Parameters.AddWithValue("@TotalDiscount", line.TotalDiscount)
            command.Parameters.AddWithValue("@TaxPer", lineTaxPercent)
            command.Parameters.AddWithValue("@Tax", lineTaxAmount)
            command.Parameters.AddWithValue("@Amount", Math.Round(line.Amount + lineTaxAmount, 2))
            command.Parameters.AddWithValue("@MarketSalePrice", line.MarketSalePrice)
            command.Parameters.AddWithValue("@MarketSaleValue", line.MarketSaleValue)
            command.Parameters.AddWithValue("@OurSalePrice", 0D)
            command.Parameters.AddWithValue("@OurSaleValue", 0D)
            command.Parameters.AddWithValue("@AnticipatedGP", 0D)
            command.Parameters.AddWithValue("@AnticipatedGPPer", 0D)
            command.Parameters.AddWithValue("@EntryTime", nowValue)
            command.Parameters.AddWithValue("@ModifiedTime", nowValue)
            command.Parameters.AddWithValue("@Deleted", False)
            ' Line-level InvoiceId is always 0; the link to a source sale lives only on the
            ' header.
            command.Parameters.AddWithValue("@InvoiceId", 0)
            ' Line cost is PurchasePrice times TotalStockQty, rounded to 2 places.
            ' GetReturnableLines and GetExistingReturnLines divide it by quantity to get a unit
            ' price back.
            command.Parameters.AddWithValue("@Cost", Math.Round(line.PurchasePrice * line.TotalStockQty, 2))
            ' Negative bonus is stored as 0. For lines of SalesInvoiceType, the stock sum
            ' subtracts BonusQty along with Qty.
            command.Parameters.AddWithValue("@BonusQty", Math.Max(line.BonusQty, 0D))
            command.ExecuteNonQuery()
        End Using

    End Sub

    ''' <summary>
    ''' Reads the branch GST rate from Vitals, and returns 0 when there is no live row. For returns
    ''' the rate applies only when IncludeGstOnSalesReturnAmount is set, so a return's header tax is
    ''' 0 unless that flag is on.
    ''' </summary>
    Private Function GetBranchGstPercentage(enterpriseId As Integer, branchId As Integer, isReturn As Boolean) As Decimal
        Using connection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT TOP 1 ISNULL(GSTPercentage, 0) AS GSTPercentage, ISNULL(IncludeGstOnSalesReturnAmount, 0) AS IncludeGstOnSalesReturnAmount FROM Vitals WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND ISNULL(Deleted, 0) = 0", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@BranchId", branchId)
                connection.Open()
                Using reader = command.ExecuteReader()
                    If Not reader.Read() Then
                        Return 0D
                    End If

                    Dim gstPercent = Convert.ToDecimal(reader("GSTPercentage"))
                    Dim includeReturnGst = Convert.ToBoolean(reader("IncludeGstOnSalesReturnAmount"))
                    If isReturn AndAlso Not includeReturnGst Then
                        Return 0D
                    End If

                    Return gstPercent
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Flags every live line of one return as deleted. SoftDeleteReturnInvoice passes Nothing for
    ''' the transaction, while SaveDocument passes its open one. A command on a connection with a
    ''' pending local transaction must be given that transaction, or ADO.NET refuses to run it.
    ''' </summary>
    Private Sub MarkReturnLinesDeleted(connection As SqlConnection, transaction As SqlTransaction, currentUser As UserIdentity, invoiceId As Integer)
        Using command As New SqlCommand("UPDATE Invoice11 SET Deleted = 1, ModifiedTime = @ModifiedTime WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND Id = @InvoiceId AND InvoiceType = @InvoiceType AND Deleted = 0", connection)
            If transaction IsNot Nothing Then
                command.Transaction = transaction
            End If
            command.Parameters.AddWithValue("@ModifiedTime", DateTime.Now)
            command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
            command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
            command.Parameters.AddWithValue("@InvoiceId", invoiceId)
            command.Parameters.AddWithValue("@InvoiceType", SalesReturnType)
            command.ExecuteNonQuery()
        End Using

    End Sub

    ''' <summary>
    ''' Lists what is still returnable from one sale, grouped by product, batch and expiry. Each
    ''' group sums sold Qty, DisplayQty and Cost, takes MAX of rate, discount, tax and unit values,
    ''' and subtracts quantities on live returns of this sale with the same product, batch and
    ''' expiry. Example: sold 10 and returned 4 leave 6; a sale unit factor of 12 shows 0.5. Groups
    ''' with nothing left are skipped.
    ''' </summary>
    Private Function GetReturnableLines(connection As SqlConnection, currentUser As UserIdentity, sourceInvoiceId As Integer, excludeReturnInvoiceId As Integer) As List(Of SalesInvoiceLineRecord)
        Dim returnSql As String =
            "SELECT d.ProductId, p.Name AS ProductName, p.Barcode, d.BatchNo, d.ExpiryDate, " &
            "SUM(d.Qty) AS SoldQty, SUM(ISNULL(NULLIF(d.DisplayQty, 0), d.Qty)) AS SoldDisplayQty, MAX(d.Rate) AS Rate, MAX(d.DiscountPer) AS DiscountPercent, MAX(d.DiscountPerUnit) AS DiscountPerUnit, " &
            "MAX(d.TaxPer) AS TaxPercent, MAX(d.MarketSalePrice) AS MarketSalePrice, SUM(d.Cost) AS LineCost, " &
            "MAX(ISNULL(NULLIF(d.SaleUnitName, ''), ISNULL(p.UnitOfMeasure, 'Unit'))) AS SaleUnitName, " &
            "MAX(ISNULL(NULLIF(d.SaleUnitFactor, 0), 1)) AS SaleUnitFactor, " &
            "MAX(CAST(ISNULL(d.TrackInventory, 1) AS int)) AS TrackInventory, " &
            "MAX(CAST(ISNULL(d.IsServiceItem, 0) AS int)) AS IsServiceItem, " &
            "ISNULL((SELECT SUM(r.Qty) FROM Invoice11 r INNER JOIN Invoice01 rh ON rh.EnterpriseId = r.EnterpriseId AND rh.BranchId = r.BranchId AND rh.Id = r.Id WHERE rh.EnterpriseId = @EnterpriseId AND rh.BranchId = @BranchId AND rh.InvoiceType = @ReturnInvoiceType AND rh.InvoiceId = @SourceInvoiceId AND r.ProductId = d.ProductId AND ISNULL(r.BatchNo, '') = ISNULL(d.BatchNo, '') AND ISNULL(CAST(r.ExpiryDate AS date), '19000101') = ISNULL(CAST(d.ExpiryDate AS date), '19000101') AND ISNULL(r.Deleted, 0) = 0 AND ISNULL(rh.Deleted, 0) = 0), 0) AS ReturnedQty " &
            "FROM Invoice11 d " &
            "INNER JOIN Products p ON p.EnterpriseId = d.EnterpriseId AND p.Id = d.ProductId " &
            "WHERE d.EnterpriseId = @EnterpriseId AND d.BranchId = @BranchId AND d.Id = @SourceInvoiceId AND d.InvoiceType = @InvoiceType AND ISNULL(d.Deleted, 0) = 0 " &
            "GROUP BY d.ProductId, p.Name, p.Barcode, d.BatchNo, d.ExpiryDate " &
            "ORDER BY p.Name"

        ' The exclusion is spliced in by replacing the returned-quantity subquery's closing
        ' filter, a fragment that occurs once in the query. If that fragment's wording ever
        ' changes, Replace silently does nothing while the parameter is still added. The edited
        ' return's own lines would then count as returned again.
        If excludeReturnInvoiceId > 0 Then
            returnSql = returnSql.Replace(
                "AND ISNULL(r.Deleted, 0) = 0 AND ISNULL(rh.Deleted, 0) = 0)",
                "AND ISNULL(r.Deleted, 0) = 0 AND ISNULL(rh.Deleted, 0) = 0 AND rh.Id <> @ExcludeReturnInvoiceId)")
        End If

        Dim lines As New List(Of SalesInvoiceLineRecord)()
        Using command As New SqlCommand(returnSql, connection)
            command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
            command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
            command.Parameters.AddWithValue("@SourceInvoiceId", sourceInvoiceId)
            command.Parameters.AddWithValue("@InvoiceType", SalesInvoiceType)
            command.Parameters.AddWithValue("@ReturnInvoiceType", SalesReturnType)
            If excludeReturnInvoiceId > 0 Then
                command.Parameters.AddWithValue("@ExcludeReturnInvoiceId", excludeReturnInvoiceId)
            End If

            Using reader = command.ExecuteReader()
                While reader.Read()
                    Dim soldQty = Convert.ToDecimal(reader("SoldQty"))
                    Dim returnedQty = Convert.ToDecimal(reader("ReturnedQty"))
                    ' Clamped at 0, so a group returned beyond its sold quantity never yields a
                    ' negative amount.
                    Dim availableQty = Math.Max(soldQty - returnedQty, 0D)
                    If availableQty <= 0D Then
                        Continue While
                    End If

                    Dim lineCost = If(reader("LineCost") Is DBNull.Value, 0D, Convert.ToDecimal(reader("LineCost")))
                    ' The query already maps a 0 or NULL factor to 1. The display quantity is the
                    ' base quantity divided by the factor, rounded to 2 places.
                    Dim saleUnitFactor = If(reader("SaleUnitFactor") Is DBNull.Value, 1D, Convert.ToDecimal(reader("SaleUnitFactor")))
                    Dim displayQty = If(saleUnitFactor <= 0D, availableQty, Math.Round(availableQty / saleUnitFactor, 2))
                    ' Qty and ReturnableQty both start at the full available amount. PurchasePrice
                    ' is the group's total cost over the sold quantity: cost 250 over 10 sold
                    ' gives 25. BaseUnitOfMeasure and SaleUnitName both take the line's sale unit
                    ' name.
                    lines.Add(New SalesInvoiceLineRecord() With {
                        .ProductId = Convert.ToInt32(reader("ProductId")),
                        .ProductName = Convert.ToString(reader("ProductName")),
                        .Barcode = Convert.ToString(reader("Barcode")),
                        .BatchNo = Convert.ToString(reader("BatchNo")),
                        .ExpiryDate = If(reader("ExpiryDate") IsNot DBNull.Value AndAlso Convert.ToDateTime(reader("ExpiryDate")).Year > 1900, CType(Convert.ToDateTime(reader("ExpiryDate")), Date?), Nothing),
                        .Qty = availableQty,
                        .DisplayQty = displayQty,
                        .BaseUnitOfMeasure = Convert.ToString(reader("SaleUnitName")),
                        .BaseSalePrice = Convert.ToDecimal(reader("Rate")),
                        .SaleUnitName = Convert.ToString(reader("SaleUnitName")),
                        .SaleUnitFactor = saleUnitFactor,
                        .TrackInventory = Convert.ToBoolean(reader("TrackInventory")),
                        .IsServiceItem = Convert.ToBoolean(reader("IsServiceItem")),
                        .ReturnableQty = availableQty,
                        .Rate = Convert.ToDecimal(reader("Rate")),
                        .TaxPercent = If(reader("TaxPercent") IsNot DBNull.Value, Convert.ToDecimal(reader("TaxPercent")), 0D),
                        .DiscountPercent = Convert.ToDecimal(reader("DiscountPercent")),
                        .DiscountPerUnit = Convert.ToDecimal(reader("DiscountPerUnit")),
                        .MarketSalePrice = Convert.ToDecimal(reader("MarketSalePrice")),
                        .PurchasePrice = If(soldQty <= 0D, 0D, Math.Round(lineCost / soldQty, 2))
                    })
                End While
            End Using
        End Using
        Return lines
    End Function

    ''' <summary>
    ''' Returns the lines of one saved return in SrNo order, ungrouped, for reopening the return.
    ''' ReturnableQty is set to each line's own quantity rather than recomputed from the sale.
    ''' </summary>
    Private Function GetExistingReturnLines(connection As SqlConnection, currentUser As UserIdentity, returnInvoiceId As Integer) As List(Of SalesInvoiceLineRecord)
        Dim lines As New List(Of SalesInvoiceLineRecord)()
        Using command As New SqlCommand("SELECT d.ProductId, p.Name AS ProductName, p.Barcode, d.BatchNo, d.ExpiryDate, d.Qty, ISNULL(NULLIF(d.DisplayQty, 0), d.Qty) AS DisplayQty, ISNULL(NULLIF(d.SaleUnitName, ''), ISNULL(p.UnitOfMeasure, 'Unit')) AS SaleUnitName, ISNULL(NULLIF(d.SaleUnitFactor, 0), 1) AS SaleUnitFactor, ISNULL(d.TrackInventory, 1) AS TrackInventory, ISNULL(d.IsServiceItem, 0) AS IsServiceItem, d.Rate, d.TaxPer, d.DiscountPer, d.DiscountPerUnit, d.MarketSalePrice, d.Cost FROM Invoice11 d INNER JOIN Products p ON p.EnterpriseId = d.EnterpriseId AND p.Id = d.ProductId WHERE d.EnterpriseId = @EnterpriseId AND d.BranchId = @BranchId AND d.Id = @InvoiceId AND d.InvoiceType = @InvoiceType AND ISNULL(d.Deleted, 0) = 0 ORDER BY d.SrNo", connection)
            command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
            command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
            command.Parameters.AddWithValue("@InvoiceId", returnInvoiceId)
            command.Parameters.AddWithValue("@InvoiceType", SalesReturnType)
            Using reader = command.ExecuteReader()
                While reader.Read()
                    ' Unit cost is recovered from the stored line cost: 75 over 3 gives 25, and a
                    ' quantity of 0 or less gives 0 instead of dividing.
                    Dim qty = Convert.ToDecimal(reader("Qty"))
                    Dim lineCost = Convert.ToDecimal(reader("Cost"))
                    Dim purchasePrice = If(qty <= 0D, 0D, Math.Round(lineCost / qty, 2))
                    lines.Add(New SalesInvoiceLineRecord() With {
                        .ProductId = Convert.ToInt32(reader("ProductId")),
                        .ProductName = Convert.ToString(reader("ProductName")),
                        .Barcode = Convert.ToString(reader("Barcode")),
                        .BatchNo = Convert.ToString(reader("BatchNo")),
                        .ExpiryDate = If(reader("ExpiryDate") IsNot DBNull.Value AndAlso Convert.ToDateTime(reader("ExpiryDate")).Year > 1900, CType(Convert.ToDateTime(reader("ExpiryDate")), Date?), Nothing),
                        .Qty = qty,
                        .DisplayQty = Convert.ToDecimal(reader("DisplayQty")),
                        .BaseUnitOfMeasure = Convert.ToString(reader("SaleUnitName")),
                        .BaseSalePrice = Convert.ToDecimal(reader("Rate")),
                        .SaleUnitName = Convert.ToString(reader("SaleUnitName")),
                        .SaleUnitFactor = Convert.ToDecimal(reader("SaleUnitFactor")),
                        .TrackInventory = Convert.ToBoolean(reader("TrackInventory")),
                        .IsServiceItem = Convert.ToBoolean(reader("IsServiceItem")),
                        .ReturnableQty = qty,
                        .Rate = Convert.ToDecimal(reader("Rate")),
                        .TaxPercent = If(reader("TaxPer") IsNot DBNull.Value, Convert.ToDecimal(reader("TaxPer")), 0D),
                        .DiscountPercent = Convert.ToDecimal(reader("DiscountPer")),
                        .DiscountPerUnit = Convert.ToDecimal(reader("DiscountPerUnit")),
                        .MarketSalePrice = Convert.ToDecimal(reader("MarketSalePrice")),
                        .PurchasePrice = purchasePrice
                    })
                End While
            End Using
        End Using
        Return lines
    End Function

    ''' <summary>
    ''' Maps one product row by column name. Expiry dates in 1900 or earlier become Nothing, which
    ''' covers the 1900-01-01 written for lines without expiry. TaxPercent stays Nothing when the
    ''' product has no rate, so callers can tell a missing rate from 0. The price columns are
    ''' converted without null checks and must not be NULL.
    ''' </summary>
    Private Function MapSalesProduct(reader As SqlDataReader) As SalesProductRecord
        Return New SalesProductRecord() With {
            .ProductId = Convert.ToInt32(reader("Id")),
            .ProductName = Convert.ToString(reader("Name")),
            .Barcode = Convert.ToString(reader("Barcode")),
            .VariantCode = Convert.ToString(reader("VariantCode")),
            .BatchNo = Convert.ToString(reader("BatchNo")),
            .ExpiryDate = If(reader("ExpiryDate") IsNot DBNull.Value AndAlso Convert.ToDateTime(reader("ExpiryDate")).Year > 1900, CType(Convert.ToDateTime(reader("ExpiryDate")), Date?), Nothing),
            .QtyOnHand = If(reader("QtyOnHand") IsNot DBNull.Value, Convert.ToDecimal(reader("QtyOnHand")), 0D),
            .TaxPercent = If(reader("ProductTaxPercent") IsNot DBNull.Value, CType(Convert.ToDecimal(reader("ProductTaxPercent")), Decimal?), Nothing),
            .SalePrice = Convert.ToDecimal(reader("SalePrice")),
            .DiscountPercent = Convert.ToDecimal(reader("CurrentDiscountPER")),
            .DiscountAmount = Convert.ToDecimal(reader("CurrentDiscount")),
            .NetSalePrice = Convert.ToDecimal(reader("NetSalePrice")),
            .MarketSalePrice = Convert.ToDecimal(reader("MarketSalePrice")),
            .PurchasePrice = Convert.ToDecimal(reader("PurchasePrice")),
            .UnitOfMeasure = Convert.ToString(reader("UnitOfMeasure")),
            .IsServiceItem = Convert.ToBoolean(reader("IsServiceItem")),
            .TrackInventory = Convert.ToBoolean(reader("TrackInventory")),
            .AlternateSaleUnit = Convert.ToString(reader("AlternateSaleUnit")),
            .AlternateSaleQty = Convert.ToDecimal(reader("AlternateSaleQty")),
            .AlternateSalePrice = Convert.ToDecimal(reader("AlternateSalePrice"))
        }
    End Function
End Class
