Imports System.Data.SqlClient
Imports System.Globalization

''' <summary>
''' One list of purchases (2), purchase returns (3), sales (4), sales returns (5) and outgoing
''' inventory transfers (98) of the current branch, newest first, capped at 300 rows.
''' </summary>
Public Class TransactionRepository
    ''' <summary>
    ''' The SQL writes 98 as a literal in the transfer branch, so this constant and that literal
    ''' must stay equal for SetLinks to recognise transfer rows.
    ''' </summary>
    Private Const InventoryTransferType As Integer = 98

    Public Function GetTransactions(currentUser As UserIdentity, fromDate As Date?, toDate As Date?, invoiceType As Integer?, searchText As String, canUndo As Boolean) As List(Of TransactionListRecord)
        ' The union gives invoices and transfers one column shape, and the names come from the
        ' first SELECT, so a transfer's TransferDate is read as DocDate. A transfer shows its
        ' destination branch as the party and its total as both gross and total, with discount,
        ' payment and balance zero. Only transfers leaving the current branch appear, a NULL
        ' Deleted counts as not deleted, and the trailing WHERE 1 = 1 lets each optional filter
        ' start with AND.
        Dim sql As String =
            "SELECT TOP 300 t.* FROM (" &
            "SELECT i.Id, i.SerialId, i.InvoiceType, i.[Date] AS DocDate, ISNULL(i.CustomerName, ISNULL(a.Name, '')) AS PartyName, ISNULL(i.ManualInvoiceNo, '') AS ManualInvoiceNo, " &
            "ISNULL(i.GrossAmountTotal, 0) AS GrossAmount, ISNULL(i.ProductWiseDiscountTotal, 0) + ISNULL(i.Discount, 0) AS DiscountAmount, ISNULL(i.Total, 0) AS TotalAmount, " &
            "ISNULL(i.Payment, 0) AS PaymentAmount, ISNULL(i.Balance, 0) AS BalanceAmount, i.LoginId, ISNULL(l.LoginName, '') AS LoginName, i.EntryTime " &
            "FROM Invoice01 i LEFT JOIN Accounts a ON a.EnterpriseId = i.EnterpriseId AND a.BranchId = i.BranchId AND a.Id = i.AccountId " &
            "LEFT JOIN Logins l ON l.EnterpriseId = i.EnterpriseId AND l.LoginId = i.LoginId " &
            "WHERE i.EnterpriseId = @EnterpriseId AND i.BranchId = @BranchId AND i.InvoiceType IN (2, 3, 4, 5) AND ISNULL(i.Deleted, 0) = 0 " &
            "UNION ALL " &
            "SELECT h.Id, h.SerialId, 98, h.TransferDate, ISNULL(tb.BranchName, ''), '', ISNULL(h.TotalAmount, 0), 0, ISNULL(h.TotalAmount, 0), 0, 0, h.LoginId, ISNULL(l.LoginName, ''), h.EntryTime " &
            "FROM InventoryTransferHeaders h LEFT JOIN AppBranches tb ON tb.EnterpriseId = h.EnterpriseId AND tb.BranchId = h.ToBranchId " &
            "LEFT JOIN Logins l ON l.EnterpriseId = h.EnterpriseId AND l.LoginId = h.LoginId " &
            "WHERE h.EnterpriseId = @EnterpriseId AND h.FromBranchId = @BranchId AND ISNULL(h.Deleted, 0) = 0" &
            ") t WHERE 1 = 1"

        Dim results As New List(Of TransactionListRecord)()
        Using connection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand()
                command.Connection = connection
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                ' Filters apply to the combined rows, so invoiceType 98 returns only transfers and
                ' 4 only sales; any value other than 2 to 5 or 98 returns nothing.
                If invoiceType.HasValue Then
                    sql &= " AND t.InvoiceType = @InvoiceType"
                    command.Parameters.AddWithValue("@InvoiceType", invoiceType.Value)
                End If
                If fromDate.HasValue Then
                    ' CAST to date drops the time on the column and the parameter is passed with
                    ' its time cleared, so a document from late on the toDate day still matches.
                    sql &= " AND CAST(t.DocDate AS date) >= @FromDate"
                    command.Parameters.AddWithValue("@FromDate", fromDate.Value.Date)
                End If
                If toDate.HasValue Then
                    sql &= " AND CAST(t.DocDate AS date) <= @ToDate"
                    command.Parameters.AddWithValue("@ToDate", toDate.Value.Date)
                End If
                If Not String.IsNullOrWhiteSpace(searchText) Then
                    ' SerialId is converted to text so a search for 12 also matches serials 120
                    ' and 312; a % or _ typed by the user is not escaped and acts as a LIKE
                    ' wildcard.
                    sql &= " AND (t.PartyName LIKE @Search OR t.ManualInvoiceNo LIKE @Search OR CONVERT(nvarchar(30), t.SerialId) LIKE @Search)"
                    command.Parameters.AddWithValue("@Search", "%" & searchText.Trim() & "%")
                End If
                ' ORDER BY belongs to the outer query, so TOP 300 keeps the 300 newest rows after
                ' all filters, with EntryTime breaking ties between documents of the same date.
                command.CommandText = sql & " ORDER BY t.DocDate DESC, t.EntryTime DESC"

                connection.Open()
                Using reader = command.ExecuteReader()
                    While reader.Read()
                        ' EntryTime is used only for ordering and is not copied into the record.
                        Dim record As New TransactionListRecord() With {
                            .InvoiceId = Convert.ToInt32(reader("Id")),
                            .SerialId = Convert.ToInt32(reader("SerialId")),
                            .InvoiceType = Convert.ToInt32(reader("InvoiceType")),
                            .InvoiceDate = Convert.ToDateTime(reader("DocDate")),
                            .PartyName = Convert.ToString(reader("PartyName")),
                            .ManualInvoiceNo = Convert.ToString(reader("ManualInvoiceNo")),
                            .GrossAmount = Convert.ToDecimal(reader("GrossAmount")),
                            .DiscountAmount = Convert.ToDecimal(reader("DiscountAmount")),
                            .TotalAmount = Convert.ToDecimal(reader("TotalAmount")),
                            .PaymentAmount = Convert.ToDecimal(reader("PaymentAmount")),
                            .BalanceAmount = Convert.ToDecimal(reader("BalanceAmount")),
                            .LoginId = Convert.ToInt32(reader("LoginId")),
                            .LoginName = Convert.ToString(reader("LoginName"))
                        }
                        SetLinks(record)
                        results.Add(record)
                    End While
                End Using
            End Using
        End Using
        Return results
    End Function

    Private Shared Sub SetLinks(record As TransactionListRecord)
        Dim id As String = record.InvoiceId.ToString(CultureInfo.InvariantCulture)
        ' Only the five types the query can return are handled. The sales invoice case opens the
        ' sales history list rather than the invoice itself, while every case prints by Id.
        Select Case record.InvoiceType
            Case 2
                record.InvoiceTypeName = "Purchase Invoice"
                record.OpenUrl = "~/PurchaseInvoiceEntry.aspx?Id=" & id
                record.PrintUrl = "~/printPurchaseInvoice.aspx?Id=" & id
            Case 3
                record.InvoiceTypeName = "Purchase Return"
                record.OpenUrl = "~/PurchaseReturnEntry.aspx?Id=" & id
                record.PrintUrl = "~/printPurchaseReturn.aspx?Id=" & id
            Case 4
                record.InvoiceTypeName = "Sales Invoice"
                record.OpenUrl = "~/SalesHistory.aspx"
                record.PrintUrl = "~/printSalesInvoice.aspx?Id=" & id
            Case 5
                record.InvoiceTypeName = "Sales Return"
                record.OpenUrl = "~/SalesReturnEntry.aspx?Id=" & id
                record.PrintUrl = "~/printSalesReturn.aspx?Id=" & id
            Case InventoryTransferType
                record.InvoiceTypeName = "Inventory Transfer"
                record.OpenUrl = "~/InventoryTransferEntry.aspx?Id=" & id
                record.PrintUrl = "~/printInventoryTransfer.aspx?Id=" & id
        End Select
    End Sub
End Class
