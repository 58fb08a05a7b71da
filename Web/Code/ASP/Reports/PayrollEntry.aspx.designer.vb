Option Strict On
Option Explicit On

Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class reports_payrollentry_aspx
    Inherits Global.Reports_PayrollEntryPage

    Private Shared __initialized As Boolean
    Private Shared __stringResource As Object
    Private Shared __fileDependencies As Object
    Private Shared __PageInspector_SetTraceDataMethod As System.Reflection.MethodInfo = __PageInspector_LoadHelper("SetTraceData")
    Private Shared __PageInspector_BeginRenderTracingMethod As System.Reflection.MethodInfo = __PageInspector_LoadHelper("BeginRenderTracing")
    Private Shared __PageInspector_EndRenderTracingMethod As System.Reflection.MethodInfo = __PageInspector_LoadHelper("EndRenderTracing")

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        Me.AppRelativeVirtualPath = "~/Reports/PayrollEntry.aspx"
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            Dim dependencies As String() = New String() {"~/Reports/PayrollEntry.aspx", "~/MasterPages/Site.master", "~/MasterPages/Site.master.vb", "~/Reports/PayrollEntry.aspx.vb"}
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

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control2() As LiteralControl
        Dim literal As LiteralControl = New LiteralControl("Payroll Entry")
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 310, 13, True})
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

    Private Sub __PageInspector_BeginRenderTracing(ByVal parameters As Object())
        If __PageInspector_BeginRenderTracingMethod IsNot Nothing Then
            __PageInspector_BeginRenderTracingMethod.Invoke(Nothing, parameters)
        End If
    End Sub

    Private Sub __PageInspector_EndRenderTracing(ByVal parameters As Object())
        If __PageInspector_EndRenderTracingMethod IsNot Nothing Then
            __PageInspector_EndRenderTracingMethod.Invoke(Nothing, parameters)
        End If
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlPayrollEntryTitle(ByVal __ctrl As Control)
        Dim literal As LiteralControl = __BuildControl__control2()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(literal)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhidPayrollId() As HiddenField
        Dim objectActivator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
        Dim newControl As HiddenField
        If objectActivator IsNot Nothing Then
            newControl = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(HiddenField)), HiddenField)
        Else
            newControl = New HiddenField()
        End If
        hidPayrollId = newControl
        newControl.TemplateControl = Me
        newControl.ID = "hidPayrollId"
        Me.__PageInspector_SetTraceData(New Object() {newControl, Nothing, 657, 52, False})
        Return newControl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllblMessage() As Label
        Dim objectActivator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
        Dim newControl As Label
        If objectActivator IsNot Nothing Then
            newControl = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
        Else
            newControl = New Label()
        End If
        lblMessage = newControl
        newControl.TemplateControl = Me
        newControl.ApplyStyleSheetSkin(Me)
        newControl.ID = "lblMessage"
        newControl.CssClass = "status-message"
        Me.__PageInspector_SetTraceData(New Object() {newControl, Nothing, 718, 70, False})
        Return newControl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltxtPayrollDate() As TextBox
        Dim objectActivator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
        Dim newControl As TextBox
        If objectActivator IsNot Nothing Then
            newControl = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
        Else
            newControl = New TextBox()
        End If
        txtPayrollDate = newControl
        newControl.TemplateControl = Me
        newControl.ApplyStyleSheetSkin(Me)
        newControl.ID = "txtPayrollDate"
        newControl.TextMode = TextBoxMode.Date
        newControl.CssClass = "text-input"
        Me.__PageInspector_SetTraceData(New Object() {newControl, Nothing, 886, 88, False})
        Return newControl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltxtPayrollMonth() As TextBox
        Dim objectActivator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
        Dim newControl As TextBox
        If objectActivator IsNot Nothing Then
            newControl = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
        Else
            newControl = New TextBox()
        End If
        txtPayrollMonth = newControl
        newControl.TemplateControl = Me
        newControl.ApplyStyleSheetSkin(Me)
        newControl.ID = "txtPayrollMonth"
        newControl.TextMode = TextBoxMode.Month
        newControl.CssClass = "text-input"
        Me.__PageInspector_SetTraceData(New Object() {newControl, Nothing, 1048, 90, False})
        Return newControl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlddlEmployee() As DropDownList
        Dim objectActivator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
        Dim newControl As DropDownList
        If objectActivator IsNot Nothing Then
            newControl = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(DropDownList)), DropDownList)
        Else
            newControl = New DropDownList()
        End If
        ddlEmployee = newControl
        newControl.TemplateControl = Me
        newControl.ApplyStyleSheetSkin(Me)
        newControl.ID = "ddlEmployee"
        newControl.CssClass = "text-input"
        newControl.AutoPostBack = True
        Me.__PageInspector_SetTraceData(New Object() {newControl, Nothing, 1203, 94, False})
        Return newControl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control4() As ListItem
        Dim item As ListItem = New ListItem()
        item.Text = "Cash"
        item.Value = "CashAccounts"
        Return item
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control5() As ListItem
        Dim item As ListItem = New ListItem()
        item.Text = "Bank"
        item.Value = "BankAccounts"
        Return item
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control3(ByVal __ctrl As ListItemCollection)
        Dim cashItem As ListItem = __BuildControl__control4()
        __ctrl.Add(cashItem)
        Dim bankItem As ListItem = __BuildControl__control5()
        __ctrl.Add(bankItem)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlddlPaidFromCategory() As DropDownList
        Dim objectActivator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
        Dim newControl As DropDownList
        If objectActivator IsNot Nothing Then
            newControl = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(DropDownList)), DropDownList)
        Else
            newControl = New DropDownList()
        End If
        ddlPaidFromCategory = newControl
        newControl.TemplateControl = Me
        newControl.ApplyStyleSheetSkin(Me)
        newControl.ID = "ddlPaidFromCategory"
        newControl.CssClass = "text-input"
        newControl.AutoPostBack = True
        __BuildControl__control3(newControl.Items)
        Me.__PageInspector_SetTraceData(New Object() {newControl, Nothing, 1371, 217, False})
        Return newControl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlddlPaidFrom() As DropDownList
        Dim objectActivator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
        Dim newControl As DropDownList
        If objectActivator IsNot Nothing Then
            newControl = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(DropDownList)), DropDownList)
        Else
            newControl = New DropDownList()
        End If
        ddlPaidFrom = newControl
        newControl.TemplateControl = Me
        newControl.ApplyStyleSheetSkin(Me)
        newControl.ID = "ddlPaidFrom"
        newControl.CssClass = "text-input"
        Me.__PageInspector_SetTraceData(New Object() {newControl, Nothing, 1662, 74, False})
        Return newControl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltxtInstrumentNo() As TextBox
        Dim objectActivator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
        Dim newControl As TextBox
        If objectActivator IsNot Nothing Then
            newControl = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
        Else
            newControl = New TextBox()
        End If
        txtInstrumentNo = newControl
        newControl.TemplateControl = Me
        newControl.ApplyStyleSheetSkin(Me)
        newControl.ID = "txtInstrumentNo"
        newControl.CssClass = "text-input"
        newControl.MaxLength = 100
        Me.__PageInspector_SetTraceData(New Object() {newControl, Nothing, 1810, 89, False})
        Return newControl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltxtChequeDate() As TextBox
        Dim objectActivator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
        Dim newControl As TextBox
        If objectActivator IsNot Nothing Then
            newControl = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
        Else
            newControl = New TextBox()
        End If
        txtChequeDate = newControl
        newControl.TemplateControl = Me
        newControl.ApplyStyleSheetSkin(Me)
        newControl.ID = "txtChequeDate"
        newControl.TextMode = TextBoxMode.Date
        newControl.CssClass = "text-input"
        Me.__PageInspector_SetTraceData(New Object() {newControl, Nothing, 1969, 87, False})
        Return newControl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control7() As ListItem
        Dim item As ListItem = New ListItem()
        item.Text = "Waiting"
        item.Value = "1"
        Return item
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control8() As ListItem
        Dim item As ListItem = New ListItem()
        item.Text = "Honored"
        item.Value = "2"
        Return item
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control9() As ListItem
        Dim item As ListItem = New ListItem()
        item.Text = "Bounced"
        item.Value = "3"
        Return item
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control10() As ListItem
        Dim item As ListItem = New ListItem()
        item.Text = "Return"
        item.Value = "4"
        Return item
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control6(ByVal __ctrl As ListItemCollection)
        Dim waitingItem As ListItem = __BuildControl__control7()
        __ctrl.Add(waitingItem)
        Dim honoredItem As ListItem = __BuildControl__control8()
        __ctrl.Add(honoredItem)
        Dim bouncedItem As ListItem = __BuildControl__control9()
        __ctrl.Add(bouncedItem)
        Dim returnItem As ListItem = __BuildControl__control10()
        __ctrl.Add(returnItem)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlddlChequeStatus() As DropDownList
        Dim objectActivator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
        Dim newControl As DropDownList
        If objectActivator IsNot Nothing Then
            newControl = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(DropDownList)), DropDownList)
        Else
            newControl = New DropDownList()
        End If
        ddlChequeStatus = newControl
        newControl.TemplateControl = Me
        newControl.ApplyStyleSheetSkin(Me)
        newControl.ID = "ddlChequeStatus"
        newControl.CssClass = "text-input"
        __BuildControl__control6(newControl.Items)
        Me.__PageInspector_SetTraceData(New Object() {newControl, Nothing, 2130, 258, False})
        Return newControl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltxtChequeStatusDate() As TextBox
        Dim objectActivator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
        Dim newControl As TextBox
        If objectActivator IsNot Nothing Then
            newControl = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
        Else
            newControl = New TextBox()
        End If
        txtChequeStatusDate = newControl
        newControl.TemplateControl = Me
        newControl.ApplyStyleSheetSkin(Me)
        newControl.ID = "txtChequeStatusDate"
        newControl.TextMode = TextBoxMode.Date
        newControl.CssClass = "text-input"
        Me.__PageInspector_SetTraceData(New Object() {newControl, Nothing, 2471, 93, False})
        Return newControl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltxtBasicSalary() As TextBox
        Dim objectActivator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
        Dim newControl As TextBox
        If objectActivator IsNot Nothing Then
            newControl = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
        Else
            newControl = New TextBox()
        End If
        txtBasicSalary = newControl
        newControl.TemplateControl = Me
        newControl.ApplyStyleSheetSkin(Me)
        newControl.ID = "txtBasicSalary"
        newControl.CssClass = "text-input js-payroll-amount"
        Me.__PageInspector_SetTraceData(New Object() {newControl, Nothing, 2636, 90, False})
        Return newControl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltxtFuelAllowance() As TextBox
        Dim objectActivator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
        Dim newControl As TextBox
        If objectActivator IsNot Nothing Then
            newControl = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
        Else
            newControl = New TextBox()
        End If
        txtFuelAllowance = newControl
        newControl.TemplateControl = Me
        newControl.ApplyStyleSheetSkin(Me)
        newControl.ID = "txtFuelAllowance"
        newControl.CssClass = "text-input js-payroll-amount"
        Me.__PageInspector_SetTraceData(New Object() {newControl, Nothing, 2802, 92, False})
        Return newControl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltxtMobileAllowance() As TextBox
        Dim objectActivator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
        Dim newControl As TextBox
        If objectActivator IsNot Nothing Then
            newControl = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
        Else
            newControl = New TextBox()
        End If
        txtMobileAllowance = newControl
        newControl.TemplateControl = Me
        newControl.ApplyStyleSheetSkin(Me)
        newControl.ID = "txtMobileAllowance"
        newControl.CssClass = "text-input js-payroll-amount"
        Me.__PageInspector_SetTraceData(New Object() {newControl, Nothing, 2974, 94, False})
        Return newControl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltxtBonus() As TextBox
        Dim objectActivator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
        Dim newControl As TextBox
        If objectActivator IsNot Nothing Then
            newControl = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
        Else
            newControl = New TextBox()
        End If
        txtBonus = newControl
        newControl.TemplateControl = Me
        newControl.ApplyStyleSheetSkin(Me)
        newControl.ID = "txtBonus"
        newControl.CssClass = "text-input js-payroll-amount"
        newControl.Text = "0"
        Me.__PageInspector_SetTraceData(New Object() {newControl, Nothing, 3127, 93, False})
        Return newControl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltxtDeductions() As TextBox
        Dim objectActivator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
        Dim newControl As TextBox
        If objectActivator IsNot Nothing Then
            newControl = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
        Else
            newControl = New TextBox()
        End If
        txtDeductions = newControl
        newControl.TemplateControl = Me
        newControl.ApplyStyleSheetSkin(Me)
        newControl.ID = "txtDeductions"
        newControl.CssClass = "text-input js-payroll-deduction"
        newControl.Text = "0"
        Me.__PageInspector_SetTraceData(New Object() {newControl, Nothing, 3289, 101, False})
        Return newControl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltxtNetAmount() As TextBox
        Dim objectActivator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
        Dim newControl As TextBox
        If objectActivator IsNot Nothing Then
            newControl = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
        Else
            newControl = New TextBox()
        End If
        txtNetAmount = newControl
        newControl.TemplateControl = Me
        newControl.ApplyStyleSheetSkin(Me)
        newControl.ID = "txtNetAmount"
        newControl.CssClass = "text-input"
        newControl.ReadOnly = True
        Me.__PageInspector_SetTraceData(New Object() {newControl, Nothing, 3458, 86, False})
        Return newControl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltxtRemarks() As TextBox
        Dim objectActivator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
        Dim newControl As TextBox
        If objectActivator IsNot Nothing Then
            newControl = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
        Else
            newControl = New TextBox()
        End If
        txtRemarks = newControl
        newControl.TemplateControl = Me
        newControl.ApplyStyleSheetSkin(Me)
        newControl.ID = "txtRemarks"
        newControl.CssClass = "text-input"
        newControl.TextMode = TextBoxMode.MultiLine
        newControl.Rows = 3
        newControl.MaxLength = 1000
        Me.__PageInspector_SetTraceData(New Object() {newControl, Nothing, 3627, 115, False})
        Return newControl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtnSave() As Button
        Dim objectActivator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
        Dim newControl As Button
        If objectActivator IsNot Nothing Then
            newControl = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
        Else
            newControl = New Button()
        End If
        btnSave = newControl
        newControl.TemplateControl = Me
        newControl.ApplyStyleSheetSkin(Me)
        newControl.ID = "btnSave"
        newControl.Text = "Save Payroll"
        newControl.CssClass = "button button-primary button-inline"
        Me.__PageInspector_SetTraceData(New Object() {newControl, Nothing, 3809, 109, False})
        Return newControl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtnClear() As Button
        Dim objectActivator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
        Dim newControl As Button
        If objectActivator IsNot Nothing Then
            newControl = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
        Else
            newControl = New Button()
        End If
        btnClear = newControl
        newControl.TemplateControl = Me
        newControl.ApplyStyleSheetSkin(Me)
        newControl.ID = "btnClear"
        newControl.Text = "Clear"
        newControl.CssClass = "button button-secondary button-inline"
        newControl.CausesValidation = False
        Me.__PageInspector_SetTraceData(New Object() {newControl, Nothing, 3931, 130, False})
        Return newControl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control11() As LiteralControl
        Dim literal As LiteralControl = New LiteralControl(vbLf & "            <div class=""voucher-audit-grid"">" & vbLf & "                <div><strong>Created by</strong><span class=""voucher-audit-value"">")
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4172, 128, True})
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllblCreatedBy() As Label
        Dim objectActivator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
        Dim newControl As Label
        If objectActivator IsNot Nothing Then
            newControl = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
        Else
            newControl = New Label()
        End If
        lblCreatedBy = newControl
        newControl.ApplyStyleSheetSkin(Me)
        newControl.ID = "lblCreatedBy"
        Me.__PageInspector_SetTraceData(New Object() {newControl, Nothing, 4300, 46, False})
        Return newControl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control12() As LiteralControl
        Dim literal As LiteralControl = New LiteralControl("</span></div>" & vbLf & "                <div><strong>Created on</strong><span class=""voucher-audit-value"">")
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4346, 96, True})
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllblCreatedOn() As Label
        Dim objectActivator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
        Dim newControl As Label
        If objectActivator IsNot Nothing Then
            newControl = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
        Else
            newControl = New Label()
        End If
        lblCreatedOn = newControl
        newControl.ApplyStyleSheetSkin(Me)
        newControl.ID = "lblCreatedOn"
        Me.__PageInspector_SetTraceData(New Object() {newControl, Nothing, 4442, 46, False})
        Return newControl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control13() As LiteralControl
        Dim literal As LiteralControl = New LiteralControl("</span></div>" & vbLf & "                <div><strong>Modified by</strong><span class=""voucher-audit-value"">")
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4488, 97, True})
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllblModifiedBy() As Label
        Dim objectActivator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
        Dim newControl As Label
        If objectActivator IsNot Nothing Then
            newControl = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
        Else
            newControl = New Label()
        End If
        lblModifiedBy = newControl
        newControl.ApplyStyleSheetSkin(Me)
        newControl.ID = "lblModifiedBy"
        Me.__PageInspector_SetTraceData(New Object() {newControl, Nothing, 4585, 47, False})
        Return newControl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control14() As LiteralControl
        Dim literal As LiteralControl = New LiteralControl("</span></div>" & vbLf & "                <div><strong>Modified on</strong><span class=""voucher-audit-value"">")
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4632, 97, True})
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllblModifiedOn() As Label
        Dim objectActivator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
        Dim newControl As Label
        If objectActivator IsNot Nothing Then
            newControl = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
        Else
            newControl = New Label()
        End If
        lblModifiedOn = newControl
        newControl.ApplyStyleSheetSkin(Me)
        newControl.ID = "lblModifiedOn"
        Me.__PageInspector_SetTraceData(New Object() {newControl, Nothing, 4729, 47, False})
        Return newControl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control15() As LiteralControl
        Dim literal As LiteralControl = New LiteralControl("</span></div>" & vbLf & "            </div>" & vbLf & "        ")
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4776, 41, True})
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlpnlAudit() As Panel
        Dim objectActivator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
        Dim newControl As Panel
        If objectActivator IsNot Nothing Then
            newControl = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(Panel)), Panel)
        Else
            newControl = New Panel()
        End If
        pnlAudit = newControl
        newControl.TemplateControl = Me
        newControl.ApplyStyleSheetSkin(Me)
        newControl.ID = "pnlAudit"
        newControl.CssClass = "voucher-audit-panel"
        newControl.Visible = False
        Dim gridStart As LiteralControl = __BuildControl__control11()
        Dim createdByLabel As Label
        Dim createdOnLiteral As LiteralControl
        Dim createdOnLabel As Label
        Dim modifiedByLiteral As LiteralControl
        Dim modifiedByLabel As Label
        Dim modifiedOnLiteral As LiteralControl
        Dim modifiedOnLabel As Label
        Dim gridEnd As LiteralControl
        Dim parser As IParserAccessor = newControl
        parser.AddParsedSubObject(gridStart)
        createdByLabel = __BuildControllblCreatedBy()
        parser.AddParsedSubObject(createdByLabel)
        createdOnLiteral = __BuildControl__control12()
        parser.AddParsedSubObject(createdOnLiteral)
        createdOnLabel = __BuildControllblCreatedOn()
        parser.AddParsedSubObject(createdOnLabel)
        modifiedByLiteral = __BuildControl__control13()
        parser.AddParsedSubObject(modifiedByLiteral)
        modifiedByLabel = __BuildControllblModifiedBy()
        parser.AddParsedSubObject(modifiedByLabel)
        modifiedOnLiteral = __BuildControl__control14()
        parser.AddParsedSubObject(modifiedOnLiteral)
        modifiedOnLabel = __BuildControllblModifiedOn()
        parser.AddParsedSubObject(modifiedOnLabel)
        gridEnd = __BuildControl__control15()
        parser.AddParsedSubObject(gridEnd)
        Me.__PageInspector_SetTraceData(New Object() {newControl, Nothing, 4085, 744, False})
        Return newControl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control16() As LiteralControl
        Dim literal As LiteralControl = New LiteralControl(vbLf & "            <label for=""txtDeleteReason"">Delete reason</label>" & vbLf & "            ")
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4927, 76, True})
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltxtDeleteReason() As TextBox
        Dim objectActivator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
        Dim newControl As TextBox
        If objectActivator IsNot Nothing Then
            newControl = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
        Else
            newControl = New TextBox()
        End If
        txtDeleteReason = newControl
        newControl.ApplyStyleSheetSkin(Me)
        newControl.ID = "txtDeleteReason"
        newControl.CssClass = "text-input"
        newControl.TextMode = TextBoxMode.MultiLine
        newControl.Rows = 2
        newControl.MaxLength = 500
        Me.__PageInspector_SetTraceData(New Object() {newControl, Nothing, 5003, 119, False})
        Return newControl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control17() As LiteralControl
        Dim literal As LiteralControl = New LiteralControl(vbLf & "            <div class=""action-row"">" & vbLf & "                ")
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 5122, 54, True})
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtnDelete() As Button
        Dim objectActivator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
        Dim newControl As Button
        If objectActivator IsNot Nothing Then
            newControl = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
        Else
            newControl = New Button()
        End If
        btnDelete = newControl
        newControl.ApplyStyleSheetSkin(Me)
        newControl.ID = "btnDelete"
        newControl.Text = "Delete Payroll"
        newControl.CssClass = "button button-danger button-inline"
        newControl.CausesValidation = False
        Me.__PageInspector_SetTraceData(New Object() {newControl, Nothing, 5176, 137, False})
        Return newControl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control18() As LiteralControl
        Dim literal As LiteralControl = New LiteralControl(vbLf & "            </div>" & vbLf & "        ")
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 5313, 28, True})
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlpnlDelete() As Panel
        Dim objectActivator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
        Dim newControl As Panel
        If objectActivator IsNot Nothing Then
            newControl = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(Panel)), Panel)
        Else
            newControl = New Panel()
        End If
        pnlDelete = newControl
        newControl.TemplateControl = Me
        newControl.ApplyStyleSheetSkin(Me)
        newControl.ID = "pnlDelete"
        newControl.CssClass = "voucher-delete-panel"
        newControl.Visible = False
        Dim reasonLabel As LiteralControl = __BuildControl__control16()
        Dim reasonBox As TextBox
        Dim actionRowStart As LiteralControl
        Dim deleteButton As Button
        Dim actionRowEnd As LiteralControl
        Dim parser As IParserAccessor = newControl
        parser.AddParsedSubObject(reasonLabel)
        reasonBox = __BuildControltxtDeleteReason()
        parser.AddParsedSubObject(reasonBox)
        actionRowStart = __BuildControl__control17()
        parser.AddParsedSubObject(actionRowStart)
        deleteButton = __BuildControlbtnDelete()
        parser.AddParsedSubObject(deleteButton)
        actionRowEnd = __BuildControl__control18()
        parser.AddParsedSubObject(actionRowEnd)
        Me.__PageInspector_SetTraceData(New Object() {newControl, Nothing, 4838, 515, False})
        Return newControl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlPayrollEntryMain(ByVal __ctrl As Control)
        Dim payrollIdField As HiddenField = __BuildControlhidPayrollId()
        Dim chequeStatusList As DropDownList
        Dim chequeStatusDateBox As TextBox, basicSalaryBox As TextBox, fuelAllowanceBox As TextBox, mobileAllowanceBox As TextBox, bonusBox As TextBox, deductionsBox As TextBox, netAmountBox As TextBox, remarksBox As TextBox
        Dim saveButton As Button
        Dim messageLabel As Label
        Dim clearButton As Button
        Dim auditPanel As Panel, deletePanel As Panel
        Dim payrollDateBox As TextBox, payrollMonthBox As TextBox
        Dim employeeList As DropDownList, paidFromCategoryList As DropDownList, paidFromList As DropDownList
        Dim instrumentNoBox As TextBox, chequeDateBox As TextBox
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(payrollIdField)
        messageLabel = __BuildControllblMessage()
        parser.AddParsedSubObject(messageLabel)
        payrollDateBox = __BuildControltxtPayrollDate()
        parser.AddParsedSubObject(payrollDateBox)
        payrollMonthBox = __BuildControltxtPayrollMonth()
        parser.AddParsedSubObject(payrollMonthBox)
        employeeList = __BuildControlddlEmployee()
        parser.AddParsedSubObject(employeeList)
        paidFromCategoryList = __BuildControlddlPaidFromCategory()
        parser.AddParsedSubObject(paidFromCategoryList)
        paidFromList = __BuildControlddlPaidFrom()
        parser.AddParsedSubObject(paidFromList)
        instrumentNoBox = __BuildControltxtInstrumentNo()
        parser.AddParsedSubObject(instrumentNoBox)
        chequeDateBox = __BuildControltxtChequeDate()
        parser.AddParsedSubObject(chequeDateBox)
        chequeStatusList = __BuildControlddlChequeStatus()
        parser.AddParsedSubObject(chequeStatusList)
        chequeStatusDateBox = __BuildControltxtChequeStatusDate()
        parser.AddParsedSubObject(chequeStatusDateBox)
        basicSalaryBox = __BuildControltxtBasicSalary()
        parser.AddParsedSubObject(basicSalaryBox)
        fuelAllowanceBox = __BuildControltxtFuelAllowance()
        parser.AddParsedSubObject(fuelAllowanceBox)
        mobileAllowanceBox = __BuildControltxtMobileAllowance()
        parser.AddParsedSubObject(mobileAllowanceBox)
        bonusBox = __BuildControltxtBonus()
        parser.AddParsedSubObject(bonusBox)
        deductionsBox = __BuildControltxtDeductions()
        parser.AddParsedSubObject(deductionsBox)
        netAmountBox = __BuildControltxtNetAmount()
        parser.AddParsedSubObject(netAmountBox)
        remarksBox = __BuildControltxtRemarks()
        parser.AddParsedSubObject(remarksBox)
        saveButton = __BuildControlbtnSave()
        parser.AddParsedSubObject(saveButton)
        clearButton = __BuildControlbtnClear()
        parser.AddParsedSubObject(clearButton)
        auditPanel = __BuildControlpnlAudit()
        parser.AddParsedSubObject(auditPanel)
        deletePanel = __BuildControlpnlDelete()
        parser.AddParsedSubObject(deletePanel)
        __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf __RenderPayrollEntryMain))
    End Sub

    Private Sub __RenderPayrollEntryMain(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/Reports/PayrollEntry.aspx", 423, 234, True})
        __w.Write(vbLf & "    <section class=""panel-card module-form"">" & vbLf & "        <div class=""module-header"">" & vbLf & "            <div>" & vbLf & "                <span class=""eyebrow"">Reports</span>" & vbLf & "                <h2>Payroll Entry</h2>" & vbLf & "            </div>" & vbLf & "        </div>" & vbLf & "        ")
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        parameterContainer.Controls(0).RenderControl(__w)
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/Reports/PayrollEntry.aspx", 709, 9, True})
        __w.Write(vbLf & "        ")
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        parameterContainer.Controls(1).RenderControl(__w)
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/Reports/PayrollEntry.aspx", 788, 98, True})
        __w.Write(vbLf & "        <div class=""form-grid"">" & vbLf & "            <div><label for=""txtPayrollDate"">Payroll date</label>")
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        parameterContainer.Controls(2).RenderControl(__w)
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/Reports/PayrollEntry.aspx", 974, 74, True})
        __w.Write("</div>" & vbLf & "            <div><label for=""txtPayrollMonth"">Payroll month</label>")
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        parameterContainer.Controls(3).RenderControl(__w)
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/Reports/PayrollEntry.aspx", 1138, 65, True})
        __w.Write("</div>" & vbLf & "            <div><label for=""ddlEmployee"">Employee</label>")
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        parameterContainer.Controls(4).RenderControl(__w)
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/Reports/PayrollEntry.aspx", 1297, 74, True})
        __w.Write("</div>" & vbLf & "            <div><label for=""ddlPaidFromCategory"">Paid from</label>")
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        parameterContainer.Controls(5).RenderControl(__w)
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/Reports/PayrollEntry.aspx", 1588, 74, True})
        __w.Write("</div>" & vbLf & "            <div><label for=""ddlPaidFrom"">Paid from account</label>")
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        parameterContainer.Controls(6).RenderControl(__w)
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/Reports/PayrollEntry.aspx", 1736, 74, True})
        __w.Write("</div>" & vbLf & "            <div><label for=""txtInstrumentNo"">Instrument no</label>")
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        parameterContainer.Controls(7).RenderControl(__w)
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/Reports/PayrollEntry.aspx", 1899, 70, True})
        __w.Write("</div>" & vbLf & "            <div><label for=""txtChequeDate"">Cheque date</label>")
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        parameterContainer.Controls(8).RenderControl(__w)
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/Reports/PayrollEntry.aspx", 2056, 74, True})
        __w.Write("</div>" & vbLf & "            <div><label for=""ddlChequeStatus"">Cheque status</label>")
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        parameterContainer.Controls(9).RenderControl(__w)
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/Reports/PayrollEntry.aspx", 2388, 83, True})
        __w.Write("</div>" & vbLf & "            <div><label for=""txtChequeStatusDate"">Cheque status date</label>")
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        parameterContainer.Controls(10).RenderControl(__w)
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/Reports/PayrollEntry.aspx", 2564, 72, True})
        __w.Write("</div>" & vbLf & "            <div><label for=""txtBasicSalary"">Basic salary</label>")
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        parameterContainer.Controls(11).RenderControl(__w)
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/Reports/PayrollEntry.aspx", 2726, 76, True})
        __w.Write("</div>" & vbLf & "            <div><label for=""txtFuelAllowance"">Fuel allowance</label>")
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        parameterContainer.Controls(12).RenderControl(__w)
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/Reports/PayrollEntry.aspx", 2894, 80, True})
        __w.Write("</div>" & vbLf & "            <div><label for=""txtMobileAllowance"">Mobile allowance</label>")
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        parameterContainer.Controls(13).RenderControl(__w)
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/Reports/PayrollEntry.aspx", 3068, 59, True})
        __w.Write("</div>" & vbLf & "            <div><label for=""txtBonus"">Bonus</label>")
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        parameterContainer.Controls(14).RenderControl(__w)
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/Reports/PayrollEntry.aspx", 3220, 69, True})
        __w.Write("</div>" & vbLf & "            <div><label for=""txtDeductions"">Deductions</label>")
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        parameterContainer.Controls(15).RenderControl(__w)
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/Reports/PayrollEntry.aspx", 3390, 68, True})
        __w.Write("</div>" & vbLf & "            <div><label for=""txtNetAmount"">Net amount</label>")
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        parameterContainer.Controls(16).RenderControl(__w)
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/Reports/PayrollEntry.aspx", 3544, 83, True})
        __w.Write("</div>" & vbLf & "            <div class=""form-span-2""><label for=""txtRemarks"">Remarks</label>")
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        parameterContainer.Controls(17).RenderControl(__w)
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/Reports/PayrollEntry.aspx", 3742, 67, True})
        __w.Write("</div>" & vbLf & "        </div>" & vbLf & "        <div class=""action-row"">" & vbLf & "            ")
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        parameterContainer.Controls(18).RenderControl(__w)
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/Reports/PayrollEntry.aspx", 3918, 13, True})
        __w.Write(vbLf & "            ")
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        parameterContainer.Controls(19).RenderControl(__w)
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/Reports/PayrollEntry.aspx", 4061, 24, True})
        __w.Write(vbLf & "        </div>" & vbLf & "        ")
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        parameterContainer.Controls(20).RenderControl(__w)
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/Reports/PayrollEntry.aspx", 4829, 9, True})
        __w.Write(vbLf & "        ")
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        parameterContainer.Controls(21).RenderControl(__w)
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/Reports/PayrollEntry.aspx", 5353, 502, True})
        Me.WriteUTF8ResourceString(__w, 0, 502, True)
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/Reports/PayrollEntry.aspx", 5855, 30, False})
        __w.Write(txtBasicSalary.ClientID)
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/Reports/PayrollEntry.aspx", 5885, 75, True})
        __w.Write("').value);" & vbLf & "                var fuel = parseAmount(document.getElementById('")
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/Reports/PayrollEntry.aspx", 5960, 32, False})
        __w.Write(txtFuelAllowance.ClientID)
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/Reports/PayrollEntry.aspx", 5992, 77, True})
        __w.Write("').value);" & vbLf & "                var mobile = parseAmount(document.getElementById('")
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/Reports/PayrollEntry.aspx", 6069, 34, False})
        __w.Write(txtMobileAllowance.ClientID)
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/Reports/PayrollEntry.aspx", 6103, 76, True})
        __w.Write("').value);" & vbLf & "                var bonus = parseAmount(document.getElementById('")
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/Reports/PayrollEntry.aspx", 6179, 24, False})
        __w.Write(txtBonus.ClientID)
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/Reports/PayrollEntry.aspx", 6203, 81, True})
        __w.Write("').value);" & vbLf & "                var deductions = parseAmount(document.getElementById('")
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/Reports/PayrollEntry.aspx", 6284, 29, False})
        __w.Write(txtDeductions.ClientID)
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/Reports/PayrollEntry.aspx", 6313, 124, True})
        __w.Write("').value);" & vbLf & "                var total = basic + fuel + mobile + bonus - deductions;" & vbLf & "                document.getElementById('")
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/Reports/PayrollEntry.aspx", 6437, 28, False})
        __w.Write(txtNetAmount.ClientID)
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/Reports/PayrollEntry.aspx", 6465, 734, True})
        Me.WriteUTF8ResourceString(__w, 502, 734, True)
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As reports_payrollentry_aspx)
        __ctrl.Title = "Payroll Entry"
        __ctrl.MasterPageFile = "~/MasterPages/Site.master"
        __ctrl.MaintainScrollPositionOnPostBack = True
        Me.InitializeCulture()
        Me.AddContentTemplate("TitleContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlPayrollEntryTitle)))
        Me.AddContentTemplate("MainContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlPayrollEntryMain)))
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(New LiteralControl(vbLf))
        parser.AddParsedSubObject(New LiteralControl(vbLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.SetStringResourcePointer(__stringResource, 0)
        __BuildControlTree(Me)
        Me.AddWrappedFileDependencies(__fileDependencies)
        Me.Request.ValidateInput()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        Return 2144390360
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub

End Class
End Namespace
