Imports System.Globalization
Imports System.Reflection
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope>
    Public Class salesreturns_aspx
        Inherits Global.SalesReturnsPage

        Private Shared __initialized As Boolean
        Private Shared __stringResource As Object
        Private Shared __fileDependencies As Object
        Private Shared __PageInspector_SetTraceDataMethod As MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        <DebuggerNonUserCode>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/SalesReturns.aspx"
            If Not __initialized Then
                Dim dependencies(3) As String
                dependencies(0) = "~/SalesReturns.aspx"
                dependencies(1) = "~/MasterPages/Site.master"
                dependencies(2) = "~/MasterPages/Site.master.vb"
                dependencies(3) = "~/SalesReturns.aspx.vb"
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
            Dim literal As New LiteralControl("Sales Returns")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 271, 13, True})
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
        Private Sub __BuildControlContent1(__ctrl As Control)
            Dim literal As LiteralControl = __BuildControl__control2()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(literal)
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control3() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "    <article class=""panel-card purchase-report-card"">" & vbLf & "        <div class=""module-header purchase-report-header"">" & vbLf & "            <div><span class=""eyebrow"">Sales</span><h2>Sales Returns</h2></div>" & vbLf & "            <a href=""SalesReturnEntry.aspx"" class=""button button-primary button-inline"">New return</a>" & vbLf & "        </div>" & vbLf & "        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 376, 320, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllblHistoryMessage() As Label
            Dim lbl As Label
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                lbl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                lbl = New Label()
            End If
            lblHistoryMessage = lbl
            lbl.TemplateControl = Me
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "lblHistoryMessage"
            lbl.CssClass = "status-message"
            Me.__PageInspector_SetTraceData(New Object() {lbl, Nothing, 696, 77, False})
            Return lbl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control4() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "        <div class=""transactions-filter-grid report-filter-grid"">" & vbLf & "            <div><label for=""txtFromDate"">From date</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 773, 126, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtFromDate() As TextBox
            Dim txt As TextBox
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                txt = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                txt = New TextBox()
            End If
            txtFromDate = txt
            txt.TemplateControl = Me
            txt.ApplyStyleSheetSkin(Me)
            txt.ID = "txtFromDate"
            txt.CssClass = "text-input"
            txt.TextMode = TextBoxMode.Date
            Me.__PageInspector_SetTraceData(New Object() {txt, Nothing, 899, 85, False})
            Return txt
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control5() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div><label for=""txtToDate"">To date</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 984, 62, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtToDate() As TextBox
            Dim txt As TextBox
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                txt = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                txt = New TextBox()
            End If
            txtToDate = txt
            txt.TemplateControl = Me
            txt.ApplyStyleSheetSkin(Me)
            txt.ID = "txtToDate"
            txt.CssClass = "text-input"
            txt.TextMode = TextBoxMode.Date
            Me.__PageInspector_SetTraceData(New Object() {txt, Nothing, 1046, 83, False})
            Return txt
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control6() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div class=""report-search-cell"">" & vbLf & "                <label for=""txtSearch"">Search</label>" & vbLf & "                <div class=""inline-search-action"">" & vbLf & "                    ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1129, 177, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtSearch() As TextBox
            Dim txt As TextBox
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                txt = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                txt = New TextBox()
            End If
            txtSearch = txt
            txt.TemplateControl = Me
            txt.ApplyStyleSheetSkin(Me)
            txt.ID = "txtSearch"
            txt.CssClass = "text-input"
            DirectCast(txt, IAttributeAccessor).SetAttribute("placeholder", "Customer, return no, or source sale no")
            Me.__PageInspector_SetTraceData(New Object() {txt, Nothing, 1306, 120, False})
            Return txt
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control7() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                    ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1426, 21, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlbtnApplyFilters() As Button
            Dim btn As Button
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                btn = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                btn = New Button()
            End If
            btnApplyFilters = btn
            btn.TemplateControl = Me
            btn.ApplyStyleSheetSkin(Me)
            btn.ID = "btnApplyFilters"
            btn.Text = "Search"
            btn.CssClass = "button button-primary button-inline"
            Me.__PageInspector_SetTraceData(New Object() {btn, Nothing, 1447, 111, False})
            Return btn
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control8() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                </div>" & vbLf & "            </div>" & vbLf & "        </div>" & vbLf & "        <div class=""grid-shell purchase-report-grid-shell security-grid-shell"">" & vbLf & "            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1558, 150, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control10() As BoundField
            Dim field As New BoundField()
            field.DataField = "SerialId"
            field.HeaderText = "Return #"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control11() As BoundField
            Dim field As New BoundField()
            field.DataField = "InvoiceDate"
            field.HeaderText = "Date"
            field.DataFormatString = "{0:dd-MMM-yyyy}"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control12() As BoundField
            Dim field As New BoundField()
            field.DataField = "CustomerName"
            field.HeaderText = "Customer"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control13() As BoundField
            Dim field As New BoundField()
            field.DataField = "ManualInvoiceNo"
            field.HeaderText = "Manual #"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control14() As BoundField
            Dim field As New BoundField()
            field.DataField = "Total"
            field.HeaderText = "Total"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control15() As BoundField
            Dim field As New BoundField()
            field.DataField = "LoginName"
            field.HeaderText = "User"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control19() As LiteralControl
            Dim literal As New LiteralControl("<svg viewBox=""0 0 24 24"" focusable=""false"" aria-hidden=""true""><path d=""M6 9V3h12v6h2a2 2 0 0 1 2 2v7h-4v3H8v-3H2v-7a2 2 0 0 1 2-2zm2-4v4h8V5zm8 14v-4H8v4zm2-8a1 1 0 1 0 0 2 1 1 0 0 0 0-2z""></path></svg>")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2897, 202, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control18() As HyperLink
            Dim link As HyperLink
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                link = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HyperLink)), HyperLink)
            Else
                link = New HyperLink()
            End If
            link.TemplateControl = Me
            link.ApplyStyleSheetSkin(Me)
            link.ID = "lnkPrintInvoice"
            link.CssClass = "icon-action icon-action-print"
            link.Target = "_blank"
            link.ToolTip = "Print return"
            Dim icon As LiteralControl = __BuildControl__control19()
            Dim parser As IParserAccessor = link
            parser.AddParsedSubObject(icon)
            AddHandler link.DataBinding, AddressOf __DataBinding__control18
            Me.__PageInspector_SetTraceData(New Object() {link, Nothing, 2628, 487, False})
            Return link
        End Function

        Public Sub __DataBinding__control18(sender As Object, e As EventArgs)
            Dim link As HyperLink = CType(sender, HyperLink)
            Dim container As IDataItemContainer = CType(link.BindingContainer, IDataItemContainer)
            link.NavigateUrl = Convert.ToString("printSalesReturn.aspx?Id=" & Convert.ToString(Me.Eval("InvoiceId"), CultureInfo.InvariantCulture), CultureInfo.CurrentCulture)
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control17(__ctrl As Control)
            Dim link As HyperLink = __BuildControl__control18()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(link)
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control20(__ctrl As TableItemStyle)
            __ctrl.CssClass = "grid-col-action"
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control21(__ctrl As TableItemStyle)
            __ctrl.CssClass = "grid-col-action"
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control16() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control17), Nothing)
            field.HeaderText = "Print"
            __BuildControl__control20(field.HeaderStyle)
            __BuildControl__control21(field.ItemStyle)
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control25() As LiteralControl
            Dim literal As New LiteralControl("<svg viewBox=""0 0 24 24"" focusable=""false"" aria-hidden=""true""><path d=""M3 17.25V21h3.75L17.81 9.94l-3.75-3.75zm14.71-9.04a1.003 1.003 0 0 0 0-1.42l-2.5-2.5a1.003 1.003 0 0 0-1.42 0l-1.96 1.96 3.75 3.75z""></path></svg>")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3554, 217, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control24() As HyperLink
            Dim link As HyperLink
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                link = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HyperLink)), HyperLink)
            Else
                link = New HyperLink()
            End If
            link.TemplateControl = Me
            link.ApplyStyleSheetSkin(Me)
            link.ID = "lnkEditInvoice"
            link.CssClass = "icon-action icon-action-edit"
            link.ToolTip = "Edit return"
            Dim icon As LiteralControl = __BuildControl__control25()
            Dim parser As IParserAccessor = link
            parser.AddParsedSubObject(icon)
            AddHandler link.DataBinding, AddressOf __DataBinding__control24
            Me.__PageInspector_SetTraceData(New Object() {link, Nothing, 3304, 483, False})
            Return link
        End Function

        Public Sub __DataBinding__control24(sender As Object, e As EventArgs)
            Dim link As HyperLink = CType(sender, HyperLink)
            Dim container As IDataItemContainer = CType(link.BindingContainer, IDataItemContainer)
            link.NavigateUrl = Convert.ToString("SalesReturnEntry.aspx?Id=" & Convert.ToString(Me.Eval("InvoiceId"), CultureInfo.InvariantCulture), CultureInfo.CurrentCulture)
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control23(__ctrl As Control)
            Dim link As HyperLink = __BuildControl__control24()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(link)
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control26(__ctrl As TableItemStyle)
            __ctrl.CssClass = "grid-col-action"
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control27(__ctrl As TableItemStyle)
            __ctrl.CssClass = "grid-col-action"
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control22() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control23), Nothing)
            field.HeaderText = "Edit"
            __BuildControl__control26(field.HeaderStyle)
            __BuildControl__control27(field.ItemStyle)
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control9(__ctrl As DataControlFieldCollection)
            __ctrl.Add(__BuildControl__control10())
            __ctrl.Add(__BuildControl__control11())
            __ctrl.Add(__BuildControl__control12())
            __ctrl.Add(__BuildControl__control13())
            __ctrl.Add(__BuildControl__control14())
            __ctrl.Add(__BuildControl__control15())
            __ctrl.Add(__BuildControl__control16())
            __ctrl.Add(__BuildControl__control22())
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControlgvReturns() As GridView
            Dim grid As GridView
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                grid = CType(HttpRuntime.WebObjectActivator.GetService(GetType(GridView)), GridView)
            Else
                grid = New GridView()
            End If
            gvReturns = grid
            grid.TemplateControl = Me
            grid.ApplyStyleSheetSkin(Me)
            grid.ID = "gvReturns"
            grid.AutoGenerateColumns = False
            grid.CssClass = "data-grid sales-history-grid compact-grid"
            grid.GridLines = GridLines.None
            grid.DataKeyNames = New String() {"InvoiceId"}
            grid.ShowFooter = True
            __BuildControl__control9(grid.Columns)
            Me.__PageInspector_SetTraceData(New Object() {grid, Nothing, 1708, 2169, False})
            Return grid
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control28() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "        </div>" & vbLf & "    </article>" & vbLf)
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3877, 31, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Sub __BuildControlContent2(__ctrl As Control)
            Dim header As LiteralControl = __BuildControl__control3()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(header)
            parser.AddParsedSubObject(__BuildControllblHistoryMessage())
            parser.AddParsedSubObject(__BuildControl__control4())
            parser.AddParsedSubObject(__BuildControltxtFromDate())
            parser.AddParsedSubObject(__BuildControl__control5())
            parser.AddParsedSubObject(__BuildControltxtToDate())
            parser.AddParsedSubObject(__BuildControl__control6())
            parser.AddParsedSubObject(__BuildControltxtSearch())
            parser.AddParsedSubObject(__BuildControl__control7())
            parser.AddParsedSubObject(__BuildControlbtnApplyFilters())
            parser.AddParsedSubObject(__BuildControl__control8())
            parser.AddParsedSubObject(__BuildControlgvReturns())
            parser.AddParsedSubObject(__BuildControl__control28())
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControlTree(__ctrl As salesreturns_aspx)
            __ctrl.MasterPageFile = "~/MasterPages/Site.master"
            __ctrl.MaintainScrollPositionOnPostBack = True
            Me.InitializeCulture()
            Me.AddContentTemplate("TitleContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent1)))
            Me.AddContentTemplate("MainContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent2)))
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
            Return -1880609302
        End Function

        <DebuggerNonUserCode>
        Public Overrides Sub ProcessRequest(context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
