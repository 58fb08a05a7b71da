Option Strict On
Option Explicit On

Imports System.Globalization
Imports System.Reflection
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class paymentvouchers_aspx
    Inherits Global.PaymentVouchersPage

    Private Shared __initialized As Boolean
    Private Shared __fileDependencies As Object
    Private Shared __PageInspector_SetTraceDataMethod As MethodInfo = __PageInspector_LoadHelper("SetTraceData")

    <DebuggerNonUserCode()>
    Public Sub New()
        Me.AppRelativeVirtualPath = "~/PaymentVouchers.aspx"
        If Not __initialized Then
            Dim dependencies As String() = New String(3) {}
            dependencies(0) = "~/PaymentVouchers.aspx"
            dependencies(1) = "~/MasterPages/Site.master"
            dependencies(2) = "~/MasterPages/Site.master.vb"
            dependencies(3) = "~/PaymentVouchers.aspx.vb"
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
        Dim literal As LiteralControl = New LiteralControl(vbLf & "    Payment Vouchers" & vbLf)
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 320, 22, True})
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
    Private Sub __BuildControlPaymentVoucherTitleContent(ByVal __ctrl As Control)
        Dim literal As LiteralControl = __BuildControl__control2()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(literal)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control3() As LiteralControl
        Dim literal As LiteralControl = New LiteralControl(vbLf & "    <section class=""panel-card history-shell"">" & vbLf & "        <div class=""panel-card-header"">" & vbLf & "            <div>" & vbLf & "                <span class=""section-kicker"">Payments</span>" & vbLf & "                <h2>Payment Vouchers</h2>" & vbLf & "                <p>Browse voucher history and create new outgoing payments.</p>" & vbLf & "            </div>" & vbLf & "            <div class=""security-actions payment-voucher-actions"">" & vbLf & "                ")
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 451, 391, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control4() As LiteralControl
        Dim literal As LiteralControl = New LiteralControl("New Payment Voucher")
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 979, 19, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllnkNewVoucher() As HyperLink
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim link As HyperLink
        If activator IsNot Nothing Then
            link = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(HyperLink)), HyperLink)
        Else
            link = New HyperLink()
        End If
        lnkNewVoucher = link
        link.TemplateControl = Me
        link.ApplyStyleSheetSkin(Me)
        link.ID = "lnkNewVoucher"
        link.NavigateUrl = "~/PaymentVoucherEntry.aspx"
        link.CssClass = "button button-primary button-inline"
        Dim literal As LiteralControl = __BuildControl__control4()
        Dim parser As IParserAccessor = link
        parser.AddParsedSubObject(literal)
        Me.__PageInspector_SetTraceData(New Object() {link, Nothing, 842, 172, False})
        Return link
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control5() As LiteralControl
        Dim literal As LiteralControl = New LiteralControl(vbLf & "            </div>" & vbLf & "        </div>" & vbLf & vbLf & "        <div class=""transactions-filter-grid"">" & vbLf & "            <div>" & vbLf & "                <label for=""txtFromDate"">From date</label>" & vbLf & "                ")
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1014, 176, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtFromDate() As TextBox
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim textBox As TextBox
        If activator IsNot Nothing Then
            textBox = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
        Else
            textBox = New TextBox()
        End If
        txtFromDate = textBox
        textBox.TemplateControl = Me
        textBox.ApplyStyleSheetSkin(Me)
        textBox.ID = "txtFromDate"
        textBox.TextMode = TextBoxMode.Date
        textBox.CssClass = "text-input"
        Me.__PageInspector_SetTraceData(New Object() {textBox, Nothing, 1190, 85, False})
        Return textBox
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control6() As LiteralControl
        Dim literal As LiteralControl = New LiteralControl(vbLf & "            </div>" & vbLf & "            <div>" & vbLf & "                <label for=""txtToDate"">To date</label>" & vbLf & "                ")
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1275, 109, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtToDate() As TextBox
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim textBox As TextBox
        If activator IsNot Nothing Then
            textBox = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
        Else
            textBox = New TextBox()
        End If
        txtToDate = textBox
        textBox.TemplateControl = Me
        textBox.ApplyStyleSheetSkin(Me)
        textBox.ID = "txtToDate"
        textBox.TextMode = TextBoxMode.Date
        textBox.CssClass = "text-input"
        Me.__PageInspector_SetTraceData(New Object() {textBox, Nothing, 1384, 83, False})
        Return textBox
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control7() As LiteralControl
        Dim literal As LiteralControl = New LiteralControl(vbLf & "            </div>" & vbLf & "            <div>" & vbLf & "                <label for=""txtKeyword"">Search</label>" & vbLf & "                ")
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1467, 109, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtKeyword() As TextBox
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim textBox As TextBox
        If activator IsNot Nothing Then
            textBox = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
        Else
            textBox = New TextBox()
        End If
        txtKeyword = textBox
        textBox.TemplateControl = Me
        textBox.ApplyStyleSheetSkin(Me)
        textBox.ID = "txtKeyword"
        textBox.CssClass = "text-input"
        DirectCast(textBox, IAttributeAccessor).SetAttribute("placeholder", "Voucher no, remarks, user")
        Me.__PageInspector_SetTraceData(New Object() {textBox, Nothing, 1576, 108, False})
        Return textBox
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control8() As LiteralControl
        Dim literal As LiteralControl = New LiteralControl(vbLf & "            </div>" & vbLf & "            <div class=""align-end"">" & vbLf & "                ")
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1684, 72, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnSearch() As Button
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim button As Button
        If activator IsNot Nothing Then
            button = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
        Else
            button = New Button()
        End If
        btnSearch = button
        button.TemplateControl = Me
        button.ApplyStyleSheetSkin(Me)
        button.ID = "btnSearch"
        button.Text = "Search"
        button.CssClass = "button button-primary button-inline"
        Me.__PageInspector_SetTraceData(New Object() {button, Nothing, 1756, 105, False})
        Return button
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control9() As LiteralControl
        Dim literal As LiteralControl = New LiteralControl(vbLf & "            </div>" & vbLf & "        </div>" & vbLf & vbLf & "        ")
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1861, 44, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblVoucherHistoryMessage() As Label
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim label As Label
        If activator IsNot Nothing Then
            label = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
        Else
            label = New Label()
        End If
        lblVoucherHistoryMessage = label
        label.TemplateControl = Me
        label.ApplyStyleSheetSkin(Me)
        label.ID = "lblVoucherHistoryMessage"
        label.CssClass = "status-message"
        Me.__PageInspector_SetTraceData(New Object() {label, Nothing, 1905, 84, False})
        Return label
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control10() As LiteralControl
        Dim literal As LiteralControl = New LiteralControl(vbLf & vbLf & "        <div class=""history-grid-shell"">" & vbLf & "            ")
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1989, 55, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control12() As BoundField
        Dim field As BoundField = New BoundField()
        field.DataField = "SerialId"
        field.HeaderText = "Voucher #"
        Return field
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control13() As BoundField
        Dim field As BoundField = New BoundField()
        field.DataField = "VoucherDate"
        field.HeaderText = "Date"
        field.DataFormatString = "{0:MM/dd/yyyy}"
        Return field
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control14() As BoundField
        Dim field As BoundField = New BoundField()
        field.DataField = "PaidToCategory"
        field.HeaderText = "Paid To Category"
        Return field
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control15() As BoundField
        Dim field As BoundField = New BoundField()
        field.DataField = "PaidToName"
        field.HeaderText = "Paid To"
        Return field
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control16() As BoundField
        Dim field As BoundField = New BoundField()
        field.DataField = "PaidFromName"
        field.HeaderText = "Paid From"
        Return field
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control17() As BoundField
        Dim field As BoundField = New BoundField()
        field.DataField = "Amount"
        field.HeaderText = "Amount"
        field.DataFormatString = "{0:N2}"
        Return field
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control18() As BoundField
        Dim field As BoundField = New BoundField()
        field.DataField = "CreatedBy"
        field.HeaderText = "Created By"
        Return field
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control19() As BoundField
        Dim field As BoundField = New BoundField()
        field.DataField = "Remarks"
        field.HeaderText = "Remarks"
        Return field
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control23() As LiteralControl
        Dim literal As LiteralControl = New LiteralControl("<svg viewBox=""0 0 24 24"" focusable=""false"" aria-hidden=""true""><path d=""M19 8H5c-1.66 0-3 1.34-3 3v4h4v4h12v-4h4v-4c0-1.66-1.34-3-3-3zm-3 9H8v-5h8zm3-7c-.55 0-1-.45-1-1s.45-1 1-1 1 .45 1 1-.45 1-1 1zM18 3H6v4h12z""></path></svg>")
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3451, 226, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control22() As HyperLink
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim link As HyperLink
        If activator IsNot Nothing Then
            link = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(HyperLink)), HyperLink)
        Else
            link = New HyperLink()
        End If
        link.TemplateControl = Me
        link.ApplyStyleSheetSkin(Me)
        link.ID = "lnkPrintVoucher"
        link.CssClass = "icon-action icon-action-print"
        link.Target = "_blank"
        link.ToolTip = "Print voucher"
        Dim literal As LiteralControl = __BuildControl__control23()
        Dim parser As IParserAccessor = link
        parser.AddParsedSubObject(literal)
        AddHandler link.DataBinding, AddressOf Me.__DataBinding__control22
        Me.__PageInspector_SetTraceData(New Object() {link, Nothing, 3176, 517, False})
        Return link
    End Function

    Public Sub __DataBinding__control22(ByVal sender As Object, ByVal e As EventArgs)
        Dim dataItemContainer As IDataItemContainer
        Dim link As HyperLink = DirectCast(sender, HyperLink)
        dataItemContainer = DirectCast(CObj(link.BindingContainer), IDataItemContainer)
        link.NavigateUrl = Convert.ToString("~/printPaymentVoucher.aspx?Id=" & Convert.ToString(Me.Eval("VoucherId"), CultureInfo.InvariantCulture), CultureInfo.CurrentCulture)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control21(ByVal __ctrl As Control)
        Dim link As HyperLink = __BuildControl__control22()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(link)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control24(ByVal __ctrl As TableItemStyle)
        __ctrl.CssClass = "grid-col-action"
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control25(ByVal __ctrl As TableItemStyle)
        __ctrl.CssClass = "grid-col-action"
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control20() As TemplateField
        Dim field As TemplateField = New TemplateField()
        field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control21), Nothing)
        field.HeaderText = "Print"
        __BuildControl__control24(field.HeaderStyle)
        __BuildControl__control25(field.ItemStyle)
        Return field
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control29() As LiteralControl
        Dim literal As LiteralControl = New LiteralControl("<svg viewBox=""0 0 24 24"" focusable=""false"" aria-hidden=""true""><path d=""M3 17.25V21h3.75L17.81 9.94l-3.75-3.75zm14.71-9.04a1.003 1.003 0 0 0 0-1.42l-2.5-2.5a1.003 1.003 0 0 0-1.42 0l-1.96 1.96 3.75 3.75z""></path></svg>")
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4138, 217, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control28() As HyperLink
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim link As HyperLink
        If activator IsNot Nothing Then
            link = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(HyperLink)), HyperLink)
        Else
            link = New HyperLink()
        End If
        link.TemplateControl = Me
        link.ApplyStyleSheetSkin(Me)
        link.ID = "lnkEditVoucher"
        link.CssClass = "icon-action icon-action-edit"
        link.ToolTip = "Edit voucher"
        Dim literal As LiteralControl = __BuildControl__control29()
        Dim parser As IParserAccessor = link
        parser.AddParsedSubObject(literal)
        AddHandler link.DataBinding, AddressOf Me.__DataBinding__control28
        Me.__PageInspector_SetTraceData(New Object() {link, Nothing, 3882, 489, False})
        Return link
    End Function

    Public Sub __DataBinding__control28(ByVal sender As Object, ByVal e As EventArgs)
        Dim dataItemContainer As IDataItemContainer
        Dim link As HyperLink = DirectCast(sender, HyperLink)
        dataItemContainer = DirectCast(CObj(link.BindingContainer), IDataItemContainer)
        link.NavigateUrl = Convert.ToString("~/PaymentVoucherEntry.aspx?Id=" & Convert.ToString(Me.Eval("VoucherId"), CultureInfo.InvariantCulture), CultureInfo.CurrentCulture)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control27(ByVal __ctrl As Control)
        Dim link As HyperLink = __BuildControl__control28()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(link)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control30(ByVal __ctrl As TableItemStyle)
        __ctrl.CssClass = "grid-col-action"
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control31(ByVal __ctrl As TableItemStyle)
        __ctrl.CssClass = "grid-col-action"
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control26() As TemplateField
        Dim field As TemplateField = New TemplateField()
        field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control27), Nothing)
        field.HeaderText = "Edit"
        __BuildControl__control30(field.HeaderStyle)
        __BuildControl__control31(field.ItemStyle)
        Return field
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control11(ByVal __ctrl As DataControlFieldCollection)
        Dim serialField As BoundField = __BuildControl__control12()
        __ctrl.Add(serialField)
        Dim editField As TemplateField
        Dim dateField As BoundField = __BuildControl__control13()
        __ctrl.Add(dateField)
        Dim paidToCategoryField As BoundField = __BuildControl__control14()
        __ctrl.Add(paidToCategoryField)
        Dim paidToField As BoundField = __BuildControl__control15()
        __ctrl.Add(paidToField)
        Dim paidFromField As BoundField = __BuildControl__control16()
        __ctrl.Add(paidFromField)
        Dim amountField As BoundField = __BuildControl__control17()
        __ctrl.Add(amountField)
        Dim createdByField As BoundField = __BuildControl__control18()
        __ctrl.Add(createdByField)
        Dim remarksField As BoundField = __BuildControl__control19()
        __ctrl.Add(remarksField)
        Dim printField As TemplateField = __BuildControl__control20()
        __ctrl.Add(printField)
        editField = __BuildControl__control26()
        __ctrl.Add(editField)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlgvPaymentVouchers() As GridView
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim grid As GridView
        If activator IsNot Nothing Then
            grid = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(GridView)), GridView)
        Else
            grid = New GridView()
        End If
        gvPaymentVouchers = grid
        grid.TemplateControl = Me
        grid.ApplyStyleSheetSkin(Me)
        grid.ID = "gvPaymentVouchers"
        grid.AutoGenerateColumns = False
        grid.CssClass = "data-grid history-grid"
        grid.GridLines = GridLines.None
        grid.EmptyDataText = "No payment vouchers found for the selected criteria."
        grid.ShowFooter = True
        __BuildControl__control11(grid.Columns)
        Me.__PageInspector_SetTraceData(New Object() {grid, Nothing, 2044, 2417, False})
        Return grid
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control32() As LiteralControl
        Dim literal As LiteralControl = New LiteralControl(vbLf & "        </div>" & vbLf & "    </section>" & vbLf)
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4461, 31, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControlPaymentVoucherMainContent(ByVal __ctrl As Control)
        Dim headerLiteral As LiteralControl = __BuildControl__control3()
        Dim searchButton As Button
        Dim afterSearchLiteral As LiteralControl
        Dim messageLabel As Label
        Dim beforeGridLiteral As LiteralControl
        Dim grid As GridView
        Dim closingLiteral As LiteralControl
        Dim newVoucherLink As HyperLink
        Dim fromDateLiteral As LiteralControl
        Dim fromDateBox As TextBox
        Dim toDateLiteral As LiteralControl
        Dim toDateBox As TextBox
        Dim keywordLiteral As LiteralControl
        Dim keywordBox As TextBox
        Dim searchLiteral As LiteralControl
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(headerLiteral)
        newVoucherLink = __BuildControllnkNewVoucher()
        parser.AddParsedSubObject(newVoucherLink)
        fromDateLiteral = __BuildControl__control5()
        parser.AddParsedSubObject(fromDateLiteral)
        fromDateBox = __BuildControltxtFromDate()
        parser.AddParsedSubObject(fromDateBox)
        toDateLiteral = __BuildControl__control6()
        parser.AddParsedSubObject(toDateLiteral)
        toDateBox = __BuildControltxtToDate()
        parser.AddParsedSubObject(toDateBox)
        keywordLiteral = __BuildControl__control7()
        parser.AddParsedSubObject(keywordLiteral)
        keywordBox = __BuildControltxtKeyword()
        parser.AddParsedSubObject(keywordBox)
        searchLiteral = __BuildControl__control8()
        parser.AddParsedSubObject(searchLiteral)
        searchButton = __BuildControlbtnSearch()
        parser.AddParsedSubObject(searchButton)
        afterSearchLiteral = __BuildControl__control9()
        parser.AddParsedSubObject(afterSearchLiteral)
        messageLabel = __BuildControllblVoucherHistoryMessage()
        parser.AddParsedSubObject(messageLabel)
        beforeGridLiteral = __BuildControl__control10()
        parser.AddParsedSubObject(beforeGridLiteral)
        grid = __BuildControlgvPaymentVouchers()
        parser.AddParsedSubObject(grid)
        closingLiteral = __BuildControl__control32()
        parser.AddParsedSubObject(closingLiteral)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As paymentvouchers_aspx)
        __ctrl.Title = "Payment Vouchers"
        __ctrl.MasterPageFile = "~/MasterPages/Site.master"
        __ctrl.MaintainScrollPositionOnPostBack = True
        Me.InitializeCulture()
        Me.AddContentTemplate("TitleContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlPaymentVoucherTitleContent)))
        Me.AddContentTemplate("MainContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlPaymentVoucherMainContent)))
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
        Return -1746021136
    End Function

    <DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
