' Builds the control tree for the Roles page on top of the Security_Roles base class, which holds
' the control fields and click handlers this class fills in and wires up. The constructor records
' the page path and, once per application domain, the file dependency list; FrameworkInitialize
' then calls __BuildControlTree, which sets the title and master page and registers the
' TitleContent and MainContent templates. The MainContent builder creates literals and server
' controls in markup order, and assigns the named ones (such as lblRoleMessage and bltRoles) to
' the inherited fields. The permission checklist is a pair of nested repeaters: each group item
' binds Title and Description, then feeds its Permissions to an inner repeater whose items carry a
' PermissionId hidden field and a chkPermission checkbox. Every build step also passes its control
' to an optional trace helper, loaded by reflection, which does nothing when the helper type is
' absent.
Imports System.Globalization
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP
''' <summary>
''' The page class derives from Security_Roles, so every field assigned below (lblRoleMessage,
''' bltRoles, hfRoleId and so on) and every Click handler attached below must exist as an accessible
''' member of that base class.
''' </summary>
<CompilerGlobalScope>
Public Class security_roles_aspx
    Inherits Global.Security_Roles

    ''' <summary>
    ''' Shared across all instances: the first instance builds the dependency list and sets this
    ''' flag, and later instances reuse the stored result instead of rebuilding it.
    ''' </summary>
    Private Shared __initialized As Boolean
    ''' <summary>
    ''' Holds the wrapped dependency object from the first constructor call; FrameworkInitialize
    ''' passes it to AddWrappedFileDependencies on every instance.
    ''' </summary>
    Private Shared __fileDependencies As Object
    ''' <summary>
    ''' Resolved once when the type is initialized; it stays Nothing when the helper type or method
    ''' cannot be found, which turns every __PageInspector_SetTraceData call into a no-op.
    ''' </summary>
    Private Shared __PageInspector_SetTraceDataMethod As MethodInfo = __PageInspector_LoadHelper("SetTraceData")

    <DebuggerNonUserCode>
    Public Sub New()
        ' Set on every instance, unlike the dependency list below, because each request gets a new
        ' page object.
        Me.AppRelativeVirtualPath = "~/Security/Roles.aspx"
        If Not __initialized Then
            ' VB array bounds are upper bounds, so dependencies(3) gives four slots, indexed 0 to
            ' 3, matching the four paths assigned below.
            Dim dependencies(3) As String
            dependencies(0) = "~/Security/Roles.aspx"
            dependencies(1) = "~/MasterPages/Site.master"
            dependencies(2) = "~/MasterPages/Site.master.vb"
            dependencies(3) = "~/Security/Roles.aspx.vb"
            ' The flag is set only after the wrapped list is stored, so a later instance that sees
            ' True also finds __fileDependencies filled in.
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
        ' ScriptTimeout is measured in seconds, so 30000000 allows a request to run for about 347
        ' days (30000000 / 86400) before the runtime ends it.
        Me.Server.ScriptTimeout = 30000000
    End Sub

    ''' <summary>
    ''' Returning False stops handlers named like Page_Load from being hooked up automatically by
    ''' name, so the base class's page events only run if they are attached some other way.
    ''' </summary>
    Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
        Get
            Return False
        End Get
    End Property

    <DebuggerNonUserCode>
    Private Function __BuildControl__control2() As LiteralControl
        ' Its text is the only content of the TitleContent template, built through
        ' __BuildControlContent1.
        Dim literal As New LiteralControl("Role Permissions")
        literal.TemplateControl = Me
        ' The array holds the control, Nothing, two integers and a flag; in this class the flag is
        ' True for each plain LiteralControl and False for server controls and data-bound
        ' literals.
        __PageInspector_SetTraceData(New Object() {literal, Nothing, 287, 16, True})
        Return literal
    End Function

    Private Shared Function __PageInspector_LoadHelper(helperName As String) As MethodInfo
        ' throwOnError is False, so a missing assembly or type yields Nothing rather than an
        ' exception, and the page runs the same whether or not the helper is installed.
        Dim helperType As Type = Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=17.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
        If helperType IsNot Nothing Then
            ' GetMethod looks the helper up by name only and returns Nothing when no public method
            ' has that name.
            Return helperType.GetMethod(helperName)
        Else
            Return Nothing
        End If
    End Function

    Private Sub __PageInspector_SetTraceData(parameters As Object())
        If __PageInspector_SetTraceDataMethod IsNot Nothing Then
            ' Invoke gets Nothing as its target, so the helper must be a Shared method; the
            ' parameter array is passed through unchanged.
            __PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
        End If
    End Sub

    <DebuggerNonUserCode>
    Private Sub __BuildControlContent1(__ctrl As Control)
        ' The container passed in is the TitleContent template instance; adding the literal to it
        ' makes it that placeholder's only rendered child.
        Dim literal As LiteralControl = __BuildControl__control2()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(literal)
    End Sub

    <DebuggerNonUserCode>
    Private Function __BuildControl__control3() As LiteralControl
        ' Opens the section, the two-column layout and the role list card; the closing tags are
        ' spread across later literals, ending with __BuildControl__control27.
        Dim literal As New LiteralControl(vbLf & "    <section class=""security-page"">" &
            vbLf & "        <div class=""security-layout security-layout-two-column"">" &
            vbLf & "            <article class=""panel-card security-card security-role-list-card"">" &
            vbLf & "                <div class=""section-heading"">" &
            vbLf & "                    <div>" &
            vbLf & "                        <h2>App Roles</h2>" &
            vbLf & "                        <p>Create new roles and update existing roles in one place.</p>" &
            vbLf & "                    </div>" &
            vbLf & "                </div>" &
            vbLf & "                ")
        literal.TemplateControl = Me
        __PageInspector_SetTraceData(New Object() {literal, Nothing, 395, 450, True})
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControllblRoleMessage() As Label
        ' When an object activator is registered with the runtime, controls come from it;
        ' otherwise they are constructed directly. The activator's result is used as returned, so
        ' it must be an instance of the requested type.
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim control As Label
        If activator IsNot Nothing Then
            control = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
        Else
            control = New Label()
        End If
        ' The inherited field is assigned before the control is configured, so base-class code
        ' reading lblRoleMessage sees this same instance.
        lblRoleMessage = control
        control.TemplateControl = Me
        ' The theme skin is applied before the explicit properties below, so ID, CssClass and
        ' similar values set here override anything the skin set.
        control.ApplyStyleSheetSkin(Me)
        control.ID = "lblRoleMessage"
        control.CssClass = "status-message"
        __PageInspector_SetTraceData(New Object() {control, Nothing, 845, 74, False})
        Return control
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control4() As LiteralControl
        ' Opens the wrapper div around the role list; __BuildControl__control5 closes it together
        ' with the first article.
        Dim literal As New LiteralControl(vbLf & "                <div class=""security-role-directory"">" &
            vbLf & "                    ")
        literal.TemplateControl = Me
        __PageInspector_SetTraceData(New Object() {literal, Nothing, 919, 75, True})
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControlbltRoles() As BulletedList
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim control As BulletedList
        If activator IsNot Nothing Then
            control = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(BulletedList)), BulletedList)
        Else
            control = New BulletedList()
        End If
        bltRoles = control
        control.TemplateControl = Me
        control.ApplyStyleSheetSkin(Me)
        control.ID = "bltRoles"
        control.CssClass = "role-list"
        ' In LinkButton mode each list item renders as a postback link, and a click raises Click
        ' with the clicked item's index in BulletedListEventArgs.
        control.DisplayMode = BulletedListDisplayMode.LinkButton
        ' The handler belongs to the base class and runs during postback event processing, after
        ' the control tree is rebuilt.
        AddHandler control.Click, AddressOf bltRoles_Click
        __PageInspector_SetTraceData(New Object() {control, Nothing, 994, 120, False})
        Return control
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control5() As LiteralControl
        ' Closes the role list card and opens the permission card, leaving an open h2 that
        ' lblSelectedRole fills and __BuildControl__control6 closes.
        Dim literal As New LiteralControl(vbLf & "                </div>" &
            vbLf & "            </article>" &
            vbLf & "            <article class=""panel-card security-card security-role-permission-card"">" &
            vbLf & "                <div class=""section-heading section-heading-inline"">" &
            vbLf & "                    <div>" &
            vbLf & "                        <h2>")
        literal.TemplateControl = Me
        __PageInspector_SetTraceData(New Object() {literal, Nothing, 1114, 255, True})
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControllblSelectedRole() As Label
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim control As Label
        If activator IsNot Nothing Then
            control = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
        Else
            control = New Label()
        End If
        lblSelectedRole = control
        control.TemplateControl = Me
        control.ApplyStyleSheetSkin(Me)
        control.ID = "lblSelectedRole"
        ' Placeholder text shown until other code sets the label, for example after a role is
        ' chosen.
        control.Text = "Select a role"
        __PageInspector_SetTraceData(New Object() {control, Nothing, 1369, 70, False})
        Return control
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control6() As LiteralControl
        Dim literal As New LiteralControl("</h2>" &
            vbLf & "                        <p>Permissions apply immediately to users mapped to the selected app role.</p>" &
            vbLf & "                    </div>" &
            vbLf & "                </div>" &
            vbLf & "                ")
        literal.TemplateControl = Me
        __PageInspector_SetTraceData(New Object() {literal, Nothing, 1439, 175, True})
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControlhfRoleId() As HiddenField
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim control As HiddenField
        If activator IsNot Nothing Then
            control = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(HiddenField)), HiddenField)
        Else
            control = New HiddenField()
        End If
        ' The selected role id travels between postbacks in this hidden form field; unlike the
        ' visible controls, no skin is applied to it.
        hfRoleId = control
        control.TemplateControl = Me
        control.ID = "hfRoleId"
        __PageInspector_SetTraceData(New Object() {control, Nothing, 1614, 48, False})
        Return control
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control7() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "                <div class=""security-form-grid security-form-grid-two"">" &
            vbLf & "                    <div>" &
            vbLf & "                        <label for=""txtRoleName"">Role name</label>" &
            vbLf & "                        ")
        literal.TemplateControl = Me
        __PageInspector_SetTraceData(New Object() {literal, Nothing, 1662, 190, True})
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControltxtRoleName() As TextBox
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim control As TextBox
        If activator IsNot Nothing Then
            control = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
        Else
            control = New TextBox()
        End If
        txtRoleName = control
        control.TemplateControl = Me
        control.ApplyStyleSheetSkin(Me)
        control.ID = "txtRoleName"
        control.CssClass = "text-input"
        ' MaxLength renders as the input's maxlength attribute, so the browser stops typing at 100
        ' characters.
        control.MaxLength = 100
        __PageInspector_SetTraceData(New Object() {control, Nothing, 1852, 85, False})
        Return control
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control8() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "                    </div>" &
            vbLf & "                    <div class=""checkbox-stack security-checkbox-field"">" &
            vbLf & "                        <label class=""checkbox-row"">")
        literal.TemplateControl = Me
        __PageInspector_SetTraceData(New Object() {literal, Nothing, 1937, 153, True})
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControlchkRoleActive() As CheckBox
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim control As CheckBox
        If activator IsNot Nothing Then
            control = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(CheckBox)), CheckBox)
        Else
            control = New CheckBox()
        End If
        chkRoleActive = control
        control.TemplateControl = Me
        control.ApplyStyleSheetSkin(Me)
        control.ID = "chkRoleActive"
        ' Starts checked, so a fresh form defaults a role to active until the box is cleared or
        ' set from stored data.
        control.Checked = True
        __PageInspector_SetTraceData(New Object() {control, Nothing, 2090, 65, False})
        Return control
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control9() As LiteralControl
        Dim literal As New LiteralControl("<span>Role is active</span></label>" &
            vbLf & "                    </div>" &
            vbLf & "                </div>" &
            vbLf & "                <div class=""security-actions"">" &
            vbLf & "                    ")
        literal.TemplateControl = Me
        __PageInspector_SetTraceData(New Object() {literal, Nothing, 2155, 153, True})
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControlbtnSaveRole() As Button
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim control As Button
        If activator IsNot Nothing Then
            control = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
        Else
            control = New Button()
        End If
        btnSaveRole = control
        control.TemplateControl = Me
        control.ApplyStyleSheetSkin(Me)
        control.ID = "btnSaveRole"
        control.Text = "Save Role"
        control.CssClass = "button button-primary"
        ' Saving the role's name and active flag is wired to a different handler from saving
        ' permissions (btnSavePermissions), so each button posts only to its own action.
        AddHandler control.Click, AddressOf btnSaveRole_Click
        __PageInspector_SetTraceData(New Object() {control, Nothing, 2308, 124, False})
        Return control
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control10() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "                    ")
        literal.TemplateControl = Me
        __PageInspector_SetTraceData(New Object() {literal, Nothing, 2432, 21, True})
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControlbtnNewRole() As Button
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim control As Button
        If activator IsNot Nothing Then
            control = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
        Else
            control = New Button()
        End If
        btnNewRole = control
        control.TemplateControl = Me
        control.ApplyStyleSheetSkin(Me)
        control.ID = "btnNewRole"
        control.Text = "New Role"
        control.CssClass = "button button-secondary"
        ' With CausesValidation off, clicking New Role posts back without running the page's
        ' validators, so a half-filled form cannot block starting a new role.
        control.CausesValidation = False
        AddHandler control.Click, AddressOf btnNewRole_Click
        __PageInspector_SetTraceData(New Object() {control, Nothing, 2453, 148, False})
        Return control
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control11() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "                </div>" &
            vbLf & "                <div class=""security-checklist security-checklist-segmented"">" &
            vbLf & "                    <h3>Role permissions</h3>" &
            vbLf & "                    <p>Each section maps to a business area, so roles stay easier to review and maintain.</p>" &
            vbLf & "                    ")
        literal.TemplateControl = Me
        __PageInspector_SetTraceData(New Object() {literal, Nothing, 2601, 278, True})
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control13() As DataBoundLiteralControl
        ' Three static strings and two bound strings render interleaved as static0, bound0,
        ' static1, bound1, static2; for Title "Sales" and Description "Orders" the output contains
        ' <h4>Sales</h4> and <p>Orders</p>.
        Dim literal As New DataBoundLiteralControl(3, 2)
        literal.TemplateControl = Me
        literal.SetStaticString(0, vbLf & "                            <section class=""security-segment-card"">" &
            vbLf & "                                <div class=""security-segment-heading"">" &
            vbLf & "                                    <div>" &
            vbLf & "                                        <h4>")
        literal.SetStaticString(1, "</h4>" &
            vbLf & "                                        <p>")
        literal.SetStaticString(2, "</p>" &
            vbLf & "                                    </div>" &
            vbLf & "                                </div>" &
            vbLf & "                                ")
        ' The bound strings are only filled in when DataBinding fires for the enclosing group
        ' item; before that only the static parts exist.
        AddHandler literal.DataBinding, AddressOf __DataBind__control13
        __PageInspector_SetTraceData(New Object() {literal, Nothing, 2972, 321, False})
        Return literal
    End Function

    ''' <summary>
    ''' Me.Eval reads the data item currently being bound, which here is the permission group for
    ''' this RepeaterItem.
    ''' </summary>
    Public Sub __DataBind__control13(sender As Object, e As EventArgs)
        Dim container As RepeaterItem
        Dim literal As DataBoundLiteralControl = DirectCast(sender, DataBoundLiteralControl)
        container = DirectCast(literal.BindingContainer, RepeaterItem)
        ' Convert.ToString with an object returns an empty string for Nothing or DBNull, so a
        ' missing Title renders as an empty h4 rather than failing.
        literal.SetDataBoundString(0, Convert.ToString(Me.Eval("Title"), CultureInfo.CurrentCulture))
        literal.SetDataBoundString(1, Convert.ToString(Me.Eval("Description"), CultureInfo.CurrentCulture))
    End Sub

    <DebuggerNonUserCode>
    Private Function __BuildControl__control16() As LiteralControl
        ' Rendered once per inner repeater, before its items; __BuildControl__control24 in the
        ' footer closes this div after the last chip.
        Dim literal As New LiteralControl("<div class=""permission-chip-grid"">")
        literal.TemplateControl = Me
        __PageInspector_SetTraceData(New Object() {literal, Nothing, 3554, 34, True})
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Sub __BuildControl__control15(__ctrl As Control)
        Dim literal As LiteralControl = __BuildControl__control16()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(literal)
    End Sub

    <DebuggerNonUserCode>
    Private Function __BuildControl__control18() As LiteralControl
        ' Opens the label that wraps the hidden field, the checkbox and the text, so clicking
        ' anywhere on the chip toggles the checkbox.
        Dim literal As New LiteralControl(vbLf & "                                        <label class=""permission-chip"">" &
            vbLf & "                                            ")
        literal.TemplateControl = Me
        __PageInspector_SetTraceData(New Object() {literal, Nothing, 3656, 117, True})
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control19() As HiddenField
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim control As HiddenField
        If activator IsNot Nothing Then
            control = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(HiddenField)), HiddenField)
        Else
            control = New HiddenField()
        End If
        control.TemplateControl = Me
        ' The same ID is reused in each item; each RepeaterItem is a naming container, so the
        ' rendered client IDs stay distinct.
        control.ID = "hidPermissionId"
        AddHandler control.DataBinding, AddressOf __DataBinding__control19
        __PageInspector_SetTraceData(New Object() {control, Nothing, 3773, 91, False})
        Return control
    End Function

    Public Sub __DataBinding__control19(sender As Object, e As EventArgs)
        Dim container As RepeaterItem
        Dim field As HiddenField = DirectCast(sender, HiddenField)
        container = DirectCast(field.BindingContainer, RepeaterItem)
        ' The id is converted to a string in the current culture, for example 42 becomes "42";
        ' after a postback the field's value comes back from the form.
        field.Value = Convert.ToString(Me.Eval("PermissionId"), CultureInfo.CurrentCulture)
    End Sub

    <DebuggerNonUserCode>
    Private Function __BuildControl__control20() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "                                            ")
        literal.TemplateControl = Me
        __PageInspector_SetTraceData(New Object() {literal, Nothing, 3864, 45, True})
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control21() As CheckBox
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim control As CheckBox
        If activator IsNot Nothing Then
            control = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(CheckBox)), CheckBox)
        Else
            control = New CheckBox()
        End If
        control.TemplateControl = Me
        control.ApplyStyleSheetSkin(Me)
        ' No binding sets Checked in this template, so the checkbox starts unchecked unless code
        ' elsewhere in the page sets it.
        control.ID = "chkPermission"
        __PageInspector_SetTraceData(New Object() {control, Nothing, 3909, 50, False})
        Return control
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control22() As DataBoundLiteralControl
        ' Same shape as __BuildControl__control13: PermissionName goes inside strong and
        ' PermissionKey inside small, followed by the label's closing tag.
        Dim literal As New DataBoundLiteralControl(3, 2)
        literal.TemplateControl = Me
        literal.SetStaticString(0, vbLf & "                                            <span class=""permission-chip-copy"">" &
            vbLf & "                                                <strong>")
        literal.SetStaticString(1, "</strong>" &
            vbLf & "                                                <small>")
        literal.SetStaticString(2, "</small>" &
            vbLf & "                                            </span>" &
            vbLf & "                                        </label>" &
            vbLf & "                                    ")
        AddHandler literal.DataBinding, AddressOf __DataBind__control22
        __PageInspector_SetTraceData(New Object() {literal, Nothing, 3959, 259, False})
        Return literal
    End Function

    Public Sub __DataBind__control22(sender As Object, e As EventArgs)
        Dim container As RepeaterItem
        Dim literal As DataBoundLiteralControl = DirectCast(sender, DataBoundLiteralControl)
        container = DirectCast(literal.BindingContainer, RepeaterItem)
        ' Eval here reads the permission item of the inner repeater, not the group, because the
        ' inner item is the one being bound.
        literal.SetDataBoundString(0, Convert.ToString(Me.Eval("PermissionName"), CultureInfo.CurrentCulture))
        literal.SetDataBoundString(1, Convert.ToString(Me.Eval("PermissionKey"), CultureInfo.CurrentCulture))
    End Sub

    <DebuggerNonUserCode>
    Private Sub __BuildControl__control17(__ctrl As Control)
        ' Children are added in markup order: label open, hidden field, whitespace, checkbox, text
        ' with label close. Changing this order would move the checkbox outside the label or split
        ' the markup.
        Dim openingLiteral As LiteralControl = __BuildControl__control18()
        Dim permissionIdField As HiddenField
        Dim spacerLiteral As LiteralControl
        Dim permissionCheckBox As CheckBox
        Dim permissionText As DataBoundLiteralControl
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(openingLiteral)
        permissionIdField = __BuildControl__control19()
        parser.AddParsedSubObject(permissionIdField)
        spacerLiteral = __BuildControl__control20()
        parser.AddParsedSubObject(spacerLiteral)
        permissionCheckBox = __BuildControl__control21()
        parser.AddParsedSubObject(permissionCheckBox)
        permissionText = __BuildControl__control22()
        parser.AddParsedSubObject(permissionText)
    End Sub

    <DebuggerNonUserCode>
    Private Function __BuildControl__control24() As LiteralControl
        Dim literal As New LiteralControl("</div>")
        literal.TemplateControl = Me
        __PageInspector_SetTraceData(New Object() {literal, Nothing, 4432, 6, True})
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Sub __BuildControl__control23(__ctrl As Control)
        ' Rendered once after the last permission item, closing the chip grid div opened by the
        ' header.
        Dim literal As LiteralControl = __BuildControl__control24()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(literal)
    End Sub

    <DebuggerNonUserCode>
    Private Function __BuildControl__control14() As Repeater
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim control As Repeater
        If activator IsNot Nothing Then
            control = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(Repeater)), Repeater)
        Else
            control = New Repeater()
        End If
        control.TemplateControl = Me
        ' Header and footer wrap the items once per group. A group with three permissions renders
        ' the grid opening, three chip labels, then the closing div; with no items the header and
        ' footer still render an empty grid.
        control.HeaderTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control15))
        control.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control17))
        control.FooterTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control23))
        control.ID = "rptPermissions"
        ' The inner repeater's DataBinding fires while the outer group item is being bound, before
        ' the inner items are built, so it can take its data source from that group.
        AddHandler control.DataBinding, AddressOf __DataBinding__control14
        __PageInspector_SetTraceData(New Object() {control, Nothing, 3412, 1091, False})
        Return control
    End Function

    Public Sub __DataBinding__control14(sender As Object, e As EventArgs)
        Dim container As RepeaterItem
        Dim permissionsRepeater As Repeater = DirectCast(sender, Repeater)
        container = DirectCast(permissionsRepeater.BindingContainer, RepeaterItem)
        ' Eval here still reads the outer group item, so each group's Permissions value becomes
        ' its own repeater's source and must be something a Repeater accepts as a data source.
        permissionsRepeater.DataSource = Me.Eval("Permissions")
    End Sub

    <DebuggerNonUserCode>
    Private Function __BuildControl__control25() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "                            </section>" &
            vbLf & "                        ")
        literal.TemplateControl = Me
        __PageInspector_SetTraceData(New Object() {literal, Nothing, 4503, 64, True})
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Sub __BuildControl__control12(__ctrl As Control)
        ' Each group item is built as its heading literal, its permission repeater and then the
        ' closing section literal; the repeater must sit between them for the section markup to
        ' enclose it.
        Dim headingLiteral As DataBoundLiteralControl = __BuildControl__control13()
        Dim permissionsRepeater As Repeater
        Dim closingLiteral As LiteralControl
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(headingLiteral)
        permissionsRepeater = __BuildControl__control14()
        parser.AddParsedSubObject(permissionsRepeater)
        closingLiteral = __BuildControl__control25()
        parser.AddParsedSubObject(closingLiteral)
    End Sub

    <DebuggerNonUserCode>
    Private Function __BuildControlrptPermissionGroups() As Repeater
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim control As Repeater
        If activator IsNot Nothing Then
            control = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(Repeater)), Repeater)
        Else
            control = New Repeater()
        End If
        ' No data source is set in this class; the groups render only after DataSource is assigned
        ' and DataBind runs on this repeater or the page.
        rptPermissionGroups = control
        control.TemplateControl = Me
        ' Only an ItemTemplate is set, so there is no shared wrapper; each group renders as its
        ' own section card.
        control.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control12))
        control.ID = "rptPermissionGroups"
        __PageInspector_SetTraceData(New Object() {control, Nothing, 2879, 1739, False})
        Return control
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control26() As LiteralControl
        ' Closes the checklist div that holds the groups and opens the action bar for the Save
        ' Permissions button.
        Dim literal As New LiteralControl(vbLf & "                </div>" &
            vbLf & "                <div class=""security-actions"">" &
            vbLf & "                    ")
        literal.TemplateControl = Me
        __PageInspector_SetTraceData(New Object() {literal, Nothing, 4618, 91, True})
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControlbtnSavePermissions() As Button
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim control As Button
        If activator IsNot Nothing Then
            control = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
        Else
            control = New Button()
        End If
        btnSavePermissions = control
        control.TemplateControl = Me
        control.ApplyStyleSheetSkin(Me)
        control.ID = "btnSavePermissions"
        control.Text = "Save Permissions"
        control.CssClass = "button button-secondary"
        ' Runs the base class's permission save handler; it is the only button bound to that
        ' action.
        AddHandler control.Click, AddressOf btnSavePermissions_Click
        __PageInspector_SetTraceData(New Object() {control, Nothing, 4709, 147, False})
        Return control
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control27() As LiteralControl
        ' Closes the permission card, the layout div and the outer section opened in
        ' __BuildControl__control3.
        Dim literal As New LiteralControl(vbLf & "                </div>" &
            vbLf & "            </article>" &
            vbLf & "        </div>" &
            vbLf & "    </section>" &
            vbLf)
        literal.TemplateControl = Me
        __PageInspector_SetTraceData(New Object() {literal, Nothing, 4856, 77, True})
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Sub __BuildControlContent2(__ctrl As Control)
        ' Each control is added right after it is built, and render order follows add order, so
        ' this sequence is what keeps opening and closing tags in the split literals correctly
        ' nested.
        Dim introLiteral As LiteralControl = __BuildControl__control3()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(introLiteral)
        Dim roleMessageLabel As Label = __BuildControllblRoleMessage()
        parser.AddParsedSubObject(roleMessageLabel)
        Dim directoryLiteral As LiteralControl = __BuildControl__control4()
        parser.AddParsedSubObject(directoryLiteral)
        Dim rolesList As BulletedList = __BuildControlbltRoles()
        parser.AddParsedSubObject(rolesList)
        Dim permissionCardLiteral As LiteralControl = __BuildControl__control5()
        parser.AddParsedSubObject(permissionCardLiteral)
        Dim selectedRoleLabel As Label = __BuildControllblSelectedRole()
        parser.AddParsedSubObject(selectedRoleLabel)
        Dim headingLiteral As LiteralControl = __BuildControl__control6()
        parser.AddParsedSubObject(headingLiteral)
        Dim roleIdField As HiddenField = __BuildControlhfRoleId()
        parser.AddParsedSubObject(roleIdField)
        Dim formLiteral As LiteralControl = __BuildControl__control7()
        parser.AddParsedSubObject(formLiteral)
        Dim roleNameBox As TextBox = __BuildControltxtRoleName()
        parser.AddParsedSubObject(roleNameBox)
        Dim checkboxLiteral As LiteralControl = __BuildControl__control8()
        parser.AddParsedSubObject(checkboxLiteral)
        Dim roleActiveBox As CheckBox = __BuildControlchkRoleActive()
        parser.AddParsedSubObject(roleActiveBox)
        Dim actionsLiteral As LiteralControl = __BuildControl__control9()
        parser.AddParsedSubObject(actionsLiteral)
        Dim saveRoleButton As Button = __BuildControlbtnSaveRole()
        parser.AddParsedSubObject(saveRoleButton)
        Dim spacerLiteral As LiteralControl = __BuildControl__control10()
        parser.AddParsedSubObject(spacerLiteral)
        Dim newRoleButton As Button = __BuildControlbtnNewRole()
        parser.AddParsedSubObject(newRoleButton)
        Dim checklistLiteral As LiteralControl = __BuildControl__control11()
        parser.AddParsedSubObject(checklistLiteral)
        Dim permissionGroupsRepeater As Repeater = __BuildControlrptPermissionGroups()
        parser.AddParsedSubObject(permissionGroupsRepeater)
        Dim permissionActionsLiteral As LiteralControl = __BuildControl__control26()
        parser.AddParsedSubObject(permissionActionsLiteral)
        Dim savePermissionsButton As Button = __BuildControlbtnSavePermissions()
        parser.AddParsedSubObject(savePermissionsButton)
        Dim closingLiteral As LiteralControl = __BuildControl__control27()
        parser.AddParsedSubObject(closingLiteral)
    End Sub

    <DebuggerNonUserCode>
    Private Sub __BuildControlTree(__ctrl As security_roles_aspx)
        ' The master page file is set during FrameworkInitialize, early enough that the master is
        ' applied to this request.
        __ctrl.Title = "Role Permissions"
        __ctrl.MasterPageFile = "~/MasterPages/Site.master"
        __ctrl.MaintainScrollPositionOnPostBack = True
        ' Culture is initialized before the content templates are registered, so later
        ' culture-sensitive steps, such as the CurrentCulture conversions in the data-binding
        ' handlers, use it.
        Me.InitializeCulture()
        ' Each template name must match a ContentPlaceHolder ID in the master page; the master
        ' instantiates the template into that placeholder when it builds its own tree.
        Me.AddContentTemplate("TitleContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent1)))
        Me.AddContentTemplate("MainContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent2)))
        Dim parser As IParserAccessor = __ctrl
        ' These page-level children hold only whitespace; the visible markup comes entirely from
        ' the two content templates.
        parser.AddParsedSubObject(New LiteralControl(vbLf))
        parser.AddParsedSubObject(New LiteralControl(vbCrLf))
    End Sub

    <DebuggerNonUserCode>
    Protected Overrides Sub FrameworkInitialize()
        ' The base initialization runs first, then the tree is built, so the controls exist before
        ' dependencies are attached and input validation is turned on.
        MyBase.FrameworkInitialize()
        __BuildControlTree(Me)
        ' The dependency object built once in the constructor is attached on every request.
        Me.AddWrappedFileDependencies(__fileDependencies)
        ' ValidateInput marks Form, QueryString and Cookies for checking, so reading a value the
        ' runtime considers dangerous raises HttpRequestValidationException instead of returning
        ' it.
        Me.Request.ValidateInput()
    End Sub

    <DebuggerNonUserCode>
    Public Overrides Function GetTypeHashCode() As Integer
        Return -980531394
    End Function

    <DebuggerNonUserCode>
    Public Overrides Sub ProcessRequest(context As HttpContext)
        ' Delegates directly to the base implementation, which runs the page lifecycle for this
        ' request.
        MyBase.ProcessRequest(context)
    End Sub

End Class
End Namespace
