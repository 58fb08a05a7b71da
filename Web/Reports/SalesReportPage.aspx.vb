' Shows the signed-in user's sales report records in a grid, filtered by a date range and search
' text, with a subtotal footer. On first load the date boxes are set to the last 30 days and the
' grid is bound. The search and clear buttons rebind using whatever the text boxes then hold. Each
' bind fetches records from the reporting service and then rewrites the footer cells.
Imports System
Imports System.Collections.Generic
Imports System.Globalization
Imports System.Linq
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class Reports_SalesReportPage
    Inherits AuthenticatedPage

    Private ReadOnly _service As New ReportingService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys() As IEnumerable(Of String)
        Get
            Return {"REPORTS_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Me.Title = "Sales Reports"
        If Not IsPostBack Then
            ' Dates are written as yyyy-MM-dd with the invariant culture, so ParseDate, which also
            ' parses invariantly, reads them back unchanged.
            txtFromDate.Text = DateTime.Today.AddDays(-30).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            txtToDate.Text = DateTime.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            BindGrid()
        End If
    End Sub

    Protected Sub btnSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSearch.Click
        BindGrid()
    End Sub

    Protected Sub btnClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClear.Click
        ' With both dates emptied, ParseDate passes Nothing for both bounds to the service.
        txtFromDate.Text = String.Empty
        txtToDate.Text = String.Empty
        txtSearch.Text = String.Empty
        BindGrid()
    End Sub

    Private Sub BindGrid()
        Dim records As List(Of SalesReportRecord) = _service.GetSalesReport(CurrentUser, ParseDate(txtFromDate.Text), ParseDate(txtToDate.Text), txtSearch.Text)
        gvSalesReport.DataSource = records
        gvSalesReport.DataBind()

        ' FooterRow is Nothing when the grid creates no footer, so this guard avoids a null
        ' reference.
        If gvSalesReport.FooterRow IsNot Nothing Then
            gvSalesReport.FooterRow.CssClass = "grid-footer-row"
            gvSalesReport.FooterRow.Cells(0).Text = "Subtotal"
            ' Spanning four columns and hiding cells 1 to 3 lets "Subtotal" cover the first four
            ' columns while the row keeps the grid's width.
            gvSalesReport.FooterRow.Cells(0).ColumnSpan = 4
            For columnIndex As Integer = 1 To 3
                gvSalesReport.FooterRow.Cells(columnIndex).Visible = False
            Next
            ' Each total sums the bound list and is formatted N2 invariantly. For example, 1234.5
            ' becomes "1,234.50", and an empty list gives "0.00".
            gvSalesReport.FooterRow.Cells(4).Text = records.Sum(Function(item) item.GrossAmount).ToString("N2", CultureInfo.InvariantCulture)
            gvSalesReport.FooterRow.Cells(5).Text = records.Sum(Function(item) item.DiscountAmount).ToString("N2", CultureInfo.InvariantCulture)
            gvSalesReport.FooterRow.Cells(6).Text = records.Sum(Function(item) item.TotalAmount).ToString("N2", CultureInfo.InvariantCulture)
            gvSalesReport.FooterRow.Cells(7).Text = records.Sum(Function(item) item.PaymentAmount).ToString("N2", CultureInfo.InvariantCulture)
            gvSalesReport.FooterRow.Cells(8).Text = records.Sum(Function(item) item.BalanceAmount).ToString("N2", CultureInfo.InvariantCulture)
            gvSalesReport.FooterRow.Cells(9).Text = String.Empty
            gvSalesReport.FooterRow.Cells(10).Text = String.Empty
        End If
    End Sub

    Private Shared Function ParseDate(ByVal value As String) As DateTime?
        Dim parsedDate As DateTime
        ' Empty or unparseable text yields Nothing rather than throwing.
        If DateTime.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.None, parsedDate) Then
            Return parsedDate
        End If

        Return Nothing
    End Function
End Class
