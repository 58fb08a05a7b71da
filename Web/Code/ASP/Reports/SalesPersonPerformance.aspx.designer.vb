Option Strict On
Option Explicit On

Imports System.Reflection
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class reports_salespersonperformance_aspx
        Inherits Global.Reports_SalesPersonPerformancePage

        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object
        Private Shared __PageInspector_SetTraceDataMethod As MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        <DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/Reports/SalesPersonPerformance.aspx"
            If Not __initialized Then
                Dim dependencies(3) As String
                dependencies(0) = "~/Reports/SalesPersonPerformance.aspx"
                dependencies(1) = "~/MasterPages/Site.master"
                dependencies(2) = "~/MasterPages/Site.master.vb"
                dependencies(3) = "~/Reports/SalesPersonPerformance.aspx.vb"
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
            Dim literal As New LiteralControl("Staff Performance Report")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 340, 24, True})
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
        Private Sub __BuildControlSalesPersonTitle(ByVal __ctrl As Control)
            Dim literal As LiteralControl = Me.__BuildControl__control2()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(literal)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "    <section class=""panel-card history-shell"">" & vbLf &
                "        <div class=""panel-card-header"">" & vbLf &
                "            <div>" & vbLf &
                "                <span class=""section-kicker"">Reports</span>" & vbLf &
                "                <h2>Staff Performance Report</h2>" & vbLf &
                "                <p>Measure invoice count, sales, discounts, and bill size by selected salesperson.</p>" & vbLf &
                "            </div>" & vbLf &
                "            <div class=""security-actions report-print-actions"">" & vbLf &
                "                <a href=""javascript:window.print();"" class=""button button-secondary button-inline"">Print</a>" & vbLf &
                "            </div>" & vbLf &
                "        </div>" & vbLf &
                "        <div class=""transactions-filter-grid"">" & vbLf &
                "            <div><label for=""txtFromDate"">From date</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 463, 651, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtFromDate() As TextBox
            Dim activator As IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As TextBox
            If activator IsNot Nothing Then
                control = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                control = New TextBox()
            End If
            Me.txtFromDate = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "txtFromDate"
            control.TextMode = TextBoxMode.Date
            control.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 1114, 85, False})
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div><label for=""txtToDate"">To date</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1199, 62, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtToDate() As TextBox
            Dim activator As IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As TextBox
            If activator IsNot Nothing Then
                control = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                control = New TextBox()
            End If
            Me.txtToDate = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "txtToDate"
            control.TextMode = TextBoxMode.Date
            control.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 1261, 83, False})
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div><label for=""ddlSalesPerson"">Salesperson</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1344, 71, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlddlSalesPerson() As DropDownList
            Dim activator As IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As DropDownList
            If activator IsNot Nothing Then
                control = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(DropDownList)), DropDownList)
            Else
                control = New DropDownList()
            End If
            Me.ddlSalesPerson = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "ddlSalesPerson"
            control.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 1415, 77, False})
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div class=""align-end filter-action-inline"">" & vbLf & "                ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1492, 80, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnLoad() As Button
            Dim activator As IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As Button
            If activator IsNot Nothing Then
                control = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                control = New Button()
            End If
            Me.btnLoad = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "btnLoad"
            control.Text = "Load"
            control.CssClass = "button button-primary button-inline"
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 1572, 101, False})
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1673, 17, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnClear() As Button
            Dim activator As IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As Button
            If activator IsNot Nothing Then
                control = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                control = New Button()
            End If
            Me.btnClear = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "btnClear"
            control.Text = "Clear"
            control.CssClass = "button button-secondary button-inline"
            control.CausesValidation = False
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 1690, 130, False})
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "            </div>" & vbLf & "        </div>" & vbLf & "        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1820, 43, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllblMessage() As Label
            Dim activator As IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As Label
            If activator IsNot Nothing Then
                control = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                control = New Label()
            End If
            Me.lblMessage = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "lblMessage"
            control.CssClass = "status-message"
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 1863, 70, False})
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "        <div class=""history-grid-shell"">" & vbLf & "            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1933, 54, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As BoundField
            Dim field As New BoundField()
            field.DataField = "RankNo"
            field.HeaderText = "Rank"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control12() As BoundField
            Dim field As New BoundField()
            field.DataField = "SalesPersonName"
            field.HeaderText = "Salesperson"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control13() As BoundField
            Dim field As New BoundField()
            field.DataField = "InvoiceCount"
            field.HeaderText = "Invoices"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control14() As BoundField
            Dim field As New BoundField()
            field.DataField = "SalesAmount"
            field.HeaderText = "Sales"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control15() As BoundField
            Dim field As New BoundField()
            field.DataField = "AverageBillAmount"
            field.HeaderText = "Avg bill"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control16() As BoundField
            Dim field As New BoundField()
            field.DataField = "DiscountAmount"
            field.HeaderText = "Discount"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control10(ByVal __ctrl As DataControlFieldCollection)
            Dim rankField As BoundField = Me.__BuildControl__control11()
            __ctrl.Add(rankField)
            Dim nameField As BoundField = Me.__BuildControl__control12()
            __ctrl.Add(nameField)
            Dim invoiceField As BoundField = Me.__BuildControl__control13()
            __ctrl.Add(invoiceField)
            Dim salesField As BoundField = Me.__BuildControl__control14()
            __ctrl.Add(salesField)
            Dim averageField As BoundField = Me.__BuildControl__control15()
            __ctrl.Add(averageField)
            Dim discountField As BoundField = Me.__BuildControl__control16()
            __ctrl.Add(discountField)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlgvSalesPersons() As GridView
            Dim activator As IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As GridView
            If activator IsNot Nothing Then
                control = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(GridView)), GridView)
            Else
                control = New GridView()
            End If
            Me.gvSalesPersons = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "gvSalesPersons"
            control.AutoGenerateColumns = False
            control.CssClass = "data-grid history-grid compact-grid"
            control.ShowFooter = True
            control.GridLines = GridLines.None
            Me.__BuildControl__control10(control.Columns)
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 1987, 833, False})
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control17() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "        </div>" & vbLf & "    </section>" & vbLf)
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2820, 31, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlSalesPersonMain(ByVal __ctrl As Control)
            Dim openingLiteral As LiteralControl = Me.__BuildControl__control3()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(openingLiteral)
            parser.AddParsedSubObject(Me.__BuildControltxtFromDate())
            parser.AddParsedSubObject(Me.__BuildControl__control4())
            parser.AddParsedSubObject(Me.__BuildControltxtToDate())
            parser.AddParsedSubObject(Me.__BuildControl__control5())
            parser.AddParsedSubObject(Me.__BuildControlddlSalesPerson())
            parser.AddParsedSubObject(Me.__BuildControl__control6())
            parser.AddParsedSubObject(Me.__BuildControlbtnLoad())
            parser.AddParsedSubObject(Me.__BuildControl__control7())
            parser.AddParsedSubObject(Me.__BuildControlbtnClear())
            parser.AddParsedSubObject(Me.__BuildControl__control8())
            parser.AddParsedSubObject(Me.__BuildControllblMessage())
            parser.AddParsedSubObject(Me.__BuildControl__control9())
            parser.AddParsedSubObject(Me.__BuildControlgvSalesPersons())
            parser.AddParsedSubObject(Me.__BuildControl__control17())
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As reports_salespersonperformance_aspx)
            __ctrl.Title = "Staff Performance Report"
            __ctrl.MasterPageFile = "~/MasterPages/Site.master"
            __ctrl.MaintainScrollPositionOnPostBack = True
            Me.InitializeCulture()
            Me.AddContentTemplate("TitleContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlSalesPersonTitle)))
            Me.AddContentTemplate("MainContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlSalesPersonMain)))
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbLf))
            parser.AddParsedSubObject(New LiteralControl(vbLf))
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.__BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
            Me.Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -1814308717
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
