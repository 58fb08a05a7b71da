' Lists audit log entries for administrators, filtered by date range, keyword and user. Page_Load
' rejects callers lacking one of the listed roles, then on the first request seeds a 30-day range,
' fills the user list and binds the grid. The Load and Clear buttons re-run BindGrid, which reads
' the filter controls, checks the date order and asks the audit service for matching records.
Imports System.Globalization
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class Reports_AuditTrailPage
    Inherits AuthenticatedPage

    Private ReadOnly _auditService As New AuditTrailService()
    Private ReadOnly _securityService As New SecurityService()

    ''' <summary>
    ''' The base page checks these permission keys; IsAdministrator adds a role check on top of
    ''' them.
    ''' </summary>
    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return {"AUDIT_TRAIL_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Title = "Audit Trail"

        If Not IsAdministrator(CurrentUser) Then
            ' Passing False does not end the request, so CompleteRequest and Return keep the rest
            ' of the handler from running.
            Response.Redirect("~/Dashboard/Home.aspx?denied=1", False)
            Context.ApplicationInstance.CompleteRequest()
            Return
        End If

        ' Defaults are set only on the first request, so postbacks keep the user's edited filters.
        If Not IsPostBack Then
            txtFromDate.Text = DateTime.Today.AddDays(-30).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            txtToDate.Text = DateTime.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            BindUsers()
            BindGrid()
        End If
    End Sub

    Protected Sub btnLoad_Click(sender As Object, e As EventArgs) Handles btnLoad.Click
        BindGrid()
    End Sub

    Protected Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        txtFromDate.Text = DateTime.Today.AddDays(-30).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        txtToDate.Text = DateTime.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        txtKeyword.Text = String.Empty
        ' "0" is the "All users" item that BindUsers adds; the guard skips this when the list is
        ' empty.
        If ddlUser.Items.Count > 0 Then ddlUser.SelectedValue = "0"
        BindGrid()
    End Sub

    Private Sub BindUsers()
        ddlUser.Items.Clear()
        ddlUser.Items.Add(New ListItem("All users", "0"))

        ' Only non-deleted users in the current user's enterprise and branch are listed; null
        ' entries are skipped.
        For Each user As ManagedLoginRecord In _securityService.GetUsers().
            Where(Function(item) item IsNot Nothing AndAlso
                               item.EnterpriseId = CurrentUser.EnterpriseId AndAlso
                               item.BranchId = CurrentUser.BranchId AndAlso
                               Not item.Deleted)
            ' A blank display name falls back to the login name; the item value is the invariant
            ' LoginId string that ParseInteger reads back.
            Dim label As String = If(String.IsNullOrWhiteSpace(user.DisplayName), user.LoginName, user.DisplayName)
            ddlUser.Items.Add(New ListItem(label, user.LoginId.ToString(CultureInfo.InvariantCulture)))
        Next
    End Sub

    Private Sub BindGrid()
        ' Button postbacks reach here without Page_Load's first-request path, so the role check is
        ' repeated.
        If Not IsAdministrator(CurrentUser) Then Return
        Dim fromDate As Date? = ParseDate(txtFromDate.Text)
        Dim toDate As Date? = ParseDate(txtToDate.Text)

        ' Unparseable text yields Nothing, which skips this check. The grid is emptied only when
        ' both dates parse and the end date is earlier; comparing .Date ignores any time part.
        If fromDate.HasValue AndAlso toDate.HasValue AndAlso toDate.Value.Date < fromDate.Value.Date Then
            lblMessage.Text = "To date must be greater than or equal to from date."
            lblMessage.CssClass = "status-message status-error"
            gvAuditTrail.DataSource = Nothing
            gvAuditTrail.DataBind()
            Return
        End If

        ' "All users" or an unparseable value gives 0, so Nothing is sent as the user argument
        ' instead of an id.
        Dim userId As Integer = ParseInteger(ddlUser.SelectedValue)
        Dim logs As List(Of AuditLogRecord) = _auditService.GetAuditLogs(
            CurrentUser,
            fromDate,
            toDate,
            txtKeyword.Text,
            If(userId > 0, CType(userId, Integer?), Nothing))

        gvAuditTrail.DataSource = logs
        gvAuditTrail.DataBind()
        ' Clears any earlier date-order error.
        lblMessage.Text = String.Empty
        lblMessage.CssClass = "status-message"
    End Sub

    Private Shared Function ParseDate(value As String) As Date?
        Dim parsed As Date
        ' Parses with the current culture; failure returns Nothing rather than throwing.
        If Date.TryParse(value, parsed) Then
            Return parsed
        End If

        Return Nothing
    End Function

    Private Shared Function ParseInteger(value As String) As Integer
        Dim parsed As Integer
        ' If parsing fails, parsed stays 0, which BindGrid treats as no selected user.
        Integer.TryParse(value, parsed)
        Return parsed
    End Function

    Private Shared Function IsAdministrator(currentUser As UserIdentity) As Boolean
        ' A missing user returns False; holding any one of the four roles is enough.
        Return currentUser IsNot Nothing AndAlso
               (currentUser.HasRole("Admin") OrElse
                currentUser.HasRole("Administrator") OrElse
                currentUser.HasRole("CEO") OrElse
                currentUser.HasRole("Q_SOL"))
    End Function
End Class
