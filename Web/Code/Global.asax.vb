' Handles application-wide ASP.NET events. At start-up it ensures database tables and then seed
' data, in that order. On each authenticated request it rebuilds the principal with the roles
' carried in the forms ticket. On an unhandled error it logs the exception and sends the user to
' Error.aspx with a reference id. The two shared services are created once and used by every
' request.
Imports System
Imports System.Web
Imports System.Web.Security
Imports System.Security.Principal

Public Class Global_asax
    Inherits System.Web.HttpApplication

    Private Shared ReadOnly _systemErrorLogService As New SystemErrorLogService()
    Private Shared ReadOnly _currentUserService As New CurrentUserService()

    Protected Sub Application_Start(sender As Object, e As EventArgs)
        Dim bootstrapService As New MasterDataBootstrapService()
        bootstrapService.EnsureTables()

        Dim securityBootstrapService As New SecurityBootstrapService()
        securityBootstrapService.EnsureSeedData()
    End Sub

    Protected Sub Application_AuthenticateRequest(sender As Object, e As EventArgs)
        If Context Is Nothing OrElse Context.User Is Nothing Then Return
        If Not Context.User.Identity.IsAuthenticated Then Return

        Dim cookie As HttpCookie = Context.Request.Cookies(FormsAuthentication.FormsCookieName)
        If cookie Is Nothing OrElse String.IsNullOrWhiteSpace(cookie.Value) Then Return

        Try
            ' A cookie that fails to decrypt, or user data that fails to deserialize, lands in the
            ' Catch, which signs the user out. The current request keeps the principal it already
            ' had.
            Dim authTicket As FormsAuthenticationTicket = FormsAuthentication.Decrypt(cookie.Value)
            If authTicket Is Nothing Then Return

            Dim userData As FormsAuthTicketData = FormsAuthTicketData.Deserialize(authTicket.UserData)
            Dim roleArray As String() = userData.Roles.ToArray()
            ' The existing identity is kept and only the ticket's roles are attached, so later
            ' role checks in the pipeline see those roles.
            Context.User = New GenericPrincipal(Context.User.Identity, roleArray)
        Catch
            FormsAuthentication.SignOut()
        End Try
    End Sub

    Protected Sub Application_Error(sender As Object, e As EventArgs)
        Dim currentContext As HttpContext = HttpContext.Current
        If currentContext Is Nothing Then Return

        Dim lastException As Exception = Server.GetLastError()
        If lastException Is Nothing Then Return

        Dim currentPath As String = String.Empty
        If currentContext.Request IsNot Nothing Then
            currentPath = Convert.ToString(currentContext.Request.AppRelativeCurrentExecutionFilePath)
        End If

        ' Errors raised on the error page itself, the favicon or .axd handlers are neither logged
        ' nor redirected, which keeps a failing Error.aspx from looping.
        If currentPath.Equals("~/Error.aspx", StringComparison.OrdinalIgnoreCase) _
            OrElse currentPath.Equals("~/favicon.ico", StringComparison.OrdinalIgnoreCase) _
            OrElse currentPath.IndexOf(".axd", StringComparison.OrdinalIgnoreCase) >= 0 Then
            Return
        End If

        Dim currentUser As UserIdentity = Nothing
        ' A failure while resolving the user is swallowed so the error is still logged, with a
        ' Nothing user.
        Try
            currentUser = _currentUserService.GetCurrentUser()
        Catch
        End Try

        Dim referenceId As String = _systemErrorLogService.LogUnhandledError(currentContext, lastException, currentUser)
        Server.ClearError()

        Dim errorUrl As String = "~/Error.aspx?ref=" & HttpUtility.UrlEncode(referenceId)
        ' Pages get a redirect that does not end the response, followed by CompleteRequest. Other
        ' handlers get a server-side transfer instead.
        If currentContext.CurrentHandler IsNot Nothing AndAlso TypeOf currentContext.CurrentHandler Is System.Web.UI.Page Then
            Response.Redirect(errorUrl, False)
            currentContext.ApplicationInstance.CompleteRequest()
        Else
            Server.Transfer(errorUrl, False)
        End If
    End Sub

End Class
