Option Strict On
Option Explicit On

Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class reports_salesforecastreport_aspx
    Inherits Global.Reports_SalesForecastReportPage

    Private Shared __initialized As Boolean
    Private Shared __fileDependencies As Object

    <DebuggerNonUserCode()>
    Public Sub New()
        Me.AppRelativeVirtualPath = "~/Reports/SalesForecastReport.aspx"
        If Not __initialized Then
            Dim dependencies(3) As String
            dependencies(0) = "~/Reports/SalesForecastReport.aspx"
            dependencies(1) = "~/MasterPages/Site.master"
            dependencies(2) = "~/MasterPages/Site.master.vb"
            dependencies(3) = "~/Reports/SalesForecastReport.aspx.vb"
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
    Private Function BuildTitleText() As LiteralControl
        Dim literal As New LiteralControl("Sales Forecast Report")
        literal.TemplateControl = Me
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Sub BuildControlSalesForecastTitle(ctrl As Control)
        Dim titleText As LiteralControl = BuildTitleText()
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(titleText)
    End Sub

    <DebuggerNonUserCode()>
    Private Function BuildHeaderLiteral() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "    <section class=""panel-card history-shell"">" & vbLf &
            "        <div class=""panel-card-header"">" & vbLf &
            "            <div>" & vbLf &
            "                <span class=""section-kicker"">Reports</span>" & vbLf &
            "                <h2>Sales Forecast Report</h2>" & vbLf &
            "                <p>Project the next 12 months of sales using customer investment, historical sales trend, or both combined.</p>" & vbLf &
            "            </div>" & vbLf &
            "            <div class=""security-actions report-print-actions""><a href=""javascript:window.print();"" class=""button button-secondary button-inline"">Print</a></div>" & vbLf &
            "        </div>" & vbLf &
            "        ")
        literal.TemplateControl = Me
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlLblMessage() As Label
        Dim control As Label
        If HttpRuntime.WebObjectActivator IsNot Nothing Then
            control = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
        Else
            control = New Label()
        End If
        lblMessage = control
        control.TemplateControl = Me
        control.ApplyStyleSheetSkin(Me)
        control.ID = "lblMessage"
        control.CssClass = "status-message"
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildKpiStartLiteral() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "        <div class=""dashboard-kpi-strip report-kpi-strip"">" & vbLf &
            "            <article class=""panel-card"">" & vbLf &
            "                <span class=""panel-label"">Forecast total</span>" & vbLf &
            "                <strong class=""metric-value"">")
        literal.TemplateControl = Me
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlLitForecastTotal() As Literal
        Dim control As Literal
        If HttpRuntime.WebObjectActivator IsNot Nothing Then
            control = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(Literal)), Literal)
        Else
            control = New Literal()
        End If
        litForecastTotal = control
        control.TemplateControl = Me
        control.ID = "litForecastTotal"
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildAverageLabelLiteral() As LiteralControl
        Dim literal As New LiteralControl("</strong>" & vbLf &
            "                <span class=""muted"">Next 12 months forecast</span>" & vbLf &
            "            </article>" & vbLf &
            "            <article class=""panel-card"">" & vbLf &
            "                <span class=""panel-label"">Avg monthly forecast</span>" & vbLf &
            "                <strong class=""metric-value"">")
        literal.TemplateControl = Me
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlLitAverageForecast() As Literal
        Dim control As Literal
        If HttpRuntime.WebObjectActivator IsNot Nothing Then
            control = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(Literal)), Literal)
        Else
            control = New Literal()
        End If
        litAverageForecast = control
        control.TemplateControl = Me
        control.ID = "litAverageForecast"
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildSupportLabelLiteral() As LiteralControl
        Dim literal As New LiteralControl("</strong>" & vbLf &
            "                <span class=""muted"">Across forecast horizon</span>" & vbLf &
            "            </article>" & vbLf &
            "            <article class=""panel-card"">" & vbLf &
            "                <span class=""panel-label"">Historical support</span>" & vbLf &
            "                <strong class=""metric-value"">")
        literal.TemplateControl = Me
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlLitHistoricalSupport() As Literal
        Dim control As Literal
        If HttpRuntime.WebObjectActivator IsNot Nothing Then
            control = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(Literal)), Literal)
        Else
            control = New Literal()
        End If
        litHistoricalSupport = control
        control.TemplateControl = Me
        control.ID = "litHistoricalSupport"
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildFilterStartLiteral() As LiteralControl
        Dim literal As New LiteralControl("</strong>" & vbLf &
            "                <span class=""muted"">Years contributing to trend</span>" & vbLf &
            "            </article>" & vbLf &
            "        </div>" & vbLf &
            "        <div class=""transactions-filter-grid"">" & vbLf &
            "            <div>" & vbLf &
            "                <label for=""ddlForecastCriteria"">Forecast criteria</label>" & vbLf &
            "                ")
        literal.TemplateControl = Me
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlDdlForecastCriteria() As DropDownList
        Dim control As DropDownList
        If HttpRuntime.WebObjectActivator IsNot Nothing Then
            control = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(DropDownList)), DropDownList)
        Else
            control = New DropDownList()
        End If
        ddlForecastCriteria = control
        control.TemplateControl = Me
        control.ApplyStyleSheetSkin(Me)
        control.ID = "ddlForecastCriteria"
        control.CssClass = "text-input"
        control.AutoPostBack = True
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildIncludeHistoricalLabelLiteral() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "            </div>" & vbLf &
            "            <div>" & vbLf &
            "                <label for=""ddlIncludeHistorical"">Include Historical Data</label>" & vbLf &
            "                ")
        literal.TemplateControl = Me
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlDdlIncludeHistorical() As DropDownList
        Dim control As DropDownList
        If HttpRuntime.WebObjectActivator IsNot Nothing Then
            control = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(DropDownList)), DropDownList)
        Else
            control = New DropDownList()
        End If
        ddlIncludeHistorical = control
        control.TemplateControl = Me
        control.ApplyStyleSheetSkin(Me)
        control.ID = "ddlIncludeHistorical"
        control.CssClass = "text-input"
        control.AutoPostBack = True
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildYearModeLabelLiteral() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "            </div>" & vbLf &
            "            <div>" & vbLf &
            "                <label for=""ddlYearSelectionMode"">Historical years</label>" & vbLf &
            "                ")
        literal.TemplateControl = Me
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlDdlYearSelectionMode() As DropDownList
        Dim control As DropDownList
        If HttpRuntime.WebObjectActivator IsNot Nothing Then
            control = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(DropDownList)), DropDownList)
        Else
            control = New DropDownList()
        End If
        ddlYearSelectionMode = control
        control.TemplateControl = Me
        control.ApplyStyleSheetSkin(Me)
        control.ID = "ddlYearSelectionMode"
        control.CssClass = "text-input"
        control.AutoPostBack = True
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildActionsStartLiteral() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "            </div>" & vbLf &
            "            <div class=""align-end filter-action-inline"">" & vbLf &
            "                ")
        literal.TemplateControl = Me
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlBtnLoad() As Button
        Dim control As Button
        If HttpRuntime.WebObjectActivator IsNot Nothing Then
            control = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
        Else
            control = New Button()
        End If
        btnLoad = control
        control.TemplateControl = Me
        control.ApplyStyleSheetSkin(Me)
        control.ID = "btnLoad"
        control.Text = "Load"
        control.CssClass = "button button-primary button-inline"
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildButtonSpacerLiteral() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "                ")
        literal.TemplateControl = Me
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlBtnClear() As Button
        Dim control As Button
        If HttpRuntime.WebObjectActivator IsNot Nothing Then
            control = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
        Else
            control = New Button()
        End If
        btnClear = control
        control.TemplateControl = Me
        control.ApplyStyleSheetSkin(Me)
        control.ID = "btnClear"
        control.Text = "Clear"
        control.CssClass = "button button-secondary button-inline"
        control.CausesValidation = False
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildFilterEndLiteral() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "            </div>" & vbLf &
            "        </div>" & vbLf &
            "        ")
        literal.TemplateControl = Me
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildCustomersHeaderLiteral() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "            <div class=""panel-card-header compact-panel-header"">" & vbLf &
            "                <div>" & vbLf &
            "                    <h3>Selected Customers</h3>" & vbLf &
            "                    <p>Pick one or more customers to build the forecast for the selected customer group.</p>" & vbLf &
            "                </div>" & vbLf &
            "            </div>" & vbLf &
            "            ")
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlCblCustomers() As CheckBoxList
        Dim control As CheckBoxList
        If HttpRuntime.WebObjectActivator IsNot Nothing Then
            control = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(CheckBoxList)), CheckBoxList)
        Else
            control = New CheckBoxList()
        End If
        cblCustomers = control
        control.ApplyStyleSheetSkin(Me)
        control.ID = "cblCustomers"
        control.CssClass = "compact-checkbox-list"
        control.RepeatColumns = 3
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildCustomersEndLiteral() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "        ")
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlPnlCustomers() As Panel
        Dim control As Panel
        If HttpRuntime.WebObjectActivator IsNot Nothing Then
            control = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(Panel)), Panel)
        Else
            control = New Panel()
        End If
        pnlCustomers = control
        control.TemplateControl = Me
        control.ApplyStyleSheetSkin(Me)
        control.ID = "pnlCustomers"
        control.CssClass = "panel-card"
        control.Visible = False
        Dim header As LiteralControl = BuildCustomersHeaderLiteral()
        Dim customers As CheckBoxList
        Dim footer As LiteralControl
        Dim parser As IParserAccessor = control
        parser.AddParsedSubObject(header)
        customers = BuildControlCblCustomers()
        parser.AddParsedSubObject(customers)
        footer = BuildCustomersEndLiteral()
        parser.AddParsedSubObject(footer)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildPanelSpacerLiteral() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "        ")
        literal.TemplateControl = Me
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildYearsHeaderLiteral() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "            <div class=""panel-card-header compact-panel-header"">" & vbLf &
            "                <div>" & vbLf &
            "                    <h3>Historical Years</h3>" & vbLf &
            "                    <p>Select the sales years to include in the trend calculation.</p>" & vbLf &
            "                </div>" & vbLf &
            "            </div>" & vbLf &
            "            ")
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlCblYears() As CheckBoxList
        Dim control As CheckBoxList
        If HttpRuntime.WebObjectActivator IsNot Nothing Then
            control = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(CheckBoxList)), CheckBoxList)
        Else
            control = New CheckBoxList()
        End If
        cblYears = control
        control.ApplyStyleSheetSkin(Me)
        control.ID = "cblYears"
        control.CssClass = "compact-checkbox-list"
        control.RepeatColumns = 6
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildYearsEndLiteral() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "        ")
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildControlPnlYears() As Panel
        Dim control As Panel
        If HttpRuntime.WebObjectActivator IsNot Nothing Then
            control = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(Panel)), Panel)
        Else
            control = New Panel()
        End If
        pnlYears = control
        control.TemplateControl = Me
        control.ApplyStyleSheetSkin(Me)
        control.ID = "pnlYears"
        control.CssClass = "panel-card"
        control.Visible = False
        Dim header As LiteralControl = BuildYearsHeaderLiteral()
        Dim years As CheckBoxList
        Dim footer As LiteralControl
        Dim parser As IParserAccessor = control
        parser.AddParsedSubObject(header)
        years = BuildControlCblYears()
        parser.AddParsedSubObject(years)
        footer = BuildYearsEndLiteral()
        parser.AddParsedSubObject(footer)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildGridStartLiteral() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "        <div class=""history-grid-shell"">" & vbLf &
            "            ")
        literal.TemplateControl = Me
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildMonthColumn() As BoundField
        Dim field As New BoundField()
        field.DataField = "MonthLabel"
        field.HeaderText = "Month"
        Return field
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildForecastAmountColumn() As BoundField
        Dim field As New BoundField()
        field.DataField = "ForecastSaleAmount"
        field.HeaderText = "Forecast Sale Amount"
        field.DataFormatString = "{0:N2}"
        Return field
    End Function

    <DebuggerNonUserCode()>
    Private Sub BuildForecastColumns(columns As DataControlFieldCollection)
        Dim monthColumn As BoundField = BuildMonthColumn()
        columns.Add(monthColumn)
        Dim amountColumn As BoundField = BuildForecastAmountColumn()
        columns.Add(amountColumn)
    End Sub

    <DebuggerNonUserCode()>
    Private Function BuildControlGvForecast() As GridView
        Dim control As GridView
        If HttpRuntime.WebObjectActivator IsNot Nothing Then
            control = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(GridView)), GridView)
        Else
            control = New GridView()
        End If
        gvForecast = control
        control.TemplateControl = Me
        control.ApplyStyleSheetSkin(Me)
        control.ID = "gvForecast"
        control.AutoGenerateColumns = False
        control.CssClass = "data-grid history-grid compact-grid"
        control.GridLines = GridLines.None
        control.ShowFooter = True
        control.EmptyDataText = "No forecast data available for the selected criteria."
        BuildForecastColumns(control.Columns)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildSectionEndLiteral() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "        </div>" & vbLf &
            "    </section>" & vbLf)
        literal.TemplateControl = Me
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Sub BuildControlSalesForecastMain(ctrl As Control)
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(BuildHeaderLiteral())
        parser.AddParsedSubObject(BuildControlLblMessage())
        parser.AddParsedSubObject(BuildKpiStartLiteral())
        parser.AddParsedSubObject(BuildControlLitForecastTotal())
        parser.AddParsedSubObject(BuildAverageLabelLiteral())
        parser.AddParsedSubObject(BuildControlLitAverageForecast())
        parser.AddParsedSubObject(BuildSupportLabelLiteral())
        parser.AddParsedSubObject(BuildControlLitHistoricalSupport())
        parser.AddParsedSubObject(BuildFilterStartLiteral())
        parser.AddParsedSubObject(BuildControlDdlForecastCriteria())
        parser.AddParsedSubObject(BuildIncludeHistoricalLabelLiteral())
        parser.AddParsedSubObject(BuildControlDdlIncludeHistorical())
        parser.AddParsedSubObject(BuildYearModeLabelLiteral())
        parser.AddParsedSubObject(BuildControlDdlYearSelectionMode())
        parser.AddParsedSubObject(BuildActionsStartLiteral())
        parser.AddParsedSubObject(BuildControlBtnLoad())
        parser.AddParsedSubObject(BuildButtonSpacerLiteral())
        parser.AddParsedSubObject(BuildControlBtnClear())
        parser.AddParsedSubObject(BuildFilterEndLiteral())
        parser.AddParsedSubObject(BuildControlPnlCustomers())
        parser.AddParsedSubObject(BuildPanelSpacerLiteral())
        parser.AddParsedSubObject(BuildControlPnlYears())
        parser.AddParsedSubObject(BuildGridStartLiteral())
        parser.AddParsedSubObject(BuildControlGvForecast())
        parser.AddParsedSubObject(BuildSectionEndLiteral())
    End Sub

    <DebuggerNonUserCode()>
    Private Sub BuildControlTree(ctrl As reports_salesforecastreport_aspx)
        ctrl.Title = "Sales Forecast Report"
        ctrl.MasterPageFile = "~/MasterPages/Site.master"
        ctrl.MaintainScrollPositionOnPostBack = True
        Me.InitializeCulture()
        Me.AddContentTemplate("TitleContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildControlSalesForecastTitle)))
        Me.AddContentTemplate("MainContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildControlSalesForecastMain)))
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbLf))
        parser.AddParsedSubObject(New LiteralControl(vbLf))
    End Sub

    <DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        BuildControlTree(Me)
        Me.AddWrappedFileDependencies(__fileDependencies)
        Me.Request.ValidateInput()
    End Sub

    <DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        Return 475365513
    End Function

    <DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(context As HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
