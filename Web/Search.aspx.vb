' Shows search results and recommendations for the current user: on first load the term comes from
' the q query string, and both lists are fetched from one service and bound. Clicking search
' redirects back here with the encoded term, so each button search reruns the first-load path as a
' fresh request.
Imports System.Web.SessionState

Public Partial Class SearchPage
    Inherits AuthenticatedPage
    Implements IRequiresSessionState

    Private ReadOnly _service As New GlobalSearchService()

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Title = "Search"

        If Not IsPostBack Then
            ' A missing q becomes an empty term, which shows the prompt rather than a result
            ' count.
            txtSearchTerm.Text = If(Request.QueryString("q"), String.Empty)
            BindResults()
        End If
    End Sub

    Protected Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        ' Passing False and then calling CompleteRequest ends the request without the thread abort
        ' that a plain redirect raises.
        Response.Redirect("~/Search.aspx?q=" & Server.UrlEncode(txtSearchTerm.Text.Trim()), False)
        Context.ApplicationInstance.CompleteRequest()
    End Sub

    Private Sub BindResults()
        Dim term = txtSearchTerm.Text.Trim()
        Dim results = _service.Search(CurrentUser, term)
        Dim recommendations = _service.GetRecommendations(CurrentUser, term)

        rptRecommendations.DataSource = recommendations
        rptRecommendations.DataBind()
        pnlRecommendations.Visible = recommendations.Count > 0

        gvSearchResults.DataSource = results
        gvSearchResults.DataBind()

        If term.Length = 0 Then
            lblSearchMessage.Text = "Enter a keyword to search across the areas available to your role."
            lblSearchMessage.CssClass = "status-message"
        Else
            lblSearchMessage.Text = results.Count.ToString() & " result(s) found."
            lblSearchMessage.CssClass = "status-message status-success"
        End If
    End Sub
End Class
