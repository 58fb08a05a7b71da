Imports System.Collections.Generic
Imports System.Globalization
Imports System.Linq

Partial Public Class Reports_HourlySalesReportPage
    Inherits AuthenticatedPage

    Protected WithEvents txtFromDate As TextBox
    Protected WithEvents txtToDate As TextBox
    Protected WithEvents ddlUser As DropDownList
    Protected WithEvents btnSearch As Button
    Protected WithEvents btnClear As Button
    Protected WithEvents lblMessage As Label
    Protected WithEvents gvHourlySales As GridView

    Private ReadOnly _service As New ReportingService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return New String() {"HOURLY_SALES_REPORT_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Title = "Hourly Sales Report"
        If Not IsPostBack Then
            ' The empty value fails Integer.TryParse in BindGrid, so "All users" sends Nothing and
            ' no user filter.
            ddlUser.Items.Add(New ListItem("All users", String.Empty))
            For Each item In _service.GetSalesUserOptions(CurrentUser)
                ddlUser.Items.Add(New ListItem(item.Name, item.Id.ToString(CultureInfo.InvariantCulture)))
            Next
            ' The dates are set after the user list is filled and before BindGrid, so the first
            ' grid already uses the 30-day default.
            txtFromDate.Text = Date.Today.AddDays(-30).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            txtToDate.Text = Date.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            BindGrid()
        End If
    End Sub

    Protected Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        BindGrid()
    End Sub

    Protected Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        txtFromDate.Text = String.Empty
        txtToDate.Text = String.Empty
        ' Index 0 is the "All users" entry added first in Page_Load.
        ddlUser.SelectedIndex = 0
        BindGrid()
    End Sub

    Private Sub BindGrid()
        Dim loginId As Integer
        ' CType makes the If typed Integer?, so a failed parse passes Nothing rather than 0; a
        ' user id of 0 would instead be a real filter value.
        Dim rows As List(Of HourlySalesReportRecord) = _service.GetHourlySalesReport(CurrentUser, ParseDate(txtFromDate.Text), ParseDate(txtToDate.Text), If(Integer.TryParse(ddlUser.SelectedValue, loginId), loginId, CType(Nothing, Integer?)))
        gvHourlySales.DataSource = rows
        gvHourlySales.DataBind()

        If gvHourlySales.FooterRow Is Nothing Then Exit Sub
        gvHourlySales.FooterRow.Cells(0).Text = "Total"
        ' "N0" shows the transaction count with no decimals, so 1234 is shown as "1,234".
        gvHourlySales.FooterRow.Cells(1).Text = rows.Sum(Function(item) item.TransactionCount).ToString("N0", CultureInfo.InvariantCulture)
        gvHourlySales.FooterRow.Cells(2).Text = rows.Sum(Function(item) item.SalesAmount).ToString("N2", CultureInfo.InvariantCulture)
    End Sub

    Private Shared Function ParseDate(value As String) As Date?
        Dim parsed As Date
        If Date.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.None, parsed) Then Return parsed
        Return Nothing
    End Function
End Class
