Option Strict On
Option Explicit On

Imports System.Reflection
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class menusetup_investors_aspx
        Inherits Global.MenuSetup_Investors

        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object
        Private Shared __PageInspector_SetTraceDataMethod As MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        <DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/MenuSetup/Investors.aspx"
            If Not __initialized Then
                Dim dependencies(3) As String
                dependencies(0) = "~/MenuSetup/Investors.aspx"
                dependencies(1) = "~/MasterPages/Site.master"
                dependencies(2) = "~/MasterPages/Site.master.vb"
                dependencies(3) = "~/MenuSetup/Investors.aspx.vb"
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
            Dim literal As New LiteralControl(vbLf & "    Investors" & vbLf)
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 238, 15, True})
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
        Private Sub __BuildControlInvestorsTitle(ByVal __ctrl As Control)
            Dim literal As LiteralControl = Me.__BuildControl__control2()
            Dim accessor As IParserAccessor = __ctrl
            accessor.AddParsedSubObject(literal)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                "    <section class=""module-shell master-module-shell"">" & vbLf &
                "        <article class=""panel-card module-list master-module-list"">" & vbLf &
                "            <div class=""module-header"">" & vbLf &
                "                <div><h2>Existing investors</h2></div>" & vbLf &
                "                ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 351, 235, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnNew() As Button
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As Button
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                ctrl = New Button()
            End If
            btnNew = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnNew"
            ctrl.Text = "New investor"
            ctrl.CssClass = "button button-primary button-inline"
            ctrl.CausesValidation = False
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 586, 133, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                "            </div>" & vbLf &
                "            <div class=""master-search-row"">" & vbLf &
                "                <div class=""master-search-field"">" & vbLf &
                "                    <label for=""txtInvestorSearch"">Search investor</label>" & vbLf &
                "                    ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 719, 209, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtInvestorSearch() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As TextBox
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                ctrl = New TextBox()
            End If
            txtInvestorSearch = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtInvestorSearch"
            ctrl.CssClass = "text-input"
            ctrl.AutoPostBack = True
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 928, 95, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                "                </div>" & vbLf &
                "            </div>" & vbLf &
                vbLf &
                "            <div class=""grid-shell"">" & vbLf &
                "                ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1023, 97, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control8(ByVal __ctrl As TableItemStyle)
            __ctrl.CssClass = "setup-name-col"
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control9(ByVal __ctrl As TableItemStyle)
            __ctrl.CssClass = "master-name-cell setup-name-col"
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As BoundField
            Dim field As New BoundField()
            field.DataField = "Name"
            field.HeaderText = "Investor"
            Me.__BuildControl__control8(field.HeaderStyle)
            Me.__BuildControl__control9(field.ItemStyle)
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control11(ByVal __ctrl As TableItemStyle)
            __ctrl.CssClass = "setup-amount-col"
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control12(ByVal __ctrl As TableItemStyle)
            __ctrl.CssClass = "setup-amount-col"
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control10() As BoundField
            Dim field As New BoundField()
            field.DataField = "InvestmentAmount"
            field.HeaderText = "Investment"
            field.DataFormatString = "{0:N2}"
            Me.__BuildControl__control11(field.HeaderStyle)
            Me.__BuildControl__control12(field.ItemStyle)
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control14(ByVal __ctrl As TableItemStyle)
            __ctrl.CssClass = "setup-amount-col"
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control15(ByVal __ctrl As TableItemStyle)
            __ctrl.CssClass = "setup-amount-col"
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control13() As BoundField
            Dim field As New BoundField()
            field.DataField = "SharePercent"
            field.HeaderText = "Share %"
            field.DataFormatString = "{0:N2}"
            Me.__BuildControl__control14(field.HeaderStyle)
            Me.__BuildControl__control15(field.ItemStyle)
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control17(ByVal __ctrl As TableItemStyle)
            __ctrl.CssClass = "master-mobile-col"
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control18(ByVal __ctrl As TableItemStyle)
            __ctrl.CssClass = "master-mobile-col"
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control16() As BoundField
            Dim field As New BoundField()
            field.DataField = "MobileNo"
            field.HeaderText = "Mobile"
            Me.__BuildControl__control17(field.HeaderStyle)
            Me.__BuildControl__control18(field.ItemStyle)
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control20(ByVal __ctrl As TableItemStyle)
            __ctrl.CssClass = "inactive-col"
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control21(ByVal __ctrl As TableItemStyle)
            __ctrl.CssClass = "inactive-col"
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control19() As CheckBoxField
            Dim field As New CheckBoxField()
            field.DataField = "IsInactive"
            field.HeaderText = "Inactive"
            Me.__BuildControl__control20(field.HeaderStyle)
            Me.__BuildControl__control21(field.ItemStyle)
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control24() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                                ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2982, 33, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control25() As LinkButton
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As LinkButton
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(LinkButton)), LinkButton)
            Else
                ctrl = New LinkButton()
            End If
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnRowSelect"
            ctrl.CommandName = "Select"
            ctrl.CausesValidation = False
            ctrl.CssClass = "hidden-row-select"
            ctrl.TabIndex = -1S
            CType(ctrl, IAttributeAccessor).SetAttribute("aria-hidden", "true")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3015, 159, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control26() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3174, 29, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control23(ByVal __ctrl As Control)
            Dim accessor As IParserAccessor = __ctrl
            accessor.AddParsedSubObject(Me.__BuildControl__control24())
            accessor.AddParsedSubObject(Me.__BuildControl__control25())
            accessor.AddParsedSubObject(Me.__BuildControl__control26())
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control22() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control23), Nothing)
            field.HeaderStyle.CssClass = "hidden-grid-select"
            field.ItemStyle.CssClass = "hidden-grid-select"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control6(ByVal __ctrl As DataControlFieldCollection)
            __ctrl.Add(Me.__BuildControl__control7())
            __ctrl.Add(Me.__BuildControl__control10())
            __ctrl.Add(Me.__BuildControl__control13())
            __ctrl.Add(Me.__BuildControl__control16())
            __ctrl.Add(Me.__BuildControl__control19())
            __ctrl.Add(Me.__BuildControl__control22())
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlgvInvestors() As GridView
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As GridView
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(GridView)), GridView)
            Else
                ctrl = New GridView()
            End If
            gvInvestors = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "gvInvestors"
            ctrl.AutoGenerateColumns = False
            ctrl.CssClass = "data-grid compact-grid customer-master-grid data-grid-clickable setup-master-grid"
            ctrl.GridLines = GridLines.None
            ctrl.DataKeyNames = New String() {"AccountId"}
            ctrl.EmptyDataText = "No investors found yet."
            Me.__BuildControl__control6(ctrl.Columns)
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1120, 2206, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control27() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                "            </div>" & vbLf &
                "        </article>" & vbLf &
                vbLf &
                "        <article class=""panel-card module-form customer-editor-card master-editor-card"">" & vbLf &
                "            <div class=""module-header"">" & vbLf &
                "                <div><h2>Investor details</h2></div>" & vbLf &
                "            </div>" & vbLf &
                vbLf &
                "            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3326, 254, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlValidationSummary1() As ValidationSummary
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As ValidationSummary
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(ValidationSummary)), ValidationSummary)
            Else
                ctrl = New ValidationSummary()
            End If
            ValidationSummary1 = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ValidationSummary1"
            ctrl.CssClass = "validation-summary"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3580, 94, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control28() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3674, 13, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllblMessage() As Label
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As Label
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                ctrl = New Label()
            End If
            lblMessage = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblMessage"
            ctrl.CssClass = "status-message"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3687, 70, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control29() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3757, 13, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlhfInvestorId() As HiddenField
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As HiddenField
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HiddenField)), HiddenField)
            Else
                ctrl = New HiddenField()
            End If
            hfInvestorId = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "hfInvestorId"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3770, 52, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control30() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                vbLf &
                "            <div class=""master-editor-sections"">" & vbLf &
                "                <section class=""master-editor-section"">" & vbLf &
                "                    <div class=""master-editor-section-title"">" & vbLf &
                "                        <span class=""eyebrow"">Identity</span>" & vbLf &
                "                        <h3>Investor profile</h3>" & vbLf &
                "                    </div>" & vbLf &
                "                    <div class=""form-grid master-editor-grid master-editor-grid-wide"">" & vbLf &
                "                        <div class=""form-span-2"">" & vbLf &
                "                            <label for=""txtName"">Investor name</label>" & vbLf &
                "                            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3822, 544, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtName() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As TextBox
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                ctrl = New TextBox()
            End If
            txtName = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtName"
            ctrl.CssClass = "text-input"
            ctrl.MaxLength = 200
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4366, 81, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control31() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4447, 29, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlrfvName() As RequiredFieldValidator
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As RequiredFieldValidator
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(RequiredFieldValidator)), RequiredFieldValidator)
            Else
                ctrl = New RequiredFieldValidator()
            End If
            rfvName = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "rfvName"
            ctrl.ControlToValidate = "txtName"
            ctrl.ErrorMessage = "Investor name is required."
            ctrl.Display = ValidatorDisplay.Dynamic
            ctrl.CssClass = "field-error"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4476, 169, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control32() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                "                        </div>" & vbLf &
                "                        <div>" & vbLf &
                "                            <label for=""txtPhone"">Phone no.</label>" & vbLf &
                "                            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4645, 158, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtPhone() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As TextBox
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                ctrl = New TextBox()
            End If
            txtPhone = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtPhone"
            ctrl.CssClass = "text-input"
            ctrl.MaxLength = 100
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4803, 82, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control33() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                "                        </div>" & vbLf &
                "                        <div>" & vbLf &
                "                            <label for=""txtMobile"">Mobile no.</label>" & vbLf &
                "                            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4885, 160, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtMobile() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As TextBox
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                ctrl = New TextBox()
            End If
            txtMobile = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtMobile"
            ctrl.CssClass = "text-input"
            ctrl.MaxLength = 100
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5045, 83, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control34() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                "                        </div>" & vbLf &
                "                        <div class=""form-span-2"">" & vbLf &
                "                            <label for=""txtAddress"">Address</label>" & vbLf &
                "                            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 5128, 178, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtAddress() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As TextBox
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                ctrl = New TextBox()
            End If
            txtAddress = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtAddress"
            ctrl.CssClass = "text-input"
            ctrl.TextMode = TextBoxMode.MultiLine
            ctrl.Rows = 3
            ctrl.MaxLength = 500
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5306, 114, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control35() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                "                        </div>" & vbLf &
                "                    </div>" & vbLf &
                "                </section>" & vbLf &
                "                <section class=""master-editor-section"">" & vbLf &
                "                    <div class=""master-editor-section-title"">" & vbLf &
                "                        <span class=""eyebrow"">Investment</span>" & vbLf &
                "                        <h3>Opening and status</h3>" & vbLf &
                "                    </div>" & vbLf &
                "                    <div class=""form-grid master-editor-grid"">" & vbLf &
                "                        <div>" & vbLf &
                "                            <label for=""txtInvestmentAmount"">Investment amount</label>" & vbLf &
                "                            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 5420, 555, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtInvestmentAmount() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As TextBox
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                ctrl = New TextBox()
            End If
            txtInvestmentAmount = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtInvestmentAmount"
            ctrl.CssClass = "text-input"
            ctrl.Text = "0.00"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5975, 89, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control36() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                "                        </div>" & vbLf &
                "                        <div>" & vbLf &
                "                            <label>Balance side</label>" & vbLf &
                "                            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 6064, 146, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control38() As ListItem
            Dim item As New ListItem()
            item.Value = "Dr"
            item.Selected = True
            item.Text = "Dr"
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control39() As ListItem
            Dim item As New ListItem()
            item.Value = "Cr"
            item.Text = "Cr"
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control37(ByVal __ctrl As ListItemCollection)
            __ctrl.Add(Me.__BuildControl__control38())
            __ctrl.Add(Me.__BuildControl__control39())
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlrblBalanceSide() As RadioButtonList
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As RadioButtonList
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(RadioButtonList)), RadioButtonList)
            Else
                ctrl = New RadioButtonList()
            End If
            rblBalanceSide = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "rblBalanceSide"
            ctrl.RepeatDirection = RepeatDirection.Horizontal
            ctrl.CssClass = "radio-list"
            Me.__BuildControl__control37(ctrl.Items)
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 6210, 324, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control40() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                "                        </div>" & vbLf &
                "                        <div class=""form-span-2"">" & vbLf &
                "                            <label class=""checkbox-row"">" & vbLf &
                "                                ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 6534, 171, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlchkInactive() As CheckBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As CheckBox
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(CheckBox)), CheckBox)
            Else
                ctrl = New CheckBox()
            End If
            chkInactive = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "chkInactive"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 6705, 48, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control41() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                "                                <span>Mark this investor as inactive</span>" & vbLf &
                "                            </label>" & vbLf &
                "                        </div>" & vbLf &
                "                    </div>" & vbLf &
                "                </section>" & vbLf &
                "            </div>" & vbLf &
                vbLf &
                "            <div class=""action-row"">" & vbLf &
                "                ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 6753, 272, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnSave() As Button
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As Button
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                ctrl = New Button()
            End If
            btnSave = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnSave"
            ctrl.Text = "Save investor"
            ctrl.CssClass = "button button-primary button-inline"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 7025, 110, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control42() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 7135, 17, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnClear() As Button
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As Button
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                ctrl = New Button()
            End If
            btnClear = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnClear"
            ctrl.Text = "Clear"
            ctrl.CssClass = "button button-secondary button-inline"
            ctrl.CausesValidation = False
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 7152, 130, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control43() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 7282, 17, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnDelete() As Button
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As Button
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                ctrl = New Button()
            End If
            btnDelete = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnDelete"
            ctrl.Text = "Delete"
            ctrl.CssClass = "button button-danger button-inline"
            ctrl.CausesValidation = False
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 7299, 129, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control44() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                "            </div>" & vbLf &
                "        </article>" & vbLf &
                "    </section>" & vbLf)
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 7428, 54, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlInvestorsMain(ByVal __ctrl As Control)
            Dim accessor As IParserAccessor = __ctrl
            accessor.AddParsedSubObject(Me.__BuildControl__control3())
            accessor.AddParsedSubObject(Me.__BuildControlbtnNew())
            accessor.AddParsedSubObject(Me.__BuildControl__control4())
            accessor.AddParsedSubObject(Me.__BuildControltxtInvestorSearch())
            accessor.AddParsedSubObject(Me.__BuildControl__control5())
            accessor.AddParsedSubObject(Me.__BuildControlgvInvestors())
            accessor.AddParsedSubObject(Me.__BuildControl__control27())
            accessor.AddParsedSubObject(Me.__BuildControlValidationSummary1())
            accessor.AddParsedSubObject(Me.__BuildControl__control28())
            accessor.AddParsedSubObject(Me.__BuildControllblMessage())
            accessor.AddParsedSubObject(Me.__BuildControl__control29())
            accessor.AddParsedSubObject(Me.__BuildControlhfInvestorId())
            accessor.AddParsedSubObject(Me.__BuildControl__control30())
            accessor.AddParsedSubObject(Me.__BuildControltxtName())
            accessor.AddParsedSubObject(Me.__BuildControl__control31())
            accessor.AddParsedSubObject(Me.__BuildControlrfvName())
            accessor.AddParsedSubObject(Me.__BuildControl__control32())
            accessor.AddParsedSubObject(Me.__BuildControltxtPhone())
            accessor.AddParsedSubObject(Me.__BuildControl__control33())
            accessor.AddParsedSubObject(Me.__BuildControltxtMobile())
            accessor.AddParsedSubObject(Me.__BuildControl__control34())
            accessor.AddParsedSubObject(Me.__BuildControltxtAddress())
            accessor.AddParsedSubObject(Me.__BuildControl__control35())
            accessor.AddParsedSubObject(Me.__BuildControltxtInvestmentAmount())
            accessor.AddParsedSubObject(Me.__BuildControl__control36())
            accessor.AddParsedSubObject(Me.__BuildControlrblBalanceSide())
            accessor.AddParsedSubObject(Me.__BuildControl__control40())
            accessor.AddParsedSubObject(Me.__BuildControlchkInactive())
            accessor.AddParsedSubObject(Me.__BuildControl__control41())
            accessor.AddParsedSubObject(Me.__BuildControlbtnSave())
            accessor.AddParsedSubObject(Me.__BuildControl__control42())
            accessor.AddParsedSubObject(Me.__BuildControlbtnClear())
            accessor.AddParsedSubObject(Me.__BuildControl__control43())
            accessor.AddParsedSubObject(Me.__BuildControlbtnDelete())
            accessor.AddParsedSubObject(Me.__BuildControl__control44())
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As menusetup_investors_aspx)
            __ctrl.MasterPageFile = "~/MasterPages/Site.master"
            Me.InitializeCulture()
            Me.AddContentTemplate("TitleContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlInvestorsTitle)))
            Me.AddContentTemplate("MainContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlInvestorsMain)))
            Dim accessor As IParserAccessor = __ctrl
            accessor.AddParsedSubObject(New LiteralControl(vbLf & vbLf))
            accessor.AddParsedSubObject(New LiteralControl(vbLf))
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.__BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
            Me.Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -1463307018
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
