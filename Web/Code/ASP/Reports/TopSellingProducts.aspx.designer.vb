Option Strict On
Option Explicit On

Imports System.Reflection
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class reports_topsellingproducts_aspx
        Inherits Global.Reports_TopSellingProductsPage
        Implements System.Web.SessionState.IRequiresSessionState

        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object
        Private Shared __PageInspector_SetTraceDataMethod As MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        <DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/Reports/TopSellingProducts.aspx"
            If Not __initialized Then
                Dim dependencies(3) As String
                dependencies(0) = "~/Reports/TopSellingProducts.aspx"
                dependencies(1) = "~/MasterPages/Site.master"
                dependencies(2) = "~/MasterPages/Site.master.vb"
                dependencies(3) = "~/Reports/TopSellingProducts.aspx.vb"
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
            Dim literal As New LiteralControl("Top Selling Products Report")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 334, 27, True})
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
        Private Sub __BuildControlTopSellingTitle(ByVal __ctrl As Control)
            Dim literal As LiteralControl = __BuildControl__control2()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(literal)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "    <section class=""panel-card history-shell"">" & vbLf & "        <div class=""panel-card-header"">" & vbLf & "            <div>" & vbLf & "                <span class=""section-kicker"">Reports</span>" & vbLf & "                <h2>Top Selling Products Report</h2>" & vbLf & "                <p>Review products ranked by quantity, revenue, or profit for the selected period.</p>" & vbLf & "            </div>" & vbLf & "            <div class=""security-actions report-print-actions"">" & vbLf & "                <a href=""javascript:window.print();"" class=""button button-secondary button-inline"">Print</a>" & vbLf & "            </div>" & vbLf & "        </div>" & vbLf & "        <div class=""transactions-filter-grid"">" & vbLf & "            <div><label for=""txtFromDate"">From date</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 459, 654, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtFromDate() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim textBox As TextBox
            If activator IsNot Nothing Then
                textBox = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                textBox = New TextBox()
            End If
            txtFromDate = textBox
            textBox.TemplateControl = Me
            textBox.ApplyStyleSheetSkin(Me)
            textBox.ID = "txtFromDate"
            textBox.TextMode = TextBoxMode.Date
            textBox.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {textBox, Nothing, 1113, 85, False})
            Return textBox
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div><label for=""txtToDate"">To date</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1198, 62, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtToDate() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim textBox As TextBox
            If activator IsNot Nothing Then
                textBox = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                textBox = New TextBox()
            End If
            txtToDate = textBox
            textBox.TemplateControl = Me
            textBox.ApplyStyleSheetSkin(Me)
            textBox.ID = "txtToDate"
            textBox.TextMode = TextBoxMode.Date
            textBox.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {textBox, Nothing, 1260, 83, False})
            Return textBox
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div><label for=""ddlCategory"">Category</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1343, 65, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlddlCategory() As DropDownList
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim dropDown As DropDownList
            If activator IsNot Nothing Then
                dropDown = CType(HttpRuntime.WebObjectActivator.GetService(GetType(DropDownList)), DropDownList)
            Else
                dropDown = New DropDownList()
            End If
            ddlCategory = dropDown
            dropDown.TemplateControl = Me
            dropDown.ApplyStyleSheetSkin(Me)
            dropDown.ID = "ddlCategory"
            dropDown.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {dropDown, Nothing, 1408, 74, False})
            Return dropDown
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div><label for=""ddlSortMode"">Rank by</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1482, 64, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlddlSortMode() As DropDownList
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim dropDown As DropDownList
            If activator IsNot Nothing Then
                dropDown = CType(HttpRuntime.WebObjectActivator.GetService(GetType(DropDownList)), DropDownList)
            Else
                dropDown = New DropDownList()
            End If
            ddlSortMode = dropDown
            dropDown.TemplateControl = Me
            dropDown.ApplyStyleSheetSkin(Me)
            dropDown.ID = "ddlSortMode"
            dropDown.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {dropDown, Nothing, 1546, 74, False})
            Return dropDown
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div class=""report-search-cell""><label for=""txtSearch"">Search</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1620, 88, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtSearch() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim textBox As TextBox
            If activator IsNot Nothing Then
                textBox = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                textBox = New TextBox()
            End If
            txtSearch = textBox
            textBox.TemplateControl = Me
            textBox.ApplyStyleSheetSkin(Me)
            textBox.ID = "txtSearch"
            textBox.CssClass = "text-input"
            CType(textBox, IAttributeAccessor).SetAttribute("placeholder", "Product, code, or barcode")
            Me.__PageInspector_SetTraceData(New Object() {textBox, Nothing, 1708, 107, False})
            Return textBox
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div class=""align-end filter-action-inline"">" & vbLf & "                ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1815, 80, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnLoad() As Button
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim button As Button
            If activator IsNot Nothing Then
                button = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                button = New Button()
            End If
            btnLoad = button
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me)
            button.ID = "btnLoad"
            button.Text = "Load"
            button.CssClass = "button button-primary button-inline"
            Me.__PageInspector_SetTraceData(New Object() {button, Nothing, 1895, 101, False})
            Return button
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1996, 17, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnClear() As Button
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim button As Button
            If activator IsNot Nothing Then
                button = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                button = New Button()
            End If
            btnClear = button
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me)
            button.ID = "btnClear"
            button.Text = "Clear"
            button.CssClass = "button button-secondary button-inline"
            button.CausesValidation = False
            Me.__PageInspector_SetTraceData(New Object() {button, Nothing, 2013, 130, False})
            Return button
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control10() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "            </div>" & vbLf & "        </div>" & vbLf & "        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2143, 43, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllblMessage() As Label
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim label As Label
            If activator IsNot Nothing Then
                label = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                label = New Label()
            End If
            lblMessage = label
            label.TemplateControl = Me
            label.ApplyStyleSheetSkin(Me)
            label.ID = "lblMessage"
            label.CssClass = "status-message"
            Me.__PageInspector_SetTraceData(New Object() {label, Nothing, 2186, 70, False})
            Return label
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "        <div class=""history-grid-shell"">" & vbLf & "            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2256, 54, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control13() As BoundField
            Dim field As New BoundField()
            field.DataField = "ProductName"
            field.HeaderText = "Product"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control14() As BoundField
            Dim field As New BoundField()
            field.DataField = "Barcode"
            field.HeaderText = "Barcode"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control15() As BoundField
            Dim field As New BoundField()
            field.DataField = "GroupName"
            field.HeaderText = "Category"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control16() As BoundField
            Dim field As New BoundField()
            field.DataField = "QuantitySold"
            field.HeaderText = "Qty sold"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control17() As BoundField
            Dim field As New BoundField()
            field.DataField = "RevenueAmount"
            field.HeaderText = "Revenue"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control18() As BoundField
            Dim field As New BoundField()
            field.DataField = "ProfitAmount"
            field.HeaderText = "Profit"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control12(ByVal __ctrl As DataControlFieldCollection)
            Dim productField As BoundField = __BuildControl__control13()
            __ctrl.Add(productField)
            Dim barcodeField As BoundField = __BuildControl__control14()
            __ctrl.Add(barcodeField)
            Dim categoryField As BoundField = __BuildControl__control15()
            __ctrl.Add(categoryField)
            Dim quantityField As BoundField = __BuildControl__control16()
            __ctrl.Add(quantityField)
            Dim revenueField As BoundField = __BuildControl__control17()
            __ctrl.Add(revenueField)
            Dim profitField As BoundField = __BuildControl__control18()
            __ctrl.Add(profitField)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlgvTopSelling() As GridView
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim grid As GridView
            If activator IsNot Nothing Then
                grid = CType(HttpRuntime.WebObjectActivator.GetService(GetType(GridView)), GridView)
            Else
                grid = New GridView()
            End If
            gvTopSelling = grid
            grid.TemplateControl = Me
            grid.ApplyStyleSheetSkin(Me)
            grid.ID = "gvTopSelling"
            grid.AutoGenerateColumns = False
            grid.CssClass = "data-grid history-grid compact-grid"
            grid.ShowFooter = True
            grid.GridLines = GridLines.None
            __BuildControl__control12(grid.Columns)
            Me.__PageInspector_SetTraceData(New Object() {grid, Nothing, 2310, 819, False})
            Return grid
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control19() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "        </div>" & vbLf & "    </section>" & vbLf)
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3129, 31, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlTopSellingMain(ByVal __ctrl As Control)
            Dim headerLiteral As LiteralControl = __BuildControl__control3()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(headerLiteral)
            Dim fromDateBox As TextBox = __BuildControltxtFromDate()
            parser.AddParsedSubObject(fromDateBox)
            Dim toDateLiteral As LiteralControl = __BuildControl__control4()
            parser.AddParsedSubObject(toDateLiteral)
            Dim toDateBox As TextBox = __BuildControltxtToDate()
            parser.AddParsedSubObject(toDateBox)
            Dim categoryLiteral As LiteralControl = __BuildControl__control5()
            parser.AddParsedSubObject(categoryLiteral)
            Dim categoryList As DropDownList = __BuildControlddlCategory()
            parser.AddParsedSubObject(categoryList)
            Dim sortModeLiteral As LiteralControl = __BuildControl__control6()
            parser.AddParsedSubObject(sortModeLiteral)
            Dim sortModeList As DropDownList = __BuildControlddlSortMode()
            parser.AddParsedSubObject(sortModeList)
            Dim searchLiteral As LiteralControl = __BuildControl__control7()
            parser.AddParsedSubObject(searchLiteral)
            Dim searchBox As TextBox = __BuildControltxtSearch()
            parser.AddParsedSubObject(searchBox)
            Dim actionsLiteral As LiteralControl = __BuildControl__control8()
            parser.AddParsedSubObject(actionsLiteral)
            Dim loadButton As Button = __BuildControlbtnLoad()
            parser.AddParsedSubObject(loadButton)
            Dim buttonSpacerLiteral As LiteralControl = __BuildControl__control9()
            parser.AddParsedSubObject(buttonSpacerLiteral)
            Dim clearButton As Button = __BuildControlbtnClear()
            parser.AddParsedSubObject(clearButton)
            Dim filterEndLiteral As LiteralControl = __BuildControl__control10()
            parser.AddParsedSubObject(filterEndLiteral)
            Dim messageLabel As Label = __BuildControllblMessage()
            parser.AddParsedSubObject(messageLabel)
            Dim gridShellLiteral As LiteralControl = __BuildControl__control11()
            parser.AddParsedSubObject(gridShellLiteral)
            Dim grid As GridView = __BuildControlgvTopSelling()
            parser.AddParsedSubObject(grid)
            Dim footerLiteral As LiteralControl = __BuildControl__control19()
            parser.AddParsedSubObject(footerLiteral)
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As reports_topsellingproducts_aspx)
            __ctrl.Title = "Top Selling Products Report"
            __ctrl.MasterPageFile = "~/MasterPages/Site.master"
            __ctrl.MaintainScrollPositionOnPostBack = True
            Me.InitializeCulture()
            Me.AddContentTemplate("TitleContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlTopSellingTitle)))
            Me.AddContentTemplate("MainContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlTopSellingMain)))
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
            Return -186206076
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
