Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScopeAttribute()>  _
Public Class bonuscalculation_aspx
    Inherits Global.BonusCalculationPage
    Implements System.Web.SessionState.IRequiresSessionState

    Private Shared __initialized As Boolean


    Private Shared __fileDependencies As System.Object

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Sub New()
        MyBase.New
        Me.AppRelativeVirtualPath = "~/BonusCalculation.aspx"
        If (Not (__initialized)) Then
            __fileDependencies = Me.GetWrappedFileDependencies(New String() {"~/BonusCalculation.aspx", "~/MasterPages/Site.master", "~/MasterPages/Site.master.vb", "~/BonusCalculation.aspx.vb"})
            __initialized = true
        End If
        Me.Server.ScriptTimeout = 30000000
    End Sub

    Protected Overrides ReadOnly Property SupportAutoEvents() As System.Boolean
        Get
            Dim autoEventWireup As Boolean = false
            Return autoEventWireup
        End Get
    End Property

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control2() As System.Web.UI.LiteralControl
        Dim __ctrl As System.Web.UI.LiteralControl
        __ctrl = New System.Web.UI.LiteralControl
        __ctrl.Text = "Bonus Calculation"
        __ctrl.TemplateControl = Me
        Me.__PageInspector_SetTraceData(new object() {__ctrl, Nothing, 311, 17, true})
        Return __ctrl
    End Function

    Private Shared Function __PageInspector_LoadHelper(ByVal helperName As String) As System.Reflection.MethodInfo
        Dim helperType As System.Type
        helperType = System.Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=17.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", false, false)
        If IsNothing(helperType) Then
            Return Nothing
        End If
        Return helperType.GetMethod(helperName)
    End Function

    Private Shared __PageInspector_SetTraceDataMethod As System.Reflection.MethodInfo = __PageInspector_LoadHelper("SetTraceData")

    Private Sub __PageInspector_SetTraceData(ByVal parameters As Object())
        If (Not (__PageInspector_SetTraceDataMethod) Is Nothing) Then
            __PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
        End If
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Sub __BuildControlBonusCalcTitle(ByVal __ctrl As System.Web.UI.Control)
        Dim __ctrl1 As Global.System.Web.UI.LiteralControl
        __ctrl1 = Me.__BuildControl__control2
        Dim __parser As Global.System.Web.UI.IParserAccessor
        __parser = CType(__ctrl,Global.System.Web.UI.IParserAccessor)
        __parser.AddParsedSubObject(__ctrl1)
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control3() As System.Web.UI.LiteralControl
        Dim __ctrl As System.Web.UI.LiteralControl
        __ctrl = New System.Web.UI.LiteralControl
        __ctrl.Text = vbLf & "    <section class=""panel-card history-shell"">" & vbLf & "        <div clas"& _ 
            "s=""panel-card-header"">" & vbLf & "            <div>" & vbLf & "                <span cl"& _ 
            "ass=""section-kicker"">Bonus</span>" & vbLf & "                <h2>Bonus Calculation</h2>" & vbLf & "                <p>Run or recalculate salesman bonus for the selected period without affectin"& _
            "g invoice posting.</p>" & vbLf & "            </div>" & vbLf & "            <div class="""& _ 
            "security-actions report-print-actions"">" & vbLf & "                <a href=""javascript:w"& _ 
            "indow.print();"" class=""button button-secondary button-inline"">Print</a>" & vbLf & "          "& _ 
            "  </div>" & vbLf & "        </div>" & vbLf & "        "
        __ctrl.TemplateControl = Me
        Me.__PageInspector_SetTraceData(new object() {__ctrl, Nothing, 425, 557, true})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControllblMessage() As Global.System.Web.UI.WebControls.Label
        Dim __ctrl As Global.System.Web.UI.WebControls.Label
        If (Not (HttpRuntime.WebObjectActivator) Is Nothing) Then
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Global.System.Web.UI.WebControls.Label)),Global.System.Web.UI.WebControls.Label)
        Else
            __ctrl = New Global.System.Web.UI.WebControls.Label
        End If
        Me.lblMessage = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "lblMessage"
        __ctrl.CssClass = "status-message"
        Me.__PageInspector_SetTraceData(new object() {__ctrl, Nothing, 982, 70, false})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control4() As System.Web.UI.LiteralControl
        Dim __ctrl As System.Web.UI.LiteralControl
        __ctrl = New System.Web.UI.LiteralControl
        __ctrl.Text = vbLf & "        <div class=""dashboard-kpi-strip report-kpi-strip"">" & vbLf & "          "& _ 
            "  <article class=""panel-card"">" & vbLf & "                <span class=""panel-label"">Cu"& _ 
            "rrent calculation</span>" & vbLf & "                <strong class=""metric-value"">"
        __ctrl.TemplateControl = Me
        Me.__PageInspector_SetTraceData(new object() {__ctrl, Nothing, 1052, 215, true})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControllitCalculationId() As Global.System.Web.UI.WebControls.Literal
        Dim __ctrl As Global.System.Web.UI.WebControls.Literal
        If (Not (HttpRuntime.WebObjectActivator) Is Nothing) Then
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Global.System.Web.UI.WebControls.Literal)),Global.System.Web.UI.WebControls.Literal)
        Else
            __ctrl = New Global.System.Web.UI.WebControls.Literal
        End If
        Me.litCalculationId = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ID = "litCalculationId"
        Me.__PageInspector_SetTraceData(new object() {__ctrl, Nothing, 1267, 52, false})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control5() As System.Web.UI.LiteralControl
        Dim __ctrl As System.Web.UI.LiteralControl
        __ctrl = New System.Web.UI.LiteralControl
        __ctrl.Text = "</strong>" & vbLf & "                <span class=""muted"">"
        __ctrl.TemplateControl = Me
        Me.__PageInspector_SetTraceData(new object() {__ctrl, Nothing, 1319, 46, true})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControllitCalculationMeta() As Global.System.Web.UI.WebControls.Literal
        Dim __ctrl As Global.System.Web.UI.WebControls.Literal
        If (Not (HttpRuntime.WebObjectActivator) Is Nothing) Then
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Global.System.Web.UI.WebControls.Literal)),Global.System.Web.UI.WebControls.Literal)
        Else
            __ctrl = New Global.System.Web.UI.WebControls.Literal
        End If
        Me.litCalculationMeta = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ID = "litCalculationMeta"
        Me.__PageInspector_SetTraceData(new object() {__ctrl, Nothing, 1365, 54, false})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control6() As System.Web.UI.LiteralControl
        Dim __ctrl As System.Web.UI.LiteralControl
        __ctrl = New System.Web.UI.LiteralControl
        __ctrl.Text = "</span>" & vbLf & "            </article>" & vbLf & "            <article class="""& _ 
            "panel-card"">" & vbLf & "                <span class=""panel-label"">Salesmen</span>" & vbLf & "                <strong class=""metric-value"">"
        __ctrl.TemplateControl = Me
        Me.__PageInspector_SetTraceData(new object() {__ctrl, Nothing, 1419, 175, true})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControllitSalesmanCount() As Global.System.Web.UI.WebControls.Literal
        Dim __ctrl As Global.System.Web.UI.WebControls.Literal
        If (Not (HttpRuntime.WebObjectActivator) Is Nothing) Then
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Global.System.Web.UI.WebControls.Literal)),Global.System.Web.UI.WebControls.Literal)
        Else
            __ctrl = New Global.System.Web.UI.WebControls.Literal
        End If
        Me.litSalesmanCount = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ID = "litSalesmanCount"
        Me.__PageInspector_SetTraceData(new object() {__ctrl, Nothing, 1594, 52, false})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control7() As System.Web.UI.LiteralControl
        Dim __ctrl As System.Web.UI.LiteralControl
        __ctrl = New System.Web.UI.LiteralControl
        __ctrl.Text = "</strong>" & vbLf & "                <span class=""muted"">Included in current snaps"& _ 
            "hot</span>" & vbLf & "            </article>" & vbLf & "            <article class="""& _ 
            "panel-card"">" & vbLf & "                <span class=""panel-label"">Net bonus</span>" & vbLf & "  "& _ 
            "              <strong class=""metric-value"">"
        __ctrl.TemplateControl = Me
        Me.__PageInspector_SetTraceData(new object() {__ctrl, Nothing, 1646, 250, true})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControllitNetBonusTotal() As Global.System.Web.UI.WebControls.Literal
        Dim __ctrl As Global.System.Web.UI.WebControls.Literal
        If (Not (HttpRuntime.WebObjectActivator) Is Nothing) Then
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Global.System.Web.UI.WebControls.Literal)),Global.System.Web.UI.WebControls.Literal)
        Else
            __ctrl = New Global.System.Web.UI.WebControls.Literal
        End If
        Me.litNetBonusTotal = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ID = "litNetBonusTotal"
        Me.__PageInspector_SetTraceData(new object() {__ctrl, Nothing, 1896, 52, false})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control8() As System.Web.UI.LiteralControl
        Dim __ctrl As System.Web.UI.LiteralControl
        __ctrl = New System.Web.UI.LiteralControl
        __ctrl.Text = "</strong>" & vbLf & "                <span class=""muted"">After return deductions</"& _ 
            "span>" & vbLf & "            </article>" & vbLf & "        </div>" & vbLf & "        <d"& _ 
            "iv class=""transactions-filter-grid"">" & vbLf & "            <div><label for=""ddlPeriod"& _ 
            "Type"">Period type</label>"
        __ctrl.TemplateControl = Me
        Me.__PageInspector_SetTraceData(new object() {__ctrl, Nothing, 1948, 225, true})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControlddlPeriodType() As Global.System.Web.UI.WebControls.DropDownList
        Dim __ctrl As Global.System.Web.UI.WebControls.DropDownList
        If (Not (HttpRuntime.WebObjectActivator) Is Nothing) Then
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Global.System.Web.UI.WebControls.DropDownList)),Global.System.Web.UI.WebControls.DropDownList)
        Else
            __ctrl = New Global.System.Web.UI.WebControls.DropDownList
        End If
        Me.ddlPeriodType = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "ddlPeriodType"
        __ctrl.CssClass = "text-input"
        Me.__PageInspector_SetTraceData(new object() {__ctrl, Nothing, 2173, 76, false})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control9() As System.Web.UI.LiteralControl
        Dim __ctrl As System.Web.UI.LiteralControl
        __ctrl = New System.Web.UI.LiteralControl
        __ctrl.Text = "</div>" & vbLf & "            <div><label for=""txtFromDate"">From date</label>"
        __ctrl.TemplateControl = Me
        Me.__PageInspector_SetTraceData(new object() {__ctrl, Nothing, 2249, 66, true})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControltxtFromDate() As Global.System.Web.UI.WebControls.TextBox
        Dim __ctrl As Global.System.Web.UI.WebControls.TextBox
        If (Not (HttpRuntime.WebObjectActivator) Is Nothing) Then
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Global.System.Web.UI.WebControls.TextBox)),Global.System.Web.UI.WebControls.TextBox)
        Else
            __ctrl = New Global.System.Web.UI.WebControls.TextBox
        End If
        Me.txtFromDate = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "txtFromDate"
        __ctrl.TextMode = Global.System.Web.UI.WebControls.TextBoxMode.Date
        __ctrl.CssClass = "text-input"
        Me.__PageInspector_SetTraceData(new object() {__ctrl, Nothing, 2315, 85, false})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control10() As System.Web.UI.LiteralControl
        Dim __ctrl As System.Web.UI.LiteralControl
        __ctrl = New System.Web.UI.LiteralControl
        __ctrl.Text = "</div>" & vbLf & "            <div><label for=""txtToDate"">To date</label>"
        __ctrl.TemplateControl = Me
        Me.__PageInspector_SetTraceData(new object() {__ctrl, Nothing, 2400, 62, true})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControltxtToDate() As Global.System.Web.UI.WebControls.TextBox
        Dim __ctrl As Global.System.Web.UI.WebControls.TextBox
        If (Not (HttpRuntime.WebObjectActivator) Is Nothing) Then
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Global.System.Web.UI.WebControls.TextBox)),Global.System.Web.UI.WebControls.TextBox)
        Else
            __ctrl = New Global.System.Web.UI.WebControls.TextBox
        End If
        Me.txtToDate = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "txtToDate"
        __ctrl.TextMode = Global.System.Web.UI.WebControls.TextBoxMode.Date
        __ctrl.CssClass = "text-input"
        Me.__PageInspector_SetTraceData(new object() {__ctrl, Nothing, 2462, 83, false})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control11() As System.Web.UI.LiteralControl
        Dim __ctrl As System.Web.UI.LiteralControl
        __ctrl = New System.Web.UI.LiteralControl
        __ctrl.Text = "</div>" & vbLf & "            <div><label for=""ddlSalesPerson"">Salesman</label"& _ 
            ">"
        __ctrl.TemplateControl = Me
        Me.__PageInspector_SetTraceData(new object() {__ctrl, Nothing, 2545, 68, true})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControlddlSalesPerson() As Global.System.Web.UI.WebControls.DropDownList
        Dim __ctrl As Global.System.Web.UI.WebControls.DropDownList
        If (Not (HttpRuntime.WebObjectActivator) Is Nothing) Then
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Global.System.Web.UI.WebControls.DropDownList)),Global.System.Web.UI.WebControls.DropDownList)
        Else
            __ctrl = New Global.System.Web.UI.WebControls.DropDownList
        End If
        Me.ddlSalesPerson = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "ddlSalesPerson"
        __ctrl.CssClass = "text-input"
        Me.__PageInspector_SetTraceData(new object() {__ctrl, Nothing, 2613, 77, false})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control12() As System.Web.UI.LiteralControl
        Dim __ctrl As System.Web.UI.LiteralControl
        __ctrl = New System.Web.UI.LiteralControl
        __ctrl.Text = "</div>" & vbLf & "            <div><label for=""txtRemarks"">Remarks</label>"
        __ctrl.TemplateControl = Me
        Me.__PageInspector_SetTraceData(new object() {__ctrl, Nothing, 2690, 63, true})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControltxtRemarks() As Global.System.Web.UI.WebControls.TextBox
        Dim __ctrl As Global.System.Web.UI.WebControls.TextBox
        If (Not (HttpRuntime.WebObjectActivator) Is Nothing) Then
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Global.System.Web.UI.WebControls.TextBox)),Global.System.Web.UI.WebControls.TextBox)
        Else
            __ctrl = New Global.System.Web.UI.WebControls.TextBox
        End If
        Me.txtRemarks = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "txtRemarks"
        __ctrl.CssClass = "text-input"
        Me.__PageInspector_SetTraceData(new object() {__ctrl, Nothing, 2753, 68, false})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control13() As System.Web.UI.LiteralControl
        Dim __ctrl As System.Web.UI.LiteralControl
        __ctrl = New System.Web.UI.LiteralControl
        __ctrl.Text = "</div>" & vbLf & "            <div class=""align-end filter-action-inline"">" & vbLf & _ 
            "                "
        __ctrl.TemplateControl = Me
        Me.__PageInspector_SetTraceData(new object() {__ctrl, Nothing, 2821, 80, true})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControlbtnRun() As Global.System.Web.UI.WebControls.Button
        Dim __ctrl As Global.System.Web.UI.WebControls.Button
        If (Not (HttpRuntime.WebObjectActivator) Is Nothing) Then
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Global.System.Web.UI.WebControls.Button)),Global.System.Web.UI.WebControls.Button)
        Else
            __ctrl = New Global.System.Web.UI.WebControls.Button
        End If
        Me.btnRun = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "btnRun"
        __ctrl.Text = "Run Calculation"
        __ctrl.CssClass = "button button-primary button-inline"
        Me.__PageInspector_SetTraceData(new object() {__ctrl, Nothing, 2901, 111, false})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control14() As System.Web.UI.LiteralControl
        Dim __ctrl As System.Web.UI.LiteralControl
        __ctrl = New System.Web.UI.LiteralControl
        __ctrl.Text = vbLf & "                "
        __ctrl.TemplateControl = Me
        Me.__PageInspector_SetTraceData(new object() {__ctrl, Nothing, 3012, 17, true})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControlbtnLoad() As Global.System.Web.UI.WebControls.Button
        Dim __ctrl As Global.System.Web.UI.WebControls.Button
        If (Not (HttpRuntime.WebObjectActivator) Is Nothing) Then
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Global.System.Web.UI.WebControls.Button)),Global.System.Web.UI.WebControls.Button)
        Else
            __ctrl = New Global.System.Web.UI.WebControls.Button
        End If
        Me.btnLoad = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "btnLoad"
        __ctrl.Text = "Load Current"
        __ctrl.CssClass = "button button-secondary button-inline"
        __ctrl.CausesValidation = false
        Me.__PageInspector_SetTraceData(new object() {__ctrl, Nothing, 3029, 136, false})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control15() As System.Web.UI.LiteralControl
        Dim __ctrl As System.Web.UI.LiteralControl
        __ctrl = New System.Web.UI.LiteralControl
        __ctrl.Text = vbLf & "            </div>" & vbLf & "        </div>" & vbLf & "        <div "& _ 
            "class=""history-grid-shell"">" & vbLf & "            "
        __ctrl.TemplateControl = Me
        Me.__PageInspector_SetTraceData(new object() {__ctrl, Nothing, 3165, 88, true})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control17() As Global.System.Web.UI.WebControls.BoundField
        Dim __ctrl As Global.System.Web.UI.WebControls.BoundField
        __ctrl = New Global.System.Web.UI.WebControls.BoundField
        __ctrl.DataField = "SalesPersonName"
        __ctrl.HeaderText = "Salesman"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control18() As Global.System.Web.UI.WebControls.BoundField
        Dim __ctrl As Global.System.Web.UI.WebControls.BoundField
        __ctrl = New Global.System.Web.UI.WebControls.BoundField
        __ctrl.DataField = "TotalSales"
        __ctrl.HeaderText = "Total Sales"
        __ctrl.DataFormatString = "{0:N2}"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control19() As Global.System.Web.UI.WebControls.BoundField
        Dim __ctrl As Global.System.Web.UI.WebControls.BoundField
        __ctrl = New Global.System.Web.UI.WebControls.BoundField
        __ctrl.DataField = "TotalInvoices"
        __ctrl.HeaderText = "Invoices"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control20() As Global.System.Web.UI.WebControls.BoundField
        Dim __ctrl As Global.System.Web.UI.WebControls.BoundField
        __ctrl = New Global.System.Web.UI.WebControls.BoundField
        __ctrl.DataField = "ReturnsAmount"
        __ctrl.HeaderText = "Returns"
        __ctrl.DataFormatString = "{0:N2}"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control21() As Global.System.Web.UI.WebControls.BoundField
        Dim __ctrl As Global.System.Web.UI.WebControls.BoundField
        __ctrl = New Global.System.Web.UI.WebControls.BoundField
        __ctrl.DataField = "AdjustedSales"
        __ctrl.HeaderText = "Adjusted Sales"
        __ctrl.DataFormatString = "{0:N2}"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control22() As Global.System.Web.UI.WebControls.BoundField
        Dim __ctrl As Global.System.Web.UI.WebControls.BoundField
        __ctrl = New Global.System.Web.UI.WebControls.BoundField
        __ctrl.DataField = "TargetAmount"
        __ctrl.HeaderText = "Target"
        __ctrl.DataFormatString = "{0:N2}"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control23() As Global.System.Web.UI.WebControls.BoundField
        Dim __ctrl As Global.System.Web.UI.WebControls.BoundField
        __ctrl = New Global.System.Web.UI.WebControls.BoundField
        __ctrl.DataField = "AchievedPercent"
        __ctrl.HeaderText = "Achieved %"
        __ctrl.DataFormatString = "{0:N2}"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control24() As Global.System.Web.UI.WebControls.BoundField
        Dim __ctrl As Global.System.Web.UI.WebControls.BoundField
        __ctrl = New Global.System.Web.UI.WebControls.BoundField
        __ctrl.DataField = "AppliedRule"
        __ctrl.HeaderText = "Applied Rule"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control25() As Global.System.Web.UI.WebControls.BoundField
        Dim __ctrl As Global.System.Web.UI.WebControls.BoundField
        __ctrl = New Global.System.Web.UI.WebControls.BoundField
        __ctrl.DataField = "GrossBonus"
        __ctrl.HeaderText = "Gross Bonus"
        __ctrl.DataFormatString = "{0:N2}"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control26() As Global.System.Web.UI.WebControls.BoundField
        Dim __ctrl As Global.System.Web.UI.WebControls.BoundField
        __ctrl = New Global.System.Web.UI.WebControls.BoundField
        __ctrl.DataField = "ReturnDeduction"
        __ctrl.HeaderText = "Return Deduction"
        __ctrl.DataFormatString = "{0:N2}"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control27() As Global.System.Web.UI.WebControls.BoundField
        Dim __ctrl As Global.System.Web.UI.WebControls.BoundField
        __ctrl = New Global.System.Web.UI.WebControls.BoundField
        __ctrl.DataField = "NetBonus"
        __ctrl.HeaderText = "Net Bonus"
        __ctrl.DataFormatString = "{0:N2}"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control28() As Global.System.Web.UI.WebControls.BoundField
        Dim __ctrl As Global.System.Web.UI.WebControls.BoundField
        __ctrl = New Global.System.Web.UI.WebControls.BoundField
        __ctrl.DataField = "PaidAmount"
        __ctrl.HeaderText = "Paid"
        __ctrl.DataFormatString = "{0:N2}"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control29() As Global.System.Web.UI.WebControls.BoundField
        Dim __ctrl As Global.System.Web.UI.WebControls.BoundField
        __ctrl = New Global.System.Web.UI.WebControls.BoundField
        __ctrl.DataField = "PendingAmount"
        __ctrl.HeaderText = "Pending"
        __ctrl.DataFormatString = "{0:N2}"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Sub __BuildControl__control16(ByVal __ctrl As Global.System.Web.UI.WebControls.DataControlFieldCollection)
        Dim __ctrl1 As Global.System.Web.UI.WebControls.BoundField
        __ctrl1 = Me.__BuildControl__control17
        __ctrl.Add(__ctrl1)
        Dim __ctrl2 As Global.System.Web.UI.WebControls.BoundField
        __ctrl2 = Me.__BuildControl__control18
        __ctrl.Add(__ctrl2)
        Dim __ctrl3 As Global.System.Web.UI.WebControls.BoundField
        __ctrl3 = Me.__BuildControl__control19
        __ctrl.Add(__ctrl3)
        Dim __ctrl4 As Global.System.Web.UI.WebControls.BoundField
        __ctrl4 = Me.__BuildControl__control20
        __ctrl.Add(__ctrl4)
        Dim __ctrl5 As Global.System.Web.UI.WebControls.BoundField
        __ctrl5 = Me.__BuildControl__control21
        __ctrl.Add(__ctrl5)
        Dim __ctrl6 As Global.System.Web.UI.WebControls.BoundField
        __ctrl6 = Me.__BuildControl__control22
        __ctrl.Add(__ctrl6)
        Dim __ctrl7 As Global.System.Web.UI.WebControls.BoundField
        __ctrl7 = Me.__BuildControl__control23
        __ctrl.Add(__ctrl7)
        Dim __ctrl8 As Global.System.Web.UI.WebControls.BoundField
        __ctrl8 = Me.__BuildControl__control24
        __ctrl.Add(__ctrl8)
        Dim __ctrl9 As Global.System.Web.UI.WebControls.BoundField
        __ctrl9 = Me.__BuildControl__control25
        __ctrl.Add(__ctrl9)
        Dim __ctrl10 As Global.System.Web.UI.WebControls.BoundField
        __ctrl10 = Me.__BuildControl__control26
        __ctrl.Add(__ctrl10)
        Dim __ctrl11 As Global.System.Web.UI.WebControls.BoundField
        __ctrl11 = Me.__BuildControl__control27
        __ctrl.Add(__ctrl11)
        Dim __ctrl12 As Global.System.Web.UI.WebControls.BoundField
        __ctrl12 = Me.__BuildControl__control28
        __ctrl.Add(__ctrl12)
        Dim __ctrl13 As Global.System.Web.UI.WebControls.BoundField
        __ctrl13 = Me.__BuildControl__control29
        __ctrl.Add(__ctrl13)
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControlgvSummary() As Global.System.Web.UI.WebControls.GridView
        Dim __ctrl As Global.System.Web.UI.WebControls.GridView
        If (Not (HttpRuntime.WebObjectActivator) Is Nothing) Then
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Global.System.Web.UI.WebControls.GridView)),Global.System.Web.UI.WebControls.GridView)
        Else
            __ctrl = New Global.System.Web.UI.WebControls.GridView
        End If
        Me.gvSummary = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "gvSummary"
        __ctrl.AutoGenerateColumns = false
        __ctrl.CssClass = "data-grid history-grid compact-grid"
        __ctrl.GridLines = Global.System.Web.UI.WebControls.GridLines.None
        __ctrl.ShowFooter = true
        __ctrl.EmptyDataText = "No bonus calculation loaded."
        Me.__BuildControl__control16(__ctrl.Columns)
        Me.__PageInspector_SetTraceData(new object() {__ctrl, Nothing, 3253, 1679, false})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control30() As System.Web.UI.LiteralControl
        Dim __ctrl As System.Web.UI.LiteralControl
        __ctrl = New System.Web.UI.LiteralControl
        __ctrl.Text = vbLf & "        </div>" & vbLf & "        <div class=""history-grid-shell"">" & vbLf & "            "
        __ctrl.TemplateControl = Me
        Me.__PageInspector_SetTraceData(new object() {__ctrl, Nothing, 4932, 69, true})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control32() As Global.System.Web.UI.WebControls.BoundField
        Dim __ctrl As Global.System.Web.UI.WebControls.BoundField
        __ctrl = New Global.System.Web.UI.WebControls.BoundField
        __ctrl.DataField = "EntryDate"
        __ctrl.HeaderText = "Date"
        __ctrl.DataFormatString = "{0:MM/dd/yyyy HH:mm}"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control33() As Global.System.Web.UI.WebControls.BoundField
        Dim __ctrl As Global.System.Web.UI.WebControls.BoundField
        __ctrl = New Global.System.Web.UI.WebControls.BoundField
        __ctrl.DataField = "EntryType"
        __ctrl.HeaderText = "Type"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control34() As Global.System.Web.UI.WebControls.BoundField
        Dim __ctrl As Global.System.Web.UI.WebControls.BoundField
        __ctrl = New Global.System.Web.UI.WebControls.BoundField
        __ctrl.DataField = "SourceSerialId"
        __ctrl.HeaderText = "Document #"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control35() As Global.System.Web.UI.WebControls.BoundField
        Dim __ctrl As Global.System.Web.UI.WebControls.BoundField
        __ctrl = New Global.System.Web.UI.WebControls.BoundField
        __ctrl.DataField = "SourceAmount"
        __ctrl.HeaderText = "Amount"
        __ctrl.DataFormatString = "{0:N2}"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control36() As Global.System.Web.UI.WebControls.BoundField
        Dim __ctrl As Global.System.Web.UI.WebControls.BoundField
        __ctrl = New Global.System.Web.UI.WebControls.BoundField
        __ctrl.DataField = "BonusAmount"
        __ctrl.HeaderText = "Bonus"
        __ctrl.DataFormatString = "{0:N2}"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control37() As Global.System.Web.UI.WebControls.BoundField
        Dim __ctrl As Global.System.Web.UI.WebControls.BoundField
        __ctrl = New Global.System.Web.UI.WebControls.BoundField
        __ctrl.DataField = "ReturnDeductionAmount"
        __ctrl.HeaderText = "Deduction"
        __ctrl.DataFormatString = "{0:N2}"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control38() As Global.System.Web.UI.WebControls.BoundField
        Dim __ctrl As Global.System.Web.UI.WebControls.BoundField
        __ctrl = New Global.System.Web.UI.WebControls.BoundField
        __ctrl.DataField = "NetAmount"
        __ctrl.HeaderText = "Net"
        __ctrl.DataFormatString = "{0:N2}"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control39() As Global.System.Web.UI.WebControls.BoundField
        Dim __ctrl As Global.System.Web.UI.WebControls.BoundField
        __ctrl = New Global.System.Web.UI.WebControls.BoundField
        __ctrl.DataField = "RuleName"
        __ctrl.HeaderText = "Rule"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control40() As Global.System.Web.UI.WebControls.BoundField
        Dim __ctrl As Global.System.Web.UI.WebControls.BoundField
        __ctrl = New Global.System.Web.UI.WebControls.BoundField
        __ctrl.DataField = "DetailText"
        __ctrl.HeaderText = "Detail"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Sub __BuildControl__control31(ByVal __ctrl As Global.System.Web.UI.WebControls.DataControlFieldCollection)
        Dim __ctrl1 As Global.System.Web.UI.WebControls.BoundField
        __ctrl1 = Me.__BuildControl__control32
        __ctrl.Add(__ctrl1)
        Dim __ctrl2 As Global.System.Web.UI.WebControls.BoundField
        __ctrl2 = Me.__BuildControl__control33
        __ctrl.Add(__ctrl2)
        Dim __ctrl3 As Global.System.Web.UI.WebControls.BoundField
        __ctrl3 = Me.__BuildControl__control34
        __ctrl.Add(__ctrl3)
        Dim __ctrl4 As Global.System.Web.UI.WebControls.BoundField
        __ctrl4 = Me.__BuildControl__control35
        __ctrl.Add(__ctrl4)
        Dim __ctrl5 As Global.System.Web.UI.WebControls.BoundField
        __ctrl5 = Me.__BuildControl__control36
        __ctrl.Add(__ctrl5)
        Dim __ctrl6 As Global.System.Web.UI.WebControls.BoundField
        __ctrl6 = Me.__BuildControl__control37
        __ctrl.Add(__ctrl6)
        Dim __ctrl7 As Global.System.Web.UI.WebControls.BoundField
        __ctrl7 = Me.__BuildControl__control38
        __ctrl.Add(__ctrl7)
        Dim __ctrl8 As Global.System.Web.UI.WebControls.BoundField
        __ctrl8 = Me.__BuildControl__control39
        __ctrl.Add(__ctrl8)
        Dim __ctrl9 As Global.System.Web.UI.WebControls.BoundField
        __ctrl9 = Me.__BuildControl__control40
        __ctrl.Add(__ctrl9)
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControlgvDetails() As Global.System.Web.UI.WebControls.GridView
        Dim __ctrl As Global.System.Web.UI.WebControls.GridView
        If (Not (HttpRuntime.WebObjectActivator) Is Nothing) Then
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Global.System.Web.UI.WebControls.GridView)),Global.System.Web.UI.WebControls.GridView)
        Else
            __ctrl = New Global.System.Web.UI.WebControls.GridView
        End If
        Me.gvDetails = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "gvDetails"
        __ctrl.AutoGenerateColumns = false
        __ctrl.CssClass = "data-grid history-grid compact-grid"
        __ctrl.GridLines = Global.System.Web.UI.WebControls.GridLines.None
        __ctrl.ShowFooter = true
        __ctrl.EmptyDataText = "No invoice-level bonus detail found."
        Me.__BuildControl__control31(__ctrl.Columns)
        Me.__PageInspector_SetTraceData(new object() {__ctrl, Nothing, 5001, 1180, false})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control41() As System.Web.UI.LiteralControl
        Dim __ctrl As System.Web.UI.LiteralControl
        __ctrl = New System.Web.UI.LiteralControl
        __ctrl.Text = vbLf & "        </div>" & vbLf & "        <div class=""history-grid-shell"">" & vbLf & "            "
        __ctrl.TemplateControl = Me
        Me.__PageInspector_SetTraceData(new object() {__ctrl, Nothing, 6181, 69, true})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control43() As Global.System.Web.UI.WebControls.BoundField
        Dim __ctrl As Global.System.Web.UI.WebControls.BoundField
        __ctrl = New Global.System.Web.UI.WebControls.BoundField
        __ctrl.DataField = "CalculationId"
        __ctrl.HeaderText = "Calc #"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control44() As Global.System.Web.UI.WebControls.BoundField
        Dim __ctrl As Global.System.Web.UI.WebControls.BoundField
        __ctrl = New Global.System.Web.UI.WebControls.BoundField
        __ctrl.DataField = "PeriodType"
        __ctrl.HeaderText = "Period"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control45() As Global.System.Web.UI.WebControls.BoundField
        Dim __ctrl As Global.System.Web.UI.WebControls.BoundField
        __ctrl = New Global.System.Web.UI.WebControls.BoundField
        __ctrl.DataField = "PeriodStart"
        __ctrl.HeaderText = "From"
        __ctrl.DataFormatString = "{0:MM/dd/yyyy}"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control46() As Global.System.Web.UI.WebControls.BoundField
        Dim __ctrl As Global.System.Web.UI.WebControls.BoundField
        __ctrl = New Global.System.Web.UI.WebControls.BoundField
        __ctrl.DataField = "PeriodEnd"
        __ctrl.HeaderText = "To"
        __ctrl.DataFormatString = "{0:MM/dd/yyyy}"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control47() As Global.System.Web.UI.WebControls.BoundField
        Dim __ctrl As Global.System.Web.UI.WebControls.BoundField
        __ctrl = New Global.System.Web.UI.WebControls.BoundField
        __ctrl.DataField = "RequestedSalesPersonName"
        __ctrl.HeaderText = "Salesman"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control48() As Global.System.Web.UI.WebControls.CheckBoxField
        Dim __ctrl As Global.System.Web.UI.WebControls.CheckBoxField
        __ctrl = New Global.System.Web.UI.WebControls.CheckBoxField
        __ctrl.DataField = "IsCurrent"
        __ctrl.HeaderText = "Current"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control49() As Global.System.Web.UI.WebControls.BoundField
        Dim __ctrl As Global.System.Web.UI.WebControls.BoundField
        __ctrl = New Global.System.Web.UI.WebControls.BoundField
        __ctrl.DataField = "CreatedByName"
        __ctrl.HeaderText = "Created By"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control50() As Global.System.Web.UI.WebControls.BoundField
        Dim __ctrl As Global.System.Web.UI.WebControls.BoundField
        __ctrl = New Global.System.Web.UI.WebControls.BoundField
        __ctrl.DataField = "CreatedOn"
        __ctrl.HeaderText = "Created On"
        __ctrl.DataFormatString = "{0:MM/dd/yyyy HH:mm}"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control51() As Global.System.Web.UI.WebControls.BoundField
        Dim __ctrl As Global.System.Web.UI.WebControls.BoundField
        __ctrl = New Global.System.Web.UI.WebControls.BoundField
        __ctrl.DataField = "Remarks"
        __ctrl.HeaderText = "Remarks"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Sub __BuildControl__control42(ByVal __ctrl As Global.System.Web.UI.WebControls.DataControlFieldCollection)
        Dim __ctrl1 As Global.System.Web.UI.WebControls.BoundField
        __ctrl1 = Me.__BuildControl__control43
        __ctrl.Add(__ctrl1)
        Dim __ctrl2 As Global.System.Web.UI.WebControls.BoundField
        __ctrl2 = Me.__BuildControl__control44
        __ctrl.Add(__ctrl2)
        Dim __ctrl3 As Global.System.Web.UI.WebControls.BoundField
        __ctrl3 = Me.__BuildControl__control45
        __ctrl.Add(__ctrl3)
        Dim __ctrl4 As Global.System.Web.UI.WebControls.BoundField
        __ctrl4 = Me.__BuildControl__control46
        __ctrl.Add(__ctrl4)
        Dim __ctrl5 As Global.System.Web.UI.WebControls.BoundField
        __ctrl5 = Me.__BuildControl__control47
        __ctrl.Add(__ctrl5)
        Dim __ctrl6 As Global.System.Web.UI.WebControls.CheckBoxField
        __ctrl6 = Me.__BuildControl__control48
        __ctrl.Add(__ctrl6)
        Dim __ctrl7 As Global.System.Web.UI.WebControls.BoundField
        __ctrl7 = Me.__BuildControl__control49
        __ctrl.Add(__ctrl7)
        Dim __ctrl8 As Global.System.Web.UI.WebControls.BoundField
        __ctrl8 = Me.__BuildControl__control50
        __ctrl.Add(__ctrl8)
        Dim __ctrl9 As Global.System.Web.UI.WebControls.BoundField
        __ctrl9 = Me.__BuildControl__control51
        __ctrl.Add(__ctrl9)
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControlgvHistory() As Global.System.Web.UI.WebControls.GridView
        Dim __ctrl As Global.System.Web.UI.WebControls.GridView
        If (Not (HttpRuntime.WebObjectActivator) Is Nothing) Then
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Global.System.Web.UI.WebControls.GridView)),Global.System.Web.UI.WebControls.GridView)
        Else
            __ctrl = New Global.System.Web.UI.WebControls.GridView
        End If
        Me.gvHistory = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "gvHistory"
        __ctrl.AutoGenerateColumns = false
        __ctrl.CssClass = "data-grid history-grid compact-grid"
        __ctrl.GridLines = Global.System.Web.UI.WebControls.GridLines.None
        __ctrl.EmptyDataText = "No calculation history found."
        Me.__BuildControl__control42(__ctrl.Columns)
        Me.__PageInspector_SetTraceData(new object() {__ctrl, Nothing, 6250, 1133, false})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control52() As System.Web.UI.LiteralControl
        Dim __ctrl As System.Web.UI.LiteralControl
        __ctrl = New System.Web.UI.LiteralControl
        __ctrl.Text = vbLf & "        </div>" & vbLf & "    </section>" & vbLf
        __ctrl.TemplateControl = Me
        Me.__PageInspector_SetTraceData(new object() {__ctrl, Nothing, 7383, 31, true})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Sub __BuildControlBonusCalcMain(ByVal __ctrl As Global.System.Web.UI.Control)
        Dim __parser As Global.System.Web.UI.IParserAccessor
        __parser = CType(__ctrl,Global.System.Web.UI.IParserAccessor)
        Dim header As Global.System.Web.UI.LiteralControl
        header = Me.__BuildControl__control3
        __parser.AddParsedSubObject(header)
        Dim message As Global.System.Web.UI.WebControls.Label
        message = Me.__BuildControllblMessage
        __parser.AddParsedSubObject(message)
        Dim kpiStrip As Global.System.Web.UI.LiteralControl
        kpiStrip = Me.__BuildControl__control4
        __parser.AddParsedSubObject(kpiStrip)
        Dim litId As Global.System.Web.UI.WebControls.Literal
        litId = Me.__BuildControllitCalculationId
        __parser.AddParsedSubObject(litId)
        Dim c5 As Global.System.Web.UI.LiteralControl
        c5 = Me.__BuildControl__control5
        __parser.AddParsedSubObject(c5)
        Dim litMeta As Global.System.Web.UI.WebControls.Literal
        litMeta = Me.__BuildControllitCalculationMeta
        __parser.AddParsedSubObject(litMeta)
        Dim c6 As Global.System.Web.UI.LiteralControl
        c6 = Me.__BuildControl__control6
        __parser.AddParsedSubObject(c6)
        Dim litSales As Global.System.Web.UI.WebControls.Literal
        litSales = Me.__BuildControllitSalesmanCount
        __parser.AddParsedSubObject(litSales)
        Dim c7 As Global.System.Web.UI.LiteralControl
        c7 = Me.__BuildControl__control7
        __parser.AddParsedSubObject(c7)
        Dim litNetBonus As Global.System.Web.UI.WebControls.Literal
        litNetBonus = Me.__BuildControllitNetBonusTotal
        __parser.AddParsedSubObject(litNetBonus)
        Dim c8 As Global.System.Web.UI.LiteralControl
        c8 = Me.__BuildControl__control8
        __parser.AddParsedSubObject(c8)
        Dim ddlPeriodType As Global.System.Web.UI.WebControls.DropDownList
        ddlPeriodType = Me.__BuildControlddlPeriodType
        __parser.AddParsedSubObject(ddlPeriodType)
        Dim c9 As Global.System.Web.UI.LiteralControl
        c9 = Me.__BuildControl__control9
        __parser.AddParsedSubObject(c9)
        Dim txtFromDate As Global.System.Web.UI.WebControls.TextBox
        txtFromDate = Me.__BuildControltxtFromDate
        __parser.AddParsedSubObject(txtFromDate)
        Dim c10 As Global.System.Web.UI.LiteralControl
        c10 = Me.__BuildControl__control10
        __parser.AddParsedSubObject(c10)
        Dim txtToDate As Global.System.Web.UI.WebControls.TextBox
        txtToDate = Me.__BuildControltxtToDate
        __parser.AddParsedSubObject(txtToDate)
        Dim c11 As Global.System.Web.UI.LiteralControl
        c11 = Me.__BuildControl__control11
        __parser.AddParsedSubObject(c11)
        Dim ddlSalesPerson As Global.System.Web.UI.WebControls.DropDownList
        ddlSalesPerson = Me.__BuildControlddlSalesPerson
        __parser.AddParsedSubObject(ddlSalesPerson)
        Dim c12 As Global.System.Web.UI.LiteralControl
        c12 = Me.__BuildControl__control12
        __parser.AddParsedSubObject(c12)
        Dim txtRemarks As Global.System.Web.UI.WebControls.TextBox
        txtRemarks = Me.__BuildControltxtRemarks
        __parser.AddParsedSubObject(txtRemarks)
        Dim c13 As Global.System.Web.UI.LiteralControl
        c13 = Me.__BuildControl__control13
        __parser.AddParsedSubObject(c13)
        Dim btnRun As Global.System.Web.UI.WebControls.Button
        btnRun = Me.__BuildControlbtnRun
        __parser.AddParsedSubObject(btnRun)
        Dim c14 As Global.System.Web.UI.LiteralControl
        c14 = Me.__BuildControl__control14
        __parser.AddParsedSubObject(c14)
        Dim btnLoad As Global.System.Web.UI.WebControls.Button
        btnLoad = Me.__BuildControlbtnLoad
        __parser.AddParsedSubObject(btnLoad)
        Dim c15 As Global.System.Web.UI.LiteralControl
        c15 = Me.__BuildControl__control15
        __parser.AddParsedSubObject(c15)
        Dim gvSummary As Global.System.Web.UI.WebControls.GridView
        gvSummary = Me.__BuildControlgvSummary
        __parser.AddParsedSubObject(gvSummary)
        Dim c16 As Global.System.Web.UI.LiteralControl
        c16 = Me.__BuildControl__control30
        __parser.AddParsedSubObject(c16)
        Dim gvDetails As Global.System.Web.UI.WebControls.GridView
        gvDetails = Me.__BuildControlgvDetails
        __parser.AddParsedSubObject(gvDetails)
        Dim c17 As Global.System.Web.UI.LiteralControl
        c17 = Me.__BuildControl__control41
        __parser.AddParsedSubObject(c17)
        Dim gvHistory As Global.System.Web.UI.WebControls.GridView
        gvHistory = Me.__BuildControlgvHistory
        __parser.AddParsedSubObject(gvHistory)
        Dim c18 As Global.System.Web.UI.LiteralControl
        c18 = Me.__BuildControl__control52
        __parser.AddParsedSubObject(c18)
    End Sub


    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Sub __BuildControlTree(ByVal __ctrl As ASP.bonuscalculation_aspx)
        __ctrl.Title = "Bonus Calculation"
        __ctrl.MasterPageFile = "~/MasterPages/Site.master"
        __ctrl.MaintainScrollPositionOnPostBack = true
        Me.InitializeCulture
        Me.AddContentTemplate("TitleContent", New Global.System.Web.UI.CompiledTemplateBuilder(AddressOf Me.__BuildControlBonusCalcTitle))
        Me.AddContentTemplate("MainContent", New Global.System.Web.UI.CompiledTemplateBuilder(AddressOf Me.__BuildControlBonusCalcMain))
        Dim __parser As Global.System.Web.UI.IParserAccessor
        __parser = CType(__ctrl,Global.System.Web.UI.IParserAccessor)
        __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbLf))
        __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize
        Me.__BuildControlTree(Me)
        Me.AddWrappedFileDependencies(__fileDependencies)
        Me.Request.ValidateInput
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Overrides Function GetTypeHashCode() As System.Int32
        Dim hash As Integer = -1483046273
        Return hash
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Overrides Sub ProcessRequest(ByVal context As Global.System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub

End Class
End Namespace
