' Shows a cash session history report for a date range and keyword to users who hold one of four
' roles, on top of the inherited permission key. Page_Load checks the role, seeds a 30-day default
' range on the first request and binds the grid on every load. The search button binds it again.
' BindGrid validates the range, fetches rows from CashSessionService, binds them, and then writes
' column totals into a footer that needs at least fourteen cells.
Imports System.Globalization
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Partial Class Reports_CashSessionReportPage
    Inherits AuthenticatedPage

    Private ReadOnly _service As New CashSessionService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys() As IEnumerable(Of String)
        Get
            Return New String() {"CASH_SESSION_REPORT_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Title = "Cash Session Report"
        ' Passing False to Redirect avoids aborting the thread, and CompleteRequest skips the
        ' remaining pipeline. Return stops this handler from binding, but postback click events
        ' still run, so BindGrid repeats the check.
        If Not IsAdministrator(CurrentUser) Then
            Response.Redirect("~/Dashboard/Home.aspx?denied=1", False)
            Context.ApplicationInstance.CompleteRequest()
            Return
        End If

        ' Defaults are set only on the first request so that dates the user edits survive
        ' postbacks.
        If Not IsPostBack Then
            txtFromDate.Text = DateTime.Today.AddDays(-30).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            txtToDate.Text = DateTime.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        End If

        ' On a search postback the grid is bound here with the posted values and again in
        ' btnSearch_Click.
        BindGrid()
    End Sub

    Protected Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        BindGrid()
    End Sub

    Private Sub BindGrid()
        If Not IsAdministrator(CurrentUser) Then Return
        ' Unparseable or empty text falls back, so a blank from date becomes today minus 30 days.
        Dim fromDate = ParseDate(txtFromDate.Text, DateTime.Today.AddDays(-30))
        Dim toDate = ParseDate(txtToDate.Text, DateTime.Today)

        ' Equal dates are accepted, and the grid is emptied rather than left showing stale rows.
        If toDate < fromDate Then
            lblMessage.Text = "To date must be greater than or equal to from date."
            lblMessage.CssClass = "status-message status-error"
            gvCashSessions.DataSource = Nothing
            gvCashSessions.DataBind()
            Return
        End If

        Dim rows = _service.GetBranchSessionHistory(CurrentUser, fromDate, toDate, txtKeyword.Text)
        gvCashSessions.DataSource = rows
        gvCashSessions.DataBind()
        PopulateFooter(rows)
        lblMessage.Text = String.Empty
        lblMessage.CssClass = "status-message"
    End Sub

    Private Sub PopulateFooter(rows As List(Of CashSessionHistoryRecord))
        ' Nothing to total when the grid has produced no footer row.
        If gvCashSessions.FooterRow Is Nothing Then
            Return
        End If

        gvCashSessions.FooterRow.CssClass = "grid-footer-row"
        gvCashSessions.FooterRow.Cells(0).Text = "Subtotal"
        ' Cell 0 spans four columns, so cells 1–3 are hidden to keep the footer the same width as
        ' the data rows.
        gvCashSessions.FooterRow.Cells(0).ColumnSpan = 4
        gvCashSessions.FooterRow.Cells(1).Visible = False
        gvCashSessions.FooterRow.Cells(2).Visible = False
        gvCashSessions.FooterRow.Cells(3).Visible = False
        gvCashSessions.FooterRow.Cells(4).Text = rows.Sum(Function(item) item.OpeningAmount).ToString("N2", CultureInfo.InvariantCulture)
        gvCashSessions.FooterRow.Cells(5).Text = rows.Sum(Function(item) item.SalesAmount).ToString("N2", CultureInfo.InvariantCulture)
        gvCashSessions.FooterRow.Cells(6).Text = rows.Sum(Function(item) item.ReceiptAmount).ToString("N2", CultureInfo.InvariantCulture)
        gvCashSessions.FooterRow.Cells(7).Text = rows.Sum(Function(item) item.PaymentVoucherAmount).ToString("N2", CultureInfo.InvariantCulture)
        gvCashSessions.FooterRow.Cells(8).Text = rows.Sum(Function(item) item.DepositAmount).ToString("N2", CultureInfo.InvariantCulture)
        gvCashSessions.FooterRow.Cells(9).Text = rows.Sum(Function(item) item.ExpectedClosingAmount).ToString("N2", CultureInfo.InvariantCulture)
        ' A missing actual closing amount counts as zero, so 100, missing and 50 sum to "150.00".
        gvCashSessions.FooterRow.Cells(10).Text = rows.Sum(Function(item) If(item.ActualClosingAmount, 0D)).ToString("N2", CultureInfo.InvariantCulture)
        gvCashSessions.FooterRow.Cells(11).Text = String.Empty
        gvCashSessions.FooterRow.Cells(12).Text = String.Empty
        gvCashSessions.FooterRow.Cells(13).Text = String.Empty
    End Sub

    Private Function ParseDate(value As String, fallbackValue As DateTime) As DateTime
        Dim parsed As DateTime
        ' TryParse uses the current culture, while the defaults above are written in invariant
        ' yyyy-MM-dd.
        If DateTime.TryParse(value, parsed) Then
            Return parsed
        End If

        Return fallbackValue
    End Function

    Private Shared Function IsAdministrator(currentUser As UserIdentity) As Boolean
        ' A null user is refused. Matching any one of the four role names is enough.
        Return currentUser IsNot Nothing AndAlso (currentUser.HasRole("Admin") OrElse currentUser.HasRole("Administrator") OrElse currentUser.HasRole("CEO") OrElse currentUser.HasRole("Q_SOL"))
    End Function
End Class
