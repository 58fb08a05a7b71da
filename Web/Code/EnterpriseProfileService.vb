' Loads and saves the profile of the signed-in user's enterprise, keeping a per-session copy so
' repeated reads in one session skip the repository. GetEnterprise looks in session under a key
' built from the enterprise id, and on a miss reads EnterpriseProfileRepository and stores the
' result. SaveEnterprise validates the record, writes it, and then removes that same session
' entry. Both methods build the key from the shared prefix in the same way, which is what lets the
' removal reach the cached copy. Without a current request or session state, the cache is skipped
' and each read goes to the repository.
Imports System.Globalization
Imports System.Web

Public Class EnterpriseProfileService
    Private ReadOnly _repository As New EnterpriseProfileRepository()
    ''' <summary>
    ''' Joined with the invariant-culture enterprise id, so enterprise 7 uses the key
    ''' "EnterpriseProfile:7".
    ''' </summary>
    Private Const SessionKeyPrefix As String = "EnterpriseProfile:"

    Public Function GetEnterprise(ByVal currentUser As UserIdentity) As EnterpriseProfileRecord
        If currentUser Is Nothing Then
            Return Nothing
        End If

        Dim context = HttpContext.Current
        Dim sessionKey = SessionKeyPrefix & currentUser.EnterpriseId.ToString(CultureInfo.InvariantCulture)
        If context IsNot Nothing AndAlso context.Session IsNot Nothing Then
            ' TryCast gives Nothing both for an absent entry and for an entry of another type, and
            ' both fall through to the repository.
            Dim cachedProfile = TryCast(context.Session(sessionKey), EnterpriseProfileRecord)
            If cachedProfile IsNot Nothing Then
                Return cachedProfile
            End If
        End If

        Dim profile = _repository.GetEnterprise(currentUser.EnterpriseId)
        If context IsNot Nothing AndAlso context.Session IsNot Nothing Then
            ' A Nothing result is stored too, but the lookup above treats Nothing as a miss, so a
            ' missing profile is read again on the next call.
            context.Session(sessionKey) = profile
        End If
        Return profile
    End Function

    ''' <summary>
    ''' Checks run in order, and the first failure sets validationMessage and returns False before
    ''' anything is saved. Each channel's settings are checked only when that channel is enabled, so
    ''' disabled channels may keep blank fields.
    ''' </summary>
    Public Function SaveEnterprise(ByVal currentUser As UserIdentity, ByVal record As EnterpriseProfileRecord, ByRef validationMessage As String) As Boolean
        If currentUser Is Nothing Then
            validationMessage = "User session was not found."
            Return False
        End If

        If String.IsNullOrWhiteSpace(record.Name) Then
            validationMessage = "Enterprise name is required."
            Return False
        End If

        If Not EmailAddressValidator.IsValidOptionalEmail(record.EmailAddress) Then
            validationMessage = "Enter a valid enterprise email address."
            Return False
        End If

        If record.WhatsAppApiEnabled Then
            If String.IsNullOrWhiteSpace(record.WhatsAppPhoneNumberId) Then
                validationMessage = "WhatsApp phone number ID is required when enterprise API is enabled."
                Return False
            End If

            If String.IsNullOrWhiteSpace(record.WhatsAppAccessToken) Then
                validationMessage = "WhatsApp access token is required when enterprise API is enabled."
                Return False
            End If
        End If

        If record.EmailApiEnabled Then
            If String.IsNullOrWhiteSpace(record.EmailSmtpHost) Then
                validationMessage = "SMTP host is required when email sending is enabled."
                Return False
            End If

            If String.IsNullOrWhiteSpace(record.EmailSenderAddress) Then
                validationMessage = "Sender email address is required when email sending is enabled."
                Return False
            End If

            ' The sender address has already been required to be non-blank, and here it passes
            ' through the same validator used for the enterprise address.
            If Not EmailAddressValidator.IsValidOptionalEmail(record.EmailSenderAddress) Then
                validationMessage = "Enter a valid sender email address."
                Return False
            End If
        End If

        If record.SmsApiEnabled Then
            If String.IsNullOrWhiteSpace(record.SmsApiUrl) Then
                validationMessage = "SMS API URL is required when SMS sending is enabled."
                Return False
            End If

            If String.IsNullOrWhiteSpace(record.SmsApiToken) Then
                validationMessage = "SMS API token is required when SMS sending is enabled."
                Return False
            End If
        End If

        ' When AI help is on and no model is chosen, a default model name is written into the
        ' record before it is saved.
        If record.AiHelpEnabled AndAlso String.IsNullOrWhiteSpace(record.AiHelpModel) Then
            record.AiHelpModel = "gpt-4.1-mini"
        End If

        ' The record is stamped with the signed-in user's enterprise id whatever id it carried, so
        ' it is saved under that enterprise.
        record.EnterpriseId = currentUser.EnterpriseId
        _repository.SaveEnterprise(record)

        Dim context = HttpContext.Current
        ' The cached profile is dropped, so the next GetEnterprise reads the stored row from the
        ' repository again.
        If context IsNot Nothing AndAlso context.Session IsNot Nothing Then
            Dim sessionKey = SessionKeyPrefix & currentUser.EnterpriseId.ToString(CultureInfo.InvariantCulture)
            context.Session.Remove(sessionKey)
        End If

        validationMessage = Nothing
        Return True
    End Function
End Class
