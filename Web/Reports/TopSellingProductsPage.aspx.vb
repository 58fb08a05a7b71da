' Shows a grid of top-selling products filtered by date range, category and search text, ordered
' by a chosen sort mode, and declares the permission key this page requires. On the first request
' it fills the category and sort dropdowns, defaults the range to the last 30 days and binds the
' grid. The load and clear buttons rebind from whatever the filter controls hold. Control text is
' turned into nullable values before the reporting call, and the footer shows summed totals.
Imports System.Globalization
Imports System.Web.UI.WebControls

Partial Public Class Reports_TopSellingProductsPage
    Inherits AuthenticatedPage

    Private ReadOnly _reportingService As New ReportingService()
    Private ReadOnly _productCatalogService As New ProductCatalogService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys() As IEnumerable(Of String)
        Get
            Return {"TOP_SELLING_REPORT_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Title = "Top Selling Products Report"

        ' Filters are built only on the first request so that postbacks keep the user's
        ' selections.
        If Not IsPostBack Then
            BindFilters()
            ' The invariant yyyy-MM-dd format is one that ParseDate reads back with the same
            ' culture.
            txtFromDate.Text = Date.Today.AddDays(-30).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            txtToDate.Text = Date.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            BindGrid()
        End If
    End Sub

    Protected Sub btnLoad_Click(sender As Object, e As EventArgs) Handles btnLoad.Click
        BindGrid()
    End Sub

    Protected Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        txtFromDate.Text = String.Empty
        txtToDate.Text = String.Empty
        txtSearch.Text = String.Empty
        ' Index 0 is the "All categories" item, whose empty value ParseInt turns into Nothing.
        ddlCategory.SelectedIndex = 0
        ' This relies on BindFilters having added "qty", because setting a SelectedValue that is
        ' not in the list throws.
        ddlSortMode.SelectedValue = "qty"
        BindGrid()
    End Sub

    Private Sub BindFilters()
        ddlCategory.Items.Clear()
        ddlCategory.Items.Add(New ListItem("All categories", String.Empty))
        For Each item As LookupOption In _productCatalogService.GetGroups(CurrentUser)
            ddlCategory.Items.Add(New ListItem(item.Name, item.Id.ToString(CultureInfo.InvariantCulture)))
        Next

        ddlSortMode.Items.Clear()
        ddlSortMode.Items.Add(New ListItem("Quantity sold", "qty"))
        ddlSortMode.Items.Add(New ListItem("Revenue", "revenue"))
        ddlSortMode.Items.Add(New ListItem("Profit", "profit"))
    End Sub

    Private Sub BindGrid()
        Dim records As List(Of TopSellingProductReportRecord) = _reportingService.GetTopSellingProducts(
            CurrentUser,
            ParseDate(txtFromDate.Text),
            ParseDate(txtToDate.Text),
            ParseInt(ddlCategory.SelectedValue),
            txtSearch.Text,
            ddlSortMode.SelectedValue)

        gvTopSelling.DataSource = records
        gvTopSelling.DataBind()

        ' FooterRow is Nothing when the grid creates no footer, so the totals are skipped.
        If gvTopSelling.FooterRow IsNot Nothing Then
            gvTopSelling.FooterRow.CssClass = "grid-footer-row"
            gvTopSelling.FooterRow.Cells(0).Text = "Subtotal"
            gvTopSelling.FooterRow.Cells(1).Text = String.Empty
            gvTopSelling.FooterRow.Cells(2).Text = String.Empty
            ' Cell positions must match the grid's column order, and N2 renders 1234.5 as
            ' "1,234.50".
            gvTopSelling.FooterRow.Cells(3).Text = records.Sum(Function(item) item.QuantitySold).ToString("N2", CultureInfo.InvariantCulture)
            gvTopSelling.FooterRow.Cells(4).Text = records.Sum(Function(item) item.RevenueAmount).ToString("N2", CultureInfo.InvariantCulture)
            gvTopSelling.FooterRow.Cells(5).Text = records.Sum(Function(item) item.ProfitAmount).ToString("N2", CultureInfo.InvariantCulture)
        End If
    End Sub

    Private Shared Function ParseDate(value As String) As Date?
        Dim result As Date
        ' Empty or unreadable text yields Nothing rather than an exception.
        If Date.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.None, result) Then
            Return result
        End If

        Return Nothing
    End Function

    Private Shared Function ParseInt(value As String) As Integer?
        Dim result As Integer
        ' Zero and negative values count as no filter, so "" gives Nothing and "7" gives 7.
        If Integer.TryParse(value, NumberStyles.Integer, CultureInfo.InvariantCulture, result) AndAlso result > 0 Then
            Return result
        End If

        Return Nothing
    End Function
End Class
