''' <summary>
''' Plain data holder for an enterprise's contact details and its settings for messaging, email, SMS
''' and AI help integrations.
''' </summary>
Public Class EnterpriseProfileRecord
    Public Property EnterpriseId As Integer
    Public Property Name As String
    Public Property City As String
    Public Property Address As String
    Public Property PhoneNo As String
    Public Property EmailAddress As String
    Public Property OwnerName As String
    Public Property OwnerContactNo As String
    ''' <summary>
    ''' Each Enabled flag is a Boolean defaulting to False, so an integration stays off on a new
    ''' record unless set.
    ''' </summary>
    Public Property WhatsAppApiEnabled As Boolean
    Public Property WhatsAppApiVersion As String
    Public Property WhatsAppPhoneNumberId As String
    Public Property WhatsAppAccessToken As String
    Public Property WhatsAppDefaultCountryCode As String
    Public Property EmailApiEnabled As Boolean
    Public Property EmailSmtpHost As String
    ''' <summary>
    ''' An Integer defaulting to 0, so an unset port reads as 0 rather than Nothing.
    ''' </summary>
    Public Property EmailSmtpPort As Integer
    Public Property EmailUseSsl As Boolean
    Public Property EmailSenderName As String
    Public Property EmailSenderAddress As String
    Public Property EmailUserName As String
    Public Property EmailPassword As String
    Public Property SmsApiEnabled As Boolean
    Public Property SmsApiUrl As String
    Public Property SmsApiToken As String
    Public Property SmsSenderId As String
    Public Property SmsDefaultCountryCode As String
    ''' <summary>
    ''' Visibility and enablement are separate flags, so either may be set without the other.
    ''' </summary>
    Public Property AiHelpVisible As Boolean
    Public Property AiHelpEnabled As Boolean
    Public Property AiHelpModel As String
    Public Property AiHelpApiKey As String
    Public Property AiHelpInstructions As String
End Class
