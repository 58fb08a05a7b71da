' Shows the analytics page to users holding the REPORTS_VIEW permission, filling the repeater with
' dashboard links from AnalyticsService on the first request only.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class Analytics_IndexPage
    Inherits AuthenticatedPage

    Private ReadOnly _analyticsService As New AnalyticsService()

    Protected WithEvents rptDashboards As Repeater

    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return New String() {"REPORTS_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Title = "Analytics"

        ' Postbacks return before binding, so the dashboard links are fetched and bound only on
        ' the first load.
        If IsPostBack Then
            Return
        End If

        rptDashboards.DataSource = _analyticsService.GetDashboardLinks()
        rptDashboards.DataBind()
    End Sub
End Class
