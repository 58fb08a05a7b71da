Imports System.Data.SqlClient

''' <summary>
''' Reads and writes purchase invoices. Every query is scoped by enterprise, and by branch where the
''' table carries one; products are shared across branches of an enterprise. Saves write the header,
''' the lines and product purchase prices in one transaction.
''' </summary>
Public Class PurchaseInvoiceRepository
    ''' <summary>
    ''' Purchase invoices share Invoice01 and Invoice11 with other invoice types; every query and
    ''' write here filters on or stamps this value.
    ''' </summary>
    Private Const PurchaseInvoiceType As Integer = 2
    ''' <summary>
    ''' Stamped into Status only when a header is inserted, through FillHeaderParameters;
    ''' UpdateHeader never writes Status, so an edit keeps whatever status the row already has.
    ''' </summary>
    Private Const CompletedStatus As Integer = 2

    ''' <summary>
    ''' Returns the accounts with Category 2 that are neither deleted nor inactive, for this exact
    ''' enterprise and branch, sorted by name. Suppliers are therefore branch-scoped, while products
    ''' are matched across the whole enterprise. When nothing matches, an empty list comes back,
    ''' never Nothing.
    ''' </summary>
    Public Function GetSuppliers(enterpriseId As Integer, branchId As Integer) As List(Of CustomerRecord)
        Dim suppliers As New List(Of CustomerRecord)()

        Using connection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT Id, Name, MobileNo, PhoneNo, Address, LoginId, EntryTime, Inactive, EnterpriseId, BranchId " & _
                                            "FROM Accounts " & _
                                            "WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND Category=2 AND Deleted=0 AND Inactive=0 " & _
                                            "ORDER BY Name", connection)
                ' Both scoping values travel as parameters, so callers cannot widen the query by
                ' passing text.
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@BranchId", branchId)
                connection.Open()

                Using reader = command.ExecuteReader()
                    While reader.Read()
                        ' Convert.ToString turns a DBNull column into an empty string.
                        ' Convert.ToInt32, ToDateTime and ToBoolean throw on DBNull, so every
                        ' returned row needs Id, EnterpriseId, BranchId, LoginId, EntryTime and
                        ' Inactive to be non-null.
                        suppliers.Add(New CustomerRecord With {
                            .AccountId = Convert.ToInt32(reader("Id")),
                            .EnterpriseId = Convert.ToInt32(reader("EnterpriseId")),
                            .BranchId = Convert.ToInt32(reader("BranchId")),
                            .Name = Convert.ToString(reader("Name")),
                            .PhoneNo = Convert.ToString(reader("PhoneNo")),
                            .MobileNo = Convert.ToString(reader("MobileNo")),
                            .Address = Convert.ToString(reader("Address")),
                            .CreatedByLoginId = Convert.ToInt32(reader("LoginId")),
                            .EntryTime = Convert.ToDateTime(reader("EntryTime")),
                            .IsInactive = Convert.ToBoolean(reader("Inactive"))
                        })
                    End While
                End Using
            End Using
        End Using

        ' The list keeps the database's ORDER BY Name order, because rows are appended as they are
        ' read.
        Return suppliers
    End Function

    ''' <summary>
    ''' Matches live, non-service products across the enterprise and attaches a suggested batch and
    ''' expiry. These come from this branch's most recent qualifying purchase line for each product.
    ''' The result is capped at 20 rows sorted by name and is built row by row through MapProduct.
    ''' </summary>
    Public Function SearchProducts(enterpriseId As Integer, branchId As Integer, searchTerm As String) As List(Of SalesProductRecord)
        Dim products As New List(Of SalesProductRecord)()

        ' OUTER APPLY keeps products that have never been purchased in this branch; for them
        ' BatchNo comes back as '' and ExpiryDate as NULL. Inside the apply, a line with a real
        ' expiry ranks ahead of a NULL or placeholder expiry, the later expiry wins, and a tie
        ' goes to the higher SrNo. For example, purchase lines expiring in March and in June plus
        ' one placeholder line yield the June line's batch.
        Using connection = DatabaseFactory.CreateConnection()
            ' Service items are excluded. The term is matched against name, barcode, product code
            ' and variant code, and at most 20 rows come back.
            Using command As New SqlCommand("SELECT TOP 20 p.Id, p.Name, p.Barcode, ISNULL(p.VariantCode, p.ProductCode) AS VariantCode, " & _
                                            "p.SalePrice, p.CurrentDiscountPER, p.CurrentDiscount, p.NetSalePrice, p.MarketSalePrice, " & _
                                            "p.PurchasePrice, ISNULL(p.UnitOfMeasure, '') AS UnitOfMeasure, ISNULL(p.IsServiceItem, 0) AS IsServiceItem, " & _
                                            "ISNULL(p.TrackInventory, 1) AS TrackInventory, ISNULL(p.AlternateSaleUnit, '') AS AlternateSaleUnit, " & _
                                            "ISNULL(p.AlternateSaleQty, 0) AS AlternateSaleQty, ISNULL(p.AlternateSalePrice, 0) AS AlternateSalePrice, " & _
                                            "ISNULL(stock.BatchNo, '') AS BatchNo, stock.ExpiryDate " & _
                                            "FROM Products p " & _
                                            "OUTER APPLY (" & _
                                            "    SELECT TOP 1 line.BatchNo, line.ExpiryDate " & _
                                            "    FROM Invoice11 line " & _
                                            "    INNER JOIN Invoice01 head ON head.EnterpriseId = line.EnterpriseId AND head.BranchId = line.BranchId AND head.Id = line.Id " & _
                                            "    WHERE line.EnterpriseId = p.EnterpriseId AND line.BranchId = @BranchId AND line.ProductId = p.Id " & _
                                            "      AND line.InvoiceType = @InvoiceType AND ISNULL(line.Deleted, 0) = 0 AND ISNULL(head.Deleted, 0) = 0 " & _
                                            "    ORDER BY CASE WHEN line.ExpiryDate IS NULL OR line.ExpiryDate <= '1900-01-01' THEN 1 ELSE 0 END, " & _
                                            "             line.ExpiryDate DESC, line.SrNo DESC" & _
                                            ") stock " & _
                                            "WHERE p.EnterpriseId=@EnterpriseId AND p.Deleted=0 AND ISNULL(p.IsServiceItem, 0)=0 " & _
                                            "  AND (p.Name LIKE @Search OR p.Barcode LIKE @Search OR p.ProductCode LIKE @Search OR ISNULL(p.VariantCode, '') LIKE @Search) " & _
                                            "ORDER BY p.Name", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                ' BranchId is used only inside the OUTER APPLY. The product filter itself is
                ' enterprise-wide, so a product appears even if this branch has never bought it.
                command.Parameters.AddWithValue("@BranchId", branchId)
                ' Invoice01 and Invoice11 also hold other invoice types, so this restricts the
                ' batch and expiry lookup to purchase lines only.
                command.Parameters.AddWithValue("@InvoiceType", PurchaseInvoiceType)
                ' searchTerm must not be Nothing, or Trim throws. An empty term becomes "%%",
                ' which matches every product, so the first 20 by name are returned.
                command.Parameters.AddWithValue("@Search", "%" & searchTerm.Trim() & "%")
                ' Any % or _ inside the search term is not escaped and acts as a LIKE wildcard.
                connection.Open()

                Using reader = command.ExecuteReader()
                    While reader.Read()
                        ' MapProduct reads columns by their aliases, so the SELECT list here must
                        ' keep the same aliases as the other two product queries.
                        products.Add(MapProduct(reader))
                    End While
                End Using
            End Using
        End Using

        ' An empty list means no live, non-service product matched the term.
        Return products
    End Function

    ''' <summary>
    ''' Uses the same column list and batch lookup as SearchProducts, but takes one exact barcode
    ''' match. It returns Nothing when no live, non-service product in the enterprise has that
    ''' barcode, so a service item's barcode also yields Nothing.
    ''' </summary>
    Public Function GetProductByBarcode(enterpriseId As Integer, branchId As Integer, barcode As String) As SalesProductRecord
        Using connection = DatabaseFactory.CreateConnection()
            ' Exact barcode match. If several live products share the barcode, ORDER BY p.Id makes
            ' the lowest Id win.
            Using command As New SqlCommand("SELECT TOP 1 p.Id, p.Name, p.Barcode, ISNULL(p.VariantCode, p.ProductCode) AS VariantCode, " & _
                                            "p.SalePrice, p.CurrentDiscountPER, p.CurrentDiscount, p.NetSalePrice, p.MarketSalePrice, " & _
                                            "p.PurchasePrice, ISNULL(p.UnitOfMeasure, '') AS UnitOfMeasure, ISNULL(p.IsServiceItem, 0) AS IsServiceItem, " & _
                                            "ISNULL(p.TrackInventory, 1) AS TrackInventory, ISNULL(p.AlternateSaleUnit, '') AS AlternateSaleUnit, " & _
                                            "ISNULL(p.AlternateSaleQty, 0) AS AlternateSaleQty, ISNULL(p.AlternateSalePrice, 0) AS AlternateSalePrice, " & _
                                            "ISNULL(stock.BatchNo, '') AS BatchNo, stock.ExpiryDate " & _
                                            "FROM Products p " & _
                                            "OUTER APPLY (" & _
                                            "    SELECT TOP 1 line.BatchNo, line.ExpiryDate " & _
                                            "    FROM Invoice11 line " & _
                                            "    INNER JOIN Invoice01 head ON head.EnterpriseId = line.EnterpriseId AND head.BranchId = line.BranchId AND head.Id = line.Id " & _
                                            "    WHERE line.EnterpriseId = p.EnterpriseId AND line.BranchId = @BranchId AND line.ProductId = p.Id " & _
                                            "      AND line.InvoiceType = @InvoiceType AND ISNULL(line.Deleted, 0) = 0 AND ISNULL(head.Deleted, 0) = 0 " & _
                                            "    ORDER BY CASE WHEN line.ExpiryDate IS NULL OR line.ExpiryDate <= '1900-01-01' THEN 1 ELSE 0 END, " & _
                                            "             line.ExpiryDate DESC, line.SrNo DESC" & _
                                            ") stock " & _
                                            "WHERE p.EnterpriseId=@EnterpriseId AND p.Barcode=@Barcode AND p.Deleted=0 AND ISNULL(p.IsServiceItem, 0)=0 " & _
                                            "ORDER BY p.Id", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@BranchId", branchId)
                command.Parameters.AddWithValue("@InvoiceType", PurchaseInvoiceType)
                ' The match is by equality, so no wildcards apply and leading or trailing spaces
                ' in the barcode must match exactly.
                command.Parameters.AddWithValue("@Barcode", barcode)
                connection.Open()

                Using reader = command.ExecuteReader()
                    If reader.Read() Then
                        ' Returning from inside the nested Using blocks still disposes the reader,
                        ' the command and the connection, in that order.
                        Return MapProduct(reader)
                    End If
                End Using
            End Using
        End Using

        ' Reached when the reader has no row, meaning no matching product.
        Return Nothing
    End Function

    ''' <summary>
    ''' Looks up a product by Id within the enterprise. It returns Nothing when the Id is missing or
    ''' the product is deleted. BranchId only affects the batch and expiry taken from purchase
    ''' lines.
    ''' </summary>
    Public Function GetProduct(enterpriseId As Integer, branchId As Integer, productId As Integer) As SalesProductRecord
        Using connection = DatabaseFactory.CreateConnection()
            ' Unlike the search and barcode lookups, this one does not exclude service items.
            Using command As New SqlCommand("SELECT TOP 1 p.Id, p.Name, p.Barcode, ISNULL(p.VariantCode, p.ProductCode) AS VariantCode, " & _
                                            "p.SalePrice, p.CurrentDiscountPER, p.CurrentDiscount, p.NetSalePrice, p.MarketSalePrice, " & _
                                            "p.PurchasePrice, ISNULL(p.UnitOfMeasure, '') AS UnitOfMeasure, ISNULL(p.IsServiceItem, 0) AS IsServiceItem, " & _
                                            "ISNULL(p.TrackInventory, 1) AS TrackInventory, ISNULL(p.AlternateSaleUnit, '') AS AlternateSaleUnit, " & _
                                            "ISNULL(p.AlternateSaleQty, 0) AS AlternateSaleQty, ISNULL(p.AlternateSalePrice, 0) AS AlternateSalePrice, " & _
                                            "ISNULL(stock.BatchNo, '') AS BatchNo, stock.ExpiryDate " & _
                                            "FROM Products p " & _
                                            "OUTER APPLY (" & _
                                            "    SELECT TOP 1 line.BatchNo, line.ExpiryDate " & _
                                            "    FROM Invoice11 line " & _
                                            "    INNER JOIN Invoice01 head ON head.EnterpriseId = line.EnterpriseId AND head.BranchId = line.BranchId AND head.Id = line.Id " & _
                                            "    WHERE line.EnterpriseId = p.EnterpriseId AND line.BranchId = @BranchId AND line.ProductId = p.Id " & _
                                            "      AND line.InvoiceType = @InvoiceType AND ISNULL(line.Deleted, 0) = 0 AND ISNULL(head.Deleted, 0) = 0 " & _
                                            "    ORDER BY CASE WHEN line.ExpiryDate IS NULL OR line.ExpiryDate <= '1900-01-01' THEN 1 ELSE 0 END, " & _
                                            "             line.ExpiryDate DESC, line.SrNo DESC" & _
                                            ") stock " & _
                                            "WHERE p.EnterpriseId=@EnterpriseId AND p.Id=@ProductId AND p.Deleted=0", connection)
                ' Only one product can match, because Id and EnterpriseId are both fixed; TOP 1
                ' and the absence of an ORDER BY therefore change nothing.
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@BranchId", branchId)
                command.Parameters.AddWithValue("@InvoiceType", PurchaseInvoiceType)
                command.Parameters.AddWithValue("@ProductId", productId)
                connection.Open()

                Using reader = command.ExecuteReader()
                    If reader.Read() Then
                        ' Service items come back through this path with IsServiceItem set, so
                        ' callers that must reject them have to check that flag.
                        Return MapProduct(reader)
                    End If
                End Using
            End Using
        End Using

        Return Nothing
    End Function

    ''' <summary>
    ''' Lists this branch's undeleted purchase invoices for the user's enterprise. Date and text
    ''' filters are optional, and each is appended to the SQL only when supplied. SupplierName
    ''' prefers the name typed onto the invoice and falls back to the linked account's name, and
    ''' ResolveSupplierDisplayName supplies a label when both are blank.
    ''' </summary>
    Public Function GetInvoiceHistory(currentUser As UserIdentity, fromDate As DateTime?, toDate As DateTime?, searchText As String) As List(Of InvoiceHistoryRecord)
        Dim invoices As New List(Of InvoiceHistoryRecord)()
        ' At most 300 rows, newest by EntryTime, not by invoice date.
        Dim sql As String = _
            "SELECT TOP 300 " & _
            "    i.Id, i.SerialId, i.Date, ISNULL(NULLIF(i.CustomerName, ''), ISNULL(a.Name, '')) AS SupplierName, i.ManualInvoiceNo, i.Total, i.CashReceived, i.LoginId, l.LoginName, i.DeletedReason " & _
            "FROM Invoice01 i " & _
            "LEFT JOIN Logins l ON l.LoginId = i.LoginId " & _
            "LEFT JOIN Accounts a ON a.EnterpriseId=i.EnterpriseId AND a.BranchId=i.BranchId AND a.Id=i.AccountId " & _
            "WHERE i.EnterpriseId=@EnterpriseId AND i.BranchId=@BranchId AND i.InvoiceType=@InvoiceType AND i.Deleted=0"

        ' The command is created empty so that its parameters can be added while the SQL text is
        ' still being built; CommandText is set only once the text is complete.
        Using connection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand()
                command.Connection = connection
                ' Scope comes from the current user, not from arguments, so a caller cannot list
                ' another branch's invoices through this method.
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@InvoiceType", PurchaseInvoiceType)

                If fromDate.HasValue Then
                    ' Compares date parts only, so both bounds are inclusive whole days. For
                    ' example, toDate 5 March includes an invoice at 23:59 that day.
                    sql &= " AND CAST(i.Date AS date) >= @FromDate"
                    ' The time part is stripped to match the CAST on the column. For example, a
                    ' fromDate of 5 March at 18:00 still includes a 09:00 invoice from that day.
                    command.Parameters.AddWithValue("@FromDate", fromDate.Value.Date)
                End If

                If toDate.HasValue Then
                    ' Either bound may be supplied alone. With only toDate set, every invoice up
                    ' to and including that day is listed.
                    sql &= " AND CAST(i.Date AS date) <= @ToDate"
                    command.Parameters.AddWithValue("@ToDate", toDate.Value.Date)
                End If

                ' Nothing or whitespace-only text adds no filter, so the top 300 rows by EntryTime
                ' are returned.
                If Not String.IsNullOrWhiteSpace(searchText) Then
                    ' The serial is matched as text, so "12" also finds serial 112. A NULL
                    ' ManualInvoiceNo never matches.
                    sql &= " AND (ISNULL(i.CustomerName, '') LIKE @Search OR ISNULL(a.Name, '') LIKE @Search OR i.ManualInvoiceNo LIKE @Search OR CONVERT(nvarchar(30), i.SerialId) LIKE @Search)"
                    ' The same wildcard-wrapped value feeds all four LIKE tests, so one parameter
                    ' serves them all.
                    command.Parameters.AddWithValue("@Search", "%" & searchText.Trim() & "%")
                End If

                ' ORDER BY must come after every optional WHERE fragment, which is why it is
                ' appended last. The SQL is built only from fixed fragments, and all user values
                ' go through parameters.
                sql &= " ORDER BY i.EntryTime DESC"
                command.CommandText = sql
                connection.Open()

                Using reader = command.ExecuteReader()
                    While reader.Read()
                        ' Convert.ToString turns a NULL LoginName from the LEFT JOIN into an empty
                        ' string. A NULL DeletedReason or ManualInvoiceNo becomes an empty string
                        ' in the same way.
                        invoices.Add(New InvoiceHistoryRecord With {
                            .InvoiceId = Convert.ToInt32(reader("Id")),
                            .SerialId = Convert.ToInt32(reader("SerialId")),
                            .InvoiceDate = Convert.ToDateTime(reader("Date")),
                            .CustomerName = ResolveSupplierDisplayName(reader("SupplierName")),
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

        Return invoices
    End Function

    ''' <summary>
    ''' Receives the already-coalesced SupplierName column. A blank CustomerName has already fallen
    ''' back to the account name in SQL. If that is also missing or blank, this returns the fixed
    ''' label instead of an empty string.
    ''' </summary>
    Private Shared Function ResolveSupplierDisplayName(value As Object) As String
        Dim supplierName As String = Convert.ToString(value)
        ' Also replaces a name made only of whitespace.
        If String.IsNullOrWhiteSpace(supplierName) Then
            Return "Supplier not linked"
        End If

        Return supplierName
    End Function

    ''' <summary>
    ''' Loads the header fields of one live purchase invoice into the ByRef arguments, then returns
    ''' its undeleted lines in SrNo order. SaveInvoice with that invoiceId later replaces these
    ''' lines wholesale. ExpiryDate placeholders are turned back into Nothing here in the same way
    ''' as in MapProduct.
    ''' </summary>
    Public Function GetInvoiceForEdit(currentUser As UserIdentity, invoiceId As Integer, ByRef supplierId As Integer, ByRef manualInvoiceNo As String, ByRef remarks As String, ByRef invoiceDate As DateTime?) As List(Of SalesInvoiceLineRecord)
        Dim lines As New List(Of SalesInvoiceLineRecord)()

        Using connection = DatabaseFactory.CreateConnection()
            ' One open connection serves both the header query and the line query, one after the
            ' other.
            connection.Open()

            ' Deleted=0 means a soft-deleted invoice behaves exactly like a missing one: an empty
            ' list and untouched ByRef values.
            Using headerCommand As New SqlCommand("SELECT TOP 1 AccountId, [Date], ManualInvoiceNo, Remarks FROM Invoice01 WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND Id=@InvoiceId AND InvoiceType=@InvoiceType AND Deleted=0", connection)
                headerCommand.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                headerCommand.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                headerCommand.Parameters.AddWithValue("@InvoiceId", invoiceId)
                headerCommand.Parameters.AddWithValue("@InvoiceType", PurchaseInvoiceType)

                ' The reader is disposed before the line query runs, because the same connection
                ' cannot execute a second command while a reader is still open.
                Using headerReader = headerCommand.ExecuteReader()
                    ' When no matching live purchase invoice exists, an empty list is returned and
                    ' the ByRef arguments keep whatever values the caller passed in.
                    If Not headerReader.Read() Then
                        Return lines
                    End If

                    ' Convert.ToInt32 throws on a NULL AccountId. ManualInvoiceNo and Remarks,
                    ' which the save path stores as NULL when blank, come back as empty strings.
                    supplierId = Convert.ToInt32(headerReader("AccountId"))
                    invoiceDate = Convert.ToDateTime(headerReader("Date"))
                    manualInvoiceNo = Convert.ToString(headerReader("ManualInvoiceNo"))
                    remarks = Convert.ToString(headerReader("Remarks"))
                End Using
            End Using

            ' The INNER JOIN matches products by enterprise and Id only and does not check
            ' Products.Deleted. A line whose product row is absent is left out, while a line for a
            ' deleted product is still returned.
            Using lineCommand As New SqlCommand("SELECT p.Name, p.Barcode, i.ProductId, i.BatchNo, i.ExpiryDate, i.Qty, i.Rate, i.DiscountPer, i.DiscountPerUnit, p.MarketSalePrice, p.PurchasePrice " & _
                                                "FROM Invoice11 i " & _
                                                "INNER JOIN Products p ON p.EnterpriseId=i.EnterpriseId AND p.Id=i.ProductId " & _
                                                "WHERE i.EnterpriseId=@EnterpriseId AND i.BranchId=@BranchId AND i.Id=@InvoiceId AND i.InvoiceType=@InvoiceType AND i.Deleted=0 " & _
                                                "ORDER BY i.SrNo", connection)
                lineCommand.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                lineCommand.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                lineCommand.Parameters.AddWithValue("@InvoiceId", invoiceId)
                lineCommand.Parameters.AddWithValue("@InvoiceType", PurchaseInvoiceType)

                Using lineReader = lineCommand.ExecuteReader()
                    While lineReader.Read()
                        ' Reset on every row so that one line's expiry never carries over to the
                        ' next line.
                        Dim expiryDate As DateTime? = Nothing

                        If lineReader("ExpiryDate") IsNot DBNull.Value Then
                            Dim expiryValue As DateTime = Convert.ToDateTime(lineReader("ExpiryDate"))
                            ' A value on or before 1900-01-01 is the stored placeholder for "no
                            ' expiry" and is returned as Nothing.
                            If expiryValue > New DateTime(1900, 1, 1) Then
                                expiryDate = expiryValue
                            End If
                        End If

                        ' MarketSalePrice and PurchasePrice come from the current product row, not
                        ' from the line. PurchasePrice therefore reflects the last saved rate for
                        ' that product, which may belong to a later invoice.
                        lines.Add(New SalesInvoiceLineRecord With {
                            .ProductId = Convert.ToInt32(lineReader("ProductId")),
                            .ProductName = Convert.ToString(lineReader("Name")),
                            .Barcode = Convert.ToString(lineReader("Barcode")),
                            .BatchNo = Convert.ToString(lineReader("BatchNo")),
                            .ExpiryDate = expiryDate,
                            .Qty = Convert.ToDecimal(lineReader("Qty")),
                            .Rate = Convert.ToDecimal(lineReader("Rate")),
                            .DiscountPercent = Convert.ToDecimal(lineReader("DiscountPer")),
                            .DiscountPerUnit = Convert.ToDecimal(lineReader("DiscountPerUnit")),
                            .MarketSalePrice = Convert.ToDecimal(lineReader("MarketSalePrice")),
                            .PurchasePrice = Convert.ToDecimal(lineReader("PurchasePrice"))
                        })
                    End While
                End Using
            End Using
        End Using

        Return lines
    End Function

    ''' <summary>
    ''' Returns the Id of the saved invoice. For an edit, this is the Id that was passed in. For a
    ''' new invoice, it is the Id generated inside the save transaction.
    ''' </summary>
    Public Function SaveInvoice(currentUser As UserIdentity, supplierId As Integer, supplierName As String, mobileNo As String, invoiceDate As DateTime, manualInvoiceNo As String, remarks As String, payment As Decimal, lines As List(Of SalesInvoiceLineRecord), Optional invoiceId As Integer = 0) As Integer
        ' A positive invoiceId means edit: the invoice keeps its Id and its existing SerialId.
        ' Zero or less creates a new invoice.
        If invoiceId > 0 Then
            ' UpdateInvoice looks up the stored SerialId first, then runs the same shared save
            ' with isNew False.
            UpdateInvoice(currentUser, invoiceId, supplierId, supplierName, mobileNo, invoiceDate, manualInvoiceNo, remarks, payment, lines)
            Return invoiceId
        End If

        ' Invoice Id is max+1 across every invoice of the enterprise, whatever the branch or type,
        ' read inside the save transaction. The serial number is scoped to this branch's purchase
        ' invoices and read on its own connection before the save transaction begins.
        Dim serialId As Integer = GetNextSerialId(currentUser.EnterpriseId, currentUser.BranchId)
        ' invoiceId is still 0 here. SaveInvoiceInternal takes it ByRef and overwrites it with the
        ' generated Id.
        SaveInvoiceInternal(currentUser, invoiceId, serialId, supplierId, supplierName, mobileNo, invoiceDate, manualInvoiceNo, remarks, payment, lines, True)
        ' Returns the value written back through ByRef. For example, if the enterprise's highest
        ' Invoice01 Id is 41, this returns 42.
        Return invoiceId
    End Function

    ''' <summary>
    ''' Reads the stored SerialId on a separate connection, then delegates to SaveInvoiceInternal.
    ''' The header update, the line deletion and the reinsertion all happen there in one
    ''' transaction.
    ''' </summary>
    Private Sub UpdateInvoice(currentUser As UserIdentity, invoiceId As Integer, supplierId As Integer, supplierName As String, mobileNo As String, invoiceDate As DateTime, manualInvoiceNo As String, remarks As String, payment As Decimal, lines As List(Of SalesInvoiceLineRecord))
        Dim serialId As Integer

        Using connection = DatabaseFactory.CreateConnection()
            ' Unlike GetInvoiceForEdit, this lookup has no Deleted filter.
            Using command As New SqlCommand("SELECT TOP 1 SerialId FROM Invoice01 WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND Id=@InvoiceId AND InvoiceType=@InvoiceType", connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@InvoiceId", invoiceId)
                command.Parameters.AddWithValue("@InvoiceType", PurchaseInvoiceType)
                connection.Open()

                ' Reads the existing SerialId so an edit keeps the number it was first given.
                serialId = Convert.ToInt32(command.ExecuteScalar())
            End Using
        End Using

        ' isNew False routes to UpdateHeader and the line delete, and the SerialId read above is
        ' stamped onto every reinserted line.
        SaveInvoiceInternal(currentUser, invoiceId, serialId, supplierId, supplierName, mobileNo, invoiceDate, manualInvoiceNo, remarks, payment, lines, False)
    End Sub

    ''' <summary>
    ''' Does the writing shared by create and edit. It computes totals from the lines, then inside
    ''' one transaction writes or updates the header, replaces the lines and updates product
    ''' purchase prices. For a new invoice it assigns the Id and passes it back through the ByRef
    ''' argument.
    ''' </summary>
    Private Sub SaveInvoiceInternal(currentUser As UserIdentity, ByRef invoiceId As Integer, serialId As Integer, supplierId As Integer, supplierName As String, mobileNo As String, invoiceDate As DateTime, manualInvoiceNo As String, remarks As String, payment As Decimal, lines As List(Of SalesInvoiceLineRecord), isNew As Boolean)
        ' Captured once so the header and every line of this save carry the same timestamp.
        Dim nowValue As DateTime = DateTime.Now
        ' Totals are computed before the transaction. lines must not be Nothing; an empty list
        ' saves a header with zero totals and no lines.
        Dim grandTotal As Decimal = lines.Sum(Function(line) line.GrossAmount)
        ' grandTotal sums line GrossAmount, discountTotal sums TotalDiscount, and grossTotal sums
        ' Amount. These are then passed by position into header parameters whose names differ.
        Dim discountTotal As Decimal = lines.Sum(Function(line) line.TotalDiscount)
        ' This sum of Amount becomes the header's Total, NetAmount, TotalOurSaleValue and Cost,
        ' and is also the base for the balance.
        Dim grossTotal As Decimal = lines.Sum(Function(line) line.Amount)
        ' Balance is the sum of line Amount minus the payment, floored at zero. For example,
        ' amounts totalling 500 with a payment of 650 give a balance of 0, not -150.
        Dim balance As Decimal = Math.Max(grossTotal - payment, 0D)

        Using connection = DatabaseFactory.CreateConnection()
            connection.Open()

            ' Every command below is created with this transaction, so the Id lookup, header
            ' write, line writes and price updates either all commit or all roll back.
            Using transaction = connection.BeginTransaction()
                Try
                    If isNew Then
                        ' The Id is read under the transaction's locks just before the insert, so
                        ' the read and the insert are covered by the same transaction.
                        invoiceId = GetNextInvoiceId(connection, transaction, currentUser.EnterpriseId)
                        ' Arguments are positional. SaveInvoiceInternal's grandTotal, the sum of
                        ' GrossAmount, lands in InsertHeader's grossTotal parameter, and its
                        ' grossTotal, the sum of Amount, lands in grandTotal. As a result, @Gross
                        ' holds gross amounts and @Total holds net amounts.
                        InsertHeader(connection, transaction, currentUser, invoiceId, serialId, supplierId, supplierName, mobileNo, invoiceDate, manualInvoiceNo, remarks, payment, balance, grandTotal, discountTotal, grossTotal, nowValue)
                    Else
                        ' Uses the same positional mapping of totals as InsertHeader.
                        UpdateHeader(connection, transaction, currentUser, invoiceId, supplierId, supplierName, mobileNo, invoiceDate, manualInvoiceNo, remarks, payment, balance, grandTotal, discountTotal, grossTotal, nowValue)

                        ' Removes all current lines of the invoice so the submitted list fully
                        ' replaces them.
                        Using deleteLineCommand As New SqlCommand("DELETE FROM Invoice11 WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND Id=@InvoiceId AND InvoiceType=@InvoiceType", connection, transaction)
                            deleteLineCommand.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                            deleteLineCommand.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                            deleteLineCommand.Parameters.AddWithValue("@InvoiceId", invoiceId)
                            deleteLineCommand.Parameters.AddWithValue("@InvoiceType", PurchaseInvoiceType)
                            ' The delete is physical, not a Deleted flag, and it removes lines of
                            ' any Deleted state for this invoice.
                            deleteLineCommand.ExecuteNonQuery()
                        End Using
                    End If

                    ' On edit, the old lines were physically deleted above, so lines are
                    ' re-inserted with SrNo renumbered from 1 in list order. Because this runs
                    ' inside the transaction, any failure rolls back and restores the previous
                    ' lines and header.
                    For index As Integer = 0 To lines.Count - 1
                        ' SrNo is index + 1. For example, a three-line list is stored as SrNo 1, 2
                        ' and 3, whatever the previous numbering was.
                        InsertLine(connection, transaction, currentUser, invoiceId, serialId, invoiceDate, supplierId, index + 1, lines(index), nowValue)

                        ' Each line overwrites the product's PurchasePrice with its Rate for the
                        ' whole enterprise, not just this branch. If a product appears on two
                        ' lines, the later line's rate wins. For example, rates 40 then 45 leave
                        ' PurchasePrice at 45.
                        Using updateCostCommand As New SqlCommand("UPDATE Products SET PurchasePrice=@PurchasePrice WHERE EnterpriseId=@EnterpriseId AND Id=@ProductId", connection, transaction)
                            ' The rate is written as is. A line with Rate 0 sets the product's
                            ' PurchasePrice to 0.
                            updateCostCommand.Parameters.AddWithValue("@PurchasePrice", lines(index).Rate)
                            updateCostCommand.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                            updateCostCommand.Parameters.AddWithValue("@ProductId", lines(index).ProductId)
                            updateCostCommand.ExecuteNonQuery()
                        End Using
                    Next

                    ' Commit comes only after the header, every line and every price update have
                    ' succeeded.
                    transaction.Commit()
                Catch
                    ' Rollback undoes every write made so far, including price updates for lines
                    ' that had already been processed.
                    transaction.Rollback()
                    ' A bare Throw rethrows the original exception with its stack trace, so
                    ' callers see the real database error.
                    Throw
                End Try
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Inserts one Invoice01 row using the Id from GetNextInvoiceId. Most values come from
    ''' FillHeaderParameters, and the remaining columns are fixed literals in the SQL.
    ''' </summary>
    Private Sub InsertHeader(connection As SqlConnection, transaction As SqlTransaction, currentUser As UserIdentity, invoiceId As Integer, serialId As Integer, supplierId As Integer, supplierName As String, mobileNo As String, invoiceDate As DateTime, manualInvoiceNo As String, remarks As String, payment As Decimal, balance As Decimal, grossTotal As Decimal, discountTotal As Decimal, grandTotal As Decimal, nowValue As DateTime)
        ' StaffShiftId, TotalMarketSaleValue, TotalAnticipatedGP, Discount, CashReceived,
        ' ChangeReturned, PaymentAccountId, CustomerSaving and InvoiceId are written as literal 0.
        ' SpecialRemarks and DeletedReason are written as NULL, and Deleted and DeletedBy as 0.
        Using headerCommand As New SqlCommand("INSERT INTO Invoice01 (EnterpriseId, BranchId, Id, SerialId, Date, StaffShiftId, CashierId, InvoiceType, AccountId, CustomerName, MobileNo, ManualInvoiceNo, GrossAmountTotal, ProductWiseDiscountTotal, Total, TotalMarketSaleValue, TotalOurSaleValue, TotalAnticipatedGP, Discount, NetAmount, CashReceived, ChangeReturned, Payment, Balance, PaymentAccountId, CustomerSaving, Remarks, SpecialRemarks, InvoiceId, Status, LoginId, EntryTime, ModifiedBy, ModifiedTime, Deleted, DeletedBy, DeletedTime, DeletedReason, Restricted, Cost) VALUES (@EnterpriseId, @BranchId, @Id, @SerialId, @Date, 0, @CashierId, @InvoiceType, @AccountId, @CustomerName, @MobileNo, @ManualInvoiceNo, @Gross, @DiscountTotal, @Total, 0, @TotalOurSaleValue, 0, 0, @Total, 0, 0, @Payment, @Balance, 0, 0, @Remarks, NULL, 0, @Status, @LoginId, @EntryTime, @ModifiedBy, @ModifiedTime, 0, 0, @DeletedTime, NULL, 0, @Cost)", connection, transaction)
            ' Every parameter named in the INSERT must be supplied by FillHeaderParameters. Adding
            ' a column here means adding its parameter there.
            FillHeaderParameters(headerCommand, currentUser, invoiceId, serialId, supplierId, supplierName, mobileNo, invoiceDate, manualInvoiceNo, remarks, payment, balance, grossTotal, discountTotal, grandTotal, nowValue)
            headerCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Rewrites the header's editable fields and totals in place, stamping ModifiedBy and
    ''' ModifiedTime. The key is enterprise, branch, Id and the purchase type.
    ''' </summary>
    Private Sub UpdateHeader(connection As SqlConnection, transaction As SqlTransaction, currentUser As UserIdentity, invoiceId As Integer, supplierId As Integer, supplierName As String, mobileNo As String, invoiceDate As DateTime, manualInvoiceNo As String, remarks As String, payment As Decimal, balance As Decimal, grossTotal As Decimal, discountTotal As Decimal, grandTotal As Decimal, nowValue As DateTime)
        ' Leaves SerialId, Status, LoginId and EntryTime untouched, so the original creator and
        ' creation time survive an edit.
        Using command As New SqlCommand("UPDATE Invoice01 SET [Date]=@Date, AccountId=@AccountId, CustomerName=@CustomerName, MobileNo=@MobileNo, ManualInvoiceNo=@ManualInvoiceNo, GrossAmountTotal=@Gross, ProductWiseDiscountTotal=@DiscountTotal, Total=@Total, TotalOurSaleValue=@TotalOurSaleValue, NetAmount=@Total, Payment=@Payment, Balance=@Balance, Remarks=@Remarks, ModifiedBy=@ModifiedBy, ModifiedTime=@ModifiedTime, Cost=@Cost WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND Id=@Id AND InvoiceType=@InvoiceType", connection, transaction)
            command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
            command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
            command.Parameters.AddWithValue("@Id", invoiceId)
            command.Parameters.AddWithValue("@InvoiceType", PurchaseInvoiceType)
            ' The time is stripped, so the header Date always holds midnight of the invoice day.
            command.Parameters.AddWithValue("@Date", invoiceDate.Date)
            command.Parameters.AddWithValue("@AccountId", supplierId)
            ' Blank or whitespace-only text is stored as NULL rather than as an empty string, in
            ' both header writes.
            command.Parameters.AddWithValue("@CustomerName", If(String.IsNullOrWhiteSpace(supplierName), DBNull.Value, CObj(supplierName)))
            command.Parameters.AddWithValue("@MobileNo", If(String.IsNullOrWhiteSpace(mobileNo), DBNull.Value, CObj(mobileNo)))
            command.Parameters.AddWithValue("@ManualInvoiceNo", If(String.IsNullOrWhiteSpace(manualInvoiceNo), DBNull.Value, CObj(manualInvoiceNo)))
            ' Receives the sum of line GrossAmount, because of the positional call in
            ' SaveInvoiceInternal.
            command.Parameters.AddWithValue("@Gross", grossTotal)
            command.Parameters.AddWithValue("@DiscountTotal", discountTotal)
            ' Total, NetAmount, TotalOurSaleValue and Cost all receive the same value: the sum of
            ' line Amount, passed in as grandTotal.
            command.Parameters.AddWithValue("@Total", grandTotal)
            command.Parameters.AddWithValue("@TotalOurSaleValue", grandTotal)
            command.Parameters.AddWithValue("@Payment", payment)
            ' balance was computed before the transaction and is already floored at zero.
            command.Parameters.AddWithValue("@Balance", balance)
            command.Parameters.AddWithValue("@Remarks", If(String.IsNullOrWhiteSpace(remarks), DBNull.Value, CObj(remarks)))
            command.Parameters.AddWithValue("@ModifiedBy", currentUser.UserId)
            command.Parameters.AddWithValue("@ModifiedTime", nowValue)
            command.Parameters.AddWithValue("@Cost", grandTotal)
            command.ExecuteNonQuery()
        End Using
    End Sub

    Private Sub FillHeaderParameters(command As SqlCommand, currentUser As UserIdentity, invoiceId As Integer, serialId As Integer, supplierId As Integer, supplierName As String, mobileNo As String, invoiceDate As DateTime, manualInvoiceNo As String, remarks As String, payment As Decimal, balance As Decimal, grossTotal As Decimal, discountTotal As Decimal, grandTotal As Decimal, nowValue As DateTime)
        command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
        command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
        command.Parameters.AddWithValue("@Id", invoiceId)
        command.Parameters.AddWithValue("@SerialId", serialId)
        command.Parameters.AddWithValue("@Date", invoiceDate.Date)
        ' CashierId, LoginId and ModifiedBy all take the current user's UserId.
        command.Parameters.AddWithValue("@CashierId", currentUser.UserId)
        command.Parameters.AddWithValue("@InvoiceType", PurchaseInvoiceType)
        command.Parameters.AddWithValue("@AccountId", supplierId)
        ' Blank or whitespace-only text is stored as NULL; keep this in step with UpdateHeader.
        command.Parameters.AddWithValue("@CustomerName", If(String.IsNullOrWhiteSpace(supplierName), DBNull.Value, CObj(supplierName)))
        command.Parameters.AddWithValue("@MobileNo", If(String.IsNullOrWhiteSpace(mobileNo), DBNull.Value, CObj(mobileNo)))
        command.Parameters.AddWithValue("@ManualInvoiceNo", If(String.IsNullOrWhiteSpace(manualInvoiceNo), DBNull.Value, CObj(manualInvoiceNo)))
        command.Parameters.AddWithValue("@Gross", grossTotal)
        command.Parameters.AddWithValue("@DiscountTotal", discountTotal)
        command.Parameters.AddWithValue("@Total", grandTotal)
        command.Parameters.AddWithValue("@TotalOurSaleValue", grandTotal)
        command.Parameters.AddWithValue("@Payment", payment)
        command.Parameters.AddWithValue("@Balance", balance)
        command.Parameters.AddWithValue("@Remarks", If(String.IsNullOrWhiteSpace(remarks), DBNull.Value, CObj(remarks)))
        ' New headers are always written with CompletedStatus, and creator and modifier are the
        ' same user at insert.
        command.Parameters.AddWithValue("@Status", CompletedStatus)
        command.Parameters.AddWithValue("@LoginId", currentUser.UserId)
        command.Parameters.AddWithValue("@EntryTime", nowValue)
        command.Parameters.AddWithValue("@ModifiedBy", currentUser.UserId)
        command.Parameters.AddWithValue("@ModifiedTime", nowValue)
        ' DeletedTime receives the save timestamp even though Deleted is written as 0.
        command.Parameters.AddWithValue("@DeletedTime", nowValue)
        ' Header Cost equals the Amount sum, which matches the sum of the lines' Cost values
        ' written by InsertLine.
        command.Parameters.AddWithValue("@Cost", grandTotal)
    End Sub

    ''' <summary>
    ''' Inserts one Invoice11 row carrying the header's Id, SerialId and supplier. PriceEditingMode
    ''' is written as 0 and PricePER as 1, and BonusQty and InvoiceId as 0. The monetary values come
    ''' straight from the line record's own properties.
    ''' </summary>
    Private Sub InsertLine(connection As SqlConnection, transaction As SqlTransaction, currentUser As UserIdentity, invoiceId As Integer, serialId As Integer, invoiceDate As DateTime, supplierId As Integer, srNo As Integer, line As SalesInvoiceLineRecord, nowValue As DateTime)
        ' Cost is stored as the line Amount; tax and the sale-value columns are written as zero.
        Using command As New SqlCommand("INSERT INTO Invoice11 (EnterpriseId, BranchId, Id, SerialId, Date, StaffShiftId, CashierId, InvoiceType, PriceEditingMode, PricePER, AccountId, SrNo, ProductId, BatchNo, ExpiryDate, Qty, Rate, GrossAmount, DiscountPer, DiscountPerUnit, TotalDiscount, TaxPer, Tax, Amount, MarketSalePrice, MarketSaleValue, OurSalePrice, OurSaleValue, AnticipatedGP, AnticipatedGPPer, EntryTime, ModifiedTime, Deleted, InvoiceId, Cost, BonusQty) VALUES (@EnterpriseId, @BranchId, @Id, @SerialId, @Date, 0, @CashierId, @InvoiceType, 0, 1, @AccountId, @SrNo, @ProductId, @BatchNo, @ExpiryDate, @Qty, @Rate, @GrossAmount, @DiscountPer, @DiscountPerUnit, @TotalDiscount, 0, 0, @Amount, 0, 0, 0, 0, 0, 0, @EntryTime, @ModifiedTime, 0, 0, @Cost, 0)", connection, transaction)
            command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
            command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
            command.Parameters.AddWithValue("@Id", invoiceId)
            command.Parameters.AddWithValue("@SerialId", serialId)
            ' Unlike the header, which stores invoiceDate.Date, the line stores invoiceDate as
            ' passed, including any time part.
            command.Parameters.AddWithValue("@Date", invoiceDate)
            command.Parameters.AddWithValue("@CashierId", currentUser.UserId)
            command.Parameters.AddWithValue("@InvoiceType", PurchaseInvoiceType)
            command.Parameters.AddWithValue("@AccountId", supplierId)
            ' Line order on reload comes from this number, because GetInvoiceForEdit sorts by
            ' SrNo.
            command.Parameters.AddWithValue("@SrNo", srNo)
            command.Parameters.AddWithValue("@ProductId", line.ProductId)
            ' The batch is trimmed before storing; a blank batch becomes NULL.
            command.Parameters.AddWithValue("@BatchNo", If(String.IsNullOrWhiteSpace(line.BatchNo), DBNull.Value, CObj(line.BatchNo.Trim())))
            ' A missing expiry is stored as 1900-01-01 rather than NULL. MapProduct and
            ' GetInvoiceForEdit treat any value on or before that date as "no expiry", and the
            ' search ordering sorts it last, so all three must keep using the same date.
            command.Parameters.AddWithValue("@ExpiryDate", If(line.ExpiryDate.HasValue, CObj(line.ExpiryDate.Value.Date), CObj(New DateTime(1900, 1, 1))))
            command.Parameters.AddWithValue("@Qty", line.Qty)
            command.Parameters.AddWithValue("@Rate", line.Rate)
            ' GrossAmount, TotalDiscount and Amount are taken as already computed on the line
            ' record; no arithmetic is done here.
            command.Parameters.AddWithValue("@GrossAmount", line.GrossAmount)
            command.Parameters.AddWithValue("@DiscountPer", line.DiscountPercent)
            command.Parameters.AddWithValue("@DiscountPerUnit", line.DiscountPerUnit)
            command.Parameters.AddWithValue("@TotalDiscount", line.TotalDiscount)
            command.Parameters.AddWithValue("@Amount", line.Amount)
            command.Parameters.AddWithValue("@EntryTime", nowValue)
            command.Parameters.AddWithValue("@ModifiedTime", nowValue)
            ' The line's Cost equals its Amount, so the header Cost equals the sum of the line
            ' Costs.
            command.Parameters.AddWithValue("@Cost", line.Amount)
            command.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' The ISNULL makes the first invoice of an enterprise get Id 1.
    ''' </summary>
    Private Function GetNextInvoiceId(connection As SqlConnection, transaction As SqlTransaction, enterpriseId As Integer) As Integer
        ' UPDLOCK with HOLDLOCK keeps the range lock on this enterprise's Invoice01 rows until the
        ' transaction ends. A second save for the same enterprise therefore waits at this read
        ' instead of computing the same MAX.
        Using command As New SqlCommand("SELECT ISNULL(MAX(Id),0)+1 FROM Invoice01 WITH (UPDLOCK, HOLDLOCK) WHERE EnterpriseId=@EnterpriseId", connection, transaction)
            command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
            ' The Id is unique across the enterprise's invoices, not per branch or per type,
            ' because the MAX has no branch or type filter.
            Return Convert.ToInt32(command.ExecuteScalar())
        End Using
    End Function

    ''' <summary>
    ''' Runs on its own connection, outside the save transaction. The serial is fixed before
    ''' SaveInvoiceInternal starts.
    ''' </summary>
    Private Function GetNextSerialId(enterpriseId As Integer, branchId As Integer) As Integer
        Using connection = DatabaseFactory.CreateConnection()
            ' The helper receives the distinct existing serials of this branch's purchase invoices
            ' in ascending order, with 1 as the starting value.
            Return SequenceNumberHelper.GetNextMissingInteger( _
                connection, _
                "SELECT DISTINCT SerialId FROM Invoice01 WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND InvoiceType=@InvoiceType ORDER BY SerialId", _
                Sub(command)
                    ' The lambda receives the helper's command and binds these three values to the
                    ' parameters named in the query text above.
                    command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                    command.Parameters.AddWithValue("@BranchId", branchId)
                    command.Parameters.AddWithValue("@InvoiceType", PurchaseInvoiceType)
                End Sub, _
                1)
        End Using
    End Function

    ''' <summary>
    ''' Expects the column aliases produced by the three product queries; ISNULL defaults there keep
    ''' the conversions here from meeting DBNull, except ExpiryDate, which is checked below.
    ''' </summary>
    Private Function MapProduct(reader As SqlDataReader) As SalesProductRecord
        ' Nothing stays the result for NULL and placeholder expiries alike.
        Dim expiryDateValue As DateTime?
        expiryDateValue = Nothing
        ' ExpiryDate is NULL when the OUTER APPLY found no purchase line, and it can also be NULL
        ' on a stored line.
        If reader("ExpiryDate") IsNot DBNull.Value Then
            Dim expiryDate As DateTime = Convert.ToDateTime(reader("ExpiryDate"))
            ' Strictly greater than 1900-01-01, so the placeholder written by InsertLine maps back
            ' to Nothing.
            If expiryDate > New DateTime(1900, 1, 1) Then
                expiryDateValue = expiryDate
            End If
        End If

        ' IsServiceItem and TrackInventory arrive as 0 or 1 after ISNULL, and Convert.ToBoolean
        ' maps 0 to False and any other number to True. A product that has no TrackInventory value
        ' is reported as tracked.
        Return New SalesProductRecord With {
            .ProductId = Convert.ToInt32(reader("Id")),
            .ProductName = Convert.ToString(reader("Name")),
            .Barcode = Convert.ToString(reader("Barcode")),
            .VariantCode = Convert.ToString(reader("VariantCode")),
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
            .AlternateSalePrice = Convert.ToDecimal(reader("AlternateSalePrice")),
            .BatchNo = Convert.ToString(reader("BatchNo")),
            .ExpiryDate = expiryDateValue
        }
    End Function
End Class
