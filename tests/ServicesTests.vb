Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Net
Imports System.Runtime.Serialization.Json
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Xunit

' The outside-service jobs through the running site (SMS, WhatsApp, email, AI help), each checked by
' what the stand-in (stubs/Services: HTTP on 127.0.0.1:8025, SMTP on :2525) received, then their error
' paths. The built-in admin's enterprise (0) gets its channel settings through
' EnterpriseProfileRepository before each sign-in (the site caches them per session) and its own
' settings back afterwards. Customers and documents carry random names and numbers.
Public Class ServicesTests
    ''' <summary>
    ''' Base address of the recording HTTP service. SmsSettings points the SMS gateway here, and
    ''' ReceivedAll reads back everything it has recorded from StandIn &amp; "/requests".
    ''' </summary>
    Private Const StandIn As String = "http://127.0.0.1:8025"
    ''' <summary>
    ''' Looked up once for the whole class. It is the acting user whenever NewCustomer and
    ''' NewReceipt save through the app's own services.
    ''' </summary>
    Private Shared ReadOnly Admin As UserIdentity = New UserRepository().FindByUserName("admin", False)
    ''' <summary>
    ''' Shared source for RandomDigits. Random names, numbers and keys let Received pick out one
    ''' record among everything the recording service has seen in earlier tests and runs.
    ''' </summary>
    Private Shared ReadOnly Random As New Random()
    ''' <summary>
    ''' Today's date in the form the site writes into message texts. The invariant culture keeps the
    ''' month abbreviation in English whatever the machine's culture is.
    ''' </summary>
    Private Shared ReadOnly Today As String = Date.Today.ToString("dd-MMM-yyyy", CultureInfo.InvariantCulture)

    ' ---- jobs through the site ----

    <Fact>
    Public Sub SmsGoesToTheGatewayWithTheNumberInInternationalForm()
        ' Seven random digits make the sale's number unique, so the gateway record can be found
        ' later by "92300" & digits.
        Dim digits = RandomDigits(7)
        ' The customer has no mobile and the sale carries "0300-" & digits. So the number on the
        ' SMS page can only have come from the sale.
        Dim sale = NewSale(NewCustomer(Nothing), "0300-" & digits, 1234.5D)
        ' The expected text shows the total 1234.5 written with a thousands separator and two
        ' decimals, "1,234.50".
        Dim text = "Your invoice #" & sale.Serial & " dated " & Today & " total is 1,234.50."
        WithSettings(AddressOf SmsSettings,
            Sub()
                ' From the sale's print, by its SMS link (SmsEnterpriseService.BuildSendUrl).
                Dim site = SiteClient.SignedIn()
                ' The test signs in after WithSettings has saved the SMS settings, because the
                ' site keeps the channel settings per session.
                site.Get("/printSalesInvoice.aspx?Id=" & sale.Id)
                ' The regex finds the whole opening anchor tag with id lnkSms, wherever the id
                ' sits among its attributes.
                Dim link = Regex.Match(site.Html, "<a[^>]*id=""lnkSms""[^>]*>").Value
                ' The href is HTML-decoded before it is followed, so an encoded "&amp;" between
                ' query parameters becomes a plain "&".
                site.Get(WebUtility.HtmlDecode(Regex.Match(link, "href=""([^""]+)""").Groups(1).Value))
                ' The trailing "&" requires at least one more query parameter after the id.
                Assert.Contains("/SmsSend.aspx?kind=SalesInvoice&id=" & sale.Id & "&", site.Url)
                ' The form shows the number exactly as stored, dash included. The international
                ' form appears only in what reaches the gateway.
                Assert.Equal("0300-" & digits, site.Field("txtMobileNo"))
                Assert.Equal(text, site.Field("txtBody"))
                Assert.Contains("href=""/printSalesInvoice.aspx?Id=" & sale.Id & """", site.Html)
                ' Posting Nothing sends the form as the page filled it, with btnSend as the button
                ' pressed.
                site.Post(Nothing, "btnSend")
                Assert.Equal("SMS sent successfully.", site.Text("lblStatus"))
            End Sub)

        ' The record is found by the international form of "0300-" & digits: the dash and leading
        ' 0 are dropped and 92 is put in front. The 92 is SmsDefaultCountryCode "+92" without its
        ' plus, so "0300-1234567" becomes "923001234567".
        Dim sms = Received("sms", "92300" & digits)
        Assert.Equal("/sms/send", sms.Element("path").Value)
        ' The token element holds the credential the gateway received, which must be the
        ' SmsApiToken value.
        Assert.Equal("sms-token", sms.Element("token").Value)
        Dim form = sms.Element("request")
        Assert.Equal("92300" & digits, form.Element("to").Value)
        Assert.Equal("SHOP", form.Element("from").Value)
        Assert.Equal(text, form.Element("message").Value)
    End Sub

    ''' <summary>
    ''' The same receipt is sent twice, first through the cloud API and then with the API off. A
    ''' third part checks a name containing a tab.
    ''' </summary>
    <Fact>
    Public Sub WhatsAppGoesThroughTheCloudApiWhenEnabledElseToAWaMeLink()
        Dim digits = RandomDigits(7)
        Dim customer = NewCustomer("0321 " & digits)
        Dim receipt = NewReceipt(customer, 1234.5D)
        ' The receipt text uses bare line feeds between its lines.
        Dim text = "Dear " & customer.Name & "," & vbLf & "Your payment receipt #" & receipt.Serial & " dated " & Today & " amount is 1,234.50." & vbLf & "Thank you."
        ' Only a GET is made to this page, so the page must send on load, with no form post as SMS
        ' needs.
        Dim page = "/WhatsAppSend.aspx?kind=CustomerReceipt&id=" & receipt.Id
        WithSettings(AddressOf WhatsAppSettings,
            Sub()
                Dim site = SiteClient.SignedIn()
                site.Get(page)
                Assert.Equal("WhatsApp message sent successfully using the enterprise API.", site.Text("lblStatus"))
            End Sub)

        ' The phone-number part of this WhatsApp record is found by "92321" & digits.
        ' WhatsAppDefaultCountryCode "92" replaces the leading 0 of "0321 " & digits, and the
        ' space is dropped.
        Dim sent = Received("whatsapp", "92321" & digits)
        ' The request path is built from WhatsAppApiVersion and WhatsAppPhoneNumberId.
        Assert.Equal("/v21.0/105500700/messages", sent.Element("path").Value)
        Assert.Equal("wa-token", sent.Element("token").Value)
        Dim body = sent.Element("request")
        Assert.Equal("whatsapp", body.Element("messaging_product").Value)
        Assert.Equal("92321" & digits, body.Element("to").Value)
        Assert.Equal("text", body.Element("type").Value)
        ' After ParseJson, JSON booleans come back as element text, so false is compared as the
        ' string "false".
        Assert.Equal("false", body.Element("text").Element("preview_url").Value)
        Assert.Equal(text, body.Element("text").Element("body").Value)

        ' API off: the page hands the message to wa.me and posts nothing.
        WithSettings(Sub(e)
                         ' Starts from the full WhatsApp settings and then turns only the API flag
                         ' off, so any difference in outcome comes from that flag alone.
                         WhatsAppSettings(e)
                         e.WhatsAppApiEnabled = False
                     End Sub,
            Sub()
                Dim site = SiteClient.SignedIn()
                ' Redirects are not followed, so the 302 status and its Location can be read
                ' instead of the client going to wa.me.
                site.FollowRedirects = False
                site.Get(page)
                Assert.Equal(302, site.Status)
                Assert.StartsWith("https://wa.me/92321" & digits & "?text=", site.Location)
                ' Everything after the first "=" is the URL-encoded message. The wa.me path holds
                ' only digits, so the first "=" is the one after "?text".
                Assert.Equal(text, WebUtility.UrlDecode(site.Location.Substring(site.Location.IndexOf("=") + 1)))
            End Sub)
        ' Exactly one record still matches this number: the one from the API part. So the disabled
        ' path posted nothing.
        Assert.Single(ReceivedAll("whatsapp", "92321" & digits))

        ' A name pasted with a tab in it still goes out as a readable JSON body.
        Dim pastedDigits = RandomDigits(7)
        Dim pasted = NewCustomer("0321 " & pastedDigits)
        ' The name is changed only on the in-memory record after the customer was saved, so only
        ' NewSale writes the tab into the sale's CustomerName. The expected greeting therefore
        ' shows the page takes the name from the sale.
        pasted.Name = "Pasted" & vbTab & "name " & pastedDigits
        ' The sale has no mobile of its own. The message still reaching "92321" & pastedDigits
        ' shows the page falls back to the customer's number.
        Dim sale = NewSale(pasted, Nothing, 50D)
        WithSettings(AddressOf WhatsAppSettings,
            Sub()
                Dim site = SiteClient.SignedIn()
                site.Get("/WhatsAppSend.aspx?kind=SalesInvoice&id=" & sale.Id)
                Assert.Equal("WhatsApp message sent successfully using the enterprise API.", site.Text("lblStatus"))
            End Sub)
        ' The body is read back through ParseJson, so it must have been well-formed JSON that
        ' decodes to a greeting with the tab intact.
        Assert.StartsWith("Dear " & pasted.Name & ",", Received("whatsapp", "92321" & pastedDigits).Element("request").Element("text").Element("body").Value)
    End Sub

    <Fact>
    Public Sub EmailGoesThroughTheEnterpriseSmtpSettings()
        ' The customer has an email address but no mobile, and the sale gets no mobile either.
        ' Email needs only the address.
        Dim customer = NewCustomer(Nothing)
        Dim sale = NewSale(customer, Nothing, 980D)
        Dim subject = "Sales Invoice #" & sale.Serial
        ' Paragraphs in the email body are separated by blank lines, that is, two line feeds each.
        Dim text = "Dear " & customer.Name & "," & vbLf & vbLf & "Your sales invoice #" & sale.Serial & " dated " & Today & " total is 980.00." & vbLf & vbLf & "Thank you for your business."
        WithSettings(AddressOf EmailSettings,
            Sub()
                Dim site = SiteClient.SignedIn()
                site.Get("/EmailSend.aspx?kind=SalesInvoice&id=" & sale.Id)
                Assert.Equal(customer.EmailAddress, site.Field("txtToEmail"))
                Assert.Equal(subject, site.Field("txtSubject"))
                Assert.Equal(text, site.Field("txtBody"))
                site.Post(Nothing, "btnSend")
                Assert.Equal("Email sent successfully.", site.Text("lblStatus"))
            End Sub)

        ' The customer's address is unique through its random suffix, so exactly one SMTP record
        ' matches.
        Dim mail = Received("smtp", customer.EmailAddress)
        ' Single asserts that the message went to exactly one recipient.
        Assert.Equal(customer.EmailAddress, mail.Element("to").Elements().Single().Value)
        ' The envelope sender is the bare EmailSenderAddress. The From header combines
        ' EmailSenderName with that address.
        Assert.Equal("shop@stand-in.test", mail.Element("from").Value)
        Assert.Equal("Stand-in Shop <shop@stand-in.test>", mail.Element("header_from").Value)
        Assert.Equal(subject, mail.Element("subject").Value)
        ' SMTP carries CRLF line endings and may append trailing line breaks. Both are normalized
        ' before the comparison with the form text.
        Assert.Equal(text, mail.Element("body").Value.Replace(vbCrLf, vbLf).TrimEnd())
    End Sub

    <Fact>
    Public Sub AiHelpAnswersFromOpenAiWithTheEnterpriseKey()
        ' The random key both configures AI help and identifies this test's request at the
        ' recording service.
        Dim key = "sk-" & RandomDigits(12)
        Dim question = "How do I pick a customer " & RandomDigits(6) & "?"
        Dim reply As XElement = Nothing
        ' The reply is captured inside the action so it can be checked after WithSettings has
        ' restored the settings.
        WithSettings(Sub(e) AiSettings(e, key), Sub() reply = AskAiHelp(question))

        Assert.Equal("true", reply.Element("ok").Value)
        Assert.Equal("OpenAI", reply.Element("source").Value)
        ' The expected answer quotes the pageTitle and question sent by AskAiHelp.
        Assert.Equal("On ""Sales Invoice"": you asked """ & question & """.", reply.Element("answer").Value)
        Dim request = Received("openai", key)
        Assert.Equal("/v1/chat/completions", request.Element("path").Value)
        Assert.Equal("gpt-stand-in", request.Element("request").Element("model").Value)
        ' The messages array is read in order: the system prompt first, then the user's question.
        Dim messages = request.Element("request").Element("messages").Elements().ToList()
        Assert.Equal("system", messages(0).Element("role").Value)
        Dim prompt = messages(0).Element("content").Value
        ' The guidance sentence belongs to the pagePath "/SalesInvoiceEntry.aspx". The second line
        ' comes from AiHelpInstructions in AiSettings.
        Assert.Contains("Page guidance: This page is used to create sales invoices.", prompt)
        Assert.Contains("Additional enterprise instructions: Answer for till staff.", prompt)
        Assert.Equal("user", messages(1).Element("role").Value)
        Assert.Equal(question, messages(1).Element("content").Value)
    End Sub

    ' ---- error paths ----

    <Fact>
    Public Sub SmsRefusesWhenDisabledIncompleteOrWithoutAValidNumber()
        ' A well-formed local mobile number. It is tried only while the settings are disabled or
        ' incomplete.
        Dim mobile = "0300" & RandomDigits(7)
        ' Seven digits starting with 1. The page accepts it, but the gateway rejects it.
        Dim shortNumber = "1" & RandomDigits(6)
        Assert.Equal("Enterprise SMS API is not enabled.", SendSms(Sub(e)
                                                                       SmsSettings(e)
                                                                       e.SmsApiEnabled = False
                                                                   End Sub, {mobile})(0))
        Assert.Equal("SMS API settings are incomplete.", SendSms(Sub(e)
                                                                     SmsSettings(e)
                                                                     e.SmsApiToken = Nothing
                                                                 End Sub, {mobile})(0))
        ' Both numbers are sent in one session with complete settings, first an empty one and then
        ' the short one. Their statuses come back in that order.
        Dim messages = SendSms(AddressOf SmsSettings, {"", shortNumber})
        Assert.Equal("A valid mobile number was not found.", messages(0))
        ' The gateway refuses a short number; its answer is shown.
        Assert.Equal("SMS API send failed. {""status"": ""error"", ""error"": ""Invalid recipient number: '" & shortNumber & "'.""}", messages(1))
        ' The recording service also keeps the HTTP status it answered with.
        Assert.Equal("400", Received("sms", shortNumber).Element("status").Value)
        ' Dropping the leading 0 gives text found in both the local and the international form. No
        ' record at all means neither refused attempt reached the gateway.
        Assert.Empty(ReceivedAll("sms", mobile.Substring(1)))
    End Sub

    <Fact>
    Public Sub WhatsAppRefusesIncompleteSettingsAndAPartyWithoutMobile()
        ' The customer has no mobile, and receipts carry no number of their own, so no valid
        ' recipient exists.
        Dim receipt = NewReceipt(NewCustomer(Nothing), 75D)
        Dim page = "/WhatsAppSend.aspx?kind=CustomerReceipt&id=" & receipt.Id
        ' Applies one settings variation, opens the page, and returns the status text. The site
        ' variable is filled inside WithSettings and read after the settings have been restored.
        Dim status = Function(configure As Action(Of EnterpriseProfileRecord)) As String
                         Dim site As SiteClient = Nothing
                         WithSettings(configure, Sub()
                                                     site = SiteClient.SignedIn()
                                                     site.Get(page)
                                                 End Sub)
                         Return site.Text("lblStatus")
                     End Function
        ' A missing phone number id is reported ahead of the missing mobile.
        Assert.Equal("WhatsApp API settings are incomplete.", status(Sub(e)
                                                                        WhatsAppSettings(e)
                                                                        e.WhatsAppPhoneNumberId = Nothing
                                                                    End Sub))
        Assert.Equal("A valid mobile number was not found.", status(AddressOf WhatsAppSettings))
        ' The same message appears with the API off, so the wa.me path also needs a number before
        ' it can redirect.
        Assert.Equal("A valid mobile number was not found.", status(Sub(e)
                                                                       WhatsAppSettings(e)
                                                                       e.WhatsAppApiEnabled = False
                                                                   End Sub))
    End Sub

    <Fact>
    Public Sub EmailRefusesWhenDisabledIncompleteOrWithoutARecipient()
        ' A unique address, so the final assertion can show that none of the three refusals
        ' reached SMTP.
        Dim address = "nobody" & RandomDigits(8) & "@stand-in.test"
        Assert.Equal("Enterprise email sending is not enabled.", SendEmail(Sub(e)
                                                                               EmailSettings(e)
                                                                               e.EmailApiEnabled = False
                                                                           End Sub, address))
        Assert.Equal("Email settings are incomplete.", SendEmail(Sub(e)
                                                                     EmailSettings(e)
                                                                     e.EmailSmtpHost = Nothing
                                                                 End Sub, address))
        ' A single space counts as no recipient.
        Assert.Equal("Recipient email address is required.", SendEmail(AddressOf EmailSettings, " "))
        Assert.Empty(ReceivedAll("smtp", address))
    End Sub

    <Fact>
    Public Sub AiHelpFallsBackToBuiltInGuidanceWhenOpenAiRefusesOrAiIsOff()
        ' The recording service answered this key with status 401, as the last assertion of this
        ' part shows, and the handler then gives its own answer.
        Dim key = "wrong-" & RandomDigits(12)
        Dim reply As XElement = Nothing
        WithSettings(Sub(e) AiSettings(e, key), Sub() reply = AskAiHelp("How do I save?"))
        Assert.Equal("built-in help", reply.Element("source").Value)
        ' The fallback answer begins with the same page guidance that is sent in the system
        ' prompt.
        Assert.StartsWith("This page is used to create sales invoices.", reply.Element("answer").Value)
        Assert.Equal("401", Received("openai", key).Element("status").Value)

        ' A fresh key, so the check for no request cannot match the earlier 401 record.
        key = "sk-" & RandomDigits(12)
        WithSettings(Sub(e)
                         AiSettings(e, key)
                         e.AiHelpEnabled = False
                     End Sub, Sub() reply = AskAiHelp("How do I save?"))
        Assert.Equal("built-in help", reply.Element("source").Value)
        Assert.Empty(ReceivedAll("openai", key))
    End Sub

    ' ---- helpers ----

    Private Shared Sub SmsSettings(e As EnterpriseProfileRecord)
        ' Complete SMS settings aimed at the recording service. The error tests null or disable
        ' single fields on top of these.
        e.SmsApiEnabled = True
        e.SmsApiUrl = StandIn & "/sms/send"
        e.SmsApiToken = "sms-token"
        e.SmsSenderId = "SHOP"
        ' Given with a plus here, while the WhatsApp default code has none. Both still lead to
        ' "92" followed by the number without its leading 0.
        e.SmsDefaultCountryCode = "+92"
    End Sub

    Private Shared Sub WhatsAppSettings(e As EnterpriseProfileRecord)
        e.WhatsAppApiEnabled = True
        e.WhatsAppApiVersion = "v21.0"
        e.WhatsAppPhoneNumberId = "105500700"
        e.WhatsAppAccessToken = "wa-token"
        e.WhatsAppDefaultCountryCode = "92"
    End Sub

    Private Shared Sub EmailSettings(e As EnterpriseProfileRecord)
        e.EmailApiEnabled = True
        ' Plain SMTP without SSL or a user name, to the local SMTP port the recording side listens
        ' on.
        e.EmailSmtpHost = "127.0.0.1"
        e.EmailSmtpPort = 2525
        e.EmailUseSsl = False
        e.EmailUserName = Nothing
        e.EmailSenderAddress = "shop@stand-in.test"
        e.EmailSenderName = "Stand-in Shop"
    End Sub

    ''' <summary>
    ''' The key is a parameter so each test can find, or fail to find, its own OpenAI request.
    ''' </summary>
    Private Shared Sub AiSettings(e As EnterpriseProfileRecord, key As String)
        e.AiHelpEnabled = True
        e.AiHelpApiKey = key
        e.AiHelpModel = "gpt-stand-in"
        e.AiHelpInstructions = "Answer for till staff."
    End Sub

    ''' <summary>Runs the test with enterprise 0's settings changed, then puts its own back.</summary>
    Private Shared Sub WithSettings(configure As Action(Of EnterpriseProfileRecord), test As Action)
        Dim repository As New EnterpriseProfileRepository()
        ' Read before configure runs. Saving it in Finally restores enterprise 0 even when an
        ' assertion inside test throws.
        Dim original = repository.GetEnterprise(0)
        Dim changed = repository.GetEnterprise(0)
        configure(changed)
        ' The save must come before test signs in, because each session keeps the settings it saw
        ' at sign-in.
        repository.SaveEnterprise(changed)
        Try
            test()
        Finally
            repository.SaveEnterprise(original)
        End Try
    End Sub

    ''' <summary>Sends from a fresh session with each mobile in turn; the status shown after each.</summary>
    Private Shared Function SendSms(configure As Action(Of EnterpriseProfileRecord), mobiles As String()) As List(Of String)
        Dim messages As New List(Of String)()
        WithSettings(configure,
            Sub()
                Dim site = SiteClient.SignedIn()
                ' Id 0 finds no sale, but the form can still be posted. Each post stays in the
                ' same signed-in session.
                site.Get("/SmsSend.aspx?kind=SalesInvoice&id=0")
                Assert.Equal("Transaction was not found.", site.Text("lblStatus"))
                For Each mobile In mobiles
                    ' The posted fields replace whatever the form held, so each mobile is tried
                    ' with the same body.
                    site.Post(New Dictionary(Of String, String) From {{"txtMobileNo", mobile}, {"txtBody", "Stand-in check"}}, "btnSend")
                    messages.Add(site.Text("lblStatus"))
                Next
            End Sub)
        Return messages
    End Function

    Private Shared Function SendEmail(configure As Action(Of EnterpriseProfileRecord), address As String) As String
        Dim message As String = Nothing
        WithSettings(configure,
            Sub()
                Dim site = SiteClient.SignedIn()
                ' As with SMS, id 0 leaves an empty form whose fields are then posted.
                site.Get("/EmailSend.aspx?kind=SalesInvoice&id=0")
                site.Post(New Dictionary(Of String, String) From {{"txtToEmail", address}, {"txtSubject", "Check"}, {"txtBody", "Stand-in check"}}, "btnSend")
                message = site.Text("lblStatus")
            End Sub)
        Return message
    End Function

    ''' <summary>The AI help handler's JSON reply to a question asked on the sales invoice page.</summary>
    Private Shared Function AskAiHelp(question As String) As XElement
        Dim site = SiteClient.SignedIn()
        ' The question is put into the JSON unescaped, so it must contain no quote or backslash.
        ' The questions in this class contain none.
        site.PostJson("/Scripts/AiHelp.ashx", "{""pagePath"":""/SalesInvoiceEntry.aspx"",""pageTitle"":""Sales Invoice"",""question"":""" & question & """}")
        Assert.Equal(200, site.Status)
        ' The response text is the handler's JSON, parsed the same way as the recorded requests.
        Return ParseJson(site.Html)
    End Function

    ''' <summary>
    ''' What the stand-in received for a service: the records with a value that contains the text.
    ''' (JSON is read as XML here: JavaScriptSerializer would switch this process's configuration to
    ''' Mono's web one, which drops the App.config's connection string.)
    ''' </summary>
    Private Shared Function ReceivedAll(service As String, text As String) As List(Of XElement)
        Using client As New WebClient() With {.Encoding = System.Text.Encoding.UTF8}
            ' Only leaf elements are searched. A parent's Value concatenates its children's text,
            ' so it could match across two neighbouring fields.
            Return ParseJson(client.DownloadString(StandIn & "/requests")).Elements().
                Where(Function(r) r.Element("service").Value = service AndAlso r.Descendants().Any(Function(d) Not d.HasElements AndAlso d.Value.Contains(text))).ToList()
        End Using
    End Function

    Private Shared Function Received(service As String, text As String) As XElement
        ' Single fails on zero or several matches, which is why every searched text carries random
        ' digits.
        Return ReceivedAll(service, text).Single()
    End Function

    Private Shared Function ParseJson(json As String) As XElement
        ' The JSON-to-XML reader maps an object to an element named root and each array entry to
        ' an item element. Max quotas lift the size limits for a long request log.
        Using reader = JsonReaderWriterFactory.CreateJsonReader(System.Text.Encoding.UTF8.GetBytes(json), XmlDictionaryReaderQuotas.Max)
            Return XElement.Load(reader)
        End Using
    End Function

    Private Shared Function RandomDigits(count As Integer) As String
        ' Each character is a digit from 0 to 9, and the first may be 0.
        Return String.Concat(Enumerable.Range(0, count).Select(Function(i) Random.Next(10).ToString(CultureInfo.InvariantCulture)))
    End Function

    Private Shared Function NewCustomer(mobile As String) As CustomerRecord
        Dim suffix = RandomDigits(8)
        ' Name and email share one random suffix, so each customer's name and address are unique.
        Dim customer As New CustomerRecord() With {.Name = "Services customer " & suffix, .MobileNo = mobile, .EmailAddress = "customer" & suffix & "@stand-in.test", .BalanceSide = "Dr"}
        Dim message As String = Nothing
        ' On failure the service's message becomes the assertion text. The saved customer's
        ' AccountId is what NewSale and NewReceipt use afterwards.
        Assert.True(New CustomerService().Save(Admin, customer, message, True), message)
        Return customer
    End Function

    ''' <summary>A sale of the customer's (Invoice01, type 4) with its own mobile number.</summary>
    Private Shared Function NewSale(customer As CustomerRecord, mobile As String, total As Decimal) As (Id As Integer, Serial As Integer)
        Using connection = DatabaseFactory.CreateConnection()
            connection.Open()
            Dim id, serial As Integer
            ' Both numbers come from one query. Id is the next one across enterprise 0, and
            ' SerialId is the next one among branch 0's type-4 rows. On an empty table ISNULL
            ' gives 0, so both start at 1. If the largest Id is 41, the new one is 42.
            Using command As New SqlCommand("SELECT ISNULL(MAX(Id), 0) + 1, ISNULL(MAX(CASE WHEN BranchId = 0 AND InvoiceType = 4 THEN SerialId END), 0) + 1 FROM Invoice01 WHERE EnterpriseId = 0", connection)
                Using reader = command.ExecuteReader()
                    reader.Read()
                    id = reader.GetInt32(0)
                    serial = reader.GetInt32(1)
                End Using
            End Using
            ' The row is written directly with every amount equal to the total and a zero balance,
            ' so the sale counts as fully paid.
            Using command As New SqlCommand("INSERT INTO Invoice01 (EnterpriseId, BranchId, Id, SerialId, [Date], InvoiceType, AccountId, CustomerName, MobileNo, GrossAmountTotal, ProductWiseDiscountTotal, Discount, Total, NetAmount, CashReceived, ChangeReturned, Payment, Balance, LoginId, EntryTime, Deleted) " &
                                            "VALUES (0, 0, @Id, @SerialId, @Date, 4, @AccountId, @CustomerName, @MobileNo, @Total, 0, 0, @Total, @Total, @Total, 0, @Total, 0, 1, @Date, 0)", connection)
                command.Parameters.AddWithValue("@Id", id)
                command.Parameters.AddWithValue("@SerialId", serial)
                command.Parameters.AddWithValue("@Date", Date.Today)
                command.Parameters.AddWithValue("@AccountId", customer.AccountId)
                command.Parameters.AddWithValue("@CustomerName", customer.Name)
                ' A missing number is stored as an empty string. The WhatsApp test shows the page
                ' then uses the customer's mobile.
                command.Parameters.AddWithValue("@MobileNo", If(mobile, String.Empty))
                command.Parameters.AddWithValue("@Total", total)
                command.ExecuteNonQuery()
            End Using
            Return (id, serial)
        End Using
    End Function

    ''' <summary>A receipt from the customer, through the app's own service.</summary>
    Private Shared Function NewReceipt(customer As CustomerRecord, amount As Decimal) As (Id As Integer, Serial As Integer)
        Dim receipt As New PaymentVoucherRecord() With {.VoucherDate = Date.Today, .PaidToAccountId = customer.AccountId, .PaidFromCategoryKey = "CashAccounts", .PaidFromAccountId = 1, .Amount = amount}
        Dim id As Integer
        Dim message As String = Nothing
        Assert.True(New CustomerPaymentReceiptService().Save(Admin, receipt, id, message), message)
        ' Save returns only the id, so the serial printed in message texts is read back with it.
        Return (id, New CustomerPaymentReceiptService().GetReceiptById(Admin, id).SerialId)
    End Function
End Class
