Imports System.Collections.Generic
Imports System.Globalization
Imports System.Linq

Partial Public Class Reports_InventorySalesAnalysisPage
    Inherits AuthenticatedPage

    Protected WithEvents txtFromDate As TextBox
    Protected WithEvents txtToDate As TextBox
    Protected WithEvents ddlCategory As DropDownList
    Protected WithEvents txtSearch As TextBox
    Protected WithEvents btnLoad As Button
    Protected WithEvents btnClear As Button
    Protected WithEvents lblMessage As Label
    Protected WithEvents gvAnalysis As GridView

    Private ReadOnly _reportingService As New ReportingService()
    Private ReadOnly _productCatalogService As New ProductCatalogService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return New String() {"REPORTS_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Title = "Inventory Sales Analysis"
        If Not IsPostBack Then
            ' BindFilters runs before BindGrid so that ddlCategory already holds the "All
            ' categories" entry when its SelectedValue is read.
            BindFilters()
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
        ' Index 0 is the "All categories" entry, whose empty value ParseInt turns into Nothing.
        ddlCategory.SelectedIndex = 0
        BindGrid()
    End Sub

    Private Sub BindFilters()
        ' Clearing first means a second call does not duplicate the category entries.
        ddlCategory.Items.Clear()
        ddlCategory.Items.Add(New ListItem("All categories", String.Empty))
        For Each group In _productCatalogService.GetGroups(CurrentUser)
            ddlCategory.Items.Add(New ListItem(group.Name, group.Id.ToString(CultureInfo.InvariantCulture)))
        Next
    End Sub

    Private Sub BindGrid()
        ' The date and category filters are each Nothing when their text does not parse, which
        ' leaves that filter unapplied.
        Dim records = _reportingService.GetInventorySalesAnalysisReport(CurrentUser, ParseDate(txtFromDate.Text), ParseDate(txtToDate.Text), ParseInt(ddlCategory.SelectedValue), txtSearch.Text)
        gvAnalysis.DataSource = records
        gvAnalysis.DataBind()

        ' The footer is written only when the grid has a footer row.
        If gvAnalysis.FooterRow Is Nothing Then Exit Sub
        gvAnalysis.FooterRow.CssClass = "grid-footer-row"
        gvAnalysis.FooterRow.Cells(0).Text = "Subtotal"
        ' Cells 5 to 17 follow the order of the grid's quantity and value columns.
        Dim totals As Func(Of InventorySalesAnalysisReportRecord, Decimal)() = {
            Function(item) item.OpeningQty, Function(item) item.PurchaseQty, Function(item) item.PurchaseReturnQty,
            Function(item) item.GoodsAvailableQty, Function(item) item.SaleQty, Function(item) item.SaleReturnQty,
            Function(item) item.NetSaleQty, Function(item) item.BonusQty, Function(item) item.NetSaleValue,
            Function(item) item.TodaySaleValue, Function(item) item.ClosingQty, Function(item) item.ClosingQtyCostValue,
            Function(item) item.ClosingQtySaleValue}
        ' Cell index is 5 plus the delegate's position, so i = 0 writes OpeningQty to cell 5 and i
        ' = 12 writes ClosingQtySaleValue to cell 17; adding or moving a grid column means
        ' updating this array to match.
        For i As Integer = 0 To totals.Length - 1
            ' Quantities and values both use "N2", so a quantity total of 12 is shown as "12.00".
            gvAnalysis.FooterRow.Cells(5 + i).Text = records.Sum(totals(i)).ToString("N2", CultureInfo.InvariantCulture)
        Next
    End Sub

    Private Shared Function ParseDate(value As String) As Date?
        Dim parsed As Date
        If Date.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.None, parsed) Then Return parsed
        Return Nothing
    End Function

    Private Shared Function ParseInt(value As String) As Integer?
        Dim parsed As Integer
        ' The "All categories" entry's empty value means no category filter.
        If Integer.TryParse(value, NumberStyles.Integer, CultureInfo.InvariantCulture, parsed) AndAlso parsed > 0 Then Return parsed
        ' Zero, negative and non-numeric values also end here, so each of them means no category
        ' filter.
        Return Nothing
    End Function
End Class
