' Shows per-investor share records filtered by an optional date range and search text, and
' declares REPORTS_VIEW as its required permission key. The first load, search and clear all
' refresh the view through BindGrid. BindGrid parses the date boxes, queries the reporting
' service, binds the grid, and then fills the net profit label, the print-header labels and the
' footer subtotals. Clear empties all three filter boxes before rebinding, so it shows the
' unfiltered report.
Partial Public Class Reports_InvestorShareReportPage
    Inherits AuthenticatedPage

    Private ReadOnly _service As New ReportingService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return New String() {"REPORTS_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Title = "Investor Share Report"

        ' On postbacks the button handlers do the binding, so a click does not query the service
        ' twice.
        If Not IsPostBack Then
            BindGrid()
        End If
    End Sub

    Protected Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        BindGrid()
    End Sub

    Protected Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        txtFromDate.Text = String.Empty
        txtToDate.Text = String.Empty
        txtSearch.Text = String.Empty
        BindGrid()
    End Sub

    Private Sub BindGrid()
        ' Blank or unparseable text becomes Nothing, which leaves that end of the range open.
        Dim fromDate As DateTime? = ParseDate(txtFromDate.Text)
        Dim toDate As DateTime? = ParseDate(txtToDate.Text)
        Dim data As List(Of InvestorShareReportRecord) = _service.GetInvestorShareReport(CurrentUser, fromDate, toDate, txtSearch.Text)
        gvInvestorShare.DataSource = data
        gvInvestorShare.DataBind()
        ' With no rows, net profit comes from the profit-and-loss report over the same dates, with
        ' the search text not passed. Otherwise it is read from the first record only.
        Dim netProfit As Decimal = If(data.Count = 0, _service.GetProfitLossReport(CurrentUser, fromDate, toDate, Nothing).NetProfitAmount, data(0).NetProfitAmount)
        lblNetProfit.Text = netProfit.ToString("N2", System.Globalization.CultureInfo.InvariantCulture)

        lblPrintFromDate.Text = FormatPrintDate(fromDate)
        lblPrintToDate.Text = FormatPrintDate(toDate)
        lblPrintNetProfit.Text = netProfit.ToString("N2", System.Globalization.CultureInfo.InvariantCulture)

        ' Footer cells follow the grid's column order, and column 3 stays blank. For example,
        ' shares of 40 and 60 percent give a subtotal of "100.00".
        If gvInvestorShare.FooterRow IsNot Nothing Then
            gvInvestorShare.FooterRow.CssClass = "grid-footer-row"
            gvInvestorShare.FooterRow.Cells(0).Text = "Subtotal"
            gvInvestorShare.FooterRow.Cells(1).Text = data.Sum(Function(item) item.InvestmentAmount).ToString("N2", System.Globalization.CultureInfo.InvariantCulture)
            gvInvestorShare.FooterRow.Cells(2).Text = data.Sum(Function(item) item.SharePercent).ToString("N2", System.Globalization.CultureInfo.InvariantCulture)
            gvInvestorShare.FooterRow.Cells(3).Text = String.Empty
            gvInvestorShare.FooterRow.Cells(4).Text = data.Sum(Function(item) item.ShareAmount).ToString("N2", System.Globalization.CultureInfo.InvariantCulture)
        End If
    End Sub

    Private Function ParseDate(value As String) As DateTime?
        Dim result As DateTime
        ' Parsing uses the current culture, and .Date drops any time part.
        If DateTime.TryParse(value, result) Then
            Return result.Date
        End If

        Return Nothing
    End Function

    Private Function FormatPrintDate(value As DateTime?) As String
        If Not value.HasValue Then
            Return "All dates"
        End If

        Return value.Value.ToString("dd-MMM-yyyy", System.Globalization.CultureInfo.InvariantCulture)
    End Function
End Class
