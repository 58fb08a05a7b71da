' Loads the current user's enterprise profile, with its email, SMS, messaging and help-assistant
' settings, into a form and writes edits back. On the first request BindForm fills the controls
' from the service record. Later postbacks keep control state, so the form is refilled only after
' a successful save. Saving builds one record from all controls and passes it to the service with
' the current user. An audit entry is logged only when the service reports success.
Imports System.Web.UI.WebControls

Partial Class Setup_EnterpriseInformationPage
    Inherits AuthenticatedPage

    Private ReadOnly _service As New EnterpriseProfileService()
    Private ReadOnly _auditService As New AuditTrailService()

    ''' <summary>
    ''' Declares the single permission key the base page is given as required for this page.
    ''' </summary>
    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return New String() {"SECURITY_MANAGE"}
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Title = "Enterprise Information"

        ' Binding only on the first request stops a postback from overwriting what the user typed
        ' before btnSave_Click reads the controls.
        If Not IsPostBack Then
            BindForm()
        End If
    End Sub

    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        ' The service fills this when it rejects the save, and the handler shows it to the user in
        ' that case.
        Dim errorMessage As String = Nothing
        ' Every field is copied from the form as typed. Only the SMTP port is converted, and it
        ' falls back to 587 when the text is not a whole number, such as blank or "abc".
        Dim record As New EnterpriseProfileRecord With {
            .Name = txtName.Text,
            .City = txtCity.Text,
            .Address = txtAddress.Text,
            .PhoneNo = txtPhoneNo.Text,
            .EmailAddress = txtEmailAddress.Text,
            .OwnerName = txtOwnerName.Text,
            .OwnerContactNo = txtOwnerContactNo.Text,
            .WhatsAppApiEnabled = chkWhatsAppApiEnabled.Checked,
            .WhatsAppApiVersion = txtWhatsAppApiVersion.Text,
            .WhatsAppPhoneNumberId = txtWhatsAppPhoneNumberId.Text,
            .WhatsAppAccessToken = txtWhatsAppAccessToken.Text,
            .WhatsAppDefaultCountryCode = txtWhatsAppDefaultCountryCode.Text,
            .EmailApiEnabled = chkEmailApiEnabled.Checked,
            .EmailSmtpHost = txtEmailSmtpHost.Text,
            .EmailSmtpPort = ParseInteger(txtEmailSmtpPort.Text, 587),
            .EmailUseSsl = chkEmailUseSsl.Checked,
            .EmailSenderName = txtEmailSenderName.Text,
            .EmailSenderAddress = txtEmailSenderAddress.Text,
            .EmailUserName = txtEmailUserName.Text,
            .EmailPassword = txtEmailPassword.Text,
            .SmsApiEnabled = chkSmsApiEnabled.Checked,
            .SmsApiUrl = txtSmsApiUrl.Text,
            .SmsApiToken = txtSmsApiToken.Text,
            .SmsSenderId = txtSmsSenderId.Text,
            .SmsDefaultCountryCode = txtSmsDefaultCountryCode.Text,
            .AiHelpVisible = chkAiHelpVisible.Checked,
            .AiHelpEnabled = chkAiHelpEnabled.Checked,
            .AiHelpModel = txtAiHelpModel.Text,
            .AiHelpApiKey = txtAiHelpApiKey.Text,
            .AiHelpInstructions = txtAiHelpInstructions.Text
        }

        ' On failure the handler stops here, so nothing is audited and the form keeps the unsaved
        ' input for correction.
        If Not _service.SaveEnterprise(CurrentUser, record, errorMessage) Then
            ShowMessage(errorMessage, True)
            Return
        End If

        ' The current user's enterprise id is recorded as the key of the changed item.
        _auditService.Log(CurrentUser, "Update", "Setup", "Enterprise Information", CurrentUser.EnterpriseId.ToString(), "Enterprise information updated.", "Enterprise profile and communication settings were updated.")
        ShowMessage("Enterprise information saved successfully.", False)
        ' Rebinding after the save shows the values as the service returns them rather than as
        ' they were typed.
        BindForm()
    End Sub

    Private Sub BindForm()
        Dim record = _service.GetEnterprise(CurrentUser)
        ' When no record exists, the controls are left as they were and only the error is shown.
        If record Is Nothing Then
            ShowMessage("Enterprise information was not found.", True)
            Return
        End If

        txtName.Text = record.Name
        txtCity.Text = record.City
        txtAddress.Text = record.Address
        txtPhoneNo.Text = record.PhoneNo
        txtEmailAddress.Text = record.EmailAddress
        txtOwnerName.Text = record.OwnerName
        txtOwnerContactNo.Text = record.OwnerContactNo
        chkWhatsAppApiEnabled.Checked = record.WhatsAppApiEnabled
        ' A blank stored value is displayed with a built-in default, so saving right afterwards
        ' stores that default.
        txtWhatsAppApiVersion.Text = If(String.IsNullOrWhiteSpace(record.WhatsAppApiVersion), "v22.0", record.WhatsAppApiVersion)
        txtWhatsAppPhoneNumberId.Text = record.WhatsAppPhoneNumberId
        txtWhatsAppAccessToken.Text = record.WhatsAppAccessToken
        txtWhatsAppDefaultCountryCode.Text = record.WhatsAppDefaultCountryCode
        chkEmailApiEnabled.Checked = record.EmailApiEnabled
        txtEmailSmtpHost.Text = record.EmailSmtpHost
        ' A stored port of zero or less is displayed as 587, matching the fallback used when
        ' saving.
        txtEmailSmtpPort.Text = If(record.EmailSmtpPort <= 0, 587, record.EmailSmtpPort).ToString()
        chkEmailUseSsl.Checked = record.EmailUseSsl
        txtEmailSenderName.Text = record.EmailSenderName
        txtEmailSenderAddress.Text = record.EmailSenderAddress
        txtEmailUserName.Text = record.EmailUserName
        ' The stored value goes into the rendered value attribute instead of Text. On save the
        ' field's posted text is read back as it arrives.
        txtEmailPassword.Attributes("value") = record.EmailPassword
        chkSmsApiEnabled.Checked = record.SmsApiEnabled
        txtSmsApiUrl.Text = record.SmsApiUrl
        txtSmsApiToken.Text = record.SmsApiToken
        txtSmsSenderId.Text = record.SmsSenderId
        txtSmsDefaultCountryCode.Text = record.SmsDefaultCountryCode
        chkAiHelpVisible.Checked = record.AiHelpVisible
        chkAiHelpEnabled.Checked = record.AiHelpEnabled
        txtAiHelpModel.Text = If(String.IsNullOrWhiteSpace(record.AiHelpModel), "gpt-4.1-mini", record.AiHelpModel)
        txtAiHelpApiKey.Attributes("value") = record.AiHelpApiKey
        txtAiHelpInstructions.Text = record.AiHelpInstructions
    End Sub

    Private Sub ShowMessage(ByVal message As String, ByVal isError As Boolean)
        lblMessage.Text = message
        ' An empty message gets only the base class, so no success or error styling appears
        ' without text.
        lblMessage.CssClass = If(String.IsNullOrWhiteSpace(message), "status-message", If(isError, "status-message status-error", "status-message status-success"))
    End Sub

    ''' <summary>
    ''' Any text that TryParse rejects yields the fallback. This includes empty or null input and
    ''' numbers beyond the Integer range, such as 99999999999.
    ''' </summary>
    Private Shared Function ParseInteger(ByVal value As String, ByVal fallbackValue As Integer) As Integer
        Dim parsedValue As Integer
        If Integer.TryParse(value, parsedValue) Then
            Return parsedValue
        End If

        Return fallbackValue
    End Function
End Class
