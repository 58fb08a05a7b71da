' Builds WhatsApp links and sends WhatsApp messages for the signed-in user's enterprise, reading
' its WhatsApp settings through EnterpriseProfileService on each call. BuildManualUrl makes a
' wa.me link for the user to open. SendTextMessage posts a text message to the Graph messages
' endpoint with the enterprise's phone number id and token. Both pass the number through
' NormalizeMobile with the enterprise's default country code.
Imports System
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Web

Public Class WhatsAppEnterpriseService

    Private ReadOnly _enterpriseProfileService As New EnterpriseProfileService()

    Public Function BuildSendUrl(kind As String, transactionId As Integer, returnUrl As String) As String
        ' A null or blank return URL falls back to the dashboard page. Kind and return URL are
        ' URL-encoded so any & or ? inside them cannot split the query string.
        Dim safeReturnUrl As String = If(String.IsNullOrWhiteSpace(returnUrl), "~/Dashboard/Home.aspx", returnUrl)
        Return "~/WhatsAppSend.aspx?kind=" & HttpUtility.UrlEncode(kind) & "&id=" & transactionId.ToString(CultureInfo.InvariantCulture) & "&returnUrl=" & HttpUtility.UrlEncode(safeReturnUrl)
    End Function

    Public Function IsEnterpriseApiEnabled(currentUser As UserIdentity) As Boolean
        Dim enterprise As EnterpriseProfileRecord = _enterpriseProfileService.GetEnterprise(currentUser)
        Return enterprise IsNot Nothing AndAlso enterprise.WhatsAppApiEnabled
    End Function

    Public Function BuildManualUrl(currentUser As UserIdentity, mobileNo As String, message As String) As String
        Dim enterprise As EnterpriseProfileRecord = _enterpriseProfileService.GetEnterprise(currentUser)
        Dim normalizedMobile As String = NormalizeMobile(mobileNo, If(enterprise Is Nothing, String.Empty, enterprise.WhatsAppDefaultCountryCode))
        ' No digits in the number means no link, so callers get an empty string. This path does
        ' not check whether the API is enabled.
        If String.IsNullOrWhiteSpace(normalizedMobile) Then
            Return String.Empty
        End If

        Return "https://wa.me/" & normalizedMobile & "?text=" & HttpUtility.UrlEncode(message)
    End Function

    Public Function SendTextMessage(currentUser As UserIdentity, mobileNo As String, message As String, ByRef validationMessage As String) As Boolean
        Dim enterprise As EnterpriseProfileRecord = _enterpriseProfileService.GetEnterprise(currentUser)
        If enterprise Is Nothing Then
            validationMessage = "Enterprise information was not found."
            Return False
        End If

        If Not enterprise.WhatsAppApiEnabled Then
            validationMessage = "Enterprise WhatsApp API is not enabled."
            Return False
        End If

        ' Checks run in order: enterprise, enabled flag, phone number id and token, then mobile.
        ' The first gap ends the call with its own message.
        If String.IsNullOrWhiteSpace(enterprise.WhatsAppPhoneNumberId) OrElse String.IsNullOrWhiteSpace(enterprise.WhatsAppAccessToken) Then
            validationMessage = "WhatsApp API settings are incomplete."
            Return False
        End If

        Dim normalizedMobile As String = NormalizeMobile(mobileNo, enterprise.WhatsAppDefaultCountryCode)
        If String.IsNullOrWhiteSpace(normalizedMobile) Then
            validationMessage = "A valid mobile number was not found."
            Return False
        End If

        Dim apiVersion As String = If(String.IsNullOrWhiteSpace(enterprise.WhatsAppApiVersion), "v22.0", enterprise.WhatsAppApiVersion.Trim())
        Dim requestUrl As String = If(System.Configuration.ConfigurationManager.AppSettings("WhatsAppApiBaseUrl"), "https://graph.facebook.com/") & apiVersion & "/" & enterprise.WhatsAppPhoneNumberId.Trim() & "/messages"
        Dim requestBody As String = "{""messaging_product"":""whatsapp"",""to"":""" & EscapeJson(normalizedMobile) & """,""type"":""text"",""text"":{""preview_url"":false,""body"":""" & EscapeJson(message) & """}}"

        Try
            Dim request As HttpWebRequest = CType(WebRequest.Create(requestUrl), HttpWebRequest)
            request.Method = "POST"
            request.ContentType = "application/json"
            request.Headers(HttpRequestHeader.Authorization) = "Bearer " & enterprise.WhatsAppAccessToken.Trim()

            Dim requestPayload As Byte() = Encoding.UTF8.GetBytes(requestBody)
            request.ContentLength = requestPayload.Length
            Using requestStream As Stream = request.GetRequestStream()
                requestStream.Write(requestPayload, 0, requestPayload.Length)
            End Using

            Using response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
                ' Error statuses usually make GetResponse throw a WebException, which the Catch
                ' handles by appending the response body. Only WebException is caught there; other
                ' exceptions propagate.
                If CInt(response.StatusCode) < 200 OrElse CInt(response.StatusCode) >= 300 Then
                    validationMessage = "WhatsApp API did not accept the message."
                    Return False
                End If
            End Using
        Catch ex As WebException
            validationMessage = "WhatsApp API send failed. " & ReadWebException(ex)
            Return False
        End Try

        validationMessage = Nothing
        Return True
    End Function

    Friend Shared Function NormalizeMobile(value As String, defaultCountryCode As String) As String
        ' Keeps only digits and drops an international 00 prefix. A leading 0 becomes the country
        ' code unless the number already starts with it. For example, 0300-1234567 with code +92
        ' gives 923001234567, and 0092 300 1234567 gives the same.
        Dim digitsOnly As String = New String((If(value, String.Empty)).Where(Function(ch) Char.IsDigit(ch)).ToArray())
        If String.IsNullOrWhiteSpace(digitsOnly) Then
            Return String.Empty
        End If

        If digitsOnly.StartsWith("00", StringComparison.Ordinal) Then
            digitsOnly = digitsOnly.Substring(2)
        End If

        Dim digitsCountryCode As String = New String((If(defaultCountryCode, String.Empty)).Where(Function(ch) Char.IsDigit(ch)).ToArray())
        If Not String.IsNullOrWhiteSpace(digitsCountryCode) AndAlso Not digitsOnly.StartsWith(digitsCountryCode, StringComparison.Ordinal) AndAlso digitsOnly.StartsWith("0", StringComparison.Ordinal) Then
            digitsOnly = digitsCountryCode & digitsOnly.Substring(1)
        End If

        Return digitsOnly
    End Function

    Private Shared Function EscapeJson(value As String) As String
        ' Backslashes are doubled first so the ones added by later replacements are not doubled
        ' again. CRLF is replaced before lone LF or CR so it yields a single \n.
        Dim escaped As String = (If(value, String.Empty)) _
            .Replace("\", "\\") _
            .Replace("""", "\""") _
            .Replace(ControlChars.CrLf, "\n") _
            .Replace(ControlChars.Lf, "\n") _
            .Replace(ControlChars.Cr, "\n")
        Dim builder As New StringBuilder(escaped.Length)
        For Each ch As Char In escaped
            If AscW(ch) < 32 Then
                builder.Append("\u").Append(AscW(ch).ToString("x4", CultureInfo.InvariantCulture))
            Else
                builder.Append(ch)
            End If
        Next
        Return builder.ToString()
    End Function

    ''' <summary>
    ''' Returns the error response body, or an empty string when there is no response, no stream, or
    ''' the read itself fails.
    ''' </summary>
    Friend Shared Function ReadWebException(ex As WebException) As String
        If ex Is Nothing OrElse ex.Response Is Nothing Then
            Return String.Empty
        End If

        Try
            Using stream As Stream = ex.Response.GetResponseStream()
                If stream Is Nothing Then
                    Return String.Empty
                End If

                Using reader As New StreamReader(stream)
                    Return reader.ReadToEnd()
                End Using
            End Using
        Catch
            Return String.Empty
        End Try
    End Function

End Class
