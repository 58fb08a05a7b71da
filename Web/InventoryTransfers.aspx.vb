' Shows the signed-in user's inventory transfer history in a grid, filtered by a date range and
' search text, with a subtotal footer. On first load the dates default to the last 30 days and the
' grid binds; each filter click rebinds from the current text boxes. Binding must come before
' PopulateFooter, because the footer row only exists after DataBind.
Imports System.Globalization
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class InventoryTransfersPage
    Inherits AuthenticatedPage
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents lblHistoryMessage As Label
    Protected WithEvents txtFromDate As TextBox
    Protected WithEvents txtToDate As TextBox
    Protected WithEvents txtSearch As TextBox
    Protected WithEvents btnApplyFilters As Button
    Protected WithEvents gvTransfers As GridView

    Private ReadOnly _service As New InventoryTransferService()

    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As Global.ASP._global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP._global_asax)
        End Get
    End Property

    Protected Overrides ReadOnly Property RequiredPermissionKeys() As IEnumerable(Of String)
        Get
            Return {"INVENTORY_TRANSFER_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Title = "Inventory Transfers"
        If Not IsPostBack Then
            ' Dates are written as yyyy-MM-dd in the invariant culture, and ParseDate reads them
            ' back.
            txtFromDate.Text = DateTime.Today.AddDays(-30).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            txtToDate.Text = DateTime.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            BindTransfers()
        End If
    End Sub

    Protected Sub btnApplyFilters_Click(sender As Object, e As EventArgs) Handles btnApplyFilters.Click
        BindTransfers()
    End Sub

    Private Sub BindTransfers()
        ' Unparseable dates arrive at the service as Nothing.
        Dim rows = _service.GetTransferHistory(CurrentUser, ParseDate(txtFromDate.Text), ParseDate(txtToDate.Text), txtSearch.Text)
        gvTransfers.DataSource = rows
        gvTransfers.DataBind()
        PopulateFooter(rows)
    End Sub

    Private Sub PopulateFooter(rows As IEnumerable(Of InventoryTransferRecord))
        ' With no footer row there is nothing to fill, so the method stops here.
        If gvTransfers.FooterRow Is Nothing Then Exit Sub
        gvTransfers.FooterRow.CssClass = "grid-footer-row"
        gvTransfers.FooterRow.Cells(0).Text = "Subtotal"
        ' The label cell spans four columns, so cells 1 to 3 are hidden below to keep later cells
        ' under their own columns.
        gvTransfers.FooterRow.Cells(0).ColumnSpan = 4
        For i = 1 To 3
            gvTransfers.FooterRow.Cells(i).Visible = False
        Next
        ' Sums TotalAmount over the bound rows, e.g. 10.5 and 4.25 give "14.75"; no rows give
        ' "0.00".
        gvTransfers.FooterRow.Cells(4).Text = rows.Sum(Function(item) item.TotalAmount).ToString("N2", CultureInfo.InvariantCulture)
        gvTransfers.FooterRow.Cells(5).Text = String.Empty
        gvTransfers.FooterRow.Cells(6).Text = String.Empty
    End Sub

    Private Shared Function ParseDate(value As String) As Date?
        Dim parsed As Date
        ' TryParse uses the current culture; blank or invalid text fails and yields Nothing.
        If Date.TryParse(value, parsed) Then
            Return parsed
        End If
        Return Nothing
    End Function
End Class
