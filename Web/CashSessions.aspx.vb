' Lists cash sessions for a date range and keyword in a grid with a subtotal footer, and shows
' links to continue the current user's open session or to start a new one. Page_Load and the
' search click both rebind the links and the grid on every request. The date boxes get a 30-day
' default on first load and again whenever they are blank. BindGrid checks the range, fetches
' history, keeps only the user's own sessions unless they can manage sessions, and then has
' PopulateFooter total the bound rows.
Imports System.Globalization
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class CashSessionsPage
    Inherits AuthenticatedPage

    Private ReadOnly _service As New CashSessionService()
    Private ReadOnly _currentUserService As New CurrentUserService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return New String() {"CASH_SESSION_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Title = "Cash Sessions"
        ' These headers stop browsers and proxies from caching the page. Setting the expiry a
        ' minute in the past makes the response already stale.
        Response.Cache.SetCacheability(HttpCacheability.NoCache)
        Response.Cache.SetNoStore()
        Response.Cache.SetExpires(DateTime.UtcNow.AddMinutes(-1))

        If Not IsPostBack Then
            txtFromDate.Text = DateTime.Today.AddDays(-30).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            txtToDate.Text = DateTime.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        End If

        ' This also runs on postback, so a box the user cleared is refilled with the default
        ' rather than searched as empty.
        If String.IsNullOrWhiteSpace(txtFromDate.Text) Then
            txtFromDate.Text = DateTime.Today.AddDays(-30).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        End If

        If String.IsNullOrWhiteSpace(txtToDate.Text) Then
            txtToDate.Text = DateTime.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        End If

        ' Load runs before control events, so a search postback binds here with the posted values
        ' and then binds again in btnSearch_Click.
        BindOpenSessionLink()
        BindGrid()
    End Sub

    Protected Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        BindOpenSessionLink()
        BindGrid()
    End Sub

    Private Sub BindOpenSessionLink()
        Dim currentUser = _currentUserService.GetCurrentUser()
        Dim openSession = _service.GetOpenSession(currentUser)
        lnkContinueSession.Visible = openSession IsNot Nothing
        ' The new-session link depends only on the manage permission, not on whether an open
        ' session exists.
        lnkNewSession.Visible = _service.CanManageSessions(currentUser)

        If openSession IsNot Nothing Then
            lnkContinueSession.NavigateUrl = "~/CashSessionEntry.aspx?Id=" & openSession.SessionId.ToString(CultureInfo.InvariantCulture)
        End If
    End Sub

    Private Sub BindGrid()
        Dim currentUser = _currentUserService.GetCurrentUser()
        ' Text that does not parse uses the fallback but leaves the box unchanged, so the grid can
        ' use a range other than the one displayed.
        Dim fromDate = ParseDate(txtFromDate.Text, DateTime.Today.AddDays(-30))
        Dim toDate = ParseDate(txtToDate.Text, DateTime.Today)

        ' A reversed range clears the grid and returns before the footer is filled. The error
        ' message stays until a later valid bind resets it.
        If toDate < fromDate Then
            lblMessage.Text = "To date must be greater than or equal to from date."
            lblMessage.CssClass = "status-message status-error"
            gvCashSessions.DataSource = Nothing
            gvCashSessions.DataBind()
            Return
        End If

        Dim sessions = _service.GetSessionHistory(currentUser, fromDate, toDate, txtKeyword.Text)

        ' The filter runs after the fetch. When the current user is Nothing, the filter is skipped
        ' and the full returned history is bound.
        If currentUser IsNot Nothing AndAlso Not _service.CanManageSessions(currentUser) Then
            sessions = sessions.Where(Function(item) item.AssignedLoginId = currentUser.UserId).ToList()
        End If

        gvCashSessions.DataSource = sessions
        gvCashSessions.DataBind()
        PopulateFooter(sessions)
        lblMessage.Text = String.Empty
        lblMessage.CssClass = "status-message"
    End Sub

    Private Sub PopulateFooter(rows As List(Of CashSessionHistoryRecord))
        ' There is nothing to total when the grid produced no footer row.
        If gvCashSessions.FooterRow Is Nothing Then
            Return
        End If

        gvCashSessions.FooterRow.CssClass = "grid-footer-row"
        gvCashSessions.FooterRow.Cells(0).Text = "Subtotal"
        ' Cell 0 spans four columns, so cells 1 to 3 are hidden to keep the footer aligned. The
        ' amounts start at cell 4.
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
        ' A missing actual closing amount counts as zero. For example, 100, Nothing and 50 give
        ' "150.00", and N2 with the invariant culture turns 1234.5 into "1,234.50".
        gvCashSessions.FooterRow.Cells(10).Text = rows.Sum(Function(item) If(item.ActualClosingAmount, 0D)).ToString("N2", CultureInfo.InvariantCulture)
        gvCashSessions.FooterRow.Cells(11).Text = String.Empty
        gvCashSessions.FooterRow.Cells(12).Text = String.Empty
        gvCashSessions.FooterRow.Cells(13).Text = String.Empty
    End Sub

    Private Function ParseDate(ByVal value As String, ByVal fallbackValue As DateTime) As DateTime
        Dim parsed As DateTime
        If DateTime.TryParse(value, parsed) Then
            Return parsed
        End If

        Return fallbackValue
    End Function
End Class
