Imports System.Collections.Generic
Imports System.Globalization
Imports System.Linq

Partial Public Class Reports_ExpenseReportPage
    Inherits AuthenticatedPage

    Protected WithEvents txtFromDate As TextBox
    Protected WithEvents txtToDate As TextBox
    Protected WithEvents txtSearch As TextBox
    Protected WithEvents btnSearch As Button
    Protected WithEvents btnClear As Button
    Protected WithEvents lblMessage As Label
    Protected WithEvents gvExpenseReport As GridView

    Private ReadOnly _service As New ReportingService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return New String() {"REPORTS_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Title = "Expense Reports"
        ' On first load the range is the last 30 days through today, written as yyyy-MM-dd so the
        ' invariant ParseDate reads it back.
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
        ' Cleared dates parse to Nothing, so the range is unbounded.
        txtFromDate.Text = String.Empty
        txtToDate.Text = String.Empty
        txtSearch.Text = String.Empty
        BindGrid()
    End Sub

    Private Sub BindGrid()
        ' The range bounds and the search text go to the service as entered; an unparseable date
        ' becomes Nothing.
        Dim rows As List(Of ExpenseReportRecord) = _service.GetExpenseReport(CurrentUser, ParseDate(txtFromDate.Text), ParseDate(txtToDate.Text), txtSearch.Text)
        gvExpenseReport.DataSource = rows
        gvExpenseReport.DataBind()

        ' The footer is written only when the grid has a footer row.
        If gvExpenseReport.FooterRow Is Nothing Then Exit Sub
        gvExpenseReport.FooterRow.CssClass = "grid-footer-row"
        gvExpenseReport.FooterRow.Cells(0).Text = "Subtotal"
        ' The label spans the first five columns; the amount is column 5.
        gvExpenseReport.FooterRow.Cells(0).ColumnSpan = 5
        ' With cell 0 spanning five columns, cells 1 to 4 are hidden so the footer keeps the
        ' grid's column count and the amount stays under column 5.
        For i As Integer = 1 To 4
            gvExpenseReport.FooterRow.Cells(i).Visible = False
        Next
        ' The subtotal covers every record in the bound list, formatted "N2" with invariant
        ' culture.
        gvExpenseReport.FooterRow.Cells(5).Text = rows.Sum(Function(item) item.Amount).ToString("N2", CultureInfo.InvariantCulture)
    End Sub

    Private Shared Function ParseDate(value As String) As Date?
        Dim parsed As Date
        ' Empty or unparseable text gives Nothing rather than an error.
        If Date.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.None, parsed) Then Return parsed
        Return Nothing
    End Function
End Class
