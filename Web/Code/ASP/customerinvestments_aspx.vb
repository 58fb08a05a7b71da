Imports System.Globalization
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP

    <CompilerGlobalScope>
    Partial Public Class customerinvestments_aspx
        Inherits Global.CustomerInvestmentsPage
        Implements System.Web.SessionState.IRequiresSessionState

        ''' <summary>
        ''' Shared by every instance of the page type for the life of the process. It turns True
        ''' only after __fileDependencies has been stored, so on the same thread an instance that
        ''' reads True finds the wrapped list already in place.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Typed as Object because it holds whatever GetWrappedFileDependencies returns.
        ''' FrameworkInitialize passes it back unchanged to AddWrappedFileDependencies, so those two
        ''' framework calls are the only producer and consumer of this value.
        ''' </summary>
        Private Shared __fileDependencies As Object
        ''' <summary>
        ''' Resolved once per type through reflection when the class is first used. Nothing means
        ''' tracing stays off for the life of the process.
        ''' </summary>
        Private Shared __PageInspector_SetTraceDataMethod As MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        ''' <summary>
        ''' The constructor runs before FrameworkInitialize. The shared dependency list is therefore
        ''' filled before FrameworkInitialize attaches it to this instance.
        ''' </summary>
        <DebuggerNonUserCode>
        Public Sub New()
            ' Sets the page's own application-relative path. Paths starting with ~ and relative
            ' URLs used by the page resolve against this location, so it must name the same .aspx
            ' file that opens the dependency list below.
            Me.AppRelativeVirtualPath = "~/CustomerInvestments.aspx"
            ' The dependency list is shared by all instances. Only the first
            ' instance to reach this point fills them, and later instances reuse the cached
            ' values.
            If Not __initialized Then
                ' VB array bounds are inclusive, so dependencies(3) holds four entries, indexes 0
                ' to 3. Adding a dependency means raising the bound.
                Dim dependencies(3) As String
                ' Entries use the same ~ application-root form as AppRelativeVirtualPath above.
                dependencies(0) = "~/CustomerInvestments.aspx"
                dependencies(1) = "~/MasterPages/Site.master"
                dependencies(2) = "~/MasterPages/Site.master.vb"
                dependencies(3) = "~/CustomerInvestments.aspx.vb"
                ' A change to any of these four files invalidates the built page.
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                ' Set last, after the wrapped list is stored. Otherwise an instance on the same
                ' thread could skip this block while __fileDependencies is still unset.
                __initialized = True
            End If
            ' Runs on every construction, not only the first, so every request gets this timeout.
            ' ScriptTimeout is measured in seconds.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False matches AutoEventWireup="false". Page events are not bound by method
        ''' name, so handlers such as Page_Load run only if attached with Handles or AddHandler.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Builds the text node for the TitleContent placeholder. It runs each time that content
        ''' template is instantiated, so every request gets a fresh literal.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Function __BuildControl__control2() As LiteralControl
            ' LiteralControl writes its text without HTML encoding, so anything placed here must
            ' already be valid markup.
            Dim literal As New LiteralControl("Customer Investments")
            ' Ties the literal to this page, so lookups made through TemplateControl resolve
            ' against the page and not the master.
            literal.TemplateControl = Me
            ' The last element is True for literal markup and False for server controls throughout
            ' this class.
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 330, 20, True})
            ' The trace call passes the literal, a Nothing, two integers and a flag to the helper
            ' unchanged. This class never reads those values itself.
            Return literal
        End Function

        ''' <summary>
        ''' Called once, from the shared field initializer, so the type lookup happens once per type
        ''' load rather than once per request.
        ''' </summary>
        Private Shared Function __PageInspector_LoadHelper(helperName As String) As MethodInfo
            ' throwOnError is False, so when the tracing assembly cannot be loaded the result is
            ' Nothing. Page tracing is then skipped instead of failing the request.
            Dim helperType As System.Type = System.Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=17.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
            ' The second False passed to Type.GetType turns off case-insensitive matching, so the
            ' name must match exactly. A helperType of Nothing covers both a missing assembly and
            ' a missing type.
            If helperType IsNot Nothing Then
                ' GetMethod(name) searches public members only. It returns Nothing when no method
                ' has that name and throws AmbiguousMatchException when several overloads share
                ' it.
                Return helperType.GetMethod(helperName)
            Else
                ' Returning Nothing leaves __PageInspector_SetTraceDataMethod unset, and
                ' SetTraceData checks that on every call.
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Every builder in this class calls this with a five-element array: the control, then
        ''' Nothing, two integers and a Boolean.
        ''' </summary>
        Private Sub __PageInspector_SetTraceData(parameters As Object())
            ' Every trace call is a no-op when the helper was not found, so the page behaves the
            ' same with or without it.
            If __PageInspector_SetTraceDataMethod IsNot Nothing Then
                ' A Nothing target makes Invoke call a static method. The array is spread across
                ' its parameters, so a length that differs from the parameter count makes Invoke
                ' throw TargetParameterCountException. An exception thrown inside the helper
                ' surfaces wrapped in TargetInvocationException.
                __PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
            End If
        End Sub

        ''' <summary>
        ''' Runs through the CompiledTemplateBuilder that __BuildControlTree registers for
        ''' TitleContent. __ctrl is the container the master supplies, and the title literal becomes
        ''' its only child.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Sub __BuildControlCustomerInvestmentsTitle(__ctrl As Control)
            Dim titleLiteral As LiteralControl = __BuildControl__control2()
            ' Casting to IParserAccessor lets the literal be added the same way parsed markup is,
            ' so the container treats it as a parsed child.
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(titleLiteral)
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control3() As LiteralControl
            ' Opens the section element and the header markup. The section closes only in the
            ' literal from __BuildControl__control43, and every control added between them renders
            ' inside it. Edits to either literal must keep the tags balanced.
            Dim literal As New LiteralControl(vbLf & "    <section class=""panel-card history-shell"">" & vbLf & "        <div class=""panel-card-header"">" & vbLf & "            <div>" & vbLf & "                <span class=""section-kicker"">Customers</span>" & vbLf & "                <h2>Customer Investments</h2>" & vbLf & "                <p>Record customer investment support and keep a full customer-wise investment ledger.</p>" & vbLf & "            </div>" & vbLf & "        </div>" & vbLf & "        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 457, 363, True})
            Return literal
        End Function

        ''' <summary>
        ''' Creates the status label. It carries no text here, so anything it shows is set by the
        ''' code-behind.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Function __BuildControllblMessage() As Label
            ' When an object activator is registered with the runtime, controls are created
            ' through it; otherwise a plain instance is constructed. Whatever the activator
            ' returns must be a Label, since it is cast directly.
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim messageLabel As Label
            If activator IsNot Nothing Then
                messageLabel = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                messageLabel = New Label()
            End If
            ' The page field is assigned before any property is set, so the code-behind and this
            ' builder share one instance. The same pattern repeats for every named control below.
            lblMessage = messageLabel
            messageLabel.TemplateControl = Me
            ' The style sheet skin is applied before ID and CssClass are set, so values written in
            ' the markup override anything a theme skin supplies. Moving this call after the
            ' assignments would let the skin win.
            messageLabel.ApplyStyleSheetSkin(Me)
            ' IDs must be unique within their naming container, here the MainContent placeholder.
            ' Two controls with the same ID among these siblings make the page throw once the
            ' container resolves its children by ID.
            messageLabel.ID = "lblMessage"
            messageLabel.CssClass = "status-message"
            Me.__PageInspector_SetTraceData(New Object() {messageLabel, Nothing, 820, 70, False})
            Return messageLabel
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control4() As LiteralControl
            ' Whitespace-only literal. It reproduces the line break and indent from the markup so
            ' the rendered HTML keeps the same layout.
            Dim literal As New LiteralControl(vbLf & "        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 890, 9, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlhfInvestmentId() As HiddenField
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim investmentIdField As HiddenField
            If activator IsNot Nothing Then
                investmentIdField = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HiddenField)), HiddenField)
            Else
                investmentIdField = New HiddenField()
            End If
            ' Assigning hfInvestmentId here lets the code-behind read and write Value. The value
            ' is written into the rendered form and returns with each post, so it carries across
            ' postbacks.
            hfInvestmentId = investmentIdField
            investmentIdField.TemplateControl = Me
            investmentIdField.ID = "hfInvestmentId"
            Me.__PageInspector_SetTraceData(New Object() {investmentIdField, Nothing, 899, 54, False})
            Return investmentIdField
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control5() As LiteralControl
            ' Opens the first transactions-filter-grid div, which holds the entry form. It closes
            ' in the literal from __BuildControl__control18.
            Dim literal As New LiteralControl(vbLf & "        <div class=""transactions-filter-grid"">" & vbLf & "            <div><label for=""ddlCustomer"">Customer</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 953, 106, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlddlCustomer() As DropDownList
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim customerList As DropDownList
            If activator IsNot Nothing Then
                customerList = CType(HttpRuntime.WebObjectActivator.GetService(GetType(DropDownList)), DropDownList)
            Else
                customerList = New DropDownList()
            End If
            ddlCustomer = customerList
            customerList.TemplateControl = Me
            ' Applies the skin from the page's style sheet theme. When the page has no such theme,
            ' the call leaves the control unchanged.
            customerList.ApplyStyleSheetSkin(Me)
            customerList.ID = "ddlCustomer"
            customerList.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {customerList, Nothing, 1059, 74, False})
            Return customerList
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control6() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div><label for=""txtInvestmentDate"">Transaction Date</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1133, 79, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtInvestmentDate() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim investmentDateBox As TextBox
            If activator IsNot Nothing Then
                investmentDateBox = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                investmentDateBox = New TextBox()
            End If
            txtInvestmentDate = investmentDateBox
            investmentDateBox.TemplateControl = Me
            investmentDateBox.ApplyStyleSheetSkin(Me)
            investmentDateBox.ID = "txtInvestmentDate"
            ' TextMode Date renders an input of type date. Browsers post its value as yyyy-MM-dd
            ' whatever the display locale, and an empty box posts an empty string, so parsing in
            ' the code-behind has to expect that format.
            investmentDateBox.TextMode = TextBoxMode.Date
            investmentDateBox.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {investmentDateBox, Nothing, 1212, 91, False})
            Return investmentDateBox
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control7() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div><label for=""txtPeriodStartDate"">Investment period start</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1303, 87, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtPeriodStartDate() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim periodStartBox As TextBox
            If activator IsNot Nothing Then
                periodStartBox = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                periodStartBox = New TextBox()
            End If
            txtPeriodStartDate = periodStartBox
            periodStartBox.TemplateControl = Me
            periodStartBox.ApplyStyleSheetSkin(Me)
            periodStartBox.ID = "txtPeriodStartDate"
            periodStartBox.TextMode = TextBoxMode.Date
            periodStartBox.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {periodStartBox, Nothing, 1390, 92, False})
            Return periodStartBox
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control8() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div><label for=""txtPeriodEndDate"">Investment period end</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1482, 83, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtPeriodEndDate() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim periodEndBox As TextBox
            If activator IsNot Nothing Then
                periodEndBox = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                periodEndBox = New TextBox()
            End If
            txtPeriodEndDate = periodEndBox
            periodEndBox.TemplateControl = Me
            periodEndBox.ApplyStyleSheetSkin(Me)
            periodEndBox.ID = "txtPeriodEndDate"
            periodEndBox.TextMode = TextBoxMode.Date
            periodEndBox.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {periodEndBox, Nothing, 1565, 90, False})
            Return periodEndBox
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control9() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div><label for=""ddlInvestmentType"">Type</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1655, 67, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlddlInvestmentType() As DropDownList
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim investmentTypeList As DropDownList
            If activator IsNot Nothing Then
                investmentTypeList = CType(HttpRuntime.WebObjectActivator.GetService(GetType(DropDownList)), DropDownList)
            Else
                investmentTypeList = New DropDownList()
            End If
            ddlInvestmentType = investmentTypeList
            investmentTypeList.TemplateControl = Me
            investmentTypeList.ApplyStyleSheetSkin(Me)
            investmentTypeList.ID = "ddlInvestmentType"
            investmentTypeList.CssClass = "text-input"
            ' Selecting a different type posts the form back immediately, without pressing Save.
            ' DropDownList postbacks do not run validation by default.
            investmentTypeList.AutoPostBack = True
            Me.__PageInspector_SetTraceData(New Object() {investmentTypeList, Nothing, 1722, 100, False})
            Return investmentTypeList
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control10() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div><label for=""txtCustomType"">Custom type</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1822, 70, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtCustomType() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim customTypeBox As TextBox
            If activator IsNot Nothing Then
                customTypeBox = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                customTypeBox = New TextBox()
            End If
            txtCustomType = customTypeBox
            customTypeBox.TemplateControl = Me
            customTypeBox.ApplyStyleSheetSkin(Me)
            customTypeBox.ID = "txtCustomType"
            customTypeBox.CssClass = "text-input"
            ' MaxLength is rendered for the browser only; posted text can be longer, so
            ' server-side length checks cannot rely on it.
            customTypeBox.MaxLength = 100
            Me.__PageInspector_SetTraceData(New Object() {customTypeBox, Nothing, 1892, 87, False})
            Return customTypeBox
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control11() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div><label for=""ddlBenchmark"">Benchmark</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1979, 67, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlddlBenchmark() As DropDownList
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim benchmarkList As DropDownList
            If activator IsNot Nothing Then
                benchmarkList = CType(HttpRuntime.WebObjectActivator.GetService(GetType(DropDownList)), DropDownList)
            Else
                benchmarkList = New DropDownList()
            End If
            ddlBenchmark = benchmarkList
            benchmarkList.TemplateControl = Me
            benchmarkList.ApplyStyleSheetSkin(Me)
            benchmarkList.ID = "ddlBenchmark"
            benchmarkList.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {benchmarkList, Nothing, 2046, 75, False})
            Return benchmarkList
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control12() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div><label for=""txtAmount"">Invested amount</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2121, 70, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtAmount() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim amountBox As TextBox
            If activator IsNot Nothing Then
                amountBox = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                amountBox = New TextBox()
            End If
            txtAmount = amountBox
            amountBox.TemplateControl = Me
            amountBox.ApplyStyleSheetSkin(Me)
            amountBox.ID = "txtAmount"
            amountBox.CssClass = "text-input"
            ' This is the initial text for the first render only. On postback the posted value
            ' replaces it, so an emptied box arrives empty, not "0.00".
            amountBox.Text = "0.00"
            Me.__PageInspector_SetTraceData(New Object() {amountBox, Nothing, 2191, 79, False})
            Return amountBox
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control13() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div><label for=""txtReferenceNo"">Reference / remarks</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2270, 79, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtReferenceNo() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim referenceBox As TextBox
            If activator IsNot Nothing Then
                referenceBox = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                referenceBox = New TextBox()
            End If
            txtReferenceNo = referenceBox
            referenceBox.TemplateControl = Me
            referenceBox.ApplyStyleSheetSkin(Me)
            referenceBox.ID = "txtReferenceNo"
            referenceBox.CssClass = "text-input"
            referenceBox.MaxLength = 200
            Me.__PageInspector_SetTraceData(New Object() {referenceBox, Nothing, 2349, 88, False})
            Return referenceBox
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control14() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div class=""form-span-2""><label for=""txtRemarks"">Notes</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2437, 81, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtRemarks() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim remarksBox As TextBox
            If activator IsNot Nothing Then
                remarksBox = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                remarksBox = New TextBox()
            End If
            txtRemarks = remarksBox
            remarksBox.TemplateControl = Me
            remarksBox.ApplyStyleSheetSkin(Me)
            remarksBox.ID = "txtRemarks"
            remarksBox.CssClass = "text-input"
            ' MultiLine renders a textarea instead of an input, and Rows = 2 sets its visible
            ' height to two lines. Posted text can contain line breaks.
            remarksBox.TextMode = TextBoxMode.MultiLine
            remarksBox.Rows = 2
            remarksBox.MaxLength = 500
            Me.__PageInspector_SetTraceData(New Object() {remarksBox, Nothing, 2518, 114, False})
            Return remarksBox
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control15() As LiteralControl
            ' Opens the action cell that holds Save, Clear and Delete. Both this cell and the
            ' entry grid close in the literal from __BuildControl__control18.
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div class=""align-end filter-action-inline"">" & vbLf & "                ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2632, 80, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlbtnSave() As Button
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim saveButton As Button
            If activator IsNot Nothing Then
                saveButton = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                saveButton = New Button()
            End If
            btnSave = saveButton
            saveButton.TemplateControl = Me
            saveButton.ApplyStyleSheetSkin(Me)
            ' Save keeps the default CausesValidation of True, unlike Clear and Delete. On the
            ' server, Click is still raised after validation runs, and Page.IsValid reports the
            ' outcome.
            saveButton.ID = "btnSave"
            saveButton.Text = "Save"
            saveButton.CssClass = "button button-primary button-inline"
            Me.__PageInspector_SetTraceData(New Object() {saveButton, Nothing, 2712, 101, False})
            Return saveButton
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control16() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2813, 17, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlbtnClear() As Button
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim clearButton As Button
            If activator IsNot Nothing Then
                clearButton = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                clearButton = New Button()
            End If
            btnClear = clearButton
            clearButton.TemplateControl = Me
            clearButton.ApplyStyleSheetSkin(Me)
            clearButton.ID = "btnClear"
            clearButton.Text = "Clear"
            clearButton.CssClass = "button button-secondary button-inline"
            ' Skips page validators, so clearing works on a half-filled or invalid form.
            clearButton.CausesValidation = False
            Me.__PageInspector_SetTraceData(New Object() {clearButton, Nothing, 2830, 130, False})
            Return clearButton
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control17() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2960, 17, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlbtnDelete() As Button
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim deleteButton As Button
            If activator IsNot Nothing Then
                deleteButton = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                deleteButton = New Button()
            End If
            btnDelete = deleteButton
            deleteButton.TemplateControl = Me
            deleteButton.ApplyStyleSheetSkin(Me)
            deleteButton.ID = "btnDelete"
            deleteButton.Text = "Delete"
            deleteButton.CssClass = "button button-danger button-inline"
            ' Skips page validators, so rules on the entry form do not block a delete.
            deleteButton.CausesValidation = False
            Me.__PageInspector_SetTraceData(New Object() {deleteButton, Nothing, 2977, 129, False})
            Return deleteButton
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control18() As LiteralControl
            ' Closes the action cell and the entry grid, then opens a second
            ' transactions-filter-grid for the ledger filters. That grid closes in the literal
            ' from __BuildControl__control24.
            Dim literal As New LiteralControl(vbLf & "            </div>" & vbLf & "        </div>" & vbLf & vbLf & "        <div class=""transactions-filter-grid"">" & vbLf & "            <div><label for=""txtFromDate"">From date</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3106, 142, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtFromDate() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim fromDateBox As TextBox
            If activator IsNot Nothing Then
                fromDateBox = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                fromDateBox = New TextBox()
            End If
            txtFromDate = fromDateBox
            fromDateBox.TemplateControl = Me
            fromDateBox.ApplyStyleSheetSkin(Me)
            fromDateBox.ID = "txtFromDate"
            fromDateBox.TextMode = TextBoxMode.Date
            fromDateBox.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {fromDateBox, Nothing, 3248, 85, False})
            Return fromDateBox
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control19() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div><label for=""txtToDate"">To date</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3333, 62, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtToDate() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim toDateBox As TextBox
            If activator IsNot Nothing Then
                toDateBox = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                toDateBox = New TextBox()
            End If
            txtToDate = toDateBox
            toDateBox.TemplateControl = Me
            toDateBox.ApplyStyleSheetSkin(Me)
            toDateBox.ID = "txtToDate"
            toDateBox.TextMode = TextBoxMode.Date
            toDateBox.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {toDateBox, Nothing, 3395, 83, False})
            Return toDateBox
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control20() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div><label for=""ddlFilterCustomer"">Customer</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3478, 71, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlddlFilterCustomer() As DropDownList
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim filterCustomerList As DropDownList
            If activator IsNot Nothing Then
                filterCustomerList = CType(HttpRuntime.WebObjectActivator.GetService(GetType(DropDownList)), DropDownList)
            Else
                filterCustomerList = New DropDownList()
            End If
            ddlFilterCustomer = filterCustomerList
            filterCustomerList.TemplateControl = Me
            filterCustomerList.ApplyStyleSheetSkin(Me)
            filterCustomerList.ID = "ddlFilterCustomer"
            filterCustomerList.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {filterCustomerList, Nothing, 3549, 80, False})
            Return filterCustomerList
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control21() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div><label for=""ddlFilterType"">Type</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3629, 63, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlddlFilterType() As DropDownList
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim filterTypeList As DropDownList
            If activator IsNot Nothing Then
                filterTypeList = CType(HttpRuntime.WebObjectActivator.GetService(GetType(DropDownList)), DropDownList)
            Else
                filterTypeList = New DropDownList()
            End If
            ddlFilterType = filterTypeList
            filterTypeList.TemplateControl = Me
            filterTypeList.ApplyStyleSheetSkin(Me)
            filterTypeList.ID = "ddlFilterType"
            filterTypeList.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {filterTypeList, Nothing, 3692, 76, False})
            Return filterTypeList
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control22() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div><label for=""txtDeleteReason"">Delete reason</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3768, 74, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtDeleteReason() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim deleteReasonBox As TextBox
            If activator IsNot Nothing Then
                deleteReasonBox = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                deleteReasonBox = New TextBox()
            End If
            txtDeleteReason = deleteReasonBox
            deleteReasonBox.TemplateControl = Me
            deleteReasonBox.ApplyStyleSheetSkin(Me)
            deleteReasonBox.ID = "txtDeleteReason"
            deleteReasonBox.CssClass = "text-input"
            deleteReasonBox.MaxLength = 300
            Me.__PageInspector_SetTraceData(New Object() {deleteReasonBox, Nothing, 3842, 89, False})
            Return deleteReasonBox
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control23() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div class=""align-end filter-action-inline"">" & vbLf & "                ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3931, 80, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlbtnLoad() As Button
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim loadButton As Button
            If activator IsNot Nothing Then
                loadButton = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                loadButton = New Button()
            End If
            btnLoad = loadButton
            loadButton.TemplateControl = Me
            loadButton.ApplyStyleSheetSkin(Me)
            loadButton.ID = "btnLoad"
            loadButton.Text = "Load"
            loadButton.CssClass = "button button-primary button-inline"
            Me.__PageInspector_SetTraceData(New Object() {loadButton, Nothing, 4011, 101, False})
            Return loadButton
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control24() As LiteralControl
            ' Closes the filter action cell and the filter grid, then opens the history-grid-shell
            ' div. That div wraps the GridView and closes in the literal from
            ' __BuildControl__control43.
            Dim literal As New LiteralControl(vbLf & "            </div>" & vbLf & "        </div>" & vbLf & vbLf & "        <div class=""history-grid-shell"">" & vbLf & "            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4112, 89, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control26() As BoundField
            Dim field As New BoundField()
            field.DataField = "InvestmentDate"
            field.HeaderText = "Transaction Date"
            ' MM/dd/yyyy puts the month first in every culture. The "/" is replaced by the current
            ' culture's date separator, so the output can use dots or dashes instead.
            field.DataFormatString = "{0:MM/dd/yyyy}"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control27() As BoundField
            Dim field As New BoundField()
            field.DataField = "PeriodStartDate"
            field.HeaderText = "Period Start"
            ' Same format as the transaction date column. A null value shows as NullDisplayText,
            ' which is empty by default, and is not formatted.
            field.DataFormatString = "{0:MM/dd/yyyy}"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control28() As BoundField
            Dim field As New BoundField()
            field.DataField = "PeriodEndDate"
            field.HeaderText = "Period End"
            field.DataFormatString = "{0:MM/dd/yyyy}"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control29() As BoundField
            Dim field As New BoundField()
            ' HtmlEncode stays at its default of True, so a name containing angle brackets or
            ' ampersands appears as text and is not parsed as markup.
            field.DataField = "CustomerName"
            field.HeaderText = "Customer"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control30() As BoundField
            Dim field As New BoundField()
            ' Columns without a DataFormatString show the value's ToString output, HTML-encoded
            ' the same way.
            field.DataField = "InvestmentTypeName"
            field.HeaderText = "Type"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control31() As BoundField
            Dim field As New BoundField()
            field.DataField = "InvestedAmount"
            field.HeaderText = "Amount"
            ' N2 rounds to two decimals with group separators. For example, 1234.5 shows as
            ' 1,234.50 under en-US; other cultures supply their own separators.
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control32() As BoundField
            Dim field As New BoundField()
            field.DataField = "BenchmarkName"
            field.HeaderText = "Benchmark"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control33() As BoundField
            Dim field As New BoundField()
            field.DataField = "ReferenceNo"
            field.HeaderText = "Reference"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control34() As BoundField
            Dim field As New BoundField()
            field.DataField = "CreatedByName"
            field.HeaderText = "Created By"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control37() As LiteralControl
            ' Leading whitespace inside the per-row template, matching the markup's indentation
            ' around the edit link.
            Dim literal As New LiteralControl(vbLf & "                            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 5572, 29, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control39() As LiteralControl
            ' Inline SVG used as the edit link's visible content. It is written out unencoded and,
            ' unlike the other literals, has no TemplateControl assigned here.
            Dim literal As New LiteralControl(vbLf & "                                <svg viewBox=""0 0 24 24""><path d=""M3 17.25V21h3.75L17.81 9.94l-3.75-3.75zm14.71-9.04a1.003 1.003 0 0 0 0-1.42l-2.5-2.5a1.003 1.003 0 0 0-1.42 0l-1.96 1.96 3.75 3.75z""></path></svg>" & vbLf & "                            ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 5796, 242, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control38() As LinkButton
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim editButton As LinkButton
            If activator IsNot Nothing Then
                editButton = CType(HttpRuntime.WebObjectActivator.GetService(GetType(LinkButton)), LinkButton)
            Else
                editButton = New LinkButton()
            End If
            editButton.TemplateControl = Me
            editButton.ApplyStyleSheetSkin(Me)
            editButton.ID = "btnEditInvestment"
            editButton.CssClass = "icon-action icon-action-edit"
            editButton.CommandName = "EditInvestment"
            editButton.ToolTip = "Edit investment"
            ' The icon literal becomes the link's child. With a child present and Text unset, the
            ' link renders that markup as its content, and ToolTip supplies the title attribute.
            Dim iconLiteral As LiteralControl = __BuildControl__control39()
            Dim parser As IParserAccessor = editButton
            parser.AddParsedSubObject(iconLiteral)
            ' The command argument is filled at data-binding time, not while the control is built,
            ' because the id differs for each row.
            AddHandler editButton.DataBinding, AddressOf __DataBinding__control38
            Me.__PageInspector_SetTraceData(New Object() {editButton, Nothing, 5601, 454, False})
            Return editButton
        End Function

        ''' <summary>
        ''' Public so the AddHandler in __BuildControl__control38 can attach it. It runs during each
        ''' row's data binding, once per row.
        ''' </summary>
        Public Sub __DataBinding__control38(sender As Object, e As EventArgs)
            Dim container As IDataItemContainer
            Dim target As LinkButton = CType(sender, LinkButton)
            container = CType(CObj(target.BindingContainer), IDataItemContainer)
            ' Page.Eval reads the data item currently being bound, so this runs once per grid row
            ' and stamps that row's InvestmentId onto its edit link. The command handler receives
            ' the id as a culture-formatted string.
            target.CommandArgument = Convert.ToString(Me.Eval("InvestmentId"), CultureInfo.CurrentCulture)
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control40() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 6055, 25, True})
            Return literal
        End Function

        ''' <summary>
        ''' Build method for the Edit column's item template. It is called once per data row with
        ''' __ctrl set to that row's cell, and adds whitespace, the link and whitespace in markup
        ''' order.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Sub __BuildControl__control36(__ctrl As Control)
            Dim leadingLiteral As LiteralControl = __BuildControl__control37()
            Dim editButton As LinkButton
            Dim trailingLiteral As LiteralControl
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(leadingLiteral)
            editButton = __BuildControl__control38()
            parser.AddParsedSubObject(editButton)
            trailingLiteral = __BuildControl__control40()
            parser.AddParsedSubObject(trailingLiteral)
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control41(__ctrl As TableItemStyle)
            ' The Edit column's header and item cells share grid-col-action, set through two
            ' separate style objects.
            __ctrl.CssClass = "grid-col-action"
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control42(__ctrl As TableItemStyle)
            __ctrl.CssClass = "grid-col-action"
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control35() As TemplateField
            Dim field As New TemplateField()
            ' The item template is instantiated once per data row, so every row gets its own
            ' LinkButton. They all share the ID btnEditInvestment and stay distinct only because
            ' each GridViewRow is a naming container.
            field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control36), Nothing)
            field.HeaderText = "Edit"
            __BuildControl__control41(field.HeaderStyle)
            __BuildControl__control42(field.ItemStyle)
            Return field
        End Function

        ''' <summary>
        ''' Columns are added in markup order, so the nine bound fields sit at indexes 0 to 8 and
        ''' the Edit template field is last, at index 9. Any code that reaches cells by index
        ''' depends on this order.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Sub __BuildControl__control25(__ctrl As DataControlFieldCollection)
            Dim boundField As BoundField = __BuildControl__control26()
            ' Transaction Date goes in first and becomes column 0.
            __ctrl.Add(boundField)
            Dim editField As TemplateField
            boundField = __BuildControl__control27()
            __ctrl.Add(boundField)
            boundField = __BuildControl__control28()
            __ctrl.Add(boundField)
            boundField = __BuildControl__control29()
            __ctrl.Add(boundField)
            boundField = __BuildControl__control30()
            __ctrl.Add(boundField)
            boundField = __BuildControl__control31()
            __ctrl.Add(boundField)
            boundField = __BuildControl__control32()
            __ctrl.Add(boundField)
            boundField = __BuildControl__control33()
            __ctrl.Add(boundField)
            boundField = __BuildControl__control34()
            __ctrl.Add(boundField)
            editField = __BuildControl__control35()
            ' Added last, so the Edit column renders as the rightmost column.
            __ctrl.Add(editField)
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControlgvInvestments() As GridView
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim investmentsGrid As GridView
            If activator IsNot Nothing Then
                investmentsGrid = CType(HttpRuntime.WebObjectActivator.GetService(GetType(GridView)), GridView)
            Else
                investmentsGrid = New GridView()
            End If
            gvInvestments = investmentsGrid
            investmentsGrid.TemplateControl = Me
            investmentsGrid.ApplyStyleSheetSkin(Me)
            investmentsGrid.ID = "gvInvestments"
            ' With AutoGenerateColumns False, only the ten declared columns render. Other
            ' properties on the bound items are ignored.
            investmentsGrid.AutoGenerateColumns = False
            investmentsGrid.CssClass = "data-grid history-grid compact-grid"
            ' GridLines None removes the table's grid-line rules attribute, so borders come only
            ' from the CSS classes.
            investmentsGrid.GridLines = GridLines.None
            ' Shown in place of the table when the grid is bound to a source with zero rows. A
            ' grid that is never bound renders nothing at all.
            investmentsGrid.EmptyDataText = "No customer investments found."
            ' Columns are attached before the grid is returned, so the column set is fixed before
            ' the grid joins the page.
            __BuildControl__control25(investmentsGrid.Columns)
            Me.__PageInspector_SetTraceData(New Object() {investmentsGrid, Nothing, 4201, 1990, False})
            Return investmentsGrid
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control43() As LiteralControl
            ' Closes history-grid-shell and then the section opened in __BuildControl__control3.
            Dim literal As New LiteralControl(vbLf & "        </div>" & vbLf & "    </section>" & vbLf)
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 6191, 31, True})
            Return literal
        End Function

        ''' <summary>
        ''' Children are added in markup order, and this is also the render order. The literal
        ''' chunks between controls carry the surrounding HTML, so inserting a control means
        ''' splitting the neighbouring literal.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Sub __BuildControlCustomerInvestmentsMain(__ctrl As Control)
            ' Runs when the MainContent template is instantiated. Each builder called here assigns
            ' its page field as a side effect, so the code-behind's control fields are set only
            ' after this has run.
            Dim literal As LiteralControl = __BuildControl__control3()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(literal)
            Dim messageLabel As Label = __BuildControllblMessage()
            parser.AddParsedSubObject(messageLabel)
            literal = __BuildControl__control4()
            parser.AddParsedSubObject(literal)
            Dim investmentIdField As HiddenField = __BuildControlhfInvestmentId()
            parser.AddParsedSubObject(investmentIdField)
            literal = __BuildControl__control5()
            parser.AddParsedSubObject(literal)
            Dim customerList As DropDownList = __BuildControlddlCustomer()
            parser.AddParsedSubObject(customerList)
            literal = __BuildControl__control6()
            parser.AddParsedSubObject(literal)
            Dim investmentDateBox As TextBox = __BuildControltxtInvestmentDate()
            parser.AddParsedSubObject(investmentDateBox)
            literal = __BuildControl__control7()
            parser.AddParsedSubObject(literal)
            Dim periodStartBox As TextBox = __BuildControltxtPeriodStartDate()
            parser.AddParsedSubObject(periodStartBox)
            literal = __BuildControl__control8()
            parser.AddParsedSubObject(literal)
            Dim periodEndBox As TextBox = __BuildControltxtPeriodEndDate()
            parser.AddParsedSubObject(periodEndBox)
            literal = __BuildControl__control9()
            parser.AddParsedSubObject(literal)
            Dim investmentTypeList As DropDownList = __BuildControlddlInvestmentType()
            parser.AddParsedSubObject(investmentTypeList)
            literal = __BuildControl__control10()
            parser.AddParsedSubObject(literal)
            Dim customTypeBox As TextBox = __BuildControltxtCustomType()
            parser.AddParsedSubObject(customTypeBox)
            literal = __BuildControl__control11()
            parser.AddParsedSubObject(literal)
            Dim benchmarkList As DropDownList = __BuildControlddlBenchmark()
            parser.AddParsedSubObject(benchmarkList)
            literal = __BuildControl__control12()
            parser.AddParsedSubObject(literal)
            Dim amountBox As TextBox = __BuildControltxtAmount()
            parser.AddParsedSubObject(amountBox)
            literal = __BuildControl__control13()
            parser.AddParsedSubObject(literal)
            Dim referenceBox As TextBox = __BuildControltxtReferenceNo()
            parser.AddParsedSubObject(referenceBox)
            literal = __BuildControl__control14()
            parser.AddParsedSubObject(literal)
            Dim remarksBox As TextBox = __BuildControltxtRemarks()
            parser.AddParsedSubObject(remarksBox)
            literal = __BuildControl__control15()
            parser.AddParsedSubObject(literal)
            Dim saveButton As Button = __BuildControlbtnSave()
            parser.AddParsedSubObject(saveButton)
            literal = __BuildControl__control16()
            parser.AddParsedSubObject(literal)
            Dim clearButton As Button = __BuildControlbtnClear()
            parser.AddParsedSubObject(clearButton)
            literal = __BuildControl__control17()
            parser.AddParsedSubObject(literal)
            Dim deleteButton As Button = __BuildControlbtnDelete()
            parser.AddParsedSubObject(deleteButton)
            literal = __BuildControl__control18()
            parser.AddParsedSubObject(literal)
            Dim fromDateBox As TextBox = __BuildControltxtFromDate()
            parser.AddParsedSubObject(fromDateBox)
            literal = __BuildControl__control19()
            parser.AddParsedSubObject(literal)
            Dim toDateBox As TextBox = __BuildControltxtToDate()
            parser.AddParsedSubObject(toDateBox)
            literal = __BuildControl__control20()
            parser.AddParsedSubObject(literal)
            Dim filterCustomerList As DropDownList = __BuildControlddlFilterCustomer()
            parser.AddParsedSubObject(filterCustomerList)
            literal = __BuildControl__control21()
            parser.AddParsedSubObject(literal)
            Dim filterTypeList As DropDownList = __BuildControlddlFilterType()
            parser.AddParsedSubObject(filterTypeList)
            literal = __BuildControl__control22()
            parser.AddParsedSubObject(literal)
            Dim deleteReasonBox As TextBox = __BuildControltxtDeleteReason()
            parser.AddParsedSubObject(deleteReasonBox)
            literal = __BuildControl__control23()
            parser.AddParsedSubObject(literal)
            Dim loadButton As Button = __BuildControlbtnLoad()
            parser.AddParsedSubObject(loadButton)
            literal = __BuildControl__control24()
            parser.AddParsedSubObject(literal)
            Dim investmentsGrid As GridView = __BuildControlgvInvestments()
            parser.AddParsedSubObject(investmentsGrid)
            literal = __BuildControl__control43()
            parser.AddParsedSubObject(literal)
        End Sub

        ''' <summary>
        ''' Called from FrameworkInitialize with __ctrl set to this page, so __ctrl and Me are the
        ''' same object here.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Sub __BuildControlTree(__ctrl As customerinvestments_aspx)
            ' MasterPageFile is set while the tree is built, before PreInit ends, which is the
            ' last point the framework accepts a change to it.
            __ctrl.Title = "Customer Investments"
            __ctrl.MasterPageFile = "~/MasterPages/Site.master"
            ' Restores the scroll position after each postback, including those raised by the type
            ' list and the row edit links.
            __ctrl.MaintainScrollPositionOnPostBack = True
            ' Culture is initialized before the content templates are registered, so formatting
            ' done while controls are created and bound uses the request's culture.
            Me.InitializeCulture()
            ' The names passed here must match ContentPlaceHolder IDs in Site.master. A name the
            ' master does not define makes the page fail when the master is applied.
            Me.AddContentTemplate("TitleContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlCustomerInvestmentsTitle)))
            ' Only the templates are registered here. Their controls are built later, when the
            ' master is applied after the PreInit event, so the named control fields are still
            ' Nothing inside a PreInit handler.
            Me.AddContentTemplate("MainContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlCustomerInvestmentsMain)))
            Dim parser As IParserAccessor = __ctrl
            ' On a page with a master, only whitespace may sit outside Content controls, so these
            ' two line breaks are the only top-level children. Any other text here would be
            ' rejected.
            parser.AddParsedSubObject(New LiteralControl(vbLf))
            parser.AddParsedSubObject(New LiteralControl(vbLf))
        End Sub

        <DebuggerNonUserCode>
        Protected Overrides Sub FrameworkInitialize()
            ' Base initialization runs first, then the
            ' tree is built. Dependencies are attached and input validation is enabled only after
            ' the tree exists.
            MyBase.FrameworkInitialize()
            ' Runs before AddWrappedFileDependencies, so the content templates and the master
            ' setting are in place before the dependencies are attached.
            Me.__BuildControlTree(Me)
            ' Relies on the constructor having already filled __fileDependencies. The constructor
            ' always runs before FrameworkInitialize.
            Me.AddWrappedFileDependencies(__fileDependencies)
            ' Turns on request validation for the form, query string and cookies. Under the
            ' default validation settings, a posted value that looks like markup makes reading
            ' that collection throw HttpRequestValidationException. Notes or references containing
            ' angle brackets then fail before any handler sees them.
            Me.Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode>
        Public Overrides Function GetTypeHashCode() As Integer
            ' Fixed hash identifying this page type. With view state MAC on, view state is tied to
            ' this value, so changing it makes view state posted from an earlier rendering fail to
            ' load.
            Return -1978247289
        End Function

        <DebuggerNonUserCode>
        Public Overrides Sub ProcessRequest(context As HttpContext)
            ' Hands the request to the base page, which runs the whole page life cycle.
            ' FrameworkInitialize above is called from within that processing, before the
            ' life-cycle events fire.
            MyBase.ProcessRequest(context)
        End Sub

    End Class

End Namespace
