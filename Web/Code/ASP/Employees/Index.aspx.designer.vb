Option Strict On
Option Explicit On

Imports System.Reflection
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class employees_index_aspx
    Inherits Global.Employees_Index

    Private Shared __initialized As Boolean
    Private Shared __fileDependencies As Object
    Private Shared __PageInspector_SetTraceDataMethod As MethodInfo = __PageInspector_LoadHelper("SetTraceData")

    <DebuggerNonUserCode()>
    Public Sub New()
        Me.AppRelativeVirtualPath = "~/Employees/Index.aspx"
        If Not __initialized Then
            Dim dependencies(3) As String
            dependencies(0) = "~/Employees/Index.aspx"
            dependencies(1) = "~/MasterPages/Site.master"
            dependencies(2) = "~/MasterPages/Site.master.vb"
            dependencies(3) = "~/Employees/Index.aspx.vb"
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
        Dim lit As New LiteralControl(vbLf & "    Employees" & vbLf)
        lit.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {lit, Nothing, 224, 15, True})
        Return lit
    End Function

    Private Shared Function __PageInspector_LoadHelper(helperName As String) As MethodInfo
        Dim helperType As Type = Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=17.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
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

    <DebuggerNonUserCode()>
    Private Sub __BuildControlContent1(__ctrl As Control)
        Dim lit2 As LiteralControl = __BuildControl__control2()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(lit2)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control3() As LiteralControl
        Dim lit As New LiteralControl(vbLf & "    <section class=""module-shell master-module-shell"">" & vbLf & "        <article class=""panel-card module-list master-module-list"">" & vbLf & "            <div class=""module-header""><div><h2>Existing employees</h2></div>")
        lit.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {lit, Nothing, 332, 201, True})
        Return lit
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnNew() As Button
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctl As Button
        If activator IsNot Nothing Then
            ctl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
        Else
            ctl = New Button()
        End If
        btnNew = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "btnNew"
        ctl.Text = "New employee"
        ctl.CssClass = "button button-primary button-inline"
        ctl.CausesValidation = False
        Me.__PageInspector_SetTraceData(New Object() {ctl, Nothing, 533, 133, False})
        Return ctl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control4() As LiteralControl
        Dim lit As New LiteralControl("</div>" & vbLf & "            <div class=""master-search-row"">" & vbLf & "                <div class=""master-search-field"">" & vbLf & "                    <label for=""txtEmployeeSearch"">Search employee</label>" & vbLf & "                    ")
        lit.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {lit, Nothing, 666, 196, True})
        Return lit
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtEmployeeSearch() As TextBox
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctl As TextBox
        If activator IsNot Nothing Then
            ctl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
        Else
            ctl = New TextBox()
        End If
        txtEmployeeSearch = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "txtEmployeeSearch"
        ctl.CssClass = "text-input"
        ctl.AutoPostBack = True
        Me.__PageInspector_SetTraceData(New Object() {ctl, Nothing, 862, 95, False})
        Return ctl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control5() As LiteralControl
        Dim lit As New LiteralControl(vbLf & "                </div>" & vbLf & "            </div>" & vbLf & "            <div class=""grid-shell"">")
        lit.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {lit, Nothing, 957, 79, True})
        Return lit
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control8(__ctrl As TableItemStyle)
        __ctrl.CssClass = "master-name-col"
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control9(__ctrl As TableItemStyle)
        __ctrl.CssClass = "master-name-cell master-name-col"
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control7() As BoundField
        Dim field As New BoundField()
        field.DataField = "Name"
        field.HeaderText = "Employee"
        __BuildControl__control8(field.HeaderStyle)
        __BuildControl__control9(field.ItemStyle)
        Return field
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control11(__ctrl As TableItemStyle)
        __ctrl.CssClass = "employee-category-col"
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control12(__ctrl As TableItemStyle)
        __ctrl.CssClass = "employee-category-col"
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control10() As BoundField
        Dim field As New BoundField()
        field.DataField = "EmployeeCategory"
        field.HeaderText = "Category"
        __BuildControl__control11(field.HeaderStyle)
        __BuildControl__control12(field.ItemStyle)
        Return field
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control14(__ctrl As TableItemStyle)
        __ctrl.CssClass = "master-mobile-col"
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control15(__ctrl As TableItemStyle)
        __ctrl.CssClass = "master-mobile-col"
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control13() As BoundField
        Dim field As New BoundField()
        field.DataField = "MobileNo"
        field.HeaderText = "Mobile"
        __BuildControl__control14(field.HeaderStyle)
        __BuildControl__control15(field.ItemStyle)
        Return field
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control17(__ctrl As TableItemStyle)
        __ctrl.CssClass = "inactive-col"
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control18(__ctrl As TableItemStyle)
        __ctrl.CssClass = "inactive-col"
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control16() As CheckBoxField
        Dim field As New CheckBoxField()
        field.DataField = "IsInactive"
        field.HeaderText = "Inactive"
        __BuildControl__control17(field.HeaderStyle)
        __BuildControl__control18(field.ItemStyle)
        Return field
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control21() As LinkButton
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctl As LinkButton
        If activator IsNot Nothing Then
            ctl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(LinkButton)), LinkButton)
        Else
            ctl = New LinkButton()
        End If
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "btnRowSelect"
        ctl.CommandName = "Select"
        ctl.CausesValidation = False
        ctl.CssClass = "hidden-row-select"
        ctl.TabIndex = -1S
        CType(ctl, IAttributeAccessor).SetAttribute("aria-hidden", "true")
        Me.__PageInspector_SetTraceData(New Object() {ctl, Nothing, 2060, 159, False})
        Return ctl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control20(__ctrl As Control)
        Dim rowSelectCtl As LinkButton = __BuildControl__control21()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(rowSelectCtl)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control19() As TemplateField
        Dim field As New TemplateField()
        field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control20), Nothing)
        field.HeaderStyle.CssClass = "hidden-grid-select"
        field.ItemStyle.CssClass = "hidden-grid-select"
        Return field
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control6(__ctrl As DataControlFieldCollection)
        Dim nameField As BoundField = __BuildControl__control7()
        __ctrl.Add(nameField)
        Dim categoryField As BoundField = __BuildControl__control10()
        __ctrl.Add(categoryField)
        Dim mobileField As BoundField = __BuildControl__control13()
        __ctrl.Add(mobileField)
        Dim inactiveField As CheckBoxField = __BuildControl__control16()
        __ctrl.Add(inactiveField)
        Dim selectField As TemplateField = __BuildControl__control19()
        __ctrl.Add(selectField)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlgvEmployees() As GridView
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctl As GridView
        If activator IsNot Nothing Then
            ctl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(GridView)), GridView)
        Else
            ctl = New GridView()
        End If
        gvEmployees = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "gvEmployees"
        ctl.AutoGenerateColumns = False
        ctl.CssClass = "data-grid compact-grid employee-master-grid data-grid-clickable"
        ctl.GridLines = GridLines.None
        Dim keyNames(0) As String
        keyNames(0) = "AccountId"
        ctl.DataKeyNames = keyNames
        ctl.EmptyDataText = "No employees found yet."
        __BuildControl__control6(ctl.Columns)
        Me.__PageInspector_SetTraceData(New Object() {ctl, Nothing, 1036, 1243, False})
        Return ctl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control22() As LiteralControl
        Dim lit As New LiteralControl("</div>" & vbLf & "        </article>" & vbLf & "        <article class=""panel-card module-form customer-editor-card master-editor-card"">" & vbLf & "            <div class=""module-header""><div><h2>Employee details</h2></div></div>" & vbLf & "            ")
        lit.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {lit, Nothing, 2279, 209, True})
        Return lit
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlValidationSummary1() As ValidationSummary
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctl As ValidationSummary
        If activator IsNot Nothing Then
            ctl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(ValidationSummary)), ValidationSummary)
        Else
            ctl = New ValidationSummary()
        End If
        ValidationSummary1 = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "ValidationSummary1"
        ctl.CssClass = "validation-summary"
        Me.__PageInspector_SetTraceData(New Object() {ctl, Nothing, 2488, 94, False})
        Return ctl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control23() As LiteralControl
        Dim lit As New LiteralControl(vbLf & "            ")
        lit.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {lit, Nothing, 2582, 13, True})
        Return lit
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblMessage() As Label
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctl As Label
        If activator IsNot Nothing Then
            ctl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
        Else
            ctl = New Label()
        End If
        lblMessage = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "lblMessage"
        ctl.CssClass = "status-message"
        Me.__PageInspector_SetTraceData(New Object() {ctl, Nothing, 2595, 70, False})
        Return ctl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control24() As LiteralControl
        Dim lit As New LiteralControl(vbLf & "            ")
        lit.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {lit, Nothing, 2665, 13, True})
        Return lit
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhfEmployeeId() As HiddenField
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctl As HiddenField
        If activator IsNot Nothing Then
            ctl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HiddenField)), HiddenField)
        Else
            ctl = New HiddenField()
        End If
        hfEmployeeId = ctl
        ctl.TemplateControl = Me
        ctl.ID = "hfEmployeeId"
        Me.__PageInspector_SetTraceData(New Object() {ctl, Nothing, 2678, 52, False})
        Return ctl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control25() As LiteralControl
        Dim lit As New LiteralControl(vbLf & "            <div class=""master-editor-sections"">" & vbLf & "                <section class=""master-editor-section"">" & vbLf & "                    <div class=""master-editor-section-title"">" & vbLf & "                        <span class=""eyebrow"">Identity</span>" & vbLf & "                        <h3>Employee profile</h3>" & vbLf & "                    </div>" & vbLf & "                    <div class=""form-grid master-editor-grid master-editor-grid-wide"">" & vbLf & "                        <div class=""form-span-2""><label for=""txtName"">Employee name</label>")
        lit.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {lit, Nothing, 2730, 485, True})
        Return lit
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtName() As TextBox
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctl As TextBox
        If activator IsNot Nothing Then
            ctl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
        Else
            ctl = New TextBox()
        End If
        txtName = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "txtName"
        ctl.CssClass = "text-input"
        ctl.MaxLength = 200
        Me.__PageInspector_SetTraceData(New Object() {ctl, Nothing, 3215, 81, False})
        Return ctl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlrfvName() As RequiredFieldValidator
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctl As RequiredFieldValidator
        If activator IsNot Nothing Then
            ctl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(RequiredFieldValidator)), RequiredFieldValidator)
        Else
            ctl = New RequiredFieldValidator()
        End If
        rfvName = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "rfvName"
        ctl.ControlToValidate = "txtName"
        ctl.ErrorMessage = "Employee name is required."
        ctl.Display = ValidatorDisplay.Dynamic
        ctl.CssClass = "field-error"
        Me.__PageInspector_SetTraceData(New Object() {ctl, Nothing, 3296, 169, False})
        Return ctl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control26() As LiteralControl
        Dim lit As New LiteralControl("</div>" & vbLf & "                        <div><label for=""txtContactPerson"">Contact person</label>")
        lit.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {lit, Nothing, 3465, 88, True})
        Return lit
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtContactPerson() As TextBox
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctl As TextBox
        If activator IsNot Nothing Then
            ctl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
        Else
            ctl = New TextBox()
        End If
        txtContactPerson = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "txtContactPerson"
        ctl.CssClass = "text-input"
        ctl.MaxLength = 200
        Me.__PageInspector_SetTraceData(New Object() {ctl, Nothing, 3553, 90, False})
        Return ctl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control27() As LiteralControl
        Dim lit As New LiteralControl("</div>" & vbLf & "                        <div><label for=""txtContactNo"">Contact no.</label>")
        lit.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {lit, Nothing, 3643, 81, True})
        Return lit
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtContactNo() As TextBox
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctl As TextBox
        If activator IsNot Nothing Then
            ctl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
        Else
            ctl = New TextBox()
        End If
        txtContactNo = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "txtContactNo"
        ctl.CssClass = "text-input"
        ctl.MaxLength = 100
        Me.__PageInspector_SetTraceData(New Object() {ctl, Nothing, 3724, 86, False})
        Return ctl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control28() As LiteralControl
        Dim lit As New LiteralControl("</div>" & vbLf & "                        <div><label for=""txtCnic"">SSN</label>")
        lit.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {lit, Nothing, 3810, 68, True})
        Return lit
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtCnic() As TextBox
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctl As TextBox
        If activator IsNot Nothing Then
            ctl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
        Else
            ctl = New TextBox()
        End If
        txtCnic = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "txtCnic"
        ctl.CssClass = "text-input"
        ctl.MaxLength = 100
        Me.__PageInspector_SetTraceData(New Object() {ctl, Nothing, 3878, 81, False})
        Return ctl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control29() As LiteralControl
        Dim lit As New LiteralControl("</div>" & vbLf & "                        <div><label for=""ddlEmployeeCategory"">Category</label>")
        lit.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {lit, Nothing, 3959, 85, True})
        Return lit
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlddlEmployeeCategory() As DropDownList
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctl As DropDownList
        If activator IsNot Nothing Then
            ctl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(DropDownList)), DropDownList)
        Else
            ctl = New DropDownList()
        End If
        ddlEmployeeCategory = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "ddlEmployeeCategory"
        ctl.CssClass = "text-input dropdown-input"
        Me.__PageInspector_SetTraceData(New Object() {ctl, Nothing, 4044, 97, False})
        Return ctl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlrfvEmployeeCategory() As RequiredFieldValidator
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctl As RequiredFieldValidator
        If activator IsNot Nothing Then
            ctl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(RequiredFieldValidator)), RequiredFieldValidator)
        Else
            ctl = New RequiredFieldValidator()
        End If
        rfvEmployeeCategory = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "rfvEmployeeCategory"
        ctl.ControlToValidate = "ddlEmployeeCategory"
        ctl.InitialValue = ""
        ctl.ErrorMessage = "Employee category is required."
        ctl.Display = ValidatorDisplay.Dynamic
        ctl.CssClass = "field-error"
        Me.__PageInspector_SetTraceData(New Object() {ctl, Nothing, 4141, 213, False})
        Return ctl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control30() As LiteralControl
        Dim lit As New LiteralControl("</div>" & vbLf & "                    </div>" & vbLf & "                </section>" & vbLf & "                <section class=""master-editor-section"">" & vbLf & "                    <div class=""master-editor-section-title"">" & vbLf & "                        <span class=""eyebrow"">Contact</span>" & vbLf & "                        <h3>Phone, email, and address</h3>" & vbLf & "                    </div>" & vbLf & "                    <div class=""form-grid master-editor-grid master-editor-grid-wide"">" & vbLf & "                        <div><label for=""txtPhone"">Phone no.</label>")
        lit.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {lit, Nothing, 4354, 481, True})
        Return lit
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtPhone() As TextBox
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctl As TextBox
        If activator IsNot Nothing Then
            ctl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
        Else
            ctl = New TextBox()
        End If
        txtPhone = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "txtPhone"
        ctl.CssClass = "text-input"
        ctl.MaxLength = 100
        Me.__PageInspector_SetTraceData(New Object() {ctl, Nothing, 4835, 82, False})
        Return ctl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control31() As LiteralControl
        Dim lit As New LiteralControl("</div>" & vbLf & "                        <div><label for=""txtMobile"">Mobile no.</label>")
        lit.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {lit, Nothing, 4917, 77, True})
        Return lit
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtMobile() As TextBox
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctl As TextBox
        If activator IsNot Nothing Then
            ctl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
        Else
            ctl = New TextBox()
        End If
        txtMobile = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "txtMobile"
        ctl.CssClass = "text-input"
        ctl.MaxLength = 100
        Me.__PageInspector_SetTraceData(New Object() {ctl, Nothing, 4994, 83, False})
        Return ctl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control32() As LiteralControl
        Dim lit As New LiteralControl("</div>" & vbLf & "                        <div><label for=""txtEmailAddress"">Email address</label>")
        lit.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {lit, Nothing, 5077, 86, True})
        Return lit
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtEmailAddress() As TextBox
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctl As TextBox
        If activator IsNot Nothing Then
            ctl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
        Else
            ctl = New TextBox()
        End If
        txtEmailAddress = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "txtEmailAddress"
        ctl.CssClass = "text-input"
        ctl.MaxLength = 200
        Me.__PageInspector_SetTraceData(New Object() {ctl, Nothing, 5163, 89, False})
        Return ctl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlrevEmailAddress() As RegularExpressionValidator
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctl As RegularExpressionValidator
        If activator IsNot Nothing Then
            ctl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(RegularExpressionValidator)), RegularExpressionValidator)
        Else
            ctl = New RegularExpressionValidator()
        End If
        revEmailAddress = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "revEmailAddress"
        ctl.ControlToValidate = "txtEmailAddress"
        ctl.ValidationExpression = "^$|^[^@\s]+@[^@\s]+\.[^@\s]+$"
        ctl.ErrorMessage = "Enter a valid email address."
        ctl.Display = ValidatorDisplay.Dynamic
        ctl.CssClass = "field-validation-error"
        Me.__PageInspector_SetTraceData(New Object() {ctl, Nothing, 5252, 255, False})
        Return ctl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control33() As LiteralControl
        Dim lit As New LiteralControl("</div>" & vbLf & "                        <div class=""form-span-2""><label for=""txtAddress"">Address</label>")
        lit.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {lit, Nothing, 5507, 95, True})
        Return lit
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtAddress() As TextBox
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctl As TextBox
        If activator IsNot Nothing Then
            ctl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
        Else
            ctl = New TextBox()
        End If
        txtAddress = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "txtAddress"
        ctl.CssClass = "text-input"
        ctl.TextMode = TextBoxMode.MultiLine
        ctl.Rows = 3
        ctl.MaxLength = 500
        Me.__PageInspector_SetTraceData(New Object() {ctl, Nothing, 5602, 114, False})
        Return ctl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control34() As LiteralControl
        Dim lit As New LiteralControl("</div>" & vbLf & "                    </div>" & vbLf & "                </section>" & vbLf & "                <section class=""master-editor-section"">" & vbLf & "                    <div class=""master-editor-section-title"">" & vbLf & "                        <span class=""eyebrow"">Pay & Status</span>" & vbLf & "                        <h3>Opening balance and allowances</h3>" & vbLf & "                    </div>" & vbLf & "                    <div class=""form-grid master-editor-grid master-editor-grid-wide"">" & vbLf & "                        <div><label for=""txtOpeningBalance"">Opening balance</label>")
        lit.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {lit, Nothing, 5716, 506, True})
        Return lit
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtOpeningBalance() As TextBox
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctl As TextBox
        If activator IsNot Nothing Then
            ctl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
        Else
            ctl = New TextBox()
        End If
        txtOpeningBalance = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "txtOpeningBalance"
        ctl.CssClass = "text-input"
        ctl.Text = "0.00"
        Me.__PageInspector_SetTraceData(New Object() {ctl, Nothing, 6222, 87, False})
        Return ctl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control35() As LiteralControl
        Dim lit As New LiteralControl("</div>" & vbLf & "                        <div><label>Balance side</label>")
        lit.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {lit, Nothing, 6309, 63, True})
        Return lit
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control37() As ListItem
        Dim entry As New ListItem()
        entry.Value = "Dr"
        entry.Selected = True
        entry.Text = "Dr"
        Return entry
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control38() As ListItem
        Dim entry As New ListItem()
        entry.Value = "Cr"
        entry.Text = "Cr"
        Return entry
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control36(__ctrl As ListItemCollection)
        Dim debitItem As ListItem = __BuildControl__control37()
        __ctrl.Add(debitItem)
        Dim creditItem As ListItem = __BuildControl__control38()
        __ctrl.Add(creditItem)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlrblBalanceSide() As RadioButtonList
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctl As RadioButtonList
        If activator IsNot Nothing Then
            ctl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(RadioButtonList)), RadioButtonList)
        Else
            ctl = New RadioButtonList()
        End If
        rblBalanceSide = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "rblBalanceSide"
        ctl.RepeatDirection = RepeatDirection.Horizontal
        ctl.CssClass = "radio-list"
        __BuildControl__control36(ctl.Items)
        Me.__PageInspector_SetTraceData(New Object() {ctl, Nothing, 6372, 229, False})
        Return ctl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control39() As LiteralControl
        Dim lit As New LiteralControl("</div>" & vbLf & "                        <div><label for=""txtBasicSalary"">Basic salary</label>")
        lit.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {lit, Nothing, 6601, 84, True})
        Return lit
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtBasicSalary() As TextBox
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctl As TextBox
        If activator IsNot Nothing Then
            ctl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
        Else
            ctl = New TextBox()
        End If
        txtBasicSalary = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "txtBasicSalary"
        ctl.CssClass = "text-input"
        ctl.Text = "0.00"
        Me.__PageInspector_SetTraceData(New Object() {ctl, Nothing, 6685, 84, False})
        Return ctl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control40() As LiteralControl
        Dim lit As New LiteralControl("</div>" & vbLf & "                        <div><label for=""txtFuelAllowance"">Fuel allowance</label>")
        lit.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {lit, Nothing, 6769, 88, True})
        Return lit
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtFuelAllowance() As TextBox
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctl As TextBox
        If activator IsNot Nothing Then
            ctl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
        Else
            ctl = New TextBox()
        End If
        txtFuelAllowance = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "txtFuelAllowance"
        ctl.CssClass = "text-input"
        ctl.Text = "0.00"
        Me.__PageInspector_SetTraceData(New Object() {ctl, Nothing, 6857, 86, False})
        Return ctl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control41() As LiteralControl
        Dim lit As New LiteralControl("</div>" & vbLf & "                        <div><label for=""txtMobileAllowance"">Mobile allowance</label>")
        lit.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {lit, Nothing, 6943, 92, True})
        Return lit
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtMobileAllowance() As TextBox
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctl As TextBox
        If activator IsNot Nothing Then
            ctl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
        Else
            ctl = New TextBox()
        End If
        txtMobileAllowance = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "txtMobileAllowance"
        ctl.CssClass = "text-input"
        ctl.Text = "0.00"
        Me.__PageInspector_SetTraceData(New Object() {ctl, Nothing, 7035, 88, False})
        Return ctl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control42() As LiteralControl
        Dim lit As New LiteralControl("</div>" & vbLf & "                        <div class=""form-span-2""><label class=""checkbox-row"">")
        lit.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {lit, Nothing, 7123, 84, True})
        Return lit
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlchkInactive() As CheckBox
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctl As CheckBox
        If activator IsNot Nothing Then
            ctl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(CheckBox)), CheckBox)
        Else
            ctl = New CheckBox()
        End If
        chkInactive = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "chkInactive"
        Me.__PageInspector_SetTraceData(New Object() {ctl, Nothing, 7207, 48, False})
        Return ctl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control43() As LiteralControl
        Dim lit As New LiteralControl("<span>Mark this employee as inactive</span></label></div>" & vbLf & "                    </div>" & vbLf & "                </section>" & vbLf & "            </div>" & vbLf & "            <div class=""action-row"">")
        lit.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {lit, Nothing, 7255, 167, True})
        Return lit
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnSave() As Button
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctl As Button
        If activator IsNot Nothing Then
            ctl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
        Else
            ctl = New Button()
        End If
        btnSave = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "btnSave"
        ctl.Text = "Save employee"
        ctl.CssClass = "button button-primary button-inline"
        Me.__PageInspector_SetTraceData(New Object() {ctl, Nothing, 7422, 110, False})
        Return ctl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnClear() As Button
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctl As Button
        If activator IsNot Nothing Then
            ctl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
        Else
            ctl = New Button()
        End If
        btnClear = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "btnClear"
        ctl.Text = "Clear"
        ctl.CssClass = "button button-secondary button-inline"
        ctl.CausesValidation = False
        Me.__PageInspector_SetTraceData(New Object() {ctl, Nothing, 7532, 130, False})
        Return ctl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnDelete() As Button
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctl As Button
        If activator IsNot Nothing Then
            ctl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
        Else
            ctl = New Button()
        End If
        btnDelete = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "btnDelete"
        ctl.Text = "Delete"
        ctl.CssClass = "button button-danger button-inline"
        ctl.CausesValidation = False
        Me.__PageInspector_SetTraceData(New Object() {ctl, Nothing, 7662, 129, False})
        Return ctl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control44() As LiteralControl
        Dim lit As New LiteralControl("</div>" & vbLf & "        </article>" & vbLf & "    </section>" & vbLf)
        lit.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {lit, Nothing, 7791, 41, True})
        Return lit
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControlContent2(__ctrl As Control)
        Dim lit3 As LiteralControl = __BuildControl__control3()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(lit3)
        Dim btnNewCtl As Button = __BuildControlbtnNew()
        parser.AddParsedSubObject(btnNewCtl)
        Dim lit4 As LiteralControl = __BuildControl__control4()
        parser.AddParsedSubObject(lit4)
        Dim searchCtl As TextBox = __BuildControltxtEmployeeSearch()
        parser.AddParsedSubObject(searchCtl)
        Dim lit5 As LiteralControl = __BuildControl__control5()
        parser.AddParsedSubObject(lit5)
        Dim gridCtl As GridView = __BuildControlgvEmployees()
        parser.AddParsedSubObject(gridCtl)
        Dim lit22 As LiteralControl = __BuildControl__control22()
        parser.AddParsedSubObject(lit22)
        Dim summaryCtl As ValidationSummary = __BuildControlValidationSummary1()
        parser.AddParsedSubObject(summaryCtl)
        Dim lit23 As LiteralControl = __BuildControl__control23()
        parser.AddParsedSubObject(lit23)
        Dim messageCtl As Label = __BuildControllblMessage()
        parser.AddParsedSubObject(messageCtl)
        Dim lit24 As LiteralControl = __BuildControl__control24()
        parser.AddParsedSubObject(lit24)
        Dim employeeIdCtl As HiddenField = __BuildControlhfEmployeeId()
        parser.AddParsedSubObject(employeeIdCtl)
        Dim lit25 As LiteralControl = __BuildControl__control25()
        parser.AddParsedSubObject(lit25)
        Dim nameCtl As TextBox = __BuildControltxtName()
        parser.AddParsedSubObject(nameCtl)
        Dim nameValidatorCtl As RequiredFieldValidator = __BuildControlrfvName()
        parser.AddParsedSubObject(nameValidatorCtl)
        Dim lit26 As LiteralControl = __BuildControl__control26()
        parser.AddParsedSubObject(lit26)
        Dim contactPersonCtl As TextBox = __BuildControltxtContactPerson()
        parser.AddParsedSubObject(contactPersonCtl)
        Dim lit27 As LiteralControl = __BuildControl__control27()
        parser.AddParsedSubObject(lit27)
        Dim contactNoCtl As TextBox = __BuildControltxtContactNo()
        parser.AddParsedSubObject(contactNoCtl)
        Dim lit28 As LiteralControl = __BuildControl__control28()
        parser.AddParsedSubObject(lit28)
        Dim cnicCtl As TextBox = __BuildControltxtCnic()
        parser.AddParsedSubObject(cnicCtl)
        Dim lit29 As LiteralControl = __BuildControl__control29()
        parser.AddParsedSubObject(lit29)
        Dim categoryCtl As DropDownList = __BuildControlddlEmployeeCategory()
        parser.AddParsedSubObject(categoryCtl)
        Dim categoryValidatorCtl As RequiredFieldValidator = __BuildControlrfvEmployeeCategory()
        parser.AddParsedSubObject(categoryValidatorCtl)
        Dim lit30 As LiteralControl = __BuildControl__control30()
        parser.AddParsedSubObject(lit30)
        Dim phoneCtl As TextBox = __BuildControltxtPhone()
        parser.AddParsedSubObject(phoneCtl)
        Dim lit31 As LiteralControl = __BuildControl__control31()
        parser.AddParsedSubObject(lit31)
        Dim mobileCtl As TextBox = __BuildControltxtMobile()
        parser.AddParsedSubObject(mobileCtl)
        Dim lit32 As LiteralControl = __BuildControl__control32()
        parser.AddParsedSubObject(lit32)
        Dim emailCtl As TextBox = __BuildControltxtEmailAddress()
        parser.AddParsedSubObject(emailCtl)
        Dim emailValidatorCtl As RegularExpressionValidator = __BuildControlrevEmailAddress()
        parser.AddParsedSubObject(emailValidatorCtl)
        Dim lit33 As LiteralControl = __BuildControl__control33()
        parser.AddParsedSubObject(lit33)
        Dim addressCtl As TextBox = __BuildControltxtAddress()
        parser.AddParsedSubObject(addressCtl)
        Dim lit34 As LiteralControl = __BuildControl__control34()
        parser.AddParsedSubObject(lit34)
        Dim openingBalanceCtl As TextBox = __BuildControltxtOpeningBalance()
        parser.AddParsedSubObject(openingBalanceCtl)
        Dim lit35 As LiteralControl = __BuildControl__control35()
        parser.AddParsedSubObject(lit35)
        Dim balanceSideCtl As RadioButtonList = __BuildControlrblBalanceSide()
        parser.AddParsedSubObject(balanceSideCtl)
        Dim lit39 As LiteralControl = __BuildControl__control39()
        parser.AddParsedSubObject(lit39)
        Dim basicSalaryCtl As TextBox = __BuildControltxtBasicSalary()
        parser.AddParsedSubObject(basicSalaryCtl)
        Dim lit40 As LiteralControl = __BuildControl__control40()
        parser.AddParsedSubObject(lit40)
        Dim fuelAllowanceCtl As TextBox = __BuildControltxtFuelAllowance()
        parser.AddParsedSubObject(fuelAllowanceCtl)
        Dim lit41 As LiteralControl = __BuildControl__control41()
        parser.AddParsedSubObject(lit41)
        Dim mobileAllowanceCtl As TextBox = __BuildControltxtMobileAllowance()
        parser.AddParsedSubObject(mobileAllowanceCtl)
        Dim lit42 As LiteralControl = __BuildControl__control42()
        parser.AddParsedSubObject(lit42)
        Dim inactiveCtl As CheckBox = __BuildControlchkInactive()
        parser.AddParsedSubObject(inactiveCtl)
        Dim lit43 As LiteralControl = __BuildControl__control43()
        parser.AddParsedSubObject(lit43)
        Dim btnSaveCtl As Button = __BuildControlbtnSave()
        parser.AddParsedSubObject(btnSaveCtl)
        Dim btnClearCtl As Button = __BuildControlbtnClear()
        parser.AddParsedSubObject(btnClearCtl)
        Dim btnDeleteCtl As Button = __BuildControlbtnDelete()
        parser.AddParsedSubObject(btnDeleteCtl)
        Dim lit44 As LiteralControl = __BuildControl__control44()
        parser.AddParsedSubObject(lit44)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControlTree(__ctrl As employees_index_aspx)
        __ctrl.MasterPageFile = "~/MasterPages/Site.master"
        Me.InitializeCulture()
        Me.AddContentTemplate("TitleContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent1)))
        Me.AddContentTemplate("MainContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent2)))
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(New LiteralControl(vbLf & vbLf))
        parser.AddParsedSubObject(New LiteralControl(vbCrLf))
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
        Return -515593810
    End Function

    <DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(context As HttpContext)
        MyBase.ProcessRequest(context)
    End Sub

End Class
End Namespace
