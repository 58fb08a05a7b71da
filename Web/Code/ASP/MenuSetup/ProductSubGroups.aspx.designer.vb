Option Strict On
Option Explicit On

Imports System.Reflection
Imports System.Web
Imports System.Web.Profile
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class menusetup_productsubgroups_aspx
        Inherits Global.MenuSetup_ProductSubGroups

        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object
        Private Shared __PageInspector_SetTraceDataMethod As MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/MenuSetup/ProductSubGroups.aspx"
            If Not __initialized Then
                Dim dependencies(5) As String
                dependencies(0) = "~/MenuSetup/ProductSubGroups.aspx"
                dependencies(1) = "~/MasterPages/Site.master"
                dependencies(2) = "~/MasterPages/Site.master.vb"
                dependencies(3) = "~/MenuSetup/ProductSubGroups.aspx.vb"
                dependencies(4) = "~/Controls/MasterDataEditor.ascx"
                dependencies(5) = "~/Controls/MasterDataEditor.ascx.vb"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            Me.Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("Product Sub Groups")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 369, 18, True})
            Return literal
        End Function

        Private Shared Function __PageInspector_LoadHelper(ByVal helperName As String) As MethodInfo
            Dim helperType As System.Type = System.Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=17.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
            If Not helperType Is Nothing Then
                Return helperType.GetMethod(helperName)
            End If
            Return Nothing
        End Function

        Private Sub __PageInspector_SetTraceData(ByVal parameters() As Object)
            If Not __PageInspector_SetTraceDataMethod Is Nothing Then
                __PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
            End If
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlContent1(ByVal __ctrl As Control)
            Dim titleLiteral As LiteralControl = Me.__BuildControl__control2()
            Dim parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            parser.AddParsedSubObject(titleLiteral)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl(vbLf & "    ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 479, 5, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControleditor() As controls_masterdataeditor_ascx
            Dim objectActivator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim editorControl As controls_masterdataeditor_ascx
            If Not objectActivator Is Nothing Then
                editorControl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(controls_masterdataeditor_ascx)), controls_masterdataeditor_ascx)
            Else
                editorControl = New controls_masterdataeditor_ascx()
            End If
            Me.editor = editorControl
            editorControl.InitializeAsUserControl(Me.Page)
            editorControl.ID = "editor"
            editorControl.DefinitionKey = "ProductSubGroups"
            Me.__PageInspector_SetTraceData(New Object() {editorControl, Nothing, 484, 83, False})
            Return editorControl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl(vbLf)
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 567, 1, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlContent2(ByVal __ctrl As Control)
            Dim leadingLiteral As LiteralControl = Me.__BuildControl__control3()
            Dim editorControl As controls_masterdataeditor_ascx
            Dim trailingLiteral As LiteralControl
            Dim parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            parser.AddParsedSubObject(leadingLiteral)
            editorControl = Me.__BuildControleditor()
            parser.AddParsedSubObject(editorControl)
            trailingLiteral = Me.__BuildControl__control4()
            parser.AddParsedSubObject(trailingLiteral)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As menusetup_productsubgroups_aspx)
            __ctrl.Title = "Product Sub Groups"
            __ctrl.MasterPageFile = "~/MasterPages/Site.master"
            Me.InitializeCulture()
            Me.AddContentTemplate("TitleContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlContent1)))
            Me.AddContentTemplate("MainContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlContent2)))
            Dim parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            parser.AddParsedSubObject(New LiteralControl(vbLf))
            parser.AddParsedSubObject(New LiteralControl(vbLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.__BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
            Me.Request.ValidateInput()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 1846058824
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
