Option Strict On
Option Explicit On

Imports System.Reflection
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class reports_customeranalytics_aspx
        Inherits Global.Reports_CustomerAnalyticsPage

        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object
        Private Shared __PageInspector_SetTraceDataMethod As MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        <DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/Reports/CustomerAnalytics.aspx"
            If Not __initialized Then
                Dim dependencies(3) As String
                dependencies(0) = "~/Reports/CustomerAnalytics.aspx"
                dependencies(1) = "~/MasterPages/Site.master"
                dependencies(2) = "~/MasterPages/Site.master.vb"
                dependencies(3) = "~/Reports/CustomerAnalytics.aspx.vb"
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

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("Customer Analytics Report")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 337, 25, True})
            Return literal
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
        Private Sub __BuildControlCustomerAnalyticsTitle(__ctrl As Control)
            Dim literal As LiteralControl = __BuildControl__control2()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(literal)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl(vbLf & "    <section class=""panel-card history-shell"">" & vbLf &
                "        <div class=""panel-card-header"">" & vbLf &
                "            <div>" & vbLf &
                "                <span class=""section-kicker"">Reports</span>" & vbLf &
                "                <h2>Customer Analytics Report</h2>" & vbLf &
                "                <p>See unique customers, new vs repeat buyers, spending, and top customers.</p>" & vbLf &
                "            </div>" & vbLf &
                "            <div class=""security-actions report-print-actions"">" & vbLf &
                "                <a href=""javascript:window.print();"" class=""button button-secondary button-inline"">Print</a>" & vbLf &
                "            </div>" & vbLf &
                "        </div>" & vbLf &
                "        <div class=""transactions-filter-grid"">" & vbLf &
                "            <div><label for=""txtFromDate"">From date</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 467, 645, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtFromDate() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As TextBox
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                ctrl = New TextBox()
            End If
            txtFromDate = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtFromDate"
            ctrl.TextMode = TextBoxMode.Date
            ctrl.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1112, 85, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("</div>" & vbLf & "            <div><label for=""txtToDate"">To date</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1197, 62, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtToDate() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As TextBox
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                ctrl = New TextBox()
            End If
            txtToDate = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtToDate"
            ctrl.TextMode = TextBoxMode.Date
            ctrl.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1259, 83, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("</div>" & vbLf & "            <div><label for=""ddlUser"">Cashier / user</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1342, 67, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlddlUser() As DropDownList
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As DropDownList
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(DropDownList)), DropDownList)
            Else
                ctrl = New DropDownList()
            End If
            ddlUser = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ddlUser"
            ctrl.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1409, 70, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("</div>" & vbLf & "            <div><label for=""ddlCustomer"">Customer</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1479, 65, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlddlCustomer() As DropDownList
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As DropDownList
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(DropDownList)), DropDownList)
            Else
                ctrl = New DropDownList()
            End If
            ddlCustomer = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ddlCustomer"
            ctrl.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1544, 74, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("</div>" & vbLf & "            <div class=""align-end filter-action-inline"">" & vbLf & "                ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1618, 80, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnLoad() As Button
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As Button
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                ctrl = New Button()
            End If
            btnLoad = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnLoad"
            ctrl.Text = "Load"
            ctrl.CssClass = "button button-primary button-inline"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1698, 101, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl(vbLf & "                ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1799, 17, True})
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
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1816, 130, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl(vbLf & "            </div>" & vbLf & "        </div>" & vbLf & "        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1946, 43, True})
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
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1989, 70, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control10() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl(vbLf & vbLf & "        <section class=""dashboard-kpi-strip report-kpi-strip"">" & vbLf &
                "            <article class=""panel-card"">" & vbLf &
                "                <span class=""panel-label"">Unique customers</span>" & vbLf &
                "                <strong class=""metric-value"">")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2059, 217, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllitUniqueCustomers() As Literal
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As Literal
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Literal)), Literal)
            Else
                ctrl = New Literal()
            End If
            litUniqueCustomers = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "litUniqueCustomers"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2276, 54, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("</strong>" & vbLf &
                "                <span class=""muted"">Customers who purchased in range</span>" & vbLf &
                "            </article>" & vbLf &
                "            <article class=""panel-card"">" & vbLf &
                "                <span class=""panel-label"">New customers</span>" & vbLf &
                "                <strong class=""metric-value"">")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2330, 258, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllitNewCustomers() As Literal
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As Literal
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Literal)), Literal)
            Else
                ctrl = New Literal()
            End If
            litNewCustomers = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "litNewCustomers"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2588, 51, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control12() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("</strong>" & vbLf &
                "                <span class=""muted"">First-time buyers in range</span>" & vbLf &
                "            </article>" & vbLf &
                "            <article class=""panel-card"">" & vbLf &
                "                <span class=""panel-label"">Repeat customers</span>" & vbLf &
                "                <strong class=""metric-value"">")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2639, 255, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllitRepeatCustomers() As Literal
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As Literal
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Literal)), Literal)
            Else
                ctrl = New Literal()
            End If
            litRepeatCustomers = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "litRepeatCustomers"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2894, 54, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control13() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("</strong>" & vbLf &
                "                <span class=""muted"">Customers with multiple invoices</span>" & vbLf &
                "            </article>" & vbLf &
                "            <article class=""panel-card"">" & vbLf &
                "                <span class=""panel-label"">Average order value</span>" & vbLf &
                "                <strong class=""metric-value"">")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2948, 264, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllitAverageOrder() As Literal
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As Literal
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Literal)), Literal)
            Else
                ctrl = New Literal()
            End If
            litAverageOrder = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "litAverageOrder"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3212, 51, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control14() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("</strong>" & vbLf &
                "                <span class=""muted"">Average billed amount</span>" & vbLf &
                "            </article>" & vbLf &
                "        </section>" & vbLf & vbLf &
                "        <div class=""history-grid-shell"">" & vbLf &
                "            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3263, 171, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control16() As BoundField
            Dim field As BoundField = New BoundField()
            field.DataField = "CustomerName"
            field.HeaderText = "Customer"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control17() As BoundField
            Dim field As BoundField = New BoundField()
            field.DataField = "MobileNo"
            field.HeaderText = "Mobile"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control18() As BoundField
            Dim field As BoundField = New BoundField()
            field.DataField = "InvoiceCount"
            field.HeaderText = "Invoices"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control19() As BoundField
            Dim field As BoundField = New BoundField()
            field.DataField = "TotalSpending"
            field.HeaderText = "Total spending"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control20() As BoundField
            Dim field As BoundField = New BoundField()
            field.DataField = "AverageOrderValue"
            field.HeaderText = "Avg order"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control21() As BoundField
            Dim field As BoundField = New BoundField()
            field.DataField = "FirstInvoiceDate"
            field.HeaderText = "First invoice"
            field.DataFormatString = "{0:dd-MMM-yyyy}"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control22() As BoundField
            Dim field As BoundField = New BoundField()
            field.DataField = "LastInvoiceDate"
            field.HeaderText = "Last invoice"
            field.DataFormatString = "{0:dd-MMM-yyyy}"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control15(__ctrl As DataControlFieldCollection)
            Dim customerField As BoundField = __BuildControl__control16()
            __ctrl.Add(customerField)
            Dim mobileField As BoundField = __BuildControl__control17()
            __ctrl.Add(mobileField)
            Dim invoiceCountField As BoundField = __BuildControl__control18()
            __ctrl.Add(invoiceCountField)
            Dim totalSpendingField As BoundField = __BuildControl__control19()
            __ctrl.Add(totalSpendingField)
            Dim averageOrderField As BoundField = __BuildControl__control20()
            __ctrl.Add(averageOrderField)
            Dim firstInvoiceField As BoundField = __BuildControl__control21()
            __ctrl.Add(firstInvoiceField)
            Dim lastInvoiceField As BoundField = __BuildControl__control22()
            __ctrl.Add(lastInvoiceField)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlgvCustomers() As GridView
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As GridView
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(GridView)), GridView)
            Else
                ctrl = New GridView()
            End If
            gvCustomers = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "gvCustomers"
            ctrl.AutoGenerateColumns = False
            ctrl.CssClass = "data-grid history-grid compact-grid"
            ctrl.ShowFooter = True
            ctrl.GridLines = GridLines.None
            __BuildControl__control15(ctrl.Columns)
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3434, 984, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control23() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl(vbLf & "        </div>" & vbLf & "    </section>" & vbLf)
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4418, 31, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlCustomerAnalyticsMain(__ctrl As Control)
            Dim headerLiteral As LiteralControl = __BuildControl__control3()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(headerLiteral)
            Dim fromDateBox As TextBox = __BuildControltxtFromDate()
            parser.AddParsedSubObject(fromDateBox)
            Dim toDateLabelLiteral As LiteralControl = __BuildControl__control4()
            parser.AddParsedSubObject(toDateLabelLiteral)
            Dim toDateBox As TextBox = __BuildControltxtToDate()
            parser.AddParsedSubObject(toDateBox)
            Dim userLabelLiteral As LiteralControl = __BuildControl__control5()
            parser.AddParsedSubObject(userLabelLiteral)
            Dim userList As DropDownList = __BuildControlddlUser()
            parser.AddParsedSubObject(userList)
            Dim customerLabelLiteral As LiteralControl = __BuildControl__control6()
            parser.AddParsedSubObject(customerLabelLiteral)
            Dim customerList As DropDownList = __BuildControlddlCustomer()
            parser.AddParsedSubObject(customerList)
            Dim actionsLiteral As LiteralControl = __BuildControl__control7()
            parser.AddParsedSubObject(actionsLiteral)
            Dim loadButton As Button = __BuildControlbtnLoad()
            parser.AddParsedSubObject(loadButton)
            Dim buttonGapLiteral As LiteralControl = __BuildControl__control8()
            parser.AddParsedSubObject(buttonGapLiteral)
            Dim clearButton As Button = __BuildControlbtnClear()
            parser.AddParsedSubObject(clearButton)
            Dim filterEndLiteral As LiteralControl = __BuildControl__control9()
            parser.AddParsedSubObject(filterEndLiteral)
            Dim messageLabel As Label = __BuildControllblMessage()
            parser.AddParsedSubObject(messageLabel)
            Dim uniqueLiteral As LiteralControl = __BuildControl__control10()
            parser.AddParsedSubObject(uniqueLiteral)
            Dim uniqueCustomers As Literal = __BuildControllitUniqueCustomers()
            parser.AddParsedSubObject(uniqueCustomers)
            Dim newLiteral As LiteralControl = __BuildControl__control11()
            parser.AddParsedSubObject(newLiteral)
            Dim newCustomers As Literal = __BuildControllitNewCustomers()
            parser.AddParsedSubObject(newCustomers)
            Dim repeatLiteral As LiteralControl = __BuildControl__control12()
            parser.AddParsedSubObject(repeatLiteral)
            Dim repeatCustomers As Literal = __BuildControllitRepeatCustomers()
            parser.AddParsedSubObject(repeatCustomers)
            Dim averageLiteral As LiteralControl = __BuildControl__control13()
            parser.AddParsedSubObject(averageLiteral)
            Dim averageOrder As Literal = __BuildControllitAverageOrder()
            parser.AddParsedSubObject(averageOrder)
            Dim gridStartLiteral As LiteralControl = __BuildControl__control14()
            parser.AddParsedSubObject(gridStartLiteral)
            Dim customersGrid As GridView = __BuildControlgvCustomers()
            parser.AddParsedSubObject(customersGrid)
            Dim footerLiteral As LiteralControl = __BuildControl__control23()
            parser.AddParsedSubObject(footerLiteral)
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(__ctrl As reports_customeranalytics_aspx)
            __ctrl.Title = "Customer Analytics Report"
            __ctrl.MasterPageFile = "~/MasterPages/Site.master"
            __ctrl.MaintainScrollPositionOnPostBack = True
            Me.InitializeCulture()
            Me.AddContentTemplate("TitleContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlCustomerAnalyticsTitle)))
            Me.AddContentTemplate("MainContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlCustomerAnalyticsMain)))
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
            Return 970368693
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
