' Sends a single email through the SMTP settings stored on the current user's enterprise profile,
' and builds the relative link to the page that sends it. SendEmail reads the profile through
' EnterpriseProfileService, which may return a copy held in session. It then checks that the
' profile exists, that sending is switched on, that host and sender are set and that a recipient
' was given. Only then does it open an SMTP connection for the one message, reporting every
' outcome as a Boolean plus text in the ByRef argument.
Imports System.Globalization
Imports System.Net
Imports System.Net.Mail

Public Class EmailEnterpriseService
    Private ReadOnly _enterpriseProfileService As New EnterpriseProfileService()

    ''' <summary>
    ''' A blank or whitespace return URL falls back to the dashboard home page. Kind and return URL
    ''' are URL-encoded, and the id is written in invariant culture so it never carries group
    ''' separators.
    ''' </summary>
    Public Function BuildSendUrl(ByVal kind As String, ByVal transactionId As Integer, ByVal returnUrl As String) As String
        Dim safeReturnUrl = If(String.IsNullOrWhiteSpace(returnUrl), "~/Dashboard/Home.aspx", returnUrl)
        Return "~/EmailSend.aspx?kind=" & System.Web.HttpUtility.UrlEncode(kind) & "&id=" & transactionId.ToString(CultureInfo.InvariantCulture) & "&returnUrl=" & System.Web.HttpUtility.UrlEncode(safeReturnUrl)
    End Function

    ''' <summary>
    ''' The checks run in order and the first failure decides the message. On success
    ''' validationMessage is set to Nothing.
    ''' </summary>
    Public Function SendEmail(ByVal currentUser As UserIdentity, ByVal toEmail As String, ByVal subject As String, ByVal body As String, ByRef validationMessage As String) As Boolean
        Dim enterprise = _enterpriseProfileService.GetEnterprise(currentUser)
        If enterprise Is Nothing Then
            validationMessage = "Enterprise information was not found."
            Return False
        End If

        If Not enterprise.EmailApiEnabled Then
            validationMessage = "Enterprise email sending is not enabled."
            Return False
        End If

        If String.IsNullOrWhiteSpace(enterprise.EmailSmtpHost) OrElse String.IsNullOrWhiteSpace(enterprise.EmailSenderAddress) Then
            validationMessage = "Email settings are incomplete."
            Return False
        End If

        If String.IsNullOrWhiteSpace(toEmail) Then
            validationMessage = "Recipient email address is required."
            Return False
        End If

        Try
            ' A port of zero or below counts as unset and becomes 587, so a stored 0 gives port
            ' 587 while a stored 25 stays 25.
            Using smtpClient As New SmtpClient(enterprise.EmailSmtpHost.Trim(), If(enterprise.EmailSmtpPort <= 0, 587, enterprise.EmailSmtpPort))
                smtpClient.EnableSsl = enterprise.EmailUseSsl
                ' Credentials are attached only when a user name is stored, and a missing password
                ' is sent as an empty string.
                If Not String.IsNullOrWhiteSpace(enterprise.EmailUserName) Then
                    smtpClient.Credentials = New NetworkCredential(enterprise.EmailUserName.Trim(), If(enterprise.EmailPassword, String.Empty))
                End If
                Using mailItem As New MailMessage()
                    ' When no sender name is stored, the enterprise name is used as the display
                    ' name.
                    mailItem.From = New MailAddress(enterprise.EmailSenderAddress.Trim(), If(String.IsNullOrWhiteSpace(enterprise.EmailSenderName), enterprise.Name, enterprise.EmailSenderName.Trim()))
                    mailItem.To.Add(toEmail.Trim())
                    mailItem.Subject = If(String.IsNullOrWhiteSpace(subject), "Document from " & enterprise.Name, subject.Trim())
                    mailItem.Body = If(body, String.Empty)
                    smtpClient.Send(mailItem)
                End Using
            End Using
        Catch ex As Exception
            validationMessage = "Email send failed. " & ex.Message
            Return False
        End Try

        validationMessage = Nothing
        Return True
    End Function
End Class
