' Shows an inventory movement report for the signed-in user, filtered by a date range, a product
' group and search text. On first load it fills the group list, sets the range to the last 30 days
' and binds the grid. The load button rebinds with the current filters, and the clear button
' empties them before rebinding. Each bind sends the parsed filters and the current user to the
' reporting service, binds the returned records, and writes per-column quantity totals into the
' grid footer. Dates that fail to parse and group ids that are not positive are sent as Nothing.
Imports System.Collections.Generic
Imports System.Globalization
Imports System.Web.UI.WebControls

Public Class Reports_InventoryMovementReportPage
    Inherits AuthenticatedPage

    Private ReadOnly _reportingService As New ReportingService()
    Private ReadOnly _productCatalogService As New ProductCatalogService()

    Protected ReadOnly Property Profile As System.Web.Profile.DefaultProfile
        Get
            Return DirectCast(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance As ASP._global_asax
        Get
            Return DirectCast(Context.ApplicationInstance, ASP._global_asax)
        End Get
    End Property

    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return New String() {"INVENTORY_MOVEMENT_REPORT_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Title = "Inventory Movement Report"
        ' Defaults are set only on the first request, so a postback keeps the filter values the
        ' user entered.
        If Not IsPostBack Then
            BindFilters()
            ' The invariant yyyy-MM-dd format matches what ParseDate reads back, whatever the
            ' server culture is.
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
        ' Index 0 is the "All categories" item that BindFilters always adds first.
        ddlCategory.SelectedIndex = 0
        BindGrid()
    End Sub

    Private Sub BindFilters()
        ddlCategory.Items.Clear()
        ' The empty value makes ParseInt return Nothing, so no group filter is applied.
        ddlCategory.Items.Add(New ListItem("All categories", String.Empty))

        For Each group In _productCatalogService.GetGroups(CurrentUser)
            ddlCategory.Items.Add(New ListItem(group.Name, group.Id.ToString(CultureInfo.InvariantCulture)))
        Next
    End Sub

    Private Sub BindGrid()
        Dim records = _reportingService.GetInventoryMovementReport(
            CurrentUser,
            ParseDate(txtFromDate.Text),
            ParseDate(txtToDate.Text),
            ParseInt(ddlCategory.SelectedValue),
            txtSearch.Text)

        gvMovement.DataSource = records
        gvMovement.DataBind()

        ' The footer only exists when the grid creates one, so the totals are skipped otherwise.
        If gvMovement.FooterRow IsNot Nothing Then
            gvMovement.FooterRow.CssClass = "grid-footer-row"
            gvMovement.FooterRow.Cells(0).Text = "Subtotal"
            gvMovement.FooterRow.Cells(1).Text = String.Empty
            gvMovement.FooterRow.Cells(2).Text = String.Empty
            gvMovement.FooterRow.Cells(3).Text = String.Empty
            ' Each column's sum is computed independently over records. Cell indexes 4 to 10 must
            ' match the order of the grid's quantity columns, so reordering columns means changing
            ' these indexes too.
            gvMovement.FooterRow.Cells(4).Text = records.Sum(Function(item) item.OpeningStockQty).ToString("N2", CultureInfo.InvariantCulture)
            ' N2 with the invariant culture writes a sum of 1234.5 as "1,234.50" on every server.
            gvMovement.FooterRow.Cells(5).Text = records.Sum(Function(item) item.StockInQty).ToString("N2", CultureInfo.InvariantCulture)
            gvMovement.FooterRow.Cells(6).Text = records.Sum(Function(item) item.StockOutQty).ToString("N2", CultureInfo.InvariantCulture)
            gvMovement.FooterRow.Cells(7).Text = records.Sum(Function(item) item.SoldQty).ToString("N2", CultureInfo.InvariantCulture)
            gvMovement.FooterRow.Cells(8).Text = records.Sum(Function(item) item.BonusQty).ToString("N2", CultureInfo.InvariantCulture)
            gvMovement.FooterRow.Cells(9).Text = records.Sum(Function(item) item.AdjustedQty).ToString("N2", CultureInfo.InvariantCulture)
            gvMovement.FooterRow.Cells(10).Text = records.Sum(Function(item) item.ClosingStockQty).ToString("N2", CultureInfo.InvariantCulture)
        End If
    End Sub

    Private Shared Function ParseDate(value As String) As Date?
        Dim parsed As Date
        ' Empty or malformed text, such as the empty box left after Clear, returns Nothing and
        ' leaves that end of the range open.
        If Date.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.None, parsed) Then
            Return parsed
        End If

        Return Nothing
    End Function

    Private Shared Function ParseInt(value As String) As Integer?
        Dim parsed As Integer
        ' Zero, negative and non-numeric values all count as no group filter.
        If Integer.TryParse(value, NumberStyles.Integer, CultureInfo.InvariantCulture, parsed) AndAlso parsed > 0 Then
            Return parsed
        End If

        Return Nothing
    End Function
End Class
