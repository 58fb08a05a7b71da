' Resolves the signed-in user for the current web request from the forms-authentication cookie,
' then reuses a user cached in session state or loads one from the user repository and caches it.
' A cached user is reused only while its stored session token, user id and branch agree with the
' cookie payload and the selected branch. SetSelectedBranch evicts the cached user so that the
' next lookup reloads it for the new branch. All methods share the same three session keys.
Imports System.Configuration
Imports System.Web
Imports System.Web.Security

Public Class CurrentUserService
    ''' <summary>
    ''' StoreCurrentUserInternal writes these three session entries together, and Clear removes all
    ''' three.
    ''' </summary>
    Private Const SessionKey As String = "CurrentUser"
    Private Const SessionTokenKey As String = "CurrentUserSessionToken"
    Private Const BranchIdKey As String = "CurrentBranchId"
    Private ReadOnly _userRepository As New UserRepository()

    ''' <summary>
    ''' Needs both an authenticated request principal and a valid ticket payload, and returns
    ''' Nothing if either is missing.
    ''' </summary>
    Public Function GetCurrentUser() As UserIdentity
        Return GetCurrentUser(requireAuthenticatedContext:=True)
    End Function

    ''' <summary>
    ''' Skips the context.User check and relies only on the decrypted cookie ticket, so it can
    ''' resolve a user even when the principal is not marked authenticated.
    ''' </summary>
    Public Function GetCurrentUserFromAuthTicket() As UserIdentity
        Return GetCurrentUser(requireAuthenticatedContext:=False)
    End Function

    Private Function GetCurrentUser(requireAuthenticatedContext As Boolean) As UserIdentity
        Dim context = HttpContext.Current

        If context Is Nothing Then
            Return Nothing
        End If

        ' GetTicketData returns Nothing for a missing, blank, undecryptable or expired cookie.
        Dim payload = GetTicketData(context)

        If requireAuthenticatedContext Then
            If context.User Is Nothing OrElse context.User.Identity Is Nothing OrElse Not context.User.Identity.IsAuthenticated Then
                Return Nothing
            End If
        End If

        ' A user id of zero or below counts as no user.
        If payload Is Nothing OrElse payload.UserId <= 0 Then
            Return Nothing
        End If

        Dim cached = TryGetCachedUser(context, payload)
        If cached IsNot Nothing Then
            Return cached
        End If

        ' On a cache miss, the repository lookup gets the config flag and the session's branch,
        ' which is 0 when none is chosen.
        Dim useLegacySqlAuth = IsLegacySqlAuthEnabled()
        Dim selectedBranchId = GetSelectedBranchId()
        Dim currentUser = _userRepository.FindByUserId(payload.UserId, useLegacySqlAuth, selectedBranchId)
        If currentUser IsNot Nothing Then
            ' Copying the cookie's token onto the user makes the stored token match the cookie, so
            ' TryGetCachedUser accepts this user on later requests.
            currentUser.SessionToken = payload.SessionToken
            StoreCurrentUserInternal(context, currentUser)
        End If

        Return currentUser
    End Function

    Public Sub StoreCurrentUser(user As UserIdentity)
        If user Is Nothing Then
            Return
        End If

        Dim context = HttpContext.Current
        If context Is Nothing Then
            Return
        End If

        StoreCurrentUserInternal(context, user)
    End Sub

    ''' <summary>
    ''' Clear also removes the branch, so the next lookup reloads the user with selected branch 0.
    ''' </summary>
    Public Sub Clear()
        Dim context = HttpContext.Current
        If context Is Nothing Then
            Return
        End If

        context.Session.Remove(SessionKey)
        context.Session.Remove(SessionTokenKey)
        context.Session.Remove(BranchIdKey)
    End Sub

    Public Function HasPermission(permissionKey As String) As Boolean
        Dim currentUser = GetCurrentUser()
        Return currentUser IsNot Nothing AndAlso currentUser.HasPermission(permissionKey)
    End Function

    ''' <summary>
    ''' Returns 0 when there is no context or session, nothing is stored, or the stored value is not
    ''' an integer. For example, a stored 5 becomes "5" and then 5.
    ''' </summary>
    Public Function GetSelectedBranchId() As Integer
        Dim context = HttpContext.Current
        If context Is Nothing OrElse context.Session Is Nothing Then
            Return 0
        End If

        Dim branchIdObj As Object = context.Session(BranchIdKey)
        If branchIdObj Is Nothing Then
            Return 0
        End If

        Dim branchId As Integer
        Integer.TryParse(Convert.ToString(branchIdObj), branchId)
        Return branchId
    End Function

    ''' <summary>
    ''' Only the cached user and token are dropped, so the next GetCurrentUser misses the cache and
    ''' reloads for this branch. StoreCurrentUserInternal then overwrites the branch with the loaded
    ''' user's BranchId.
    ''' </summary>
    Public Sub SetSelectedBranch(branchId As Integer)
        Dim context = HttpContext.Current
        If context Is Nothing OrElse context.Session Is Nothing Then
            Return
        End If

        context.Session(BranchIdKey) = branchId
        context.Session.Remove(SessionKey)
        context.Session.Remove(SessionTokenKey)
    End Sub

    ''' <summary>
    ''' The checks run in order, and any mismatch returns Nothing, which makes the caller reload
    ''' from the repository.
    ''' </summary>
    Private Function TryGetCachedUser(context As HttpContext, payload As FormsAuthTicketData) As UserIdentity
        If context.Session Is Nothing Then
            Return Nothing
        End If

        Dim currentUser = TryCast(context.Session(SessionKey), UserIdentity)
        If currentUser Is Nothing Then
            Return Nothing
        End If

        ' A missing stored token converts to an empty string. The comparison is ordinal, so a
        ' token differing only in case also misses the cache.
        Dim cachedToken = Convert.ToString(context.Session(SessionTokenKey))
        If Not String.Equals(cachedToken, payload.SessionToken, StringComparison.Ordinal) Then
            Return Nothing
        End If

        Dim selectedBranchId = GetSelectedBranchId()
        ' Branch 0 means no selection and skips this check. With branch 3 selected and a cached
        ' user on branch 2, the cache misses.
        If selectedBranchId > 0 AndAlso currentUser.BranchId <> selectedBranchId Then
            Return Nothing
        End If

        If currentUser.UserId <> payload.UserId Then
            Return Nothing
        End If

        Return currentUser
    End Function

    Private Sub StoreCurrentUserInternal(context As HttpContext, user As UserIdentity)
        If context Is Nothing OrElse context.Session Is Nothing OrElse user Is Nothing Then
            Return
        End If

        context.Session(SessionKey) = user
        context.Session(SessionTokenKey) = user.SessionToken
        context.Session(BranchIdKey) = user.BranchId
    End Sub

    Private Function GetTicketData(context As HttpContext) As FormsAuthTicketData
        Dim cookie = context.Request.Cookies(FormsAuthentication.FormsCookieName)
        If cookie Is Nothing OrElse String.IsNullOrWhiteSpace(cookie.Value) Then
            Return Nothing
        End If

        Try
            ' Any exception from decrypting or deserializing lands in the Catch and is treated
            ' like a missing cookie.
            Dim ticket = FormsAuthentication.Decrypt(cookie.Value)
            If ticket Is Nothing OrElse ticket.Expired Then
                Return Nothing
            End If

            Return FormsAuthTicketData.Deserialize(ticket.UserData)
        Catch
            Return Nothing
        End Try
    End Function

    Private Function IsLegacySqlAuthEnabled() As Boolean
        ' The match is case-insensitive, so "TRUE" also enables it. A missing setting gives False.
        Return String.Equals(ConfigurationManager.AppSettings("UseLegacySqlAuth"), "true", StringComparison.OrdinalIgnoreCase)
    End Function
End Class
