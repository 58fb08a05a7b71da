' Shows sales-return GST rows fetched from the reporting service for the current user, filtered by
' a date range and search text, with a subtotal footer. Every load, search and clear goes through
' BindGrid, which rebinds the grid and then rewrites the footer cells.
Imports System.Collections.Generic
Imports System.Globalization
Imports System.Linq

Partial Public Class Reports_SalesReturnGstReportPage
    Inherits AuthenticatedPage

    Private ReadOnly _service As New ReportingService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return New String() {"REPORTS_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Title = "Sales Return GST Report"
        If Not IsPostBack Then
            ' Dates are written as invariant yyyy-MM-dd so ParseDate, which also parses with the
            ' invariant culture, reads them back the same way on any server culture.
            txtFromDate.Text = Date.Today.AddDays(-30).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            txtToDate.Text = Date.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            BindGrid()
        End If
    End Sub

    Protected Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        BindGrid()
    End Sub

    Protected Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        ' Emptied date boxes parse to Nothing, so the service receives no date bounds at all.
        txtFromDate.Text = String.Empty
        txtToDate.Text = String.Empty
        txtSearch.Text = String.Empty
        BindGrid()
    End Sub

    Private Sub BindGrid()
        Dim rows As List(Of GstTransactionReportRecord) = _service.GetSalesReturnGstReport(CurrentUser, ParseDate(txtFromDate.Text), ParseDate(txtToDate.Text), txtSearch.Text)
        gvSalesReturnGstReport.DataSource = rows
        gvSalesReturnGstReport.DataBind()

        ' Without a footer row there is nowhere to write subtotals.
        If gvSalesReturnGstReport.FooterRow Is Nothing Then Exit Sub
        gvSalesReturnGstReport.FooterRow.CssClass = "grid-footer-row"
        gvSalesReturnGstReport.FooterRow.Cells(0).Text = "Subtotal"
        ' The label spans five columns, so cells 1 to 4 are hidden to keep the remaining cells
        ' under their own columns.
        gvSalesReturnGstReport.FooterRow.Cells(0).ColumnSpan = 5
        For i As Integer = 1 To 4
            gvSalesReturnGstReport.FooterRow.Cells(i).Visible = False
        Next
        ' An empty list sums to 0 and shows "0.00"; 1234.5 shows as "1,234.50".
        gvSalesReturnGstReport.FooterRow.Cells(5).Text = rows.Sum(Function(item) item.GstAmount).ToString("N2", CultureInfo.InvariantCulture)
        gvSalesReturnGstReport.FooterRow.Cells(6).Text = rows.Sum(Function(item) item.TotalAmount).ToString("N2", CultureInfo.InvariantCulture)
        gvSalesReturnGstReport.FooterRow.Cells(7).Text = String.Empty
        gvSalesReturnGstReport.FooterRow.Cells(8).Text = String.Empty
    End Sub

    Private Shared Function ParseDate(value As String) As Date?
        Dim parsed As Date
        ' Blank or unreadable text yields Nothing rather than an error.
        If Date.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.None, parsed) Then Return parsed
        Return Nothing
    End Function
End Class
