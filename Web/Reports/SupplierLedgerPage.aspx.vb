' Shows one supplier's ledger for a date range to users holding the reports-view permission. The
' first request prefills a 30-day range ending today, loads the supplier list and sets the print
' labels. Search fetches an opening balance and ledger rows from the reporting service, binds the
' grid and writes totals into the footer, while Clear resets filters and grid. Load, Clear and a
' successful Search end by refreshing the print labels so a printout shows the current filters.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class Reports_SupplierLedgerPage
    Inherits AuthenticatedPage

    Private ReadOnly _service As New ReportingService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return {"REPORTS_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Title = "Supplier Ledger"
        ' Posted-back controls keep what the user entered, so defaults are written only on the
        ' first request.
        If IsPostBack Then Return

        txtFromDate.Text = Date.Today.AddDays(-30).ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
        txtToDate.Text = Date.Today.ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
        BindSuppliers()
        UpdatePrintSummary()
    End Sub

    Protected Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        BindGrid()
    End Sub

    Protected Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        ddlSupplier.SelectedIndex = 0
        txtFromDate.Text = String.Empty
        txtToDate.Text = String.Empty
        gvLedger.DataSource = Nothing
        gvLedger.DataBind()
        lblOpeningBalance.Text = "0.00"
        lblClosingBalance.Text = "0.00"
        UpdatePrintSummary()
    End Sub

    Private Sub BindSuppliers()
        ddlSupplier.DataSource = _service.GetSupplierOptions(CurrentUser)
        ddlSupplier.DataTextField = "Name"
        ddlSupplier.DataValueField = "Id"
        ddlSupplier.DataBind()
        ' The placeholder is inserted after DataBind so binding does not drop it; its value "0" is
        ' rejected by BindGrid, and its index 0 reads as no selection in UpdatePrintSummary.
        ddlSupplier.Items.Insert(0, New ListItem("Select supplier", "0"))
    End Sub

    Private Sub BindGrid()
        Dim supplierId As Integer
        If Not Integer.TryParse(ddlSupplier.SelectedValue, supplierId) OrElse supplierId <= 0 Then
            lblMessage.Text = "Select a supplier first."
            lblMessage.CssClass = "status-message status-error"
            Return
        End If

        ' A blank or unreadable from date reaches the service as Nothing rather than raising an
        ' error here.
        Dim openingBalance = _service.GetSupplierOpeningBalance(CurrentUser, supplierId, ParseDate(txtFromDate.Text))
        Dim rows = _service.GetSupplierLedger(CurrentUser, supplierId, ParseDate(txtFromDate.Text), ParseDate(txtToDate.Text))
        gvLedger.DataSource = rows
        gvLedger.DataBind()
        lblOpeningBalance.Text = openingBalance.ToString("N2", Globalization.CultureInfo.InvariantCulture)
        ' The closing balance is the running balance of the last returned row; with no rows it
        ' falls back to the opening balance, so an opening of 150.00 and an empty period shows
        ' 150.00.
        lblClosingBalance.Text = If(rows.Any(), rows.Last().RunningBalance, openingBalance).ToString("N2", Globalization.CultureInfo.InvariantCulture)

        If gvLedger.FooterRow IsNot Nothing Then
            gvLedger.FooterRow.CssClass = "grid-footer-row"
            gvLedger.FooterRow.Cells(0).Text = "Subtotal"
            ' The label cell spans five columns and cells 1 to 4 are hidden, so cells 5, 6 and 7
            ' line up under debit, credit and balance.
            gvLedger.FooterRow.Cells(0).ColumnSpan = 5
            For index As Integer = 1 To 4
                gvLedger.FooterRow.Cells(index).Visible = False
            Next
            gvLedger.FooterRow.Cells(5).Text = rows.Sum(Function(item) item.DebitAmount).ToString("N2", Globalization.CultureInfo.InvariantCulture)
            gvLedger.FooterRow.Cells(6).Text = rows.Sum(Function(item) item.CreditAmount).ToString("N2", Globalization.CultureInfo.InvariantCulture)
            gvLedger.FooterRow.Cells(7).Text = If(rows.Any(), rows.Last().RunningBalance, openingBalance).ToString("N2", Globalization.CultureInfo.InvariantCulture)
        End If

        lblMessage.Text = String.Empty
        UpdatePrintSummary()
    End Sub

    Private Sub UpdatePrintSummary()
        lblPrintSupplier.Text = If(ddlSupplier.SelectedIndex > 0, ddlSupplier.SelectedItem.Text, "All / Not selected")
        lblPrintFromDate.Text = If(String.IsNullOrWhiteSpace(txtFromDate.Text), "All", FormatPrintDate(txtFromDate.Text))
        lblPrintToDate.Text = If(String.IsNullOrWhiteSpace(txtToDate.Text), "All", FormatPrintDate(txtToDate.Text))
    End Sub

    Private Shared Function FormatPrintDate(value As String) As String
        Dim parsed = ParseDate(value)
        ' Text that does not parse is printed as typed.
        Return If(parsed.HasValue, parsed.Value.ToString("dd-MMM-yyyy", Globalization.CultureInfo.InvariantCulture), value)
    End Function

    Private Shared Function ParseDate(value As String) As Date?
        Dim parsed As Date
        ' Invariant culture reads back the yyyy-MM-dd text that Page_Load writes.
        If Date.TryParse(value, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, parsed) Then
            Return parsed
        End If

        Return Nothing
    End Function
End Class
