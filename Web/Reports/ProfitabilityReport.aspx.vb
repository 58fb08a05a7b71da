' Shows a profitability report in a grid, filtered by date range, grouping, category and search
' text, and requires one permission key. On the first request it fills the grouping and category
' lists, sets the range to the last 30 days and binds the grid. The load and clear buttons rebind
' the grid. BindGrid parses the filters into nullable values, passes them to the reporting service
' and writes column totals into the grid's footer row.
Imports System.Globalization
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class Reports_ProfitabilityReportPage
    Inherits AuthenticatedPage

    Protected WithEvents txtFromDate As TextBox
    Protected WithEvents txtToDate As TextBox
    Protected WithEvents ddlGroupBy As DropDownList
    Protected WithEvents ddlCategory As DropDownList
    Protected WithEvents txtSearch As TextBox
    Protected WithEvents btnLoad As Button
    Protected WithEvents btnClear As Button
    Protected WithEvents lblMessage As Label
    Protected WithEvents gvProfitability As GridView

    Private ReadOnly _reportingService As New ReportingService()
    Private ReadOnly _productCatalogService As New ProductCatalogService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            ' The single permission key this page requires.
            Return {"PROFITABILITY_REPORT_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Title = "Profitability Report"
        ' Filters and defaults are set only on the first request, so postbacks keep the user's
        ' choices.
        If Not IsPostBack Then
            BindFilters()
            ' The invariant yyyy-MM-dd text is what ParseDate reads back with the same culture.
            txtFromDate.Text = Date.Today.AddDays(-30).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            txtToDate.Text = Date.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            BindGrid()
        End If
    End Sub

    Protected Sub btnLoad_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnLoad.Click
        BindGrid()
    End Sub

    Protected Sub btnClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClear.Click
        ' Empty dates parse to Nothing, so clearing removes the date limits instead of restoring
        ' the 30-day default.
        txtFromDate.Text = String.Empty
        txtToDate.Text = String.Empty
        txtSearch.Text = String.Empty
        ' This value must match an item value added in BindFilters.
        ddlGroupBy.SelectedValue = "invoice"
        ddlCategory.SelectedIndex = 0
        BindGrid()
    End Sub

    Private Sub BindFilters()
        ddlGroupBy.Items.Clear()
        ddlGroupBy.Items.Add(New ListItem("Invoice", "invoice"))
        ddlGroupBy.Items.Add(New ListItem("Product", "product"))
        ddlGroupBy.Items.Add(New ListItem("Category", "category"))

        ddlCategory.Items.Clear()
        ' The empty value means no category filter, because ParseInt turns it into Nothing.
        ddlCategory.Items.Add(New ListItem("All categories", String.Empty))
        For Each item In _productCatalogService.GetGroups(CurrentUser)
            ddlCategory.Items.Add(New ListItem(item.Name, item.Id.ToString(CultureInfo.InvariantCulture)))
        Next
    End Sub

    Private Sub BindGrid()
        ' Unparseable dates and an empty or non-positive category arrive at the service as
        ' Nothing.
        Dim records = _reportingService.GetProfitabilityReport(CurrentUser, ParseDate(txtFromDate.Text), ParseDate(txtToDate.Text), ddlGroupBy.SelectedValue, ParseInt(ddlCategory.SelectedValue), txtSearch.Text)
        gvProfitability.DataSource = records
        gvProfitability.DataBind()

        ' If the grid produced no footer, there is nowhere to put totals.
        If gvProfitability.FooterRow Is Nothing Then
            Return
        End If

        gvProfitability.FooterRow.CssClass = "grid-footer-row"
        gvProfitability.FooterRow.Cells(0).Text = "Subtotal"
        ' N0 with the invariant culture writes 1234 as "1,234", and N2 writes 1234.5 as
        ' "1,234.50".
        gvProfitability.FooterRow.Cells(1).Text = records.Sum(Function(item) item.InvoiceCount).ToString("N0", CultureInfo.InvariantCulture)
        gvProfitability.FooterRow.Cells(2).Text = records.Sum(Function(item) item.RevenueAmount).ToString("N2", CultureInfo.InvariantCulture)
        gvProfitability.FooterRow.Cells(3).Text = records.Sum(Function(item) item.CostAmount).ToString("N2", CultureInfo.InvariantCulture)
        gvProfitability.FooterRow.Cells(4).Text = records.Sum(Function(item) item.ProfitAmount).ToString("N2", CultureInfo.InvariantCulture)
        ' The sixth column gets no total.
        gvProfitability.FooterRow.Cells(5).Text = String.Empty
    End Sub

    Private Shared Function ParseDate(ByVal value As String) As Date?
        Dim parsed As Date
        ' Empty or unparseable text returns Nothing, so the service gets no bound for that end of
        ' the range.
        If Date.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.None, parsed) Then
            Return parsed
        End If

        Return Nothing
    End Function

    Private Shared Function ParseInt(ByVal value As String) As Integer?
        Dim parsed As Integer
        ' Zero and negative numbers map to Nothing just as empty text does, so they also mean all
        ' categories.
        If Integer.TryParse(value, NumberStyles.Integer, CultureInfo.InvariantCulture, parsed) AndAlso parsed > 0 Then
            Return parsed
        End If

        Return Nothing
    End Function

End Class
