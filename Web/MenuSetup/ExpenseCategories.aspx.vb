' Serves the Expense Categories screen as a page inside Site.master that hosts a single
' MasterDataEditor user control keyed "ExpenseCategories". On the first construction only, the
' constructor stores the page path and the six files it depends on. FrameworkInitialize builds the
' tree, attaches those dependencies and enables request validation. Title text is placed in
' TitleContent and the editor in MainContent, and each is built only when the master page
' instantiates its template.
Partial Class MenuSetup_ExpenseCategories
    Inherits MasterDataHostPageBase
End Class

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class menusetup_expensecategories_aspx
        Inherits Global.MenuSetup_ExpenseCategories
        Implements System.Web.SessionState.IRequiresSessionState

        ''' <summary>
        ''' Shared flag, so the dependency list below is built by the first instance only.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Holds the wrapped dependency paths, reused by every later request.
        ''' </summary>
        Private Shared __fileDependencies As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/MenuSetup/ExpenseCategories.aspx"
            If Not __initialized Then
                Dim dependencies(5) As String
                dependencies(0) = "~/MenuSetup/ExpenseCategories.aspx"
                dependencies(1) = "~/MasterPages/Site.master"
                dependencies(2) = "~/MasterPages/Site.master.vb"
                dependencies(3) = "~/MenuSetup/ExpenseCategories.aspx.vb"
                dependencies(4) = "~/Controls/MasterDataEditor.ascx"
                dependencies(5) = "~/Controls/MasterDataEditor.ascx.vb"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' Request timeout in seconds, applied on each construction.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' With False, handlers are not auto-wired by method name and must be hooked up explicitly.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Literal shown in TitleContent. TemplateControl makes this page its owner.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl("Expense Categories")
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
        ''' Resolves the control through WebObjectActivator if one is set, otherwise with New.
        ''' Me.editor is assigned before InitializeAsUserControl binds the control to this page.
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
            ' Together with the title and paths, this key is what distinguishes this page from the
            ' other editor pages here.
            ctrl.DefinitionKey = "ExpenseCategories"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(vbLf)
            literal.TemplateControl = Me
            Return literal
        End Function

        ''' <summary>
        ''' The order of the AddParsedSubObject calls is the render order: leading whitespace,
        ''' editor, trailing newline.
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
        ''' Title and MasterPageFile are assigned here during FrameworkInitialize, before the master
        ''' page is loaded.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As menusetup_expensecategories_aspx)
            __ctrl.Title = "Expense Categories"
            __ctrl.MasterPageFile = "~/MasterPages/Site.master"
            Me.InitializeCulture()
            ' The placeholder names must match IDs in Site.master. The build methods run later,
            ' when the master instantiates the templates.
            Me.AddContentTemplate("TitleContent", New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControlContent1)))
            Me.AddContentTemplate("MainContent", New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControlContent2)))
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbLf))
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbLf))
        End Sub

        ''' <summary>
        ''' Steps run in this order: base init, control tree, file dependencies, input validation.
        ''' </summary>
        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            __BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
            ' Request values are validated lazily on first access, and
            ' HttpRequestValidationException is raised for markup-like input.
            Me.Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 1846058824
        End Function

        ''' <summary>
        ''' Only forwards the request to the base page.
        ''' </summary>
        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
