Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP
    <CompilerGlobalScope()>
    Public Class reports_payrollregisters_aspx
        Inherits Global.Reports_PayrollRegistersPage
        Implements System.Web.SessionState.IRequiresSessionState

        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object
        Private Shared __PageInspector_SetTraceDataMethod As MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        <DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/Reports/PayrollRegisters.aspx"
            If Not __initialized Then
                Dim dependencies As String() = New String(3) {}
                dependencies(0) = "~/Reports/PayrollRegisters.aspx"
                dependencies(1) = "~/MasterPages/Site.master"
                dependencies(2) = "~/MasterPages/Site.master.vb"
                dependencies(3) = "~/Reports/PayrollRegisters.aspx.vb"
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
            Dim literal As New LiteralControl("Payroll Registers")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 317, 17, True})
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
        Private Sub __BuildControlPayrollTitle(ByVal __ctrl As Control)
            Dim literal As LiteralControl = __BuildControl__control2()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(literal)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "    <section class=""panel-card history-shell"">" & vbLf & "        <div class=""panel-card-header"">" & vbLf & "            <div>" & vbLf & "                <span class=""section-kicker"">Reports</span>" & vbLf & "                <h2>Payroll Registers</h2>" & vbLf & "                <p>Monthly payroll postings with one payroll register per employee per month.</p>" & vbLf & "            </div>" & vbLf & "            <div class=""security-actions"">" & vbLf & "                ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 429, 385, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As LiteralControl
            Dim literal As New LiteralControl("New Payroll")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 952, 11, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllnkNewPayroll() As HyperLink
            Dim link As HyperLink
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                link = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(HyperLink)), HyperLink)
            Else
                link = New HyperLink()
            End If
            lnkNewPayroll = link
            link.TemplateControl = Me
            link.ApplyStyleSheetSkin(Me)
            link.ID = "lnkNewPayroll"
            link.NavigateUrl = "~/Reports/PayrollEntry.aspx"
            link.CssClass = "button button-primary button-inline"
            Dim linkText As LiteralControl = __BuildControl__control4()
            Dim parser As IParserAccessor = link
            parser.AddParsedSubObject(linkText)
            Me.__PageInspector_SetTraceData(New Object() {link, Nothing, 814, 165, False})
            Return link
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "            </div>" & vbLf & "        </div>" & vbLf & "        <div class=""transactions-filter-grid"">" & vbLf & "            <div><label for=""txtFromDate"">From date</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 979, 141, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtFromDate() As TextBox
            Dim fromBox As TextBox
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                fromBox = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                fromBox = New TextBox()
            End If
            txtFromDate = fromBox
            fromBox.TemplateControl = Me
            fromBox.ApplyStyleSheetSkin(Me)
            fromBox.ID = "txtFromDate"
            fromBox.TextMode = TextBoxMode.Date
            fromBox.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {fromBox, Nothing, 1120, 85, False})
            Return fromBox
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div><label for=""txtToDate"">To date</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1205, 62, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtToDate() As TextBox
            Dim toBox As TextBox
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                toBox = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                toBox = New TextBox()
            End If
            txtToDate = toBox
            toBox.TemplateControl = Me
            toBox.ApplyStyleSheetSkin(Me)
            toBox.ID = "txtToDate"
            toBox.TextMode = TextBoxMode.Date
            toBox.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {toBox, Nothing, 1267, 83, False})
            Return toBox
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div><label for=""txtSearch"">Search</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1350, 61, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtSearch() As TextBox
            Dim searchBox As TextBox
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                searchBox = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                searchBox = New TextBox()
            End If
            txtSearch = searchBox
            searchBox.TemplateControl = Me
            searchBox.ApplyStyleSheetSkin(Me)
            searchBox.ID = "txtSearch"
            searchBox.CssClass = "text-input"
            DirectCast(searchBox, IAttributeAccessor).SetAttribute("placeholder", "Employee, voucher no, or remarks")
            Me.__PageInspector_SetTraceData(New Object() {searchBox, Nothing, 1411, 114, False})
            Return searchBox
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div class=""align-end"">")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1525, 42, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnSearch() As Button
            Dim searchButton As Button
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                searchButton = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                searchButton = New Button()
            End If
            btnSearch = searchButton
            searchButton.TemplateControl = Me
            searchButton.ApplyStyleSheetSkin(Me)
            searchButton.ID = "btnSearch"
            searchButton.Text = "Search"
            searchButton.CssClass = "button button-primary button-inline"
            Me.__PageInspector_SetTraceData(New Object() {searchButton, Nothing, 1567, 105, False})
            Return searchButton
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "        </div>" & vbLf & "        <div class=""security-actions"">" & vbLf & "            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1672, 73, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnClear() As Button
            Dim clearButton As Button
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                clearButton = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                clearButton = New Button()
            End If
            btnClear = clearButton
            clearButton.TemplateControl = Me
            clearButton.ApplyStyleSheetSkin(Me)
            clearButton.ID = "btnClear"
            clearButton.Text = "Clear"
            clearButton.CssClass = "button button-secondary button-inline"
            clearButton.CausesValidation = False
            Me.__PageInspector_SetTraceData(New Object() {clearButton, Nothing, 1745, 130, False})
            Return clearButton
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control10() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "        </div>" & vbLf & "        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1875, 24, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllblMessage() As Label
            Dim messageLabel As Label
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                messageLabel = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                messageLabel = New Label()
            End If
            lblMessage = messageLabel
            messageLabel.TemplateControl = Me
            messageLabel.ApplyStyleSheetSkin(Me)
            messageLabel.ID = "lblMessage"
            messageLabel.CssClass = "status-message"
            Me.__PageInspector_SetTraceData(New Object() {messageLabel, Nothing, 1899, 70, False})
            Return messageLabel
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "        <div class=""history-grid-shell"">" & vbLf & "            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1969, 54, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control13() As BoundField
            Dim field As New BoundField()
            field.DataField = "SerialId"
            field.HeaderText = "Voucher #"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control14() As BoundField
            Dim field As New BoundField()
            field.DataField = "PayrollDate"
            field.HeaderText = "Date"
            field.DataFormatString = "{0:dd-MMM-yyyy}"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control15() As BoundField
            Dim field As New BoundField()
            field.DataField = "PayrollMonth"
            field.HeaderText = "Month"
            field.DataFormatString = "{0:MMM-yyyy}"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control16() As BoundField
            Dim field As New BoundField()
            field.DataField = "EmployeeName"
            field.HeaderText = "Employee"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control17() As BoundField
            Dim field As New BoundField()
            field.DataField = "PaidFromName"
            field.HeaderText = "Paid From"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control18() As BoundField
            Dim field As New BoundField()
            field.DataField = "BasicSalary"
            field.HeaderText = "Basic"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control19() As BoundField
            Dim field As New BoundField()
            field.DataField = "Bonus"
            field.HeaderText = "Bonus"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control20() As BoundField
            Dim field As New BoundField()
            field.DataField = "Deductions"
            field.HeaderText = "Deduction"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control21() As BoundField
            Dim field As New BoundField()
            field.DataField = "NetAmount"
            field.HeaderText = "Net Amount"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control22() As BoundField
            Dim field As New BoundField()
            field.DataField = "CreatedByName"
            field.HeaderText = "User"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control23() As HyperLinkField
            Dim field As New HyperLinkField()
            field.HeaderText = "Edit"
            field.Text = "Edit"
            Dim urlFields As String() = New String(0) {}
            urlFields(0) = "VoucherId"
            field.DataNavigateUrlFields = urlFields
            field.DataNavigateUrlFormatString = "~/Reports/PayrollEntry.aspx?Id={0}"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control12(ByVal __ctrl As DataControlFieldCollection)
            __ctrl.Add(__BuildControl__control13())
            __ctrl.Add(__BuildControl__control14())
            __ctrl.Add(__BuildControl__control15())
            __ctrl.Add(__BuildControl__control16())
            __ctrl.Add(__BuildControl__control17())
            __ctrl.Add(__BuildControl__control18())
            __ctrl.Add(__BuildControl__control19())
            __ctrl.Add(__BuildControl__control20())
            __ctrl.Add(__BuildControl__control21())
            __ctrl.Add(__BuildControl__control22())
            __ctrl.Add(__BuildControl__control23())
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlgvPayrolls() As GridView
            Dim grid As GridView
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                grid = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(GridView)), GridView)
            Else
                grid = New GridView()
            End If
            gvPayrolls = grid
            grid.TemplateControl = Me
            grid.ApplyStyleSheetSkin(Me)
            grid.ID = "gvPayrolls"
            grid.AutoGenerateColumns = False
            grid.CssClass = "data-grid history-grid compact-grid"
            grid.GridLines = GridLines.None
            grid.ShowFooter = True
            __BuildControl__control12(grid.Columns)
            Me.__PageInspector_SetTraceData(New Object() {grid, Nothing, 2023, 1410, False})
            Return grid
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control24() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "        </div>" & vbLf & "    </section>" & vbLf)
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3433, 31, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlPayrollMain(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(__BuildControl__control3())
            parser.AddParsedSubObject(__BuildControllnkNewPayroll())
            parser.AddParsedSubObject(__BuildControl__control5())
            parser.AddParsedSubObject(__BuildControltxtFromDate())
            parser.AddParsedSubObject(__BuildControl__control6())
            parser.AddParsedSubObject(__BuildControltxtToDate())
            parser.AddParsedSubObject(__BuildControl__control7())
            parser.AddParsedSubObject(__BuildControltxtSearch())
            parser.AddParsedSubObject(__BuildControl__control8())
            parser.AddParsedSubObject(__BuildControlbtnSearch())
            parser.AddParsedSubObject(__BuildControl__control9())
            parser.AddParsedSubObject(__BuildControlbtnClear())
            parser.AddParsedSubObject(__BuildControl__control10())
            parser.AddParsedSubObject(__BuildControllblMessage())
            parser.AddParsedSubObject(__BuildControl__control11())
            parser.AddParsedSubObject(__BuildControlgvPayrolls())
            parser.AddParsedSubObject(__BuildControl__control24())
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As reports_payrollregisters_aspx)
            __ctrl.Title = "Payroll Registers"
            __ctrl.MasterPageFile = "~/MasterPages/Site.master"
            __ctrl.MaintainScrollPositionOnPostBack = True
            Me.InitializeCulture()
            Me.AddContentTemplate("TitleContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlPayrollTitle)))
            Me.AddContentTemplate("MainContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlPayrollMain)))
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
            Return -1665144538
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
