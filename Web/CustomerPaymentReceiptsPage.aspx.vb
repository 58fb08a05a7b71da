' Lists the signed-in user's customer payment receipts for a date range and keyword, with a
' subtotal footer. The first load fills the range with the last 30 days and binds the grid, and
' later searches rebind it from whatever the user entered. BindGrid checks the range, asks the
' receipt service for rows, binds them and then writes the footer, which only exists after the
' grid has been bound.
Imports System.Globalization
Imports System.Web.UI.WebControls

Partial Public Class CustomerPaymentReceiptsPage
    Inherits AuthenticatedPage

    Private ReadOnly _service As New CustomerPaymentReceiptService()
    Private ReadOnly _currentUserService As New CurrentUserService()

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Page.Title = "Customer Payment Receipts"

        ' On postbacks the date boxes keep the user's input, and only the search click rebinds.
        If IsPostBack Then Return

        txtFromDate.Text = DateTime.Today.AddDays(-30).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        txtToDate.Text = DateTime.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        BindGrid()
    End Sub

    Protected Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        BindGrid()
    End Sub

    Private Sub BindGrid()
        Dim fromDate = ParseDate(txtFromDate.Text, DateTime.Today.AddDays(-30))
        Dim toDate = ParseDate(txtToDate.Text, DateTime.Today)
        ' For an invalid range the grid is bound to Nothing, so rows from the previous search do
        ' not stay on screen.
        If toDate < fromDate Then
            lblReceiptHistoryMessage.Text = "To date must be greater than or equal to from date."
            lblReceiptHistoryMessage.CssClass = "status-message status-error"
            gvCustomerReceipts.DataSource = Nothing
            gvCustomerReceipts.DataBind()
            Return
        End If

        Dim rows As List(Of PaymentVoucherHistoryRecord) =
            _service.GetReceiptHistory(_currentUserService.GetCurrentUser(), fromDate, toDate, txtKeyword.Text)
        gvCustomerReceipts.DataSource = rows
        gvCustomerReceipts.DataBind()
        PopulateFooter(rows)
        lblReceiptHistoryMessage.Text = String.Empty
        lblReceiptHistoryMessage.CssClass = "status-message"
    End Sub

    Private Function ParseDate(value As String, fallbackValue As DateTime) As DateTime
        Dim parsed As DateTime
        ' The text is parsed with the current culture, and empty or unreadable text falls back to
        ' the caller's default.
        If DateTime.TryParse(value, parsed) Then
            Return parsed
        End If
        Return fallbackValue
    End Function

    Private Sub PopulateFooter(rows As List(Of PaymentVoucherHistoryRecord))
        ' FooterRow is Nothing when the grid rendered no footer, so there is nowhere to write the
        ' subtotal.
        If gvCustomerReceipts.FooterRow Is Nothing Then
            Return
        End If

        ' An empty list sums to 0, and amounts 10.5 and 1200 show as "1,210.50".
        Dim total = rows.Sum(Function(item) item.Amount)
        gvCustomerReceipts.FooterRow.CssClass = "grid-footer-row"
        gvCustomerReceipts.FooterRow.Cells(0).Text = "Subtotal"
        ' Cell 0 spans four columns and cells 1 to 3 are hidden, so the label covers the first
        ' four columns and the total lines up under cell 4.
        gvCustomerReceipts.FooterRow.Cells(0).ColumnSpan = 4
        For i = 1 To 3
            gvCustomerReceipts.FooterRow.Cells(i).Visible = False
        Next
        gvCustomerReceipts.FooterRow.Cells(4).Text = total.ToString("N2", CultureInfo.InvariantCulture)
        gvCustomerReceipts.FooterRow.Cells(5).Text = String.Empty
        gvCustomerReceipts.FooterRow.Cells(6).Text = String.Empty
        gvCustomerReceipts.FooterRow.Cells(7).Text = String.Empty
        gvCustomerReceipts.FooterRow.Cells(8).Text = String.Empty
    End Sub

End Class
