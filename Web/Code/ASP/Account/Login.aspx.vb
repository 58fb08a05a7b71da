' Builds and renders a sign-in page as a control tree: a page class derived from Account_Login
' creates each control in a small factory method, attaches the controls in a fixed order, and
' renders them through delegates that mix literal markup with children picked by index. Shared
' state is set up once: three reflected tracing methods when the type loads, and the string
' resource and file dependency list on the first constructor call. FrameworkInitialize runs the
' steps in order: set the resource pointer, build the tree, register dependencies, turn on input
' validation. Each tracing call does nothing when its helper method could not be found.
Imports System.Reflection
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class account_login_aspx
    Inherits Account_Login

    ''' <summary>
    ''' Guards the one-time setup in the constructor; it is shared, so only the first instance of
    ''' the page reads the resource and builds the dependency list.
    ''' </summary>
    Private Shared __initialized As Boolean
    ''' <summary>
    ''' Holds the page's string resource, read once and handed to SetStringResourcePointer on every
    ''' request so the form renderer can write from it.
    ''' </summary>
    Private Shared __stringResource As Object
    ''' <summary>
    ''' Wrapped list of the page file and its code file, built once and added to each instance in
    ''' FrameworkInitialize.
    ''' </summary>
    Private Shared __fileDependencies As Object
    ''' <summary>
    ''' Shared fields initialize in declaration order when the type loads; each lookup may yield
    ''' Nothing, and the matching wrapper then skips the call.
    ''' </summary>
    Private Shared __PageInspector_SetTraceDataMethod As MethodInfo = __PageInspector_LoadHelper("SetTraceData")
    Private Shared __PageInspector_BeginRenderTracingMethod As MethodInfo = __PageInspector_LoadHelper("BeginRenderTracing")
    Private Shared __PageInspector_EndRenderTracingMethod As MethodInfo = __PageInspector_LoadHelper("EndRenderTracing")

    <DebuggerNonUserCode()>
    Public Sub New()
        ' Set on every instance, outside the one-time guard, because it is per-instance state
        ' rather than shared.
        Me.AppRelativeVirtualPath = "~/Account/Login.aspx"
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            ' New String(1) declares an upper bound of 1, so the array has exactly two slots,
            ' filled below.
            Dim dependencies As String() = New String(1) {}
            dependencies(0) = "~/Account/Login.aspx"
            dependencies(1) = "~/Account/Login.aspx.vb"
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
        ' Runs on every construction, so each request that builds this page assigns the server's
        ' script timeout again.
        Me.Server.ScriptTimeout = 30000000
    End Sub

    Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
        Get
            ' Returning False stops the page from binding handlers such as Page_Load by method
            ' name, so any event handling must be wired explicitly.
            Return False
        End Get
    End Property

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control2() As LiteralControl
        ' Opening markup placed before the head control; it starts with two line feeds and then
        ' the doctype and html start tag.
        Dim literal As LiteralControl = New LiteralControl(vbLf & vbLf & "<!DOCTYPE html>" & vbLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbLf)
        ' The trace arguments are passed to the helper unchanged; this call has no effect on the
        ' page when tracing is unavailable.
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 99, 62, True})
        Return literal
    End Function

    ''' <summary>
    ''' Type.GetType is called with throwOnError False, so a missing assembly or type yields Nothing
    ''' instead of an exception; GetMethod likewise yields Nothing when no public method has that
    ''' name.
    ''' </summary>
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
            ' The first argument to Invoke is Nothing because the helper methods are called as
            ' static methods.
            __PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
        End If
    End Sub

    Private Sub __PageInspector_BeginRenderTracing(ByVal parameters As Object())
        If __PageInspector_BeginRenderTracingMethod IsNot Nothing Then
            __PageInspector_BeginRenderTracingMethod.Invoke(Nothing, parameters)
        End If
    End Sub

    Private Sub __PageInspector_EndRenderTracing(ByVal parameters As Object())
        If __PageInspector_EndRenderTracingMethod IsNot Nothing Then
            __PageInspector_EndRenderTracingMethod.Invoke(Nothing, parameters)
        End If
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control4() As HtmlMeta
        ' When an application-wide object activator is registered, controls come from it so it can
        ' supply or inject them; otherwise they are created directly, a pattern repeated in each
        ' factory below.
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim meta As HtmlMeta
        If activator IsNot Nothing Then
            meta = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HtmlMeta)), HtmlMeta)
        Else
            meta = New HtmlMeta()
        End If
        ' The charset is set through IAttributeAccessor because HtmlMeta has no typed property for
        ' it, so it is written as a raw attribute.
        CType(meta, IAttributeAccessor).SetAttribute("charset", "utf-8")
        Me.__PageInspector_SetTraceData(New Object() {meta, Nothing, 187, 24, False})
        Return meta
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control5() As HtmlMeta
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim meta As HtmlMeta
        If activator IsNot Nothing Then
            meta = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HtmlMeta)), HtmlMeta)
        Else
            meta = New HtmlMeta()
        End If
        meta.Name = "viewport"
        meta.Content = "width=device-width, initial-scale=1"
        Me.__PageInspector_SetTraceData(New Object() {meta, Nothing, 216, 70, False})
        Return meta
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control7() As LiteralControl
        Dim literal As LiteralControl = New LiteralControl("Pelnolia Solutions | Sign In")
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 298, 29, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control6() As HtmlTitle
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim title As HtmlTitle
        If activator IsNot Nothing Then
            title = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HtmlTitle)), HtmlTitle)
        Else
            title = New HtmlTitle()
        End If
        ' The title text is a separate literal child, so the title tag renders it between its own
        ' start and end tags.
        Dim titleText As LiteralControl = __BuildControl__control7()
        Dim parser As IParserAccessor = title
        parser.AddParsedSubObject(titleText)
        Me.__PageInspector_SetTraceData(New Object() {title, Nothing, 291, 44, False})
        Return title
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control3() As HtmlHead
        ' The head's children are added in the order charset meta, viewport meta, title;
        ' __Render__control3 renders them by positions 0, 1 and 2, so reordering these lines
        ' changes the output.
        Dim head As HtmlHead = New HtmlHead("head")
        Dim charsetMeta As HtmlMeta = __BuildControl__control4()
        Dim viewportMeta As HtmlMeta
        Dim title As HtmlTitle
        Dim parser As IParserAccessor = head
        parser.AddParsedSubObject(charsetMeta)
        viewportMeta = __BuildControl__control5()
        parser.AddParsedSubObject(viewportMeta)
        title = __BuildControl__control6()
        parser.AddParsedSubObject(title)
        ' Setting a render delegate replaces the head's normal rendering of its children, so only
        ' what __Render__control3 writes appears inside the head tag.
        head.SetRenderMethodDelegate(New RenderMethod(AddressOf __Render__control3))
        Me.__PageInspector_SetTraceData(New Object() {head, Nothing, 161, 21, False})
        Return head
    End Function

    Private Sub __Render__control3(ByVal writer As HtmlTextWriter, ByVal parameterContainer As Control)
        ' The render delegate opens with an End call and, at the end of the method, leaves a Begin
        ' open; in between, each Begin and End pair wraps one write.
        Me.__PageInspector_EndRenderTracing(New Object() {writer})
        parameterContainer.Controls(0).RenderControl(writer)
        parameterContainer.Controls(1).RenderControl(writer)
        parameterContainer.Controls(2).RenderControl(writer)
        Me.__PageInspector_BeginRenderTracing(New Object() {writer, "/Account/Login.aspx", 335, 50, True})
        writer.Write(vbLf & "    <link rel=""stylesheet"" type=""text/css"" href=""")
        Me.__PageInspector_EndRenderTracing(New Object() {writer})
        Me.__PageInspector_BeginRenderTracing(New Object() {writer, "/Account/Login.aspx", 385, 39, False})
        ' ResolveUrl turns the app-relative path into one the browser can use; for an application
        ' rooted at /app it writes /app/Content/site.css.
        writer.Write(Me.ResolveUrl("~/Content/site.css"))
        Me.__PageInspector_EndRenderTracing(New Object() {writer})
        Me.__PageInspector_BeginRenderTracing(New Object() {writer, "/Account/Login.aspx", 424, 5, True})
        writer.Write(""" />" & vbLf)
        Me.__PageInspector_EndRenderTracing(New Object() {writer})
        Me.__PageInspector_BeginRenderTracing(New Object() {writer, "/Account/Login.aspx", 429, 7, False})
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control8() As LiteralControl
        ' Writes the body start tag between the head and the form, since the page-level tree holds
        ' only literals, the head and the form.
        Dim literal As LiteralControl = New LiteralControl(vbLf & "<body class=""login-body"">" & vbLf & "    ")
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 436, 31, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlValidationSummary1() As ValidationSummary
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim summary As ValidationSummary
        If activator IsNot Nothing Then
            summary = CType(HttpRuntime.WebObjectActivator.GetService(GetType(ValidationSummary)), ValidationSummary)
        Else
            summary = New ValidationSummary()
        End If
        ' The instance is stored in the page's ValidationSummary1 member before it is configured,
        ' so code in the base page reaches this same object.
        ValidationSummary1 = summary
        ' The stylesheet skin is applied before the explicit property settings, so the values
        ' assigned below win over any skin values.
        summary.ApplyStyleSheetSkin(Me)
        summary.ID = "ValidationSummary1"
        ' The summary lists the ErrorMessage of each failed validator in the form, here the two
        ' required-field messages.
        summary.CssClass = "validation-summary"
        Me.__PageInspector_SetTraceData(New Object() {summary, Nothing, 1851, 94, False})
        Return summary
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtUserName() As TextBox
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim textBox As TextBox
        If activator IsNot Nothing Then
            textBox = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
        Else
            textBox = New TextBox()
        End If
        txtUserName = textBox
        textBox.ApplyStyleSheetSkin(Me)
        textBox.ID = "txtUserName"
        textBox.CssClass = "text-input"
        ' MaxLength is rendered as a maxlength attribute on the input, limiting typed entry to 100
        ' characters.
        textBox.MaxLength = 100
        Me.__PageInspector_SetTraceData(New Object() {textBox, Nothing, 2029, 85, False})
        Return textBox
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlrfvUserName() As RequiredFieldValidator
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim validator As RequiredFieldValidator
        If activator IsNot Nothing Then
            validator = CType(HttpRuntime.WebObjectActivator.GetService(GetType(RequiredFieldValidator)), RequiredFieldValidator)
        Else
            validator = New RequiredFieldValidator()
        End If
        rfvUserName = validator
        validator.ApplyStyleSheetSkin(Me)
        validator.ID = "rfvUserName"
        ' ControlToValidate must match the text box ID set in __BuildControltxtUserName; both sit
        ' in form1, so the name resolves within the same naming container.
        validator.ControlToValidate = "txtUserName"
        validator.ErrorMessage = "Username is required."
        ' Dynamic display takes up layout space only while the error is shown, so the field's row
        ' does not reserve room for the message.
        validator.Display = ValidatorDisplay.Dynamic
        validator.CssClass = "field-error"
        Me.__PageInspector_SetTraceData(New Object() {validator, Nothing, 2135, 268, False})
        Return validator
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtPassword() As TextBox
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim textBox As TextBox
        If activator IsNot Nothing Then
            textBox = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
        Else
            textBox = New TextBox()
        End If
        txtPassword = textBox
        textBox.ApplyStyleSheetSkin(Me)
        textBox.ID = "txtPassword"
        ' Password mode renders a password-type input, and the text box does not write its Text
        ' back into the markup, so the field is blank after a postback.
        textBox.TextMode = TextBoxMode.Password
        textBox.CssClass = "text-input"
        textBox.MaxLength = 200
        Me.__PageInspector_SetTraceData(New Object() {textBox, Nothing, 2487, 105, False})
        Return textBox
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlrfvPassword() As RequiredFieldValidator
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim validator As RequiredFieldValidator
        If activator IsNot Nothing Then
            validator = CType(HttpRuntime.WebObjectActivator.GetService(GetType(RequiredFieldValidator)), RequiredFieldValidator)
        Else
            validator = New RequiredFieldValidator()
        End If
        rfvPassword = validator
        validator.ApplyStyleSheetSkin(Me)
        validator.ID = "rfvPassword"
        ' Points at the password box by the ID set in __BuildControltxtPassword; renaming either
        ' side breaks validation with an error at run time.
        validator.ControlToValidate = "txtPassword"
        validator.ErrorMessage = "Password is required."
        validator.Display = ValidatorDisplay.Dynamic
        validator.CssClass = "field-error"
        ' Same display and style rules as the username validator, so the two error messages look
        ' alike.
        Me.__PageInspector_SetTraceData(New Object() {validator, Nothing, 2613, 268, False})
        Return validator
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlchkRememberMe() As CheckBox
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim checkBox As CheckBox
        If activator IsNot Nothing Then
            checkBox = CType(HttpRuntime.WebObjectActivator.GetService(GetType(CheckBox)), CheckBox)
        Else
            checkBox = New CheckBox()
        End If
        chkRememberMe = checkBox
        checkBox.ApplyStyleSheetSkin(Me)
        ' Carries no label text; the surrounding label markup and caption come from __Renderform1.
        checkBox.ID = "chkRememberMe"
        Me.__PageInspector_SetTraceData(New Object() {checkBox, Nothing, 2956, 50, False})
        Return checkBox
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblMessage() As Label
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim label As Label
        If activator IsNot Nothing Then
            label = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
        Else
            label = New Label()
        End If
        lblMessage = label
        label.ApplyStyleSheetSkin(Me)
        label.ID = "lblMessage"
        label.CssClass = "field-error"
        ' With view state off, any message text set on one request is not restored on the next
        ' postback, so it disappears unless set again.
        label.EnableViewState = False
        Me.__PageInspector_SetTraceData(New Object() {label, Nothing, 3127, 91, False})
        Return label
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnLogin() As Button
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim button As Button
        If activator IsNot Nothing Then
            button = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
        Else
            button = New Button()
        End If
        btnLogin = button
        button.ApplyStyleSheetSkin(Me)
        button.ID = "btnLogin"
        ' No click handler is attached here; clicking posts the form back, and both required-field
        ' validators run first because the button validates by default.
        button.Text = "Enter workspace"
        button.CssClass = "button button-primary"
        Me.__PageInspector_SetTraceData(New Object() {button, Nothing, 3240, 99, False})
        Return button
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlform1() As HtmlForm
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim form As HtmlForm
        If activator IsNot Nothing Then
            form = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HtmlForm)), HtmlForm)
        Else
            form = New HtmlForm()
        End If
        ' The form is stored in form1 before its children are built, just as each child factory
        ' stores its own control.
        form1 = form
        form.ID = "form1"
        Dim summary As ValidationSummary = __BuildControlValidationSummary1()
        Dim userNameBox As TextBox
        Dim userNameValidator As RequiredFieldValidator
        Dim passwordBox As TextBox
        Dim passwordValidator As RequiredFieldValidator
        Dim rememberMeBox As CheckBox
        Dim messageLabel As Label
        Dim loginButton As Button
        Dim parser As IParserAccessor = form
        ' The form's children are added in this fixed order, so __Renderform1 finds the summary at
        ' 0, username box 1, its validator 2, password box 3, its validator 4, checkbox 5, message
        ' label 6 and button 7.
        parser.AddParsedSubObject(summary)
        userNameBox = __BuildControltxtUserName()
        parser.AddParsedSubObject(userNameBox)
        userNameValidator = __BuildControlrfvUserName()
        parser.AddParsedSubObject(userNameValidator)
        passwordBox = __BuildControltxtPassword()
        parser.AddParsedSubObject(passwordBox)
        passwordValidator = __BuildControlrfvPassword()
        parser.AddParsedSubObject(passwordValidator)
        rememberMeBox = __BuildControlchkRememberMe()
        parser.AddParsedSubObject(rememberMeBox)
        messageLabel = __BuildControllblMessage()
        parser.AddParsedSubObject(messageLabel)
        loginButton = __BuildControlbtnLogin()
        parser.AddParsedSubObject(loginButton)
        ' The form still emits its own start and end tags and hidden fields; the delegate supplies
        ' only the content between them.
        form.SetRenderMethodDelegate(New RenderMethod(AddressOf __Renderform1))
        Me.__PageInspector_SetTraceData(New Object() {form, Nothing, 467, 32, False})
        Return form
    End Function

    Private Sub __Renderform1(ByVal writer As HtmlTextWriter, ByVal parameterContainer As Control)
        Me.__PageInspector_EndRenderTracing(New Object() {writer})
        Me.__PageInspector_BeginRenderTracing(New Object() {writer, "/Account/Login.aspx", 499, 102, True})
        writer.Write(vbLf & "        <div class=""login-shell"">" & vbLf & "            <section class=""login-hero"">" & vbLf & "                <img src=""")
        Me.__PageInspector_EndRenderTracing(New Object() {writer})
        Me.__PageInspector_BeginRenderTracing(New Object() {writer, "/Account/Login.aspx", 601, 57, False})
        ' The logo path is resolved against the application root the same way as the stylesheet
        ' link in the head.
        writer.Write(Me.ResolveUrl("~/Content/pelnolia-website-logo.svg"))
        Me.__PageInspector_EndRenderTracing(New Object() {writer})
        Me.__PageInspector_BeginRenderTracing(New Object() {writer, "/Account/Login.aspx", 658, 1193, True})
        ' Writes the 1193 characters that start at offset 0 of the string resource; this depends
        ' on SetStringResourcePointer having run in FrameworkInitialize.
        Me.WriteUTF8ResourceString(writer, 0, 1193, True)
        Me.__PageInspector_EndRenderTracing(New Object() {writer})
        ' Each RenderControl call here uses an index that must match the AddParsedSubObject order
        ' in __BuildControlform1; inserting a control there without updating these indices would
        ' render the wrong control in each slot.
        parameterContainer.Controls(0).RenderControl(writer)
        Me.__PageInspector_BeginRenderTracing(New Object() {writer, "/Account/Login.aspx", 1945, 84, True})
        writer.Write(vbLf & vbLf & "                    <label for=""txtUserName"">Username</label>" & vbLf & "                    ")
        Me.__PageInspector_EndRenderTracing(New Object() {writer})
        parameterContainer.Controls(1).RenderControl(writer)
        Me.__PageInspector_BeginRenderTracing(New Object() {writer, "/Account/Login.aspx", 2114, 21, True})
        writer.Write(vbLf & "                    ")
        Me.__PageInspector_EndRenderTracing(New Object() {writer})
        parameterContainer.Controls(2).RenderControl(writer)
        Me.__PageInspector_BeginRenderTracing(New Object() {writer, "/Account/Login.aspx", 2403, 84, True})
        writer.Write(vbLf & vbLf & "                    <label for=""txtPassword"">Password</label>" & vbLf & "                    ")
        Me.__PageInspector_EndRenderTracing(New Object() {writer})
        parameterContainer.Controls(3).RenderControl(writer)
        Me.__PageInspector_BeginRenderTracing(New Object() {writer, "/Account/Login.aspx", 2592, 21, True})
        writer.Write(vbLf & "                    ")
        Me.__PageInspector_EndRenderTracing(New Object() {writer})
        parameterContainer.Controls(4).RenderControl(writer)
        Me.__PageInspector_BeginRenderTracing(New Object() {writer, "/Account/Login.aspx", 2881, 75, True})
        writer.Write(vbLf & vbLf & "                    <label class=""checkbox-row"">" & vbLf & "                        ")
        Me.__PageInspector_EndRenderTracing(New Object() {writer})
        ' The checkbox renders inside the literal label markup written just before it, so its
        ' caption comes from the span that follows.
        parameterContainer.Controls(5).RenderControl(writer)
        Me.__PageInspector_BeginRenderTracing(New Object() {writer, "/Account/Login.aspx", 3006, 121, True})
        writer.Write(vbLf & "                        <span>Keep me signed in on this device</span>" & vbLf & "                    </label>" & vbLf & vbLf & "                    ")
        Me.__PageInspector_EndRenderTracing(New Object() {writer})
        parameterContainer.Controls(6).RenderControl(writer)
        Me.__PageInspector_BeginRenderTracing(New Object() {writer, "/Account/Login.aspx", 3218, 22, True})
        writer.Write(vbLf & vbLf & "                    ")
        Me.__PageInspector_EndRenderTracing(New Object() {writer})
        parameterContainer.Controls(7).RenderControl(writer)
        Me.__PageInspector_BeginRenderTracing(New Object() {writer, "/Account/Login.aspx", 3339, 66, True})
        writer.Write(vbLf & "                </div>" & vbLf & "            </section>" & vbLf & "        </div>" & vbLf & "    ")
        Me.__PageInspector_EndRenderTracing(New Object() {writer})
        ' Like the head delegate, this ends with a Begin call whose span stays open after the
        ' method returns.
        Me.__PageInspector_BeginRenderTracing(New Object() {writer, "/Account/Login.aspx", 3405, 7, False})
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control9() As LiteralControl
        ' Closes the body and html tags opened by the first literal and the body literal.
        Dim literal As LiteralControl = New LiteralControl(vbLf & "</body>" & vbLf & "</html>" & vbLf)
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3412, 17, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As account_login_aspx)
        ' Culture is initialized before any control is created, so the controls are built under
        ' the request's culture settings.
        Me.InitializeCulture()
        Dim openingLiteral As LiteralControl = __BuildControl__control2()
        Dim head As HtmlHead
        Dim bodyLiteral As LiteralControl
        Dim form As HtmlForm
        Dim closingLiteral As LiteralControl
        ' The page itself has no render delegate, so these five children render in the order they
        ' are added.
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(openingLiteral)
        head = __BuildControl__control3()
        parser.AddParsedSubObject(head)
        bodyLiteral = __BuildControl__control8()
        parser.AddParsedSubObject(bodyLiteral)
        form = __BuildControlform1()
        parser.AddParsedSubObject(form)
        closingLiteral = __BuildControl__control9()
        parser.AddParsedSubObject(closingLiteral)
    End Sub

    <DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        ' The base initialization runs first; the steps below build on the page it has set up.
        MyBase.FrameworkInitialize()
        ' The resource pointer must be set before rendering, because __Renderform1 writes part of
        ' the form's markup from it.
        Me.SetStringResourcePointer(__stringResource, 0)
        __BuildControlTree(Me)
        ' Registers the shared page and code-file dependency list built in the constructor with
        ' this instance.
        Me.AddWrappedFileDependencies(__fileDependencies)
        ' Turns on request validation so form, query string and cookie values are checked when
        ' they are first read, after the tree is built.
        Me.Request.ValidateInput()
    End Sub

    <DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        ' A fixed value identifies this page type to the framework; it does not depend on instance
        ' state.
        Return 1268110303
    End Function

    <DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
        ' Delegates all request handling to the base page, which calls FrameworkInitialize and
        ' runs the page life cycle.
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
