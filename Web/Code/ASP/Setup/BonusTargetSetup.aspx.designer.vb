Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class setup_bonustargetsetup_aspx
        Inherits Global.Setup_BonusTargetSetupPage

        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object
        Private Shared __PageInspector_SetTraceDataMethod As System.Reflection.MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/Setup/BonusTargetSetup.aspx"
            If Not __initialized Then
                Dim dependencies(3) As String
                dependencies(0) = "~/Setup/BonusTargetSetup.aspx"
                dependencies(1) = "~/MasterPages/Site.master"
                dependencies(2) = "~/MasterPages/Site.master.vb"
                dependencies(3) = "~/Setup/BonusTargetSetup.aspx.vb"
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
            Dim literal As New LiteralControl("Bonus Target Setup")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 320, 18, True})
            Return literal
        End Function

        Private Shared Function __PageInspector_LoadHelper(ByVal helperName As String) As System.Reflection.MethodInfo
            Dim helperType As Type = Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=17.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
            If helperType IsNot Nothing Then
                Return helperType.GetMethod(helperName)
            End If
            Return Nothing
        End Function

        Private Sub __PageInspector_SetTraceData(ByVal parameters As Object())
            If __PageInspector_SetTraceDataMethod IsNot Nothing Then
                __PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
            End If
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlBonusTargetTitle(ByVal __ctrl As Control)
            Dim literal As LiteralControl = Me.__BuildControl__control2()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(literal)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "    <section class=""panel-card history-shell"">" & vbLf & "        <div class=""panel-card-header"">" & vbLf & "            <div>" & vbLf & "                <span class=""section-kicker"">Setup</span>" & vbLf & "                <h2>Bonus Target Setup</h2>" & vbLf & "                <p>Define daily, weekly, or monthly targets with fixed or percentage bonus outcomes.</p>" & vbLf & "            </div>" & vbLf & "        </div>" & vbLf & "        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 437, 355, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllblMessage() As Label
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As Label
            If activator IsNot Nothing Then
                ctrl = CType(activator.GetService(GetType(Label)), Label)
            Else
                ctrl = New Label()
            End If
            Me.lblMessage = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblMessage"
            ctrl.CssClass = "status-message"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 792, 70, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 862, 9, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhfTargetId() As HiddenField
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As HiddenField
            If activator IsNot Nothing Then
                ctrl = CType(activator.GetService(GetType(HiddenField)), HiddenField)
            Else
                ctrl = New HiddenField()
            End If
            Me.hfTargetId = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "hfTargetId"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 871, 50, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "        <div class=""transactions-filter-grid"">" & vbLf & "            <div><label for=""txtTargetName"">Target name</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 921, 111, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltxtTargetName() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As TextBox
            If activator IsNot Nothing Then
                ctrl = CType(activator.GetService(GetType(TextBox)), TextBox)
            Else
                ctrl = New TextBox()
            End If
            Me.txtTargetName = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtTargetName"
            ctrl.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1032, 71, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div><label for=""ddlPeriodType"">Period type</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1103, 70, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlddlPeriodType() As DropDownList
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As DropDownList
            If activator IsNot Nothing Then
                ctrl = CType(activator.GetService(GetType(DropDownList)), DropDownList)
            Else
                ctrl = New DropDownList()
            End If
            Me.ddlPeriodType = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ddlPeriodType"
            ctrl.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1173, 76, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div><label for=""txtTargetAmount"">Target amount</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1249, 74, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltxtTargetAmount() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As TextBox
            If activator IsNot Nothing Then
                ctrl = CType(activator.GetService(GetType(TextBox)), TextBox)
            Else
                ctrl = New TextBox()
            End If
            Me.txtTargetAmount = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtTargetAmount"
            ctrl.CssClass = "text-input"
            ctrl.Text = "0"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1323, 82, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div><label for=""txtBonusPercent"">Bonus %</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1405, 68, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltxtBonusPercent() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As TextBox
            If activator IsNot Nothing Then
                ctrl = CType(activator.GetService(GetType(TextBox)), TextBox)
            Else
                ctrl = New TextBox()
            End If
            Me.txtBonusPercent = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtBonusPercent"
            ctrl.CssClass = "text-input"
            ctrl.Text = "0"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1473, 82, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div><label for=""txtFixedBonus"">Fixed bonus</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1555, 70, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltxtFixedBonus() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As TextBox
            If activator IsNot Nothing Then
                ctrl = CType(activator.GetService(GetType(TextBox)), TextBox)
            Else
                ctrl = New TextBox()
            End If
            Me.txtFixedBonus = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtFixedBonus"
            ctrl.CssClass = "text-input"
            ctrl.Text = "0"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1625, 80, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control10() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div><label for=""ddlSalesPerson"">Salesman</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1705, 68, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlddlSalesPerson() As DropDownList
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As DropDownList
            If activator IsNot Nothing Then
                ctrl = CType(activator.GetService(GetType(DropDownList)), DropDownList)
            Else
                ctrl = New DropDownList()
            End If
            Me.ddlSalesPerson = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ddlSalesPerson"
            ctrl.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1773, 77, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div><label for=""txtStartDate"">Start date</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1850, 68, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltxtStartDate() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As TextBox
            If activator IsNot Nothing Then
                ctrl = CType(activator.GetService(GetType(TextBox)), TextBox)
            Else
                ctrl = New TextBox()
            End If
            Me.txtStartDate = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtStartDate"
            ctrl.TextMode = TextBoxMode.Date
            ctrl.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1918, 86, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control12() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div><label for=""txtEndDate"">End date</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2004, 64, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltxtEndDate() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As TextBox
            If activator IsNot Nothing Then
                ctrl = CType(activator.GetService(GetType(TextBox)), TextBox)
            Else
                ctrl = New TextBox()
            End If
            Me.txtEndDate = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtEndDate"
            ctrl.TextMode = TextBoxMode.Date
            ctrl.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2068, 84, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control13() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div><label>Apply scope</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2152, 50, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlchkApplyToAll() As CheckBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As CheckBox
            If activator IsNot Nothing Then
                ctrl = CType(activator.GetService(GetType(CheckBox)), CheckBox)
            Else
                ctrl = New CheckBox()
            End If
            Me.chkApplyToAll = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "chkApplyToAll"
            ctrl.Text = "Apply globally"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2202, 72, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control14() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div><label>Status</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2274, 45, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlchkIsActive() As CheckBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As CheckBox
            If activator IsNot Nothing Then
                ctrl = CType(activator.GetService(GetType(CheckBox)), CheckBox)
            Else
                ctrl = New CheckBox()
            End If
            Me.chkIsActive = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "chkIsActive"
            ctrl.Text = "Active"
            ctrl.Checked = True
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2319, 77, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control15() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div class=""align-end filter-action-inline"">" & vbLf & "                ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2396, 80, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtnSave() As Button
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As Button
            If activator IsNot Nothing Then
                ctrl = CType(activator.GetService(GetType(Button)), Button)
            Else
                ctrl = New Button()
            End If
            Me.btnSave = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnSave"
            ctrl.Text = "Save"
            ctrl.CssClass = "button button-primary button-inline"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2476, 101, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control16() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2577, 17, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtnClear() As Button
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As Button
            If activator IsNot Nothing Then
                ctrl = CType(activator.GetService(GetType(Button)), Button)
            Else
                ctrl = New Button()
            End If
            Me.btnClear = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnClear"
            ctrl.Text = "Clear"
            ctrl.CssClass = "button button-secondary button-inline"
            ctrl.CausesValidation = False
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2594, 130, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control17() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "            </div>" & vbLf & "        </div>" & vbLf & "        <div class=""history-grid-shell"">" & vbLf & "            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2724, 88, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control19() As BoundField
            Dim field As New BoundField()
            field.DataField = "TargetName"
            field.HeaderText = "Target"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control20() As BoundField
            Dim field As New BoundField()
            field.DataField = "PeriodType"
            field.HeaderText = "Period"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control21() As BoundField
            Dim field As New BoundField()
            field.DataField = "SalesPersonName"
            field.HeaderText = "Salesman"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control22() As BoundField
            Dim field As New BoundField()
            field.DataField = "TargetAmount"
            field.HeaderText = "Target Amount"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control23() As BoundField
            Dim field As New BoundField()
            field.DataField = "BonusPercent"
            field.HeaderText = "Bonus %"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control24() As BoundField
            Dim field As New BoundField()
            field.DataField = "FixedBonusAmount"
            field.HeaderText = "Fixed Bonus"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control25() As CheckBoxField
            Dim field As New CheckBoxField()
            field.DataField = "IsActive"
            field.HeaderText = "Active"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control29() As LiteralControl
            Dim literal As New LiteralControl("<svg viewBox=""0 0 24 24""><path d=""M3 17.25V21h3.75L17.81 9.94l-3.75-3.75zm14.71-9.04a1.003 1.003 0 0 0 0-1.42l-2.5-2.5a1.003 1.003 0 0 0-1.42 0l-1.96 1.96 3.75 3.75z""></path></svg>")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4024, 180, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control28() As LinkButton
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As LinkButton
            If activator IsNot Nothing Then
                ctrl = CType(activator.GetService(GetType(LinkButton)), LinkButton)
            Else
                ctrl = New LinkButton()
            End If
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnEditTarget"
            ctrl.CssClass = "icon-action icon-action-edit"
            ctrl.CommandName = "EditTarget"
            ctrl.ToolTip = "Edit target"
            Dim icon As LiteralControl = Me.__BuildControl__control29()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(icon)
            AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control28
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3845, 376, False})
            Return ctrl
        End Function

        Public Sub __DataBinding__control28(ByVal sender As Object, ByVal e As EventArgs)
            Dim target As LinkButton = CType(sender, LinkButton)
            Dim Container As IDataItemContainer = CType(target.BindingContainer, IDataItemContainer)
            target.CommandArgument = Convert.ToString(Me.Eval("TargetId"), System.Globalization.CultureInfo.CurrentCulture)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control27(ByVal __ctrl As Control)
            Dim editButton As LinkButton = Me.__BuildControl__control28()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(editButton)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control30(ByVal __ctrl As TableItemStyle)
            __ctrl.CssClass = "grid-col-action"
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control31(ByVal __ctrl As TableItemStyle)
            __ctrl.CssClass = "grid-col-action"
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control26() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control27), Nothing)
            field.HeaderText = "Edit"
            Me.__BuildControl__control30(field.HeaderStyle)
            Me.__BuildControl__control31(field.ItemStyle)
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control18(ByVal __ctrl As DataControlFieldCollection)
            __ctrl.Add(Me.__BuildControl__control19())
            __ctrl.Add(Me.__BuildControl__control20())
            __ctrl.Add(Me.__BuildControl__control21())
            __ctrl.Add(Me.__BuildControl__control22())
            __ctrl.Add(Me.__BuildControl__control23())
            __ctrl.Add(Me.__BuildControl__control24())
            __ctrl.Add(Me.__BuildControl__control25())
            __ctrl.Add(Me.__BuildControl__control26())
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlgvTargets() As GridView
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As GridView
            If activator IsNot Nothing Then
                ctrl = CType(activator.GetService(GetType(GridView)), GridView)
            Else
                ctrl = New GridView()
            End If
            Me.gvTargets = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "gvTargets"
            ctrl.AutoGenerateColumns = False
            ctrl.CssClass = "data-grid history-grid compact-grid"
            ctrl.GridLines = GridLines.None
            ctrl.EmptyDataText = "No targets found."
            Me.__BuildControl__control18(ctrl.Columns)
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2812, 1499, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control32() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "        </div>" & vbLf & "    </section>" & vbLf)
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4311, 31, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlBonusTargetMain(ByVal __ctrl As Control)
            Dim header As LiteralControl = Me.__BuildControl__control3()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(header)
            parser.AddParsedSubObject(Me.__BuildControllblMessage())
            parser.AddParsedSubObject(Me.__BuildControl__control4())
            parser.AddParsedSubObject(Me.__BuildControlhfTargetId())
            parser.AddParsedSubObject(Me.__BuildControl__control5())
            parser.AddParsedSubObject(Me.__BuildControltxtTargetName())
            parser.AddParsedSubObject(Me.__BuildControl__control6())
            parser.AddParsedSubObject(Me.__BuildControlddlPeriodType())
            parser.AddParsedSubObject(Me.__BuildControl__control7())
            parser.AddParsedSubObject(Me.__BuildControltxtTargetAmount())
            parser.AddParsedSubObject(Me.__BuildControl__control8())
            parser.AddParsedSubObject(Me.__BuildControltxtBonusPercent())
            parser.AddParsedSubObject(Me.__BuildControl__control9())
            parser.AddParsedSubObject(Me.__BuildControltxtFixedBonus())
            parser.AddParsedSubObject(Me.__BuildControl__control10())
            parser.AddParsedSubObject(Me.__BuildControlddlSalesPerson())
            parser.AddParsedSubObject(Me.__BuildControl__control11())
            parser.AddParsedSubObject(Me.__BuildControltxtStartDate())
            parser.AddParsedSubObject(Me.__BuildControl__control12())
            parser.AddParsedSubObject(Me.__BuildControltxtEndDate())
            parser.AddParsedSubObject(Me.__BuildControl__control13())
            parser.AddParsedSubObject(Me.__BuildControlchkApplyToAll())
            parser.AddParsedSubObject(Me.__BuildControl__control14())
            parser.AddParsedSubObject(Me.__BuildControlchkIsActive())
            parser.AddParsedSubObject(Me.__BuildControl__control15())
            parser.AddParsedSubObject(Me.__BuildControlbtnSave())
            parser.AddParsedSubObject(Me.__BuildControl__control16())
            parser.AddParsedSubObject(Me.__BuildControlbtnClear())
            parser.AddParsedSubObject(Me.__BuildControl__control17())
            parser.AddParsedSubObject(Me.__BuildControlgvTargets())
            parser.AddParsedSubObject(Me.__BuildControl__control32())
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As setup_bonustargetsetup_aspx)
            __ctrl.Title = "Bonus Target Setup"
            __ctrl.MasterPageFile = "~/MasterPages/Site.master"
            __ctrl.MaintainScrollPositionOnPostBack = True
            Me.InitializeCulture()
            Me.AddContentTemplate("TitleContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlBonusTargetTitle)))
            Me.AddContentTemplate("MainContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlBonusTargetMain)))
            Dim parser As IParserAccessor = __ctrl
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
            Return 1065383074
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
