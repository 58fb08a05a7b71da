Imports System.Reflection
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class smssend_aspx
        Inherits Global.SmsSendPage
        Implements System.Web.SessionState.IRequiresSessionState

        Private Shared pageInitialized As Boolean
        Private Shared pageFileDependencies As Object
        Private Shared pageInspectorSetTraceDataMethod As MethodInfo = LoadPageInspectorHelper("SetTraceData")

        <DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/SmsSend.aspx"
            If Not pageInitialized Then
                Dim dependencies(1) As String
                dependencies(0) = "~/SmsSend.aspx"
                dependencies(1) = "~/SmsSend.aspx.vb"
                pageFileDependencies = Me.GetWrappedFileDependencies(dependencies)
                pageInitialized = True
            End If
            Me.Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        Private Shared Function LoadPageInspectorHelper(ByVal helperName As String) As MethodInfo
            Dim helperType As Type = Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=17.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
            If helperType IsNot Nothing Then
                Return helperType.GetMethod(helperName)
            Else
                Return Nothing
            End If
        End Function

        Private Sub SetPageInspectorTraceData(ByVal parameters As Object())
            If pageInspectorSetTraceDataMethod IsNot Nothing Then
                pageInspectorSetTraceDataMethod.Invoke(Nothing, parameters)
            End If
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildDocumentStartLiteral() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "<!DOCTYPE html>" & vbLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbLf)
            SetPageInspectorTraceData(New Object() {literal, Nothing, 116, 61, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildMeta() As HtmlMeta
            Dim meta As HtmlMeta
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                meta = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HtmlMeta)), HtmlMeta)
            Else
                meta = New HtmlMeta()
            End If
            CType(meta, IAttributeAccessor).SetAttribute("charset", "utf-8")
            SetPageInspectorTraceData(New Object() {meta, Nothing, 203, 24, False})
            Return meta
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTitleTextLiteral() As LiteralControl
            Dim literal As New LiteralControl("SMS Send")
            SetPageInspectorTraceData(New Object() {literal, Nothing, 239, 8, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTitle() As HtmlTitle
            Dim title As HtmlTitle
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                title = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HtmlTitle)), HtmlTitle)
            Else
                title = New HtmlTitle()
            End If
            Dim titleText As LiteralControl = BuildTitleTextLiteral()
            Dim accessor As IParserAccessor = title
            accessor.AddParsedSubObject(titleText)
            SetPageInspectorTraceData(New Object() {title, Nothing, 232, 23, False})
            Return title
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildStyleLiteral() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                "    <style>" & vbLf &
                "        body { font-family: ""Segoe UI"", Tahoma, sans-serif; background: #f4f0e8; color: #1b232c; margin: 0; padding: 32px; }" & vbLf &
                "        .status-shell { max-width: 760px; margin: 0 auto; background: #fff; border: 1px solid #d8d0c2; border-radius: 20px; padding: 28px; }" & vbLf &
                "        .status-shell h1 { margin-top: 0; }" & vbLf &
                "        .status-message { margin: 16px 0; padding: 14px 16px; border-radius: 14px; display:block; }" & vbLf &
                "        .status-success { background: #f3f7ef; color: #1f5a1d; }" & vbLf &
                "        .status-error { background: #fff2f2; color: #9f1f1f; }" & vbLf &
                "        .form-grid { display:grid; gap:16px; }" & vbLf &
                "        .form-grid label { display:block; margin-bottom:6px; font-weight:600; }" & vbLf &
                "        .text-input { width:100%; box-sizing:border-box; padding:10px 12px; border:1px solid #d8d0c2; border-radius:12px; font:inherit; }" & vbLf &
                "        .button-row { display: flex; gap: 12px; margin-top: 20px; }" & vbLf &
                "        .button-row a, .button-row input { display: inline-flex; align-items: center; justify-content: center; padding: 10px 18px; border-radius: 999px; text-decoration: none; font-weight: 700; border:none; cursor:pointer; }" & vbLf &
                "        .button-primary { background: #0d5c63; color: #fff; }" & vbLf &
                "        .button-secondary { background: #ece4d7; color: #1b232c; }" & vbLf &
                "    </style>" & vbLf)
            SetPageInspectorTraceData(New Object() {literal, Nothing, 255, 1251, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildHead() As HtmlHead
            Dim head As New HtmlHead("head")
            Dim meta As HtmlMeta = BuildMeta()
            Dim title As HtmlTitle
            Dim style As LiteralControl
            Dim accessor As IParserAccessor = head
            accessor.AddParsedSubObject(meta)
            title = BuildTitle()
            accessor.AddParsedSubObject(title)
            style = BuildStyleLiteral()
            accessor.AddParsedSubObject(style)
            SetPageInspectorTraceData(New Object() {head, Nothing, 177, 1336, False})
            Return head
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildBodyStartLiteral() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "<body>" & vbLf & "    ")
            SetPageInspectorTraceData(New Object() {literal, Nothing, 1513, 12, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildFormStartLiteral() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                "        <div class=""status-shell"">" & vbLf &
                "            <h1>SMS Send</h1>" & vbLf &
                "            <div class=""form-grid"">" & vbLf &
                "                <div>" & vbLf &
                "                    <label for=""txtMobileNo"">Mobile number</label>" & vbLf &
                "                    ")
            SetPageInspectorTraceData(New Object() {literal, Nothing, 1557, 211, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildMobileNoTextBox() As TextBox
            Dim textBox As TextBox
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                textBox = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                textBox = New TextBox()
            End If
            txtMobileNo = textBox
            textBox.ApplyStyleSheetSkin(Me)
            textBox.ID = "txtMobileNo"
            textBox.CssClass = "text-input"
            textBox.MaxLength = 30
            SetPageInspectorTraceData(New Object() {textBox, Nothing, 1768, 84, False})
            Return textBox
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildBodyFieldStartLiteral() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                "                </div>" & vbLf &
                "                <div>" & vbLf &
                "                    <label for=""txtBody"">Message</label>" & vbLf &
                "                    ")
            SetPageInspectorTraceData(New Object() {literal, Nothing, 1852, 123, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildBodyTextBox() As TextBox
            Dim textBox As TextBox
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                textBox = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                textBox = New TextBox()
            End If
            txtBody = textBox
            textBox.ApplyStyleSheetSkin(Me)
            textBox.ID = "txtBody"
            textBox.CssClass = "text-input"
            textBox.TextMode = TextBoxMode.MultiLine
            textBox.Rows = 8
            textBox.MaxLength = 2000
            SetPageInspectorTraceData(New Object() {textBox, Nothing, 1975, 112, False})
            Return textBox
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildFieldsEndLiteral() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                "                </div>" & vbLf &
                "            </div>" & vbLf &
                "            ")
            SetPageInspectorTraceData(New Object() {literal, Nothing, 2087, 55, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildStatusLabel() As Label
            Dim statusLabel As Label
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                statusLabel = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                statusLabel = New Label()
            End If
            lblStatus = statusLabel
            statusLabel.ApplyStyleSheetSkin(Me)
            statusLabel.ID = "lblStatus"
            statusLabel.CssClass = "status-message"
            SetPageInspectorTraceData(New Object() {statusLabel, Nothing, 2142, 69, False})
            Return statusLabel
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildButtonRowStartLiteral() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                "            <div class=""button-row"">" & vbLf &
                "                ")
            SetPageInspectorTraceData(New Object() {literal, Nothing, 2211, 54, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildBackTextLiteral() As LiteralControl
            Dim literal As New LiteralControl("Back")
            SetPageInspectorTraceData(New Object() {literal, Nothing, 2336, 4, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildBackLink() As HyperLink
            Dim link As HyperLink
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                link = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HyperLink)), HyperLink)
            Else
                link = New HyperLink()
            End If
            lnkBack = link
            link.ApplyStyleSheetSkin(Me)
            link.ID = "lnkBack"
            link.CssClass = "button-secondary"
            Dim backText As LiteralControl = BuildBackTextLiteral()
            Dim accessor As IParserAccessor = link
            accessor.AddParsedSubObject(backText)
            SetPageInspectorTraceData(New Object() {link, Nothing, 2265, 91, False})
            Return link
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildButtonSpacingLiteral() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                ")
            SetPageInspectorTraceData(New Object() {literal, Nothing, 2356, 17, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildSendButton() As Button
            Dim sendButton As Button
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                sendButton = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                sendButton = New Button()
            End If
            btnSend = sendButton
            sendButton.ApplyStyleSheetSkin(Me)
            sendButton.ID = "btnSend"
            sendButton.Text = "Send SMS"
            sendButton.CssClass = "button-primary"
            SetPageInspectorTraceData(New Object() {sendButton, Nothing, 2373, 84, False})
            Return sendButton
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildFormEndLiteral() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                "            </div>" & vbLf &
                "        </div>" & vbLf &
                "    ")
            SetPageInspectorTraceData(New Object() {literal, Nothing, 2457, 39, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildForm() As HtmlForm
            Dim form As HtmlForm
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                form = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HtmlForm)), HtmlForm)
            Else
                form = New HtmlForm()
            End If
            form1 = form
            form.ID = "form1"
            Dim formStart As LiteralControl = BuildFormStartLiteral()
            Dim sendButton As Button
            Dim formEnd As LiteralControl
            Dim mobileNoTextBox As TextBox
            Dim bodyFieldStart As LiteralControl
            Dim bodyTextBox As TextBox
            Dim fieldsEnd As LiteralControl
            Dim statusLabel As Label
            Dim buttonRowStart As LiteralControl
            Dim backLink As HyperLink
            Dim buttonSpacing As LiteralControl
            Dim accessor As IParserAccessor = form
            accessor.AddParsedSubObject(formStart)
            mobileNoTextBox = BuildMobileNoTextBox()
            accessor.AddParsedSubObject(mobileNoTextBox)
            bodyFieldStart = BuildBodyFieldStartLiteral()
            accessor.AddParsedSubObject(bodyFieldStart)
            bodyTextBox = BuildBodyTextBox()
            accessor.AddParsedSubObject(bodyTextBox)
            fieldsEnd = BuildFieldsEndLiteral()
            accessor.AddParsedSubObject(fieldsEnd)
            statusLabel = BuildStatusLabel()
            accessor.AddParsedSubObject(statusLabel)
            buttonRowStart = BuildButtonRowStartLiteral()
            accessor.AddParsedSubObject(buttonRowStart)
            backLink = BuildBackLink()
            accessor.AddParsedSubObject(backLink)
            buttonSpacing = BuildButtonSpacingLiteral()
            accessor.AddParsedSubObject(buttonSpacing)
            sendButton = BuildSendButton()
            accessor.AddParsedSubObject(sendButton)
            formEnd = BuildFormEndLiteral()
            accessor.AddParsedSubObject(formEnd)
            SetPageInspectorTraceData(New Object() {form, Nothing, 1525, 978, False})
            Return form
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildDocumentEndLiteral() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "</body>" & vbLf & "</html>" & vbLf)
            SetPageInspectorTraceData(New Object() {literal, Nothing, 2503, 17, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildControlTree(ByVal page As smssend_aspx)
            page.Title = "SMS Send"
            Me.InitializeCulture()
            Dim documentStart As LiteralControl = BuildDocumentStartLiteral()
            Dim head As HtmlHead
            Dim bodyStart As LiteralControl
            Dim form As HtmlForm
            Dim documentEnd As LiteralControl
            Dim accessor As IParserAccessor = page
            accessor.AddParsedSubObject(documentStart)
            head = BuildHead()
            accessor.AddParsedSubObject(head)
            bodyStart = BuildBodyStartLiteral()
            accessor.AddParsedSubObject(bodyStart)
            form = BuildForm()
            accessor.AddParsedSubObject(form)
            documentEnd = BuildDocumentEndLiteral()
            accessor.AddParsedSubObject(documentEnd)
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            Me.AddWrappedFileDependencies(pageFileDependencies)
            Me.Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 1508762199
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
