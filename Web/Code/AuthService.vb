' Signs users in and out with forms authentication, and keeps the cookie, session, current-user
' store, draft cleanup and audit log in step. SignIn validates credentials, clears the old session
' and the user's drafts, then issues an encrypted ticket cookie and records the user. SignOut
' reads the current user before clearing anything, so drafts and the audit entry can still be tied
' to that user. Both methods call ResetSessionState.
Imports System.Configuration
Imports System.Web
Imports System.Web.Security

Public Class AuthService
    Private ReadOnly _userRepository As UserRepository
    Private ReadOnly _currentUserService As CurrentUserService
    Private ReadOnly _auditService As New AuditTrailService
    Private ReadOnly _transactionDraftService As New TransactionDraftService

    Public Sub New()
        _userRepository = New UserRepository()
        _currentUserService = New CurrentUserService()
    End Sub

    Public Function SignIn(userName As String, password As String, rememberMe As Boolean) As Boolean
        ' A Nothing result means rejected credentials. The config flag chooses which validation
        ' path the repository takes.
        Dim user As UserIdentity = _userRepository.ValidateCredentials(userName, password, IsLegacySqlAuthEnabled())
        If user Is Nothing Then Return False

        ' Clears and abandons any session from before this login, so its data does not carry into
        ' the new identity.
        ResetSessionState()

        _transactionDraftService.ClearUserDrafts(user.UserId)

        ' With rememberMe, a ticket issued at 10:00 UTC expires seven days later; without it, at
        ' 10:30 UTC.
        Dim timeout As TimeSpan = If(rememberMe, TimeSpan.FromDays(7), TimeSpan.FromMinutes(30))
        Dim issuedAt As DateTime = DateTime.UtcNow
        Dim sessionToken As String = Guid.NewGuid().ToString("N")
        ' The ticket's user data holds the serialized user id, the new session token and the role
        ' names. The same token is stored on the user object.
        Dim roleNames As String = FormsAuthTicketData.Serialize(user.UserId, sessionToken, user.Roles.ConvertAll(Of String)(Function(item) item.RoleName))
        user.SessionToken = sessionToken
        Dim ticket As New FormsAuthenticationTicket(1, user.UserName, issuedAt, issuedAt.Add(timeout), rememberMe, roleNames)
        Dim ticketValue As String = FormsAuthentication.Encrypt(ticket)
        ' Expires of DateTime.MinValue writes no expiry, so the cookie ends with the browser
        ' session. A remembered login gets the ticket's expiry time instead.
        Dim cookie As New HttpCookie(FormsAuthentication.FormsCookieName, ticketValue) With {
            .HttpOnly = True,
            .Secure = FormsAuthentication.RequireSSL,
            .Expires = If(rememberMe, issuedAt.Add(timeout), DateTime.MinValue)
        }

        HttpContext.Current.Response.Cookies.Add(cookie)
        _currentUserService.StoreCurrentUser(user)
        _auditService.Log(user, "Login", "Security", "Login", user.UserId.ToString(), "User signed in.", $"Login successful for user '{user.UserName}'.")
        Return True
    End Function

    Public Sub SignOut()
        ' The user must be read before Clear below, or the drafts and the logout audit could not
        ' be tied to anyone.
        Dim currentUser As UserIdentity = _currentUserService.GetCurrentUser()
        If currentUser IsNot Nothing Then
            _transactionDraftService.ClearUserDrafts(currentUser.UserId)
            _auditService.Log(currentUser, "Logout", "Security", "Login", currentUser.UserId.ToString(), "User signed out.", $"Logout completed for user '{currentUser.UserName}'.")
        End If
        _currentUserService.Clear()
        FormsAuthentication.SignOut()
        ResetSessionState()
    End Sub

    ''' <summary>
    ''' Does nothing outside a request, for example when HttpContext.Current is Nothing.
    ''' </summary>
    Private Shared Sub ResetSessionState()
        Dim context As HttpContext = HttpContext.Current
        If context Is Nothing Then Return

        If context.Session IsNot Nothing Then
            context.Session.Clear()
            context.Session.Abandon()
        End If

        ' The expired cookie is sent only when the request carried one. It tells the browser to
        ' drop the old session id.
        Dim sessionCookie As HttpCookie = context.Request.Cookies("ASP.NET_SessionId")
        If sessionCookie IsNot Nothing Then
            Dim expiredCookie As New HttpCookie("ASP.NET_SessionId", String.Empty) With {
                .Expires = DateTime.UtcNow.AddDays(-1)
            }
            context.Response.Cookies.Add(expiredCookie)
        End If
    End Sub

    ''' <summary>
    ''' Only the value "true", in any letter case, enables it. A missing key gives False.
    ''' </summary>
    Private Function IsLegacySqlAuthEnabled() As Boolean
        Return String.Equals(ConfigurationManager.AppSettings("UseLegacySqlAuth"), "true", StringComparison.OrdinalIgnoreCase)
    End Function
End Class
