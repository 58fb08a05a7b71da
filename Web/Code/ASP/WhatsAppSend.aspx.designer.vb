Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope>
    Public Class whatsappsend_aspx
        Inherits Global.WhatsAppSendPage

        Private Shared initialized As Boolean
        Private Shared fileDependencies As Object

        <DebuggerNonUserCode>
        Public Sub New()
            AppRelativeVirtualPath = "~/WhatsAppSend.aspx"
            If Not initialized Then
                fileDependencies = GetWrappedFileDependencies(New String() {"~/WhatsAppSend.aspx", "~/WhatsAppSend.aspx.vb"})
                initialized = True
            End If
            Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        <DebuggerNonUserCode>
        Private Function BuildMeta() As HtmlMeta
            Dim meta As HtmlMeta
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                meta = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HtmlMeta)), HtmlMeta)
            Else
                meta = New HtmlMeta()
            End If
            CType(meta, IAttributeAccessor).SetAttribute("charset", "utf-8")
            Return meta
        End Function

        <DebuggerNonUserCode>
        Private Function BuildPageTitle() As HtmlTitle
            Dim pageTitle As HtmlTitle
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                pageTitle = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HtmlTitle)), HtmlTitle)
            Else
                pageTitle = New HtmlTitle()
            End If
            CType(pageTitle, IParserAccessor).AddParsedSubObject(New LiteralControl("WhatsApp Send"))
            Return pageTitle
        End Function

        <DebuggerNonUserCode>
        Private Function BuildStyleLiteral() As LiteralControl
            Return New LiteralControl(vbLf &
                "    <style>" & vbLf &
                "        body { font-family: ""Segoe UI"", Tahoma, sans-serif; background: #f4f0e8; color: #1b232c; margin: 0; padding: 32px; }" & vbLf &
                "        .status-shell { max-width: 720px; margin: 0 auto; background: #fff; border: 1px solid #d8d0c2; border-radius: 20px; padding: 28px; }" & vbLf &
                "        .status-shell h1 { margin-top: 0; }" & vbLf &
                "        .status-message { margin: 16px 0; padding: 14px 16px; border-radius: 14px; background: #f3f7ef; color: #1f5a1d; display:block; }" & vbLf &
                "        .status-message.status-error { background: #fff2f2; color: #9f1f1f; }" & vbLf &
                "        .button-row { display: flex; gap: 12px; margin-top: 20px; }" & vbLf &
                "        .button-row a { display: inline-flex; align-items: center; justify-content: center; padding: 10px 18px; border-radius: 999px; text-decoration: none; font-weight: 700; }" & vbLf &
                "        .button-secondary { background: #ece4d7; color: #1b232c; }" & vbLf &
                "    </style>" & vbLf)
        End Function

        <DebuggerNonUserCode>
        Private Function BuildHead() As HtmlHead
            Dim head As New HtmlHead("head")
            Dim parser As IParserAccessor = head
            parser.AddParsedSubObject(BuildMeta())
            parser.AddParsedSubObject(BuildPageTitle())
            parser.AddParsedSubObject(BuildStyleLiteral())
            Return head
        End Function

        <DebuggerNonUserCode>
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
            Return statusLabel
        End Function

        <DebuggerNonUserCode>
        Private Function BuildBackLink() As HyperLink
            Dim backLink As HyperLink
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                backLink = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HyperLink)), HyperLink)
            Else
                backLink = New HyperLink()
            End If
            lnkBack = backLink
            backLink.ApplyStyleSheetSkin(Me)
            backLink.ID = "lnkBack"
            backLink.CssClass = "button-secondary"
            CType(backLink, IParserAccessor).AddParsedSubObject(New LiteralControl("Back"))
            Return backLink
        End Function

        <DebuggerNonUserCode>
        Private Function BuildForm() As HtmlForm
            Dim pageForm As HtmlForm
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                pageForm = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HtmlForm)), HtmlForm)
            Else
                pageForm = New HtmlForm()
            End If
            form1 = pageForm
            pageForm.ID = "form1"
            Dim parser As IParserAccessor = pageForm
            parser.AddParsedSubObject(New LiteralControl(vbLf & "        <div class=""status-shell"">" & vbLf & "            <h1>WhatsApp Send</h1>" & vbLf & "            "))
            parser.AddParsedSubObject(BuildStatusLabel())
            parser.AddParsedSubObject(New LiteralControl(vbLf & "            <div class=""button-row"">" & vbLf & "                "))
            parser.AddParsedSubObject(BuildBackLink())
            parser.AddParsedSubObject(New LiteralControl(vbLf & "            </div>" & vbLf & "        </div>" & vbLf & "    "))
            Return pageForm
        End Function

        <DebuggerNonUserCode>
        Private Sub BuildControlTree(ctrl As whatsappsend_aspx)
            ctrl.Title = "WhatsApp Send"
            InitializeCulture()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbLf & "<!DOCTYPE html>" & vbLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbLf))
            parser.AddParsedSubObject(BuildHead())
            parser.AddParsedSubObject(New LiteralControl(vbLf & "<body>" & vbLf & "    "))
            parser.AddParsedSubObject(BuildForm())
            parser.AddParsedSubObject(New LiteralControl(vbLf & "</body>" & vbLf & "</html>" & vbLf))
        End Sub

        <DebuggerNonUserCode>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            AddWrappedFileDependencies(fileDependencies)
            Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 959278298
        End Function

        <DebuggerNonUserCode>
        Public Overrides Sub ProcessRequest(requestContext As HttpContext)
            MyBase.ProcessRequest(requestContext)
        End Sub
    End Class
End Namespace
