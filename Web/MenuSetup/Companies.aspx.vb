' Serves the Companies screen as a page inside Site.master that hosts one MasterDataEditor user
' control with the definition key "Companies". The constructor records the page path and, on the
' first construction only, the files the page depends on. FrameworkInitialize then builds the
' control tree, attaches those dependencies and turns on request validation. The two content
' templates run only when the master page instantiates them: the title text goes into TitleContent
' and the editor into MainContent.
Partial Class MenuSetup_Companies
    Inherits MasterDataHostPageBase
End Class

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class menusetup_companies_aspx
        Inherits Global.MenuSetup_Companies
        Implements System.Web.SessionState.IRequiresSessionState

        ''' <summary>
        ''' Shared by all instances, so the dependency array is built once and later pages reuse
        ''' __fileDependencies.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Wrapped form of the six paths, passed to AddWrappedFileDependencies on each request.
        ''' </summary>
        Private Shared __fileDependencies As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/MenuSetup/Companies.aspx"
            If Not __initialized Then
                Dim dependencies(5) As String
                dependencies(0) = "~/MenuSetup/Companies.aspx"
                dependencies(1) = "~/MasterPages/Site.master"
                dependencies(2) = "~/MasterPages/Site.master.vb"
                dependencies(3) = "~/MenuSetup/Companies.aspx.vb"
                dependencies(4) = "~/Controls/MasterDataEditor.ascx"
                dependencies(5) = "~/Controls/MasterDataEditor.ascx.vb"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' Script timeout in seconds, set on every new instance.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' False stops handlers such as Page_Load from being wired by name, so lifecycle handlers
        ''' must be attached explicitly.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Title text for TitleContent, owned by this page through TemplateControl.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl("Companies")
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlContent1(ByVal __ctrl As System.Web.UI.Control)
            Dim title As System.Web.UI.LiteralControl = __BuildControl__control2()
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(title)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(vbLf & "    ")
            literal.TemplateControl = Me
            Return literal
        End Function

        ''' <summary>
        ''' Uses WebObjectActivator when one is configured and plain New otherwise. It then exposes
        ''' the control through Me.editor before initializing it against this page.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControleditor() As controls_masterdataeditor_ascx
            Dim ctrl As controls_masterdataeditor_ascx
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(controls_masterdataeditor_ascx)), controls_masterdataeditor_ascx)
            Else
                ctrl = New controls_masterdataeditor_ascx()
            End If
            Me.editor = ctrl
            ctrl.InitializeAsUserControl(Me.Page)
            ctrl.ID = "editor"
            ' Apart from the title and paths, this key is what sets this page apart from the other
            ' editor pages here.
            ctrl.DefinitionKey = "Companies"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(vbLf)
            literal.TemplateControl = Me
            Return literal
        End Function

        ''' <summary>
        ''' Children are added in render order (indent, editor, newline), so reordering the calls
        ''' moves the editor in the markup.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub __BuildControlContent2(ByVal __ctrl As System.Web.UI.Control)
            Dim leading As System.Web.UI.LiteralControl = __BuildControl__control3()
            Dim editorControl As controls_masterdataeditor_ascx
            Dim trailing As System.Web.UI.LiteralControl
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(leading)
            editorControl = __BuildControleditor()
            parser.AddParsedSubObject(editorControl)
            trailing = __BuildControl__control4()
            parser.AddParsedSubObject(trailing)
        End Sub

        ''' <summary>
        ''' Title and MasterPageFile are set during FrameworkInitialize, so they are in place before
        ''' the master page is applied.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As menusetup_companies_aspx)
            __ctrl.Title = "Companies"
            __ctrl.MasterPageFile = "~/MasterPages/Site.master"
            Me.InitializeCulture()
            ' These names must match ContentPlaceHolder IDs in Site.master. Registering a template
            ' here does not run its build method yet.
            Me.AddContentTemplate("TitleContent", New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControlContent1)))
            Me.AddContentTemplate("MainContent", New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControlContent2)))
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbLf))
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbLf))
        End Sub

        ''' <summary>
        ''' The order is base setup, tree, cache dependencies, then validation.
        ''' </summary>
        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            __BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
            ' Form, query string and cookie values are checked when first read and throw
            ' HttpRequestValidationException if they look like markup.
            Me.Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 1846058824
        End Function

        ''' <summary>
        ''' Delegates straight to the base page.
        ''' </summary>
        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
