' Lists the help guide's sections in a repeater, binding them only on the first request; the page
' requires no permission keys.
Imports System.Web.UI.WebControls

Partial Class Help_IndexPage
    Inherits AuthenticatedPage

    Private ReadOnly _helpGuideService As New HelpGuideService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return Enumerable.Empty(Of String)()
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Title = "Help & Guide"

        ' Binding only on the first request keeps postbacks from querying the service again.
        If Not IsPostBack Then
            rptSections.DataSource = _helpGuideService.GetSections()
            rptSections.DataBind()
        End If
    End Sub

End Class
