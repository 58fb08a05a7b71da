' Loads and saves the profile and the messaging, email, SMS and help-assistant settings of one row
' in the Enterprises table. GetEnterprise reads the first non-deleted row with the given Id using
' SELECT *, then fills each property only if the result has a column of that name, through
' GetAvailableColumns and the Read helpers, so a table lacking some settings columns still loads
' with defaults. SaveEnterprise writes every property back in one UPDATE, trimming text, storing
' blanks as NULL and applying the same fallback defaults as the read side. The two methods share
' no state; each opens and disposes its own connection.
Imports System.Collections.Generic
Imports System.Data.SqlClient

Public Class EnterpriseProfileRepository

    Public Function GetEnterprise(enterpriseId As Integer) As EnterpriseProfileRecord
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            ' SELECT * works with the column check below so the read does not fail when optional
            ' settings columns are absent; a NULL in Deleted counts as not deleted.
            Using command As New SqlCommand("SELECT TOP 1 * FROM Enterprises WHERE Id = @EnterpriseId AND ISNULL(Deleted, 0) = 0", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                connection.Open()

                Using reader As SqlDataReader = command.ExecuteReader()
                    ' An unknown Id or a row marked deleted gives the caller Nothing, which it
                    ' must check for.
                    If Not reader.Read() Then Return Nothing

                    ' Column names are gathered once so each Read helper can test presence instead
                    ' of hitting the exception the reader raises for an unknown name.
                    Dim columns As HashSet(Of String) = GetAvailableColumns(reader)
                    ' Defaults differ per field: a missing or NULL EmailSmtpPort reads as 587,
                    ' EmailUseSsl as True, and the API version and model fields as fixed strings
                    ' matching what SaveEnterprise writes when they are blank; every other string
                    ' defaults to empty and every other flag to False. The table's Id column fills
                    ' EnterpriseId.
                    Return New EnterpriseProfileRecord() With {
                        .EnterpriseId = ReadInt(reader, columns, "Id"),
                        .Name = ReadString(reader, columns, "Name"),
                        .City = ReadString(reader, columns, "City"),
                        .Address = ReadString(reader, columns, "Address"),
                        .PhoneNo = ReadString(reader, columns, "PhoneNo"),
                        .EmailAddress = ReadString(reader, columns, "EmailAddress"),
                        .OwnerName = ReadString(reader, columns, "OwnerName"),
                        .OwnerContactNo = ReadString(reader, columns, "OwnerContactNo"),
                        .WhatsAppApiEnabled = ReadBoolean(reader, columns, "WhatsAppApiEnabled"),
                        .WhatsAppApiVersion = ReadString(reader, columns, "WhatsAppApiVersion", "v22.0"),
                        .WhatsAppPhoneNumberId = ReadString(reader, columns, "WhatsAppPhoneNumberId"),
                        .WhatsAppAccessToken = ReadString(reader, columns, "WhatsAppAccessToken"),
                        .WhatsAppDefaultCountryCode = ReadString(reader, columns, "WhatsAppDefaultCountryCode"),
                        .EmailApiEnabled = ReadBoolean(reader, columns, "EmailApiEnabled"),
                        .EmailSmtpHost = ReadString(reader, columns, "EmailSmtpHost"),
                        .EmailSmtpPort = ReadInt(reader, columns, "EmailSmtpPort", 587),
                        .EmailUseSsl = ReadBoolean(reader, columns, "EmailUseSsl", True),
                        .EmailSenderName = ReadString(reader, columns, "EmailSenderName"),
                        .EmailSenderAddress = ReadString(reader, columns, "EmailSenderAddress"),
                        .EmailUserName = ReadString(reader, columns, "EmailUserName"),
                        .EmailPassword = ReadString(reader, columns, "EmailPassword"),
                        .SmsApiEnabled = ReadBoolean(reader, columns, "SmsApiEnabled"),
                        .SmsApiUrl = ReadString(reader, columns, "SmsApiUrl"),
                        .SmsApiToken = ReadString(reader, columns, "SmsApiToken"),
                        .SmsSenderId = ReadString(reader, columns, "SmsSenderId"),
                        .SmsDefaultCountryCode = ReadString(reader, columns, "SmsDefaultCountryCode"),
                        .AiHelpVisible = ReadBoolean(reader, columns, "AiHelpVisible"),
                        .AiHelpEnabled = ReadBoolean(reader, columns, "AiHelpEnabled"),
                        .AiHelpModel = ReadString(reader, columns, "AiHelpModel", "gpt-4.1-mini"),
                        .AiHelpApiKey = ReadString(reader, columns, "AiHelpApiKey"),
                        .AiHelpInstructions = ReadString(reader, columns, "AiHelpInstructions")
                    }
                End Using
            End Using
        End Using

        Return Nothing
    End Function

    ''' <summary>
    ''' Updates the row whose Id equals record.EnterpriseId; when none matches nothing is inserted
    ''' and no error is raised, since the affected-row count is not checked. Unlike GetEnterprise,
    ''' this statement names every settings column, so each one must exist in the table.
    ''' </summary>
    Public Sub SaveEnterprise(record As EnterpriseProfileRecord)
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            ' Setting Deleted = 0 means saving a row that had been marked deleted makes it visible
            ' to GetEnterprise again.
            Using command As New SqlCommand("UPDATE Enterprises SET Name = @Name, City = @City, Address = @Address, PhoneNo = @PhoneNo, EmailAddress = @EmailAddress, OwnerName = @OwnerName, OwnerContactNo = @OwnerContactNo, " &
                                           "WhatsAppApiEnabled = @WhatsAppApiEnabled, WhatsAppApiVersion = @WhatsAppApiVersion, WhatsAppPhoneNumberId = @WhatsAppPhoneNumberId, WhatsAppAccessToken = @WhatsAppAccessToken, WhatsAppDefaultCountryCode = @WhatsAppDefaultCountryCode, " &
                                           "EmailApiEnabled = @EmailApiEnabled, EmailSmtpHost = @EmailSmtpHost, EmailSmtpPort = @EmailSmtpPort, EmailUseSsl = @EmailUseSsl, EmailSenderName = @EmailSenderName, EmailSenderAddress = @EmailSenderAddress, EmailUserName = @EmailUserName, EmailPassword = @EmailPassword, " &
                                           "SmsApiEnabled = @SmsApiEnabled, SmsApiUrl = @SmsApiUrl, SmsApiToken = @SmsApiToken, SmsSenderId = @SmsSenderId, SmsDefaultCountryCode = @SmsDefaultCountryCode, " &
                                           "AiHelpVisible = @AiHelpVisible, AiHelpEnabled = @AiHelpEnabled, AiHelpModel = @AiHelpModel, AiHelpApiKey = @AiHelpApiKey, AiHelpInstructions = @AiHelpInstructions, " &
                                           "Deleted = 0 WHERE Id = @EnterpriseId", connection)
                command.Parameters.AddWithValue("@EnterpriseId", record.EnterpriseId)
                ' Name is trimmed with no blank check, so record.Name must not be Nothing; an
                ' all-space name is saved as an empty string, not NULL.
                command.Parameters.AddWithValue("@Name", record.Name.Trim())
                ' Optional text is trimmed and stored as NULL when blank, and GetEnterprise turns
                ' such NULLs back into empty strings.
                command.Parameters.AddWithValue("@City", If(String.IsNullOrWhiteSpace(record.City), CType(DBNull.Value, Object), record.City.Trim()))
                command.Parameters.AddWithValue("@Address", If(String.IsNullOrWhiteSpace(record.Address), CType(DBNull.Value, Object), record.Address.Trim()))
                command.Parameters.AddWithValue("@PhoneNo", If(String.IsNullOrWhiteSpace(record.PhoneNo), CType(DBNull.Value, Object), record.PhoneNo.Trim()))
                command.Parameters.AddWithValue("@EmailAddress", If(String.IsNullOrWhiteSpace(record.EmailAddress), CType(DBNull.Value, Object), record.EmailAddress.Trim()))
                command.Parameters.AddWithValue("@OwnerName", If(String.IsNullOrWhiteSpace(record.OwnerName), CType(DBNull.Value, Object), record.OwnerName.Trim()))
                command.Parameters.AddWithValue("@OwnerContactNo", If(String.IsNullOrWhiteSpace(record.OwnerContactNo), CType(DBNull.Value, Object), record.OwnerContactNo.Trim()))
                command.Parameters.AddWithValue("@WhatsAppApiEnabled", record.WhatsAppApiEnabled)
                ' A blank version is replaced by the same default GetEnterprise uses, so this
                ' column never receives NULL from here.
                command.Parameters.AddWithValue("@WhatsAppApiVersion", If(String.IsNullOrWhiteSpace(record.WhatsAppApiVersion), "v22.0", record.WhatsAppApiVersion.Trim()))
                command.Parameters.AddWithValue("@WhatsAppPhoneNumberId", If(String.IsNullOrWhiteSpace(record.WhatsAppPhoneNumberId), CType(DBNull.Value, Object), record.WhatsAppPhoneNumberId.Trim()))
                command.Parameters.AddWithValue("@WhatsAppAccessToken", If(String.IsNullOrWhiteSpace(record.WhatsAppAccessToken), CType(DBNull.Value, Object), record.WhatsAppAccessToken.Trim()))
                command.Parameters.AddWithValue("@WhatsAppDefaultCountryCode", If(String.IsNullOrWhiteSpace(record.WhatsAppDefaultCountryCode), CType(DBNull.Value, Object), record.WhatsAppDefaultCountryCode.Trim()))
                command.Parameters.AddWithValue("@EmailApiEnabled", record.EmailApiEnabled)
                command.Parameters.AddWithValue("@EmailSmtpHost", If(String.IsNullOrWhiteSpace(record.EmailSmtpHost), CType(DBNull.Value, Object), record.EmailSmtpHost.Trim()))
                ' Zero or negative ports fall back to 587, so an unset port of 0 is saved as 587;
                ' positive values are stored as given.
                command.Parameters.AddWithValue("@EmailSmtpPort", If(record.EmailSmtpPort <= 0, 587, record.EmailSmtpPort))
                command.Parameters.AddWithValue("@EmailUseSsl", record.EmailUseSsl)
                command.Parameters.AddWithValue("@EmailSenderName", If(String.IsNullOrWhiteSpace(record.EmailSenderName), CType(DBNull.Value, Object), record.EmailSenderName.Trim()))
                command.Parameters.AddWithValue("@EmailSenderAddress", If(String.IsNullOrWhiteSpace(record.EmailSenderAddress), CType(DBNull.Value, Object), record.EmailSenderAddress.Trim()))
                command.Parameters.AddWithValue("@EmailUserName", If(String.IsNullOrWhiteSpace(record.EmailUserName), CType(DBNull.Value, Object), record.EmailUserName.Trim()))
                ' Credentials and tokens are trimmed like other fields, so leading or trailing
                ' spaces in them are not kept.
                command.Parameters.AddWithValue("@EmailPassword", If(String.IsNullOrWhiteSpace(record.EmailPassword), CType(DBNull.Value, Object), record.EmailPassword.Trim()))
                command.Parameters.AddWithValue("@SmsApiEnabled", record.SmsApiEnabled)
                command.Parameters.AddWithValue("@SmsApiUrl", If(String.IsNullOrWhiteSpace(record.SmsApiUrl), CType(DBNull.Value, Object), record.SmsApiUrl.Trim()))
                command.Parameters.AddWithValue("@SmsApiToken", If(String.IsNullOrWhiteSpace(record.SmsApiToken), CType(DBNull.Value, Object), record.SmsApiToken.Trim()))
                command.Parameters.AddWithValue("@SmsSenderId", If(String.IsNullOrWhiteSpace(record.SmsSenderId), CType(DBNull.Value, Object), record.SmsSenderId.Trim()))
                command.Parameters.AddWithValue("@SmsDefaultCountryCode", If(String.IsNullOrWhiteSpace(record.SmsDefaultCountryCode), CType(DBNull.Value, Object), record.SmsDefaultCountryCode.Trim()))
                command.Parameters.AddWithValue("@AiHelpVisible", record.AiHelpVisible)
                command.Parameters.AddWithValue("@AiHelpEnabled", record.AiHelpEnabled)
                ' Same fallback as the version field: blank model text is saved as the read-side
                ' default string.
                command.Parameters.AddWithValue("@AiHelpModel", If(String.IsNullOrWhiteSpace(record.AiHelpModel), "gpt-4.1-mini", record.AiHelpModel.Trim()))
                command.Parameters.AddWithValue("@AiHelpApiKey", If(String.IsNullOrWhiteSpace(record.AiHelpApiKey), CType(DBNull.Value, Object), record.AiHelpApiKey.Trim()))
                command.Parameters.AddWithValue("@AiHelpInstructions", If(String.IsNullOrWhiteSpace(record.AiHelpInstructions), CType(DBNull.Value, Object), record.AiHelpInstructions.Trim()))

                connection.Open()
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' The set ignores case, so a column named "name" still satisfies a lookup for "Name".
    ''' </summary>
    Private Shared Function GetAvailableColumns(reader As SqlDataReader) As HashSet(Of String)
        Dim result As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        For i As Integer = 0 To reader.FieldCount - 1
            result.Add(reader.GetName(i))
        Next
        Return result
    End Function

    ''' <summary>
    ''' Returns defaultValue when the column is absent or NULL, otherwise the value's string form;
    ''' passing Nothing for columns makes every lookup return the default.
    ''' </summary>
    Private Shared Function ReadString(
            reader As SqlDataReader,
            columns As HashSet(Of String),
            columnName As String,
            Optional defaultValue As String = "") As String
        If columns Is Nothing OrElse Not columns.Contains(columnName) Then Return defaultValue

        Dim value As Object = reader(columnName)
        If value Is Nothing OrElse value Is DBNull.Value Then Return defaultValue
        Return Convert.ToString(value)
    End Function

    ''' <summary>
    ''' Same absent-or-NULL rule as ReadString; a present value goes through Convert.ToInt32, so any
    ''' integer column width reads as Integer and a value beyond Integer range throws
    ''' OverflowException.
    ''' </summary>
    Private Shared Function ReadInt(
            reader As SqlDataReader,
            columns As HashSet(Of String),
            columnName As String,
            Optional defaultValue As Integer = 0) As Integer
        If columns Is Nothing OrElse Not columns.Contains(columnName) Then Return defaultValue

        Dim value As Object = reader(columnName)
        If value Is Nothing OrElse value Is DBNull.Value Then Return defaultValue
        Return Convert.ToInt32(value)
    End Function

    ''' <summary>
    ''' Same absent-or-NULL rule; Convert.ToBoolean maps a SQL bit directly and any non-zero number
    ''' to True.
    ''' </summary>
    Private Shared Function ReadBoolean(
            reader As SqlDataReader,
            columns As HashSet(Of String),
            columnName As String,
            Optional defaultValue As Boolean = False) As Boolean
        If columns Is Nothing OrElse Not columns.Contains(columnName) Then Return defaultValue

        Dim value As Object = reader(columnName)
        If value Is Nothing OrElse value Is DBNull.Value Then Return defaultValue
        Return Convert.ToBoolean(value)
    End Function

End Class
