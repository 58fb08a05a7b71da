Imports System.Reflection
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP

    ''' <summary>
    ''' Page class that builds the Enterprise Information setup form in code. It inherits its
    ''' behaviour and control fields from Setup_EnterpriseInformationPage, and implementing
    ''' IRequiresSessionState makes ASP.NET load read/write session state before ProcessRequest
    ''' runs.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope>
    Public Class setup_enterpriseinformation_aspx
        Inherits Global.Setup_EnterpriseInformationPage
        Implements System.Web.SessionState.IRequiresSessionState

        ''' <summary>
        ''' Shared flag, so it is set once for the type in each application domain. The constructor
        ''' builds fileDependencies only while this is False and sets it to True once the list
        ''' exists.
        ''' </summary>
        Private Shared initialized As Boolean
        ''' <summary>
        ''' Shared wrapped dependency list built once by the first constructed instance.
        ''' FrameworkInitialize passes the same object to AddWrappedFileDependencies on every
        ''' request, so it must be assigned before any instance reaches FrameworkInitialize.
        ''' </summary>
        Private Shared fileDependencies As Object
        ''' <summary>
        ''' Resolved once when the type is first used. It is Nothing when the tracing assembly or
        ''' its SetTraceData method cannot be found, and every trace call then becomes a no-op
        ''' instead of failing.
        ''' </summary>
        Private Shared pageInspectorSetTraceDataMethod As MethodInfo = LoadPageInspectorHelper("SetTraceData")

        ''' <summary>
        ''' Runs for every request because each request gets a new page instance. The virtual path
        ''' is set per instance, while the dependency list is built only on the first construction.
        ''' </summary>
        <DebuggerNonUserCode>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/Setup/EnterpriseInformation.aspx"
            ' Only the first instance builds the list; later instances reuse the shared
            ' fileDependencies.
            If Not initialized Then
                ' VB array bounds are inclusive, so dependencies(3) holds four slots, indexes 0 to
                ' 3, which matches the four paths assigned below.
                Dim dependencies(3) As String
                dependencies(0) = "~/Setup/EnterpriseInformation.aspx"
                dependencies(1) = "~/MasterPages/Site.master"
                dependencies(2) = "~/MasterPages/Site.master.vb"
                dependencies(3) = "~/Setup/EnterpriseInformation.aspx.vb"
                ' initialized is set only after this assignment succeeds. If
                ' GetWrappedFileDependencies throws, the next instance tries again.
                fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                initialized = True
            End If
            ' ScriptTimeout is measured in seconds, so 30000000 is about 347 days (30000000 /
            ' 86400 ≈ 347.2).
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False stops ASP.NET from wiring Page_Load-style handlers by method name. Any
        ''' page event handling must therefore be attached explicitly, for example with Handles
        ''' clauses.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Looks up a public static method on the BrowserLink trace helper type. It returns Nothing
        ''' when that type is not available.
        ''' </summary>
        Private Shared Function LoadPageInspectorHelper(helperName As String) As MethodInfo
            ' Passing False for throwOnError makes GetType return Nothing instead of throwing when
            ' the assembly is not installed. The second False keeps the type name match
            ' case-sensitive.
            Dim helperType As Type = Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=17.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
            If helperType IsNot Nothing Then
                ' GetMethod can also return Nothing if the type exists but has no method with this
                ' name. The caller checks for that.
                Return helperType.GetMethod(helperName)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Invokes the helper as a static method, with a Nothing target, and only when the lookup
        ''' succeeded. Without the tracing assembly, nothing happens.
        ''' </summary>
        Private Sub SetPageInspectorTraceData(parameters As Object())
            If pageInspectorSetTraceDataMethod IsNot Nothing Then
                pageInspectorSetTraceDataMethod.Invoke(Nothing, parameters)
            End If
        End Sub

        ''' <summary>
        ''' Packs the five arguments the helper expects. The second slot is always Nothing, and
        ''' position and length pass through unchanged.
        ''' </summary>
        Private Sub SetTraceData(traced As Object, position As Integer, length As Integer, isLiteral As Boolean)
            SetPageInspectorTraceData(New Object() {traced, Nothing, position, length, isLiteral})
        End Sub

        ''' <summary>
        ''' Gets a control instance, preferring the application-wide WebObjectActivator when one is
        ''' registered, so a dependency-injection container can supply the control.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Function CreateControl(Of T As {Control, New})() As T
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                ' DirectCast throws InvalidCastException if the activator returns an object of
                ' another type.
                Return DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(T)), T)
            End If
            ' Without an activator, the control is built with its parameterless constructor, as
            ' the New constraint on T requires.
            Return New T()
        End Function

        ''' <summary>
        ''' Common setup shared by every Build* helper. It attaches the control to this page,
        ''' applies the page theme's skin, and gives the control the ID used to find it and to match
        ''' label for attributes and validator targets.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Sub InitializeControl(created As Control, controlId As String)
            created.TemplateControl = Me
            ' The theme skin is applied before the Build* helpers set CssClass and similar
            ' properties, so those later assignments replace any skin values for the same
            ' properties.
            created.ApplyStyleSheetSkin(Me)
            created.ID = controlId
        End Sub

        ''' <summary>
        ''' Wraps static markup text in a LiteralControl owned by this page. It is traced with
        ''' isLiteral True so the trace helper can tell it apart from server controls.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Function BuildLiteral(text As String, position As Integer, length As Integer) As LiteralControl
            Dim literal As New LiteralControl(text)
            literal.TemplateControl = Me
            SetTraceData(literal, position, length, True)
            Return literal
        End Function

        ''' <summary>
        ''' Creates the status label. Its reference goes into lblMessage before initialization, so
        ''' code running after the tree is built can set messages through that member.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Function BuildMessageLabel() As Label
            Dim created As Label = CreateControl(Of Label)()
            lblMessage = created
            InitializeControl(created, "lblMessage")
            created.CssClass = "status-message"
            ' The numbers are only forwarded to the trace helper, as with every SetTraceData call
            ' here.
            SetTraceData(created, 746, 70, False)
            Return created
        End Function

        ''' <summary>
        ''' Shared builder for every text field on the form. Single-line mode and zero rows are the
        ''' defaults, and either is applied only when the caller asks for something else, so the
        ''' TextBox keeps its own defaults in the common case.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Function BuildTextBox(controlId As String, maxLength As Integer, position As Integer, length As Integer, Optional mode As TextBoxMode = TextBoxMode.SingleLine, Optional rows As Integer = 0) As TextBox
            Dim created As TextBox = CreateControl(Of TextBox)()
            InitializeControl(created, controlId)
            created.CssClass = "text-input"
            ' Example: txtAddress passes MultiLine and 3, so it renders as a three-row textarea.
            ' txtName passes neither and stays a single-line input.
            If mode <> TextBoxMode.SingleLine Then
                created.TextMode = mode
            End If
            If rows > 0 Then
                created.Rows = rows
            End If
            ' MaxLength is always set. The values used below range from 10 (ports and country
            ' codes) to 2000 (assistant instructions).
            created.MaxLength = maxLength
            SetTraceData(created, position, length, False)
            Return created
        End Function

        ''' <summary>
        ''' Builds one of the enable/disable toggles. Every checkbox on the form shares the
        ''' checkbox-input class.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Function BuildCheckBox(controlId As String, position As Integer, length As Integer) As CheckBox
            Dim created As CheckBox = CreateControl(Of CheckBox)()
            InitializeControl(created, controlId)
            created.CssClass = "checkbox-input"
            SetTraceData(created, position, length, False)
            Return created
        End Function

        ''' <summary>
        ''' Builds an email-format validator bound by ID string to a text box. controlToValidate
        ''' must equal the ID given to that TextBox, so renaming the field means changing both
        ''' calls.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Function BuildEmailValidator(controlId As String, controlToValidate As String, errorText As String, position As Integer, length As Integer) As RegularExpressionValidator
            Dim created As RegularExpressionValidator = CreateControl(Of RegularExpressionValidator)()
            InitializeControl(created, controlId)
            created.ControlToValidate = controlToValidate
            created.ValidationExpression = "^$|^[^@\s]+@[^@\s]+\.[^@\s]+$"
            created.ErrorMessage = errorText
            ' Dynamic display reserves no space for the message until validation fails.
            created.Display = ValidatorDisplay.Dynamic
            created.CssClass = "field-validation-error"
            SetTraceData(created, position, length, False)
            Return created
        End Function

        ''' <summary>
        ''' Creates the form's only button and stores it in btnSave. Because SupportAutoEvents is
        ''' False, any click handler must be attached explicitly rather than by method name.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Function BuildSaveButton() As Button
            Dim created As Button = CreateControl(Of Button)()
            btnSave = created
            InitializeControl(created, "btnSave")
            created.Text = "Save enterprise information"
            created.CssClass = "button button-primary"
            SetTraceData(created, 9893, 110, False)
            Return created
        End Function

        ''' <summary>
        ''' Template method for the TitleContent placeholder. ASP.NET calls it with the Content
        ''' container and adds the heading text as that container's only child.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Sub BuildTitleContent(container As Control)
            Dim accessor As IParserAccessor = container
            accessor.AddParsedSubObject(BuildLiteral("Enterprise Information", 304, 22))
        End Sub

        ''' <summary>
        ''' Template method for the MainContent placeholder. Children are appended strictly in
        ''' order, so static markup and server controls interleave exactly as they render. Each
        ''' literal's opening and closing div tags pair up across neighbouring literals, so moving
        ''' or removing a control means adjusting the literals on both sides of it.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Sub BuildMainContent(container As Control)
            Dim accessor As IParserAccessor = container

            ' Opens the section, article and header wrappers. They are closed only by the final
            ' literal, after the save button.
            accessor.AddParsedSubObject(BuildLiteral(vbLf &
                "    <section class=""security-page"">" & vbLf &
                "        <article class=""panel-card security-card"">" & vbLf &
                "            <div class=""module-header"">" & vbLf &
                "                <div>" & vbLf &
                "                    <span class=""eyebrow"">Setup</span>" & vbLf &
                "                    <h2>Enterprise information</h2>" & vbLf &
                "                </div>" & vbLf &
                "            </div>" & vbLf &
                "            ", 435, 311))
            ' The status label sits above every field grid, so messages show at the top of the
            ' form.
            accessor.AddParsedSubObject(BuildMessageLabel())

            accessor.AddParsedSubObject(BuildLiteral(vbLf &
                "            <div class=""security-form-grid security-form-grid-three"">" & vbLf &
                "                <div>" & vbLf &
                "                    <label for=""txtName"">Enterprise name</label>" & vbLf &
                "                    ", 816, 178))
            ' Each field follows the same pattern: build it, store it in its same-named member so
            ' the page can read its value after postback, then add it. The label markup just
            ' before it uses the same ID in its for attribute.
            txtName = BuildTextBox("txtName", 200, 994, 81)
            accessor.AddParsedSubObject(txtName)

            accessor.AddParsedSubObject(BuildLiteral(vbLf &
                "                </div>" & vbLf &
                "                <div>" & vbLf &
                "                    <label for=""txtCity"">City</label>" & vbLf &
                "                    ", 1075, 120))
            txtCity = BuildTextBox("txtCity", 200, 1195, 81)
            accessor.AddParsedSubObject(txtCity)

            accessor.AddParsedSubObject(BuildLiteral(vbLf &
                "                </div>" & vbLf &
                "                <div>" & vbLf &
                "                    <label for=""txtPhoneNo"">Phone number</label>" & vbLf &
                "                    ", 1276, 131))
            txtPhoneNo = BuildTextBox("txtPhoneNo", 100, 1407, 84)
            accessor.AddParsedSubObject(txtPhoneNo)

            accessor.AddParsedSubObject(BuildLiteral(vbLf &
                "                </div>" & vbLf &
                "                <div>" & vbLf &
                "                    <label for=""txtEmailAddress"">Email address</label>" & vbLf &
                "                    ", 1491, 137))
            txtEmailAddress = BuildTextBox("txtEmailAddress", 200, 1628, 89)
            accessor.AddParsedSubObject(txtEmailAddress)

            ' Whitespace literal that places the validator inside the same div as the email box it
            ' checks.
            accessor.AddParsedSubObject(BuildLiteral(vbLf & "                    ", 1717, 21))
            ' Bound to txtEmailAddress by ID. An empty address passes, and a non-empty one must
            ' contain an @ and a dot.
            revEmailAddress = BuildEmailValidator("revEmailAddress", "txtEmailAddress", "Enter a valid email address.", 1738, 255)
            accessor.AddParsedSubObject(revEmailAddress)

            accessor.AddParsedSubObject(BuildLiteral(vbLf &
                "                </div>" & vbLf &
                "                <div>" & vbLf &
                "                    <label for=""txtOwnerName"">Owner name</label>" & vbLf &
                "                    ", 1993, 131))
            txtOwnerName = BuildTextBox("txtOwnerName", 200, 2124, 86)
            accessor.AddParsedSubObject(txtOwnerName)

            accessor.AddParsedSubObject(BuildLiteral(vbLf &
                "                </div>" & vbLf &
                "                <div>" & vbLf &
                "                    <label for=""txtOwnerContactNo"">Owner contact no</label>" & vbLf &
                "                    ", 2210, 142))
            txtOwnerContactNo = BuildTextBox("txtOwnerContactNo", 100, 2352, 91)
            accessor.AddParsedSubObject(txtOwnerContactNo)

            accessor.AddParsedSubObject(BuildLiteral(vbLf &
                "                </div>" & vbLf &
                "            </div>" & vbLf &
                "            <div class=""security-form-grid"">" & vbLf &
                "                <div>" & vbLf &
                "                    <label for=""txtAddress"">Address</label>" & vbLf &
                "                    ", 2443, 190))
            ' The only multi-line field in the general section: a three-row textarea capped at 500
            ' characters.
            txtAddress = BuildTextBox("txtAddress", 500, 2633, 114, TextBoxMode.MultiLine, 3)
            accessor.AddParsedSubObject(txtAddress)

            accessor.AddParsedSubObject(BuildLiteral(vbLf &
                "                </div>" & vbLf &
                "            </div>" & vbLf &
                "            <div class=""module-header"">" & vbLf &
                "                <div>" & vbLf &
                "                    <span class=""eyebrow"">WhatsApp</span>" & vbLf &
                "                    <h3>Enterprise WhatsApp API</h3>" & vbLf &
                "                </div>" & vbLf &
                "            </div>" & vbLf &
                "            <div class=""security-form-grid security-form-grid-three"">" & vbLf &
                "                <div>" & vbLf &
                "                    <label for=""chkWhatsAppApiEnabled"">Enable WhatsApp sending</label>" & vbLf &
                "                    ", 2747, 457))
            ' First toggle of the WhatsApp block. The fields that follow hold its version, country
            ' code, phone number ID and token.
            chkWhatsAppApiEnabled = BuildCheckBox("chkWhatsAppApiEnabled", 3204, 84)
            accessor.AddParsedSubObject(chkWhatsAppApiEnabled)

            accessor.AddParsedSubObject(BuildLiteral(vbLf &
                "                </div>" & vbLf &
                "                <div>" & vbLf &
                "                    <label for=""txtWhatsAppApiVersion"">API version</label>" & vbLf &
                "                    ", 3288, 141))
            txtWhatsAppApiVersion = BuildTextBox("txtWhatsAppApiVersion", 50, 3429, 94)
            accessor.AddParsedSubObject(txtWhatsAppApiVersion)

            accessor.AddParsedSubObject(BuildLiteral(vbLf &
                "                </div>" & vbLf &
                "                <div>" & vbLf &
                "                    <label for=""txtWhatsAppDefaultCountryCode"">Default country code</label>" & vbLf &
                "                    ", 3523, 158))
            txtWhatsAppDefaultCountryCode = BuildTextBox("txtWhatsAppDefaultCountryCode", 10, 3681, 102)
            accessor.AddParsedSubObject(txtWhatsAppDefaultCountryCode)

            accessor.AddParsedSubObject(BuildLiteral(vbLf &
                "                </div>" & vbLf &
                "                <div>" & vbLf &
                "                    <label for=""txtWhatsAppPhoneNumberId"">Phone number ID</label>" & vbLf &
                "                    ", 3783, 148))
            txtWhatsAppPhoneNumberId = BuildTextBox("txtWhatsAppPhoneNumberId", 100, 3931, 98)
            accessor.AddParsedSubObject(txtWhatsAppPhoneNumberId)

            accessor.AddParsedSubObject(BuildLiteral(vbLf &
                "                </div>" & vbLf &
                "                <div class=""span-2"">" & vbLf &
                "                    <label for=""txtWhatsAppAccessToken"">Access token</label>" & vbLf &
                "                    ", 4029, 158))
            ' The access token gets the widest field, a three-row textarea allowing up to 1000
            ' characters. The span-2 wrapper before it spans two grid columns.
            txtWhatsAppAccessToken = BuildTextBox("txtWhatsAppAccessToken", 1000, 4187, 127, TextBoxMode.MultiLine, 3)
            accessor.AddParsedSubObject(txtWhatsAppAccessToken)

            accessor.AddParsedSubObject(BuildLiteral(vbLf &
                "                </div>" & vbLf &
                "            </div>" & vbLf &
                "            <div class=""module-header"">" & vbLf &
                "                <div>" & vbLf &
                "                    <span class=""eyebrow"">Email</span>" & vbLf &
                "                    <h3>Enterprise Email Settings</h3>" & vbLf &
                "                </div>" & vbLf &
                "            </div>" & vbLf &
                "            <div class=""security-form-grid security-form-grid-three"">" & vbLf &
                "                <div>" & vbLf &
                "                    <label for=""chkEmailApiEnabled"">Enable email notifications</label>" & vbLf &
                "                    ", 4314, 456))
            chkEmailApiEnabled = BuildCheckBox("chkEmailApiEnabled", 4770, 81)
            accessor.AddParsedSubObject(chkEmailApiEnabled)

            accessor.AddParsedSubObject(BuildLiteral(vbLf &
                "                </div>" & vbLf &
                "                <div>" & vbLf &
                "                    <label for=""txtEmailSmtpHost"">SMTP host</label>" & vbLf &
                "                    ", 4851, 134))
            txtEmailSmtpHost = BuildTextBox("txtEmailSmtpHost", 200, 4985, 90)
            accessor.AddParsedSubObject(txtEmailSmtpHost)

            accessor.AddParsedSubObject(BuildLiteral(vbLf &
                "                </div>" & vbLf &
                "                <div>" & vbLf &
                "                    <label for=""txtEmailSmtpPort"">SMTP port</label>" & vbLf &
                "                    ", 5075, 134))
            ' Number mode renders an HTML number input, so browsers offer numeric entry. The value
            ' still arrives as the TextBox's Text string.
            txtEmailSmtpPort = BuildTextBox("txtEmailSmtpPort", 10, 5209, 107, TextBoxMode.Number)
            accessor.AddParsedSubObject(txtEmailSmtpPort)

            accessor.AddParsedSubObject(BuildLiteral(vbLf &
                "                </div>" & vbLf &
                "                <div>" & vbLf &
                "                    <label for=""chkEmailUseSsl"">Use SSL</label>" & vbLf &
                "                    ", 5316, 130))
            chkEmailUseSsl = BuildCheckBox("chkEmailUseSsl", 5446, 77)
            accessor.AddParsedSubObject(chkEmailUseSsl)

            accessor.AddParsedSubObject(BuildLiteral(vbLf &
                "                </div>" & vbLf &
                "                <div>" & vbLf &
                "                    <label for=""txtEmailSenderName"">Sender name</label>" & vbLf &
                "                    ", 5523, 138))
            txtEmailSenderName = BuildTextBox("txtEmailSenderName", 200, 5661, 92)
            accessor.AddParsedSubObject(txtEmailSenderName)

            accessor.AddParsedSubObject(BuildLiteral(vbLf &
                "                </div>" & vbLf &
                "                <div>" & vbLf &
                "                    <label for=""txtEmailSenderAddress"">Sender email</label>" & vbLf &
                "                    ", 5753, 142))
            txtEmailSenderAddress = BuildTextBox("txtEmailSenderAddress", 200, 5895, 95)
            accessor.AddParsedSubObject(txtEmailSenderAddress)

            accessor.AddParsedSubObject(BuildLiteral(vbLf & "                    ", 5990, 21))
            ' Same pattern as the enterprise email check, applied to the sender address with its
            ' own message.
            revEmailSenderAddress = BuildEmailValidator("revEmailSenderAddress", "txtEmailSenderAddress", "Enter a valid sender email address.", 6011, 274)
            accessor.AddParsedSubObject(revEmailSenderAddress)

            accessor.AddParsedSubObject(BuildLiteral(vbLf &
                "                </div>" & vbLf &
                "                <div>" & vbLf &
                "                    <label for=""txtEmailUserName"">SMTP username</label>" & vbLf &
                "                    ", 6285, 138))
            txtEmailUserName = BuildTextBox("txtEmailUserName", 200, 6423, 90)
            accessor.AddParsedSubObject(txtEmailUserName)

            accessor.AddParsedSubObject(BuildLiteral(vbLf &
                "                </div>" & vbLf &
                "                <div class=""span-2"">" & vbLf &
                "                    <label for=""txtEmailPassword"">SMTP password</label>" & vbLf &
                "                    ", 6513, 153))
            ' In Password mode the TextBox never writes its Text back into the rendered page. The
            ' field shows empty after every postback or load, even when a value is stored.
            txtEmailPassword = BuildTextBox("txtEmailPassword", 500, 6666, 110, TextBoxMode.Password)
            accessor.AddParsedSubObject(txtEmailPassword)

            accessor.AddParsedSubObject(BuildLiteral(vbLf &
                "                </div>" & vbLf &
                "            </div>" & vbLf &
                "            <div class=""module-header"">" & vbLf &
                "                <div>" & vbLf &
                "                    <span class=""eyebrow"">SMS</span>" & vbLf &
                "                    <h3>Enterprise SMS API</h3>" & vbLf &
                "                </div>" & vbLf &
                "            </div>" & vbLf &
                "            <div class=""security-form-grid security-form-grid-three"">" & vbLf &
                "                <div>" & vbLf &
                "                    <label for=""chkSmsApiEnabled"">Enable SMS sending</label>" & vbLf &
                "                    ", 6776, 437))
            chkSmsApiEnabled = BuildCheckBox("chkSmsApiEnabled", 7213, 79)
            accessor.AddParsedSubObject(chkSmsApiEnabled)

            accessor.AddParsedSubObject(BuildLiteral(vbLf &
                "                </div>" & vbLf &
                "                <div>" & vbLf &
                "                    <label for=""txtSmsApiUrl"">SMS API URL</label>" & vbLf &
                "                    ", 7292, 132))
            txtSmsApiUrl = BuildTextBox("txtSmsApiUrl", 500, 7424, 86)
            accessor.AddParsedSubObject(txtSmsApiUrl)

            accessor.AddParsedSubObject(BuildLiteral(vbLf &
                "                </div>" & vbLf &
                "                <div>" & vbLf &
                "                    <label for=""txtSmsDefaultCountryCode"">Default country code</label>" & vbLf &
                "                    ", 7510, 153))
            txtSmsDefaultCountryCode = BuildTextBox("txtSmsDefaultCountryCode", 10, 7663, 97)
            accessor.AddParsedSubObject(txtSmsDefaultCountryCode)

            accessor.AddParsedSubObject(BuildLiteral(vbLf &
                "                </div>" & vbLf &
                "                <div>" & vbLf &
                "                    <label for=""txtSmsSenderId"">Sender ID</label>" & vbLf &
                "                    ", 7760, 132))
            txtSmsSenderId = BuildTextBox("txtSmsSenderId", 100, 7892, 88)
            accessor.AddParsedSubObject(txtSmsSenderId)

            accessor.AddParsedSubObject(BuildLiteral(vbLf &
                "                </div>" & vbLf &
                "                <div class=""span-2"">" & vbLf &
                "                    <label for=""txtSmsApiToken"">SMS API token</label>" & vbLf &
                "                    ", 7980, 151))
            txtSmsApiToken = BuildTextBox("txtSmsApiToken", 500, 8131, 118, TextBoxMode.MultiLine, 3)
            accessor.AddParsedSubObject(txtSmsApiToken)

            accessor.AddParsedSubObject(BuildLiteral(vbLf &
                "                </div>" & vbLf &
                "            </div>" & vbLf &
                "            <div class=""module-header"">" & vbLf &
                "                <div>" & vbLf &
                "                    <span class=""eyebrow"">AI Help</span>" & vbLf &
                "                    <h3>In-app AI assistance</h3>" & vbLf &
                "                </div>" & vbLf &
                "            </div>" & vbLf &
                "            <div class=""security-form-grid security-form-grid-three"">" & vbLf &
                "                <div>" & vbLf &
                "                    <label for=""chkAiHelpVisible"">Show AI Help icon in application</label>" & vbLf &
                "                    ", 8249, 457))
            chkAiHelpVisible = BuildCheckBox("chkAiHelpVisible", 8706, 79)
            accessor.AddParsedSubObject(chkAiHelpVisible)

            accessor.AddParsedSubObject(BuildLiteral(vbLf &
                "                </div>" & vbLf &
                "                <div>" & vbLf &
                "                    <label for=""chkAiHelpEnabled"">Enable AI answers</label>" & vbLf &
                "                    ", 8785, 142))
            chkAiHelpEnabled = BuildCheckBox("chkAiHelpEnabled", 8927, 79)
            accessor.AddParsedSubObject(chkAiHelpEnabled)

            accessor.AddParsedSubObject(BuildLiteral(vbLf &
                "                </div>" & vbLf &
                "                <div>" & vbLf &
                "                    <label for=""txtAiHelpModel"">AI model</label>" & vbLf &
                "                    ", 9006, 131))
            txtAiHelpModel = BuildTextBox("txtAiHelpModel", 100, 9137, 88)
            accessor.AddParsedSubObject(txtAiHelpModel)

            accessor.AddParsedSubObject(BuildLiteral(vbLf &
                "                </div>" & vbLf &
                "                <div class=""span-2"">" & vbLf &
                "                    <label for=""txtAiHelpApiKey"">OpenAI API key</label>" & vbLf &
                "                    ", 9225, 153))
            ' Password mode again, so a saved API key is not echoed back to the browser. Like the
            ' SMTP password, it comes back empty on every response.
            txtAiHelpApiKey = BuildTextBox("txtAiHelpApiKey", 500, 9378, 109, TextBoxMode.Password)
            accessor.AddParsedSubObject(txtAiHelpApiKey)

            accessor.AddParsedSubObject(BuildLiteral(vbLf &
                "                </div>" & vbLf &
                "                <div class=""span-2"">" & vbLf &
                "                    <label for=""txtAiHelpInstructions"">Additional assistant instructions</label>" & vbLf &
                "                    ", 9487, 178))
            ' Largest limit on the form: a three-row textarea allowing up to 2000 characters.
            txtAiHelpInstructions = BuildTextBox("txtAiHelpInstructions", 2000, 9665, 126, TextBoxMode.MultiLine, 3)
            accessor.AddParsedSubObject(txtAiHelpInstructions)

            accessor.AddParsedSubObject(BuildLiteral(vbLf &
                "                </div>" & vbLf &
                "            </div>" & vbLf &
                "            <div class=""security-actions"">" & vbLf &
                "                ", 9791, 102))
            ' The save button is the last control, inside the security-actions wrapper.
            accessor.AddParsedSubObject(BuildSaveButton())

            ' Closes the wrappers opened by the first literal of this method.
            accessor.AddParsedSubObject(BuildLiteral(vbLf &
                "            </div>" & vbLf &
                "        </article>" & vbLf &
                "    </section>" & vbLf, 10003, 54))
        End Sub

        ''' <summary>
        ''' Configures the page and registers the two content templates. ASP.NET invokes
        ''' BuildTitleContent and BuildMainContent later, when the master page instantiates its
        ''' content placeholders.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Sub BuildControlTree(target As setup_enterpriseinformation_aspx)
            target.Title = "Enterprise Information"
            ' Assigned during FrameworkInitialize, well before PreInit completes, which is the
            ' latest point ASP.NET allows a MasterPageFile change.
            target.MasterPageFile = "~/MasterPages/Site.master"
            Me.InitializeCulture()
            ' The names passed here must match ContentPlaceHolder IDs in Site.master. A mismatch
            ' leaves that content unused or raises an error when the master page is applied.
            Me.AddContentTemplate("TitleContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildTitleContent)))
            Me.AddContentTemplate("MainContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildMainContent)))
            Dim accessor As IParserAccessor = target
            ' Plain newline literals added directly to the page. With a master page applied, the
            ' rendered body comes from the master and its content templates.
            accessor.AddParsedSubObject(New LiteralControl(vbLf))
            accessor.AddParsedSubObject(New LiteralControl(vbLf))
        End Sub

        ''' <summary>
        ''' Called by ASP.NET once per page instance before the lifecycle events run. The base setup
        ''' comes first, then the control tree, then dependency registration and request validation.
        ''' </summary>
        <DebuggerNonUserCode>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            ' Adds the shared list built in the constructor to this request.
            Me.AddWrappedFileDependencies(fileDependencies)
            ' Switches on request validation for this request. Form, query string and cookie
            ' values are checked when they are read, and potentially dangerous markup raises
            ' HttpRequestValidationException.
            Me.Request.ValidateInput()
        End Sub

        ''' <summary>
        ''' Returns a fixed value, so every instance of this page type reports the same hash.
        ''' </summary>
        <DebuggerNonUserCode>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -1345346580
        End Function

        ''' <summary>
        ''' Runs the standard page lifecycle unchanged. Session state is available because the class
        ''' implements IRequiresSessionState.
        ''' </summary>
        <DebuggerNonUserCode>
        Public Overrides Sub ProcessRequest(context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub

    End Class

End Namespace
