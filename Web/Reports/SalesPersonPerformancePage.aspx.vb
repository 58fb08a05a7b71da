' Shows a per-salesperson performance grid filtered by a date range and an optional salesperson.
' On first load it fills the salesperson list, sets the range to the last 30 days and binds the
' grid. The Load and Clear buttons rebind from whatever the filter controls hold. Filter text is
' parsed into nullable values, so blank or invalid input sends Nothing to the reporting service,
' and the footer totals the returned rows.
Imports System.Globalization
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class Reports_SalesPersonPerformancePage
    Inherits AuthenticatedPage

    Private ReadOnly _reportingService As New ReportingService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return {"SALESPERSON_PERFORMANCE_REPORT_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Title = "Staff Performance Report"

        If Not IsPostBack Then
            ' Filling the list first gives the dropdown its "All" item at index 0, whose empty
            ' value becomes no salesperson filter in BindGrid.
            BindFilters()
            txtFromDate.Text = DateTime.Today.AddDays(-30).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            txtToDate.Text = DateTime.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            BindGrid()
        End If
    End Sub

    Protected Sub btnLoad_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnLoad.Click
        BindGrid()
    End Sub

    Protected Sub btnClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClear.Click
        txtFromDate.Text = String.Empty
        txtToDate.Text = String.Empty
        ' Index 0 is the "All salespersons" item, and the emptied dates parse to Nothing, so the
        ' rebind runs with no filters at all.
        ddlSalesPerson.SelectedIndex = 0
        BindGrid()
    End Sub

    Private Sub BindFilters()
        ddlSalesPerson.Items.Clear()
        ddlSalesPerson.Items.Add(New ListItem("All salespersons", String.Empty))

        For Each item As LookupItemRecord In _reportingService.GetSalesPersonOptions(CurrentUser)
            ddlSalesPerson.Items.Add(New ListItem(item.Name, item.Id.ToString(CultureInfo.InvariantCulture)))
        Next
    End Sub

    Private Sub BindGrid()
        Dim rows As List(Of SalesPersonPerformanceRecord) = _reportingService.GetSalesPersonPerformance(CurrentUser, ParseDate(txtFromDate.Text), ParseDate(txtToDate.Text), ParseInt(ddlSalesPerson.SelectedValue))
        gvSalesPersons.DataSource = rows
        gvSalesPersons.DataBind()

        ' The totals are written only when the grid has created a footer row.
        If gvSalesPersons.FooterRow IsNot Nothing Then
            gvSalesPersons.FooterRow.CssClass = "grid-footer-row"
            gvSalesPersons.FooterRow.Cells(0).Text = String.Empty
            gvSalesPersons.FooterRow.Cells(1).Text = "Subtotal"
            ' Counts 3 and 4 give "7", and sales of 1200.5 and 800 give "2,000.50" with invariant
            ' N2 formatting.
            gvSalesPersons.FooterRow.Cells(2).Text = rows.Sum(Function(item) item.InvoiceCount).ToString("N0", CultureInfo.InvariantCulture)
            gvSalesPersons.FooterRow.Cells(3).Text = rows.Sum(Function(item) item.SalesAmount).ToString("N2", CultureInfo.InvariantCulture)
            gvSalesPersons.FooterRow.Cells(4).Text = String.Empty
            gvSalesPersons.FooterRow.Cells(5).Text = rows.Sum(Function(item) item.DiscountAmount).ToString("N2", CultureInfo.InvariantCulture)
        End If
    End Sub

    Private Shared Function ParseDate(ByVal value As String) As DateTime?
        Dim result As DateTime
        ' The yyyy-MM-dd defaults parse back under the invariant culture, while empty or
        ' unreadable text yields Nothing, meaning an open bound.
        If DateTime.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.None, result) Then
            Return result
        End If

        Return Nothing
    End Function

    Private Shared Function ParseInt(ByVal value As String) As Integer?
        Dim result As Integer
        ' "12" gives 12, while "", "0" and negative numbers give Nothing, so only positive ids act
        ' as a filter.
        If Integer.TryParse(value, NumberStyles.Integer, CultureInfo.InvariantCulture, result) AndAlso result > 0 Then
            Return result
        End If

        Return Nothing
    End Function
End Class
