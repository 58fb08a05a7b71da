' Lists the current user's transactions in a grid, filtered by a date range, a transaction type
' and a search text. Users without any of the listed view permissions are sent to the dashboard.
' On the first load the range defaults to the last 30 days. Every bind, whether from the first
' load or a filter button, goes through BindTransactions: it reads the filter controls, asks the
' service for rows, binds the grid and then writes subtotals into the footer. RowDataBound sets
' the per-row open and print links while the grid binds.
Imports System.Globalization
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class TransactionsPage
    Inherits AuthenticatedPage
    Implements System.Web.SessionState.IRequiresSessionState

    Private ReadOnly _service As New TransactionService()

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Title = "Transactions"

        If Not CanViewTransactions() Then
            ' Passing False and calling CompleteRequest ends the request without the
            ' ThreadAbortException that Response.End would raise.
            Response.Redirect("~/Dashboard/Home.aspx", False)
            Context.ApplicationInstance.CompleteRequest()
            Return
        End If

        ' On postback the filter controls keep their values through view state, and the button
        ' handlers do the rebinding.
        If IsPostBack Then
            Return
        End If

        ' Invariant "yyyy-MM-dd" text matches what ParseDate reads back with the invariant
        ' culture.
        txtFromDate.Text = Date.Today.AddDays(-30).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        txtToDate.Text = Date.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        BindTransactions()
    End Sub

    Protected Sub btnApplyFilters_Click(sender As Object, e As EventArgs)
        BindTransactions()
    End Sub

    Protected Sub btnClearFilters_Click(sender As Object, e As EventArgs)
        ' Blank dates parse to Nothing, so the service gets no date bounds.
        txtFromDate.Text = String.Empty
        txtToDate.Text = String.Empty
        ddlTransactionType.SelectedIndex = 0
        txtSearch.Text = String.Empty
        BindTransactions()
    End Sub

    Protected Sub gvTransactions_RowDataBound(sender As Object, e As GridViewRowEventArgs)
        If e.Row.RowType <> DataControlRowType.DataRow Then
            Return
        End If

        ' Any row whose data item is not a TransactionListRecord is left untouched.
        Dim record As TransactionListRecord = TryCast(e.Row.DataItem, TransactionListRecord)
        If record Is Nothing Then
            Return
        End If

        Dim openLink As HyperLink = TryCast(e.Row.FindControl("lnkOpen"), HyperLink)
        If openLink IsNot Nothing Then
            ' ResolveClientUrl turns app-relative paths such as "~/..." into URLs relative to this
            ' page. A null URL gives an empty link, which the next line also hides.
            openLink.NavigateUrl = If(record.OpenUrl Is Nothing, String.Empty, ResolveClientUrl(record.OpenUrl))
            openLink.Visible = Not String.IsNullOrWhiteSpace(record.OpenUrl)
            ' Type 4 rows get the sales-history tooltip, type 2 rows the purchase-invoice tooltip,
            ' and all others a generic one.
            If record.InvoiceType = 4 Then
                openLink.ToolTip = "Open sales history"
            ElseIf record.InvoiceType = 2 Then
                openLink.ToolTip = "Edit purchase invoice"
            Else
                openLink.ToolTip = "Open transaction"
            End If
        End If

        Dim printLink As HyperLink = TryCast(e.Row.FindControl("lnkPrint"), HyperLink)
        If printLink IsNot Nothing Then
            printLink.NavigateUrl = If(record.PrintUrl Is Nothing, String.Empty, ResolveClientUrl(record.PrintUrl))
            printLink.Visible = Not String.IsNullOrWhiteSpace(record.PrintUrl)
            printLink.ToolTip = "Print transaction"
        End If
    End Sub

    Private Sub BindTransactions()
        Dim fromDate As Date? = ParseDate(txtFromDate.Text)
        Dim toDate As Date? = ParseDate(txtToDate.Text)
        Dim transactionType As Integer? = ParseNullableInt(ddlTransactionType.SelectedValue)
        Dim data As List(Of TransactionListRecord) = _service.GetTransactions(CurrentUser, fromDate, toDate, transactionType, txtSearch.Text)
        gvTransactions.DataSource = data
        gvTransactions.DataBind()
        ' Runs after DataBind, because the footer row only exists once the grid has bound.
        PopulateFooter(data)
        ' Clears any earlier message after each successful bind.
        ShowMessage(String.Empty, False)
    End Sub

    Private Function CanViewTransactions() As Boolean
        If CurrentUser Is Nothing Then
            Return False
        End If

        ' Any one of these permissions is enough to open the page.
        Return CurrentUser.HasPermission("SALES_HISTORY_VIEW") OrElse
               CurrentUser.HasPermission("PURCHASE_REPORT_VIEW") OrElse
               CurrentUser.HasPermission("REPORTS_VIEW") OrElse
               CurrentUser.HasPermission("PURCHASE_RETURN_VIEW") OrElse
               CurrentUser.HasPermission("INVENTORY_TRANSFER_VIEW")
    End Function

    Private Shared Function ParseDate(value As String) As Date?
        Dim result As Date
        ' Text that does not parse, including an empty string, gives Nothing rather than an error.
        If Date.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.None, result) Then
            Return result
        End If
        Return Nothing
    End Function

    Private Shared Function ParseNullableInt(value As String) As Integer?
        Dim result As Integer
        ' A non-numeric selected value, such as an empty "all" option, becomes Nothing; "3"
        ' becomes 3.
        If Integer.TryParse(value, result) Then
            Return result
        End If
        Return Nothing
    End Function

    Private Sub ShowMessage(message As String, isError As Boolean)
        lblTransactionsMessage.Text = message
        ' A blank message keeps only the base class; otherwise an error or success class is added.
        lblTransactionsMessage.CssClass = If(String.IsNullOrWhiteSpace(message), "status-message", If(isError, "status-message status-error", "status-message status-success"))
    End Sub

    Private Sub PopulateFooter(rows As IEnumerable(Of TransactionListRecord))
        ' Returns when the grid produced no footer row.
        If gvTransactions.FooterRow Is Nothing Then
            Return
        End If

        gvTransactions.FooterRow.CssClass = "grid-footer-row"
        gvTransactions.FooterRow.Cells(0).Text = "Subtotal"
        ' The label spans five columns, and cells 1 to 4 are hidden so the footer stays aligned
        ' with the amount columns.
        gvTransactions.FooterRow.Cells(0).ColumnSpan = 5
        For index As Integer = 1 To 4
            gvTransactions.FooterRow.Cells(index).Visible = False
        Next

        ' Cells 5 to 9 sum the bound rows' amounts; an empty list sums to 0 and shows "0.00".
        gvTransactions.FooterRow.Cells(5).Text = rows.Sum(Function(item) item.GrossAmount).ToString("N2", CultureInfo.InvariantCulture)
        gvTransactions.FooterRow.Cells(6).Text = rows.Sum(Function(item) item.DiscountAmount).ToString("N2", CultureInfo.InvariantCulture)
        gvTransactions.FooterRow.Cells(7).Text = rows.Sum(Function(item) item.TotalAmount).ToString("N2", CultureInfo.InvariantCulture)
        gvTransactions.FooterRow.Cells(8).Text = rows.Sum(Function(item) item.PaymentAmount).ToString("N2", CultureInfo.InvariantCulture)
        gvTransactions.FooterRow.Cells(9).Text = rows.Sum(Function(item) item.BalanceAmount).ToString("N2", CultureInfo.InvariantCulture)
        gvTransactions.FooterRow.Cells(10).Text = String.Empty
        gvTransactions.FooterRow.Cells(11).Text = String.Empty
        gvTransactions.FooterRow.Cells(12).Text = String.Empty
    End Sub
End Class
