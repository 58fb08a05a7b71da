Imports System.Globalization
Imports System.Reflection
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class security_menuconfiguration_aspx
        Inherits Global.Security_MenuConfiguration

        Private Shared __initialized As Boolean

        Private Shared __fileDependencies As Object

        Private Shared __PageInspector_SetTraceDataMethod As MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        <DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/Security/MenuConfiguration.aspx"
            If Not security_menuconfiguration_aspx.__initialized Then
                Dim dependencies As String() = New String(3) {}
                dependencies(0) = "~/Security/MenuConfiguration.aspx"
                dependencies(1) = "~/MasterPages/Site.master"
                dependencies(2) = "~/MasterPages/Site.master.vb"
                dependencies(3) = "~/Security/MenuConfiguration.aspx.vb"
                security_menuconfiguration_aspx.__fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                security_menuconfiguration_aspx.__initialized = True
            End If
            Me.Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As LiteralControl
            Dim __ctrl As LiteralControl = New LiteralControl("Menu Configuration")
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 313, 18, True})
            Return __ctrl
        End Function

        Private Shared Function __PageInspector_LoadHelper(ByVal helperName As String) As MethodInfo
            Dim helperType As System.Type = System.Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=17.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
            If helperType IsNot Nothing Then
                Return helperType.GetMethod(helperName)
            End If
            Return Nothing
        End Function

        Private Sub __PageInspector_SetTraceData(ByVal parameters As Object())
            If security_menuconfiguration_aspx.__PageInspector_SetTraceDataMethod IsNot Nothing Then
                security_menuconfiguration_aspx.__PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
            End If
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControlContent1(ByVal __ctrl As Control)
            Dim __ctrl1 As LiteralControl = Me.__BuildControl__control2()
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(__ctrl1)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As LiteralControl
            Dim __ctrl As LiteralControl = New LiteralControl(vbLf & "    <section class=""security-page"">" & vbLf & "        <article class=""panel-card security-card"">" & vbLf & "            <div class=""section-heading"">" & vbLf & "                <div>" & vbLf & "                    <h2>Menu Configuration</h2>" & vbLf & "                    <p>Control menu access in grouped sections so sidebar behavior is easier to review and maintain.</p>" & vbLf & "                </div>" & vbLf & "            </div>" & vbLf & "            ")
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 423, 375, True})
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllblMenuMessage() As Label
            Dim __ctrl As Label
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                __ctrl = New Label()
            End If
            Me.lblMenuMessage = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lblMenuMessage"
            __ctrl.CssClass = "status-message"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 798, 74, False})
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As LiteralControl
            Dim __ctrl As LiteralControl = New LiteralControl(vbLf & "            <div class=""menu-config-groups"">" & vbLf & "                ")
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 872, 62, True})
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As DataBoundLiteralControl
            Dim __ctrl As DataBoundLiteralControl = New DataBoundLiteralControl(3, 2)
            __ctrl.TemplateControl = Me
            __ctrl.SetStaticString(0, vbLf & "                        <section class=""security-segment-card menu-config-section"">" & vbLf & "                            <div class=""security-segment-heading"">" & vbLf & "                                <div>" & vbLf & "                                    <h3>")
            __ctrl.SetStaticString(1, "</h3>" & vbLf & "                                    <p>")
            __ctrl.SetStaticString(2, "</p>" & vbLf & "                                </div>" & vbLf & "                            </div>" & vbLf & "                            ")
            AddHandler __ctrl.DataBinding, AddressOf Me.__DataBind__control6
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1017, 321, False})
            Return __ctrl
        End Function

        Public Sub __DataBind__control6(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim Container As RepeaterItem
            Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            Container = CType(target.BindingContainer, RepeaterItem)
            target.SetDataBoundString(0, System.Convert.ToString(Me.Eval("Title"), CultureInfo.CurrentCulture))
            target.SetDataBoundString(1, System.Convert.ToString(Me.Eval("Description"), CultureInfo.CurrentCulture))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As LiteralControl
            Dim __ctrl As LiteralControl = New LiteralControl("<div class=""menu-config-list"">")
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1612, 30, True})
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control8(ByVal __ctrl As Control)
            Dim __ctrl1 As LiteralControl = Me.__BuildControl__control9()
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(__ctrl1)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As LiteralControl
            Dim __ctrl As LiteralControl = New LiteralControl(vbLf & "                                    <div class=""menu-config-row"">" & vbLf & "                                        <div class=""menu-config-copy"">" & vbLf & "                                            ")
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1706, 182, True})
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control12() As HiddenField
            Dim __ctrl As HiddenField
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HiddenField)), HiddenField)
            Else
                __ctrl = New HiddenField()
            End If
            __ctrl.TemplateControl = Me
            __ctrl.ID = "hidMenuKey"
            AddHandler __ctrl.DataBinding, AddressOf Me.__DataBinding__control12
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1888, 81, False})
            Return __ctrl
        End Function

        Public Sub __DataBinding__control12(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim Container As RepeaterItem
            Dim target As HiddenField = CType(sender, HiddenField)
            Container = CType(target.BindingContainer, RepeaterItem)
            target.Value = System.Convert.ToString(Me.Eval("MenuKey"), CultureInfo.CurrentCulture)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control13() As DataBoundLiteralControl
            Dim __ctrl As DataBoundLiteralControl = New DataBoundLiteralControl(4, 3)
            __ctrl.TemplateControl = Me
            __ctrl.SetStaticString(0, vbLf & "                                            <strong>")
            __ctrl.SetStaticString(1, "</strong>" & vbLf & "                                            <small>")
            __ctrl.SetStaticString(2, " Â· ")
            __ctrl.SetStaticString(3, "</small>" & vbLf & "                                        </div>" & vbLf & "                                        <div class=""menu-config-control"">" & vbLf & "                                            <label>Permission</label>" & vbLf & "                                            ")
            AddHandler __ctrl.DataBinding, AddressOf Me.__DataBind__control13
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1969, 186, False})
            Return __ctrl
        End Function

        Public Sub __DataBind__control13(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim Container As RepeaterItem
            Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            Container = CType(target.BindingContainer, RepeaterItem)
            target.SetDataBoundString(0, System.Convert.ToString(Me.Eval("MenuTitle"), CultureInfo.CurrentCulture))
            target.SetDataBoundString(1, System.Convert.ToString(Me.Eval("MenuKey"), CultureInfo.CurrentCulture))
            target.SetDataBoundString(2, System.Convert.ToString(Me.Eval("MenuUrl"), CultureInfo.CurrentCulture))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control14() As DropDownList
            Dim __ctrl As DropDownList
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(DropDownList)), DropDownList)
            Else
                __ctrl = New DropDownList()
            End If
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "ddlPermissionKey"
            __ctrl.CssClass = "text-input menu-permission-dropdown"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 2399, 104, False})
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control15() As LiteralControl
            Dim __ctrl As LiteralControl = New LiteralControl(vbLf & "                                        </div>" & vbLf & "                                        <div class=""menu-config-toggle"">" & vbLf & "                                            <label>Visible</label>" & vbLf & "                                            <label class=""checkbox-row"">")
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 2503, 260, True})
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control16() As CheckBox
            Dim __ctrl As CheckBox
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(CheckBox)), CheckBox)
            Else
                __ctrl = New CheckBox()
            End If
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "chkIsEnabled"
            AddHandler __ctrl.DataBinding, AddressOf Me.__DataBinding__control16
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 2763, 84, False})
            Return __ctrl
        End Function

        Public Sub __DataBinding__control16(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim Container As RepeaterItem
            Dim target As CheckBox = CType(sender, CheckBox)
            Container = CType(target.BindingContainer, RepeaterItem)
            target.Checked = CBool(Me.Eval("IsEnabled"))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control17() As LiteralControl
            Dim __ctrl As LiteralControl = New LiteralControl("<span>Enabled</span></label>" & vbLf & "                                        </div>" & vbLf & "                                    </div>" & vbLf & "                                ")
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 2847, 151, True})
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control10(ByVal __ctrl As Control)
            Dim __ctrl1 As LiteralControl = Me.__BuildControl__control11()
            Dim __ctrl2 As HiddenField
            Dim __ctrl3 As DataBoundLiteralControl
            Dim __ctrl4 As DropDownList
            Dim __ctrl5 As LiteralControl
            Dim __ctrl6 As CheckBox
            Dim __ctrl7 As LiteralControl
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(__ctrl1)
            __ctrl2 = Me.__BuildControl__control12()
            __parser.AddParsedSubObject(__ctrl2)
            __ctrl3 = Me.__BuildControl__control13()
            __parser.AddParsedSubObject(__ctrl3)
            __ctrl4 = Me.__BuildControl__control14()
            __parser.AddParsedSubObject(__ctrl4)
            __ctrl5 = Me.__BuildControl__control15()
            __parser.AddParsedSubObject(__ctrl5)
            __ctrl6 = Me.__BuildControl__control16()
            __parser.AddParsedSubObject(__ctrl6)
            __ctrl7 = Me.__BuildControl__control17()
            __parser.AddParsedSubObject(__ctrl7)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control19() As LiteralControl
            Dim __ctrl As LiteralControl = New LiteralControl("</div>")
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 3062, 6, True})
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control18(ByVal __ctrl As Control)
            Dim __ctrl1 As LiteralControl = Me.__BuildControl__control19()
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(__ctrl1)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As Repeater
            Dim __ctrl As Repeater
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Repeater)), Repeater)
            Else
                __ctrl = New Repeater()
            End If
            __ctrl.TemplateControl = Me
            __ctrl.HeaderTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control8))
            __ctrl.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control10))
            __ctrl.FooterTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control18))
            __ctrl.ID = "rptMenus"
            AddHandler __ctrl.DataBinding, AddressOf Me.__DataBinding__control7
            AddHandler __ctrl.ItemDataBound, AddressOf Me.rptMenus_ItemDataBound
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1445, 1684, False})
            Return __ctrl
        End Function

        Public Sub __DataBinding__control7(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim Container As RepeaterItem
            Dim target As Repeater = CType(sender, Repeater)
            Container = CType(target.BindingContainer, RepeaterItem)
            target.DataSource = Me.Eval("Menus")
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control20() As LiteralControl
            Dim __ctrl As LiteralControl = New LiteralControl(vbLf & "                        </section>" & vbLf & "                    ")
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 3129, 56, True})
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control5(ByVal __ctrl As Control)
            Dim __ctrl1 As DataBoundLiteralControl = Me.__BuildControl__control6()
            Dim __ctrl2 As Repeater
            Dim __ctrl3 As LiteralControl
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(__ctrl1)
            __ctrl2 = Me.__BuildControl__control7()
            __parser.AddParsedSubObject(__ctrl2)
            __ctrl3 = Me.__BuildControl__control20()
            __parser.AddParsedSubObject(__ctrl3)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlrptMenuGroups() As Repeater
            Dim __ctrl As Repeater
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Repeater)), Repeater)
            Else
                __ctrl = New Repeater()
            End If
            Me.rptMenuGroups = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control5))
            __ctrl.ID = "rptMenuGroups"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 934, 2298, False})
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control21() As LiteralControl
            Dim __ctrl As LiteralControl = New LiteralControl(vbLf & "            </div>" & vbLf & "            <div class=""security-actions"">" & vbLf & "                ")
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 3232, 79, True})
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnSaveMenus() As Button
            Dim __ctrl As Button
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                __ctrl = New Button()
            End If
            Me.btnSaveMenus = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "btnSaveMenus"
            __ctrl.Text = "Save Menu Setup"
            __ctrl.CssClass = "button button-primary"
            AddHandler __ctrl.Click, AddressOf Me.btnSaveMenus_Click
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 3311, 132, False})
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control22() As LiteralControl
            Dim __ctrl As LiteralControl = New LiteralControl(vbLf & "            </div>" & vbLf & "        </article>" & vbLf & "    </section>" & vbLf)
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 3443, 54, True})
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlContent2(ByVal __ctrl As Control)
            Dim __ctrl1 As LiteralControl = Me.__BuildControl__control3()
            Dim __ctrl2 As Label
            Dim __ctrl3 As LiteralControl
            Dim __ctrl4 As Repeater
            Dim __ctrl5 As LiteralControl
            Dim __ctrl6 As Button
            Dim __ctrl7 As LiteralControl
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(__ctrl1)
            __ctrl2 = Me.__BuildControllblMenuMessage()
            __parser.AddParsedSubObject(__ctrl2)
            __ctrl3 = Me.__BuildControl__control4()
            __parser.AddParsedSubObject(__ctrl3)
            __ctrl4 = Me.__BuildControlrptMenuGroups()
            __parser.AddParsedSubObject(__ctrl4)
            __ctrl5 = Me.__BuildControl__control21()
            __parser.AddParsedSubObject(__ctrl5)
            __ctrl6 = Me.__BuildControlbtnSaveMenus()
            __parser.AddParsedSubObject(__ctrl6)
            __ctrl7 = Me.__BuildControl__control22()
            __parser.AddParsedSubObject(__ctrl7)
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As security_menuconfiguration_aspx)
            __ctrl.Title = "Menu Configuration"
            __ctrl.MasterPageFile = "~/MasterPages/Site.master"
            __ctrl.MaintainScrollPositionOnPostBack = True
            Me.InitializeCulture()
            Me.AddContentTemplate("TitleContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlContent1)))
            Me.AddContentTemplate("MainContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlContent2)))
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(New LiteralControl(vbLf))
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf))
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.__BuildControlTree(Me)
            Me.AddWrappedFileDependencies(security_menuconfiguration_aspx.__fileDependencies)
            Me.Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -1275393792
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
