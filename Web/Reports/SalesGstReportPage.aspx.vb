Imports System.Collections.Generic
Imports System.Globalization
Imports System.Linq

Partial Public Class Reports_SalesGstReportPage
    Inherits AuthenticatedPage

    Protected WithEvents txtFromDate As TextBox
    Protected WithEvents txtToDate As TextBox
    Protected WithEvents txtSearch As TextBox
    Protected WithEvents btnSearch As Button
    Protected WithEvents btnClear As Button
    Protected WithEvents lblMessage As Label
    Protected WithEvents gvSalesGstReport As GridView

    Private ReadOnly _service As New ReportingService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return New String() {"REPORTS_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Title = "Sales GST Report"
        ' On first load the range is the last 30 days through today, and the grid is bound once
        ' with those defaults.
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
        ' Empty date text parses to Nothing, so after Clear both ends of the range are unbounded
        ' and the search is empty.
        txtFromDate.Text = String.Empty
        txtToDate.Text = String.Empty
        txtSearch.Text = String.Empty
        BindGrid()
    End Sub

    Private Sub BindGrid()
        ' The same list is bound and then summed, so the footer totals match the rows shown.
        Dim rows As List(Of GstTransactionReportRecord) = _service.GetSalesGstReport(CurrentUser, ParseDate(txtFromDate.Text), ParseDate(txtToDate.Text), txtSearch.Text)
        gvSalesGstReport.DataSource = rows
        gvSalesGstReport.DataBind()

        ' The footer is written only when the grid has a footer row.
        If gvSalesGstReport.FooterRow Is Nothing Then Exit Sub
        ' Only cells 0, 5 and 6 are set; cells 5 and 6 must stay the GST and total amount columns.
        gvSalesGstReport.FooterRow.Cells(0).Text = "Subtotal"
        ' Each sum covers every record in the bound list and is formatted "N2" with invariant
        ' culture.
        gvSalesGstReport.FooterRow.Cells(5).Text = rows.Sum(Function(item) item.GstAmount).ToString("N2", CultureInfo.InvariantCulture)
        gvSalesGstReport.FooterRow.Cells(6).Text = rows.Sum(Function(item) item.TotalAmount).ToString("N2", CultureInfo.InvariantCulture)
    End Sub

    ''' <summary>
    ''' Invariant parsing reads the yyyy-MM-dd text set in Page_Load the same way on any server
    ''' culture; empty or unreadable text gives Nothing.
    ''' </summary>
    Private Shared Function ParseDate(value As String) As Date?
        Dim parsed As Date
        If Date.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.None, parsed) Then Return parsed
        Return Nothing
    End Function
End Class
