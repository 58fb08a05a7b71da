' Builds the Customer Follow Up Setup page in code on top of Site.master: a title literal for the
' TitleContent region and, for MainContent, static HTML literals interleaved with a message label,
' an auto-days text box and a save button. FrameworkInitialize drives everything. BuildControlTree
' sets the title and master page and registers the two content templates, then the dependency list
' made once in the constructor is attached and request validation is switched on. Each builder
' that creates a server control also stores it in the matching inherited field (lblMessage,
' txtAutoDays, btnSave), so the code-behind's handlers work on the same instances that are
' rendered.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP
    Public Class setup_customerfollowuppolicy_aspx
        Inherits Global.Setup_CustomerFollowUpPolicy
        Implements System.Web.SessionState.IRequiresSessionState

        ''' <summary>
        ''' Shared by every instance of the page, so the dependency list is wrapped only on the
        ''' first construction and reused afterwards.
        ''' </summary>
        Private Shared _initialized As Boolean
        ''' <summary>
        ''' Holds the wrapped list of the page, master page and code files; FrameworkInitialize
        ''' attaches it to every request.
        ''' </summary>
        Private Shared _fileDependencies As Object

        Public Sub New()
            Me.AppRelativeVirtualPath = "~/Setup/CustomerFollowUpPolicy.aspx"
            If Not _initialized Then
                Dim dependencies As String() = New String() {
                    "~/Setup/CustomerFollowUpPolicy.aspx",
                    "~/MasterPages/Site.master",
                    "~/MasterPages/Site.master.vb",
                    "~/Setup/CustomerFollowUpPolicy.aspx.vb"}
                _fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                _initialized = True
            End If
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' False turns off name-based event wiring, so handlers run only through the Handles
        ''' clauses in the code-behind, and Page_Load cannot be hooked a second time by name.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        Private Function BuildTitleLiteral() As LiteralControl
            Dim literal As New LiteralControl("Customer Follow Up Setup")
            literal.TemplateControl = Me
            Return literal
        End Function

        Private Sub BuildTitleContent(container As Control)
            Dim literal As LiteralControl = BuildTitleLiteral()
            ' The container is the placeholder that the CompiledTemplateBuilder passes in when the
            ' TitleContent template is instantiated.
            Dim parser As IParserAccessor = DirectCast(container, IParserAccessor)
            parser.AddParsedSubObject(literal)
        End Sub

        Private Function BuildHeaderLiteral() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                "    <section class=""security-page"">" & vbLf &
                "        <article class=""panel-card security-card security-form-card"">" & vbLf &
                "            <div class=""section-heading"">" & vbLf &
                "                <div>" & vbLf &
                "                    <h2>Customer Follow Up Setup</h2>" & vbLf &
                "                    <p>Define the default number of days after a sale invoice when the next customer follow up should be due.</p>" & vbLf &
                "                </div>" & vbLf &
                "            </div>" & vbLf &
                "            ")
            literal.TemplateControl = Me
            Return literal
        End Function

        Private Function BuildMessageLabel() As Label
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim label As Label
            ' When an object activator is registered, the label comes from it so it can be
            ' supplied or decorated there; otherwise a plain Label is created. The text box and
            ' button builders follow the same pattern.
            If activator IsNot Nothing Then
                label = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                label = New Label()
            End If
            ' The field is assigned before any property is set, so the code-behind's lblMessage
            ' always points at the rendered label.
            lblMessage = label
            label.TemplateControl = Me
            ' The theme skin is applied before CssClass is set, so the explicit class below
            ' replaces any skin value instead of being overwritten by it.
            label.ApplyStyleSheetSkin(Me)
            label.ID = "lblMessage"
            label.CssClass = "status-message"
            Return label
        End Function

        Private Function BuildFormStartLiteral() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                "            <div class=""security-form-grid security-form-grid-three"">" & vbLf &
                "                <div>" & vbLf &
                "                    <label for=""txtAutoDays"">Auto follow up period in days</label>" & vbLf &
                "                    ")
            literal.TemplateControl = Me
            Return literal
        End Function

        ''' <summary>
        ''' The text box keeps the ID txtAutoDays so the label's for attribute in the preceding
        ''' literal matches its rendered id.
        ''' </summary>
        Private Function BuildAutoDaysTextBox() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim textBox As TextBox
            If activator IsNot Nothing Then
                textBox = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                textBox = New TextBox()
            End If
            txtAutoDays = textBox
            textBox.TemplateControl = Me
            textBox.ApplyStyleSheetSkin(Me)
            textBox.ID = "txtAutoDays"
            textBox.CssClass = "text-input"
            Return textBox
        End Function

        Private Function BuildActionsStartLiteral() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                "                </div>" & vbLf &
                "            </div>" & vbLf &
                "            <div class=""security-actions"">" & vbLf &
                "                ")
            literal.TemplateControl = Me
            Return literal
        End Function

        Private Function BuildSaveButton() As Button
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim button As Button
            If activator IsNot Nothing Then
                button = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                button = New Button()
            End If
            btnSave = button
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me)
            button.ID = "btnSave"
            button.Text = "Save setup"
            button.CssClass = "button button-primary"
            Return button
        End Function

        Private Function BuildFooterLiteral() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                "            </div>" & vbLf &
                "        </article>" & vbLf &
                "    </section>" & vbLf)
            literal.TemplateControl = Me
            Return literal
        End Function

        ''' <summary>
        ''' The order of AddParsedSubObject calls is the render order, and the literals open and
        ''' close HTML tags across the controls. For example, formStart opens the grid div and an
        ''' inner div, and actionsStart closes both, so moving a control would break the nesting.
        ''' </summary>
        Private Sub BuildMainContent(container As Control)
            Dim header As LiteralControl = BuildHeaderLiteral()
            Dim messageLabel As Label
            Dim formStart As LiteralControl
            Dim autoDaysTextBox As TextBox
            Dim actionsStart As LiteralControl
            Dim saveButton As Button
            Dim footer As LiteralControl
            Dim parser As IParserAccessor = DirectCast(container, IParserAccessor)
            parser.AddParsedSubObject(header)
            messageLabel = BuildMessageLabel()
            parser.AddParsedSubObject(messageLabel)
            formStart = BuildFormStartLiteral()
            parser.AddParsedSubObject(formStart)
            autoDaysTextBox = BuildAutoDaysTextBox()
            parser.AddParsedSubObject(autoDaysTextBox)
            actionsStart = BuildActionsStartLiteral()
            parser.AddParsedSubObject(actionsStart)
            saveButton = BuildSaveButton()
            parser.AddParsedSubObject(saveButton)
            footer = BuildFooterLiteral()
            parser.AddParsedSubObject(footer)
        End Sub

        ''' <summary>
        ''' Title and MasterPageFile are set here because the master page is applied early in the
        ''' page life cycle, and the content template names must match the placeholders in
        ''' Site.master.
        ''' </summary>
        Private Sub BuildControlTree(ctrl As setup_customerfollowuppolicy_aspx)
            ctrl.Title = "Customer Follow Up Setup"
            ctrl.MasterPageFile = "~/MasterPages/Site.master"
            Me.InitializeCulture()
            Me.AddContentTemplate("TitleContent", New CompiledTemplateBuilder(AddressOf BuildTitleContent))
            Me.AddContentTemplate("MainContent", New CompiledTemplateBuilder(AddressOf BuildMainContent))
            Dim parser As IParserAccessor = DirectCast(ctrl, IParserAccessor)
            ' Only whitespace is added directly to the page; all visible content is delivered
            ' through the two content templates.
            parser.AddParsedSubObject(New LiteralControl(vbLf))
            parser.AddParsedSubObject(New LiteralControl(vbLf))
        End Sub

        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            ' Attaches the shared dependency list built in the constructor, so a change to any
            ' listed file invalidates this page.
            Me.AddWrappedFileDependencies(_fileDependencies)
            ' Turns on request validation, so reading form values such as txtAutoDays.Text later
            ' rejects input that looks like markup.
            Me.Request.ValidateInput()
        End Sub

        Public Overrides Function GetTypeHashCode() As Integer
            Return -74188771
        End Function

        Public Overrides Sub ProcessRequest(context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
