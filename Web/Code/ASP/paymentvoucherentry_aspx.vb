' Builds the payment voucher entry page at run time. The constructor records the page's path and,
' once per application domain, the four files the page depends on. FrameworkInitialize then builds
' the control tree, registers those dependencies and turns on request validation. The tree is two
' content templates for a master page; each template method calls a chain of small builder
' functions, each returning one literal markup fragment or one configured server control, and adds
' them in order so that tags opened in one fragment close correctly in a later one. Each server
' control is also stored in an inherited field so page logic can reach it, and each builder
' reports its control to an optional tracing helper found by reflection.
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP
    ''' <summary>
    ''' Page class served for the voucher entry URL. The control fields it assigns, such as
    ''' hidVoucherId and txtAmount, are not declared here, so they come from
    ''' PaymentVoucherEntryPage. Implementing IRequiresSessionState gives each request read and
    ''' write access to session state.
    ''' </summary>
    <CompilerGlobalScope>
    Public Class paymentvoucherentry_aspx
        Inherits Global.PaymentVoucherEntryPage
        Implements System.Web.SessionState.IRequiresSessionState

        ''' <summary>
        ''' Shared across every instance and request. The first constructor call fills the
        ''' dependency list, and later instances reuse them.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Holds whatever GetWrappedFileDependencies returned for the four paths.
        ''' FrameworkInitialize passes this same object to AddWrappedFileDependencies on every
        ''' request, so it must be filled by the constructor before the first FrameworkInitialize
        ''' runs.
        ''' </summary>
        Private Shared __fileDependencies As Object
        ''' <summary>
        ''' Resolved once, when the type is first initialised, so the reflection lookup is not
        ''' repeated per request. If the helper type or its method cannot be found, this stays
        ''' Nothing and every trace call in the class does nothing.
        ''' </summary>
        Private Shared __PageInspector_SetTraceDataMethod As MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        ''' <summary>
        ''' Runs for every request, because a new page instance is created for each one. It sets the
        ''' per-instance path and timeout each time but fills the shared dependency list only while
        ''' the shared flag is still False.
        ''' </summary>
        <DebuggerNonUserCode>
        Public Sub New()
            ' Set first so that any path-relative work done by the page or its base classes later
            ' in the request resolves against the page's own location.
            Me.AppRelativeVirtualPath = "~/PaymentVoucherEntry.aspx"
            ' Only the first instance wraps the dependency paths; later instances skip straight to
            ' the timeout line and reuse the stored result.
            If Not __initialized Then
                ' VB array bounds are upper indexes, so (3) makes four slots, 0 to 3, which the
                ' next four lines fill exactly.
                Dim dependencies(3) As String
                ' The page's markup, its master page and the two code files are listed, so a
                ' change to any of the four is treated as a change to this page.
                dependencies(0) = "~/PaymentVoucherEntry.aspx"
                dependencies(1) = "~/MasterPages/Site.master"
                dependencies(2) = "~/MasterPages/Site.master.vb"
                dependencies(3) = "~/PaymentVoucherEntry.aspx.vb"
                ' The flag is set only after the wrapped list is stored, so a later instance that
                ' sees True also finds a filled list.
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' ScriptTimeout is measured in seconds, so 30000000 seconds is about 347 days; in
            ' practice requests to this page are not cut short by this limit.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False means methods named by convention, such as Page_Load, are not hooked up
        ''' automatically. Any event handler for this page has to be attached explicitly, for
        ''' example with Handles or AddHandler.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Builds the plain text placed in the TitleContent placeholder; it repeats the Title value
        ''' set in __BuildControlTree.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Function __BuildControl__control2() As LiteralControl
            Dim literal As New LiteralControl("Payment Voucher")
            literal.TemplateControl = Me
            ' Every builder in this class makes a call of this shape: a five-item array holding
            ' the control, Nothing, two integers and a Boolean. In this file the Boolean is True
            ' for literal fragments and False for server controls.
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 309, 15, True})
            Return literal
        End Function

        ''' <summary>
        ''' Type.GetType is called with throwOnError False, so a missing or unloadable assembly
        ''' yields Nothing instead of an exception. GetMethod likewise yields Nothing when no public
        ''' method of that name exists, so both failure paths end in a Nothing result.
        ''' </summary>
        Private Shared Function __PageInspector_LoadHelper(helperName As String) As MethodInfo
            Dim helperType As Type = Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=17.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
            If helperType IsNot Nothing Then
                ' Looked up by name only; the method found is later invoked as a static method
                ' with the five-item argument array, so its parameters must match that shape.
                Return helperType.GetMethod(helperName)
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Guard point for all tracing. Each builder calls this unconditionally, and the check here
        ''' is what keeps a missing helper from turning into a NullReferenceException.
        ''' </summary>
        Private Sub __PageInspector_SetTraceData(parameters As Object())
            If __PageInspector_SetTraceDataMethod IsNot Nothing Then
                ' Passing Nothing as the target invokes the method as shared; the array elements
                ' become the method's arguments in order.
                __PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
            End If
        End Sub

        ''' <summary>
        ''' Template body for the TitleContent placeholder. It receives the container created from
        ''' the master page and adds the title text as its only child.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Sub __BuildControlContent1(__ctrl As Control)
            Dim literal As LiteralControl = Me.__BuildControl__control2()
            ' AddParsedSubObject is reached through IParserAccessor; for a plain container it
            ' appends the object to the container's Controls collection.
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(literal)
        End Sub

        ''' <summary>
        ''' Opens the section and article elements that wrap the whole main content; their closing
        ''' tags are emitted by __BuildControl__control32, so these two fragments must stay first
        ''' and last in __BuildControlContent2.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Function __BuildControl__control3() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "    <section class=""security-page voucher-entry-screen"">" & vbLf & "        <article class=""panel-card security-card voucher-entry-card"">" & vbLf & "            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 416, 140, True})
            Return literal
        End Function

        ''' <summary>
        ''' Every server-control builder below follows this pattern. When
        ''' HttpRuntime.WebObjectActivator is set, the control instance is requested from it;
        ''' otherwise the control is created directly. The activator must hand back the requested
        ''' type, since DirectCast fails with InvalidCastException for anything else.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Function __BuildControlhidVoucherId() As HiddenField
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As HiddenField
            If activator IsNot Nothing Then
                ctrl = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(HiddenField)), HiddenField)
            Else
                ctrl = New HiddenField()
            End If
            ' Stored in the inherited field before its ID and other properties are set, so the
            ' field and the tree hold the same instance.
            Me.hidVoucherId = ctrl
            ctrl.TemplateControl = Me
            ' A hidden field has no default value here, so until code sets it the field posts back
            ' an empty string.
            ctrl.ID = "hidVoucherId"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 556, 52, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control4() As LiteralControl
            ' Opens the heading block and the h2 that litVoucherHeading fills; the h2 is closed by
            ' __BuildControl__control5.
            Dim literal As New LiteralControl(vbLf & "            <div class=""section-heading voucher-entry-heading"">" & vbLf & "                <div>" & vbLf & "                    <h2>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 608, 111, True})
            Return literal
        End Function

        ''' <summary>
        ''' Literal rather than Label, so its text is written into the h2 without an extra span
        ''' element around it.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Function __BuildControllitVoucherHeading() As Literal
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As Literal
            If activator IsNot Nothing Then
                ctrl = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(Literal)), Literal)
            Else
                ctrl = New Literal()
            End If
            Me.litVoucherHeading = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "litVoucherHeading"
            ' Default heading; code that loads an existing voucher can overwrite this Text, and
            ' the literal keeps whatever it was last set to through view state across postbacks.
            ctrl.Text = "New Payment Voucher"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 719, 80, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control5() As LiteralControl
            ' Closes the h2 opened in __BuildControl__control4 and opens the paragraph that the
            ' subheading literal fills.
            Dim literal As New LiteralControl("</h2>" & vbLf & "                    <p>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 799, 29, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllitVoucherSubheading() As Literal
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As Literal
            If activator IsNot Nothing Then
                ctrl = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(Literal)), Literal)
            Else
                ctrl = New Literal()
            End If
            Me.litVoucherSubheading = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "litVoucherSubheading"
            ' Default subheading text, shown until code replaces it.
            ctrl.Text = "Create payment vouchers with clean category mapping, account selection, and cheque tracking in one place."
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 828, 169, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control6() As LiteralControl
            ' Closes the subheading paragraph and the inner div of the heading block, leaving the
            ' outer heading div open for the back link.
            Dim literal As New LiteralControl("</p>" & vbLf & "                </div>" & vbLf & "                ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 997, 44, True})
            Return literal
        End Function

        ''' <summary>
        ''' Text content of the back link; it is added to the link, not to the page, by
        ''' __BuildControllnkBackToVoucherList.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Function __BuildControl__control7() As LiteralControl
            Dim literal As New LiteralControl("Back to Vouchers")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1183, 16, True})
            Return literal
        End Function

        ''' <summary>
        ''' Builds the link back to the voucher list, with its caption supplied by a child literal
        ''' instead of the Text property.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Function __BuildControllnkBackToVoucherList() As HyperLink
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As HyperLink
            If activator IsNot Nothing Then
                ctrl = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(HyperLink)), HyperLink)
            Else
                ctrl = New HyperLink()
            End If
            Me.lnkBackToVoucherList = ctrl
            ctrl.TemplateControl = Me
            ' The page's style sheet theme skin is applied before the properties set below, so the
            ' explicit ID, URL and CssClass win over skin values.
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lnkBackToVoucherList"
            ' The leading ~ is resolved against the application root when the link renders, so the
            ' link keeps working if the application is hosted under a virtual directory.
            ctrl.NavigateUrl = "~/PaymentVouchers.aspx"
            ctrl.CssClass = "button button-secondary button-inline"
            Dim child As LiteralControl = Me.__BuildControl__control7()
            Dim parser As IParserAccessor = ctrl
            ' The caption literal is handed to the link through the same parser interface, making
            ' it the link's content.
            parser.AddParsedSubObject(child)
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1041, 174, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control8() As LiteralControl
            ' Closes the outer heading div opened in __BuildControl__control4.
            Dim literal As New LiteralControl(vbLf & "            </div>" & vbLf & "            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1215, 32, True})
            Return literal
        End Function

        ''' <summary>
        ''' Message label for status text. No Text is set here, so it renders nothing visible until
        ''' code assigns a message.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Function __BuildControllblVoucherMessage() As Label
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As Label
            If activator IsNot Nothing Then
                ctrl = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                ctrl = New Label()
            End If
            Me.lblVoucherMessage = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblVoucherMessage"
            ctrl.CssClass = "status-message"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1247, 77, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control9() As LiteralControl
            ' Whitespace only; it separates the message label from the audit panel in the rendered
            ' markup.
            Dim literal As New LiteralControl(vbLf & vbLf & "            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1324, 14, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control10() As LiteralControl
            ' First of three fragments that build the audit grid inside pnlVoucherAudit: this one
            ' opens two divs and a Created label, __BuildControl__control11 closes one div and
            ' opens the next, and __BuildControl__control12 closes the remaining two.
            Dim literal As New LiteralControl(vbLf & "                <div class=""voucher-audit-grid"">" & vbLf & "                    <div><label>Created</label>")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1416, 97, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllblCreatedAudit() As Label
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As Label
            If activator IsNot Nothing Then
                ctrl = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                ctrl = New Label()
            End If
            Me.lblCreatedAudit = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblCreatedAudit"
            ctrl.CssClass = "voucher-audit-value"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1513, 80, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control11() As LiteralControl
            ' Closes the Created cell and opens the Last updated cell of the audit grid.
            Dim literal As New LiteralControl("</div>" & vbLf & "                    <div><label>Last updated</label>")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1593, 59, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllblModifiedAudit() As Label
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As Label
            If activator IsNot Nothing Then
                ctrl = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                ctrl = New Label()
            End If
            Me.lblModifiedAudit = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblModifiedAudit"
            ctrl.CssClass = "voucher-audit-value"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1652, 81, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control12() As LiteralControl
            ' Closes the Last updated cell and the audit grid div, leaving the markup balanced
            ' before the panel itself closes.
            Dim literal As New LiteralControl("</div>" & vbLf & "                </div>" & vbLf & "            ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1733, 42, True})
            Return literal
        End Function

        ''' <summary>
        ''' Wraps the audit grid in a Panel, so setting the panel's Visible to False hides both
        ''' audit values together. The five children must be added in this order: the literals carry
        ''' tag fragments, and reordering them would break the div nesting counted in
        ''' __BuildControl__control10.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Function __BuildControlpnlVoucherAudit() As Panel
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As Panel
            If activator IsNot Nothing Then
                ctrl = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(Panel)), Panel)
            Else
                ctrl = New Panel()
            End If
            Me.pnlVoucherAudit = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "pnlVoucherAudit"
            ctrl.CssClass = "voucher-audit-panel"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(Me.__BuildControl__control10())
            parser.AddParsedSubObject(Me.__BuildControllblCreatedAudit())
            parser.AddParsedSubObject(Me.__BuildControl__control11())
            parser.AddParsedSubObject(Me.__BuildControllblModifiedAudit())
            parser.AddParsedSubObject(Me.__BuildControl__control12())
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1338, 449, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control13() As LiteralControl
            ' Opens the entry grid, the Voucher basics section and its two-column form grid, then
            ' starts the cell for the payment date. The label's for attribute names the plain
            ' control ID, while the rendered input id depends on the naming containers it sits in.
            Dim literal As New LiteralControl(vbLf & vbLf & "            <div class=""voucher-entry-grid"">" & vbLf & "                <section class=""panel-card voucher-entry-section"">" & vbLf & "                    <div class=""section-heading-inline"">" & vbLf & "                        <h3>Voucher basics</h3>" & vbLf & "                        <p>Date, amount, and remarks.</p>" & vbLf & "                    </div>" & vbLf & "                    <div class=""security-form-grid security-form-grid-two"">" & vbLf & "                        <div>" & vbLf & "                            <label for=""txtVoucherDate"">Date of payment</label>" & vbLf & "                            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1787, 518, True})
            Return literal
        End Function

        ''' <summary>
        ''' Date input for the payment date. TextMode Date renders an HTML date input, which
        ''' browsers post in yyyy-MM-dd form, for example 2020-03-05 rather than a local format.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Function __BuildControltxtVoucherDate() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As TextBox
            If activator IsNot Nothing Then
                ctrl = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                ctrl = New TextBox()
            End If
            Me.txtVoucherDate = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtVoucherDate"
            ctrl.CssClass = "text-input"
            ctrl.TextMode = TextBoxMode.Date
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2305, 88, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control14() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                        </div>" & vbLf & "                        <div>" & vbLf & "                            <label for=""txtAmount"">Amount</label>" & vbLf & "                            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2393, 156, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtAmount() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As TextBox
            If activator IsNot Nothing Then
                ctrl = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                ctrl = New TextBox()
            End If
            Me.txtAmount = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtAmount"
            ctrl.CssClass = "text-input"
            ' Default text shown in a new form. The box holds text only and no validator is
            ' attached here, so any number parsing is left to the page logic.
            ctrl.Text = "0.00"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2549, 79, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control15() As LiteralControl
            ' Closes the amount cell and opens a cell spanning two columns for the remarks box.
            Dim literal As New LiteralControl(vbLf & "                        </div>" & vbLf & "                        <div class=""form-span-2"">" & vbLf & "                            <label for=""txtRemarks"">Remarks</label>" & vbLf & "                            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2628, 178, True})
            Return literal
        End Function

        ''' <summary>
        ''' Remarks box: MultiLine renders a textarea five rows tall, with MaxLength set to 1000 on
        ''' the control.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Function __BuildControltxtRemarks() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As TextBox
            If activator IsNot Nothing Then
                ctrl = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                ctrl = New TextBox()
            End If
            Me.txtRemarks = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtRemarks"
            ctrl.CssClass = "text-input"
            ctrl.TextMode = TextBoxMode.MultiLine
            ctrl.Rows = 5
            ctrl.MaxLength = 1000
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2806, 115, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control16() As LiteralControl
            ' Closes the Voucher basics section and opens the Payment routing section with its
            ' two-column grid, then starts the cell for the paid-to category list.
            Dim literal As New LiteralControl(vbLf & "                        </div>" & vbLf & "                    </div>" & vbLf & "                </section>" & vbLf & vbLf & "                <section class=""panel-card voucher-entry-section"">" & vbLf & "                    <div class=""section-heading-inline"">" & vbLf & "                        <h3>Payment routing</h3>" & vbLf & "                        <p>Choose where the payment goes and where it comes from.</p>" & vbLf & "                    </div>" & vbLf & "                    <div class=""security-form-grid security-form-grid-two"">" & vbLf & "                        <div>" & vbLf & "                            <label for=""ddlPaidToCategory"">Paid to account category</label>" & vbLf & "                            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2921, 599, True})
            Return literal
        End Function

        ''' <summary>
        ''' Category list for the payee side. No items are declared here, so it is empty until code
        ''' fills it.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Function __BuildControlddlPaidToCategory() As DropDownList
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As DropDownList
            If activator IsNot Nothing Then
                ctrl = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(DropDownList)), DropDownList)
            Else
                ctrl = New DropDownList()
            End If
            Me.ddlPaidToCategory = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ddlPaidToCategory"
            ctrl.CssClass = "text-input"
            ' AutoPostBack posts the form as soon as the selection changes, so the server can
            ' react to the new category before the rest of the form is submitted.
            ctrl.AutoPostBack = True
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3520, 100, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control17() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                        </div>" & vbLf & "                        <div>" & vbLf & "                            <label for=""ddlPaidTo"">Paid to</label>" & vbLf & "                            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3620, 157, True})
            Return literal
        End Function

        ''' <summary>
        ''' Payee list. Unlike the category list it has no AutoPostBack, so its selection only
        ''' reaches the server with the next postback raised by some other control.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Function __BuildControlddlPaidTo() As DropDownList
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As DropDownList
            If activator IsNot Nothing Then
                ctrl = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(DropDownList)), DropDownList)
            Else
                ctrl = New DropDownList()
            End If
            Me.ddlPaidTo = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ddlPaidTo"
            ctrl.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3777, 72, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control18() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                        </div>" & vbLf & "                        <div>" & vbLf & "                            <label for=""ddlPaidFromCategory"">Paid from</label>" & vbLf & "                            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3849, 169, True})
            Return literal
        End Function

        ''' <summary>
        ''' Category list for the paying side, also empty until code fills it.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Function __BuildControlddlPaidFromCategory() As DropDownList
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As DropDownList
            If activator IsNot Nothing Then
                ctrl = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(DropDownList)), DropDownList)
            Else
                ctrl = New DropDownList()
            End If
            Me.ddlPaidFromCategory = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ddlPaidFromCategory"
            ctrl.CssClass = "text-input"
            ' Posts back on selection change, the same as ddlPaidToCategory; these two category
            ' lists are the only AutoPostBack controls in this page.
            ctrl.AutoPostBack = True
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4018, 102, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control19() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                        </div>" & vbLf & "                        <div>" & vbLf & "                            <label for=""ddlPaidFrom"">Paid from account</label>" & vbLf & "                            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4120, 169, True})
            Return literal
        End Function

        ''' <summary>
        ''' Source-account list; like ddlPaidTo it has no AutoPostBack and starts empty.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Function __BuildControlddlPaidFrom() As DropDownList
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As DropDownList
            If activator IsNot Nothing Then
                ctrl = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(DropDownList)), DropDownList)
            Else
                ctrl = New DropDownList()
            End If
            Me.ddlPaidFrom = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ddlPaidFrom"
            ctrl.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4289, 74, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control20() As LiteralControl
            ' Closes the Payment routing section and opens the wide Bank instrument details
            ' section. That section is closed by __BuildControl__control26, after pnlBankFields,
            ' so the panel sits inside it.
            Dim literal As New LiteralControl(vbLf & "                        </div>" & vbLf & "                    </div>" & vbLf & "                </section>" & vbLf & vbLf & "                <section class=""panel-card voucher-entry-section voucher-entry-section-wide"">" & vbLf & "                    <div class=""section-heading-inline"">" & vbLf & "                        <h3>Bank instrument details</h3>" & vbLf & "                        <p>Fill these only when the payment is issued through cheque or bank instrument.</p>" & vbLf & "                    </div>" & vbLf & "                    ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4363, 451, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control21() As LiteralControl
            ' Opens the first grid cell inside pnlBankFields, for the cheque date.
            Dim literal As New LiteralControl(vbLf & "                        <div>" & vbLf & "                            <label for=""txtChequeDate"">Cheque date</label>" & vbLf & "                            ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4914, 134, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtChequeDate() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As TextBox
            If activator IsNot Nothing Then
                ctrl = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                ctrl = New TextBox()
            End If
            Me.txtChequeDate = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtChequeDate"
            ctrl.CssClass = "text-input"
            ctrl.TextMode = TextBoxMode.Date
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5048, 87, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control22() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                        </div>" & vbLf & "                        <div>" & vbLf & "                            <label for=""txtInstrumentNo"">Instrument no</label>" & vbLf & "                            ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 5135, 169, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtInstrumentNo() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As TextBox
            If activator IsNot Nothing Then
                ctrl = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                ctrl = New TextBox()
            End If
            Me.txtInstrumentNo = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtInstrumentNo"
            ctrl.CssClass = "text-input"
            ctrl.MaxLength = 100
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5304, 89, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control23() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                        </div>" & vbLf & "                        <div>" & vbLf & "                            <label for=""ddlChequeStatus"">Cheque status</label>" & vbLf & "                            ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 5393, 169, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlddlChequeStatus() As DropDownList
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As DropDownList
            If activator IsNot Nothing Then
                ctrl = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(DropDownList)), DropDownList)
            Else
                ctrl = New DropDownList()
            End If
            Me.ddlChequeStatus = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ddlChequeStatus"
            ctrl.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5562, 78, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control24() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                        </div>" & vbLf & "                        <div>" & vbLf & "                            <label for=""txtChequeStatusDate"">Cheque status date</label>" & vbLf & "                            ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 5640, 178, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtChequeStatusDate() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As TextBox
            If activator IsNot Nothing Then
                ctrl = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                ctrl = New TextBox()
            End If
            Me.txtChequeStatusDate = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtChequeStatusDate"
            ctrl.CssClass = "text-input"
            ctrl.TextMode = TextBoxMode.Date
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5818, 93, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control25() As LiteralControl
            ' Closes the last cell of the bank grid; the panel's own div closes after this
            ' fragment.
            Dim literal As New LiteralControl(vbLf & "                        </div>" & vbLf & "                    ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 5911, 52, True})
            Return literal
        End Function

        ''' <summary>
        ''' Groups the four bank instrument inputs in a three-column grid. Because all four sit
        ''' inside this Panel, setting its Visible to False hides and leaves out every one of them
        ''' at once. The nine children alternate label fragments and inputs and must stay in this
        ''' order.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Function __BuildControlpnlBankFields() As Panel
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As Panel
            If activator IsNot Nothing Then
                ctrl = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(Panel)), Panel)
            Else
                ctrl = New Panel()
            End If
            Me.pnlBankFields = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "pnlBankFields"
            ctrl.CssClass = "security-form-grid security-form-grid-three"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(Me.__BuildControl__control21())
            parser.AddParsedSubObject(Me.__BuildControltxtChequeDate())
            parser.AddParsedSubObject(Me.__BuildControl__control22())
            parser.AddParsedSubObject(Me.__BuildControltxtInstrumentNo())
            parser.AddParsedSubObject(Me.__BuildControl__control23())
            parser.AddParsedSubObject(Me.__BuildControlddlChequeStatus())
            parser.AddParsedSubObject(Me.__BuildControl__control24())
            parser.AddParsedSubObject(Me.__BuildControltxtChequeStatusDate())
            parser.AddParsedSubObject(Me.__BuildControl__control25())
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4814, 1161, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control26() As LiteralControl
            ' Closes the bank instrument section and the entry grid, then opens the action bar
            ' that holds the Save and Clear buttons.
            Dim literal As New LiteralControl(vbLf & "                </section>" & vbLf & "            </div>" & vbLf & vbLf & "            <div class=""security-actions voucher-entry-actions"">" & vbLf & "                ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 5975, 129, True})
            Return literal
        End Function

        ''' <summary>
        ''' Save button. No Click handler is attached in this file, and with SupportAutoEvents False
        ''' nothing is wired by naming convention either.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Function __BuildControlbtnSaveVoucher() As Button
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As Button
            If activator IsNot Nothing Then
                ctrl = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                ctrl = New Button()
            End If
            Me.btnSaveVoucher = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnSaveVoucher"
            ctrl.Text = "Save Payment Voucher"
            ctrl.CssClass = "button button-primary"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 6104, 110, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control27() As LiteralControl
            ' Whitespace only; it separates the two action buttons in the rendered markup.
            Dim literal As New LiteralControl(vbLf & "                ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 6214, 17, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlbtnClearVoucher() As Button
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As Button
            If activator IsNot Nothing Then
                ctrl = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                ctrl = New Button()
            End If
            Me.btnClearVoucher = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnClearVoucher"
            ctrl.Text = "Clear"
            ctrl.CssClass = "button button-secondary"
            ' CausesValidation False lets the Clear button post back even when validators on the
            ' page would fail.
            ctrl.CausesValidation = False
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 6231, 123, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control28() As LiteralControl
            ' Closes the action bar div before the delete panel begins.
            Dim literal As New LiteralControl(vbLf & "            </div>" & vbLf & vbLf & "            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 6354, 33, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control29() As LiteralControl
            ' Opens the delete section inside pnlDeleteVoucher: a divider, a heading, and the form
            ' grid cell that holds the delete reason box.
            Dim literal As New LiteralControl(vbLf & "                <div class=""security-divider""></div>" & vbLf & "                <div class=""section-heading-inline"">" & vbLf & "                    <h3>Delete Voucher</h3>" & vbLf & "                    <p>Admins can soft-delete this voucher with a mandatory reason.</p>" & vbLf & "                </div>" & vbLf & "                <div class=""security-form-grid"">" & vbLf & "                    <div>" & vbLf & "                        <label for=""txtDeleteReason"">Delete reason</label>" & vbLf & "                        ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 6467, 436, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtDeleteReason() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As TextBox
            If activator IsNot Nothing Then
                ctrl = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                ctrl = New TextBox()
            End If
            Me.txtDeleteReason = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtDeleteReason"
            ctrl.CssClass = "text-input"
            ctrl.TextMode = TextBoxMode.MultiLine
            ctrl.Rows = 3
            ctrl.MaxLength = 500
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 6903, 119, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control30() As LiteralControl
            ' Closes the reason cell and grid, then opens the action div that holds the delete
            ' button.
            Dim literal As New LiteralControl(vbLf & "                    </div>" & vbLf & "                </div>" & vbLf & "                <div class=""security-actions"">" & vbLf & "                    ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 7022, 118, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlbtnDeleteVoucher() As Button
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As Button
            If activator IsNot Nothing Then
                ctrl = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                ctrl = New Button()
            End If
            Me.btnDeleteVoucher = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnDeleteVoucher"
            ctrl.Text = "Delete Voucher"
            ctrl.CssClass = "button button-danger button-inline"
            ctrl.CausesValidation = False
            ' The browser shows a confirmation dialog first; if the user cancels, confirm returns
            ' false and the postback is stopped, so the server click only happens after the user
            ' confirms.
            ctrl.OnClientClick = "return confirm('Delete this payment voucher?');"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 7140, 208, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control31() As LiteralControl
            ' Closes the delete action div; the panel's own div closes after it.
            Dim literal As New LiteralControl(vbLf & "                </div>" & vbLf & "            ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 7348, 36, True})
            Return literal
        End Function

        ''' <summary>
        ''' Wraps the whole delete section, so setting this one panel's Visible to False removes the
        ''' reason box and the delete button together.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Function __BuildControlpnlDeleteVoucher() As Panel
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As Panel
            If activator IsNot Nothing Then
                ctrl = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(Panel)), Panel)
            Else
                ctrl = New Panel()
            End If
            Me.pnlDeleteVoucher = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "pnlDeleteVoucher"
            ctrl.CssClass = "voucher-delete-panel"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(Me.__BuildControl__control29())
            parser.AddParsedSubObject(Me.__BuildControltxtDeleteReason())
            parser.AddParsedSubObject(Me.__BuildControl__control30())
            parser.AddParsedSubObject(Me.__BuildControlbtnDeleteVoucher())
            parser.AddParsedSubObject(Me.__BuildControl__control31())
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 6387, 1009, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control32() As LiteralControl
            ' Closes the article and section opened by __BuildControl__control3, ending the main
            ' content markup.
            Dim literal As New LiteralControl(vbLf & "        </article>" & vbLf & "    </section>" & vbLf)
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 7396, 35, True})
            Return literal
        End Function

        ''' <summary>
        ''' Template body for the MainContent placeholder. The 35 children are added in a fixed
        ''' order that is both the rendering order and their index in the container's Controls
        ''' collection; the literal fragments only form balanced markup in this sequence.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Sub __BuildControlContent2(__ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(Me.__BuildControl__control3())
            ' The hidden voucher id sits first among the server controls, directly inside the
            ' article element and outside every panel, so hiding a panel never removes it.
            parser.AddParsedSubObject(Me.__BuildControlhidVoucherId())
            parser.AddParsedSubObject(Me.__BuildControl__control4())
            parser.AddParsedSubObject(Me.__BuildControllitVoucherHeading())
            parser.AddParsedSubObject(Me.__BuildControl__control5())
            parser.AddParsedSubObject(Me.__BuildControllitVoucherSubheading())
            parser.AddParsedSubObject(Me.__BuildControl__control6())
            parser.AddParsedSubObject(Me.__BuildControllnkBackToVoucherList())
            parser.AddParsedSubObject(Me.__BuildControl__control8())
            parser.AddParsedSubObject(Me.__BuildControllblVoucherMessage())
            parser.AddParsedSubObject(Me.__BuildControl__control9())
            parser.AddParsedSubObject(Me.__BuildControlpnlVoucherAudit())
            parser.AddParsedSubObject(Me.__BuildControl__control13())
            parser.AddParsedSubObject(Me.__BuildControltxtVoucherDate())
            parser.AddParsedSubObject(Me.__BuildControl__control14())
            parser.AddParsedSubObject(Me.__BuildControltxtAmount())
            parser.AddParsedSubObject(Me.__BuildControl__control15())
            parser.AddParsedSubObject(Me.__BuildControltxtRemarks())
            parser.AddParsedSubObject(Me.__BuildControl__control16())
            parser.AddParsedSubObject(Me.__BuildControlddlPaidToCategory())
            parser.AddParsedSubObject(Me.__BuildControl__control17())
            parser.AddParsedSubObject(Me.__BuildControlddlPaidTo())
            parser.AddParsedSubObject(Me.__BuildControl__control18())
            parser.AddParsedSubObject(Me.__BuildControlddlPaidFromCategory())
            parser.AddParsedSubObject(Me.__BuildControl__control19())
            parser.AddParsedSubObject(Me.__BuildControlddlPaidFrom())
            parser.AddParsedSubObject(Me.__BuildControl__control20())
            parser.AddParsedSubObject(Me.__BuildControlpnlBankFields())
            parser.AddParsedSubObject(Me.__BuildControl__control26())
            parser.AddParsedSubObject(Me.__BuildControlbtnSaveVoucher())
            parser.AddParsedSubObject(Me.__BuildControl__control27())
            parser.AddParsedSubObject(Me.__BuildControlbtnClearVoucher())
            parser.AddParsedSubObject(Me.__BuildControl__control28())
            parser.AddParsedSubObject(Me.__BuildControlpnlDeleteVoucher())
            parser.AddParsedSubObject(Me.__BuildControl__control32())
        End Sub

        ''' <summary>
        ''' Sets page-level properties and registers the two content templates. MasterPageFile is
        ''' set here, during FrameworkInitialize, which runs before the point where the master page
        ''' is applied.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Sub __BuildControlTree(__ctrl As paymentvoucherentry_aspx)
            __ctrl.Title = "Payment Voucher"
            __ctrl.MasterPageFile = "~/MasterPages/Site.master"
            __ctrl.MaintainScrollPositionOnPostBack = True
            ' InitializeCulture is called before either template is registered, so culture
            ' settings made in it are already active when the content controls are created.
            Me.InitializeCulture()
            ' Each key must match the ID of a ContentPlaceHolder in the master page; the master
            ' instantiates the template into that placeholder, and a key with no matching
            ' placeholder raises an HttpException.
            Me.AddContentTemplate("TitleContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlContent1)))
            Me.AddContentTemplate("MainContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlContent2)))
            Dim parser As IParserAccessor = __ctrl
            ' Two whitespace literals added directly to the page; they carry no content.
            parser.AddParsedSubObject(New LiteralControl(vbLf))
            parser.AddParsedSubObject(New LiteralControl(vbLf))
        End Sub

        ''' <summary>
        ''' Order matters: the base initialisation runs first, then the control tree is built, then
        ''' the dependencies stored by the constructor are registered, and finally request
        ''' validation is switched on.
        ''' </summary>
        <DebuggerNonUserCode>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.__BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
            ' ValidateInput marks the form, query string and cookie collections for validation, so
            ' a request carrying potentially dangerous markup raises an
            ' HttpRequestValidationException when those collections are read.
            Me.Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -426631055
        End Function

        <DebuggerNonUserCode>
        Public Overrides Sub ProcessRequest(context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
