Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' Drives the running site over HTTP as a browser would: keeps the cookies, reads the page's form
''' fields (hidden state, inputs, selects, text areas) and posts them back with the changes a test
''' makes. The site's address comes from SITE_URL (default http://127.0.0.1:8080).
''' </summary>
Public Class SiteClient
    Public Shared ReadOnly BaseUrl As String = If(Environment.GetEnvironmentVariable("SITE_URL"), "http://127.0.0.1:8080").TrimEnd("/"c)
    Private ReadOnly _cookies As New CookieContainer()
    Public Property Html As String = String.Empty
    Public Property Url As String = String.Empty
    Public Property Status As Integer
    ''' <summary>False: a redirect is not followed (e.g. one that leaves the site); its target is in Location.</summary>
    Public Property FollowRedirects As Boolean = True
    Public Property Location As String

    ''' <summary>Signs in on the login page; the built-in users' password is admin123.</summary>
    Public Shared Function SignedIn(Optional userName As String = "admin", Optional password As String = "admin123") As SiteClient
        Dim client As New SiteClient()
        client.Get("/Account/Login.aspx")
        client.Post(New Dictionary(Of String, String) From {{"txtUserName", userName}, {"txtPassword", password}}, "btnLogin")
        If client.Url.Contains("/Account/Login.aspx") Then Throw New InvalidOperationException("Sign-in failed for " & userName)
        Return client
    End Function

    Public Function [Get](path As String) As String
        Return Send(If(path.StartsWith("http"), path, BaseUrl & path), Nothing)
    End Function

    ''' <summary>
    ''' Posts the current page's form back. Fields are matched by the end of their name, so
    ''' "txtName" finds "ctl00$MainContent$txtName". A button is named the same way; eventTarget
    ''' raises a postback from a control such as a link or an auto-postback list.
    ''' </summary>
    Public Function Post(changes As IDictionary(Of String, String), Optional button As String = Nothing, Optional eventTarget As String = Nothing, Optional eventArgument As String = "") As String
        Dim fields = ReadFormFields(Html)
        If changes IsNot Nothing Then
            For Each change In changes
                Dim key = FieldName(fields.Keys, change.Key)
                If change.Value Is Nothing Then fields.Remove(key) Else fields(key) = change.Value
            Next
        End If
        If button IsNot Nothing Then
            Dim buttonName = FieldName(ButtonNames(Html), button)
            fields(buttonName) = "x"
        End If
        If eventTarget IsNot Nothing Then
            Dim names = fields.Keys.Concat(Regex.Matches(Html, "__doPostBack\(&#39;([^&]+)&#39;|__doPostBack\('([^']+)'").Cast(Of Match)().Select(Function(m) m.Groups(1).Value & m.Groups(2).Value))
            fields("__EVENTTARGET") = FieldName(names, eventTarget)
            fields("__EVENTARGUMENT") = eventArgument
        End If
        Dim action = WebUtility.HtmlDecode(Regex.Match(Html, "<form[^>]*action=""([^""]*)""", RegexOptions.IgnoreCase).Groups(1).Value)
        Dim target = New Uri(New Uri(Url), If(action = String.Empty, Url, action)).ToString()
        Dim body = String.Join("&", fields.Select(Function(f) WebUtility.UrlEncode(f.Key) & "=" & WebUtility.UrlEncode(If(f.Value, String.Empty))))
        Return Send(target, body)
    End Function

    ''' <summary>
    ''' Posts the current page's form as multipart/form-data with a text file (an SVG, say) in the
    ''' file input whose name ends with fileField, pressing the given button.
    ''' </summary>
    Public Function PostFile(fileField As String, fileName As String, fileText As String, button As String) As String
        Dim fields = ReadFormFields(Html)
        fields(FieldName(ButtonNames(Html), button)) = "x"
        Dim fileInputs = Regex.Matches(Html, "<input[^>]*type=""file""[^>]*>", RegexOptions.IgnoreCase).Cast(Of Match)().Select(Function(m) Attribute(m.Value, "name"))
        Dim boundary = "----SiteClient" & Guid.NewGuid().ToString("N")
        Dim body As New StringBuilder()
        For Each f In fields
            body.Append("--" & boundary & vbCrLf & "Content-Disposition: form-data; name=""" & f.Key & """" & vbCrLf & vbCrLf & f.Value & vbCrLf)
        Next
        body.Append("--" & boundary & vbCrLf & "Content-Disposition: form-data; name=""" & FieldName(fileInputs, fileField) & """; filename=""" & fileName & """" & vbCrLf)
        body.Append("Content-Type: application/octet-stream" & vbCrLf & vbCrLf & fileText & vbCrLf & "--" & boundary & "--" & vbCrLf)
        Dim action = WebUtility.HtmlDecode(Regex.Match(Html, "<form[^>]*action=""([^""]*)""", RegexOptions.IgnoreCase).Groups(1).Value)
        Return Send(New Uri(New Uri(Url), If(action = String.Empty, Url, action)).ToString(), body.ToString(), "multipart/form-data; boundary=" & boundary)
    End Function

    ''' <summary>The text of the element with the given id's end, tags stripped.</summary>
    Public Function Text(idEnd As String) As String
        Dim m = Regex.Match(Html, "<(\w+)[^>]*\sid=""[^""]*" & Regex.Escape(idEnd) & """[^>]*>(.*?)</\1>", RegexOptions.Singleline)
        Return WebUtility.HtmlDecode(Regex.Replace(m.Groups(2).Value, "<[^>]+>", " ")).Trim()
    End Function

    ''' <summary>The page's visible text, tags stripped and white space folded.</summary>
    Public ReadOnly Property PlainText As String
        Get
            Dim body = Regex.Replace(Html, "<(script|style)[^>]*>.*?</\1>", " ", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
            Return Regex.Replace(WebUtility.HtmlDecode(Regex.Replace(body, "<[^>]+>", " ")), "\s+", " ")
        End Get
    End Property

    Public Function Field(nameEnd As String) As String
        Dim fields = ReadFormFields(Html)
        Return fields(FieldName(fields.Keys, nameEnd))
    End Function

    ''' <summary>Posts a JSON body to a path (the AI help endpoints).</summary>
    Public Function PostJson(path As String, json As String) As String
        Return Send(BaseUrl & path, json, "application/json")
    End Function

    Private Function Send(target As String, body As String, Optional contentType As String = "application/x-www-form-urlencoded") As String
        Dim request = CType(WebRequest.Create(target), HttpWebRequest)
        request.CookieContainer = _cookies
        request.AllowAutoRedirect = FollowRedirects
        request.Timeout = 120000
        If body IsNot Nothing Then
            request.Method = "POST"
            request.ContentType = contentType
            Dim bytes = Encoding.UTF8.GetBytes(body)
            Using stream = request.GetRequestStream()
                stream.Write(bytes, 0, bytes.Length)
            End Using
        End If
        Dim response As HttpWebResponse
        Try
            response = CType(request.GetResponse(), HttpWebResponse)
        Catch ex As WebException When ex.Response IsNot Nothing
            response = CType(ex.Response, HttpWebResponse)
        End Try
        Using response
            Using reader As New StreamReader(response.GetResponseStream(), Encoding.UTF8)
                Html = reader.ReadToEnd()
            End Using
            Url = response.ResponseUri.ToString()
            Status = CInt(response.StatusCode)
            Location = response.Headers("Location")
        End Using
        Return Html
    End Function

    Private Shared Function FieldName(names As IEnumerable(Of String), nameEnd As String) As String
        Dim found = names.FirstOrDefault(Function(n) n = nameEnd OrElse n.EndsWith("$" & nameEnd))
        Return If(found, nameEnd)
    End Function

    Private Shared Function ButtonNames(html As String) As IEnumerable(Of String)
        Return Regex.Matches(html, "<input[^>]*type=""(?:submit|image)""[^>]*>", RegexOptions.IgnoreCase).Cast(Of Match)().
            Select(Function(m) Attribute(m.Value, "name")).Where(Function(n) n IsNot Nothing).ToList()
    End Function

    Private Shared Function Attribute(tag As String, name As String) As String
        Dim m = Regex.Match(tag, "\s" & name & "=""([^""]*)""", RegexOptions.IgnoreCase)
        Return If(m.Success, WebUtility.HtmlDecode(m.Groups(1).Value), Nothing)
    End Function

    ''' <summary>What a browser would post: text and hidden inputs, checked boxes, selected options.</summary>
    Public Shared Function ReadFormFields(html As String) As Dictionary(Of String, String)
        Dim fields As New Dictionary(Of String, String)()
        For Each m As Match In Regex.Matches(html, "<input[^>]*>", RegexOptions.IgnoreCase)
            Dim name = Attribute(m.Value, "name")
            Dim kind = If(Attribute(m.Value, "type"), "text").ToLowerInvariant()
            If name Is Nothing OrElse kind = "submit" OrElse kind = "image" OrElse kind = "button" OrElse kind = "file" Then Continue For
            If (kind = "checkbox" OrElse kind = "radio") AndAlso Not Regex.IsMatch(m.Value, "\schecked", RegexOptions.IgnoreCase) Then Continue For
            fields(name) = If(Attribute(m.Value, "value"), If(kind = "checkbox", "on", String.Empty))
        Next
        For Each m As Match In Regex.Matches(html, "<textarea[^>]*>(.*?)</textarea>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Dim name = Attribute(m.Value, "name")
            If name IsNot Nothing Then fields(name) = WebUtility.HtmlDecode(m.Groups(1).Value).TrimStart(ControlChars.Lf, ControlChars.Cr)
        Next
        For Each m As Match In Regex.Matches(html, "<select[^>]*>(.*?)</select>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Dim name = Attribute(m.Value, "name")
            If name Is Nothing Then Continue For
            Dim options = Regex.Matches(m.Groups(1).Value, "<option[^>]*>", RegexOptions.IgnoreCase).Cast(Of Match)().ToList()
            Dim chosen = If(options.FirstOrDefault(Function(o) Regex.IsMatch(o.Value, "\sselected", RegexOptions.IgnoreCase)), options.FirstOrDefault())
            If chosen IsNot Nothing Then fields(name) = If(Attribute(chosen.Value, "value"), String.Empty)
        Next
        Return fields
    End Function

    ''' <summary>The value of the option whose text contains the given text, in the select whose name ends so.</summary>
    Public Function OptionValue(selectNameEnd As String, optionText As String) As String
        For Each m As Match In Regex.Matches(Html, "<select[^>]*>(.*?)</select>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Dim name = Attribute(m.Value, "name")
            If name Is Nothing OrElse Not (name = selectNameEnd OrElse name.EndsWith("$" & selectNameEnd)) Then Continue For
            For Each o As Match In Regex.Matches(m.Groups(1).Value, "<option([^>]*)>([^<]*)<", RegexOptions.IgnoreCase)
                If WebUtility.HtmlDecode(o.Groups(2).Value).Contains(optionText) Then Return Attribute(o.Groups(1).Value, "value")
            Next
        Next
        Throw New InvalidOperationException("No option '" & optionText & "' in " & selectNameEnd)
    End Function

    ''' <summary>
    ''' The cell texts of each body and footer row of the grid whose id ends so (an empty grid renders
    ''' no table, so no rows); the page must not have failed.
    ''' </summary>
    Public Function GridRows(gridId As String) As List(Of String())
        Xunit.Assert.True(Status = 200 AndAlso Not Url.Contains("Error.aspx"), Url)
        Dim table = Regex.Match(Html, "<table[^>]*id=""[^""]*" & gridId & """[^>]*>(.*?)</table>", RegexOptions.Singleline)
        Return Regex.Matches(table.Groups(1).Value, "<tr[^>]*>(.*?)</tr>", RegexOptions.Singleline).Cast(Of Match)().
            Where(Function(r) Not r.Value.Contains("<th")).
            Select(Function(r) Regex.Matches(r.Groups(1).Value, "<td[^>]*>(.*?)</td>", RegexOptions.Singleline).Cast(Of Match)().
                Select(Function(c) WebUtility.HtmlDecode(Regex.Replace(c.Groups(1).Value, "<[^>]+>", String.Empty)).Replace(ChrW(160), " ").Trim()).ToArray()).
            Where(Function(cells) cells.Length > 1 AndAlso cells.Any(Function(c) c <> String.Empty)).ToList()
    End Function
End Class
