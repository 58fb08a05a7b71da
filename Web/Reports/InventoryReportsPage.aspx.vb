' Shows an inventory report grid, filtered by search text and a mode dropdown, with a footer of
' column totals. The first load, Search and Clear each run BindGrid. BindGrid asks the reporting
' service for the current user's rows and rebuilds the footer every time. Postbacks skip the
' load-time bind, so the clicked button's handler does it.
Imports System.Globalization
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class Reports_InventoryReportsPage
    Inherits AuthenticatedPage
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' One service instance serves every bind in a page request.
    ''' </summary>
    Private ReadOnly _service As New ReportingService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return {"REPORTS_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Title = "Inventory Reports"
        ' On postback the grid keeps its view state until a button handler rebinds it, so the
        ' report is queried only once per request.
        If IsPostBack Then
            Return
        End If

        BindGrid()
    End Sub

    Protected Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        BindGrid()
    End Sub

    Protected Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        txtSearch.Text = String.Empty
        ' Index 0 resets the mode to the list's first item, whatever its value.
        ddlMode.SelectedIndex = 0
        BindGrid()
    End Sub

    Private Sub BindGrid()
        Dim data As List(Of InventoryReportRecord) = Me._service.GetInventoryReport(CurrentUser, txtSearch.Text, ddlMode.SelectedValue)

        gvInventory.DataSource = data
        gvInventory.DataBind()

        ' FooterRow is Nothing when the grid renders no footer, so totals are written only when it
        ' exists.
        If gvInventory.FooterRow IsNot Nothing Then
            gvInventory.FooterRow.CssClass = "grid-footer-row"
            gvInventory.FooterRow.Cells(0).Text = "Subtotal"
            ' The label spans six columns and cells 1 to 5 are hidden, so cell 6 still sits under
            ' the seventh column.
            gvInventory.FooterRow.Cells(0).ColumnSpan = 6

            For i As Integer = 1 To 5
                gvInventory.FooterRow.Cells(i).Visible = False
            Next

            ' Totals are summed from the bound list; invariant N2 formats 1234.5 as "1,234.50" and
            ' an empty list as "0.00".
            gvInventory.FooterRow.Cells(6).Text = data.Sum(Function(item) item.PurchaseQty).ToString("N2", CultureInfo.InvariantCulture)
            gvInventory.FooterRow.Cells(7).Text = data.Sum(Function(item) item.SalesQty).ToString("N2", CultureInfo.InvariantCulture)
            gvInventory.FooterRow.Cells(8).Text = data.Sum(Function(item) item.BonusQty).ToString("N2", CultureInfo.InvariantCulture)
            gvInventory.FooterRow.Cells(9).Text = data.Sum(Function(item) item.ReturnQty).ToString("N2", CultureInfo.InvariantCulture)
            gvInventory.FooterRow.Cells(10).Text = data.Sum(Function(item) item.PurchaseReturnQty).ToString("N2", CultureInfo.InvariantCulture)
            gvInventory.FooterRow.Cells(11).Text = data.Sum(Function(item) item.DamageQty).ToString("N2", CultureInfo.InvariantCulture)
            gvInventory.FooterRow.Cells(12).Text = data.Sum(Function(item) item.TransferInQty).ToString("N2", CultureInfo.InvariantCulture)
            gvInventory.FooterRow.Cells(13).Text = data.Sum(Function(item) item.TransferOutQty).ToString("N2", CultureInfo.InvariantCulture)
            gvInventory.FooterRow.Cells(14).Text = data.Sum(Function(item) item.OnHandQty).ToString("N2", CultureInfo.InvariantCulture)
            ' These columns get no total.
            gvInventory.FooterRow.Cells(15).Text = String.Empty
            gvInventory.FooterRow.Cells(16).Text = String.Empty
            gvInventory.FooterRow.Cells(17).Text = data.Sum(Function(item) item.StockValue).ToString("N2", CultureInfo.InvariantCulture)
            gvInventory.FooterRow.Cells(18).Text = String.Empty
        End If
    End Sub

End Class
