' Runs a global keyword search across accounts, products, invoices and vouchers in SQL Server and
' turns each hit into a result record with a category label, title, subtitle and page link. Each
' public method supplies a fixed query, a label and a target page. Accounts, invoices and vouchers
' then go through one of three private helpers that differ only in how they build the title and
' subtitle from a row, while products have their own copy of the loop. Every query is scoped to
' the caller's enterprise (all but the product query also to their branch), matches with %keyword%
' and is capped by TOP at maxRows. Each call opens and disposes its own connection, so no state is
' shared between calls.
Imports System.Collections.Generic
Imports System.Data.SqlClient

Public Class GlobalSearchRepository

    ''' <summary>
    ''' Customers are Accounts rows with Category=1; matches on name or mobile number come back in
    ''' name order, up to maxRows.
    ''' </summary>
    Public Function SearchCustomers(currentUser As UserIdentity, keyword As String, maxRows As Integer) As List(Of GlobalSearchResultRecord)
        Return SearchAccounts(currentUser, keyword, maxRows, "SELECT TOP (@TopRows) Name, MobileNo FROM Accounts WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND Category=1 AND Deleted=0 AND (Name LIKE @Search OR ISNULL(MobileNo,'') LIKE @Search) ORDER BY Name", "Customer", "~/Customers/Index.aspx")
    End Function

    ''' <summary>
    ''' Same query as customers but with Category=2, labelled Supplier.
    ''' </summary>
    Public Function SearchSuppliers(currentUser As UserIdentity, keyword As String, maxRows As Integer) As List(Of GlobalSearchResultRecord)
        Return SearchAccounts(currentUser, keyword, maxRows, "SELECT TOP (@TopRows) Name, MobileNo FROM Accounts WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND Category=2 AND Deleted=0 AND (Name LIKE @Search OR ISNULL(MobileNo,'') LIKE @Search) ORDER BY Name", "Supplier", "~/Suppliers/Index.aspx")
    End Function

    ''' <summary>
    ''' Category=3 accounts, labelled Employee.
    ''' </summary>
    Public Function SearchEmployees(currentUser As UserIdentity, keyword As String, maxRows As Integer) As List(Of GlobalSearchResultRecord)
        Return SearchAccounts(currentUser, keyword, maxRows, "SELECT TOP (@TopRows) Name, MobileNo FROM Accounts WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND Category=3 AND Deleted=0 AND (Name LIKE @Search OR ISNULL(MobileNo,'') LIKE @Search) ORDER BY Name", "Employee", "~/Employees/Index.aspx")
    End Function

    Public Function SearchProducts(currentUser As UserIdentity, keyword As String, maxRows As Integer) As List(Of GlobalSearchResultRecord)
        Dim list As New List(Of GlobalSearchResultRecord)()

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT TOP (@TopRows) Name, Barcode FROM Products WHERE EnterpriseId=@EnterpriseId AND Deleted=0 AND (Name LIKE @Search OR ISNULL(Barcode,'') LIKE @Search) ORDER BY Name", connection)
                ' TOP (@TopRows) takes its value from maxRows, so 0 gives an empty list; binding
                ' parameters keeps the keyword out of the SQL text.
                command.Parameters.AddWithValue("@TopRows", maxRows)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                ' The keyword is wrapped as %keyword% for a contains match: with "ab", both the
                ' name "Kabir" and the barcode "10ab5" match. Any % or _ the user types keeps its
                ' LIKE meaning.
                command.Parameters.AddWithValue("@Search", "%" & keyword & "%")

                connection.Open()

                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        ' Convert.ToString turns a NULL barcode into an empty string, so the
                        ' subtitle then reads "Barcode: " with nothing after it.
                        list.Add(New GlobalSearchResultRecord() With {
                            .Category = "Product",
                            .Title = Convert.ToString(reader("Name")),
                            .Subtitle = "Barcode: " & Convert.ToString(reader("Barcode")),
                            .NavigateUrl = "~/ProductsIndex.aspx"
                        })
                    End While
                End Using
            End Using
        End Using

        ' An empty list, not Nothing, comes back when no row matches.
        Return list
    End Function

    ''' <summary>
    ''' Invoice01 rows with InvoiceType=4 are labelled Sales Invoice. The serial is cast to text, so
    ''' a keyword such as "12" matches serials 12, 112 or 1203 as well as customer names, with the
    ''' newest date first and the higher serial first within a date.
    ''' </summary>
    Public Function SearchSalesInvoices(currentUser As UserIdentity, keyword As String, maxRows As Integer) As List(Of GlobalSearchResultRecord)
        Return SearchInvoices(currentUser, keyword, maxRows, "SELECT TOP (@TopRows) SerialId, CustomerName, Date FROM Invoice01 WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND InvoiceType=4 AND Deleted=0 AND (CAST(SerialId AS nvarchar(20)) LIKE @Search OR ISNULL(CustomerName,'') LIKE @Search) ORDER BY Date DESC, SerialId DESC", "Sales Invoice", "~/SalesHistory.aspx")
    End Function

    ''' <summary>
    ''' InvoiceType=2 rows, labelled Purchase Invoice; the name is still read from the CustomerName
    ''' column because SearchInvoices reads that column for every row.
    ''' </summary>
    Public Function SearchPurchases(currentUser As UserIdentity, keyword As String, maxRows As Integer) As List(Of GlobalSearchResultRecord)
        Return SearchInvoices(currentUser, keyword, maxRows, "SELECT TOP (@TopRows) SerialId, CustomerName, Date FROM Invoice01 WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND InvoiceType=2 AND Deleted=0 AND (CAST(SerialId AS nvarchar(20)) LIKE @Search OR ISNULL(CustomerName,'') LIKE @Search) ORDER BY Date DESC, SerialId DESC", "Purchase Invoice", "~/PurchaseInvoiceReport.aspx")
    End Function

    ''' <summary>
    ''' InvoiceType=5 rows, labelled Sales Return.
    ''' </summary>
    Public Function SearchSalesReturns(currentUser As UserIdentity, keyword As String, maxRows As Integer) As List(Of GlobalSearchResultRecord)
        Return SearchInvoices(currentUser, keyword, maxRows, "SELECT TOP (@TopRows) SerialId, CustomerName, Date FROM Invoice01 WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND InvoiceType=5 AND Deleted=0 AND (CAST(SerialId AS nvarchar(20)) LIKE @Search OR ISNULL(CustomerName,'') LIKE @Search) ORDER BY Date DESC, SerialId DESC", "Sales Return", "~/SalesReturns.aspx")
    End Function

    ''' <summary>
    ''' Vouchers with VoucherType=1, labelled Payment Voucher. ISNULL(Deleted,0) lets rows with a
    ''' NULL Deleted flag count as not deleted, and the keyword is matched against the serial or the
    ''' remarks.
    ''' </summary>
    Public Function SearchPaymentVouchers(currentUser As UserIdentity, keyword As String, maxRows As Integer) As List(Of GlobalSearchResultRecord)
        Return SearchVouchers(currentUser, keyword, maxRows, "SELECT TOP (@TopRows) SerialId, Remarks, Date FROM Vouchers WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND VoucherType=1 AND ISNULL(Deleted,0)=0 AND (CAST(SerialId AS nvarchar(20)) LIKE @Search OR ISNULL(Remarks,'') LIKE @Search) ORDER BY Date DESC, SerialId DESC", "Payment Voucher", "~/PaymentVouchers.aspx")
    End Function

    ''' <summary>
    ''' VoucherType=2 vouchers, labelled Customer Receipt, with the same matching and ordering as
    ''' payment vouchers.
    ''' </summary>
    Public Function SearchCustomerReceipts(currentUser As UserIdentity, keyword As String, maxRows As Integer) As List(Of GlobalSearchResultRecord)
        Return SearchVouchers(currentUser, keyword, maxRows, "SELECT TOP (@TopRows) SerialId, Remarks, Date FROM Vouchers WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND VoucherType=2 AND ISNULL(Deleted,0)=0 AND (CAST(SerialId AS nvarchar(20)) LIKE @Search OR ISNULL(Remarks,'') LIKE @Search) ORDER BY Date DESC, SerialId DESC", "Customer Receipt", "~/CustomerPaymentReceipts.aspx")
    End Function

    Private Function SearchAccounts(currentUser As UserIdentity, keyword As String, maxRows As Integer, sql As String, categoryName As String, navigateUrl As String) As List(Of GlobalSearchResultRecord)
        Dim list As New List(Of GlobalSearchResultRecord)()

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@TopRows", maxRows)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                ' Enterprise and branch both come from the current user, so the three account
                ' queries only return rows from the caller's branch.
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@Search", "%" & keyword & "%")

                connection.Open()

                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        ' The mobile number alone becomes the subtitle; a NULL number gives an
                        ' empty subtitle.
                        list.Add(New GlobalSearchResultRecord() With {
                            .Category = categoryName,
                            .Title = Convert.ToString(reader("Name")),
                            .Subtitle = Convert.ToString(reader("MobileNo")),
                            .NavigateUrl = navigateUrl
                        })
                    End While
                End Using
            End Using
        End Using

        Return list
    End Function

    ''' <summary>
    ''' Expects SerialId, CustomerName and Date columns; the title becomes "Serial #" plus the
    ''' serial, for example "Serial #1045".
    ''' </summary>
    Private Function SearchInvoices(currentUser As UserIdentity, keyword As String, maxRows As Integer, sql As String, categoryName As String, navigateUrl As String) As List(Of GlobalSearchResultRecord)
        Dim list As New List(Of GlobalSearchResultRecord)()

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@TopRows", maxRows)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@Search", "%" & keyword & "%")

                connection.Open()

                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        ' Convert.ToDateTime throws on a NULL Date, so the query must return a
                        ' date for every row. The subtitle is the date as day, abbreviated month
                        ' and four-digit year, then " | " and the customer name.
                        list.Add(New GlobalSearchResultRecord() With {
                            .Category = categoryName,
                            .Title = "Serial #" & Convert.ToString(reader("SerialId")),
                            .Subtitle = Convert.ToDateTime(reader("Date")).ToString("dd-MMM-yyyy") & " | " & Convert.ToString(reader("CustomerName")),
                            .NavigateUrl = navigateUrl
                        })
                    End While
                End Using
            End Using
        End Using

        Return list
    End Function

    ''' <summary>
    ''' Works like SearchInvoices but reads Remarks instead of CustomerName for the subtitle, so
    ''' voucher queries must select a Remarks column.
    ''' </summary>
    Private Function SearchVouchers(currentUser As UserIdentity, keyword As String, maxRows As Integer, sql As String, categoryName As String, navigateUrl As String) As List(Of GlobalSearchResultRecord)
        Dim list As New List(Of GlobalSearchResultRecord)()

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@TopRows", maxRows)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@Search", "%" & keyword & "%")

                connection.Open()

                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        ' A NULL remark leaves the subtitle ending in " | ".
                        list.Add(New GlobalSearchResultRecord() With {
                            .Category = categoryName,
                            .Title = "Serial #" & Convert.ToString(reader("SerialId")),
                            .Subtitle = Convert.ToDateTime(reader("Date")).ToString("dd-MMM-yyyy") & " | " & Convert.ToString(reader("Remarks")),
                            .NavigateUrl = navigateUrl
                        })
                    End While
                End Using
            End Using
        End Using

        Return list
    End Function

End Class
