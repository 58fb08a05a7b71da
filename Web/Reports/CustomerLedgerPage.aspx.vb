' Shows a permission-gated ledger for one customer between two dates, with opening and closing
' balances and a subtotal footer. On first load it fills the date boxes with the last 30 days and
' loads the customer list. The search button runs BindGrid, which asks ReportingService for the
' opening balance and the ledger rows, binds the grid and then rewrites its footer. While binding,
' each data row gets a WhatsApp link only if it is a sales invoice with a usable mobile number.
' UpdatePrintSummary runs after each initial load, search and clear so the print labels match the
' current filters.
Imports System.Web.UI.WebControls

Partial Public Class Reports_CustomerLedgerPage
    Inherits AuthenticatedPage
    Implements System.Web.SessionState.IRequiresSessionState

    Private ReadOnly _service As New ReportingService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return New String() {"REPORTS_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Title = "Customer Ledger"

        ' Defaults are set only on the first request, so postbacks keep the dates the user typed.
        If Not IsPostBack Then
            txtFromDate.Text = Date.Today.AddDays(-30).ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
            txtToDate.Text = Date.Today.ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
            BindCustomers()
            UpdatePrintSummary()
        End If
    End Sub

    Protected Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        BindGrid()
    End Sub

    Protected Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        ' Index 0 is the placeholder inserted by BindCustomers, so UpdatePrintSummary will then
        ' print "All / Not selected".
        ddlCustomer.SelectedIndex = 0
        txtFromDate.Text = String.Empty
        txtToDate.Text = String.Empty
        gvLedger.DataSource = Nothing
        gvLedger.DataBind()
        lblOpeningBalance.Text = "0.00"
        lblClosingBalance.Text = "0.00"
        UpdatePrintSummary()
    End Sub

    Private Sub BindCustomers()
        ddlCustomer.DataSource = _service.GetCustomerOptions(CurrentUser)
        ddlCustomer.DataTextField = "Name"
        ddlCustomer.DataValueField = "Id"
        ddlCustomer.DataBind()
        ' The placeholder is inserted after DataBind so binding does not wipe it, and its value
        ' "0" fails BindGrid's customerId > 0 check.
        ddlCustomer.Items.Insert(0, New ListItem("Select customer", "0"))
    End Sub

    Private Sub BindGrid()
        Dim customerId As Integer

        ' A parse failure and the placeholder both stop here, before any service call.
        If Not Integer.TryParse(ddlCustomer.SelectedValue, customerId) OrElse customerId <= 0 Then
            lblMessage.Text = "Select a customer first."
            lblMessage.CssClass = "status-message status-error"
            Return
        End If

        ' The opening balance is taken at the from date; an empty or unparsable date is passed on
        ' as Nothing.
        Dim openingBalance = _service.GetCustomerOpeningBalance(CurrentUser, customerId, ParseDate(txtFromDate.Text))
        Dim rows = _service.GetCustomerLedger(CurrentUser, customerId, ParseDate(txtFromDate.Text), ParseDate(txtToDate.Text))
        gvLedger.DataSource = rows
        gvLedger.DataBind()
        lblOpeningBalance.Text = openingBalance.ToString("N2", Globalization.CultureInfo.InvariantCulture)
        ' With no rows the closing balance falls back to the opening balance, e.g. an opening of
        ' 1,250.00 and no entries shows 1,250.00 in both labels.
        lblClosingBalance.Text = If(rows.Any(), rows.Last().RunningBalance, openingBalance).ToString("N2", Globalization.CultureInfo.InvariantCulture)
        ' FooterRow is Nothing when the grid renders no footer. Cell 0 spans six columns and cells
        ' 1–5 are hidden, so the "Subtotal" label fills the first six columns while cells 6–8 stay
        ' aligned under debit, credit and balance.
        If gvLedger.FooterRow IsNot Nothing Then
            gvLedger.FooterRow.CssClass = "grid-footer-row"
            gvLedger.FooterRow.Cells(0).Text = "Subtotal"
            gvLedger.FooterRow.Cells(0).ColumnSpan = 6
            For i As Integer = 1 To 5
                gvLedger.FooterRow.Cells(i).Visible = False
            Next
            gvLedger.FooterRow.Cells(6).Text = rows.Sum(Function(item) item.DebitAmount).ToString("N2", Globalization.CultureInfo.InvariantCulture)
            gvLedger.FooterRow.Cells(7).Text = rows.Sum(Function(item) item.CreditAmount).ToString("N2", Globalization.CultureInfo.InvariantCulture)
            gvLedger.FooterRow.Cells(8).Text = If(rows.Any(), rows.Last().RunningBalance, openingBalance).ToString("N2", Globalization.CultureInfo.InvariantCulture)
        End If
        lblMessage.Text = String.Empty
        UpdatePrintSummary()
    End Sub

    Protected Sub gvLedger_RowDataBound(sender As Object, e As GridViewRowEventArgs) Handles gvLedger.RowDataBound
        If e.Row.RowType <> DataControlRowType.DataRow Then
            Return
        End If

        Dim item = TryCast(e.Row.DataItem, LedgerEntryRecord)
        Dim link = TryCast(e.Row.FindControl("lnkLedgerWhatsApp"), HyperLink)
        If item Is Nothing OrElse link Is Nothing Then
            Return
        End If

        ' A row gets a link only if it has a positive InvoiceId and its SourceType is "Sales
        ' Invoice", compared case-insensitively; every other row hides the link.
        If item.InvoiceId <= 0 OrElse Not String.Equals(item.SourceType, "Sales Invoice", StringComparison.OrdinalIgnoreCase) Then
            link.Visible = False
            Return
        End If

        ' Non-digits are stripped, e.g. "+1 (555) 010-2000" becomes "15550102000", the digits-only
        ' form placed in the wa.me path.
        Dim mobileNo = NormalizeMobile(item.MobileNo)
        If String.IsNullOrWhiteSpace(mobileNo) Then
            link.Visible = False
            Return
        End If

        Dim messageText = "Dear Customer," & Environment.NewLine &
            "Your invoice #" & item.DocumentNo & " dated " & item.EntryDate.ToString("dd-MMM-yyyy", Globalization.CultureInfo.InvariantCulture) &
            " amount is " & item.DebitAmount.ToString("N2", Globalization.CultureInfo.InvariantCulture) & "." & Environment.NewLine &
            "Thank you for your business."

        ' The message is URL-encoded so its newlines and '#' survive inside the query string.
        link.NavigateUrl = "https://wa.me/" & mobileNo & "?text=" & Web.HttpUtility.UrlEncode(messageText)
        link.ToolTip = "Send invoice on WhatsApp"
        link.Visible = True
    End Sub

    Private Sub UpdatePrintSummary()
        ' Checking SelectedIndex > 0 skips the placeholder item.
        lblPrintCustomer.Text = If(ddlCustomer.SelectedIndex > 0, ddlCustomer.SelectedItem.Text, "All / Not selected")
        lblPrintFromDate.Text = If(String.IsNullOrWhiteSpace(txtFromDate.Text), "All", FormatPrintDate(txtFromDate.Text))
        lblPrintToDate.Text = If(String.IsNullOrWhiteSpace(txtToDate.Text), "All", FormatPrintDate(txtToDate.Text))
    End Sub

    Private Shared Function FormatPrintDate(value As String) As String
        Dim parsed = ParseDate(value)
        ' A date that will not parse is printed as typed instead of being dropped.
        Return If(parsed.HasValue, parsed.Value.ToString("dd-MMM-yyyy", Globalization.CultureInfo.InvariantCulture), value)
    End Function

    Private Shared Function ParseDate(value As String) As Date?
        Dim parsed As Date
        ' Invariant-culture parsing accepts the yyyy-MM-dd defaults; a failed parse returns
        ' Nothing instead of throwing.
        Return If(Date.TryParse(value, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, parsed), parsed, CType(Nothing, Date?))
    End Function

    Private Shared Function NormalizeMobile(value As String) As String
        Return New String(If(value, String.Empty).Where(Function(ch) Char.IsDigit(ch)).ToArray())
    End Function
End Class
