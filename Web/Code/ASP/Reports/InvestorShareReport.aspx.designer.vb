Imports System.Reflection
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class reports_investorsharereport_aspx
        Inherits Global.Reports_InvestorShareReportPage

        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object
        Private Shared __PageInspector_SetTraceDataMethod As MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        <DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/Reports/InvestorShareReport.aspx"
            If Not __initialized Then
                Dim dependencies As String() = New String(3) {}
                dependencies(0) = "~/Reports/InvestorShareReport.aspx"
                dependencies(1) = "~/MasterPages/Site.master"
                dependencies(2) = "~/MasterPages/Site.master.vb"
                dependencies(3) = "~/Reports/InvestorShareReport.aspx.vb"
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
            Dim literal As New LiteralControl("Investor Share Report")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 333, 21, True})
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
        Private Sub __BuildControlInvestorShareTitle(__ctrl As Control)
            Dim literal As LiteralControl = __BuildControl__control2()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(literal)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "    <section class=""panel-card history-shell"">" & vbLf &
                "        <div class=""panel-card-header"">" & vbLf &
                "            <div>" & vbLf &
                "                <span class=""section-kicker"">Reports</span>" & vbLf &
                "                <h2>Investor Share Report</h2>" & vbLf &
                "                <p>Compute each investor's share from the selected period net profit.</p>" & vbLf &
                "            </div>" & vbLf &
                "            <div class=""security-actions report-print-actions"">" & vbLf &
                "                <a href=""javascript:window.print();"" class=""button button-secondary button-inline"">Print</a>" & vbLf &
                "            </div>" & vbLf &
                "        </div>" & vbLf &
                "        <div class=""transactions-filter-grid"">" & vbLf &
                "            <div><label for=""txtFromDate"">From date</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 455, 635, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtFromDate() As TextBox
            Dim serviceProvider As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim result As TextBox
            If serviceProvider IsNot Nothing Then
                result = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                result = New TextBox()
            End If
            txtFromDate = result
            result.TemplateControl = Me
            result.ApplyStyleSheetSkin(Me)
            result.ID = "txtFromDate"
            result.TextMode = TextBoxMode.Date
            result.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {result, Nothing, 1090, 85, False})
            Return result
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div><label for=""txtToDate"">To date</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1175, 62, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtToDate() As TextBox
            Dim serviceProvider As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim result As TextBox
            If serviceProvider IsNot Nothing Then
                result = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                result = New TextBox()
            End If
            txtToDate = result
            result.TemplateControl = Me
            result.ApplyStyleSheetSkin(Me)
            result.ID = "txtToDate"
            result.TextMode = TextBoxMode.Date
            result.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {result, Nothing, 1237, 83, False})
            Return result
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div class=""report-search-cell""><label for=""txtSearch"">Search</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1320, 88, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtSearch() As TextBox
            Dim serviceProvider As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim result As TextBox
            If serviceProvider IsNot Nothing Then
                result = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                result = New TextBox()
            End If
            txtSearch = result
            result.TemplateControl = Me
            result.ApplyStyleSheetSkin(Me)
            result.ID = "txtSearch"
            result.CssClass = "text-input"
            DirectCast(result, IAttributeAccessor).SetAttribute("placeholder", "Investor name")
            Me.__PageInspector_SetTraceData(New Object() {result, Nothing, 1408, 95, False})
            Return result
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div class=""inline-report-actions align-end"">" & vbLf & "                ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1503, 81, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnSearch() As Button
            Dim serviceProvider As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim result As Button
            If serviceProvider IsNot Nothing Then
                result = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                result = New Button()
            End If
            btnSearch = result
            result.TemplateControl = Me
            result.ApplyStyleSheetSkin(Me)
            result.ID = "btnSearch"
            result.Text = "Search"
            result.CssClass = "button button-primary button-inline"
            Me.__PageInspector_SetTraceData(New Object() {result, Nothing, 1584, 105, False})
            Return result
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1689, 17, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnClear() As Button
            Dim serviceProvider As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim result As Button
            If serviceProvider IsNot Nothing Then
                result = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                result = New Button()
            End If
            btnClear = result
            result.TemplateControl = Me
            result.ApplyStyleSheetSkin(Me)
            result.ID = "btnClear"
            result.Text = "Clear"
            result.CssClass = "button button-secondary button-inline"
            result.CausesValidation = False
            Me.__PageInspector_SetTraceData(New Object() {result, Nothing, 1706, 130, False})
            Return result
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "            </div>" & vbLf & "        </div>" & vbLf & "        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1836, 43, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllblMessage() As Label
            Dim serviceProvider As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim result As Label
            If serviceProvider IsNot Nothing Then
                result = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                result = New Label()
            End If
            lblMessage = result
            result.TemplateControl = Me
            result.ApplyStyleSheetSkin(Me)
            result.ID = "lblMessage"
            result.CssClass = "status-message"
            Me.__PageInspector_SetTraceData(New Object() {result, Nothing, 1879, 70, False})
            Return result
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "        <div class=""report-print-summary"">" & vbLf &
                "            <div class=""report-print-summary-grid"">" & vbLf &
                "                <div><span class=""report-print-label"">From date</span>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1949, 166, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllblPrintFromDate() As Label
            Dim serviceProvider As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim result As Label
            If serviceProvider IsNot Nothing Then
                result = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                result = New Label()
            End If
            lblPrintFromDate = result
            result.TemplateControl = Me
            result.ApplyStyleSheetSkin(Me)
            result.ID = "lblPrintFromDate"
            result.CssClass = "report-print-value"
            Me.__PageInspector_SetTraceData(New Object() {result, Nothing, 2115, 80, False})
            Return result
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control10() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "                <div><span class=""report-print-label"">To date</span>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2195, 75, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllblPrintToDate() As Label
            Dim serviceProvider As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim result As Label
            If serviceProvider IsNot Nothing Then
                result = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                result = New Label()
            End If
            lblPrintToDate = result
            result.TemplateControl = Me
            result.ApplyStyleSheetSkin(Me)
            result.ID = "lblPrintToDate"
            result.CssClass = "report-print-value"
            Me.__PageInspector_SetTraceData(New Object() {result, Nothing, 2270, 78, False})
            Return result
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "                <div><span class=""report-print-label"">Net profit</span>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2348, 78, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllblPrintNetProfit() As Label
            Dim serviceProvider As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim result As Label
            If serviceProvider IsNot Nothing Then
                result = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                result = New Label()
            End If
            lblPrintNetProfit = result
            result.TemplateControl = Me
            result.ApplyStyleSheetSkin(Me)
            result.ID = "lblPrintNetProfit"
            result.CssClass = "report-print-value"
            Me.__PageInspector_SetTraceData(New Object() {result, Nothing, 2426, 81, False})
            Return result
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control12() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf &
                "            </div>" & vbLf &
                "        </div>" & vbLf &
                "        <div class=""panel-card panel-card-subtle"" style=""margin-bottom:16px;"">" & vbLf &
                "            <span class=""panel-label"">Net Profit For Selected Period</span>" & vbLf &
                "            <strong class=""metric-value"">")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2507, 237, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllblNetProfit() As Label
            Dim serviceProvider As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim result As Label
            If serviceProvider IsNot Nothing Then
                result = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                result = New Label()
            End If
            lblNetProfit = result
            result.TemplateControl = Me
            result.ApplyStyleSheetSkin(Me)
            result.ID = "lblNetProfit"
            result.Text = "0.00"
            Me.__PageInspector_SetTraceData(New Object() {result, Nothing, 2744, 58, False})
            Return result
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control13() As LiteralControl
            Dim literal As New LiteralControl("</strong>" & vbLf & "        </div>" & vbLf & "        <div class=""history-grid-shell"">" & vbLf & "            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2802, 78, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control15() As BoundField
            Dim field As New BoundField()
            field.DataField = "InvestorName"
            field.HeaderText = "Investor"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control16() As BoundField
            Dim field As New BoundField()
            field.DataField = "InvestmentAmount"
            field.HeaderText = "Opening Investment"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control17() As BoundField
            Dim field As New BoundField()
            field.DataField = "SharePercent"
            field.HeaderText = "Share %"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control18() As BoundField
            Dim field As New BoundField()
            field.DataField = "NetProfitAmount"
            field.HeaderText = "Net Profit"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control19() As BoundField
            Dim field As New BoundField()
            field.DataField = "ShareAmount"
            field.HeaderText = "Investor Share"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control14(__ctrl As DataControlFieldCollection)
            __ctrl.Add(__BuildControl__control15())
            __ctrl.Add(__BuildControl__control16())
            __ctrl.Add(__BuildControl__control17())
            __ctrl.Add(__BuildControl__control18())
            __ctrl.Add(__BuildControl__control19())
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlgvInvestorShare() As GridView
            Dim serviceProvider As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim result As GridView
            If serviceProvider IsNot Nothing Then
                result = CType(HttpRuntime.WebObjectActivator.GetService(GetType(GridView)), GridView)
            Else
                result = New GridView()
            End If
            gvInvestorShare = result
            result.TemplateControl = Me
            result.ApplyStyleSheetSkin(Me)
            result.ID = "gvInvestorShare"
            result.AutoGenerateColumns = False
            result.CssClass = "data-grid history-grid compact-grid"
            result.ShowFooter = True
            result.GridLines = GridLines.None
            __BuildControl__control14(result.Columns)
            Me.__PageInspector_SetTraceData(New Object() {result, Nothing, 2880, 798, False})
            Return result
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control20() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "        </div>" & vbLf & "    </section>" & vbLf)
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3678, 31, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlInvestorShareMain(__ctrl As Control)
            Dim firstLiteral As LiteralControl = __BuildControl__control3()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(firstLiteral)
            parser.AddParsedSubObject(__BuildControltxtFromDate())
            parser.AddParsedSubObject(__BuildControl__control4())
            parser.AddParsedSubObject(__BuildControltxtToDate())
            parser.AddParsedSubObject(__BuildControl__control5())
            parser.AddParsedSubObject(__BuildControltxtSearch())
            parser.AddParsedSubObject(__BuildControl__control6())
            parser.AddParsedSubObject(__BuildControlbtnSearch())
            parser.AddParsedSubObject(__BuildControl__control7())
            parser.AddParsedSubObject(__BuildControlbtnClear())
            parser.AddParsedSubObject(__BuildControl__control8())
            parser.AddParsedSubObject(__BuildControllblMessage())
            parser.AddParsedSubObject(__BuildControl__control9())
            parser.AddParsedSubObject(__BuildControllblPrintFromDate())
            parser.AddParsedSubObject(__BuildControl__control10())
            parser.AddParsedSubObject(__BuildControllblPrintToDate())
            parser.AddParsedSubObject(__BuildControl__control11())
            parser.AddParsedSubObject(__BuildControllblPrintNetProfit())
            parser.AddParsedSubObject(__BuildControl__control12())
            parser.AddParsedSubObject(__BuildControllblNetProfit())
            parser.AddParsedSubObject(__BuildControl__control13())
            parser.AddParsedSubObject(__BuildControlgvInvestorShare())
            parser.AddParsedSubObject(__BuildControl__control20())
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(__ctrl As reports_investorsharereport_aspx)
            __ctrl.Title = "Investor Share Report"
            __ctrl.MasterPageFile = "~/MasterPages/Site.master"
            __ctrl.MaintainScrollPositionOnPostBack = True
            Me.InitializeCulture()
            Me.AddContentTemplate("TitleContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlInvestorShareTitle)))
            Me.AddContentTemplate("MainContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlInvestorShareMain)))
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
            Return 1788286316
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
