' Shows the current user's purchase invoices in a grid, filtered by a date range and search text,
' with a subtotal footer. The first load, Apply and Clear all go through BindInvoices, which reads
' the filter boxes, queries the service, binds the grid and then rewrites the footer.
Imports System.Globalization

Public Partial Class PurchaseInvoiceReport
    Inherits AuthenticatedPage

    Private ReadOnly _service As New PurchaseInvoiceService()
    Private ReadOnly _currentUserService As New CurrentUserService()

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Title = "Purchase Invoice Report"

        If Not IsPostBack Then
            ' The first load defaults to the last 30 days, written as yyyy-MM-dd.
            txtFromDate.Text = Date.Today.AddDays(-30).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            txtToDate.Text = Date.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            BindInvoices()
        End If
    End Sub

    Protected Sub btnApplyFilters_Click(sender As Object, e As EventArgs)
        BindInvoices()
    End Sub

    Protected Sub btnClearFilters_Click(sender As Object, e As EventArgs)
        ' Emptied dates parse to Nothing, so no date bound is passed.
        txtFromDate.Text = String.Empty
        txtToDate.Text = String.Empty
        txtSearch.Text = String.Empty
        BindInvoices()
    End Sub

    Private Sub BindInvoices()
        Dim rows = _service.GetInvoiceHistory(
            _currentUserService.GetCurrentUser(),
            ParseDate(txtFromDate.Text),
            ParseDate(txtToDate.Text),
            txtSearch.Text)

        gvInvoices.DataSource = rows
        gvInvoices.DataBind()
        PopulateFooter(rows)
    End Sub

    Private Shared Function ParseDate(value As String) As Date?
        Dim parsedDate As Date
        ' Parsing uses the current culture, and blank or unreadable text gives Nothing.
        If Date.TryParse(value, parsedDate) Then
            Return parsedDate
        End If

        Return Nothing
    End Function

    Private Sub PopulateFooter(rows As IEnumerable(Of Object))
        If gvInvoices.FooterRow Is Nothing Then
            Return
        End If

        ' Reads each row's Total property by reflection and sums it, so rows totalling 10.5 and
        ' 4.25 give 14.75.
        Dim pageTotal = Enumerable.Sum(Of Object)(
            rows.Cast(Of Object)(),
            Function(item) Convert.ToDecimal(item.GetType().GetProperty("Total").GetValue(item, Nothing), CultureInfo.InvariantCulture))

        gvInvoices.FooterRow.CssClass = "grid-footer-row"
        gvInvoices.FooterRow.Cells(0).Text = "Subtotal"
        ' Hiding cells 1 to 3 keeps the row aligned under the four columns that cell 0 now spans.
        gvInvoices.FooterRow.Cells(0).ColumnSpan = 4

        For cellIndex As Integer = 1 To 3
            gvInvoices.FooterRow.Cells(cellIndex).Visible = False
        Next

        gvInvoices.FooterRow.Cells(4).Text = pageTotal.ToString("N2", CultureInfo.InvariantCulture)
        gvInvoices.FooterRow.Cells(5).Text = String.Empty
        gvInvoices.FooterRow.Cells(6).Text = String.Empty
        gvInvoices.FooterRow.Cells(7).Text = String.Empty
    End Sub
End Class
