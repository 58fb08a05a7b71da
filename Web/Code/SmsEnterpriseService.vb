Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Text

''' <summary>
''' Sends SMS text messages through the enterprise's SMS gateway (SmsApiUrl): one HTTP POST of the
''' form fields to, from and message, with the API token as a bearer token.
''' </summary>
Public Class SmsEnterpriseService

    Private ReadOnly _enterpriseProfileService As New EnterpriseProfileService()

    ''' <summary>
    ''' A blank or missing return URL falls back to the dashboard. kind and returnUrl are
    ''' URL-encoded so an &amp; or = inside them cannot split the query string, and the id is
    ''' written with invariant digits.
    ''' </summary>
    Public Function BuildSendUrl(kind As String, transactionId As Integer, returnUrl As String) As String
        Dim safeReturnUrl As String = If(String.IsNullOrWhiteSpace(returnUrl), "~/Dashboard/Home.aspx", returnUrl)
        Return "~/SmsSend.aspx?kind=" & HttpUtility.UrlEncode(kind) & "&id=" & transactionId.ToString(CultureInfo.InvariantCulture) & "&returnUrl=" & HttpUtility.UrlEncode(safeReturnUrl)
    End Function

    ''' <summary>
    ''' Checks run in order and the first failure sets errorMessage. On success it is set to Nothing.
    ''' </summary>
    Public Function SendSms(currentUser As UserIdentity, mobileNo As String, body As String, ByRef errorMessage As String) As Boolean
        Dim enterprise As EnterpriseProfileRecord = _enterpriseProfileService.GetEnterprise(currentUser)
        If enterprise Is Nothing Then
            errorMessage = "Enterprise information was not found."
            Return False
        End If

        If Not enterprise.SmsApiEnabled Then
            errorMessage = "Enterprise SMS API is not enabled."
            Return False
        End If

        If String.IsNullOrWhiteSpace(enterprise.SmsApiUrl) OrElse String.IsNullOrWhiteSpace(enterprise.SmsApiToken) Then
            errorMessage = "SMS API settings are incomplete."
            Return False
        End If

        ' The number is normalised by the WhatsApp service's routine using the SMS default country
        ' code; an empty result means the number was rejected.
        Dim normalizedMobile As String = WhatsAppEnterpriseService.NormalizeMobile(mobileNo, enterprise.SmsDefaultCountryCode)
        If String.IsNullOrWhiteSpace(normalizedMobile) Then
            errorMessage = "A valid mobile number was not found."
            Return False
        End If

        ' A null sender id or body is sent as an empty field rather than failing; the sender id is
        ' trimmed, the body is sent as given.
        Dim requestBody As String = "to=" & HttpUtility.UrlEncode(normalizedMobile) & "&from=" & HttpUtility.UrlEncode(If(enterprise.SmsSenderId, String.Empty).Trim()) & "&message=" & HttpUtility.UrlEncode(If(body, String.Empty))
        Try
            Dim request As HttpWebRequest = CType(WebRequest.Create(enterprise.SmsApiUrl.Trim()), HttpWebRequest)
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            request.Headers(HttpRequestHeader.Authorization) = "Bearer " & enterprise.SmsApiToken.Trim()
            Dim requestPayload As Byte() = Encoding.UTF8.GetBytes(requestBody)
            ' ContentLength is the UTF-8 byte count, not the character count, so a message
            ' containing é is one byte longer than its length in characters.
            request.ContentLength = requestPayload.Length
            Using requestStream As Stream = request.GetRequestStream()
                requestStream.Write(requestPayload, 0, requestPayload.Length)
            End Using
            Using response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
                ' Error statuses usually surface from GetResponse as a WebException, handled
                ' below; this check covers any non-2xx response returned without one.
                If CInt(response.StatusCode) < 200 OrElse CInt(response.StatusCode) >= 300 Then
                    errorMessage = "SMS API did not accept the message."
                    Return False
                End If
            End Using
        Catch ex As WebException
            ' Only WebException is caught; other exceptions, such as a malformed SmsApiUrl
            ' rejected by WebRequest.Create, reach the caller with errorMessage unchanged.
            errorMessage = "SMS API send failed. " & WhatsAppEnterpriseService.ReadWebException(ex)
            Return False
        End Try

        errorMessage = Nothing
        Return True
    End Function

End Class
