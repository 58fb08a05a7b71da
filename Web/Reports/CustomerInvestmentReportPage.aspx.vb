' Renders a customer investment analysis grid from filter controls, guarded by a required
' permission key. The first load fills the dropdowns, sets a 90-day date range and binds the
' report; the Load and Clear buttons rebind it on postback. BindReport turns the control values
' into nullable filters, passes them to the service, then writes the headline totals and the grid
' footer from the same records.
Imports System.Globalization
Imports System.Web.UI.WebControls

Public Class Reports_CustomerInvestmentReportPage
    Inherits AuthenticatedPage

    Private ReadOnly _service As New CustomerInvestmentService()

    ''' <summary>
    ''' The page declares this single key as the permission it requires.
    ''' </summary>
    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return {"CUSTOMER_INVESTMENT_REPORT_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Title = "Customer Investment Report"

        ' Postbacks keep the dropdown items and the typed dates, so only the Load and Clear
        ' handlers call BindReport again.
        If Not IsPostBack Then
            BindFilters()
            ' This is written as yyyy-MM-dd with the invariant culture, so ParseDate reads it back
            ' to the same date.
            txtFromDate.Text = Date.Today.AddDays(-90).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            txtToDate.Text = Date.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            BindReport()
        End If
    End Sub

    Protected Sub btnLoad_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnLoad.Click
        BindReport()
    End Sub

    Protected Sub btnClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClear.Click
        ' Empty dates make ParseDate return Nothing, so the service gets no date bounds at all
        ' rather than the default 90 days.
        txtFromDate.Text = String.Empty
        txtToDate.Text = String.Empty
        ' Index 0 is always the prompt item with an empty value, which ParseNullableInt turns into
        ' Nothing, meaning no filter.
        ddlCustomer.SelectedIndex = 0
        ddlInvestmentType.SelectedIndex = 0
        ddlBenchmark.SelectedIndex = 0
        BindReport()
    End Sub

    Private Sub BindFilters()
        BindLookup(ddlCustomer, _service.GetCustomerOptions(CurrentUser), "All customers")
        BindLookup(ddlBenchmark, _service.GetBenchmarkOptions(CurrentUser, True), "All benchmarks")

        ddlInvestmentType.Items.Clear()
        ' Unlike the id-based lists, the type value goes to the service as a raw string, so "All
        ' types" sends an empty string, not Nothing.
        ddlInvestmentType.Items.Add(New ListItem("All types", String.Empty))

        For Each item In _service.GetInvestmentTypes()
            ddlInvestmentType.Items.Add(New ListItem(item.Text, item.Value))
        Next
    End Sub

    Private Sub BindReport()
        Dim records = _service.GetAnalysis(
            CurrentUser,
            ParseDate(txtFromDate.Text),
            ParseDate(txtToDate.Text),
            ParseNullableInt(ddlCustomer.SelectedValue),
            ddlInvestmentType.SelectedValue,
            ParseNullableInt(ddlBenchmark.SelectedValue))

        litCustomerCount.Text = records.Count.ToString("N0", CultureInfo.InvariantCulture)
        ' Sum of an empty list is 0, but Average throws on an empty sequence, which is why every
        ' average is guarded by the Count = 0 check.
        litTotalInvestment.Text = records.Sum(Function(item) item.TotalInvestment).ToString("N2", CultureInfo.InvariantCulture)
        litTotalSales.Text = records.Sum(Function(item) item.TotalSales).ToString("N2", CultureInfo.InvariantCulture)
        ' This is an unweighted mean of per-row ratios: rows at 2x (100 invested, 200 sold) and 4x
        ' (1000, 4000) show 3.00x, not 4200/1100.
        litAverageRatio.Text = If(records.Count = 0, "0.00x", records.Average(Function(item) item.SalesToInvestmentRatio).ToString("N2", CultureInfo.InvariantCulture) & "x")

        gvAnalysis.DataSource = records
        gvAnalysis.DataBind()

        ' FooterRow is Nothing when the grid renders no footer, and the subtotal cells are then
        ' skipped.
        If gvAnalysis.FooterRow IsNot Nothing Then
            gvAnalysis.FooterRow.CssClass = "grid-footer-row"
            gvAnalysis.FooterRow.Cells(0).Text = "Subtotal"
            gvAnalysis.FooterRow.Cells(1).Text = String.Empty
            gvAnalysis.FooterRow.Cells(2).Text = records.Sum(Function(item) item.TotalInvestment).ToString("N2", CultureInfo.InvariantCulture)
            gvAnalysis.FooterRow.Cells(3).Text = records.Sum(Function(item) item.TotalSales).ToString("N2", CultureInfo.InvariantCulture)
            gvAnalysis.FooterRow.Cells(4).Text = If(records.Count = 0, "0.00x", records.Average(Function(item) item.SalesToInvestmentRatio).ToString("N2", CultureInfo.InvariantCulture) & "x")
            gvAnalysis.FooterRow.Cells(5).Text = records.Sum(Function(item) item.NetReturnValue).ToString("N2", CultureInfo.InvariantCulture)
            gvAnalysis.FooterRow.Cells(6).Text = records.Sum(Function(item) item.MonthlyTargetSalesAmount).ToString("N2", CultureInfo.InvariantCulture)
            gvAnalysis.FooterRow.Cells(7).Text = If(records.Count = 0, "0.00", records.Average(Function(item) item.AverageMonthlySalesAfterInvestment).ToString("N2", CultureInfo.InvariantCulture))
            gvAnalysis.FooterRow.Cells(8).Text = If(records.Count = 0, "0.00%", records.Average(Function(item) item.TargetVsActualSalesPercentage).ToString("N2", CultureInfo.InvariantCulture) & "%")
            gvAnalysis.FooterRow.Cells(9).Text = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' The prompt is inserted first with an empty value so index 0 always means no selection.
    ''' </summary>
    Private Shared Sub BindLookup(ByVal dropdown As DropDownList, ByVal items As IEnumerable(Of LookupItemRecord), ByVal prompt As String)
        dropdown.Items.Clear()
        dropdown.Items.Add(New ListItem(prompt, String.Empty))

        For Each item In items
            dropdown.Items.Add(New ListItem(item.Name, item.Id.ToString(CultureInfo.InvariantCulture)))
        Next
    End Sub

    Private Shared Function ParseDate(ByVal value As String) As Date?
        Dim parsed As Date
        If Date.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.None, parsed) Then
            Return parsed
        End If

        Return Nothing
    End Function

    Private Shared Function ParseNullableInt(ByVal value As String) As Integer?
        Dim parsed As Integer
        ' Zero, negative or non-numeric values, including the empty prompt value, all return
        ' Nothing, so an id of 0 never becomes a filter.
        If Integer.TryParse(value, NumberStyles.Integer, CultureInfo.InvariantCulture, parsed) AndAlso parsed > 0 Then
            Return parsed
        End If

        Return Nothing
    End Function
End Class
