' Answers in-app help questions about the current page. When the caller's enterprise profile
' enables AI help and holds an API key, it asks the OpenAI chat completions API. Otherwise it
' returns canned text chosen by page path and by keywords in the question. GetReply is the entry
' point: it loads the profile, tries TryGetOpenAiAnswer, and falls back to BuildFallbackAnswer
' whenever the remote call yields nothing. BuildPageSummary feeds both paths, so the same page
' guidance appears in the model's system prompt and in the built-in reply. Failures in the profile
' lookup or the API call are swallowed, and every return sets IsError to False.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Web.Script.Serialization

Public Class AiHelpService
    ''' <summary>
    ''' Used only by GetReply to read the caller's enterprise AI help settings.
    ''' </summary>
    Private ReadOnly _enterpriseProfileService As New EnterpriseProfileService()

    ''' <summary>
    ''' Source tells which path answered: "OpenAI" only when the remote call returned non-blank
    ''' text, and "built-in help" in every other case. currentUser may be Nothing; then no profile
    ''' is read and the built-in answer is used.
    ''' </summary>
    Public Function GetReply(currentUser As UserIdentity, pagePath As String, pageTitle As String, question As String) As AiHelpReplyRecord
        ' A null question becomes empty before trimming, so Nothing, "" and "   " all take the
        ' blank branch below.
        Dim trimmedQuestion As String = If(question, String.Empty).Trim()
        ' A blank question skips the profile and the remote call and is answered as if the user
        ' had asked "Explain this page.", which matches the "explain" keyword in
        ' BuildFallbackAnswer and so returns the bare page summary.
        If String.IsNullOrWhiteSpace(trimmedQuestion) Then
            Return New AiHelpReplyRecord() With {
                .Answer = BuildFallbackAnswer(pagePath, pageTitle, "Explain this page."),
                .Source = "built-in help",
                .IsError = False
            }
        End If

        Dim profile As EnterpriseProfileRecord = Nothing
        If currentUser IsNot Nothing Then
            ' Any exception from the profile lookup is treated like a missing profile, so the help
            ' request still succeeds with built-in text.
            Try
                profile = _enterpriseProfileService.GetEnterprise(currentUser)
            Catch
                profile = Nothing
            End Try
        End If

        ' All four conditions must hold before any network call; a disabled flag or a blank key
        ' goes straight to the fallback.
        If currentUser IsNot Nothing AndAlso profile IsNot Nothing AndAlso profile.AiHelpEnabled AndAlso Not String.IsNullOrWhiteSpace(profile.AiHelpApiKey) Then
            Dim openAiAnswer As String = TryGetOpenAiAnswer(profile, pagePath, pageTitle, trimmedQuestion)
            ' An empty string from TryGetOpenAiAnswer stands for every failure (HTTP error,
            ' timeout, bad JSON, missing content), so a blank answer falls through to the built-in
            ' reply instead of being shown.
            If Not String.IsNullOrWhiteSpace(openAiAnswer) Then
                Return New AiHelpReplyRecord() With {
                    .Answer = openAiAnswer,
                    .Source = "OpenAI",
                    .IsError = False
                }
            End If
        End If

        Return New AiHelpReplyRecord() With {
            .Answer = BuildFallbackAnswer(pagePath, pageTitle, trimmedQuestion),
            .Source = "built-in help",
            .IsError = False
        }
    End Function

    ''' <summary>
    ''' Builds a request with one system message and one user message, posts it with the profile's
    ''' API key as a bearer token, and returns the first choice's content, or an empty string on any
    ''' failure.
    ''' </summary>
    Private Function TryGetOpenAiAnswer(profile As EnterpriseProfileRecord, pagePath As String, pageTitle As String, question As String) As String
        ' The appSettings entry overrides the endpoint; when the entry is absent, the public
        ' OpenAI chat completions URL is used.
        Dim endpoint As String = If(System.Configuration.ConfigurationManager.AppSettings("OpenAiChatCompletionsUrl"), "https://api.openai.com/v1/chat/completions")
        ' MaxJsonLength is raised to the Integer maximum so long responses deserialize without
        ' hitting the serializer's default length limit.
        Dim serializer As New JavaScriptSerializer() With {.MaxJsonLength = Integer.MaxValue}
        ' The system message is added before the user message, so the page context and enterprise
        ' instructions come ahead of the question in the conversation.
        Dim messages As New ArrayList()
        messages.Add(New Dictionary(Of String, Object)() From {
            {"role", "system"},
            {"content", BuildSystemPrompt(pagePath, pageTitle, profile.AiHelpInstructions)}
        })
        messages.Add(New Dictionary(Of String, Object)() From {
            {"role", "user"},
            {"content", question}
        })

        ' A blank AiHelpModel falls back to a fixed default model name, and the low temperature of
        ' 0.2 keeps answers close to deterministic.
        Dim requestBody As New Dictionary(Of String, Object)() From {
            {"model", If(String.IsNullOrWhiteSpace(profile.AiHelpModel), "gpt-4.1-mini", profile.AiHelpModel.Trim())},
            {"messages", messages},
            {"temperature", 0.2R}
        }

        ' The body is serialized once and encoded as UTF-8 so that ContentLength can be set to the
        ' exact byte count; for example, an accented character in the question counts as two
        ' bytes, not one.
        Dim requestBytes As Byte() = Encoding.UTF8.GetBytes(serializer.Serialize(requestBody))

        Try
            Dim request As HttpWebRequest = CType(WebRequest.Create(endpoint), HttpWebRequest)
            request.Method = WebRequestMethods.Http.Post
            request.ContentType = "application/json"
            request.Headers(HttpRequestHeader.Authorization) = "Bearer " & profile.AiHelpApiKey.Trim()
            ' Both limits are 15000 ms (15 seconds); a timeout raises a WebException, which the
            ' Catch below turns into an empty answer.
            request.Timeout = 15000
            request.ReadWriteTimeout = 15000
            request.ContentLength = requestBytes.Length

            ' The whole body must be written and the request stream closed before GetResponse is
            ' called, because ContentLength was declared up front.
            Using requestStream As Stream = request.GetRequestStream()
                requestStream.Write(requestBytes, 0, requestBytes.Length)
            End Using

            ' GetResponse throws a WebException for non-success status codes such as 401 or 429,
            ' so only successful responses reach the parsing below.
            Using response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
                Using responseStream As Stream = response.GetResponseStream()
                    If responseStream Is Nothing Then
                        Return String.Empty
                    End If

                    Using reader As New StreamReader(responseStream)
                        Dim responseJson As String = reader.ReadToEnd()
                        ' DeserializeObject yields nested Dictionary(Of String, Object) values for
                        ' JSON objects and Object arrays for JSON arrays, which are the shapes
                        ' ExtractChatCompletionText probes for.
                        Dim payload As Object = serializer.DeserializeObject(responseJson)
                        Return ExtractChatCompletionText(payload)
                    End Using
                End Using
            End Using

        Catch
            ' Any exception (network error, timeout, JSON parse error) yields an empty string, so
            ' GetReply uses the built-in answer.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Walks choices[0].message.content and returns empty at the first level that is missing or has
    ''' the wrong type. Example: {"choices":[{"message":{"content":" Hi "}}]} returns "Hi", while
    ''' {"choices":[]} returns an empty string.
    ''' </summary>
    Private Shared Function ExtractChatCompletionText(payload As Object) As String
        Dim data As Dictionary(Of String, Object) = TryCast(payload, Dictionary(Of String, Object))
        If data Is Nothing OrElse Not data.ContainsKey("choices") Then
            Return String.Empty
        End If

        ' The cast is to IList so that the Object array produced for a JSON array is accepted.
        Dim choices As IList = TryCast(data("choices"), IList)
        If choices Is Nothing OrElse choices.Count = 0 Then
            Return String.Empty
        End If

        Dim firstChoice As Dictionary(Of String, Object) = TryCast(choices(0), Dictionary(Of String, Object))
        If firstChoice Is Nothing OrElse Not firstChoice.ContainsKey("message") Then
            Return String.Empty
        End If

        Dim message As Dictionary(Of String, Object) = TryCast(firstChoice("message"), Dictionary(Of String, Object))
        If message Is Nothing OrElse Not message.ContainsKey("content") Then
            Return String.Empty
        End If

        ' Convert.ToString turns a null content into an empty string, so a null JSON content also
        ' leads to the fallback.
        Return Convert.ToString(message("content")).Trim()
    End Function

    ''' <summary>
    ''' Composes the system message in a fixed order: behaviour rules, then the page title and path
    ''' (empty when Nothing), then the same page summary the fallback uses, and last any
    ''' enterprise-specific instructions.
    ''' </summary>
    Private Function BuildSystemPrompt(pagePath As String, pageTitle As String, additionalInstructions As String) As String
        Dim builder As New StringBuilder()
        builder.AppendLine("You are the in-app help assistant for a POS and business operations system.")
        builder.AppendLine("Answer in simple, concise business language.")
        builder.AppendLine("Do not invent data. If a setting or value cannot be seen, say so.")
        builder.AppendLine("Do not instruct the user to edit code or database tables.")
        builder.AppendLine("Current page title: " & If(pageTitle, String.Empty))
        builder.AppendLine("Current page path: " & If(pagePath, String.Empty))
        builder.AppendLine("Page guidance: " & BuildPageSummary(pagePath, pageTitle))

        ' Enterprise instructions are appended only when non-blank, and they are trimmed.
        If Not String.IsNullOrWhiteSpace(additionalInstructions) Then
            builder.AppendLine("Additional enterprise instructions: " & additionalInstructions.Trim())
        End If

        Return builder.ToString()
    End Function

    Private Function BuildFallbackAnswer(pagePath As String, pageTitle As String, question As String) As String
        Dim pageSummary As String = BuildPageSummary(pagePath, pageTitle)
        Dim loweredQuestion As String = If(question, String.Empty).ToLowerInvariant()

        If loweredQuestion.Contains("how") OrElse loweredQuestion.Contains("what") OrElse loweredQuestion.Contains("explain") Then
            Return pageSummary
        End If

        If loweredQuestion.Contains("save") Then
            Return pageSummary & " To save successfully, complete the required fields on the page and review the draft or totals before posting."
        End If

        If loweredQuestion.Contains("print") Then
            Return pageSummary & " Use the page print action when available. Print pages open in a new window in most transaction flows."
        End If

        Return pageSummary & " Ask about fields, workflow, report meaning, or why a page behaves a certain way."
    End Function

    ''' <summary>
    ''' Matches the lowercased path against substrings from top to bottom and returns the first hit.
    ''' A path containing both "/reports/" and "/loyalty" is described as a report page, because
    ''' "/reports/" is tested first. With no match it uses the trimmed page title, and with no title
    ''' a generic prompt.
    ''' </summary>
    Private Function BuildPageSummary(pagePath As String, pageTitle As String) As String
        ' Lowercasing makes the match case-insensitive, so a path such as
        ' /Sales/SalesInvoiceEntry.aspx still matches "/salesinvoiceentry.aspx".
        Dim path As String = If(pagePath, String.Empty).ToLowerInvariant()

        If path.Contains("/salesinvoiceentry.aspx") Then
            Return "This page is used to create sales invoices. Use the Scan and cart tab to add items, then use Invoice details for customer, salesperson, payment, loyalty, totals, and save."
        End If

        If path.Contains("/purchaseinvoiceentry.aspx") Then
            Return "This page is used to create purchase invoices. Use the Scan and cart tab to find products and prepare draft lines, then use Invoice details for supplier, invoice date, remarks, totals, payment, and save."
        End If

        If path.Contains("/salesreturnentry.aspx") Then
            Return "This page creates sales returns against earlier sales. Load returnable items, adjust return quantity, and review totals before saving."
        End If

        If path.Contains("/purchasereturnentry.aspx") Then
            Return "This page creates supplier purchase returns. Search or load items, set quantities, and review totals before saving the return."
        End If

        If path.Contains("/productsindex.aspx") Then
            Return "This page manages product families and variants. Use the left side to search existing families and the right side to maintain product details, pricing, service settings, and units."
        End If

        If path.Contains("/customers/index.aspx") Then
            Return "This page manages customer master records including category, contact details, opening balance, and active status."
        End If

        If path.Contains("/suppliers/index.aspx") Then
            Return "This page manages supplier master records including category, contact details, opening balance, and active status."
        End If

        If path.Contains("/employees/index.aspx") Then
            Return "This page manages employee records including category, contact details, salary-related values, and active status."
        End If

        If path.Contains("/reports/") Then
            Return "This is a report page. Set filters first, load the report, review totals, and use print when needed."
        End If

        If path.Contains("/setup/") Then
            Return "This is a setup page. It is used to manage system rules, master settings, or enterprise configuration for your branch or enterprise."
        End If

        If path.Contains("/paymentvoucher") Then
            Return "This page manages payment vouchers. Select the pay-to account, funding source, amount, and remarks, then save the voucher."
        End If

        If path.Contains("/customerpaymentreceipt") Then
            Return "This page manages customer receipts. Select the customer, receipt source, amount, and remarks, then save the receipt."
        End If

        If path.Contains("/inventorytransfer") Then
            Return "This page is used to transfer stock between branches. Select the destination branch, add products, and save the transfer."
        End If

        If path.Contains("/loyalty") Then
            Return "This page belongs to the loyalty module. It is used to manage loyalty rules, balances, ledger movements, or reports."
        End If

        If path.Contains("/bonus") Then
            Return "This page belongs to the bonus module. It is used for bonus rule setup, calculation, reporting, or voucher posting."
        End If

        If path.Contains("/dashboard/") Then
            Return "This is the dashboard. It shows activity, KPIs, shortcuts, and operational summaries for the logged-in user."
        End If

        If Not String.IsNullOrWhiteSpace(pageTitle) Then
            Return "You are on " & pageTitle.Trim() & ". Ask what this page does, what each field means, or how to complete the workflow."
        End If

        Return "Ask what this page does, what the fields mean, or how to complete the workflow."
    End Function
End Class
