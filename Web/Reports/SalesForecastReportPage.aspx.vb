' Shows a sales forecast report behind a permission check and lets the user filter it by forecast
' criteria, customers, historical inclusion and years. On the first request the filter lists are
' filled, panel visibility is set from the dropdowns, and the report is bound. Later dropdown
' changes only show or hide the customer and year panels. The report is rebuilt only by Load or
' Clear. BindReport reads the checked values, checks that required selections exist, then fills
' the grid, totals, average and year label from ReportingService.
Imports System
Imports System.Collections.Generic
Imports System.Globalization
Imports System.Linq

Partial Class Reports_SalesForecastReportPage
    Inherits AuthenticatedPage

    ''' <summary>
    ''' A new service instance is created for each page instance, so nothing carries over between
    ''' requests.
    ''' </summary>
    Private ReadOnly _service As New ReportingService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            ' Users need this permission key to view the page.
            Return New String() {"SALES_FORECAST_REPORT_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Title = "Sales Forecast Report"

        ' Filters and report are bound only on the first request; postbacks keep control state
        ' through view state, so rebinding here would wipe the user's selections.
        If Not IsPostBack Then
            BindFilters()
            SyncFilterState()
            BindReport()
        End If
    End Sub

    ''' <summary>
    ''' Changing a dropdown only updates which panels are visible; the grid keeps its previous
    ''' results until Load is clicked.
    ''' </summary>
    Protected Sub ddlForecastCriteria_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ddlForecastCriteria.SelectedIndexChanged
        SyncFilterState()
    End Sub

    Protected Sub ddlIncludeHistorical_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ddlIncludeHistorical.SelectedIndexChanged
        SyncFilterState()
    End Sub

    Protected Sub ddlYearSelectionMode_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ddlYearSelectionMode.SelectedIndexChanged
        SyncFilterState()
    End Sub

    Protected Sub btnLoad_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnLoad.Click
        BindReport()
    End Sub

    ''' <summary>
    ''' Sets every filter back to its first-load default and runs the same sync-then-bind order as
    ''' Page_Load.
    ''' </summary>
    Protected Sub btnClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClear.Click
        ddlForecastCriteria.SelectedValue = "ALL_CUSTOMERS"
        ddlIncludeHistorical.SelectedValue = "YES"
        ddlYearSelectionMode.SelectedValue = "ALL"

        For Each customerItem As ListItem In cblCustomers.Items
            customerItem.Selected = False
        Next

        For Each yearItem As ListItem In cblYears.Items
            yearItem.Selected = False
        Next

        SyncFilterState()
        BindReport()
    End Sub

    ''' <summary>
    ''' The dropdown values are the codes sent to GetSalesForecast and compared in SyncFilterState
    ''' and BindReport, so they must stay in step with those strings.
    ''' </summary>
    Private Sub BindFilters()
        ddlForecastCriteria.Items.Clear()
        ddlForecastCriteria.Items.Add(New ListItem("All Customers", "ALL_CUSTOMERS"))
        ddlForecastCriteria.Items.Add(New ListItem("Selected Customers", "SELECTED_CUSTOMERS"))
        ddlForecastCriteria.Items.Add(New ListItem("Based on Customer Investment", "BASED_ON_CUSTOMER_INVESTMENT"))
        ddlForecastCriteria.Items.Add(New ListItem("Based on Sales Trend", "BASED_ON_SALES_TREND"))
        ddlForecastCriteria.Items.Add(New ListItem("Based on Investment + Sales Trend", "BASED_ON_INVESTMENT_AND_SALES_TREND"))

        ddlIncludeHistorical.Items.Clear()
        ddlIncludeHistorical.Items.Add(New ListItem("Yes", "YES"))
        ddlIncludeHistorical.Items.Add(New ListItem("No", "NO"))

        ddlYearSelectionMode.Items.Clear()
        ddlYearSelectionMode.Items.Add(New ListItem("All Years", "ALL"))
        ddlYearSelectionMode.Items.Add(New ListItem("Specific Year(s)", "SPECIFIC"))

        cblCustomers.Items.Clear()
        For Each customer As LookupItemRecord In _service.GetCustomerOptions(CurrentUser)
            ' Ids are stored as invariant-culture strings so GetSelectedValues can parse them back
            ' to integers.
            cblCustomers.Items.Add(New ListItem(customer.Name, customer.Id.ToString(CultureInfo.InvariantCulture)))
        Next

        cblYears.Items.Clear()
        For Each year As Integer In _service.GetSalesForecastAvailableYears(CurrentUser)
            cblYears.Items.Add(New ListItem(year.ToString(CultureInfo.InvariantCulture), year.ToString(CultureInfo.InvariantCulture)))
        Next
    End Sub

    Private Sub SyncFilterState()
        Dim criteria As String = ddlForecastCriteria.SelectedValue
        Dim includeHistorical As Boolean = String.Equals(ddlIncludeHistorical.SelectedValue, "YES", StringComparison.OrdinalIgnoreCase)
        Dim usesSalesTrend As Boolean = String.Equals(criteria, "BASED_ON_SALES_TREND", StringComparison.OrdinalIgnoreCase) _
            OrElse String.Equals(criteria, "BASED_ON_INVESTMENT_AND_SALES_TREND", StringComparison.OrdinalIgnoreCase)

        pnlCustomers.Visible = String.Equals(criteria, "SELECTED_CUSTOMERS", StringComparison.OrdinalIgnoreCase)
        ' The year panel appears only when history or a sales trend is used and the mode is
        ' SPECIFIC; for example, ALL_CUSTOMERS with historical NO and mode SPECIFIC keeps it
        ' hidden.
        pnlYears.Visible = (includeHistorical OrElse usesSalesTrend) AndAlso String.Equals(ddlYearSelectionMode.SelectedValue, "SPECIFIC", StringComparison.OrdinalIgnoreCase)
    End Sub

    Private Sub BindReport()
        ' Checked items are read whether or not their panel is visible, so earlier selections are
        ' still passed to the service.
        Dim customerIds As List(Of Integer) = GetSelectedValues(cblCustomers)
        Dim years As List(Of Integer) = GetSelectedValues(cblYears)

        If String.Equals(ddlForecastCriteria.SelectedValue, "SELECTED_CUSTOMERS", StringComparison.OrdinalIgnoreCase) AndAlso customerIds.Count = 0 Then
            lblMessage.CssClass = "status-message status-error"
            lblMessage.Text = "Select at least one customer for selected customer forecast."
            gvForecast.DataSource = New List(Of SalesForecastReportRecord)()
            gvForecast.DataBind()
            litForecastTotal.Text = "0.00"
            litAverageForecast.Text = "0.00"
            litHistoricalSupport.Text = ResolveHistoricalSupportLabel()
            Return
        End If

        ' This check reads pnlYears.Visible, so SyncFilterState must have run first in this
        ' request.
        If pnlYears.Visible AndAlso String.Equals(ddlYearSelectionMode.SelectedValue, "SPECIFIC", StringComparison.OrdinalIgnoreCase) AndAlso years.Count = 0 Then
            lblMessage.CssClass = "status-message status-error"
            lblMessage.Text = "Select at least one historical year."
            gvForecast.DataSource = New List(Of SalesForecastReportRecord)()
            gvForecast.DataBind()
            litForecastTotal.Text = "0.00"
            litAverageForecast.Text = "0.00"
            litHistoricalSupport.Text = "0"
            Return
        End If

        ' Only the text is cleared; the error CSS class stays on the label but shows nothing.
        lblMessage.Text = String.Empty

        Dim records As List(Of SalesForecastReportRecord) = _service.GetSalesForecast( _
            CurrentUser, _
            ddlForecastCriteria.SelectedValue, _
            customerIds, _
            String.Equals(ddlIncludeHistorical.SelectedValue, "YES", StringComparison.OrdinalIgnoreCase), _
            ddlYearSelectionMode.SelectedValue, _
            years _
        )
        ' N2 with the invariant culture gives, for example, 1234.5 as "1,234.50".
        litForecastTotal.Text = records.Sum(Function(item) item.ForecastSaleAmount).ToString("N2", CultureInfo.InvariantCulture)
        ' Average throws on an empty sequence, so an empty result shows "0.00" instead.
        litAverageForecast.Text = If(records.Count = 0, "0.00", records.Average(Function(item) item.ForecastSaleAmount).ToString("N2", CultureInfo.InvariantCulture))
        litHistoricalSupport.Text = ResolveHistoricalSupportLabel()

        gvForecast.DataSource = records
        gvForecast.DataBind()

        ' FooterRow is Nothing when the grid does not show a footer; otherwise the first two cells
        ' get the label and the total.
        If gvForecast.FooterRow IsNot Nothing Then
            gvForecast.FooterRow.CssClass = "grid-footer-row"
            gvForecast.FooterRow.Cells(0).Text = "Total"
            gvForecast.FooterRow.Cells(1).Text = records.Sum(Function(item) item.ForecastSaleAmount).ToString("N2", CultureInfo.InvariantCulture)
        End If
    End Sub

    ''' <summary>
    ''' Shows "All Years" in ALL mode and otherwise the number of checked years, for example "2" for
    ''' two years. Panel visibility is not considered.
    ''' </summary>
    Private Function ResolveHistoricalSupportLabel() As String
        If String.Equals(ddlYearSelectionMode.SelectedValue, "ALL", StringComparison.OrdinalIgnoreCase) Then
            Return "All Years"
        End If

        Dim selectedYears As List(Of Integer) = GetSelectedValues(cblYears)
        If selectedYears.Count = 0 Then
            Return "0"
        End If

        Return selectedYears.Count.ToString("N0", CultureInfo.InvariantCulture)
    End Function

    Private Shared Function GetSelectedValues(ByVal list As CheckBoxList) As List(Of Integer)
        ' Convert.ToInt32 throws on a non-numeric value; the values here come from integers
        ' written with the invariant culture.
        Return list.Items.Cast(Of ListItem)().Where(Function(item) item.Selected).Select(Function(item) Convert.ToInt32(item.Value, CultureInfo.InvariantCulture)).ToList()
    End Function
End Class
