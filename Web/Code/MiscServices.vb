' Holds a plain description type for master-data entities and a base page for signed-in screens.
' During OnLoad, AuthenticatedPage first disables caching, then sends unauthenticated requests to
' the login page. It signs out users whose identity can't be resolved and redirects users missing
' any required permission, before running the normal page load.
Imports System.Web
Imports System.Web.Security

Public Class MasterDataDefinition
    Public Property Key As String
    Public Property TableName As String
    Public Property DisplayPlural As String
    Public Property DisplaySingular As String
    Public Property Eyebrow As String
    Public Property HasBranchScope As Boolean
    Public Property HasAbbreviation As Boolean
    Public Property PageUrl As String
End Class

Public Class AuthenticatedPage
    Inherits BasePage

    Private ReadOnly _currentUserService As New CurrentUserService()

    Protected ReadOnly Property CurrentUser As UserIdentity
        Get
            Return _currentUserService.GetCurrentUser()
        End Get
    End Property

    ''' <summary>
    ''' Derived pages override this to list permission keys, and every key must be held. The default
    ''' empty list lets any signed-in user through.
    ''' </summary>
    Protected Overridable ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return Enumerable.Empty(Of String)()
        End Get
    End Property

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        ' These headers are set first, so they also apply to the redirect responses sent below.
        Response.Cache.SetCacheability(HttpCacheability.NoCache)
        Response.Cache.SetNoStore()
        Response.Cache.SetExpires(DateTime.UtcNow.AddMinutes(-1))
        Response.Cache.SetRevalidation(HttpCacheRevalidation.AllCaches)

        If Not Request.IsAuthenticated Then
            FormsAuthentication.RedirectToLoginPage()
            Return
        End If

        Dim currentUserIdentity = CurrentUser
        ' A request that is authenticated but resolves to no current user is signed out before
        ' being sent to login.
        If currentUserIdentity Is Nothing Then
            FormsAuthentication.SignOut()
            FormsAuthentication.RedirectToLoginPage()
            Return
        End If

        Dim missingPermissions = RequiredPermissionKeys.Where(Function(key) Not currentUserIdentity.HasPermission(key)).ToList()
        If missingPermissions.Count > 0 Then
            Response.StatusCode = 403
            ' Passing True ends the response at once, so no postback event handler of the page
            ' runs for a user who lacks the required permissions.
            Response.Redirect("~/Dashboard/Home.aspx?denied=1", True)
        End If

        MyBase.OnLoad(e)
    End Sub
End Class
