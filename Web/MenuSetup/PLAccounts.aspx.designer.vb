Option Strict On
Option Explicit On


Partial Public Class MenuSetup_PLAccounts
    Implements System.Web.SessionState.IRequiresSessionState

    '''<summary>
    '''editor control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents editor As Global.ASP.controls_masterdataeditor_ascx

    '''<summary>
    '''Profile property.
    '''</summary>
    '''<remarks>
    '''Auto-generated property.
    '''</remarks>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''ApplicationInstance property.
    '''</summary>
    '''<remarks>
    '''Auto-generated property.
    '''</remarks>
    Protected ReadOnly Property ApplicationInstance() As Global.ASP._global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP._global_asax)
        End Get
    End Property
End Class

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope>
    Public Class menusetup_placcounts_aspx
        Inherits Global.MenuSetup_PLAccounts

        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object
        Private Shared __PageInspector_SetTraceDataMethod As System.Reflection.MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        <System.Diagnostics.DebuggerNonUserCode>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/MenuSetup/PLAccounts.aspx"
            If Not __initialized Then
                Dim dependencies(5) As String
                dependencies(0) = "~/MenuSetup/PLAccounts.aspx"
                dependencies(1) = "~/MasterPages/Site.master"
                dependencies(2) = "~/MasterPages/Site.master.vb"
                dependencies(3) = "~/MenuSetup/PLAccounts.aspx.vb"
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

        <System.Diagnostics.DebuggerNonUserCode>
        Private Function __BuildControl__control2() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl("P/L Account")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 350, 11, True})
            Return literal
        End Function

        Private Shared Function __PageInspector_LoadHelper(helperName As String) As System.Reflection.MethodInfo
            Dim helperType As System.Type = System.Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=17.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
            If helperType IsNot Nothing Then
                Return helperType.GetMethod(helperName)
            Else
                Return Nothing
            End If
        End Function

        Private Sub __PageInspector_SetTraceData(parameters As Object())
            If __PageInspector_SetTraceDataMethod IsNot Nothing Then
                __PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
            End If
        End Sub

        <System.Diagnostics.DebuggerNonUserCode>
        Private Sub __BuildControlContent1(__ctrl As System.Web.UI.Control)
            Dim titleLiteral As System.Web.UI.LiteralControl = __BuildControl__control2()
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(titleLiteral)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode>
        Private Function __BuildControl__control3() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(vbLf & "    ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 453, 5, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode>
        Private Function __BuildControleditor() As controls_masterdataeditor_ascx
            Dim editorControl As controls_masterdataeditor_ascx
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                editorControl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(controls_masterdataeditor_ascx)), controls_masterdataeditor_ascx)
            Else
                editorControl = New controls_masterdataeditor_ascx()
            End If
            Me.editor = editorControl
            editorControl.InitializeAsUserControl(Me.Page)
            editorControl.ID = "editor"
            editorControl.DefinitionKey = "PLAccounts"
            Me.__PageInspector_SetTraceData(New Object() {editorControl, Nothing, 458, 77, False})
            Return editorControl
        End Function

        <System.Diagnostics.DebuggerNonUserCode>
        Private Function __BuildControl__control4() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(vbLf)
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 535, 1, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode>
        Private Sub __BuildControlContent2(__ctrl As System.Web.UI.Control)
            Dim openingLiteral As System.Web.UI.LiteralControl = __BuildControl__control3()
            Dim editorControl As controls_masterdataeditor_ascx
            Dim closingLiteral As System.Web.UI.LiteralControl
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(openingLiteral)
            editorControl = __BuildControleditor()
            parser.AddParsedSubObject(editorControl)
            closingLiteral = __BuildControl__control4()
            parser.AddParsedSubObject(closingLiteral)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode>
        Private Sub __BuildControlTree(__ctrl As menusetup_placcounts_aspx)
            __ctrl.Title = "P/L Account"
            __ctrl.MasterPageFile = "~/MasterPages/Site.master"
            Me.InitializeCulture()
            Me.AddContentTemplate("TitleContent", New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControlContent1)))
            Me.AddContentTemplate("MainContent", New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControlContent2)))
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbLf))
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            __BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
            Me.Request.ValidateInput()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 1846058824
        End Function

        <System.Diagnostics.DebuggerNonUserCode>
        Public Overrides Sub ProcessRequest(context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
