' Shows a slow-moving stock report for one permission key. The first request fills the category
' list, sets the dates to the last 30 days and binds the grid. The load button rebinds with the
' current filters, and the clear button resets them before rebinding. BindGrid turns the text
' filters into nullable values, gets rows from the reporting service and writes totals into the
' grid footer.
Imports System.Globalization
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class Reports_SlowMovingStockPage
    Inherits AuthenticatedPage

    Private ReadOnly _reportingService As New ReportingService()
    Private ReadOnly _productCatalogService As New ProductCatalogService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return {"SLOW_STOCK_REPORT_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Title = "Slow Moving Stock Report"
        ' Filters and defaults are set only on the first request, so that posted-back selections
        ' and typed values are not overwritten.
        If Not IsPostBack Then
            BindFilters()
            ' The dates are written as yyyy-MM-dd so that ParseDate, which also uses the invariant
            ' culture, reads them back.
            txtFromDate.Text = Date.Today.AddDays(-30).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            txtToDate.Text = Date.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            BindGrid()
        End If
    End Sub

    Protected Sub btnLoad_Click(sender As Object, e As EventArgs) Handles btnLoad.Click
        BindGrid()
    End Sub

    Protected Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        ' Cleared dates parse to Nothing, so the report runs with no date bounds, unlike the
        ' 30-day default on first load.
        txtFromDate.Text = String.Empty
        txtToDate.Text = String.Empty
        txtSearch.Text = String.Empty
        txtThreshold.Text = "5"
        chkDeadOnly.Checked = False
        ' Index 0 is the "All categories" item, whose empty value ParseInt turns into Nothing.
        ddlCategory.SelectedIndex = 0
        BindGrid()
    End Sub

    Private Sub BindFilters()
        ddlCategory.Items.Clear()
        ddlCategory.Items.Add(New ListItem("All categories", String.Empty))
        For Each row As LookupOption In _productCatalogService.GetGroups(CurrentUser)
            ddlCategory.Items.Add(New ListItem(row.Name, row.Id.ToString(CultureInfo.InvariantCulture)))
        Next
    End Sub

    Private Sub BindGrid()
        Dim threshold As Decimal = 5D
        ' TryParse leaves the threshold at 0 on failure, so it is set back to 5: "abc" gives 5,
        ' "-2" is clamped to 0, and "7.5" stays 7.5.
        If Not Decimal.TryParse(txtThreshold.Text, NumberStyles.Number, CultureInfo.InvariantCulture, threshold) Then threshold = 5D
        If threshold < 0D Then
            threshold = 0D
        End If

        Dim rows As List(Of SlowMovingStockReportRecord) = _reportingService.GetSlowMovingStock( _
            CurrentUser, _
            ParseDate(txtFromDate.Text), _
            ParseDate(txtToDate.Text), _
            ParseInt(ddlCategory.SelectedValue), _
            txtSearch.Text, _
            threshold, _
            chkDeadOnly.Checked)

        gvSlowStock.DataSource = rows
        gvSlowStock.DataBind()

        ' The footer is only filled when the grid actually renders a footer row.
        If gvSlowStock.FooterRow IsNot Nothing Then
            gvSlowStock.FooterRow.CssClass = "grid-footer-row"
            ' These cell indexes must match the column order in the markup: on-hand quantity in 4,
            ' sold quantity in 5, stock value in 8.
            gvSlowStock.FooterRow.Cells(0).Text = "Subtotal"
            gvSlowStock.FooterRow.Cells(1).Text = String.Empty
            gvSlowStock.FooterRow.Cells(2).Text = String.Empty
            gvSlowStock.FooterRow.Cells(3).Text = String.Empty
            ' Each sum covers every returned row, and an empty list gives "0.00".
            gvSlowStock.FooterRow.Cells(4).Text = rows.Sum(Function(item) item.OnHandQty).ToString("N2", CultureInfo.InvariantCulture)
            gvSlowStock.FooterRow.Cells(5).Text = rows.Sum(Function(item) item.SoldQty).ToString("N2", CultureInfo.InvariantCulture)
            gvSlowStock.FooterRow.Cells(6).Text = String.Empty
            gvSlowStock.FooterRow.Cells(7).Text = String.Empty
            gvSlowStock.FooterRow.Cells(8).Text = rows.Sum(Function(item) item.StockValue).ToString("N2", CultureInfo.InvariantCulture)
            gvSlowStock.FooterRow.Cells(9).Text = String.Empty
        End If
    End Sub

    Private Shared Function ParseDate(value As String) As Date?
        Dim parsed As Date
        ' Empty or malformed text gives Nothing, which means no bound on that side.
        If Date.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.None, parsed) Then
            Return parsed
        End If
        Return Nothing
    End Function

    Private Shared Function ParseInt(value As String) As Integer?
        Dim parsed As Integer
        ' Zero and negative values also give Nothing, so "", "0" and "-1" all mean no category
        ' filter.
        If Integer.TryParse(value, NumberStyles.Integer, CultureInfo.InvariantCulture, parsed) AndAlso parsed > 0 Then
            Return parsed
        End If
        Return Nothing
    End Function

End Class
