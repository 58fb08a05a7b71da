' Shows a profit-and-loss summary as a grid of name/value rows, for users who hold the
' reports-view permission. On first load it sets a 30-day default range and binds the grid. Search
' rebinds with the current inputs, and Clear empties all filters and then rebinds. Every bind
' parses the date boxes into nullable dates and asks the reporting service for one record for the
' current user.
Imports System.Collections.Generic
Imports System.Globalization
Imports System.Web.UI.WebControls

Partial Public Class Reports_ProfitLossPage
    Inherits AuthenticatedPage

    Protected WithEvents txtFromDate As TextBox
    Protected WithEvents txtToDate As TextBox
    Protected WithEvents txtSearch As TextBox
    Protected WithEvents btnSearch As Button
    Protected WithEvents btnClear As Button
    Protected WithEvents lblMessage As Label
    Protected WithEvents gvProfitLoss As GridView

    Private ReadOnly _service As New ReportingService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return New String() {"REPORTS_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Title = "Profit and Loss"
        If Not IsPostBack Then
            ' The invariant "yyyy-MM-dd" format lets ParseDate read these defaults back the same
            ' way on every server culture.
            txtFromDate.Text = Date.Today.AddDays(-30).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            txtToDate.Text = Date.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            BindGrid()
        End If
    End Sub

    Protected Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        BindGrid()
    End Sub

    Protected Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        ' With both boxes empty, ParseDate returns Nothing for each, so the report is requested
        ' with no date bounds.
        txtFromDate.Text = String.Empty
        txtToDate.Text = String.Empty
        txtSearch.Text = String.Empty
        BindGrid()
    End Sub

    Private Sub BindGrid()
        Dim item As ProfitLossReportRecord = _service.GetProfitLossReport(CurrentUser, ParseDate(txtFromDate.Text), ParseDate(txtToDate.Text), txtSearch.Text)
        ' The record is split into seven fixed-order rows, so the grid lists metrics vertically
        ' rather than as columns.
        Dim data As New List(Of Object) From {
            New With {.MetricName = "Sales", .MetricValue = item.SalesAmount},
            New With {.MetricName = "Sales Return", .MetricValue = item.SalesReturnAmount},
            New With {.MetricName = "Net Sales", .MetricValue = item.NetSalesAmount},
            New With {.MetricName = "Cost of Goods Sold", .MetricValue = item.CostOfGoodsSold},
            New With {.MetricName = "Gross Profit", .MetricValue = item.GrossProfitAmount},
            New With {.MetricName = "Expenses", .MetricValue = item.ExpenseAmount},
            New With {.MetricName = "Net Profit", .MetricValue = item.NetProfitAmount}
        }
        gvProfitLoss.DataSource = data
        gvProfitLoss.DataBind()
    End Sub

    Private Shared Function ParseDate(value As String) As Date?
        Dim parsed As Date
        If Date.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.None, parsed) Then
            Return parsed
        End If
        ' Empty or unparseable text, such as "abc", becomes Nothing instead of raising an error.
        Return Nothing
    End Function
End Class
