' Serves ~/MenuSetup/FixedAssets.aspx by building its control tree in code rather than parsing
' markup at request time. The constructor records the page's virtual path and, for the first
' instance only, builds the shared list of markup and code files the page depends on.
' FrameworkInitialize then sets the title and master page and registers two content templates: one
' with the title text, and one that hosts a MasterDataEditor user control configured with the
' "FixedAssets" definition key. Finally it attaches the shared dependencies and turns on request
' input validation.
Imports System.Web.UI

Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope>
    Public Class menusetup_fixedassets_aspx
        Inherits Global.MenuSetup_FixedAssets
        Implements System.Web.SessionState.IRequiresSessionState

        ''' <summary>
        ''' Shared across all instances; it is set only after _fileDependencies is filled, so later
        ''' instances reuse that list instead of rebuilding it.
        ''' </summary>
        Private Shared _initialized As Boolean
        Private Shared _fileDependencies As Object

        <DebuggerNonUserCode>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/MenuSetup/FixedAssets.aspx"
            If Not _initialized Then
                ' Declares six elements, indices 0 through 5, one for each path assigned below.
                Dim dependencies(5) As String
                dependencies(0) = "~/MenuSetup/FixedAssets.aspx"
                dependencies(1) = "~/MasterPages/Site.master"
                dependencies(2) = "~/MasterPages/Site.master.vb"
                dependencies(3) = "~/MenuSetup/FixedAssets.aspx.vb"
                dependencies(4) = "~/Controls/MasterDataEditor.ascx"
                dependencies(5) = "~/Controls/MasterDataEditor.ascx.vb"
                _fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                _initialized = True
            End If
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False means handlers such as Page_Load are not wired up by name, so any
        ''' handler must be attached explicitly.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        <DebuggerNonUserCode>
        Private Function BuildTitleLiteral() As LiteralControl
            Dim literal As New LiteralControl("Fixed Assets")
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Sub BuildTitleContent(container As Control)
            Dim literal As LiteralControl = BuildTitleLiteral()
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(literal)
        End Sub

        <DebuggerNonUserCode>
        Private Function BuildMainLeadingLiteral() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "    ")
            literal.TemplateControl = Me
            Return literal
        End Function

        ''' <summary>
        ''' Uses the runtime's registered object activator when one exists and otherwise plain
        ''' construction. It stores the control in the inherited editor field before initializing
        ''' it, so the code-behind can reach it. The DefinitionKey assignment is made through the
        ''' code-behind type.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Function BuildEditor() As controls_masterdataeditor_ascx
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim control As controls_masterdataeditor_ascx
            If activator IsNot Nothing Then
                control = CType(HttpRuntime.WebObjectActivator.GetService(GetType(controls_masterdataeditor_ascx)), controls_masterdataeditor_ascx)
            Else
                control = New controls_masterdataeditor_ascx()
            End If
            editor = control
            control.InitializeAsUserControl(Me.Page)
            control.ID = "editor"
            CType(control, Global.Controls_MasterDataEditor).DefinitionKey = "FixedAssets"
            Return control
        End Function

        <DebuggerNonUserCode>
        Private Function BuildMainTrailingLiteral() As LiteralControl
            Dim literal As New LiteralControl(vbLf)
            literal.TemplateControl = Me
            Return literal
        End Function

        ''' <summary>
        ''' Children are added in markup order (leading whitespace, then the editor, then a trailing
        ''' newline), and that order is the order in which they render.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Sub BuildMainContent(container As Control)
            Dim leading As LiteralControl = BuildMainLeadingLiteral()
            Dim editorControl As controls_masterdataeditor_ascx
            Dim trailing As LiteralControl
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(leading)
            editorControl = BuildEditor()
            parser.AddParsedSubObject(editorControl)
            trailing = BuildMainTrailingLiteral()
            parser.AddParsedSubObject(trailing)
        End Sub

        <DebuggerNonUserCode>
        Private Sub BuildControlTree(page As menusetup_fixedassets_aspx)
            page.Title = "Fixed Assets"
            page.MasterPageFile = "~/MasterPages/Site.master"
            Me.InitializeCulture()
            ' The keys must match ContentPlaceHolder IDs in Site.master; the master page runs each
            ' builder to fill the placeholder of the same ID.
            Me.AddContentTemplate("TitleContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildTitleContent)))
            Me.AddContentTemplate("MainContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildMainContent)))
            Dim parser As IParserAccessor = page
            parser.AddParsedSubObject(New LiteralControl(vbLf))
            parser.AddParsedSubObject(New LiteralControl(vbLf))
        End Sub

        <DebuggerNonUserCode>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            Me.AddWrappedFileDependencies(_fileDependencies)
            Me.Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode>
        Public Overrides Function GetTypeHashCode() As Integer
            ' Returns a fixed number instead of computing one, so every instance reports the same
            ' type hash.
            Return 1846058824
        End Function

        <DebuggerNonUserCode>
        Public Overrides Sub ProcessRequest(context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub

    End Class

End Namespace
