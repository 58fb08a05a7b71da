''' <summary>
''' Serves a JSON help endpoint that accepts only POST, reads pagePath, pageTitle and question from
''' a JSON body, and sends them with the user from the auth ticket to AiHelpService.GetReply. The
''' reply's ok, answer and source are written back as JSON. Any exception turns into a fixed
''' built-in guidance answer, and every response is marked no-cache and no-store.
''' </summary>
Public Class AiHelpPage
    Inherits BasePage

    Private ReadOnly _service As New AiHelpService()
    Private ReadOnly _currentUserService As New CurrentUserService()

    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)

        ' Clearing first makes the JSON below the only body content, discarding anything written
        ' earlier.
        Response.Clear()
        Response.ContentType = "application/json"
        Response.Cache.SetCacheability(System.Web.HttpCacheability.NoCache)
        Response.Cache.SetNoStore()

        Dim serializer As New System.Web.Script.Serialization.JavaScriptSerializer()
        serializer.MaxJsonLength = Integer.MaxValue

        Try
            ' The method comparison ignores case; any non-POST request gets status 405 with ok
            ' False and source "system".
            If Not String.Equals(Request.HttpMethod, "POST", StringComparison.OrdinalIgnoreCase) Then
                Response.StatusCode = 405
                Response.Write(serializer.Serialize(New Dictionary(Of String, Object) From {
                    {"ok", False},
                    {"answer", "AI Help only accepts POST requests."},
                    {"source", "system"}
                }))
                Context.ApplicationInstance.CompleteRequest()
                Exit Sub
            End If

            Dim requestBody As String = String.Empty
            Using reader As New IO.StreamReader(Request.InputStream)
                requestBody = reader.ReadToEnd()
            End Using

            Dim pagePath As String = String.Empty
            Dim pageTitle As String = String.Empty
            Dim question As String = String.Empty

            ' A malformed body, or JSON that is not an object, leaves all three values empty
            ' instead of failing, and a missing key also yields an empty string.
            Try
                Dim payload = TryCast(serializer.DeserializeObject(requestBody), Dictionary(Of String, Object))
                If payload IsNot Nothing Then
                    pagePath = Convert.ToString(If(payload.ContainsKey("pagePath"), payload("pagePath"), String.Empty))
                    pageTitle = Convert.ToString(If(payload.ContainsKey("pageTitle"), payload("pageTitle"), String.Empty))
                    question = Convert.ToString(If(payload.ContainsKey("question"), payload("question"), String.Empty))
                End If
            Catch
            End Try

            Dim currentUser As UserIdentity = _currentUserService.GetCurrentUserFromAuthTicket()
            Dim reply As AiHelpReplyRecord = _service.GetReply(currentUser, pagePath, pageTitle, question)

            ' Status 400 is sent only when a reply exists and flags IsError. A Nothing reply gets
            ' 200 with ok False, an empty answer and source "system".
            Response.StatusCode = If(reply IsNot Nothing AndAlso reply.IsError, 400, 200)
            Response.Write(serializer.Serialize(New Dictionary(Of String, Object) From {
                {"ok", reply IsNot Nothing AndAlso Not reply.IsError},
                {"answer", If(reply Is Nothing, String.Empty, reply.Answer)},
                {"source", If(reply Is Nothing, "system", reply.Source)}
            }))
        Catch ex As Exception
            ' The fallback reports success (200, ok True) so the client shows built-in guidance
            ' instead of an error.
            Response.StatusCode = 200
            Response.Write(serializer.Serialize(New Dictionary(Of String, Object) From {
                {"ok", True},
                {"answer", "AI Help is using built-in page guidance right now. Ask what this page does, what the fields mean, or how to complete the workflow."},
                {"source", "built-in help"}
            }))
        End Try

        ' CompleteRequest skips the remaining pipeline events after the JSON is written.
        Context.ApplicationInstance.CompleteRequest()
    End Sub

End Class

Namespace ASP

    Public Class aihelp_aspx
        Inherits Global.AiHelpPage

        Public Sub New()
            Me.AppRelativeVirtualPath = "~/AiHelp.aspx"
            ' AppRelativeVirtualPath ties this class to ~/AiHelp.aspx. With SupportAutoEvents
            ' False, Page_ handlers are not auto-wired, but the OnLoad override still runs.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.InitializeCulture()
            Me.Request.ValidateInput()
        End Sub

    End Class

End Namespace
