' Builds dashboard figures from Invoice01 for one enterprise and branch: a single-day totals
' snapshot, one user's recent invoices, and a day-by-day series of sales and returns. Three
' private constants hold the invoice type codes that every query filters on, and
' GetInvoiceTypeName maps the same constants back to display names, so the filters and the labels
' stay in step. Each query leaves out soft-deleted invoices and opens its own connection.
Imports System.Data.SqlClient

Public Class DashboardRepository

    ''' <summary>
    ''' Invoice type codes as stored in the InvoiceType column; rows with any other code are left
    ''' out of all three queries.
    ''' </summary>
    Private Const PurchaseInvoiceType As Integer = 2
    Private Const SalesInvoiceType As Integer = 4
    Private Const SalesReturnInvoiceType As Integer = 5

    Public Function GetSnapshot(enterpriseId As Integer, branchId As Integer, snapshotDate As DateTime) As DashboardSnapshotRecord
        Using conn As SqlConnection = DatabaseFactory.CreateConnection()
            ' Conditional sums produce all six figures in one pass over the day's rows. Without
            ' GROUP BY the aggregate returns one row even on a day with no invoices, and ISNULL
            ' turns those empty sums into 0.
            Using cmd As New SqlCommand(
                "SELECT " &
                "ISNULL(SUM(CASE WHEN InvoiceType=@SalesInvoiceType THEN Total ELSE 0 END), 0) AS TotalSales, " &
                "ISNULL(SUM(CASE WHEN InvoiceType=@ReturnInvoiceType THEN Total ELSE 0 END), 0) AS TotalReturns, " &
                "ISNULL(SUM(CASE WHEN InvoiceType=@PurchaseInvoiceType THEN Total ELSE 0 END), 0) AS TotalPurchases, " &
                "ISNULL(SUM(CASE WHEN InvoiceType=@SalesInvoiceType THEN 1 ELSE 0 END), 0) AS SalesCount, " &
                "ISNULL(SUM(CASE WHEN InvoiceType=@ReturnInvoiceType THEN 1 ELSE 0 END), 0) AS ReturnCount, " &
                "ISNULL(SUM(CASE WHEN InvoiceType=@PurchaseInvoiceType THEN 1 ELSE 0 END), 0) AS PurchaseCount " &
                "FROM Invoice01 " &
                "WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND Deleted=0 " &
                "AND CONVERT(date, [Date])=@SnapshotDate " &
                "AND InvoiceType IN (@SalesInvoiceType, @ReturnInvoiceType, @PurchaseInvoiceType)", conn)
                cmd.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                cmd.Parameters.AddWithValue("@BranchId", branchId)
                ' Comparing CONVERT(date, [Date]) with the date part alone matches every invoice
                ' of that calendar day whatever its time, for example both 10:30 and 23:59.
                cmd.Parameters.AddWithValue("@SnapshotDate", snapshotDate.Date)
                cmd.Parameters.AddWithValue("@SalesInvoiceType", SalesInvoiceType)
                cmd.Parameters.AddWithValue("@ReturnInvoiceType", SalesReturnInvoiceType)
                cmd.Parameters.AddWithValue("@PurchaseInvoiceType", PurchaseInvoiceType)

                conn.Open()

                Using reader As SqlDataReader = cmd.ExecuteReader()
                    ' The aggregate always yields a row, so this branch is only a fallback that
                    ' returns a record with default values.
                    If Not reader.Read() Then
                        Return New DashboardSnapshotRecord()
                    End If

                    Dim snapshot As New DashboardSnapshotRecord() With {
                        .TotalSales = Convert.ToDecimal(reader("TotalSales")),
                        .TotalReturns = Convert.ToDecimal(reader("TotalReturns")),
                        .TotalPurchases = Convert.ToDecimal(reader("TotalPurchases")),
                        .SalesCount = Convert.ToInt32(reader("SalesCount")),
                        .ReturnCount = Convert.ToInt32(reader("ReturnCount")),
                        .PurchaseCount = Convert.ToInt32(reader("PurchaseCount"))
                    }
                    ' Net sales is worked out here rather than in SQL: sales of 1000 and returns
                    ' of 150 give 850. Purchases play no part in it.
                    snapshot.NetSales = snapshot.TotalSales - snapshot.TotalReturns
                    Return snapshot
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Only invoices entered by the current user (LoginId equal to UserId) are listed, newest
    ''' first, with Id breaking ties between invoices sharing the same timestamp.
    ''' </summary>
    Public Function ListRecentActivity(currentUser As UserIdentity, maxRows As Integer) As List(Of DashboardActivityRecord)
        Dim query As String =
            "SELECT TOP (@MaxRows) Id, SerialId, [Date], InvoiceType, CustomerName, Total " &
            "FROM Invoice01 " &
            "WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND Deleted=0 " &
            "AND InvoiceType IN (@SalesInvoiceType, @ReturnInvoiceType, @PurchaseInvoiceType) " &
            "AND LoginId=@LoginId " &
            "ORDER BY [Date] DESC, Id DESC"

        Dim items As New List(Of DashboardActivityRecord)()

        Using conn As SqlConnection = DatabaseFactory.CreateConnection()
            Using cmd As New SqlCommand(query, conn)
                ' TOP needs the parentheses to take a parameter; the value caps how many rows come
                ' back.
                cmd.Parameters.AddWithValue("@MaxRows", maxRows)
                cmd.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                cmd.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                cmd.Parameters.AddWithValue("@SalesInvoiceType", SalesInvoiceType)
                cmd.Parameters.AddWithValue("@ReturnInvoiceType", SalesReturnInvoiceType)
                cmd.Parameters.AddWithValue("@PurchaseInvoiceType", PurchaseInvoiceType)
                cmd.Parameters.AddWithValue("@LoginId", currentUser.UserId)

                conn.Open()

                Using reader As SqlDataReader = cmd.ExecuteReader()
                    While reader.Read()
                        ' PartyName is read from CustomerName for purchases as well as sales and
                        ' returns.
                        items.Add(New DashboardActivityRecord() With {
                            .InvoiceId = Convert.ToInt32(reader("Id")),
                            .SerialId = Convert.ToInt32(reader("SerialId")),
                            .InvoiceDate = Convert.ToDateTime(reader("Date")),
                            .InvoiceTypeName = GetInvoiceTypeName(Convert.ToInt32(reader("InvoiceType"))),
                            .PartyName = Convert.ToString(reader("CustomerName")),
                            .Total = Convert.ToDecimal(reader("Total"))
                        })
                    End While
                End Using
            End Using
        End Using

        Return items
    End Function

    ''' <summary>
    ''' Only days that have at least one sale or return produce a row, so days without either are
    ''' absent from the list rather than present with zero amounts.
    ''' </summary>
    Public Function GetSalesReturnTrend(enterpriseId As Integer, branchId As Integer, fromDate As DateTime, toDate As DateTime) As List(Of DashboardTrendRecord)
        Dim items As New List(Of DashboardTrendRecord)()

        Using conn As SqlConnection = DatabaseFactory.CreateConnection()
            Using cmd As New SqlCommand(
                "SELECT CAST([Date] AS date) AS TrendDate, " &
                "ISNULL(SUM(CASE WHEN InvoiceType=@SalesInvoiceType THEN Total ELSE 0 END), 0) AS SalesAmount, " &
                "ISNULL(SUM(CASE WHEN InvoiceType=@ReturnInvoiceType THEN Total ELSE 0 END), 0) AS ReturnAmount " &
                "FROM Invoice01 " &
                "WHERE EnterpriseId=@EnterpriseId AND BranchId=@BranchId AND Deleted=0 " &
                "AND CAST([Date] AS date) BETWEEN @FromDate AND @ToDate " &
                "AND InvoiceType IN (@SalesInvoiceType, @ReturnInvoiceType) " &
                "GROUP BY CAST([Date] AS date) " &
                "ORDER BY CAST([Date] AS date)", conn)
                cmd.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                cmd.Parameters.AddWithValue("@BranchId", branchId)
                ' Both bounds lose their time part and BETWEEN is inclusive, so a range from the
                ' 1st to the 7th covers seven whole days.
                cmd.Parameters.AddWithValue("@FromDate", fromDate.Date)
                cmd.Parameters.AddWithValue("@ToDate", toDate.Date)
                cmd.Parameters.AddWithValue("@SalesInvoiceType", SalesInvoiceType)
                cmd.Parameters.AddWithValue("@ReturnInvoiceType", SalesReturnInvoiceType)

                conn.Open()

                Using reader As SqlDataReader = cmd.ExecuteReader()
                    While reader.Read()
                        ' Each row carries the calendar day used for grouping, so the time of day
                        ' is always midnight.
                        Dim trendDate As DateTime = Convert.ToDateTime(reader("TrendDate"))
                        items.Add(New DashboardTrendRecord() With {
                            .TrendDate = trendDate,
                            .Label = trendDate.ToString("dd MMM"),
                            .SalesAmount = Convert.ToDecimal(reader("SalesAmount")),
                            .ReturnAmount = Convert.ToDecimal(reader("ReturnAmount"))
                        })
                    End While
                End Using
            End Using
        End Using

        Return items
    End Function

    ''' <summary>
    ''' The cases use the same constants as the query filters, and any other code falls through to
    ''' the generic name "Transaction".
    ''' </summary>
    Private Shared Function GetInvoiceTypeName(invoiceType As Integer) As String
        Select Case invoiceType
            Case PurchaseInvoiceType
                Return "Purchase"
            Case SalesInvoiceType
                Return "Sale"
            Case SalesReturnInvoiceType
                Return "Return"
            Case Else
                Return "Transaction"
        End Select
    End Function

End Class
