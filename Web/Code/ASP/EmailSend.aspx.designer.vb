Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class emailsend_aspx
        Inherits Global.EmailSendPage
        Implements System.Web.SessionState.IRequiresSessionState

        Private Shared initialized As Boolean
        Private Shared fileDependencies As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/EmailSend.aspx"
            If Not initialized Then
                Dim dependencies(1) As String
                dependencies(0) = "~/EmailSend.aspx"
                dependencies(1) = "~/EmailSend.aspx.vb"
                fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                initialized = True
            End If
            Me.Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        Private Shared Function CreateControl(Of T As {Control, New})() As T
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                Return CType(HttpRuntime.WebObjectActivator.GetService(GetType(T)), T)
            End If
            Return New T()
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildHead() As HtmlHead
            Dim head As New HtmlHead("head")
            Dim parser As IParserAccessor = head
            parser.AddParsedSubObject(BuildMeta())
            parser.AddParsedSubObject(BuildTitle())
            parser.AddParsedSubObject(New LiteralControl(vbLf &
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
                "    </style>" & vbLf))
            Return head
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildMeta() As HtmlMeta
            Dim meta As HtmlMeta = CreateControl(Of HtmlMeta)()
            CType(meta, IAttributeAccessor).SetAttribute("charset", "utf-8")
            Return meta
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTitle() As HtmlTitle
            Dim title As HtmlTitle = CreateControl(Of HtmlTitle)()
            Dim parser As IParserAccessor = title
            parser.AddParsedSubObject(New LiteralControl("Email Send"))
            Return title
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTxtToEmail() As TextBox
            Dim control As TextBox = CreateControl(Of TextBox)()
            txtToEmail = control
            control.ApplyStyleSheetSkin(Me)
            control.ID = "txtToEmail"
            control.CssClass = "text-input"
            control.MaxLength = 200
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTxtSubject() As TextBox
            Dim control As TextBox = CreateControl(Of TextBox)()
            txtSubject = control
            control.ApplyStyleSheetSkin(Me)
            control.ID = "txtSubject"
            control.CssClass = "text-input"
            control.MaxLength = 200
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTxtBody() As TextBox
            Dim control As TextBox = CreateControl(Of TextBox)()
            txtBody = control
            control.ApplyStyleSheetSkin(Me)
            control.ID = "txtBody"
            control.CssClass = "text-input"
            control.TextMode = TextBoxMode.MultiLine
            control.Rows = 8
            control.MaxLength = 4000
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLblStatus() As Label
            Dim control As Label = CreateControl(Of Label)()
            lblStatus = control
            control.ApplyStyleSheetSkin(Me)
            control.ID = "lblStatus"
            control.CssClass = "status-message"
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLnkBack() As HyperLink
            Dim control As HyperLink = CreateControl(Of HyperLink)()
            lnkBack = control
            control.ApplyStyleSheetSkin(Me)
            control.ID = "lnkBack"
            control.CssClass = "button-secondary"
            Dim parser As IParserAccessor = control
            parser.AddParsedSubObject(New LiteralControl("Back"))
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildBtnSend() As Button
            Dim control As Button = CreateControl(Of Button)()
            btnSend = control
            control.ApplyStyleSheetSkin(Me)
            control.ID = "btnSend"
            control.Text = "Send Email"
            control.CssClass = "button-primary"
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildForm1() As HtmlForm
            Dim control As HtmlForm = CreateControl(Of HtmlForm)()
            form1 = control
            control.ID = "form1"
            Dim parser As IParserAccessor = control
            parser.AddParsedSubObject(New LiteralControl(vbLf &
                "        <div class=""status-shell"">" & vbLf &
                "            <h1>Email Send</h1>" & vbLf &
                "            <div class=""form-grid"">" & vbLf &
                "                <div>" & vbLf &
                "                    <label for=""txtToEmail"">Recipient email</label>" & vbLf &
                "                    "))
            parser.AddParsedSubObject(BuildTxtToEmail())
            parser.AddParsedSubObject(New LiteralControl(vbLf &
                "                </div>" & vbLf &
                "                <div>" & vbLf &
                "                    <label for=""txtSubject"">Subject</label>" & vbLf &
                "                    "))
            parser.AddParsedSubObject(BuildTxtSubject())
            parser.AddParsedSubObject(New LiteralControl(vbLf &
                "                </div>" & vbLf &
                "                <div>" & vbLf &
                "                    <label for=""txtBody"">Message</label>" & vbLf &
                "                    "))
            parser.AddParsedSubObject(BuildTxtBody())
            parser.AddParsedSubObject(New LiteralControl(vbLf &
                "                </div>" & vbLf &
                "            </div>" & vbLf &
                "            "))
            parser.AddParsedSubObject(BuildLblStatus())
            parser.AddParsedSubObject(New LiteralControl(vbLf &
                "            <div class=""button-row"">" & vbLf &
                "                "))
            parser.AddParsedSubObject(BuildLnkBack())
            parser.AddParsedSubObject(New LiteralControl(vbLf & "                "))
            parser.AddParsedSubObject(BuildBtnSend())
            parser.AddParsedSubObject(New LiteralControl(vbLf &
                "            </div>" & vbLf &
                "        </div>" & vbLf &
                "    "))
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildControlTree(ctrl As emailsend_aspx)
            ctrl.Title = "Email Send"
            Me.InitializeCulture()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbLf &
                "<!DOCTYPE html>" & vbLf &
                "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbLf))
            parser.AddParsedSubObject(BuildHead())
            parser.AddParsedSubObject(New LiteralControl(vbLf & "<body>" & vbLf & "    "))
            parser.AddParsedSubObject(BuildForm1())
            parser.AddParsedSubObject(New LiteralControl(vbLf & "</body>" & vbLf & "</html>" & vbLf))
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            Me.AddWrappedFileDependencies(fileDependencies)
            Me.Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -1940370158
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
