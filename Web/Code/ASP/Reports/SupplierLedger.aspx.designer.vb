Option Strict On
Option Explicit On

Imports System.Reflection
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope>
    Public Class reports_supplierledger_aspx
        Inherits Global.Reports_SupplierLedgerPage

        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object
        Private Shared __PageInspector_SetTraceDataMethod As MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        <DebuggerNonUserCode>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/Reports/SupplierLedger.aspx"
            If Not __initialized Then
                Dim dependencies(3) As String
                dependencies(0) = "~/Reports/SupplierLedger.aspx"
                dependencies(1) = "~/MasterPages/Site.master"
                dependencies(2) = "~/MasterPages/Site.master.vb"
                dependencies(3) = "~/Reports/SupplierLedger.aspx.vb"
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
        Private Function __BuildControl__control2() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("Supplier Ledger")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 318, 15, True})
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

        <DebuggerNonUserCode>
        Private Sub __BuildControlSupplierLedgerTitle(__ctrl As Control)
            Dim literal As LiteralControl = __BuildControl__control2()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(literal)
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control3() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl(vbLf & "    <section class=""panel-card history-shell"">" & vbLf &
                "        <div class=""panel-card-header"">" & vbLf &
                "            <div>" & vbLf &
                "                <span class=""section-kicker"">Reports</span>" & vbLf &
                "                <h2>Supplier Ledger</h2>" & vbLf &
                "                <p>Running statement for one supplier with purchases and payments.</p>" & vbLf &
                "            </div>" & vbLf &
                "            <div class=""security-actions report-print-actions"">" & vbLf &
                "                <a href=""javascript:window.print();"" class=""button button-secondary button-inline"">Print</a>" & vbLf &
                "            </div>" & vbLf &
                "        </div>" & vbLf &
                "        <div class=""report-print-summary"">" & vbLf &
                "            <div class=""report-print-summary-grid"">" & vbLf &
                "                <div><span class=""report-print-label"">Supplier</span>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 435, 684, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllblPrintSupplier() As Label
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As Label
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                built = New Label()
            End If
            lblPrintSupplier = built
            built.TemplateControl = Me
            built.ApplyStyleSheetSkin(Me)
            built.ID = "lblPrintSupplier"
            built.CssClass = "report-print-value"
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 1119, 80, False})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control4() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("</div>" & vbLf &
                "                <div><span class=""report-print-label"">From date</span>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1199, 77, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllblPrintFromDate() As Label
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As Label
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                built = New Label()
            End If
            lblPrintFromDate = built
            built.TemplateControl = Me
            built.ApplyStyleSheetSkin(Me)
            built.ID = "lblPrintFromDate"
            built.CssClass = "report-print-value"
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 1276, 80, False})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control5() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("</div>" & vbLf &
                "                <div><span class=""report-print-label"">To date</span>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1356, 75, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllblPrintToDate() As Label
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As Label
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                built = New Label()
            End If
            lblPrintToDate = built
            built.TemplateControl = Me
            built.ApplyStyleSheetSkin(Me)
            built.ID = "lblPrintToDate"
            built.CssClass = "report-print-value"
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 1431, 78, False})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control6() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("</div>" & vbLf &
                "            </div>" & vbLf &
                "        </div>" & vbLf &
                "        <div class=""transactions-filter-grid"">" & vbLf &
                "            <div><label for=""ddlSupplier"">Supplier</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1509, 146, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlddlSupplier() As DropDownList
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As DropDownList
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(DropDownList)), DropDownList)
            Else
                built = New DropDownList()
            End If
            ddlSupplier = built
            built.TemplateControl = Me
            built.ApplyStyleSheetSkin(Me)
            built.ID = "ddlSupplier"
            built.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 1655, 74, False})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control7() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("</div>" & vbLf &
                "            <div><label for=""txtFromDate"">From date</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1729, 66, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtFromDate() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As TextBox
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                built = New TextBox()
            End If
            txtFromDate = built
            built.TemplateControl = Me
            built.ApplyStyleSheetSkin(Me)
            built.ID = "txtFromDate"
            built.TextMode = TextBoxMode.[Date]
            built.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 1795, 85, False})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control8() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("</div>" & vbLf &
                "            <div><label for=""txtToDate"">To date</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1880, 62, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtToDate() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As TextBox
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                built = New TextBox()
            End If
            txtToDate = built
            built.TemplateControl = Me
            built.ApplyStyleSheetSkin(Me)
            built.ID = "txtToDate"
            built.TextMode = TextBoxMode.[Date]
            built.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 1942, 83, False})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control9() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("</div>" & vbLf &
                "            <div class=""align-end"">" & vbLf &
                "                <div class=""inline-report-actions"">" & vbLf &
                "                    ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2025, 115, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlbtnSearch() As Button
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As Button
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                built = New Button()
            End If
            btnSearch = built
            built.TemplateControl = Me
            built.ApplyStyleSheetSkin(Me)
            built.ID = "btnSearch"
            built.Text = "Load Ledger"
            built.CssClass = "button button-primary button-inline"
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 2140, 110, False})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control10() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl(vbLf & "                    ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2250, 21, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlbtnClear() As Button
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As Button
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                built = New Button()
            End If
            btnClear = built
            built.TemplateControl = Me
            built.ApplyStyleSheetSkin(Me)
            built.ID = "btnClear"
            built.Text = "Clear"
            built.CssClass = "button button-secondary button-inline"
            built.CausesValidation = False
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 2271, 130, False})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control11() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl(vbLf & "                </div>" & vbLf &
                "            </div>" & vbLf &
                "        </div>" & vbLf &
                "        <div class=""sales-summary-bar sales-summary-bar-compact"">" & vbLf &
                "            <table class=""sales-totals-table"">" & vbLf &
                "                <tr>" & vbLf &
                "                    <th>Opening balance</th>" & vbLf &
                "                    <td>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2401, 261, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllblOpeningBalance() As Label
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As Label
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                built = New Label()
            End If
            lblOpeningBalance = built
            built.TemplateControl = Me
            built.ApplyStyleSheetSkin(Me)
            built.ID = "lblOpeningBalance"
            built.Text = "0.00"
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 2662, 63, False})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control12() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("</td>" & vbLf &
                "                    <th>Closing balance</th>" & vbLf &
                "                    <td>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2725, 75, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllblClosingBalance() As Label
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As Label
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                built = New Label()
            End If
            lblClosingBalance = built
            built.TemplateControl = Me
            built.ApplyStyleSheetSkin(Me)
            built.ID = "lblClosingBalance"
            built.Text = "0.00"
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 2800, 63, False})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control13() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("</td>" & vbLf &
                "                </tr>" & vbLf &
                "            </table>" & vbLf &
                "        </div>" & vbLf &
                "        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2863, 72, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllblMessage() As Label
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As Label
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                built = New Label()
            End If
            lblMessage = built
            built.TemplateControl = Me
            built.ApplyStyleSheetSkin(Me)
            built.ID = "lblMessage"
            built.CssClass = "status-message"
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 2935, 70, False})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control14() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl(vbLf & "        <div class=""history-grid-shell"">" & vbLf &
                "            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3005, 54, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control16() As BoundField
            Dim field As BoundField = New BoundField()
            field.DataField = "EntryDate"
            field.HeaderText = "Date"
            field.DataFormatString = "{0:dd-MMM-yyyy}"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control17() As BoundField
            Dim field As BoundField = New BoundField()
            field.DataField = "SourceType"
            field.HeaderText = "Type"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control18() As BoundField
            Dim field As BoundField = New BoundField()
            field.DataField = "DocumentNo"
            field.HeaderText = "Document #"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control19() As BoundField
            Dim field As BoundField = New BoundField()
            field.DataField = "ReferenceNo"
            field.HeaderText = "Reference"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control20() As BoundField
            Dim field As BoundField = New BoundField()
            field.DataField = "Description"
            field.HeaderText = "Remarks"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control21() As BoundField
            Dim field As BoundField = New BoundField()
            field.DataField = "DebitAmount"
            field.HeaderText = "Debit"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control22() As BoundField
            Dim field As BoundField = New BoundField()
            field.DataField = "CreditAmount"
            field.HeaderText = "Credit"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control23() As BoundField
            Dim field As BoundField = New BoundField()
            field.DataField = "RunningBalance"
            field.HeaderText = "Balance"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control15(__ctrl As DataControlFieldCollection)
            __ctrl.Add(__BuildControl__control16())
            __ctrl.Add(__BuildControl__control17())
            __ctrl.Add(__BuildControl__control18())
            __ctrl.Add(__BuildControl__control19())
            __ctrl.Add(__BuildControl__control20())
            __ctrl.Add(__BuildControl__control21())
            __ctrl.Add(__BuildControl__control22())
            __ctrl.Add(__BuildControl__control23())
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControlgvLedger() As GridView
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As GridView
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(GridView)), GridView)
            Else
                built = New GridView()
            End If
            gvLedger = built
            built.TemplateControl = Me
            built.ApplyStyleSheetSkin(Me)
            built.ID = "gvLedger"
            built.AutoGenerateColumns = False
            built.CssClass = "data-grid history-grid compact-grid"
            built.ShowFooter = True
            built.GridLines = GridLines.None
            __BuildControl__control15(built.Columns)
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 3059, 1015, False})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control24() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl(vbLf & "        </div>" & vbLf &
                "    </section>" & vbLf)
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4074, 31, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Sub __BuildControlSupplierLedgerMain(__ctrl As Control)
            Dim header As LiteralControl = __BuildControl__control3()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(header)
            parser.AddParsedSubObject(__BuildControllblPrintSupplier())
            parser.AddParsedSubObject(__BuildControl__control4())
            parser.AddParsedSubObject(__BuildControllblPrintFromDate())
            parser.AddParsedSubObject(__BuildControl__control5())
            parser.AddParsedSubObject(__BuildControllblPrintToDate())
            parser.AddParsedSubObject(__BuildControl__control6())
            parser.AddParsedSubObject(__BuildControlddlSupplier())
            parser.AddParsedSubObject(__BuildControl__control7())
            parser.AddParsedSubObject(__BuildControltxtFromDate())
            parser.AddParsedSubObject(__BuildControl__control8())
            parser.AddParsedSubObject(__BuildControltxtToDate())
            parser.AddParsedSubObject(__BuildControl__control9())
            parser.AddParsedSubObject(__BuildControlbtnSearch())
            parser.AddParsedSubObject(__BuildControl__control10())
            parser.AddParsedSubObject(__BuildControlbtnClear())
            parser.AddParsedSubObject(__BuildControl__control11())
            parser.AddParsedSubObject(__BuildControllblOpeningBalance())
            parser.AddParsedSubObject(__BuildControl__control12())
            parser.AddParsedSubObject(__BuildControllblClosingBalance())
            parser.AddParsedSubObject(__BuildControl__control13())
            parser.AddParsedSubObject(__BuildControllblMessage())
            parser.AddParsedSubObject(__BuildControl__control14())
            parser.AddParsedSubObject(__BuildControlgvLedger())
            parser.AddParsedSubObject(__BuildControl__control24())
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControlTree(__ctrl As reports_supplierledger_aspx)
            __ctrl.Title = "Supplier Ledger"
            __ctrl.MasterPageFile = "~/MasterPages/Site.master"
            __ctrl.MaintainScrollPositionOnPostBack = True
            Me.InitializeCulture()
            Me.AddContentTemplate("TitleContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlSupplierLedgerTitle)))
            Me.AddContentTemplate("MainContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlSupplierLedgerMain)))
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
            Return 938286410
        End Function

        <DebuggerNonUserCode>
        Public Overrides Sub ProcessRequest(context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
