Option Strict On
Option Explicit On


Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class reports_expensereport_aspx
        Inherits Global.Reports_ExpenseReportPage

        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object
        Private Shared __PageInspector_SetTraceDataMethod As System.Reflection.MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/Reports/ExpenseReport.aspx"
            If Not __initialized Then
                Dim dependencies(3) As String
                dependencies(0) = "~/Reports/ExpenseReport.aspx"
                dependencies(1) = "~/MasterPages/Site.master"
                dependencies(2) = "~/MasterPages/Site.master.vb"
                dependencies(3) = "~/Reports/ExpenseReport.aspx.vb"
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

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl("Expense Reports")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 315, 15, True})
            Return literal
        End Function

        Private Shared Function __PageInspector_LoadHelper(helperName As String) As System.Reflection.MethodInfo
            Dim helperType As System.Type = System.Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=17.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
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

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlExpenseReportTitle(__ctrl As System.Web.UI.Control)
            Dim literal As System.Web.UI.LiteralControl = __BuildControl__control2()
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(literal)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(vbLf &
                "    <section class=""panel-card history-shell"">" & vbLf &
                "        <div class=""panel-card-header"">" & vbLf &
                "            <div>" & vbLf &
                "                <span class=""section-kicker"">Reports</span>" & vbLf &
                "                <h2>Expense Reports</h2>" & vbLf &
                "                <p>Track expense payments by category, account, and posting user.</p>" & vbLf &
                "            </div>" & vbLf &
                "            <div class=""security-actions report-print-actions"">" & vbLf &
                "                <a href=""javascript:window.print();"" class=""button button-secondary button-inline"">Print</a>" & vbLf &
                "            </div>" & vbLf &
                "        </div>" & vbLf &
                "        <div class=""transactions-filter-grid"">" & vbLf &
                "            <div><label for=""txtFromDate"">From date</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 431, 625, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltxtFromDate() As System.Web.UI.WebControls.TextBox
            Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim textBox As System.Web.UI.WebControls.TextBox
            If activator IsNot Nothing Then
                textBox = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.TextBox)), System.Web.UI.WebControls.TextBox)
            Else
                textBox = New System.Web.UI.WebControls.TextBox()
            End If
            txtFromDate = textBox
            textBox.TemplateControl = Me
            textBox.ApplyStyleSheetSkin(Me)
            textBox.ID = "txtFromDate"
            textBox.TextMode = System.Web.UI.WebControls.TextBoxMode.Date
            textBox.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {textBox, Nothing, 1056, 85, False})
            Return textBox
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl("</div>" & vbLf &
                "            <div><label for=""txtToDate"">To date</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1141, 62, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltxtToDate() As System.Web.UI.WebControls.TextBox
            Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim textBox As System.Web.UI.WebControls.TextBox
            If activator IsNot Nothing Then
                textBox = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.TextBox)), System.Web.UI.WebControls.TextBox)
            Else
                textBox = New System.Web.UI.WebControls.TextBox()
            End If
            txtToDate = textBox
            textBox.TemplateControl = Me
            textBox.ApplyStyleSheetSkin(Me)
            textBox.ID = "txtToDate"
            textBox.TextMode = System.Web.UI.WebControls.TextBoxMode.Date
            textBox.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {textBox, Nothing, 1203, 83, False})
            Return textBox
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl("</div>" & vbLf &
                "            <div class=""report-search-cell""><label for=""txtSearch"">Search</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1286, 88, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltxtSearch() As System.Web.UI.WebControls.TextBox
            Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim textBox As System.Web.UI.WebControls.TextBox
            If activator IsNot Nothing Then
                textBox = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.TextBox)), System.Web.UI.WebControls.TextBox)
            Else
                textBox = New System.Web.UI.WebControls.TextBox()
            End If
            txtSearch = textBox
            textBox.TemplateControl = Me
            textBox.ApplyStyleSheetSkin(Me)
            textBox.ID = "txtSearch"
            textBox.CssClass = "text-input"
            DirectCast(textBox, System.Web.UI.IAttributeAccessor).SetAttribute("placeholder", "Expense, category, remarks, or user")
            Me.__PageInspector_SetTraceData(New Object() {textBox, Nothing, 1374, 117, False})
            Return textBox
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl("</div>" & vbLf &
                "            <div class=""align-end"">")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1491, 42, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtnSearch() As System.Web.UI.WebControls.Button
            Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim button As System.Web.UI.WebControls.Button
            If activator IsNot Nothing Then
                button = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.Button)), System.Web.UI.WebControls.Button)
            Else
                button = New System.Web.UI.WebControls.Button()
            End If
            btnSearch = button
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me)
            button.ID = "btnSearch"
            button.Text = "Search"
            button.CssClass = "button button-primary button-inline"
            Me.__PageInspector_SetTraceData(New Object() {button, Nothing, 1533, 105, False})
            Return button
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl("</div>" & vbLf &
                "        </div>" & vbLf &
                "        <div class=""security-actions"">" & vbLf &
                "            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1638, 73, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtnClear() As System.Web.UI.WebControls.Button
            Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim button As System.Web.UI.WebControls.Button
            If activator IsNot Nothing Then
                button = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.Button)), System.Web.UI.WebControls.Button)
            Else
                button = New System.Web.UI.WebControls.Button()
            End If
            btnClear = button
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me)
            button.ID = "btnClear"
            button.Text = "Clear"
            button.CssClass = "button button-secondary button-inline"
            button.CausesValidation = False
            Me.__PageInspector_SetTraceData(New Object() {button, Nothing, 1711, 130, False})
            Return button
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(vbLf &
                "        </div>" & vbLf &
                "        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1841, 24, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllblMessage() As System.Web.UI.WebControls.Label
            Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim label As System.Web.UI.WebControls.Label
            If activator IsNot Nothing Then
                label = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.Label)), System.Web.UI.WebControls.Label)
            Else
                label = New System.Web.UI.WebControls.Label()
            End If
            lblMessage = label
            label.TemplateControl = Me
            label.ApplyStyleSheetSkin(Me)
            label.ID = "lblMessage"
            label.CssClass = "status-message"
            Me.__PageInspector_SetTraceData(New Object() {label, Nothing, 1865, 70, False})
            Return label
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(vbLf &
                "        <div class=""history-grid-shell"">" & vbLf &
                "            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1935, 54, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As System.Web.UI.WebControls.BoundField
            Dim field As New System.Web.UI.WebControls.BoundField()
            field.DataField = "SerialId"
            field.HeaderText = "Voucher #"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control12() As System.Web.UI.WebControls.BoundField
            Dim field As New System.Web.UI.WebControls.BoundField()
            field.DataField = "VoucherDate"
            field.HeaderText = "Date"
            field.DataFormatString = "{0:dd-MMM-yyyy}"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control13() As System.Web.UI.WebControls.BoundField
            Dim field As New System.Web.UI.WebControls.BoundField()
            field.DataField = "ExpenseCategoryName"
            field.HeaderText = "Category"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control14() As System.Web.UI.WebControls.BoundField
            Dim field As New System.Web.UI.WebControls.BoundField()
            field.DataField = "ExpenseName"
            field.HeaderText = "Expense"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control15() As System.Web.UI.WebControls.BoundField
            Dim field As New System.Web.UI.WebControls.BoundField()
            field.DataField = "PaidFromName"
            field.HeaderText = "Paid From"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control16() As System.Web.UI.WebControls.BoundField
            Dim field As New System.Web.UI.WebControls.BoundField()
            field.DataField = "Amount"
            field.HeaderText = "Amount"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control17() As System.Web.UI.WebControls.BoundField
            Dim field As New System.Web.UI.WebControls.BoundField()
            field.DataField = "CreatedBy"
            field.HeaderText = "User"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control18() As System.Web.UI.WebControls.BoundField
            Dim field As New System.Web.UI.WebControls.BoundField()
            field.DataField = "Remarks"
            field.HeaderText = "Remarks"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control10(__ctrl As System.Web.UI.WebControls.DataControlFieldCollection)
            Dim serialField As System.Web.UI.WebControls.BoundField = __BuildControl__control11()
            __ctrl.Add(serialField)
            Dim dateField As System.Web.UI.WebControls.BoundField = __BuildControl__control12()
            __ctrl.Add(dateField)
            Dim categoryField As System.Web.UI.WebControls.BoundField = __BuildControl__control13()
            __ctrl.Add(categoryField)
            Dim expenseField As System.Web.UI.WebControls.BoundField = __BuildControl__control14()
            __ctrl.Add(expenseField)
            Dim paidFromField As System.Web.UI.WebControls.BoundField = __BuildControl__control15()
            __ctrl.Add(paidFromField)
            Dim amountField As System.Web.UI.WebControls.BoundField = __BuildControl__control16()
            __ctrl.Add(amountField)
            Dim userField As System.Web.UI.WebControls.BoundField = __BuildControl__control17()
            __ctrl.Add(userField)
            Dim remarksField As System.Web.UI.WebControls.BoundField = __BuildControl__control18()
            __ctrl.Add(remarksField)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlgvExpenseReport() As System.Web.UI.WebControls.GridView
            Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim grid As System.Web.UI.WebControls.GridView
            If activator IsNot Nothing Then
                grid = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.GridView)), System.Web.UI.WebControls.GridView)
            Else
                grid = New System.Web.UI.WebControls.GridView()
            End If
            gvExpenseReport = grid
            grid.TemplateControl = Me
            grid.ApplyStyleSheetSkin(Me)
            grid.ID = "gvExpenseReport"
            grid.AutoGenerateColumns = False
            grid.CssClass = "data-grid history-grid compact-grid"
            grid.ShowFooter = True
            grid.GridLines = System.Web.UI.WebControls.GridLines.None
            __BuildControl__control10(grid.Columns)
            Me.__PageInspector_SetTraceData(New Object() {grid, Nothing, 1989, 967, False})
            Return grid
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control19() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(vbLf &
                "        </div>" & vbLf &
                "    </section>" & vbLf)
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2956, 31, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlExpenseReportMain(__ctrl As System.Web.UI.Control)
            Dim headerLiteral As System.Web.UI.LiteralControl = __BuildControl__control3()
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(headerLiteral)
            Dim fromDateBox As System.Web.UI.WebControls.TextBox = __BuildControltxtFromDate()
            parser.AddParsedSubObject(fromDateBox)
            Dim toDateLiteral As System.Web.UI.LiteralControl = __BuildControl__control4()
            parser.AddParsedSubObject(toDateLiteral)
            Dim toDateBox As System.Web.UI.WebControls.TextBox = __BuildControltxtToDate()
            parser.AddParsedSubObject(toDateBox)
            Dim searchLiteral As System.Web.UI.LiteralControl = __BuildControl__control5()
            parser.AddParsedSubObject(searchLiteral)
            Dim searchBox As System.Web.UI.WebControls.TextBox = __BuildControltxtSearch()
            parser.AddParsedSubObject(searchBox)
            Dim searchButtonLiteral As System.Web.UI.LiteralControl = __BuildControl__control6()
            parser.AddParsedSubObject(searchButtonLiteral)
            Dim searchButton As System.Web.UI.WebControls.Button = __BuildControlbtnSearch()
            parser.AddParsedSubObject(searchButton)
            Dim actionsLiteral As System.Web.UI.LiteralControl = __BuildControl__control7()
            parser.AddParsedSubObject(actionsLiteral)
            Dim clearButton As System.Web.UI.WebControls.Button = __BuildControlbtnClear()
            parser.AddParsedSubObject(clearButton)
            Dim messageLiteral As System.Web.UI.LiteralControl = __BuildControl__control8()
            parser.AddParsedSubObject(messageLiteral)
            Dim messageLabel As System.Web.UI.WebControls.Label = __BuildControllblMessage()
            parser.AddParsedSubObject(messageLabel)
            Dim gridLiteral As System.Web.UI.LiteralControl = __BuildControl__control9()
            parser.AddParsedSubObject(gridLiteral)
            Dim reportGrid As System.Web.UI.WebControls.GridView = __BuildControlgvExpenseReport()
            parser.AddParsedSubObject(reportGrid)
            Dim footerLiteral As System.Web.UI.LiteralControl = __BuildControl__control19()
            parser.AddParsedSubObject(footerLiteral)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(__ctrl As reports_expensereport_aspx)
            __ctrl.Title = "Expense Reports"
            __ctrl.MasterPageFile = "~/MasterPages/Site.master"
            __ctrl.MaintainScrollPositionOnPostBack = True
            Me.InitializeCulture()
            Me.AddContentTemplate("TitleContent", New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControlExpenseReportTitle)))
            Me.AddContentTemplate("MainContent", New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControlExpenseReportMain)))
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbLf))
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            __BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
            Me.Request.ValidateInput()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 1484508400
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
