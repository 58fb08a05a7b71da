' Serves the Product Groups screen as a page inside Site.master that hosts one MasterDataEditor
' user control set to the definition key "ProductGroups". The constructor sets the page path and,
' once across all instances, wraps the six paths the page depends on. FrameworkInitialize then
' builds the control tree, adds those dependencies and switches on request validation.
' TitleContent receives the title literal and MainContent receives the editor, each created when
' the master page instantiates its template.
Partial Class MenuSetup_ProductGroups
    Inherits MasterDataHostPageBase
End Class

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class menusetup_productgroups_aspx
        Inherits Global.MenuSetup_ProductGroups
        Implements System.Web.SessionState.IRequiresSessionState

        ''' <summary>
        ''' Shared between instances, so only the first construction builds the dependency array.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Stores the wrapped paths that FrameworkInitialize adds on each request.
        ''' </summary>
        Private Shared __fileDependencies As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/MenuSetup/ProductGroups.aspx"
            If Not __initialized Then
                Dim dependencies(5) As String
                dependencies(0) = "~/MenuSetup/ProductGroups.aspx"
                dependencies(1) = "~/MasterPages/Site.master"
                dependencies(2) = "~/MasterPages/Site.master.vb"
                dependencies(3) = "~/MenuSetup/ProductGroups.aspx.vb"
                dependencies(4) = "~/Controls/MasterDataEditor.ascx"
                dependencies(5) = "~/Controls/MasterDataEditor.ascx.vb"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' Timeout in seconds, set again for each instance.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' False turns off name-based wiring of page event handlers, so they need explicit
        ''' attachment.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Title literal for TitleContent, tied to this page through TemplateControl.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl("Product Groups")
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
        ''' Takes the instance from WebObjectActivator when configured, or creates it with New. The
        ''' control is stored in Me.editor and then initialized as a user control of this page.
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
            ' Besides the title and paths, this key is the setting that separates this page from
            ' the other editor pages here.
            ctrl.DefinitionKey = "ProductGroups"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(vbLf)
            literal.TemplateControl = Me
            Return literal
        End Function

        ''' <summary>
        ''' Render order follows the add order: indent, editor, newline.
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
        ''' Setting Title and MasterPageFile within FrameworkInitialize puts them in place before
        ''' the master page is applied.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As menusetup_productgroups_aspx)
            __ctrl.Title = "Product Groups"
            __ctrl.MasterPageFile = "~/MasterPages/Site.master"
            Me.InitializeCulture()
            ' Each name must equal a ContentPlaceHolder ID in Site.master. The template builds
            ' only when the master instantiates it.
            Me.AddContentTemplate("TitleContent", New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControlContent1)))
            Me.AddContentTemplate("MainContent", New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControlContent2)))
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbLf))
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbLf))
        End Sub

        ''' <summary>
        ''' Base init comes first, then the tree, dependencies and validation.
        ''' </summary>
        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            __BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
            ' Enables lazy checking of form, query string and cookie values, which throw
            ' HttpRequestValidationException when the input looks like markup.
            Me.Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 1846058824
        End Function

        ''' <summary>
        ''' Passes the request to the base page unchanged.
        ''' </summary>
        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
