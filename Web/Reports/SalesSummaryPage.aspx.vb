' Shows a sales summary report with filter dropdowns, a date range, headline totals and a trend
' grid. On the first request the page fills the dropdowns, defaults the range to the last 30 days
' and binds the report. The Load and Clear buttons rebind with the current or reset filters.
' BindReport turns blank or invalid filter values into Nothing and asks the reporting service for
' both a snapshot and a trend series with the same filters, so the totals and the grid describe
' the same sales. BindFilters must run before any reset, because the Clear button relies on index
' 0 being the "All" prompt.
Imports System
Imports System.Collections.Generic
Imports System.Globalization
Imports System.Linq
Imports System.Web.UI.WebControls

Partial Class Reports_SalesSummaryPage
    Inherits AuthenticatedPage

    ''' <summary>
    ''' A new service instance is created for each page request and shared by all of the page's
    ''' methods.
    ''' </summary>
    Private ReadOnly _reportingService As New ReportingService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return New String() {"SALES_SUMMARY_REPORT_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Title = "Sales Summary Report"

        ' Binding only on the first request keeps the user's filter choices from being overwritten
        ' on postback.
        If Not IsPostBack Then
            BindFilters()
            ' The yyyy-MM-dd invariant format round-trips through ParseDate, which also uses the
            ' invariant culture.
            txtFromDate.Text = Date.Today.AddDays(-30).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            txtToDate.Text = Date.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            BindReport()
        End If
    End Sub

    Protected Sub btnLoad_Click(sender As Object, e As EventArgs) Handles btnLoad.Click
        BindReport()
    End Sub

    Protected Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        ' Empty dates parse to Nothing, so clearing requests the report with no date bounds rather
        ' than restoring the 30-day default.
        txtFromDate.Text = String.Empty
        txtToDate.Text = String.Empty
        ' Index 0 is the prompt item with an empty value, which ParseInt maps to Nothing, meaning
        ' no filter.
        ddlUser.SelectedIndex = 0
        ddlCustomer.SelectedIndex = 0
        ddlPaymentMethod.SelectedIndex = 0
        ddlTrendMode.SelectedValue = "day"
        BindReport()
    End Sub

    Private Sub BindFilters()
        BindLookup(ddlUser, _reportingService.GetSalesUserOptions(CurrentUser), "All users")
        BindLookup(ddlCustomer, _reportingService.GetCustomerOptions(CurrentUser), "All customers")
        BindLookup(ddlPaymentMethod, _reportingService.GetPaymentMethodOptions(CurrentUser), "All payment methods")

        ddlTrendMode.Items.Clear()
        ddlTrendMode.Items.Add(New ListItem("Daily", "day"))
        ddlTrendMode.Items.Add(New ListItem("Weekly", "week"))
        ddlTrendMode.Items.Add(New ListItem("Monthly", "month"))
    End Sub

    Private Sub BindReport()
        Dim salesUserId = ParseInt(ddlUser.SelectedValue)
        Dim customerId = ParseInt(ddlCustomer.SelectedValue)
        Dim paymentMethodId = ParseInt(ddlPaymentMethod.SelectedValue)
        Dim summary = _reportingService.GetSalesSummarySnapshot(CurrentUser, ParseDate(txtFromDate.Text), ParseDate(txtToDate.Text), salesUserId, customerId, paymentMethodId)
        Dim trendRows = _reportingService.GetSalesSummaryTrend(CurrentUser, ParseDate(txtFromDate.Text), ParseDate(txtToDate.Text), salesUserId, customerId, paymentMethodId, ddlTrendMode.SelectedValue)

        litTotalSales.Text = summary.TotalSalesAmount.ToString("N2", CultureInfo.InvariantCulture)
        litTotalInvoices.Text = summary.InvoiceCount.ToString("N0", CultureInfo.InvariantCulture)
        litAverageBill.Text = summary.AverageBillAmount.ToString("N2", CultureInfo.InvariantCulture)
        litGrossSales.Text = summary.GrossSalesAmount.ToString("N2", CultureInfo.InvariantCulture)
        litDiscounts.Text = summary.DiscountAmount.ToString("N2", CultureInfo.InvariantCulture)
        litTax.Text = summary.TaxAmount.ToString("N2", CultureInfo.InvariantCulture)

        gvTrend.DataSource = trendRows
        gvTrend.DataBind()

        ' The footer sums are taken from trendRows, not from the grid cells, and an empty series
        ' sums to 0. The cell indices must match the grid's column order.
        If gvTrend.FooterRow IsNot Nothing Then
            gvTrend.FooterRow.CssClass = "grid-footer-row"
            gvTrend.FooterRow.Cells(0).Text = "Subtotal"
            gvTrend.FooterRow.Cells(1).Text = trendRows.Sum(Function(item) item.InvoiceCount).ToString("N0", CultureInfo.InvariantCulture)
            gvTrend.FooterRow.Cells(2).Text = trendRows.Sum(Function(item) item.GrossSalesAmount).ToString("N2", CultureInfo.InvariantCulture)
            gvTrend.FooterRow.Cells(3).Text = trendRows.Sum(Function(item) item.DiscountAmount).ToString("N2", CultureInfo.InvariantCulture)
            gvTrend.FooterRow.Cells(4).Text = trendRows.Sum(Function(item) item.NetSalesAmount).ToString("N2", CultureInfo.InvariantCulture)
            gvTrend.FooterRow.Cells(5).Text = trendRows.Sum(Function(item) item.TaxAmount).ToString("N2", CultureInfo.InvariantCulture)
        End If
    End Sub

    Private Shared Sub BindLookup(dropdown As DropDownList, items As IEnumerable(Of LookupItemRecord), prompt As String)
        dropdown.Items.Clear()
        ' The prompt's empty value makes ParseInt return Nothing, so selecting "All" applies no
        ' filter.
        dropdown.Items.Add(New ListItem(prompt, String.Empty))

        For Each item In items
            dropdown.Items.Add(New ListItem(item.Name, item.Id.ToString(CultureInfo.InvariantCulture)))
        Next
    End Sub

    Private Shared Function ParseDate(value As String) As Date?
        Dim parsed As Date
        ' Empty or unparsable text returns Nothing, so the service receives no bound for that end
        ' of the range.
        If Date.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.None, parsed) Then
            Return parsed
        End If

        Return Nothing
    End Function

    Private Shared Function ParseInt(value As String) As Integer?
        Dim parsed As Integer
        ' Non-numeric, zero and negative values all become Nothing. For example, "7" gives 7,
        ' while "0" and "" give Nothing.
        If Integer.TryParse(value, NumberStyles.Integer, CultureInfo.InvariantCulture, parsed) AndAlso parsed > 0 Then
            Return parsed
        End If

        Return Nothing
    End Function
End Class
