Option Strict On
Option Explicit On


Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()> _
    Public Class reports_bonusreport_aspx
        Inherits Global.Reports_BonusReportPage
        Implements System.Web.SessionState.IRequiresSessionState

        Private Shared __initialized As Boolean

        Private Shared __fileDependencies As Object

        Private Shared __PageInspector_SetTraceDataMethod As System.Reflection.MethodInfo = reports_bonusreport_aspx.__PageInspector_LoadHelper("SetTraceData")

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/Reports/BonusReport.aspx"
            If Not reports_bonusreport_aspx.__initialized Then
                Dim dependencies As String() = New String() {"~/Reports/BonusReport.aspx", "~/MasterPages/Site.master", "~/MasterPages/Site.master.vb", "~/Reports/BonusReport.aspx.vb"}
                reports_bonusreport_aspx.__fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                reports_bonusreport_aspx.__initialized = True
            End If
            Me.Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control2() As System.Web.UI.LiteralControl
            Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl("Bonus Report")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 306, 12, True})
            Return literal
        End Function

        Private Shared Function __PageInspector_LoadHelper(ByVal helperName As String) As System.Reflection.MethodInfo
            Dim helperType As System.Type = System.Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=17.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
            If helperType IsNot Nothing Then
                Return helperType.GetMethod(helperName)
            End If
            Return Nothing
        End Function

        Private Sub __PageInspector_SetTraceData(ByVal parameters As Object())
            If reports_bonusreport_aspx.__PageInspector_SetTraceDataMethod IsNot Nothing Then
                reports_bonusreport_aspx.__PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
            End If
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControlBonusReportTitle(ByVal __ctrl As System.Web.UI.Control)
            Dim titleLiteral As System.Web.UI.LiteralControl = Me.__BuildControl__control2()
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(titleLiteral)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control3() As System.Web.UI.LiteralControl
            Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbLf & _
                "    <section class=""panel-card history-shell"">" & vbLf & _
                "        <div class=""panel-card-header"">" & vbLf & _
                "            <div>" & vbLf & _
                "                <span class=""section-kicker"">Reports</span>" & vbLf & _
                "                <h2>Bonus Report</h2>" & vbLf & _
                "                <p>Review summary earned bonus, return deductions, net payable, payments, and invoice-wise detail.</p>" & vbLf & _
                "            </div>" & vbLf & _
                "            <div class=""security-actions report-print-actions""><a href=""javascript:window.print();"" class=""button button-secondary button-inline"">Print</a></div>" & vbLf & _
                "        </div>" & vbLf & _
                "        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 417, 527, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControllblMessage() As System.Web.UI.WebControls.Label
            Dim activator As System.IServiceProvider = HttpRuntime.WebObjectActivator
            Dim label As System.Web.UI.WebControls.Label
            If activator IsNot Nothing Then
                label = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.Label)), System.Web.UI.WebControls.Label)
            Else
                label = New System.Web.UI.WebControls.Label()
            End If
            lblMessage = label
            label.TemplateControl = Me
            label.ApplyStyleSheetSkin(Me)
            label.ID = "lblMessage"
            label.CssClass = "status-message"
            Me.__PageInspector_SetTraceData(New Object() {label, Nothing, 944, 70, False})
            Return label
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control4() As System.Web.UI.LiteralControl
            Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbLf & _
                "        <div class=""dashboard-kpi-strip report-kpi-strip"">" & vbLf & _
                "            <article class=""panel-card"">" & vbLf & _
                "                <span class=""panel-label"">Calculation</span>" & vbLf & _
                "                <strong class=""metric-value"">")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1014, 207, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControllitCalculationId() As System.Web.UI.WebControls.Literal
            Dim activator As System.IServiceProvider = HttpRuntime.WebObjectActivator
            Dim literal As System.Web.UI.WebControls.Literal
            If activator IsNot Nothing Then
                literal = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.Literal)), System.Web.UI.WebControls.Literal)
            Else
                literal = New System.Web.UI.WebControls.Literal()
            End If
            litCalculationId = literal
            literal.TemplateControl = Me
            literal.ID = "litCalculationId"
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1221, 52, False})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control5() As System.Web.UI.LiteralControl
            Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl("</strong>" & vbLf & _
                "                <span class=""muted"">")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1273, 46, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControllitCalculationMeta() As System.Web.UI.WebControls.Literal
            Dim activator As System.IServiceProvider = HttpRuntime.WebObjectActivator
            Dim literal As System.Web.UI.WebControls.Literal
            If activator IsNot Nothing Then
                literal = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.Literal)), System.Web.UI.WebControls.Literal)
            Else
                literal = New System.Web.UI.WebControls.Literal()
            End If
            litCalculationMeta = literal
            literal.TemplateControl = Me
            literal.ID = "litCalculationMeta"
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1319, 54, False})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control6() As System.Web.UI.LiteralControl
            Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl("</span>" & vbLf & _
                "            </article>" & vbLf & _
                "            <article class=""panel-card"">" & vbLf & _
                "                <span class=""panel-label"">Net payable</span>" & vbLf & _
                "                <strong class=""metric-value"">")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1373, 178, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControllitNetPayable() As System.Web.UI.WebControls.Literal
            Dim activator As System.IServiceProvider = HttpRuntime.WebObjectActivator
            Dim literal As System.Web.UI.WebControls.Literal
            If activator IsNot Nothing Then
                literal = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.Literal)), System.Web.UI.WebControls.Literal)
            Else
                literal = New System.Web.UI.WebControls.Literal()
            End If
            litNetPayable = literal
            literal.TemplateControl = Me
            literal.ID = "litNetPayable"
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1551, 49, False})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control7() As System.Web.UI.LiteralControl
            Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl("</strong>" & vbLf & _
                "                <span class=""muted"">Current selected period</span>" & vbLf & _
                "            </article>" & vbLf & _
                "            <article class=""panel-card"">" & vbLf & _
                "                <span class=""panel-label"">Paid amount</span>" & vbLf & _
                "                <strong class=""metric-value"">")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1600, 247, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControllitPaidAmount() As System.Web.UI.WebControls.Literal
            Dim activator As System.IServiceProvider = HttpRuntime.WebObjectActivator
            Dim literal As System.Web.UI.WebControls.Literal
            If activator IsNot Nothing Then
                literal = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.Literal)), System.Web.UI.WebControls.Literal)
            Else
                literal = New System.Web.UI.WebControls.Literal()
            End If
            litPaidAmount = literal
            literal.TemplateControl = Me
            literal.ID = "litPaidAmount"
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1847, 49, False})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control8() As System.Web.UI.LiteralControl
            Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl("</strong>" & vbLf & _
                "                <span class=""muted"">Posted bonus vouchers</span>" & vbLf & _
                "            </article>" & vbLf & _
                "        </div>" & vbLf & _
                "        <div class=""transactions-filter-grid"">" & vbLf & _
                "            <div><label for=""ddlPeriodType"">Period type</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1896, 223, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlddlPeriodType() As System.Web.UI.WebControls.DropDownList
            Dim activator As System.IServiceProvider = HttpRuntime.WebObjectActivator
            Dim dropDown As System.Web.UI.WebControls.DropDownList
            If activator IsNot Nothing Then
                dropDown = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.DropDownList)), System.Web.UI.WebControls.DropDownList)
            Else
                dropDown = New System.Web.UI.WebControls.DropDownList()
            End If
            ddlPeriodType = dropDown
            dropDown.TemplateControl = Me
            dropDown.ApplyStyleSheetSkin(Me)
            dropDown.ID = "ddlPeriodType"
            dropDown.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {dropDown, Nothing, 2119, 76, False})
            Return dropDown
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control9() As System.Web.UI.LiteralControl
            Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl("</div>" & vbLf & _
                "            <div><label for=""txtFromDate"">From date</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2195, 66, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControltxtFromDate() As System.Web.UI.WebControls.TextBox
            Dim activator As System.IServiceProvider = HttpRuntime.WebObjectActivator
            Dim textBox As System.Web.UI.WebControls.TextBox
            If activator IsNot Nothing Then
                textBox = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.TextBox)), System.Web.UI.WebControls.TextBox)
            Else
                textBox = New System.Web.UI.WebControls.TextBox()
            End If
            txtFromDate = textBox
            textBox.TemplateControl = Me
            textBox.ApplyStyleSheetSkin(Me)
            textBox.ID = "txtFromDate"
            textBox.TextMode = System.Web.UI.WebControls.TextBoxMode.Date
            textBox.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {textBox, Nothing, 2261, 85, False})
            Return textBox
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control10() As System.Web.UI.LiteralControl
            Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl("</div>" & vbLf & _
                "            <div><label for=""txtToDate"">To date</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2346, 62, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControltxtToDate() As System.Web.UI.WebControls.TextBox
            Dim activator As System.IServiceProvider = HttpRuntime.WebObjectActivator
            Dim textBox As System.Web.UI.WebControls.TextBox
            If activator IsNot Nothing Then
                textBox = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.TextBox)), System.Web.UI.WebControls.TextBox)
            Else
                textBox = New System.Web.UI.WebControls.TextBox()
            End If
            txtToDate = textBox
            textBox.TemplateControl = Me
            textBox.ApplyStyleSheetSkin(Me)
            textBox.ID = "txtToDate"
            textBox.TextMode = System.Web.UI.WebControls.TextBoxMode.Date
            textBox.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {textBox, Nothing, 2408, 83, False})
            Return textBox
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control11() As System.Web.UI.LiteralControl
            Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl("</div>" & vbLf & _
                "            <div><label for=""ddlSalesPerson"">Salesman</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2491, 68, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlddlSalesPerson() As System.Web.UI.WebControls.DropDownList
            Dim activator As System.IServiceProvider = HttpRuntime.WebObjectActivator
            Dim dropDown As System.Web.UI.WebControls.DropDownList
            If activator IsNot Nothing Then
                dropDown = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.DropDownList)), System.Web.UI.WebControls.DropDownList)
            Else
                dropDown = New System.Web.UI.WebControls.DropDownList()
            End If
            ddlSalesPerson = dropDown
            dropDown.TemplateControl = Me
            dropDown.ApplyStyleSheetSkin(Me)
            dropDown.ID = "ddlSalesPerson"
            dropDown.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {dropDown, Nothing, 2559, 77, False})
            Return dropDown
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control12() As System.Web.UI.LiteralControl
            Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl("</div>" & vbLf & _
                "            <div class=""align-end filter-action-inline"">")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2636, 63, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnLoad() As System.Web.UI.WebControls.Button
            Dim activator As System.IServiceProvider = HttpRuntime.WebObjectActivator
            Dim button As System.Web.UI.WebControls.Button
            If activator IsNot Nothing Then
                button = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.Button)), System.Web.UI.WebControls.Button)
            Else
                button = New System.Web.UI.WebControls.Button()
            End If
            btnLoad = button
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me)
            button.ID = "btnLoad"
            button.Text = "Load"
            button.CssClass = "button button-primary button-inline"
            Me.__PageInspector_SetTraceData(New Object() {button, Nothing, 2699, 101, False})
            Return button
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control13() As System.Web.UI.LiteralControl
            Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl("</div>" & vbLf & _
                "        </div>" & vbLf & _
                "        <div class=""history-grid-shell"">" & vbLf & _
                "            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2800, 75, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control15() As System.Web.UI.WebControls.BoundField
            Dim field As System.Web.UI.WebControls.BoundField = New System.Web.UI.WebControls.BoundField()
            field.DataField = "SalesPersonName"
            field.HeaderText = "Salesman"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control16() As System.Web.UI.WebControls.BoundField
            Dim field As System.Web.UI.WebControls.BoundField = New System.Web.UI.WebControls.BoundField()
            field.DataField = "TotalSales"
            field.HeaderText = "Total Sales"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control17() As System.Web.UI.WebControls.BoundField
            Dim field As System.Web.UI.WebControls.BoundField = New System.Web.UI.WebControls.BoundField()
            field.DataField = "GrossBonus"
            field.HeaderText = "Bonus Earned"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control18() As System.Web.UI.WebControls.BoundField
            Dim field As System.Web.UI.WebControls.BoundField = New System.Web.UI.WebControls.BoundField()
            field.DataField = "ReturnDeduction"
            field.HeaderText = "Return Adjustment"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control19() As System.Web.UI.WebControls.BoundField
            Dim field As System.Web.UI.WebControls.BoundField = New System.Web.UI.WebControls.BoundField()
            field.DataField = "NetBonus"
            field.HeaderText = "Net Payable"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control20() As System.Web.UI.WebControls.BoundField
            Dim field As System.Web.UI.WebControls.BoundField = New System.Web.UI.WebControls.BoundField()
            field.DataField = "PaidAmount"
            field.HeaderText = "Paid Amount"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control21() As System.Web.UI.WebControls.BoundField
            Dim field As System.Web.UI.WebControls.BoundField = New System.Web.UI.WebControls.BoundField()
            field.DataField = "PendingAmount"
            field.HeaderText = "Balance"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control14(ByVal __ctrl As System.Web.UI.WebControls.DataControlFieldCollection)
            Dim salesPersonField As System.Web.UI.WebControls.BoundField = Me.__BuildControl__control15()
            __ctrl.Add(salesPersonField)
            Dim totalSalesField As System.Web.UI.WebControls.BoundField = Me.__BuildControl__control16()
            __ctrl.Add(totalSalesField)
            Dim grossBonusField As System.Web.UI.WebControls.BoundField = Me.__BuildControl__control17()
            __ctrl.Add(grossBonusField)
            Dim returnDeductionField As System.Web.UI.WebControls.BoundField = Me.__BuildControl__control18()
            __ctrl.Add(returnDeductionField)
            Dim netBonusField As System.Web.UI.WebControls.BoundField = Me.__BuildControl__control19()
            __ctrl.Add(netBonusField)
            Dim paidAmountField As System.Web.UI.WebControls.BoundField = Me.__BuildControl__control20()
            __ctrl.Add(paidAmountField)
            Dim pendingAmountField As System.Web.UI.WebControls.BoundField = Me.__BuildControl__control21()
            __ctrl.Add(pendingAmountField)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlgvSummary() As System.Web.UI.WebControls.GridView
            Dim activator As System.IServiceProvider = HttpRuntime.WebObjectActivator
            Dim grid As System.Web.UI.WebControls.GridView
            If activator IsNot Nothing Then
                grid = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.GridView)), System.Web.UI.WebControls.GridView)
            Else
                grid = New System.Web.UI.WebControls.GridView()
            End If
            gvSummary = grid
            grid.TemplateControl = Me
            grid.ApplyStyleSheetSkin(Me)
            grid.ID = "gvSummary"
            grid.AutoGenerateColumns = False
            grid.CssClass = "data-grid history-grid compact-grid"
            grid.GridLines = System.Web.UI.WebControls.GridLines.None
            grid.ShowFooter = True
            grid.EmptyDataText = "Run bonus calculation first for this period."
            Me.__BuildControl__control14(grid.Columns)
            Me.__PageInspector_SetTraceData(New Object() {grid, Nothing, 2875, 1072, False})
            Return grid
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control22() As System.Web.UI.LiteralControl
            Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbLf & _
                "        </div>" & vbLf & _
                "        <div class=""history-grid-shell"">" & vbLf & _
                "            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3947, 69, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control24() As System.Web.UI.WebControls.BoundField
            Dim field As System.Web.UI.WebControls.BoundField = New System.Web.UI.WebControls.BoundField()
            field.DataField = "EntryDate"
            field.HeaderText = "Date"
            field.DataFormatString = "{0:MM/dd/yyyy HH:mm}"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control25() As System.Web.UI.WebControls.BoundField
            Dim field As System.Web.UI.WebControls.BoundField = New System.Web.UI.WebControls.BoundField()
            field.DataField = "EntryType"
            field.HeaderText = "Type"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control26() As System.Web.UI.WebControls.BoundField
            Dim field As System.Web.UI.WebControls.BoundField = New System.Web.UI.WebControls.BoundField()
            field.DataField = "SourceSerialId"
            field.HeaderText = "Document #"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control27() As System.Web.UI.WebControls.BoundField
            Dim field As System.Web.UI.WebControls.BoundField = New System.Web.UI.WebControls.BoundField()
            field.DataField = "SourceAmount"
            field.HeaderText = "Amount"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control28() As System.Web.UI.WebControls.BoundField
            Dim field As System.Web.UI.WebControls.BoundField = New System.Web.UI.WebControls.BoundField()
            field.DataField = "BonusAmount"
            field.HeaderText = "Bonus"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control29() As System.Web.UI.WebControls.BoundField
            Dim field As System.Web.UI.WebControls.BoundField = New System.Web.UI.WebControls.BoundField()
            field.DataField = "ReturnDeductionAmount"
            field.HeaderText = "Deduction"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control30() As System.Web.UI.WebControls.BoundField
            Dim field As System.Web.UI.WebControls.BoundField = New System.Web.UI.WebControls.BoundField()
            field.DataField = "NetAmount"
            field.HeaderText = "Net"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control31() As System.Web.UI.WebControls.BoundField
            Dim field As System.Web.UI.WebControls.BoundField = New System.Web.UI.WebControls.BoundField()
            field.DataField = "RuleName"
            field.HeaderText = "Rule"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control23(ByVal __ctrl As System.Web.UI.WebControls.DataControlFieldCollection)
            Dim entryDateField As System.Web.UI.WebControls.BoundField = Me.__BuildControl__control24()
            __ctrl.Add(entryDateField)
            Dim entryTypeField As System.Web.UI.WebControls.BoundField = Me.__BuildControl__control25()
            __ctrl.Add(entryTypeField)
            Dim sourceSerialField As System.Web.UI.WebControls.BoundField = Me.__BuildControl__control26()
            __ctrl.Add(sourceSerialField)
            Dim sourceAmountField As System.Web.UI.WebControls.BoundField = Me.__BuildControl__control27()
            __ctrl.Add(sourceAmountField)
            Dim bonusAmountField As System.Web.UI.WebControls.BoundField = Me.__BuildControl__control28()
            __ctrl.Add(bonusAmountField)
            Dim deductionField As System.Web.UI.WebControls.BoundField = Me.__BuildControl__control29()
            __ctrl.Add(deductionField)
            Dim netAmountField As System.Web.UI.WebControls.BoundField = Me.__BuildControl__control30()
            __ctrl.Add(netAmountField)
            Dim ruleNameField As System.Web.UI.WebControls.BoundField = Me.__BuildControl__control31()
            __ctrl.Add(ruleNameField)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlgvDetails() As System.Web.UI.WebControls.GridView
            Dim activator As System.IServiceProvider = HttpRuntime.WebObjectActivator
            Dim grid As System.Web.UI.WebControls.GridView
            If activator IsNot Nothing Then
                grid = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.GridView)), System.Web.UI.WebControls.GridView)
            Else
                grid = New System.Web.UI.WebControls.GridView()
            End If
            gvDetails = grid
            grid.TemplateControl = Me
            grid.ApplyStyleSheetSkin(Me)
            grid.ID = "gvDetails"
            grid.AutoGenerateColumns = False
            grid.CssClass = "data-grid history-grid compact-grid"
            grid.GridLines = System.Web.UI.WebControls.GridLines.None
            grid.ShowFooter = True
            grid.EmptyDataText = "No bonus detail found."
            Me.__BuildControl__control23(grid.Columns)
            Me.__PageInspector_SetTraceData(New Object() {grid, Nothing, 4016, 1084, False})
            Return grid
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control32() As System.Web.UI.LiteralControl
            Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbLf & _
                "        </div>" & vbLf & _
                "        <div class=""history-grid-shell"">" & vbLf & _
                "            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 5100, 69, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control34() As System.Web.UI.WebControls.BoundField
            Dim field As System.Web.UI.WebControls.BoundField = New System.Web.UI.WebControls.BoundField()
            field.DataField = "PaymentDate"
            field.HeaderText = "Payment Date"
            field.DataFormatString = "{0:MM/dd/yyyy}"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control35() As System.Web.UI.WebControls.BoundField
            Dim field As System.Web.UI.WebControls.BoundField = New System.Web.UI.WebControls.BoundField()
            field.DataField = "SalesPersonName"
            field.HeaderText = "Salesman"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control36() As System.Web.UI.WebControls.BoundField
            Dim field As System.Web.UI.WebControls.BoundField = New System.Web.UI.WebControls.BoundField()
            field.DataField = "VoucherSerialId"
            field.HeaderText = "Voucher #"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control37() As System.Web.UI.WebControls.BoundField
            Dim field As System.Web.UI.WebControls.BoundField = New System.Web.UI.WebControls.BoundField()
            field.DataField = "PaidAmount"
            field.HeaderText = "Paid Amount"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control38() As System.Web.UI.WebControls.BoundField
            Dim field As System.Web.UI.WebControls.BoundField = New System.Web.UI.WebControls.BoundField()
            field.DataField = "CreatedByName"
            field.HeaderText = "Created By"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control39() As System.Web.UI.WebControls.BoundField
            Dim field As System.Web.UI.WebControls.BoundField = New System.Web.UI.WebControls.BoundField()
            field.DataField = "CreatedOn"
            field.HeaderText = "Created On"
            field.DataFormatString = "{0:MM/dd/yyyy HH:mm}"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control40() As System.Web.UI.WebControls.BoundField
            Dim field As System.Web.UI.WebControls.BoundField = New System.Web.UI.WebControls.BoundField()
            field.DataField = "Remarks"
            field.HeaderText = "Remarks"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control43() As System.Web.UI.LiteralControl
            Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbLf & _
                "                            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 6337, 29, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control45() As System.Web.UI.LiteralControl
            Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbLf & _
                "                                <svg viewBox=""0 0 24 24""><path d=""M19 8H5c-1.66 0-3 1.34-3 3v4h4v4h12v-4h4v-4c0-1.66-1.34-3-3-3zm-3 9H8v-5h8zm3-7c-.55 0-1-.45-1-1s.45-1 1-1 1 .45 1 1-.45 1-1 1zM18 3H6v4h12z""></path></svg>" & vbLf & _
                "                            ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 6648, 251, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control44() As System.Web.UI.WebControls.HyperLink
            Dim activator As System.IServiceProvider = HttpRuntime.WebObjectActivator
            Dim link As System.Web.UI.WebControls.HyperLink
            If activator IsNot Nothing Then
                link = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.HyperLink)), System.Web.UI.WebControls.HyperLink)
            Else
                link = New System.Web.UI.WebControls.HyperLink()
            End If
            link.TemplateControl = Me
            link.ApplyStyleSheetSkin(Me)
            link.ID = "lnkPrintPaymentVoucher"
            link.CssClass = "icon-action icon-action-print"
            link.Target = "_blank"
            link.ToolTip = "Print voucher"
            Dim iconLiteral As System.Web.UI.LiteralControl = Me.__BuildControl__control45()
            Dim parser As System.Web.UI.IParserAccessor = link
            parser.AddParsedSubObject(iconLiteral)
            AddHandler link.DataBinding, AddressOf Me.__DataBinding__control44
            Me.__PageInspector_SetTraceData(New Object() {link, Nothing, 6366, 549, False})
            Return link
        End Function

        Public Sub __DataBinding__control44(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim dataItemContainer As System.Web.UI.IDataItemContainer
            Dim link As System.Web.UI.WebControls.HyperLink = CType(sender, System.Web.UI.WebControls.HyperLink)
            dataItemContainer = CType(link.BindingContainer, System.Web.UI.IDataItemContainer)
            link.NavigateUrl = System.Convert.ToString("~/printPaymentVoucher.aspx?Id=" & System.Convert.ToString(Me.Eval("VoucherId"), System.Globalization.CultureInfo.InvariantCulture), System.Globalization.CultureInfo.CurrentCulture)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control46() As System.Web.UI.LiteralControl
            Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbLf & _
                "                        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 6915, 25, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control42(ByVal __ctrl As System.Web.UI.Control)
            Dim leadingLiteral As System.Web.UI.LiteralControl = Me.__BuildControl__control43()
            Dim printLink As System.Web.UI.WebControls.HyperLink
            Dim trailingLiteral As System.Web.UI.LiteralControl
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(leadingLiteral)
            printLink = Me.__BuildControl__control44()
            parser.AddParsedSubObject(printLink)
            trailingLiteral = Me.__BuildControl__control46()
            parser.AddParsedSubObject(trailingLiteral)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control47(ByVal __ctrl As System.Web.UI.WebControls.TableItemStyle)
            __ctrl.CssClass = "grid-col-action"
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control48(ByVal __ctrl As System.Web.UI.WebControls.TableItemStyle)
            __ctrl.CssClass = "grid-col-action"
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control41() As System.Web.UI.WebControls.TemplateField
            Dim field As System.Web.UI.WebControls.TemplateField = New System.Web.UI.WebControls.TemplateField()
            field.ItemTemplate = New System.Web.UI.CompiledBindableTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControl__control42), Nothing)
            field.HeaderText = "Print"
            Me.__BuildControl__control47(field.HeaderStyle)
            Me.__BuildControl__control48(field.ItemStyle)
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control33(ByVal __ctrl As System.Web.UI.WebControls.DataControlFieldCollection)
            Dim paymentDateField As System.Web.UI.WebControls.BoundField = Me.__BuildControl__control34()
            __ctrl.Add(paymentDateField)
            Dim salesPersonField As System.Web.UI.WebControls.BoundField = Me.__BuildControl__control35()
            __ctrl.Add(salesPersonField)
            Dim voucherSerialField As System.Web.UI.WebControls.BoundField = Me.__BuildControl__control36()
            __ctrl.Add(voucherSerialField)
            Dim paidAmountField As System.Web.UI.WebControls.BoundField = Me.__BuildControl__control37()
            __ctrl.Add(paidAmountField)
            Dim createdByField As System.Web.UI.WebControls.BoundField = Me.__BuildControl__control38()
            __ctrl.Add(createdByField)
            Dim createdOnField As System.Web.UI.WebControls.BoundField = Me.__BuildControl__control39()
            __ctrl.Add(createdOnField)
            Dim remarksField As System.Web.UI.WebControls.BoundField = Me.__BuildControl__control40()
            __ctrl.Add(remarksField)
            Dim printField As System.Web.UI.WebControls.TemplateField = Me.__BuildControl__control41()
            __ctrl.Add(printField)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlgvPayments() As System.Web.UI.WebControls.GridView
            Dim activator As System.IServiceProvider = HttpRuntime.WebObjectActivator
            Dim grid As System.Web.UI.WebControls.GridView
            If activator IsNot Nothing Then
                grid = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.GridView)), System.Web.UI.WebControls.GridView)
            Else
                grid = New System.Web.UI.WebControls.GridView()
            End If
            gvPayments = grid
            grid.TemplateControl = Me
            grid.ApplyStyleSheetSkin(Me)
            grid.ID = "gvPayments"
            grid.AutoGenerateColumns = False
            grid.CssClass = "data-grid history-grid compact-grid"
            grid.GridLines = System.Web.UI.WebControls.GridLines.None
            grid.ShowFooter = True
            grid.EmptyDataText = "No posted bonus payments found."
            Me.__BuildControl__control33(grid.Columns)
            Me.__PageInspector_SetTraceData(New Object() {grid, Nothing, 5169, 1882, False})
            Return grid
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control49() As System.Web.UI.LiteralControl
            Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbLf & _
                "        </div>" & vbLf & _
                "    </section>" & vbLf)
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 7051, 31, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControlBonusReportMain(ByVal __ctrl As System.Web.UI.Control)
            Dim headerLiteral As System.Web.UI.LiteralControl = Me.__BuildControl__control3()
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(headerLiteral)
            Dim messageLabel As System.Web.UI.WebControls.Label = Me.__BuildControllblMessage()
            parser.AddParsedSubObject(messageLabel)
            Dim kpiStartLiteral As System.Web.UI.LiteralControl = Me.__BuildControl__control4()
            parser.AddParsedSubObject(kpiStartLiteral)
            Dim calculationIdLiteral As System.Web.UI.WebControls.Literal = Me.__BuildControllitCalculationId()
            parser.AddParsedSubObject(calculationIdLiteral)
            Dim calculationMetaStartLiteral As System.Web.UI.LiteralControl = Me.__BuildControl__control5()
            parser.AddParsedSubObject(calculationMetaStartLiteral)
            Dim calculationMetaLiteral As System.Web.UI.WebControls.Literal = Me.__BuildControllitCalculationMeta()
            parser.AddParsedSubObject(calculationMetaLiteral)
            Dim netPayableStartLiteral As System.Web.UI.LiteralControl = Me.__BuildControl__control6()
            parser.AddParsedSubObject(netPayableStartLiteral)
            Dim netPayableLiteral As System.Web.UI.WebControls.Literal = Me.__BuildControllitNetPayable()
            parser.AddParsedSubObject(netPayableLiteral)
            Dim paidAmountStartLiteral As System.Web.UI.LiteralControl = Me.__BuildControl__control7()
            parser.AddParsedSubObject(paidAmountStartLiteral)
            Dim paidAmountLiteral As System.Web.UI.WebControls.Literal = Me.__BuildControllitPaidAmount()
            parser.AddParsedSubObject(paidAmountLiteral)
            Dim filterStartLiteral As System.Web.UI.LiteralControl = Me.__BuildControl__control8()
            parser.AddParsedSubObject(filterStartLiteral)
            Dim periodTypeList As System.Web.UI.WebControls.DropDownList = Me.__BuildControlddlPeriodType()
            parser.AddParsedSubObject(periodTypeList)
            Dim fromDateLabelLiteral As System.Web.UI.LiteralControl = Me.__BuildControl__control9()
            parser.AddParsedSubObject(fromDateLabelLiteral)
            Dim fromDateBox As System.Web.UI.WebControls.TextBox = Me.__BuildControltxtFromDate()
            parser.AddParsedSubObject(fromDateBox)
            Dim toDateLabelLiteral As System.Web.UI.LiteralControl = Me.__BuildControl__control10()
            parser.AddParsedSubObject(toDateLabelLiteral)
            Dim toDateBox As System.Web.UI.WebControls.TextBox = Me.__BuildControltxtToDate()
            parser.AddParsedSubObject(toDateBox)
            Dim salesPersonLabelLiteral As System.Web.UI.LiteralControl = Me.__BuildControl__control11()
            parser.AddParsedSubObject(salesPersonLabelLiteral)
            Dim salesPersonList As System.Web.UI.WebControls.DropDownList = Me.__BuildControlddlSalesPerson()
            parser.AddParsedSubObject(salesPersonList)
            Dim actionStartLiteral As System.Web.UI.LiteralControl = Me.__BuildControl__control12()
            parser.AddParsedSubObject(actionStartLiteral)
            Dim loadButton As System.Web.UI.WebControls.Button = Me.__BuildControlbtnLoad()
            parser.AddParsedSubObject(loadButton)
            Dim summaryStartLiteral As System.Web.UI.LiteralControl = Me.__BuildControl__control13()
            parser.AddParsedSubObject(summaryStartLiteral)
            Dim summaryGrid As System.Web.UI.WebControls.GridView = Me.__BuildControlgvSummary()
            parser.AddParsedSubObject(summaryGrid)
            Dim detailsStartLiteral As System.Web.UI.LiteralControl = Me.__BuildControl__control22()
            parser.AddParsedSubObject(detailsStartLiteral)
            Dim detailsGrid As System.Web.UI.WebControls.GridView = Me.__BuildControlgvDetails()
            parser.AddParsedSubObject(detailsGrid)
            Dim paymentsStartLiteral As System.Web.UI.LiteralControl = Me.__BuildControl__control32()
            parser.AddParsedSubObject(paymentsStartLiteral)
            Dim paymentsGrid As System.Web.UI.WebControls.GridView = Me.__BuildControlgvPayments()
            parser.AddParsedSubObject(paymentsGrid)
            Dim closingLiteral As System.Web.UI.LiteralControl = Me.__BuildControl__control49()
            parser.AddParsedSubObject(closingLiteral)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControlTree(ByVal __ctrl As reports_bonusreport_aspx)
            __ctrl.Title = "Bonus Report"
            __ctrl.MasterPageFile = "~/MasterPages/Site.master"
            __ctrl.MaintainScrollPositionOnPostBack = True
            Me.InitializeCulture()
            Me.AddContentTemplate("TitleContent", New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControlBonusReportTitle)))
            Me.AddContentTemplate("MainContent", New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControlBonusReportMain)))
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbLf))
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.__BuildControlTree(Me)
            Me.AddWrappedFileDependencies(reports_bonusreport_aspx.__fileDependencies)
            Me.Request.ValidateInput()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Overrides Function GetTypeHashCode() As Integer
            Return -181847713
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
