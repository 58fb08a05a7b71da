' Shows a sales performance grid grouped by category or brand, with a totals footer. The grid can
' be narrowed by date range, salesperson, category and search text. On first load the dropdowns
' are filled from the reporting and catalog services, the range defaults to the last 30 days, and
' the grid is bound once. The Load and Clear buttons rebind from the current control values.
' BindGrid turns text and dropdown values into nullable filters through ParseDate and ParseInt
' before calling the reporting service.
Imports System.Web.UI.WebControls

Public Class Reports_CategoryBrandPerformancePage
    Inherits AuthenticatedPage

    Private ReadOnly _reportingService As New ReportingService()
    Private ReadOnly _productCatalogService As New ProductCatalogService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys() As IEnumerable(Of String)
        Get
            Return New String() {"CATEGORY_BRAND_REPORT_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Title = "Category / Brand Performance Report"

        If Not IsPostBack Then
            BindFilters()
            ' Dates are written in invariant yyyy-MM-dd so that ParseDate, which also uses the
            ' invariant culture, reads them back the same way whatever the server culture is.
            txtFromDate.Text = Date.Today.AddDays(-30).ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
            txtToDate.Text = Date.Today.ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
            BindGrid()
        End If
    End Sub

    Protected Sub btnLoad_Click(sender As Object, e As EventArgs) Handles btnLoad.Click
        BindGrid()
    End Sub

    Protected Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        ' Clearing the dates makes ParseDate return Nothing for both, so after Clear no date
        ' bounds are passed, unlike the 30-day default on first load.
        txtFromDate.Text = String.Empty
        txtToDate.Text = String.Empty
        txtSearch.Text = String.Empty
        ' Index 0 is the "All" item with an empty value, which ParseInt turns into Nothing,
        ' meaning no filter.
        ddlUser.SelectedIndex = 0
        ddlCategory.SelectedIndex = 0
        ddlDimension.SelectedValue = "category"
        BindGrid()
    End Sub

    Private Sub BindFilters()
        ddlDimension.Items.Clear()
        ddlDimension.Items.Add(New ListItem("Category", "category"))
        ddlDimension.Items.Add(New ListItem("Brand", "brand"))

        ddlUser.Items.Clear()
        ddlUser.Items.Add(New ListItem("All users", String.Empty))
        For Each item In _reportingService.GetSalesUserOptions(CurrentUser)
            ddlUser.Items.Add(New ListItem(item.Name, item.Id.ToString(Globalization.CultureInfo.InvariantCulture)))
        Next

        ddlCategory.Items.Clear()
        ddlCategory.Items.Add(New ListItem("All categories", String.Empty))
        For Each item In _productCatalogService.GetGroups(CurrentUser)
            ddlCategory.Items.Add(New ListItem(item.Name, item.Id.ToString(Globalization.CultureInfo.InvariantCulture)))
        Next
    End Sub

    Private Sub BindGrid()
        ' Empty or unparsable dates and empty, zero or negative ids all reach the service as
        ' Nothing.
        Dim rows = _reportingService.GetCategoryBrandPerformance(CurrentUser, ParseDate(txtFromDate.Text), ParseDate(txtToDate.Text), ddlDimension.SelectedValue, ParseInt(ddlUser.SelectedValue), ParseInt(ddlCategory.SelectedValue), txtSearch.Text)
        gvPerformance.DataSource = rows
        gvPerformance.DataBind()

        ' FooterRow is Nothing when the grid renders no footer, and the totals are skipped then.
        If gvPerformance.FooterRow IsNot Nothing Then
            gvPerformance.FooterRow.CssClass = "grid-footer-row"
            gvPerformance.FooterRow.Cells(0).Text = "Subtotal"
            ' Footer cells follow the grid's column order. Counts use N0 and amounts use N2 with
            ' invariant separators; for example, 1234.5 shows as 1,234.50.
            gvPerformance.FooterRow.Cells(1).Text = rows.Sum(Function(item) item.InvoiceCount).ToString("N0", Globalization.CultureInfo.InvariantCulture)
            gvPerformance.FooterRow.Cells(2).Text = rows.Sum(Function(item) item.QuantitySold).ToString("N2", Globalization.CultureInfo.InvariantCulture)
            gvPerformance.FooterRow.Cells(3).Text = rows.Sum(Function(item) item.SalesAmount).ToString("N2", Globalization.CultureInfo.InvariantCulture)
            gvPerformance.FooterRow.Cells(4).Text = rows.Sum(Function(item) item.ProfitAmount).ToString("N2", Globalization.CultureInfo.InvariantCulture)
            gvPerformance.FooterRow.Cells(5).Text = String.Empty
        End If
    End Sub

    Private Shared Function ParseDate(value As String) As Date?
        Dim parsed As Date
        ' A failed parse, such as empty text after Clear, yields Nothing instead of throwing.
        If Date.TryParse(value, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, parsed) Then
            Return parsed
        End If

        Return Nothing
    End Function

    Private Shared Function ParseInt(value As String) As Integer?
        Dim parsed As Integer
        ' For example, "12" gives 12, while "0", "-3" and "" all give Nothing.
        If Integer.TryParse(value, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture, parsed) AndAlso parsed > 0 Then
            Return parsed
        End If

        Return Nothing
    End Function
End Class
