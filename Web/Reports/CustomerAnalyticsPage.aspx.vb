' Renders a permission-gated customer analytics report that can be filtered by date range, sales
' user and customer. On first load it fills the dropdowns, defaults the range to the last thirty
' days and renders once. The Load and Clear buttons render again from whatever the controls hold.
' BindReport turns the control values into nullable filters through ParseDate and ParseInt, asks
' the reporting service for summary counts and per-customer rows, then writes the literals, grid
' and footer subtotals.
Imports System.Web.UI.WebControls

Partial Public Class Reports_CustomerAnalyticsPage
    Inherits AuthenticatedPage

    ''' <summary>
    ''' Created once per page instance in the constructor and used by both BindFilters and
    ''' BindReport.
    ''' </summary>
    Private ReadOnly _reportingService As ReportingService

    'Constructor initializes reporting service.
    Public Sub New()
        _reportingService = New ReportingService()
    End Sub

    'Customer analytics requires dedicated permission.
    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return New String() {"CUSTOMER_ANALYTICS_REPORT_VIEW"}
        End Get
    End Property

    'Page_Load initializes the report context and defaults.
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Title = "Customer Analytics Report"

        ' BindFilters must run before BindReport so each dropdown already has its placeholder at
        ' index 0. On postbacks the filters come from the posted control values instead of these
        ' defaults.
        If Not IsPostBack Then
            BindFilters()

            ' Both dates are written as yyyy-MM-dd with the invariant culture, so ParseDate reads
            ' them back exactly. For example, the range runs from thirty days before today up to
            ' today.
            txtFromDate.Text = Date.Today.AddDays(-30).ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
            txtToDate.Text = Date.Today.ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)

            BindReport()
        End If
    End Sub

    'btnLoad_Click reruns the report with the current filters.
    Protected Sub btnLoad_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnLoad.Click
        BindReport()
    End Sub

    'btnClear_Click resets filters and reruns the report.
    Protected Sub btnClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClear.Click
        ' Empty date text parses to Nothing, so neither bound is passed. Index 0 is the
        ' placeholder with an empty value, which ParseInt also turns into Nothing.
        txtFromDate.Text = String.Empty
        txtToDate.Text = String.Empty
        ddlUser.SelectedIndex = 0
        ddlCustomer.SelectedIndex = 0
        BindReport()
    End Sub

    'BindFilters loads sales users and customers into the filter dropdowns.
    Private Sub BindFilters()
        BindLookup(ddlUser, _reportingService.GetSalesUserOptions(CurrentUser), "All users")
        BindLookup(ddlCustomer, _reportingService.GetCustomerOptions(CurrentUser), "All customers")
    End Sub

    'BindReport renders the customer analytics report.
    Private Sub BindReport()
        ' Both service calls parse the same controls in the same argument order (customer, then
        ' user), so the summary and the grid always share one filter set.
        Dim snapshot As CustomerAnalyticsSnapshotRecord = _reportingService.GetCustomerAnalyticsSnapshot(
            CurrentUser,
            ParseDate(txtFromDate.Text),
            ParseDate(txtToDate.Text),
            ParseInt(ddlCustomer.SelectedValue),
            ParseInt(ddlUser.SelectedValue))

        Dim rows As List(Of CustomerAnalyticsCustomerRecord) = _reportingService.GetCustomerAnalyticsCustomers(
            CurrentUser,
            ParseDate(txtFromDate.Text),
            ParseDate(txtToDate.Text),
            ParseInt(ddlCustomer.SelectedValue),
            ParseInt(ddlUser.SelectedValue),
            False)

        litUniqueCustomers.Text = snapshot.UniqueCustomerCount.ToString("N0", Globalization.CultureInfo.InvariantCulture)
        litNewCustomers.Text = snapshot.NewCustomerCount.ToString("N0", Globalization.CultureInfo.InvariantCulture)
        litRepeatCustomers.Text = snapshot.RepeatCustomerCount.ToString("N0", Globalization.CultureInfo.InvariantCulture)
        litAverageOrder.Text = snapshot.AverageOrderValue.ToString("N2", Globalization.CultureInfo.InvariantCulture)

        gvCustomers.DataSource = rows
        gvCustomers.DataBind()

        ' The footer row can be missing, and this check guards the cell writes below. The writes
        ' assume at least seven grid columns. Sum over an empty list gives 0, so the subtotals
        ' show 0 and 0.00.
        If gvCustomers.FooterRow IsNot Nothing Then
            gvCustomers.FooterRow.CssClass = "grid-footer-row"
            gvCustomers.FooterRow.Cells(0).Text = "Subtotal"
            gvCustomers.FooterRow.Cells(1).Text = String.Empty
            gvCustomers.FooterRow.Cells(2).Text = rows.Sum(Function(item) item.InvoiceCount).ToString("N0", Globalization.CultureInfo.InvariantCulture)
            gvCustomers.FooterRow.Cells(3).Text = rows.Sum(Function(item) item.TotalSpending).ToString("N2", Globalization.CultureInfo.InvariantCulture)
            gvCustomers.FooterRow.Cells(4).Text = String.Empty
            gvCustomers.FooterRow.Cells(5).Text = String.Empty
            gvCustomers.FooterRow.Cells(6).Text = String.Empty
        End If
    End Sub

    'BindLookup replaces a list control's items with a placeholder and mapped values.
    Private Shared Sub BindLookup(ByVal dropdown As DropDownList, ByVal items As IEnumerable(Of LookupItemRecord), ByVal prompt As String)
        dropdown.Items.Clear()
        ' The placeholder gets an empty value so that choosing it means no filter once ParseInt
        ' reads it.
        dropdown.Items.Add(New ListItem(prompt, String.Empty))

        For Each item As LookupItemRecord In items
            dropdown.Items.Add(New ListItem(item.Name, item.Id.ToString(Globalization.CultureInfo.InvariantCulture)))
        Next
    End Sub

    'ParseDate converts a text field value into a nullable date.
    Private Shared Function ParseDate(ByVal value As String) As Date?
        Dim parsedDate As Date
        ' Text that is empty or does not parse returns Nothing rather than throwing.
        If Date.TryParse(value, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, parsedDate) Then
            Return parsedDate
        End If

        Return Nothing
    End Function

    'ParseInt converts a dropdown value into a nullable integer.
    Private Shared Function ParseInt(ByVal value As String) As Integer?
        Dim parsedValue As Integer
        ' Only positive values count as a filter. For example, "42" gives 42, while "0", "-3" or
        ' the empty placeholder value give Nothing.
        If Integer.TryParse(value, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture, parsedValue) AndAlso parsedValue > 0 Then
            Return parsedValue
        End If

        Return Nothing
    End Function
End Class
