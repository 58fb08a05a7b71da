Imports System.Collections.Generic
Imports System.Globalization
Imports System.Linq

Partial Public Class Reports_DailySummaryPage
    Inherits AuthenticatedPage

    Protected WithEvents txtFromDate As TextBox
    Protected WithEvents txtToDate As TextBox
    Protected WithEvents txtSearch As TextBox
    Protected WithEvents btnSearch As Button
    Protected WithEvents btnClear As Button
    Protected WithEvents lblMessage As Label
    Protected WithEvents gvDailySummary As GridView

    Private ReadOnly _service As New ReportingService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return New String() {"REPORTS_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Title = "Daily Summary"
        ' The first request shows the last 30 days through today; later requests use whatever the
        ' filter boxes hold.
        If Not IsPostBack Then
            txtFromDate.Text = Date.Today.AddDays(-30).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            txtToDate.Text = Date.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            BindGrid()
        End If
    End Sub

    Protected Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        BindGrid()
    End Sub

    Protected Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        ' Empty text makes ParseDate return Nothing, so both ends of the date range go to the
        ' service as Nothing.
        txtFromDate.Text = String.Empty
        txtToDate.Text = String.Empty
        txtSearch.Text = String.Empty
        BindGrid()
    End Sub

    Private Sub BindGrid()
        ' The rows are kept in a local variable because the footer totals below are summed from
        ' the same list that was bound.
        Dim rows As List(Of DailySummaryReportRecord) = _service.GetDailySummaryReport(CurrentUser, ParseDate(txtFromDate.Text), ParseDate(txtToDate.Text), txtSearch.Text)
        gvDailySummary.DataSource = rows
        gvDailySummary.DataBind()

        ' The totals are written only when the grid produced a footer row; otherwise this method
        ' ends after binding.
        If gvDailySummary.FooterRow Is Nothing Then Exit Sub
        gvDailySummary.FooterRow.CssClass = "grid-footer-row"
        ' Cells 1 to 6 must follow the order of the grid's amount columns, because each cell gets
        ' a fixed field's total.
        gvDailySummary.FooterRow.Cells(0).Text = "Total"
        ' "N2" with invariant culture uses a comma group separator and two decimals, so 1234.5 is
        ' shown as "1,234.50".
        gvDailySummary.FooterRow.Cells(1).Text = rows.Sum(Function(item) item.PurchaseAmount).ToString("N2", CultureInfo.InvariantCulture)
        gvDailySummary.FooterRow.Cells(2).Text = rows.Sum(Function(item) item.SalesAmount).ToString("N2", CultureInfo.InvariantCulture)
        gvDailySummary.FooterRow.Cells(3).Text = rows.Sum(Function(item) item.SalesReturnAmount).ToString("N2", CultureInfo.InvariantCulture)
        gvDailySummary.FooterRow.Cells(4).Text = rows.Sum(Function(item) item.NetSalesAmount).ToString("N2", CultureInfo.InvariantCulture)
        gvDailySummary.FooterRow.Cells(5).Text = rows.Sum(Function(item) item.ExpenseAmount).ToString("N2", CultureInfo.InvariantCulture)
        ' NetBusinessAmount is summed from the rows as returned and is not worked out from the
        ' other footer totals.
        gvDailySummary.FooterRow.Cells(6).Text = rows.Sum(Function(item) item.NetBusinessAmount).ToString("N2", CultureInfo.InvariantCulture)
    End Sub

    Private Shared Function ParseDate(value As String) As Date?
        Dim parsed As Date
        If Date.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.None, parsed) Then Return parsed
        Return Nothing
    End Function
End Class
