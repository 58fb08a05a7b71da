Option Strict On
Option Explicit On


Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class inventorytransfers_aspx
    Inherits Global.InventoryTransfersPage
    Implements System.Web.SessionState.IRequiresSessionState

    Private Shared __initialized As Boolean

    Private Shared __fileDependencies As Object

    Private Shared __PageInspector_SetTraceDataMethod As System.Reflection.MethodInfo = __PageInspector_LoadHelper("SetTraceData")

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        Me.AppRelativeVirtualPath = "~/InventoryTransfers.aspx"
        If Not __initialized Then
            Dim dependencies(3) As String
            dependencies(0) = "~/InventoryTransfers.aspx"
            dependencies(1) = "~/MasterPages/Site.master"
            dependencies(2) = "~/MasterPages/Site.master.vb"
            dependencies(3) = "~/InventoryTransfers.aspx.vb"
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

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control2() As System.Web.UI.LiteralControl
        Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl("Inventory Transfers")
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 283, 19, True})
        Return literal
    End Function

    Private Shared Function __PageInspector_LoadHelper(ByVal helperName As String) As System.Reflection.MethodInfo
        Dim helperType As System.Type = System.Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=17.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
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

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlContent1(ByVal __ctrl As System.Web.UI.Control)
        Dim literal As System.Web.UI.LiteralControl = __BuildControl__control2()
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(literal)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control3() As System.Web.UI.LiteralControl
        Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbLf & "    <article class=""panel-card purchase-report-card"">" & vbLf & "        <div class=""module-header purchase-report-header"">" & vbLf & "            <div><span class=""eyebrow"">Inventory</span><h2>Inventory Transfers</h2></div>" & vbLf & "            <a href=""InventoryTransferEntry.aspx"" class=""button button-primary button-inline"">New transfer</a>" & vbLf & "        </div>" & vbLf & "        ")
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 394, 338, True})
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllblHistoryMessage() As System.Web.UI.WebControls.Label
        Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
        Dim built As System.Web.UI.WebControls.Label
        If activator IsNot Nothing Then
            built = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.Label)), System.Web.UI.WebControls.Label)
        Else
            built = New System.Web.UI.WebControls.Label()
        End If
        lblHistoryMessage = built
        built.TemplateControl = Me
        built.ApplyStyleSheetSkin(Me)
        built.ID = "lblHistoryMessage"
        built.CssClass = "status-message"
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 732, 77, False})
        Return built
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control4() As System.Web.UI.LiteralControl
        Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbLf & "        <div class=""transactions-filter-grid report-filter-grid"">" & vbLf & "            <div><label for=""txtFromDate"">From date</label>")
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 809, 126, True})
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltxtFromDate() As System.Web.UI.WebControls.TextBox
        Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
        Dim built As System.Web.UI.WebControls.TextBox
        If activator IsNot Nothing Then
            built = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.TextBox)), System.Web.UI.WebControls.TextBox)
        Else
            built = New System.Web.UI.WebControls.TextBox()
        End If
        txtFromDate = built
        built.TemplateControl = Me
        built.ApplyStyleSheetSkin(Me)
        built.ID = "txtFromDate"
        built.CssClass = "text-input"
        built.TextMode = System.Web.UI.WebControls.TextBoxMode.Date
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 935, 85, False})
        Return built
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control5() As System.Web.UI.LiteralControl
        Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl("</div>" & vbLf & "            <div><label for=""txtToDate"">To date</label>")
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1020, 62, True})
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltxtToDate() As System.Web.UI.WebControls.TextBox
        Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
        Dim built As System.Web.UI.WebControls.TextBox
        If activator IsNot Nothing Then
            built = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.TextBox)), System.Web.UI.WebControls.TextBox)
        Else
            built = New System.Web.UI.WebControls.TextBox()
        End If
        txtToDate = built
        built.TemplateControl = Me
        built.ApplyStyleSheetSkin(Me)
        built.ID = "txtToDate"
        built.CssClass = "text-input"
        built.TextMode = System.Web.UI.WebControls.TextBoxMode.Date
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 1082, 83, False})
        Return built
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control6() As System.Web.UI.LiteralControl
        Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl("</div>" & vbLf & "            <div class=""report-search-cell"">" & vbLf & "                <label for=""txtSearch"">Search</label>" & vbLf & "                <div class=""inline-search-action"">" & vbLf & "                    ")
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1165, 177, True})
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltxtSearch() As System.Web.UI.WebControls.TextBox
        Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
        Dim built As System.Web.UI.WebControls.TextBox
        If activator IsNot Nothing Then
            built = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.TextBox)), System.Web.UI.WebControls.TextBox)
        Else
            built = New System.Web.UI.WebControls.TextBox()
        End If
        txtSearch = built
        built.TemplateControl = Me
        built.ApplyStyleSheetSkin(Me)
        built.ID = "txtSearch"
        built.CssClass = "text-input"
        built.MaxLength = 200
        CType(built, System.Web.UI.IAttributeAccessor).SetAttribute("placeholder", "Transfer #, branch, or remarks")
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 1342, 128, False})
        Return built
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control7() As System.Web.UI.LiteralControl
        Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbLf & "                    ")
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1470, 21, True})
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtnApplyFilters() As System.Web.UI.WebControls.Button
        Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
        Dim built As System.Web.UI.WebControls.Button
        If activator IsNot Nothing Then
            built = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.Button)), System.Web.UI.WebControls.Button)
        Else
            built = New System.Web.UI.WebControls.Button()
        End If
        btnApplyFilters = built
        built.TemplateControl = Me
        built.ApplyStyleSheetSkin(Me)
        built.ID = "btnApplyFilters"
        built.Text = "Search"
        built.CssClass = "button button-primary button-inline"
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 1491, 111, False})
        Return built
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control8() As System.Web.UI.LiteralControl
        Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbLf & "                </div>" & vbLf & "            </div>" & vbLf & "        </div>" & vbLf & "        <div class=""grid-shell purchase-report-grid-shell security-grid-shell"">" & vbLf & "            ")
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1602, 150, True})
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control10() As System.Web.UI.WebControls.BoundField
        Dim field As System.Web.UI.WebControls.BoundField = New System.Web.UI.WebControls.BoundField()
        field.DataField = "SerialId"
        field.HeaderText = "Transfer #"
        Return field
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control11() As System.Web.UI.WebControls.BoundField
        Dim field As System.Web.UI.WebControls.BoundField = New System.Web.UI.WebControls.BoundField()
        field.DataField = "TransferDate"
        field.HeaderText = "Date"
        field.DataFormatString = "{0:dd-MMM-yyyy}"
        Return field
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control12() As System.Web.UI.WebControls.BoundField
        Dim field As System.Web.UI.WebControls.BoundField = New System.Web.UI.WebControls.BoundField()
        field.DataField = "FromBranchName"
        field.HeaderText = "From"
        Return field
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control13() As System.Web.UI.WebControls.BoundField
        Dim field As System.Web.UI.WebControls.BoundField = New System.Web.UI.WebControls.BoundField()
        field.DataField = "ToBranchName"
        field.HeaderText = "To"
        Return field
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control14() As System.Web.UI.WebControls.BoundField
        Dim field As System.Web.UI.WebControls.BoundField = New System.Web.UI.WebControls.BoundField()
        field.DataField = "TotalAmount"
        field.HeaderText = "Total"
        field.DataFormatString = "{0:N2}"
        Return field
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control15() As System.Web.UI.WebControls.BoundField
        Dim field As System.Web.UI.WebControls.BoundField = New System.Web.UI.WebControls.BoundField()
        field.DataField = "LoginName"
        field.HeaderText = "User"
        Return field
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control19() As System.Web.UI.LiteralControl
        Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl("<svg viewBox=""0 0 24 24"" focusable=""false"" aria-hidden=""true""><path d=""M3 17.25V21h3.75L17.81 9.94l-3.75-3.75zm14.71-9.04a1.003 1.003 0 0 0 0-1.42l-2.5-2.5a1.003 1.003 0 0 0-1.42 0l-1.96 1.96 3.75 3.75z""></path></svg>")
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2932, 217, True})
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control18() As System.Web.UI.WebControls.HyperLink
        Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
        Dim built As System.Web.UI.WebControls.HyperLink
        If activator IsNot Nothing Then
            built = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.HyperLink)), System.Web.UI.WebControls.HyperLink)
        Else
            built = New System.Web.UI.WebControls.HyperLink()
        End If
        built.TemplateControl = Me
        built.ApplyStyleSheetSkin(Me)
        built.ID = "lnkEditTransfer"
        built.CssClass = "icon-action icon-action-edit"
        built.ToolTip = "Edit transfer"
        Dim icon As System.Web.UI.LiteralControl = __BuildControl__control19()
        Dim parser As System.Web.UI.IParserAccessor = built
        parser.AddParsedSubObject(icon)
        AddHandler built.DataBinding, AddressOf __DataBinding__control18
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 2672, 493, False})
        Return built
    End Function

    Public Sub __DataBinding__control18(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim container As System.Web.UI.IDataItemContainer
        Dim target As System.Web.UI.WebControls.HyperLink = CType(sender, System.Web.UI.WebControls.HyperLink)
        container = CType(CObj(target.BindingContainer), System.Web.UI.IDataItemContainer)
        target.NavigateUrl = System.Convert.ToString("InventoryTransferEntry.aspx?Id=" & System.Convert.ToString(Me.Eval("TransferId"), System.Globalization.CultureInfo.InvariantCulture), System.Globalization.CultureInfo.CurrentCulture)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control17(ByVal __ctrl As System.Web.UI.Control)
        Dim link As System.Web.UI.WebControls.HyperLink = __BuildControl__control18()
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(link)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control20(ByVal __ctrl As System.Web.UI.WebControls.TableItemStyle)
        __ctrl.CssClass = "grid-col-action"
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control21(ByVal __ctrl As System.Web.UI.WebControls.TableItemStyle)
        __ctrl.CssClass = "grid-col-action"
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control16() As System.Web.UI.WebControls.TemplateField
        Dim field As System.Web.UI.WebControls.TemplateField = New System.Web.UI.WebControls.TemplateField()
        field.ItemTemplate = New System.Web.UI.CompiledBindableTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control17), Nothing)
        field.HeaderText = "Edit"
        __BuildControl__control20(field.HeaderStyle)
        __BuildControl__control21(field.ItemStyle)
        Return field
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control25() As System.Web.UI.LiteralControl
        Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl("<svg viewBox=""0 0 24 24"" focusable=""false"" aria-hidden=""true""><path d=""M6 9V3h12v6h2a2 2 0 0 1 2 2v7h-4v3H8v-3H2v-7a2 2 0 0 1 2-2zm2-4v4h8V5zm8 14v-4H8v4zm2-8a1 1 0 1 0 0 2 1 1 0 0 0 0-2z""></path></svg>")
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3634, 202, True})
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control24() As System.Web.UI.WebControls.HyperLink
        Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
        Dim built As System.Web.UI.WebControls.HyperLink
        If activator IsNot Nothing Then
            built = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.HyperLink)), System.Web.UI.WebControls.HyperLink)
        Else
            built = New System.Web.UI.WebControls.HyperLink()
        End If
        built.TemplateControl = Me
        built.ApplyStyleSheetSkin(Me)
        built.ID = "lnkPrintTransfer"
        built.CssClass = "icon-action icon-action-print"
        built.Target = "_blank"
        built.ToolTip = "Print transfer"
        Dim icon As System.Web.UI.LiteralControl = __BuildControl__control25()
        Dim parser As System.Web.UI.IParserAccessor = built
        parser.AddParsedSubObject(icon)
        AddHandler built.DataBinding, AddressOf __DataBinding__control24
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 3355, 497, False})
        Return built
    End Function

    Public Sub __DataBinding__control24(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim container As System.Web.UI.IDataItemContainer
        Dim target As System.Web.UI.WebControls.HyperLink = CType(sender, System.Web.UI.WebControls.HyperLink)
        container = CType(CObj(target.BindingContainer), System.Web.UI.IDataItemContainer)
        target.NavigateUrl = System.Convert.ToString("printInventoryTransfer.aspx?Id=" & System.Convert.ToString(Me.Eval("TransferId"), System.Globalization.CultureInfo.InvariantCulture), System.Globalization.CultureInfo.CurrentCulture)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control23(ByVal __ctrl As System.Web.UI.Control)
        Dim link As System.Web.UI.WebControls.HyperLink = __BuildControl__control24()
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(link)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control26(ByVal __ctrl As System.Web.UI.WebControls.TableItemStyle)
        __ctrl.CssClass = "grid-col-action"
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control27(ByVal __ctrl As System.Web.UI.WebControls.TableItemStyle)
        __ctrl.CssClass = "grid-col-action"
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control22() As System.Web.UI.WebControls.TemplateField
        Dim field As System.Web.UI.WebControls.TemplateField = New System.Web.UI.WebControls.TemplateField()
        field.ItemTemplate = New System.Web.UI.CompiledBindableTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control23), Nothing)
        field.HeaderText = "Print"
        __BuildControl__control26(field.HeaderStyle)
        __BuildControl__control27(field.ItemStyle)
        Return field
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control9(ByVal __ctrl As System.Web.UI.WebControls.DataControlFieldCollection)
        Dim serialField As System.Web.UI.WebControls.BoundField = __BuildControl__control10()
        __ctrl.Add(serialField)
        Dim dateField As System.Web.UI.WebControls.BoundField = __BuildControl__control11()
        __ctrl.Add(dateField)
        Dim fromField As System.Web.UI.WebControls.BoundField = __BuildControl__control12()
        __ctrl.Add(fromField)
        Dim toField As System.Web.UI.WebControls.BoundField = __BuildControl__control13()
        __ctrl.Add(toField)
        Dim totalField As System.Web.UI.WebControls.BoundField = __BuildControl__control14()
        __ctrl.Add(totalField)
        Dim userField As System.Web.UI.WebControls.BoundField = __BuildControl__control15()
        __ctrl.Add(userField)
        Dim editField As System.Web.UI.WebControls.TemplateField = __BuildControl__control16()
        __ctrl.Add(editField)
        Dim printField As System.Web.UI.WebControls.TemplateField = __BuildControl__control22()
        __ctrl.Add(printField)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlgvTransfers() As System.Web.UI.WebControls.GridView
        Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
        Dim built As System.Web.UI.WebControls.GridView
        If activator IsNot Nothing Then
            built = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.GridView)), System.Web.UI.WebControls.GridView)
        Else
            built = New System.Web.UI.WebControls.GridView()
        End If
        gvTransfers = built
        built.TemplateControl = Me
        built.ApplyStyleSheetSkin(Me)
        built.ID = "gvTransfers"
        built.AutoGenerateColumns = False
        built.CssClass = "data-grid sales-history-grid compact-grid"
        built.GridLines = System.Web.UI.WebControls.GridLines.None
        Dim keyNames(0) As String
        keyNames(0) = "TransferId"
        built.DataKeyNames = keyNames
        built.ShowFooter = True
        __BuildControl__control9(built.Columns)
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 1752, 2190, False})
        Return built
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control28() As System.Web.UI.LiteralControl
        Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbLf & "        </div>" & vbLf & "    </article>" & vbLf)
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3942, 31, True})
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlContent2(ByVal __ctrl As System.Web.UI.Control)
        Dim header As System.Web.UI.LiteralControl = __BuildControl__control3()
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(header)
        Dim historyMessage As System.Web.UI.WebControls.Label = __BuildControllblHistoryMessage()
        parser.AddParsedSubObject(historyMessage)
        Dim filterStart As System.Web.UI.LiteralControl = __BuildControl__control4()
        parser.AddParsedSubObject(filterStart)
        Dim fromDate As System.Web.UI.WebControls.TextBox = __BuildControltxtFromDate()
        parser.AddParsedSubObject(fromDate)
        Dim toDateLabel As System.Web.UI.LiteralControl = __BuildControl__control5()
        parser.AddParsedSubObject(toDateLabel)
        Dim toDate As System.Web.UI.WebControls.TextBox = __BuildControltxtToDate()
        parser.AddParsedSubObject(toDate)
        Dim searchCell As System.Web.UI.LiteralControl = __BuildControl__control6()
        parser.AddParsedSubObject(searchCell)
        Dim search As System.Web.UI.WebControls.TextBox = __BuildControltxtSearch()
        parser.AddParsedSubObject(search)
        Dim spacing As System.Web.UI.LiteralControl = __BuildControl__control7()
        parser.AddParsedSubObject(spacing)
        Dim applyFilters As System.Web.UI.WebControls.Button = __BuildControlbtnApplyFilters()
        parser.AddParsedSubObject(applyFilters)
        Dim gridStart As System.Web.UI.LiteralControl = __BuildControl__control8()
        parser.AddParsedSubObject(gridStart)
        Dim transfers As System.Web.UI.WebControls.GridView = __BuildControlgvTransfers()
        parser.AddParsedSubObject(transfers)
        Dim footer As System.Web.UI.LiteralControl = __BuildControl__control28()
        parser.AddParsedSubObject(footer)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As inventorytransfers_aspx)
        __ctrl.MasterPageFile = "~/MasterPages/Site.master"
        __ctrl.MaintainScrollPositionOnPostBack = True
        Me.InitializeCulture()
        Me.AddContentTemplate("TitleContent", New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControlContent1)))
        Me.AddContentTemplate("MainContent", New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControlContent2)))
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
        Return -1880609302
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
