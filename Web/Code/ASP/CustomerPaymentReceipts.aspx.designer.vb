Option Strict On
Option Explicit On

Imports System.Globalization
Imports System.Reflection
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope>
Public Class customerpaymentreceipts_aspx
    Inherits Global.CustomerPaymentReceiptsPage
    Implements System.Web.SessionState.IRequiresSessionState

    Private Shared __initialized As Boolean
    Private Shared __fileDependencies As Object
    Private Shared __PageInspector_SetTraceDataMethod As MethodInfo = __PageInspector_LoadHelper("SetTraceData")

    <DebuggerNonUserCode>
    Public Sub New()
        Me.AppRelativeVirtualPath = "~/CustomerPaymentReceipts.aspx"
        If Not __initialized Then
            Dim dependencies(3) As String
            dependencies(0) = "~/CustomerPaymentReceipts.aspx"
            dependencies(1) = "~/MasterPages/Site.master"
            dependencies(2) = "~/MasterPages/Site.master.vb"
            dependencies(3) = "~/CustomerPaymentReceipts.aspx.vb"
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
        Me.Server.ScriptTimeout = 30000000
    End Sub

    Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
        Get
            Dim result As Boolean = False
            Return result
        End Get
    End Property

    <DebuggerNonUserCode>
    Private Function __BuildControl__control2() As LiteralControl
        Dim result As LiteralControl
        Dim literal As LiteralControl = New LiteralControl(vbLf & "    Customer Payment Receipts" & vbLf)
        literal.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(1) = Nothing
        traceData(2) = 338
        traceData(3) = 31
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        result = literal
        Return result
    End Function

    Private Shared Function __PageInspector_LoadHelper(helperName As String) As MethodInfo
        Dim result As MethodInfo
        Dim helperType As Type = Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=17.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
        If helperType IsNot Nothing Then
            result = helperType.GetMethod(helperName)
        Else
            result = Nothing
        End If
        Return result
    End Function

    Private Sub __PageInspector_SetTraceData(parameters As Object())
        If __PageInspector_SetTraceDataMethod IsNot Nothing Then
            __PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
        End If
    End Sub

    <DebuggerNonUserCode>
    Private Sub __BuildControlReceiptTitleContent(__ctrl As Control)
        Dim titleLiteral As LiteralControl = __BuildControl__control2()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(titleLiteral)
    End Sub

    <DebuggerNonUserCode>
    Private Function __BuildControl__control3() As LiteralControl
        Dim result As LiteralControl
        Dim literal As LiteralControl = New LiteralControl(vbLf & "    <section class=""panel-card history-shell"">" & vbLf & "        <div class=""panel-card-header"">" & vbLf & "            <div>" & vbLf & "                <span class=""section-kicker"">Receipts</span>" & vbLf & "                <h2>Customer Payment Receipts</h2>" & vbLf & "                <p>Browse customer receipt history and capture incoming customer payments.</p>" & vbLf & "            </div>" & vbLf & "            <div class=""security-actions payment-voucher-actions"">" & vbLf & "                ")
        literal.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(1) = Nothing
        traceData(2) = 471
        traceData(3) = 415
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        result = literal
        Return result
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control4() As LiteralControl
        Dim result As LiteralControl
        Dim literal As LiteralControl = New LiteralControl("New Payment Receipt")
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(1) = Nothing
        traceData(2) = 1031
        traceData(3) = 19
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        result = literal
        Return result
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControllnkNewReceipt() As HyperLink
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim result, link As HyperLink
        If activator IsNot Nothing Then
            link = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HyperLink)), HyperLink)
        Else
            link = New HyperLink()
        End If
        lnkNewReceipt = link
        link.TemplateControl = Me
        link.ApplyStyleSheetSkin(Me)
        link.ID = "lnkNewReceipt"
        link.NavigateUrl = "~/CustomerPaymentReceiptEntry.aspx"
        link.CssClass = "button button-primary button-inline"
        Dim linkText As LiteralControl = __BuildControl__control4()
        Dim parser As IParserAccessor = link
        parser.AddParsedSubObject(linkText)
        Dim traceData(4) As Object
        traceData(0) = link
        traceData(1) = Nothing
        traceData(2) = 886
        traceData(3) = 180
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        result = link
        Return result
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control5() As LiteralControl
        Dim result As LiteralControl
        Dim literal As LiteralControl = New LiteralControl(vbLf & "            </div>" & vbLf & "        </div>" & vbLf & vbLf & "        <div class=""transactions-filter-grid"">" & vbLf & "            <div>" & vbLf & "                <label for=""txtFromDate"">From date</label>" & vbLf & "                ")
        literal.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(1) = Nothing
        traceData(2) = 1066
        traceData(3) = 176
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        result = literal
        Return result
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControltxtFromDate() As TextBox
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim result, textInput As TextBox
        If activator IsNot Nothing Then
            textInput = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
        Else
            textInput = New TextBox()
        End If
        txtFromDate = textInput
        textInput.TemplateControl = Me
        textInput.ApplyStyleSheetSkin(Me)
        textInput.ID = "txtFromDate"
        textInput.TextMode = TextBoxMode.Date
        textInput.CssClass = "text-input"
        Dim traceData(4) As Object
        traceData(0) = textInput
        traceData(1) = Nothing
        traceData(2) = 1242
        traceData(3) = 85
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        result = textInput
        Return result
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control6() As LiteralControl
        Dim result As LiteralControl
        Dim literal As LiteralControl = New LiteralControl(vbLf & "            </div>" & vbLf & "            <div>" & vbLf & "                <label for=""txtToDate"">To date</label>" & vbLf & "                ")
        literal.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(1) = Nothing
        traceData(2) = 1327
        traceData(3) = 109
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        result = literal
        Return result
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControltxtToDate() As TextBox
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim result, textInput As TextBox
        If activator IsNot Nothing Then
            textInput = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
        Else
            textInput = New TextBox()
        End If
        txtToDate = textInput
        textInput.TemplateControl = Me
        textInput.ApplyStyleSheetSkin(Me)
        textInput.ID = "txtToDate"
        textInput.TextMode = TextBoxMode.Date
        textInput.CssClass = "text-input"
        Dim traceData(4) As Object
        traceData(0) = textInput
        traceData(1) = Nothing
        traceData(2) = 1436
        traceData(3) = 83
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        result = textInput
        Return result
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control7() As LiteralControl
        Dim result As LiteralControl
        Dim literal As LiteralControl = New LiteralControl(vbLf & "            </div>" & vbLf & "            <div>" & vbLf & "                <label for=""txtKeyword"">Search</label>" & vbLf & "                ")
        literal.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(1) = Nothing
        traceData(2) = 1519
        traceData(3) = 109
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        result = literal
        Return result
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControltxtKeyword() As TextBox
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim result, textInput As TextBox
        If activator IsNot Nothing Then
            textInput = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
        Else
            textInput = New TextBox()
        End If
        txtKeyword = textInput
        textInput.TemplateControl = Me
        textInput.ApplyStyleSheetSkin(Me)
        textInput.ID = "txtKeyword"
        textInput.CssClass = "text-input"
        CType(textInput, IAttributeAccessor).SetAttribute("placeholder", "Receipt no, customer, remarks, user")
        Dim traceData(4) As Object
        traceData(0) = textInput
        traceData(1) = Nothing
        traceData(2) = 1628
        traceData(3) = 118
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        result = textInput
        Return result
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control8() As LiteralControl
        Dim result As LiteralControl
        Dim literal As LiteralControl = New LiteralControl(vbLf & "            </div>" & vbLf & "            <div class=""align-end"">" & vbLf & "                ")
        literal.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(1) = Nothing
        traceData(2) = 1746
        traceData(3) = 72
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        result = literal
        Return result
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControlbtnSearch() As Button
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim result, searchButton As Button
        If activator IsNot Nothing Then
            searchButton = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
        Else
            searchButton = New Button()
        End If
        btnSearch = searchButton
        searchButton.TemplateControl = Me
        searchButton.ApplyStyleSheetSkin(Me)
        searchButton.ID = "btnSearch"
        searchButton.Text = "Search"
        searchButton.CssClass = "button button-primary button-inline"
        Dim traceData(4) As Object
        traceData(0) = searchButton
        traceData(1) = Nothing
        traceData(2) = 1818
        traceData(3) = 105
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        result = searchButton
        Return result
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control9() As LiteralControl
        Dim result As LiteralControl
        Dim literal As LiteralControl = New LiteralControl(vbLf & "            </div>" & vbLf & "        </div>" & vbLf & vbLf & "        ")
        literal.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(1) = Nothing
        traceData(2) = 1923
        traceData(3) = 44
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        result = literal
        Return result
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControllblReceiptHistoryMessage() As Label
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim result, messageLabel As Label
        If activator IsNot Nothing Then
            messageLabel = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
        Else
            messageLabel = New Label()
        End If
        lblReceiptHistoryMessage = messageLabel
        messageLabel.TemplateControl = Me
        messageLabel.ApplyStyleSheetSkin(Me)
        messageLabel.ID = "lblReceiptHistoryMessage"
        messageLabel.CssClass = "status-message"
        Dim traceData(4) As Object
        traceData(0) = messageLabel
        traceData(1) = Nothing
        traceData(2) = 1967
        traceData(3) = 84
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        result = messageLabel
        Return result
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control10() As LiteralControl
        Dim result As LiteralControl
        Dim literal As LiteralControl = New LiteralControl(vbLf & vbLf & "        <div class=""history-grid-shell"">" & vbLf & "            ")
        literal.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(1) = Nothing
        traceData(2) = 2051
        traceData(3) = 55
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        result = literal
        Return result
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control12() As BoundField
        Dim result As BoundField
        Dim field As BoundField = New BoundField()
        field.DataField = "SerialId"
        field.HeaderText = "Receipt #"
        result = field
        Return result
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control13() As BoundField
        Dim result As BoundField
        Dim field As BoundField = New BoundField()
        field.DataField = "VoucherDate"
        field.HeaderText = "Date"
        field.DataFormatString = "{0:MM/dd/yyyy}"
        result = field
        Return result
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control14() As BoundField
        Dim result As BoundField
        Dim field As BoundField = New BoundField()
        field.DataField = "PaidToName"
        field.HeaderText = "Customer"
        result = field
        Return result
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control15() As BoundField
        Dim result As BoundField
        Dim field As BoundField = New BoundField()
        field.DataField = "PaidFromName"
        field.HeaderText = "Received In"
        result = field
        Return result
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control16() As BoundField
        Dim result As BoundField
        Dim field As BoundField = New BoundField()
        field.DataField = "Amount"
        field.HeaderText = "Amount"
        field.DataFormatString = "{0:N2}"
        result = field
        Return result
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control17() As BoundField
        Dim result As BoundField
        Dim field As BoundField = New BoundField()
        field.DataField = "CreatedBy"
        field.HeaderText = "Created By"
        result = field
        Return result
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control18() As BoundField
        Dim result As BoundField
        Dim field As BoundField = New BoundField()
        field.DataField = "Remarks"
        field.HeaderText = "Remarks"
        result = field
        Return result
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control22() As LiteralControl
        Dim result As LiteralControl
        Dim literal As LiteralControl = New LiteralControl("<svg viewBox=""0 0 24 24"" focusable=""false"" aria-hidden=""true""><path d=""M19 8H5c-1.66 0-3 1.34-3 3v4h4v4h12v-4h4v-4c0-1.66-1.34-3-3-3zm-3 9H8v-5h8zm3-7c-.55 0-1-.45-1-1s.45-1 1-1 1 .45 1 1-.45 1-1 1zM18 3H6v4h12z""></path></svg>")
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(1) = Nothing
        traceData(2) = 3438
        traceData(3) = 226
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        result = literal
        Return result
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control21() As HyperLink
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim result, link As HyperLink
        If activator IsNot Nothing Then
            link = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HyperLink)), HyperLink)
        Else
            link = New HyperLink()
        End If
        link.TemplateControl = Me
        link.ApplyStyleSheetSkin(Me)
        link.ID = "lnkPrintReceipt"
        link.CssClass = "icon-action icon-action-print"
        link.Target = "_blank"
        link.ToolTip = "Print receipt"
        Dim icon As LiteralControl = __BuildControl__control22()
        Dim parser As IParserAccessor = link
        parser.AddParsedSubObject(icon)
        AddHandler link.DataBinding, AddressOf __DataBinding__control21
        Dim traceData(4) As Object
        traceData(0) = link
        traceData(1) = Nothing
        traceData(2) = 3155
        traceData(3) = 525
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        result = link
        Return result
    End Function

    Public Sub __DataBinding__control21(sender As Object, e As EventArgs)
        Dim container As IDataItemContainer
        Dim link As HyperLink = CType(sender, HyperLink)
        container = CType(link.BindingContainer, IDataItemContainer)
        link.NavigateUrl = Convert.ToString("~/printCustomerPaymentReceipt.aspx?Id=" & Convert.ToString(Me.Eval("VoucherId"), CultureInfo.InvariantCulture), CultureInfo.CurrentCulture)
    End Sub

    <DebuggerNonUserCode>
    Private Sub __BuildControl__control20(__ctrl As Control)
        Dim printLink As HyperLink = __BuildControl__control21()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(printLink)
    End Sub

    <DebuggerNonUserCode>
    Private Sub __BuildControl__control23(__ctrl As TableItemStyle)
        __ctrl.CssClass = "grid-col-action"
    End Sub

    <DebuggerNonUserCode>
    Private Sub __BuildControl__control24(__ctrl As TableItemStyle)
        __ctrl.CssClass = "grid-col-action"
    End Sub

    <DebuggerNonUserCode>
    Private Function __BuildControl__control19() As TemplateField
        Dim result As TemplateField
        Dim field As TemplateField = New TemplateField()
        field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control20), Nothing)
        field.HeaderText = "Print"
        __BuildControl__control23(field.HeaderStyle)
        __BuildControl__control24(field.ItemStyle)
        result = field
        Return result
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control28() As LiteralControl
        Dim result As LiteralControl
        Dim literal As LiteralControl = New LiteralControl("<svg viewBox=""0 0 24 24"" focusable=""false"" aria-hidden=""true""><path d=""M3 17.25V21h3.75L17.81 9.94l-3.75-3.75zm14.71-9.04a1.003 1.003 0 0 0 0-1.42l-2.5-2.5a1.003 1.003 0 0 0-1.42 0l-1.96 1.96 3.75 3.75z""></path></svg>")
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(1) = Nothing
        traceData(2) = 4133
        traceData(3) = 217
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        result = literal
        Return result
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control27() As HyperLink
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim result, link As HyperLink
        If activator IsNot Nothing Then
            link = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HyperLink)), HyperLink)
        Else
            link = New HyperLink()
        End If
        link.TemplateControl = Me
        link.ApplyStyleSheetSkin(Me)
        link.ID = "lnkEditReceipt"
        link.CssClass = "icon-action icon-action-edit"
        link.ToolTip = "Edit receipt"
        Dim icon As LiteralControl = __BuildControl__control28()
        Dim parser As IParserAccessor = link
        parser.AddParsedSubObject(icon)
        AddHandler link.DataBinding, AddressOf __DataBinding__control27
        Dim traceData(4) As Object
        traceData(0) = link
        traceData(1) = Nothing
        traceData(2) = 3869
        traceData(3) = 497
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        result = link
        Return result
    End Function

    Public Sub __DataBinding__control27(sender As Object, e As EventArgs)
        Dim container As IDataItemContainer
        Dim link As HyperLink = CType(sender, HyperLink)
        container = CType(link.BindingContainer, IDataItemContainer)
        link.NavigateUrl = Convert.ToString("~/CustomerPaymentReceiptEntry.aspx?Id=" & Convert.ToString(Me.Eval("VoucherId"), CultureInfo.InvariantCulture), CultureInfo.CurrentCulture)
    End Sub

    <DebuggerNonUserCode>
    Private Sub __BuildControl__control26(__ctrl As Control)
        Dim editLink As HyperLink = __BuildControl__control27()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(editLink)
    End Sub

    <DebuggerNonUserCode>
    Private Sub __BuildControl__control29(__ctrl As TableItemStyle)
        __ctrl.CssClass = "grid-col-action"
    End Sub

    <DebuggerNonUserCode>
    Private Sub __BuildControl__control30(__ctrl As TableItemStyle)
        __ctrl.CssClass = "grid-col-action"
    End Sub

    <DebuggerNonUserCode>
    Private Function __BuildControl__control25() As TemplateField
        Dim result As TemplateField
        Dim field As TemplateField = New TemplateField()
        field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control26), Nothing)
        field.HeaderText = "Edit"
        __BuildControl__control29(field.HeaderStyle)
        __BuildControl__control30(field.ItemStyle)
        result = field
        Return result
    End Function

    <DebuggerNonUserCode>
    Private Sub __BuildControl__control11(__ctrl As DataControlFieldCollection)
        Dim serialField As BoundField = __BuildControl__control12()
        __ctrl.Add(serialField)
        Dim dateField As BoundField = __BuildControl__control13()
        __ctrl.Add(dateField)
        Dim customerField As BoundField = __BuildControl__control14()
        __ctrl.Add(customerField)
        Dim receivedInField As BoundField = __BuildControl__control15()
        __ctrl.Add(receivedInField)
        Dim amountField As BoundField = __BuildControl__control16()
        __ctrl.Add(amountField)
        Dim createdByField As BoundField = __BuildControl__control17()
        __ctrl.Add(createdByField)
        Dim remarksField As BoundField = __BuildControl__control18()
        __ctrl.Add(remarksField)
        Dim printField As TemplateField = __BuildControl__control19()
        __ctrl.Add(printField)
        Dim editField As TemplateField = __BuildControl__control25()
        __ctrl.Add(editField)
    End Sub

    <DebuggerNonUserCode>
    Private Function __BuildControlgvCustomerReceipts() As GridView
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim result, grid As GridView
        If activator IsNot Nothing Then
            grid = CType(HttpRuntime.WebObjectActivator.GetService(GetType(GridView)), GridView)
        Else
            grid = New GridView()
        End If
        gvCustomerReceipts = grid
        grid.TemplateControl = Me
        grid.ApplyStyleSheetSkin(Me)
        grid.ID = "gvCustomerReceipts"
        grid.AutoGenerateColumns = False
        grid.CssClass = "data-grid history-grid"
        grid.GridLines = GridLines.None
        grid.EmptyDataText = "No customer payment receipts found for the selected criteria."
        grid.ShowFooter = True
        __BuildControl__control11(grid.Columns)
        Dim traceData(4) As Object
        traceData(0) = grid
        traceData(1) = Nothing
        traceData(2) = 2106
        traceData(3) = 2350
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        result = grid
        Return result
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control31() As LiteralControl
        Dim result As LiteralControl
        Dim literal As LiteralControl = New LiteralControl(vbLf & "        </div>" & vbLf & "    </section>" & vbLf)
        literal.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(1) = Nothing
        traceData(2) = 4456
        traceData(3) = 31
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        result = literal
        Return result
    End Function

    <DebuggerNonUserCode>
    Private Sub __BuildControlReceiptMainContent(__ctrl As Control)
        Dim headerLiteral As LiteralControl = __BuildControl__control3()
        Dim searchButton As Button
        Dim afterSearchLiteral As LiteralControl
        Dim messageLabel As Label
        Dim gridShellLiteral As LiteralControl
        Dim receiptsGrid As GridView
        Dim footerLiteral As LiteralControl
        Dim newReceiptLink As HyperLink
        Dim fromDateLiteral As LiteralControl
        Dim fromDateBox As TextBox
        Dim toDateLiteral As LiteralControl
        Dim toDateBox As TextBox
        Dim keywordLiteral As LiteralControl
        Dim keywordBox As TextBox
        Dim searchLiteral As LiteralControl
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(headerLiteral)
        newReceiptLink = __BuildControllnkNewReceipt()
        parser.AddParsedSubObject(newReceiptLink)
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
        messageLabel = __BuildControllblReceiptHistoryMessage()
        parser.AddParsedSubObject(messageLabel)
        gridShellLiteral = __BuildControl__control10()
        parser.AddParsedSubObject(gridShellLiteral)
        receiptsGrid = __BuildControlgvCustomerReceipts()
        parser.AddParsedSubObject(receiptsGrid)
        footerLiteral = __BuildControl__control31()
        parser.AddParsedSubObject(footerLiteral)
    End Sub

    <DebuggerNonUserCode>
    Private Sub __BuildControlTree(__ctrl As customerpaymentreceipts_aspx)
        __ctrl.Title = "Customer Payment Receipts"
        __ctrl.MasterPageFile = "~/MasterPages/Site.master"
        __ctrl.MaintainScrollPositionOnPostBack = True
        Me.InitializeCulture()
        Me.AddContentTemplate("TitleContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlReceiptTitleContent)))
        Me.AddContentTemplate("MainContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlReceiptMainContent)))
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(New LiteralControl(vbLf))
        parser.AddParsedSubObject(New LiteralControl(vbLf))
    End Sub

    <DebuggerNonUserCode>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        __BuildControlTree(Me)
        Me.AddWrappedFileDependencies(__fileDependencies)
        Me.Request.ValidateInput()
    End Sub

    <DebuggerNonUserCode>
    Public Overrides Function GetTypeHashCode() As Integer
        Dim hashCode As Integer = -116465707
        Return hashCode
    End Function

    <DebuggerNonUserCode>
    Public Overrides Sub ProcessRequest(context As HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
