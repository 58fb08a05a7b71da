' Lists purchase return invoices for the current user over a date range and search text, and adds
' a subtotal footer; it requires the view permission. On first load the dates default to the last
' 30 days. First load and the filter button both run BindReturns. BindReturns queries the service
' with the user and their administrator flag, binds the grid, then rewrites the footer.
Imports System.Globalization
Imports System.Web.UI.WebControls

Partial Class PurchaseReturnsPage
    Inherits AuthenticatedPage

    Private ReadOnly _service As New PurchaseReturnService()
    Private ReadOnly _branchSettingsService As New BranchSettingsService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return {"PURCHASE_RETURN_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Me.Title = "Purchase Returns"
        If Not IsPostBack Then
            txtFromDate.Text = Date.Today.AddDays(-30).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            txtToDate.Text = Date.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            BindReturns()
        End If
    End Sub

    Protected Sub btnApplyFilters_Click(sender As Object, e As EventArgs) Handles btnApplyFilters.Click
        BindReturns()
    End Sub

    Private Sub BindReturns()
        Dim rows = _service.GetReturnInvoiceHistory(CurrentUser, _branchSettingsService.IsAdministrator(CurrentUser), ParseDate(txtFromDate.Text), ParseDate(txtToDate.Text), txtSearch.Text)
        gvReturns.DataSource = rows
        gvReturns.DataBind()
        ' The footer is filled only after DataBind, because the grid creates its footer row during
        ' binding.
        PopulateFooter(rows)
    End Sub

    Private Sub PopulateFooter(rows As IEnumerable(Of Object))
        If gvReturns.FooterRow Is Nothing Then
            Return
        End If

        ' Each row must expose a public Total property, read by reflection; for example, totals
        ' 10.5 and 4.25 give 14.75.
        Dim subtotal = rows.Cast(Of Object)().Sum(Function(item) Convert.ToDecimal(item.GetType().GetProperty("Total").GetValue(item, Nothing), CultureInfo.InvariantCulture))
        gvReturns.FooterRow.CssClass = "grid-footer-row"
        gvReturns.FooterRow.Cells(0).Text = "Subtotal"
        ' Spanning four columns means cells 1 to 3 are hidden so the footer keeps the grid's
        ' column layout; cell 4 holds the subtotal.
        gvReturns.FooterRow.Cells(0).ColumnSpan = 4
        For index = 1 To 3
            gvReturns.FooterRow.Cells(index).Visible = False
        Next
        gvReturns.FooterRow.Cells(4).Text = subtotal.ToString("N2", CultureInfo.InvariantCulture)
        gvReturns.FooterRow.Cells(5).Text = String.Empty
        gvReturns.FooterRow.Cells(6).Text = String.Empty
    End Sub

    Private Shared Function ParseDate(value As String) As Date?
        Dim parsed As Date
        If Date.TryParse(value, parsed) Then
            Return parsed
        End If

        ' Blank or unparseable text returns no date rather than failing.
        Return Nothing
    End Function
End Class
