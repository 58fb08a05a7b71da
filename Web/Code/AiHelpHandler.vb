' Serves AI help requests as JSON. It accepts only POST and reads a JSON body holding a page path,
' page title and question. It then asks the shared help service for a reply for the current user
' and writes it back as ok, answer and source fields. Responses are marked non-cacheable, and any
' unexpected failure still returns a friendly built-in guidance reply.
Imports System.IO
Imports System.Web
Imports System.Web.Script.Serialization

Public Class AiHelpHandler
    Implements IHttpHandler

    ''' <summary>
    ''' These instances are shared by every request the handler serves, so concurrent requests use
    ''' them at the same time.
    ''' </summary>
    Private Shared ReadOnly _service As New AiHelpService()
    Private Shared ReadOnly _currentUserService As New CurrentUserService()

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return False
        End Get
    End Property

    Public Sub ProcessRequest(context As HttpContext) Implements IHttpHandler.ProcessRequest
        context.Response.Clear()
        context.Response.ContentType = "application/json"
        context.Response.Cache.SetCacheability(HttpCacheability.NoCache)
        context.Response.Cache.SetNoStore()

        Dim serializer As New JavaScriptSerializer()
        ' This lifts the serializer's default length limit, so large request bodies and long
        ' answers don't fail to serialize.
        serializer.MaxJsonLength = Int32.MaxValue

        Try
            ' The method check ignores case, and any other verb gets a 405 with ok set to false.
            If Not String.Equals(context.Request.HttpMethod, "POST", StringComparison.OrdinalIgnoreCase) Then
                context.Response.StatusCode = 405
                context.Response.Write(serializer.Serialize(New Dictionary(Of String, Object) From {
                    {"ok", False},
                    {"answer", "AI Help only accepts POST requests."},
                    {"source", "system"}
                }))
                Return
            End If

            Dim requestBody As String = String.Empty
            Using reader As New StreamReader(context.Request.InputStream)
                requestBody = reader.ReadToEnd()
            End Using

            Dim pagePath As String = String.Empty
            Dim pageTitle As String = String.Empty
            Dim question As String = String.Empty

            Try
                ' TryCast yields Nothing when the body is a JSON array or scalar. Malformed JSON
                ' throws, and the empty Catch below keeps all three fields empty, so the service
                ' is still called.
                Dim fields As Dictionary(Of String, Object) = TryCast(serializer.DeserializeObject(requestBody), Dictionary(Of String, Object))
                If fields IsNot Nothing Then
                    ' A missing key or a JSON null both end up as an empty string.
                    pagePath = Convert.ToString(If(fields.ContainsKey("pagePath"), fields("pagePath"), String.Empty))
                    pageTitle = Convert.ToString(If(fields.ContainsKey("pageTitle"), fields("pageTitle"), String.Empty))
                    question = Convert.ToString(If(fields.ContainsKey("question"), fields("question"), String.Empty))
                End If
            Catch
            End Try

            Dim currentUser As UserIdentity = _currentUserService.GetCurrentUserFromAuthTicket()
            Dim reply As AiHelpReplyRecord = _service.GetReply(currentUser, pagePath, pageTitle, question)
            ' Only an error reply gives a 400. A Nothing reply still gets a 200, but with ok
            ' false, an empty answer and source "system".
            context.Response.StatusCode = If(reply IsNot Nothing AndAlso reply.IsError, 400, 200)
            context.Response.Write(serializer.Serialize(New Dictionary(Of String, Object) From {
                {"ok", If(reply Is Nothing OrElse reply.IsError, False, True)},
                {"answer", If(reply Is Nothing, String.Empty, reply.Answer)},
                {"source", If(reply Is Nothing, "system", reply.Source)}
            }))
        Catch
            ' Any failure outside body parsing, such as the user lookup or the service call, is
            ' reported as a success with built-in guidance rather than an error status.
            context.Response.StatusCode = 200
            context.Response.Write(serializer.Serialize(New Dictionary(Of String, Object) From {
                {"ok", True},
                {"answer", "AI Help is using built-in page guidance right now. Ask what this page does, what the fields mean, or how to complete the workflow."},
                {"source", "built-in help"}
            }))
        End Try
    End Sub
End Class
