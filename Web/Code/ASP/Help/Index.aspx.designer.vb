Option Strict On
Option Explicit On

Imports System.Reflection
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class help_index_aspx
        Inherits Global.Help_IndexPage

        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object
        Private Shared __PageInspector_SetTraceDataMethod As MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        <DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/Help/Index.aspx"
            If Not __initialized Then
                Dim dependencies(3) As String
                dependencies(0) = "~/Help/Index.aspx"
                dependencies(1) = "~/MasterPages/Site.master"
                dependencies(2) = "~/MasterPages/Site.master.vb"
                dependencies(3) = "~/Help/Index.aspx.vb"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            Me.Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As LiteralControl
            Dim literal As New LiteralControl("Help &amp; Guide")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 244, 16, True})
            Return literal
        End Function

        Private Shared Function __PageInspector_LoadHelper(ByVal helperName As String) As MethodInfo
            Dim helperType As Type = Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=17.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
            If helperType IsNot Nothing Then
                Return helperType.GetMethod(helperName)
            Else
                Return Nothing
            End If
        End Function

        Private Sub __PageInspector_SetTraceData(ByVal parameters As Object())
            If __PageInspector_SetTraceDataMethod IsNot Nothing Then
                __PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
            End If
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControlHelpTitle(ByVal __ctrl As Control)
            Dim literal As LiteralControl = __BuildControl__control2()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(literal)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                "    <section class=""panel-card help-guide-panel"">" & vbLf &
                "        <div class=""panel-card-header help-guide-hero"">" & vbLf &
                "            <div>" & vbLf &
                "                <span class=""section-kicker"">Help Center</span>" & vbLf &
                "                <h2>Vendro features and how to use them</h2>" & vbLf &
                "                <p>Open this guide whenever you need a clear walkthrough of modules, workflows, controls, and reporting areas.</p>" & vbLf &
                "            </div>" & vbLf &
                "            <div class=""help-guide-note"">" & vbLf &
                "                <strong>Maintenance note</strong>" & vbLf &
                "                <span>This guide is driven from one shared help catalog so feature updates can be kept in sync from a single place.</span>" & vbLf &
                "            </div>" & vbLf &
                "        </div>" & vbLf & vbLf &
                "        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 352, 674, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As DataBoundLiteralControl
            Dim literal As New DataBoundLiteralControl(3, 2)
            literal.TemplateControl = Me
            literal.SetStaticString(0, vbLf &
                "                <section class=""help-guide-section"">" & vbLf &
                "                    <div class=""help-guide-section-header"">" & vbLf &
                "                        <h3>")
            literal.SetStaticString(1, "</h3>" & vbLf &
                "                        <p>")
            literal.SetStaticString(2, "</p>" & vbLf &
                "                    </div>" & vbLf & vbLf &
                "                    ")
            AddHandler literal.DataBinding, AddressOf Me.__DataBind__control5
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1099, 221, False})
            Return literal
        End Function

        Public Sub __DataBind__control5(ByVal sender As Object, ByVal e As EventArgs)
            Dim literal As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            Dim container As RepeaterItem = CType(literal.BindingContainer, RepeaterItem)
            literal.SetDataBoundString(0, Convert.ToString(Me.Eval("Title"), System.Globalization.CultureInfo.CurrentCulture))
            literal.SetDataBoundString(1, Convert.ToString(Me.Eval("Description"), System.Globalization.CultureInfo.CurrentCulture))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As LiteralControl
            Dim literal As New LiteralControl("<div class=""help-guide-topic-grid"">")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1493, 35, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control7(ByVal __ctrl As Control)
            Dim literal As LiteralControl = __BuildControl__control8()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(literal)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control10() As DataBoundLiteralControl
            Dim literal As New DataBoundLiteralControl(3, 2)
            literal.TemplateControl = Me
            literal.SetStaticString(0, vbLf &
                "                            <article class=""help-guide-topic-card"">" & vbLf &
                "                                <header class=""help-guide-topic-header"">" & vbLf &
                "                                    <h4>")
            literal.SetStaticString(1, "</h4>" & vbLf &
                "                                    <p>")
            literal.SetStaticString(2, "</p>" & vbLf &
                "                                </header>" & vbLf & vbLf &
                "                                <div class=""help-guide-topic-block"">" & vbLf &
                "                                    <span class=""help-guide-topic-label"">Features</span>" & vbLf &
                "                                    ")
            AddHandler literal.DataBinding, AddressOf Me.__DataBind__control10
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1584, 269, False})
            Return literal
        End Function

        Public Sub __DataBind__control10(ByVal sender As Object, ByVal e As EventArgs)
            Dim literal As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            Dim container As RepeaterItem = CType(literal.BindingContainer, RepeaterItem)
            literal.SetDataBoundString(0, Convert.ToString(Me.Eval("Title"), System.Globalization.CultureInfo.CurrentCulture))
            literal.SetDataBoundString(1, Convert.ToString(Me.Eval("Summary"), System.Globalization.CultureInfo.CurrentCulture))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control13() As LiteralControl
            Dim literal As New LiteralControl("<ul class=""help-guide-list"">")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2235, 28, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control12(ByVal __ctrl As Control)
            Dim literal As LiteralControl = __BuildControl__control13()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(literal)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control15() As DataBoundLiteralControl
            Dim literal As New DataBoundLiteralControl(2, 1)
            literal.TemplateControl = Me
            literal.SetStaticString(0, "<li>")
            literal.SetStaticString(1, "</li>")
            AddHandler literal.DataBinding, AddressOf Me.__DataBind__control15
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2335, 29, False})
            Return literal
        End Function

        Public Sub __DataBind__control15(ByVal sender As Object, ByVal e As EventArgs)
            Dim literal As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            Dim container As RepeaterItem = CType(literal.BindingContainer, RepeaterItem)
            literal.SetDataBoundString(0, Convert.ToString(container.DataItem, System.Globalization.CultureInfo.CurrentCulture))
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control14(ByVal __ctrl As Control)
            Dim literal As DataBoundLiteralControl = __BuildControl__control15()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(literal)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control17() As LiteralControl
            Dim literal As New LiteralControl("</ul>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2441, 5, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control16(ByVal __ctrl As Control)
            Dim literal As LiteralControl = __BuildControl__control17()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(literal)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As Repeater
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim repeaterControl As Repeater
            If activator IsNot Nothing Then
                repeaterControl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Repeater)), Repeater)
            Else
                repeaterControl = New Repeater()
            End If
            repeaterControl.TemplateControl = Me
            repeaterControl.HeaderTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control12))
            repeaterControl.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control14))
            repeaterControl.FooterTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control16))
            repeaterControl.ID = "rptFeatures"
            AddHandler repeaterControl.DataBinding, AddressOf Me.__DataBinding__control11
            Me.__PageInspector_SetTraceData(New Object() {repeaterControl, Nothing, 2095, 420, False})
            Return repeaterControl
        End Function

        Public Sub __DataBinding__control11(ByVal sender As Object, ByVal e As EventArgs)
            Dim repeaterControl As Repeater = CType(sender, Repeater)
            Dim container As RepeaterItem = CType(repeaterControl.BindingContainer, RepeaterItem)
            repeaterControl.DataSource = Me.Eval("Features")
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control18() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                "                                </div>" & vbLf & vbLf &
                "                                <div class=""help-guide-topic-block"">" & vbLf &
                "                                    <span class=""help-guide-topic-label"">How to use</span>" & vbLf &
                "                                    ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2515, 237, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control21() As LiteralControl
            Dim literal As New LiteralControl("<ol class=""help-guide-list help-guide-list-ordered"">")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2892, 52, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control20(ByVal __ctrl As Control)
            Dim literal As LiteralControl = __BuildControl__control21()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(literal)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control23() As DataBoundLiteralControl
            Dim literal As New DataBoundLiteralControl(2, 1)
            literal.TemplateControl = Me
            literal.SetStaticString(0, "<li>")
            literal.SetStaticString(1, "</li>")
            AddHandler literal.DataBinding, AddressOf Me.__DataBind__control23
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3016, 29, False})
            Return literal
        End Function

        Public Sub __DataBind__control23(ByVal sender As Object, ByVal e As EventArgs)
            Dim literal As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            Dim container As RepeaterItem = CType(literal.BindingContainer, RepeaterItem)
            literal.SetDataBoundString(0, Convert.ToString(container.DataItem, System.Globalization.CultureInfo.CurrentCulture))
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control22(ByVal __ctrl As Control)
            Dim literal As DataBoundLiteralControl = __BuildControl__control23()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(literal)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control25() As LiteralControl
            Dim literal As New LiteralControl("</ol>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3122, 5, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control24(ByVal __ctrl As Control)
            Dim literal As LiteralControl = __BuildControl__control25()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(literal)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control19() As Repeater
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim repeaterControl As Repeater
            If activator IsNot Nothing Then
                repeaterControl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Repeater)), Repeater)
            Else
                repeaterControl = New Repeater()
            End If
            repeaterControl.TemplateControl = Me
            repeaterControl.HeaderTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control20))
            repeaterControl.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control22))
            repeaterControl.FooterTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control24))
            repeaterControl.ID = "rptHowToUse"
            AddHandler repeaterControl.DataBinding, AddressOf Me.__DataBinding__control19
            Me.__PageInspector_SetTraceData(New Object() {repeaterControl, Nothing, 2752, 444, False})
            Return repeaterControl
        End Function

        Public Sub __DataBinding__control19(ByVal sender As Object, ByVal e As EventArgs)
            Dim repeaterControl As Repeater = CType(sender, Repeater)
            Dim container As RepeaterItem = CType(repeaterControl.BindingContainer, RepeaterItem)
            repeaterControl.DataSource = Me.Eval("HowToUse")
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control26() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                "                                </div>" & vbLf & vbLf &
                "                                <div class=""help-guide-topic-block"">" & vbLf &
                "                                    <span class=""help-guide-topic-label"">Related pages</span>" & vbLf &
                "                                    ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3196, 240, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control29() As LiteralControl
            Dim literal As New LiteralControl("<div class=""help-guide-related-links"">")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3584, 38, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control28(ByVal __ctrl As Control)
            Dim literal As LiteralControl = __BuildControl__control29()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(literal)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control31() As DataBoundLiteralControl
            Dim literal As New DataBoundLiteralControl(2, 1)
            literal.TemplateControl = Me
            literal.SetStaticString(0, "<span class=""help-guide-related-chip"">")
            literal.SetStaticString(1, "</span>")
            AddHandler literal.DataBinding, AddressOf Me.__DataBind__control31
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3694, 63, False})
            Return literal
        End Function

        Public Sub __DataBind__control31(ByVal sender As Object, ByVal e As EventArgs)
            Dim literal As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            Dim container As RepeaterItem = CType(literal.BindingContainer, RepeaterItem)
            literal.SetDataBoundString(0, Convert.ToString(container.DataItem, System.Globalization.CultureInfo.CurrentCulture))
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control30(ByVal __ctrl As Control)
            Dim literal As DataBoundLiteralControl = __BuildControl__control31()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(literal)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control33() As LiteralControl
            Dim literal As New LiteralControl("</div>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3836, 6, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control32(ByVal __ctrl As Control)
            Dim literal As LiteralControl = __BuildControl__control33()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(literal)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control27() As Repeater
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim repeaterControl As Repeater
            If activator IsNot Nothing Then
                repeaterControl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Repeater)), Repeater)
            Else
                repeaterControl = New Repeater()
            End If
            repeaterControl.TemplateControl = Me
            repeaterControl.HeaderTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control28))
            repeaterControl.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control30))
            repeaterControl.FooterTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control32))
            repeaterControl.ID = "rptRelatedPages"
            AddHandler repeaterControl.DataBinding, AddressOf Me.__DataBinding__control27
            Me.__PageInspector_SetTraceData(New Object() {repeaterControl, Nothing, 3436, 475, False})
            Return repeaterControl
        End Function

        Public Sub __DataBinding__control27(ByVal sender As Object, ByVal e As EventArgs)
            Dim repeaterControl As Repeater = CType(sender, Repeater)
            Dim container As RepeaterItem = CType(repeaterControl.BindingContainer, RepeaterItem)
            repeaterControl.DataSource = Me.Eval("RelatedPages")
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control34() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                "                                </div>" & vbLf &
                "                            </article>" & vbLf &
                "                        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3911, 103, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control9(ByVal __ctrl As Control)
            Dim topicHeader As DataBoundLiteralControl = __BuildControl__control10()
            Dim featuresRepeater As Repeater
            Dim howToUseHeader As LiteralControl
            Dim howToUseRepeater As Repeater
            Dim relatedPagesHeader As LiteralControl
            Dim relatedPagesRepeater As Repeater
            Dim topicFooter As LiteralControl
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(topicHeader)
            featuresRepeater = __BuildControl__control11()
            parser.AddParsedSubObject(featuresRepeater)
            howToUseHeader = __BuildControl__control18()
            parser.AddParsedSubObject(howToUseHeader)
            howToUseRepeater = __BuildControl__control19()
            parser.AddParsedSubObject(howToUseRepeater)
            relatedPagesHeader = __BuildControl__control26()
            parser.AddParsedSubObject(relatedPagesHeader)
            relatedPagesRepeater = __BuildControl__control27()
            parser.AddParsedSubObject(relatedPagesRepeater)
            topicFooter = __BuildControl__control34()
            parser.AddParsedSubObject(topicFooter)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control36() As LiteralControl
            Dim literal As New LiteralControl("</div>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4070, 6, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control35(ByVal __ctrl As Control)
            Dim literal As LiteralControl = __BuildControl__control36()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(literal)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As Repeater
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim repeaterControl As Repeater
            If activator IsNot Nothing Then
                repeaterControl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Repeater)), Repeater)
            Else
                repeaterControl = New Repeater()
            End If
            repeaterControl.TemplateControl = Me
            repeaterControl.HeaderTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control7))
            repeaterControl.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control9))
            repeaterControl.FooterTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control35))
            repeaterControl.ID = "rptTopics"
            AddHandler repeaterControl.DataBinding, AddressOf Me.__DataBinding__control6
            Me.__PageInspector_SetTraceData(New Object() {repeaterControl, Nothing, 1373, 2756, False})
            Return repeaterControl
        End Function

        Public Sub __DataBinding__control6(ByVal sender As Object, ByVal e As EventArgs)
            Dim repeaterControl As Repeater = CType(sender, Repeater)
            Dim container As RepeaterItem = CType(repeaterControl.BindingContainer, RepeaterItem)
            repeaterControl.DataSource = Me.Eval("Topics")
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control37() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                "                </section>" & vbLf &
                "            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4129, 40, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control4(ByVal __ctrl As Control)
            Dim sectionHeader As DataBoundLiteralControl = __BuildControl__control5()
            Dim topicsRepeater As Repeater
            Dim sectionFooter As LiteralControl
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(sectionHeader)
            topicsRepeater = __BuildControl__control6()
            parser.AddParsedSubObject(topicsRepeater)
            sectionFooter = __BuildControl__control37()
            parser.AddParsedSubObject(sectionFooter)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlrptSections() As Repeater
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim repeaterControl As Repeater
            If activator IsNot Nothing Then
                repeaterControl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Repeater)), Repeater)
            Else
                repeaterControl = New Repeater()
            End If
            rptSections = repeaterControl
            repeaterControl.TemplateControl = Me
            repeaterControl.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control4))
            repeaterControl.ID = "rptSections"
            Me.__PageInspector_SetTraceData(New Object() {repeaterControl, Nothing, 1026, 3182, False})
            Return repeaterControl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control38() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                "    </section>" & vbLf)
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4208, 16, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlHelpMain(ByVal __ctrl As Control)
            Dim panelHeader As LiteralControl = __BuildControl__control3()
            Dim sectionsRepeater As Repeater
            Dim panelFooter As LiteralControl
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(panelHeader)
            sectionsRepeater = __BuildControlrptSections()
            parser.AddParsedSubObject(sectionsRepeater)
            panelFooter = __BuildControl__control38()
            parser.AddParsedSubObject(panelFooter)
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As help_index_aspx)
            __ctrl.Title = "Help & Guide"
            __ctrl.MasterPageFile = "~/MasterPages/Site.master"
            Me.InitializeCulture()
            Me.AddContentTemplate("TitleContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlHelpTitle)))
            Me.AddContentTemplate("MainContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlHelpMain)))
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbLf))
            parser.AddParsedSubObject(New LiteralControl(vbLf))
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            __BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
            Me.Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 1112644796
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
