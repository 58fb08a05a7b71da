' Code-behind for an analytics dashboard page restricted to the REPORTS_VIEW permission. On the
' first request it fills the branch list and date boxes from the query string. On every request
' BindDashboard reads those controls and asks AnalyticsService.BuildDashboard for the data. It
' then pushes the result into labels and repeaters and builds links to sibling dashboards that
' carry the current branch and dates. rptPanels_ItemDataBound runs once per panel while rptPanels
' binds, filling that panel's nested bars, rows and note.
Imports System.Globalization
Imports System.Web.UI.WebControls

Public Class Analytics_ViewPage
    Inherits AuthenticatedPage
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents lblEyebrow As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitle As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblDescription As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ddlBranchScope As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtFromDate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtToDate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents btnApplyFilters As Global.System.Web.UI.WebControls.Button
    Protected WithEvents lblScopeSummary As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblPeriod As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTrendTitle As Global.System.Web.UI.WebControls.Label
    Protected WithEvents rptTrendBars As Global.System.Web.UI.WebControls.Repeater
    Protected WithEvents pnlTrend As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents rptDashboardLinks As Global.System.Web.UI.WebControls.Repeater
    Protected WithEvents rptMetrics As Global.System.Web.UI.WebControls.Repeater
    Protected WithEvents rptBranchCards As Global.System.Web.UI.WebControls.Repeater
    Protected WithEvents pnlBranchCards As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents rptPanels As Global.System.Web.UI.WebControls.Repeater

    ''' <summary>
    ''' One service instance per page instance, shared by the branch selector and the dashboard
    ''' binding.
    ''' </summary>
    Private ReadOnly _analyticsService As New AnalyticsService()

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

    ''' <summary>
    ''' Only this one permission key is demanded for the page.
    ''' </summary>
    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return New String() {"REPORTS_VIEW"}
        End Get
    End Property

    ''' <summary>
    ''' BindBranchSelector must run before BindDashboard so the dropdown has items to select from.
    ''' On postbacks the dropdown and text boxes keep their posted values, so only the dashboard is
    ''' rebuilt.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        If Not IsPostBack Then
            BindBranchSelector()
            ' A missing or unreadable fromDate falls back to the first day of the current month.
            ' On the 17th of a month, the range defaults to the 1st through the 17th. The
            ' invariant yyyy-MM-dd format is what ParseDateInput's first, invariant-culture
            ' attempt reads back.
            txtFromDate.Text = ParseDateInput(Request.QueryString("fromDate"), New Date(Date.Today.Year, Date.Today.Month, 1)).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            txtToDate.Text = ParseDateInput(Request.QueryString("toDate"), Date.Today).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        End If

        ' Runs on every request, so a posted change to branch or dates is applied to the rebuilt
        ' dashboard.
        BindDashboard()
    End Sub

    Protected Sub rptPanels_ItemDataBound(sender As Object, e As RepeaterItemEventArgs)
        ' Header, footer and separator items carry no panel record, so they are skipped.
        If e.Item.ItemType <> ListItemType.Item AndAlso e.Item.ItemType <> ListItemType.AlternatingItem Then
            Return
        End If

        Dim panel = TryCast(e.Item.DataItem, AnalyticsPanelRecord)
        If panel Is Nothing Then
            Return
        End If

        ' The nested controls are looked up by ID inside the current item's template.
        Dim pnlBars = TryCast(e.Item.FindControl("pnlBars"), Panel)
        Dim rptBars = TryCast(e.Item.FindControl("rptBars"), Repeater)
        Dim pnlRows = TryCast(e.Item.FindControl("pnlRows"), Panel)
        Dim rptRows = TryCast(e.Item.FindControl("rptRows"), Repeater)
        Dim pnlNote = TryCast(e.Item.FindControl("pnlNote"), Panel)
        Dim lblPanelNote = TryCast(e.Item.FindControl("lblPanelNote"), Label)

        ' Each section is shown only when its list is non-null and non-empty, and it is bound only
        ' in that case.
        pnlBars.Visible = panel.Bars IsNot Nothing AndAlso panel.Bars.Count > 0
        If pnlBars.Visible Then
            rptBars.DataSource = panel.Bars
            rptBars.DataBind()
        End If

        pnlRows.Visible = panel.Rows IsNot Nothing AndAlso panel.Rows.Count > 0
        If pnlRows.Visible Then
            rptRows.DataSource = panel.Rows
            rptRows.DataBind()
        End If

        ' A note that is empty or whitespace-only hides the note area.
        pnlNote.Visible = Not String.IsNullOrWhiteSpace(panel.Note)
        If pnlNote.Visible Then
            lblPanelNote.Text = panel.Note
        End If
    End Sub

    ''' <summary>
    ''' Fills the dropdown with Name as text and Id as value. The service then resolves the
    ''' query-string branchId for the current user. If that id is not in the list, the dropdown's
    ''' default selection is left as it is.
    ''' </summary>
    Private Sub BindBranchSelector()
        ddlBranchScope.DataSource = _analyticsService.GetBranchOptions(CurrentUser)
        ddlBranchScope.DataTextField = "Name"
        ddlBranchScope.DataValueField = "Id"
        ddlBranchScope.DataBind()

        Dim branchId = _analyticsService.ResolveSelectedBranchId(CurrentUser, Request.QueryString("branchId"))
        Dim selectedItem = ddlBranchScope.Items.FindByValue(branchId.ToString(CultureInfo.InvariantCulture))
        If selectedItem IsNot Nothing Then
            ddlBranchScope.ClearSelection()
            selectedItem.Selected = True
        End If
    End Sub

    Private Sub BindDashboard()
        ' The posted dropdown value is resolved through the service again, and the returned id,
        ' not the raw posted value, is used for the dashboard and links.
        Dim selectedBranchId = _analyticsService.ResolveSelectedBranchId(CurrentUser, ddlBranchScope.SelectedValue)
        Dim selectedItem = ddlBranchScope.Items.FindByValue(selectedBranchId.ToString(CultureInfo.InvariantCulture))
        If selectedItem IsNot Nothing Then
            ddlBranchScope.ClearSelection()
            selectedItem.Selected = True
        End If
        Dim fromDate = ParseDateInput(txtFromDate.Text, New Date(Date.Today.Year, Date.Today.Month, 1))
        Dim toDate = ParseDateInput(txtToDate.Text, Date.Today)
        ' The dashboard key comes only from the query string, so it persists across postbacks
        ' through the URL.
        Dim dashboard = _analyticsService.BuildDashboard(CurrentUser, Request.QueryString("dashboard"), selectedBranchId, fromDate, toDate)

        Title = dashboard.Title
        lblEyebrow.Text = dashboard.Eyebrow
        lblTitle.Text = dashboard.Title
        lblDescription.Text = dashboard.Description
        lblScopeSummary.Text = dashboard.ScopeLabel
        lblPeriod.Text = dashboard.PeriodLabel
        ' The dates are written back from the dashboard, so the boxes show the range the service
        ' actually used.
        txtFromDate.Text = dashboard.FromDate.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        txtToDate.Text = dashboard.ToDate.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        lblTrendTitle.Text = dashboard.TrendTitle
        rptTrendBars.DataSource = dashboard.TrendBars
        rptTrendBars.DataBind()
        ' Binding happens before the visibility check; an empty or null trend list just hides the
        ' panel.
        pnlTrend.Visible = dashboard.TrendBars IsNot Nothing AndAlso dashboard.TrendBars.Count > 0

        rptMetrics.DataSource = dashboard.Metrics
        rptMetrics.DataBind()

        rptBranchCards.DataSource = dashboard.BranchCards
        rptBranchCards.DataBind()
        pnlBranchCards.Visible = dashboard.BranchCards IsNot Nothing AndAlso dashboard.BranchCards.Count > 0

        rptPanels.DataSource = dashboard.Panels
        rptPanels.DataBind()

        ' The parameters are appended with "&", so each NavigateUrl is expected to already contain
        ' a query string. The link whose key matches the current dashboard, ignoring case, is
        ' flagged active.
        rptDashboardLinks.DataSource = dashboard.DashboardLinks _
            .Select(Function(item) New With {
                .Title = item.Title,
                .NavigateUrl = item.NavigateUrl & "&branchId=" & selectedBranchId.ToString(CultureInfo.InvariantCulture) & "&fromDate=" & dashboard.FromDate.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture) & "&toDate=" & dashboard.ToDate.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture),
                .IsActive = String.Equals(item.Key, dashboard.Key, StringComparison.OrdinalIgnoreCase)
            }) _
            .ToList()
        rptDashboardLinks.DataBind()
    End Sub

    ''' <summary>
    ''' Tries the invariant culture first, then the server's current culture, and otherwise returns
    ''' the fallback. An empty or null value, such as a missing query parameter, gives the fallback.
    ''' Any time part is dropped.
    ''' </summary>
    Private Function ParseDateInput(value As String, fallbackValue As Date) As Date
        Dim parsed As Date
        If Date.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.None, parsed) Then
            Return parsed.Date
        End If

        If Date.TryParse(value, parsed) Then
            Return parsed.Date
        End If

        Return fallbackValue.Date
    End Function
End Class
