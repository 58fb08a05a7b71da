Imports System.Globalization
Imports System.Reflection
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class cashsessions_aspx
        Inherits Global.CashSessionsPage
        Implements System.Web.SessionState.IRequiresSessionState

        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object
        Private Shared __PageInspector_SetTraceDataMethod As MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        <DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/CashSessions.aspx"
            If Not __initialized Then
                Dim dependencies(3) As String
                dependencies(0) = "~/CashSessions.aspx"
                dependencies(1) = "~/MasterPages/Site.master"
                dependencies(2) = "~/MasterPages/Site.master.vb"
                dependencies(3) = "~/CashSessions.aspx.vb"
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
            Dim literal As New LiteralControl(vbLf & "    Cash Sessions" & vbLf)
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(1) = Nothing
            traceData(2) = 309
            traceData(3) = 19
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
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
        Private Sub __BuildControlCashSessionsTitleContent(__ctrl As Control)
            Dim literal As LiteralControl = __BuildControl__control2()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(literal)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "    <section class=""panel-card history-shell"">" & vbLf & "        <div class=""panel-card-header"">" & vbLf & "            <div>" & vbLf & "                <span class=""section-kicker"">Cash Control</span>" & vbLf & "                <h2>Cash Sessions</h2>" & vbLf & "                <p>Open cash, close shifts, and monitor deposits and cash movement by user.</p>" & vbLf & "            </div>" & vbLf & "            <div class=""security-actions payment-voucher-actions"">" & vbLf & "                ")
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(1) = Nothing
            traceData(2) = 435
            traceData(3) = 408
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As LiteralControl
            Dim literal As New LiteralControl("Continue Open Session")
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(1) = Nothing
            traceData(2) = 962
            traceData(3) = 21
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllnkContinueSession() As HyperLink
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As HyperLink
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HyperLink)), HyperLink)
            Else
                built = New HyperLink()
            End If
            lnkContinueSession = built
            built.TemplateControl = Me
            built.ApplyStyleSheetSkin(Me)
            built.ID = "lnkContinueSession"
            built.CssClass = "button button-secondary button-inline"
            built.Visible = False
            Dim literal As LiteralControl = __BuildControl__control4()
            Dim parser As IParserAccessor = built
            parser.AddParsedSubObject(literal)
            Dim traceData(4) As Object
            traceData(0) = built
            traceData(1) = Nothing
            traceData(2) = 843
            traceData(3) = 156
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return built
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                ")
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(1) = Nothing
            traceData(2) = 999
            traceData(3) = 17
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As LiteralControl
            Dim literal As New LiteralControl("New Opening Cash")
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(1) = Nothing
            traceData(2) = 1150
            traceData(3) = 16
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllnkNewSession() As HyperLink
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As HyperLink
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HyperLink)), HyperLink)
            Else
                built = New HyperLink()
            End If
            lnkNewSession = built
            built.TemplateControl = Me
            built.ApplyStyleSheetSkin(Me)
            built.ID = "lnkNewSession"
            built.NavigateUrl = "~/CashSessionEntry.aspx"
            built.CssClass = "button button-primary button-inline"
            Dim literal As LiteralControl = __BuildControl__control6()
            Dim parser As IParserAccessor = built
            parser.AddParsedSubObject(literal)
            Dim traceData(4) As Object
            traceData(0) = built
            traceData(1) = Nothing
            traceData(2) = 1016
            traceData(3) = 166
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return built
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "            </div>" & vbLf & "        </div>" & vbLf & vbLf & "        <div class=""transactions-filter-grid"">" & vbLf & "            <div>" & vbLf & "                <label for=""txtFromDate"">From date</label>" & vbLf & "                ")
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(1) = Nothing
            traceData(2) = 1182
            traceData(3) = 176
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <DebuggerNonUserCode()>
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
            built.TextMode = TextBoxMode.Date
            built.CssClass = "text-input"
            Dim traceData(4) As Object
            traceData(0) = built
            traceData(1) = Nothing
            traceData(2) = 1358
            traceData(3) = 85
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return built
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "            </div>" & vbLf & "            <div>" & vbLf & "                <label for=""txtToDate"">To date</label>" & vbLf & "                ")
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(1) = Nothing
            traceData(2) = 1443
            traceData(3) = 109
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <DebuggerNonUserCode()>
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
            built.TextMode = TextBoxMode.Date
            built.CssClass = "text-input"
            Dim traceData(4) As Object
            traceData(0) = built
            traceData(1) = Nothing
            traceData(2) = 1552
            traceData(3) = 83
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return built
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "            </div>" & vbLf & "            <div>" & vbLf & "                <label for=""txtKeyword"">Search</label>" & vbLf & "                ")
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(1) = Nothing
            traceData(2) = 1635
            traceData(3) = 109
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtKeyword() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As TextBox
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                built = New TextBox()
            End If
            txtKeyword = built
            built.TemplateControl = Me
            built.ApplyStyleSheetSkin(Me)
            built.ID = "txtKeyword"
            built.CssClass = "text-input"
            CType(built, IAttributeAccessor).SetAttribute("placeholder", "Session, cash account, remarks, user")
            Dim traceData(4) As Object
            traceData(0) = built
            traceData(1) = Nothing
            traceData(2) = 1744
            traceData(3) = 119
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return built
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control10() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "            </div>" & vbLf & "            <div class=""align-end"">" & vbLf & "                ")
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(1) = Nothing
            traceData(2) = 1863
            traceData(3) = 72
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <DebuggerNonUserCode()>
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
            built.Text = "Search"
            built.CssClass = "button button-primary button-inline"
            Dim traceData(4) As Object
            traceData(0) = built
            traceData(1) = Nothing
            traceData(2) = 1935
            traceData(3) = 105
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return built
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "            </div>" & vbLf & "        </div>" & vbLf & vbLf & "        ")
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(1) = Nothing
            traceData(2) = 2040
            traceData(3) = 44
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <DebuggerNonUserCode()>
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
            Dim traceData(4) As Object
            traceData(0) = built
            traceData(1) = Nothing
            traceData(2) = 2084
            traceData(3) = 70
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return built
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control12() As LiteralControl
            Dim literal As New LiteralControl(vbLf & vbLf & "        <div class=""history-grid-shell"">" & vbLf & "            ")
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(1) = Nothing
            traceData(2) = 2154
            traceData(3) = 55
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control14() As BoundField
            Dim field As New BoundField()
            field.DataField = "SerialId"
            field.HeaderText = "Session #"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control15() As BoundField
            Dim field As New BoundField()
            field.DataField = "SessionDate"
            field.HeaderText = "Date"
            field.DataFormatString = "{0:MM/dd/yyyy}"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control16() As BoundField
            Dim field As New BoundField()
            field.DataField = "CashAccountName"
            field.HeaderText = "Cash Account"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control17() As BoundField
            Dim field As New BoundField()
            field.DataField = "AssignedLoginName"
            field.HeaderText = "User"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control18() As BoundField
            Dim field As New BoundField()
            field.DataField = "OpeningAmount"
            field.HeaderText = "Opening"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control19() As BoundField
            Dim field As New BoundField()
            field.DataField = "SalesAmount"
            field.HeaderText = "Sales"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control20() As BoundField
            Dim field As New BoundField()
            field.DataField = "ReceiptAmount"
            field.HeaderText = "Receipts"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control21() As BoundField
            Dim field As New BoundField()
            field.DataField = "PaymentVoucherAmount"
            field.HeaderText = "Payments"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control22() As BoundField
            Dim field As New BoundField()
            field.DataField = "DepositAmount"
            field.HeaderText = "Deposits"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control23() As BoundField
            Dim field As New BoundField()
            field.DataField = "ExpectedClosingAmount"
            field.HeaderText = "Expected"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control24() As BoundField
            Dim field As New BoundField()
            field.DataField = "ActualClosingAmount"
            field.HeaderText = "Actual"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control25() As BoundField
            Dim field As New BoundField()
            field.DataField = "OpenedByName"
            field.HeaderText = "Opened By"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control28() As DataBoundLiteralControl
            Dim literal As New DataBoundLiteralControl(3, 2)
            literal.TemplateControl = Me
            literal.SetStaticString(0, vbLf & "                            <span class='grid-status-pill ")
            literal.SetStaticString(1, "'>")
            literal.SetStaticString(2, "</span>" & vbLf & "                        ")
            AddHandler literal.DataBinding, AddressOf __DataBind__control28
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(1) = Nothing
            traceData(2) = 3815
            traceData(3) = 213
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        Public Sub __DataBind__control28(sender As Object, e As EventArgs)
            Dim container As IDataItemContainer
            Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            container = CType(target.BindingContainer, IDataItemContainer)
            target.SetDataBoundString(0, Convert.ToString(If(Convert.ToBoolean(Me.Eval("IsClosed")), "grid-status-closed", "grid-status-open"), CultureInfo.CurrentCulture))
            target.SetDataBoundString(1, Convert.ToString(If(Convert.ToBoolean(Me.Eval("IsClosed")), "Closed", "Open"), CultureInfo.CurrentCulture))
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control27(__ctrl As Control)
            Dim literal As DataBoundLiteralControl = __BuildControl__control28()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(literal)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control26() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control27), Nothing)
            field.HeaderText = "Status"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control29() As HyperLinkField
            Dim field As New HyperLinkField()
            field.HeaderText = "Edit"
            field.Text = "Open"
            Dim urlFields(0) As String
            urlFields(0) = "SessionId"
            field.DataNavigateUrlFields = urlFields
            field.DataNavigateUrlFormatString = "~/CashSessionEntry.aspx?Id={0}"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control13(__ctrl As DataControlFieldCollection)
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
            __ctrl.Add(__BuildControl__control24())
            __ctrl.Add(__BuildControl__control25())
            __ctrl.Add(__BuildControl__control26())
            __ctrl.Add(__BuildControl__control29())
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlgvCashSessions() As GridView
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As GridView
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(GridView)), GridView)
            Else
                built = New GridView()
            End If
            gvCashSessions = built
            built.TemplateControl = Me
            built.ApplyStyleSheetSkin(Me)
            built.ID = "gvCashSessions"
            built.AutoGenerateColumns = False
            built.CssClass = "data-grid history-grid"
            built.GridLines = GridLines.None
            built.EmptyDataText = "No cash sessions found for the selected criteria."
            built.ShowFooter = True
            __BuildControl__control13(built.Columns)
            Dim traceData(4) As Object
            traceData(0) = built
            traceData(1) = Nothing
            traceData(2) = 2209
            traceData(3) = 2130
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return built
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control30() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "        </div>" & vbLf & "    </section>" & vbLf)
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(1) = Nothing
            traceData(2) = 4339
            traceData(3) = 31
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlCashSessionsMainContent(__ctrl As Control)
            Dim header As LiteralControl = __BuildControl__control3()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(header)
            parser.AddParsedSubObject(__BuildControllnkContinueSession())
            parser.AddParsedSubObject(__BuildControl__control5())
            parser.AddParsedSubObject(__BuildControllnkNewSession())
            parser.AddParsedSubObject(__BuildControl__control7())
            parser.AddParsedSubObject(__BuildControltxtFromDate())
            parser.AddParsedSubObject(__BuildControl__control8())
            parser.AddParsedSubObject(__BuildControltxtToDate())
            parser.AddParsedSubObject(__BuildControl__control9())
            parser.AddParsedSubObject(__BuildControltxtKeyword())
            parser.AddParsedSubObject(__BuildControl__control10())
            parser.AddParsedSubObject(__BuildControlbtnSearch())
            parser.AddParsedSubObject(__BuildControl__control11())
            parser.AddParsedSubObject(__BuildControllblMessage())
            parser.AddParsedSubObject(__BuildControl__control12())
            parser.AddParsedSubObject(__BuildControlgvCashSessions())
            parser.AddParsedSubObject(__BuildControl__control30())
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(__ctrl As cashsessions_aspx)
            __ctrl.Title = "Cash Sessions"
            __ctrl.MasterPageFile = "~/MasterPages/Site.master"
            __ctrl.MaintainScrollPositionOnPostBack = True
            Me.InitializeCulture()
            Me.AddContentTemplate("TitleContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlCashSessionsTitleContent)))
            Me.AddContentTemplate("MainContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlCashSessionsMainContent)))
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
            Return 497635240
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
