' Shows the current user's payment voucher history for a date range and keyword. On first load the
' date boxes default to the last 30 days, and each search click rebinds with what the user
' entered. BindGrid parses both dates, falls back to those defaults when the text does not parse,
' and rejects a reversed range. Otherwise it fetches rows from the voucher service and writes a
' subtotal into the grid footer.
Imports System.Globalization

Public Class PaymentVouchersPage
    Inherits AuthenticatedPage
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents lnkNewVoucher As Global.System.Web.UI.WebControls.HyperLink
    Protected WithEvents txtFromDate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtToDate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtKeyword As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents btnSearch As Global.System.Web.UI.WebControls.Button
    Protected WithEvents lblVoucherHistoryMessage As Global.System.Web.UI.WebControls.Label
    Protected WithEvents gvPaymentVouchers As Global.System.Web.UI.WebControls.GridView

    Private ReadOnly _service As New PaymentVoucherService()
    Private ReadOnly _currentUserService As New CurrentUserService()

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Title = "Payment Vouchers"

        ' Returning on postback keeps the dates the user typed from being reset to the defaults.
        If IsPostBack Then
            Return
        End If

        txtFromDate.Text = DateTime.Today.AddDays(-30).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        txtToDate.Text = DateTime.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)

        BindGrid()
    End Sub

    Protected Sub btnSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSearch.Click
        BindGrid()
    End Sub

    Private Sub BindGrid()
        ' Fallbacks match the Page_Load defaults, so a blank or unparsable from date becomes today
        ' minus 30 days.
        Dim fromDate = ParseDate(txtFromDate.Text, DateTime.Today.AddDays(-30))
        Dim toDate = ParseDate(txtToDate.Text, DateTime.Today)

        ' Equal dates pass, giving a single-day range.
        If toDate < fromDate Then
            lblVoucherHistoryMessage.Text = "To date must be greater than or equal to from date."
            lblVoucherHistoryMessage.CssClass = "status-message status-error"
            ' Binding to Nothing clears rows left from an earlier search.
            gvPaymentVouchers.DataSource = Nothing
            gvPaymentVouchers.DataBind()
            Return
        End If

        Dim rows = _service.GetVoucherHistory(_currentUserService.GetCurrentUser(), fromDate, toDate, txtKeyword.Text)
        gvPaymentVouchers.DataSource = rows
        gvPaymentVouchers.DataBind()
        ' Called after DataBind, since the footer row is only built during binding.
        PopulateFooter(rows)
        lblVoucherHistoryMessage.Text = String.Empty
        lblVoucherHistoryMessage.CssClass = "status-message"
    End Sub

    Private Function ParseDate(ByVal value As String, ByVal fallbackValue As DateTime) As DateTime
        Dim parsedValue As DateTime
        If DateTime.TryParse(value, parsedValue) Then
            Return parsedValue
        End If

        Return fallbackValue
    End Function

    Private Sub PopulateFooter(ByVal rows As System.Collections.Generic.List(Of PaymentVoucherHistoryRecord))
        ' With no footer row, the footer is left unwritten.
        If gvPaymentVouchers.FooterRow Is Nothing Then Return

        ' An empty list sums to zero.
        Dim subtotal = rows.Sum(Function(item) item.Amount)

        gvPaymentVouchers.FooterRow.CssClass = "grid-footer-row"
        gvPaymentVouchers.FooterRow.Cells(0).Text = "Subtotal"
        ' Cell 0 spans five columns and cells 1 to 4 are hidden, so the subtotal in cell 5 lines
        ' up under the amount column of a ten-column grid.
        gvPaymentVouchers.FooterRow.Cells(0).ColumnSpan = 5
        For index = 1 To 4
            gvPaymentVouchers.FooterRow.Cells(index).Visible = False
        Next
        gvPaymentVouchers.FooterRow.Cells(5).Text = subtotal.ToString("N2", CultureInfo.InvariantCulture)
        gvPaymentVouchers.FooterRow.Cells(6).Text = String.Empty
        gvPaymentVouchers.FooterRow.Cells(7).Text = String.Empty
        gvPaymentVouchers.FooterRow.Cells(8).Text = String.Empty
        gvPaymentVouchers.FooterRow.Cells(9).Text = String.Empty
    End Sub
End Class
