Imports System.Globalization
Imports System.Reflection
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope>
    Public Class purchaseinvoicereport_aspx
        Inherits Global.PurchaseInvoiceReport
        Implements System.Web.SessionState.IRequiresSessionState

        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object
        Private Shared __PageInspector_SetTraceDataMethod As MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        <DebuggerNonUserCode>
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/PurchaseInvoiceReport.aspx"
            If Not __initialized Then
                Dim dependencies(3) As String
                dependencies(0) = "~/PurchaseInvoiceReport.aspx"
                dependencies(1) = "~/MasterPages/Site.master"
                dependencies(2) = "~/MasterPages/Site.master.vb"
                dependencies(3) = "~/PurchaseInvoiceReport.aspx.vb"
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

        <DebuggerNonUserCode>
        Private Function __BuildControlTitleLiteral() As LiteralControl
            Dim literal As New LiteralControl("Purchase Invoice Report")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 285, 23, True})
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

        <DebuggerNonUserCode>
        Private Sub __BuildControlContent1(ByVal container As Control)
            Dim literal As LiteralControl = Me.__BuildControlTitleLiteral()
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(literal)
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControlHeaderLiteral() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "    <article class=""panel-card purchase-report-card"">" & vbLf & "        <div class=""module-header purchase-report-header""><div><span class=""eyebrow"">Purchasing</span><h2>Purchase Invoice Report</h2></div><a href=""PurchaseInvoiceEntry.aspx"" class=""button button-primary button-inline"">New purchase</a></div>" & vbLf & "        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 400, 306, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllblReportMessage() As Label
            Dim control As Label
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                control = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                control = New Label()
            End If
            Me.lblReportMessage = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "lblReportMessage"
            control.CssClass = "status-message"
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 706, 76, False})
            Return control
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlFromDateLiteral() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "        <div class=""transactions-filter-grid report-filter-grid"">" & vbLf & "            <div><label for=""txtFromDate"">From date</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 782, 126, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtFromDate() As TextBox
            Dim control As TextBox
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                control = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                control = New TextBox()
            End If
            Me.txtFromDate = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "txtFromDate"
            control.CssClass = "text-input"
            control.TextMode = TextBoxMode.Date
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 908, 85, False})
            Return control
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlToDateLiteral() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div><label for=""txtToDate"">To date</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 993, 62, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtToDate() As TextBox
            Dim control As TextBox
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                control = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                control = New TextBox()
            End If
            Me.txtToDate = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "txtToDate"
            control.CssClass = "text-input"
            control.TextMode = TextBoxMode.Date
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 1055, 83, False})
            Return control
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlSearchLiteral() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div class=""report-search-cell""><label for=""txtSearch"">Search</label><div class=""inline-search-action"">")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1138, 122, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtSearch() As TextBox
            Dim control As TextBox
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                control = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                control = New TextBox()
            End If
            Me.txtSearch = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "txtSearch"
            control.CssClass = "text-input"
            CType(control, IAttributeAccessor).SetAttribute("placeholder", "Supplier, manual no, or serial")
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 1260, 112, False})
            Return control
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlbtnApplyFilters() As Button
            Dim control As Button
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                control = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                control = New Button()
            End If
            Me.btnApplyFilters = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "btnApplyFilters"
            control.Text = "Search"
            control.CssClass = "button button-primary button-inline"
            AddHandler control.Click, AddressOf Me.btnApplyFilters_Click
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 1372, 143, False})
            Return control
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlGridShellLiteral() As LiteralControl
            Dim literal As New LiteralControl("</div></div>" & vbLf & "        </div>" & vbLf & "        <div class=""grid-shell purchase-report-grid-shell security-grid-shell"">")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1515, 107, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlSerialIdField() As BoundField
            Dim field As New BoundField()
            field.DataField = "SerialId"
            field.HeaderText = "Serial #"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlInvoiceDateField() As BoundField
            Dim field As New BoundField()
            field.DataField = "InvoiceDate"
            field.HeaderText = "Date"
            field.DataFormatString = "{0:dd-MMM-yyyy}"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlSupplierField() As BoundField
            Dim field As New BoundField()
            field.DataField = "CustomerName"
            field.HeaderText = "Supplier"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlManualInvoiceNoField() As BoundField
            Dim field As New BoundField()
            field.DataField = "ManualInvoiceNo"
            field.HeaderText = "Manual #"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlTotalField() As BoundField
            Dim field As New BoundField()
            field.DataField = "Total"
            field.HeaderText = "Total"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlCashierField() As BoundField
            Dim field As New BoundField()
            field.DataField = "LoginName"
            field.HeaderText = "Cashier"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlPrintIconLiteral() As LiteralControl
            Dim literal As New LiteralControl("<svg viewBox=""0 0 24 24"" focusable=""false"" aria-hidden=""true""><path d=""M6 9V3h12v6h2a2 2 0 0 1 2 2v7h-4v3H8v-3H2v-7a2 2 0 0 1 2-2zm2-4v4h8V5zm8 14v-4H8v4zm2-8a1 1 0 1 0 0 2 1 1 0 0 0 0-2z""></path></svg>")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2686, 202, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlPrintInvoiceLink() As HyperLink
            Dim control As HyperLink
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                control = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HyperLink)), HyperLink)
            Else
                control = New HyperLink()
            End If
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "lnkPrintInvoice"
            control.CssClass = "icon-action icon-action-print"
            control.Target = "_blank"
            control.ToolTip = "Print purchase invoice"
            Dim icon As LiteralControl = Me.__BuildControlPrintIconLiteral()
            Dim parser As IParserAccessor = control
            parser.AddParsedSubObject(icon)
            AddHandler control.DataBinding, AddressOf Me.__DataBinding__control17
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 2403, 501, False})
            Return control
        End Function

        Public Sub __DataBinding__control17(ByVal sender As Object, ByVal e As EventArgs)
            Dim dataItemContainer As IDataItemContainer
            Dim link As HyperLink = CType(sender, HyperLink)
            dataItemContainer = CType(link.BindingContainer, IDataItemContainer)
            link.NavigateUrl = Convert.ToString("printPurchaseInvoice.aspx?Id=" & Convert.ToString(Me.Eval("InvoiceId"), CultureInfo.InvariantCulture), CultureInfo.CurrentCulture)
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControlPrintTemplate(ByVal container As Control)
            Dim link As HyperLink = Me.__BuildControlPrintInvoiceLink()
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(link)
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControlPrintHeaderStyle(ByVal style As TableItemStyle)
            style.CssClass = "grid-col-action"
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControlPrintItemStyle(ByVal style As TableItemStyle)
            style.CssClass = "grid-col-action"
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControlPrintField() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlPrintTemplate), Nothing)
            field.HeaderText = "Print"
            Me.__BuildControlPrintHeaderStyle(field.HeaderStyle)
            Me.__BuildControlPrintItemStyle(field.ItemStyle)
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlEditIconLiteral() As LiteralControl
            Dim literal As New LiteralControl("<svg viewBox=""0 0 24 24"" focusable=""false"" aria-hidden=""true""><path d=""M3 17.25V21h3.75L17.81 9.94l-3.75-3.75zm14.71-9.04a1.003 1.003 0 0 0 0-1.42l-2.5-2.5a1.003 1.003 0 0 0-1.42 0l-1.96 1.96 3.75 3.75z""></path></svg>")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3336, 217, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlEditInvoiceLink() As HyperLink
            Dim control As HyperLink
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                control = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HyperLink)), HyperLink)
            Else
                control = New HyperLink()
            End If
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "lnkEditInvoice"
            control.CssClass = "icon-action icon-action-edit"
            control.ToolTip = "Edit purchase invoice"
            Dim icon As LiteralControl = Me.__BuildControlEditIconLiteral()
            Dim parser As IParserAccessor = control
            parser.AddParsedSubObject(icon)
            AddHandler control.DataBinding, AddressOf Me.__DataBinding__control23
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 3072, 497, False})
            Return control
        End Function

        Public Sub __DataBinding__control23(ByVal sender As Object, ByVal e As EventArgs)
            Dim dataItemContainer As IDataItemContainer
            Dim link As HyperLink = CType(sender, HyperLink)
            dataItemContainer = CType(link.BindingContainer, IDataItemContainer)
            link.NavigateUrl = Convert.ToString("PurchaseInvoiceEntry.aspx?Id=" & Convert.ToString(Me.Eval("InvoiceId"), CultureInfo.InvariantCulture), CultureInfo.CurrentCulture)
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControlEditTemplate(ByVal container As Control)
            Dim link As HyperLink = Me.__BuildControlEditInvoiceLink()
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(link)
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControlEditHeaderStyle(ByVal style As TableItemStyle)
            style.CssClass = "grid-col-action"
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControlEditItemStyle(ByVal style As TableItemStyle)
            style.CssClass = "grid-col-action"
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControlEditField() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlEditTemplate), Nothing)
            field.HeaderText = "Edit"
            Me.__BuildControlEditHeaderStyle(field.HeaderStyle)
            Me.__BuildControlEditItemStyle(field.ItemStyle)
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Sub __BuildControlInvoiceColumns(ByVal columns As DataControlFieldCollection)
            Dim serialField As BoundField = Me.__BuildControlSerialIdField()
            columns.Add(serialField)
            Dim dateField As BoundField = Me.__BuildControlInvoiceDateField()
            columns.Add(dateField)
            Dim supplierField As BoundField = Me.__BuildControlSupplierField()
            columns.Add(supplierField)
            Dim manualField As BoundField = Me.__BuildControlManualInvoiceNoField()
            columns.Add(manualField)
            Dim totalField As BoundField = Me.__BuildControlTotalField()
            columns.Add(totalField)
            Dim cashierField As BoundField = Me.__BuildControlCashierField()
            columns.Add(cashierField)
            Dim printField As TemplateField = Me.__BuildControlPrintField()
            columns.Add(printField)
            Dim editField As TemplateField = Me.__BuildControlEditField()
            columns.Add(editField)
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControlgvInvoices() As GridView
            Dim control As GridView
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                control = CType(HttpRuntime.WebObjectActivator.GetService(GetType(GridView)), GridView)
            Else
                control = New GridView()
            End If
            Me.gvInvoices = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "gvInvoices"
            control.AutoGenerateColumns = False
            control.CssClass = "data-grid sales-history-grid purchase-report-grid compact-grid"
            control.GridLines = GridLines.None
            control.DataKeyNames = New String() {"InvoiceId"}
            control.ShowFooter = True
            Me.__BuildControlInvoiceColumns(control.Columns)
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 1622, 2007, False})
            Return control
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlClosingLiteral() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "    </article>" & vbLf)
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3629, 22, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Sub __BuildControlContent2(ByVal container As Control)
            Dim headerLiteral As LiteralControl = Me.__BuildControlHeaderLiteral()
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(headerLiteral)
            parser.AddParsedSubObject(Me.__BuildControllblReportMessage())
            parser.AddParsedSubObject(Me.__BuildControlFromDateLiteral())
            parser.AddParsedSubObject(Me.__BuildControltxtFromDate())
            parser.AddParsedSubObject(Me.__BuildControlToDateLiteral())
            parser.AddParsedSubObject(Me.__BuildControltxtToDate())
            parser.AddParsedSubObject(Me.__BuildControlSearchLiteral())
            parser.AddParsedSubObject(Me.__BuildControltxtSearch())
            parser.AddParsedSubObject(Me.__BuildControlbtnApplyFilters())
            parser.AddParsedSubObject(Me.__BuildControlGridShellLiteral())
            parser.AddParsedSubObject(Me.__BuildControlgvInvoices())
            parser.AddParsedSubObject(Me.__BuildControlClosingLiteral())
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControlTree(ByVal page As purchaseinvoicereport_aspx)
            page.MasterPageFile = "~/MasterPages/Site.master"
            page.MaintainScrollPositionOnPostBack = True
            Me.InitializeCulture()
            Me.AddContentTemplate("TitleContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlContent1)))
            Me.AddContentTemplate("MainContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlContent2)))
            Dim parser As IParserAccessor = page
            parser.AddParsedSubObject(New LiteralControl(vbLf))
            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
        End Sub

        <DebuggerNonUserCode>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.__BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
            Me.Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 1650085607
        End Function

        <DebuggerNonUserCode>
        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
