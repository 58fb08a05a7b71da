Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class reports_customerinvestmentreport_aspx
        Inherits Global.Reports_CustomerInvestmentReportPage

        Private Shared initialized As Boolean
        Private Shared fileDependencies As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/Reports/CustomerInvestmentReport.aspx"
            If Not initialized Then
                Dim dependencies(3) As String
                dependencies(0) = "~/Reports/CustomerInvestmentReport.aspx"
                dependencies(1) = "~/MasterPages/Site.master"
                dependencies(2) = "~/MasterPages/Site.master.vb"
                dependencies(3) = "~/Reports/CustomerInvestmentReport.aspx.vb"
                fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                initialized = True
            End If
            Me.Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        Private Function CreateLiteral(text As String) As LiteralControl
            Dim literal As New LiteralControl(text)
            literal.TemplateControl = Me
            Return literal
        End Function

        Private Function CreateControl(Of T As {Control, New})() As T
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            If activator IsNot Nothing Then
                Return DirectCast(activator.GetService(GetType(T)), T)
            End If
            Return New T()
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildTitleContent(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(CreateLiteral("Customer Investment Report"))
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildMessageLabel() As Label
            Dim label As Label = CreateControl(Of Label)()
            lblMessage = label
            label.TemplateControl = Me
            label.ApplyStyleSheetSkin(Me)
            label.ID = "lblMessage"
            label.CssClass = "status-message"
            Return label
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildCustomerCountLiteral() As Literal
            Dim literal As Literal = CreateControl(Of Literal)()
            litCustomerCount = literal
            literal.TemplateControl = Me
            literal.ID = "litCustomerCount"
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTotalInvestmentLiteral() As Literal
            Dim literal As Literal = CreateControl(Of Literal)()
            litTotalInvestment = literal
            literal.TemplateControl = Me
            literal.ID = "litTotalInvestment"
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTotalSalesLiteral() As Literal
            Dim literal As Literal = CreateControl(Of Literal)()
            litTotalSales = literal
            literal.TemplateControl = Me
            literal.ID = "litTotalSales"
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildAverageRatioLiteral() As Literal
            Dim literal As Literal = CreateControl(Of Literal)()
            litAverageRatio = literal
            literal.TemplateControl = Me
            literal.ID = "litAverageRatio"
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildFromDateTextBox() As TextBox
            Dim textBox As TextBox = CreateControl(Of TextBox)()
            txtFromDate = textBox
            textBox.TemplateControl = Me
            textBox.ApplyStyleSheetSkin(Me)
            textBox.ID = "txtFromDate"
            textBox.TextMode = TextBoxMode.Date
            textBox.CssClass = "text-input"
            Return textBox
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildToDateTextBox() As TextBox
            Dim textBox As TextBox = CreateControl(Of TextBox)()
            txtToDate = textBox
            textBox.TemplateControl = Me
            textBox.ApplyStyleSheetSkin(Me)
            textBox.ID = "txtToDate"
            textBox.TextMode = TextBoxMode.Date
            textBox.CssClass = "text-input"
            Return textBox
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildCustomerDropDown() As DropDownList
            Dim dropDown As DropDownList = CreateControl(Of DropDownList)()
            ddlCustomer = dropDown
            dropDown.TemplateControl = Me
            dropDown.ApplyStyleSheetSkin(Me)
            dropDown.ID = "ddlCustomer"
            dropDown.CssClass = "text-input"
            Return dropDown
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildInvestmentTypeDropDown() As DropDownList
            Dim dropDown As DropDownList = CreateControl(Of DropDownList)()
            ddlInvestmentType = dropDown
            dropDown.TemplateControl = Me
            dropDown.ApplyStyleSheetSkin(Me)
            dropDown.ID = "ddlInvestmentType"
            dropDown.CssClass = "text-input"
            Return dropDown
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildBenchmarkDropDown() As DropDownList
            Dim dropDown As DropDownList = CreateControl(Of DropDownList)()
            ddlBenchmark = dropDown
            dropDown.TemplateControl = Me
            dropDown.ApplyStyleSheetSkin(Me)
            dropDown.ID = "ddlBenchmark"
            dropDown.CssClass = "text-input"
            Return dropDown
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLoadButton() As Button
            Dim button As Button = CreateControl(Of Button)()
            btnLoad = button
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me)
            button.ID = "btnLoad"
            button.Text = "Load"
            button.CssClass = "button button-primary button-inline"
            Return button
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildClearButton() As Button
            Dim button As Button = CreateControl(Of Button)()
            btnClear = button
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me)
            button.ID = "btnClear"
            button.Text = "Clear"
            button.CssClass = "button button-secondary button-inline"
            button.CausesValidation = False
            Return button
        End Function

        <DebuggerNonUserCode()>
        Private Function CreateBoundField(dataField As String, headerText As String, Optional dataFormatString As String = Nothing) As BoundField
            Dim field As New BoundField()
            field.DataField = dataField
            field.HeaderText = headerText
            If dataFormatString IsNot Nothing Then
                field.DataFormatString = dataFormatString
            End If
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildAnalysisColumns(columns As DataControlFieldCollection)
            columns.Add(CreateBoundField("CustomerName", "Customer"))
            columns.Add(CreateBoundField("BenchmarkName", "Benchmark"))
            columns.Add(CreateBoundField("TotalInvestment", "Investment", "{0:N2}"))
            columns.Add(CreateBoundField("TotalSales", "Sales", "{0:N2}"))
            columns.Add(CreateBoundField("SalesToInvestmentRatio", "Ratio", "{0:N2}x"))
            columns.Add(CreateBoundField("NetReturnValue", "Net Return", "{0:N2}"))
            columns.Add(CreateBoundField("MonthlyTargetSalesAmount", "Monthly Target Sale", "{0:N2}"))
            columns.Add(CreateBoundField("AverageMonthlySalesAfterInvestment", "Avg Monthly Sales", "{0:N2}"))
            columns.Add(CreateBoundField("TargetVsActualSalesPercentage", "Target vs Actual %", "{0:N2}%"))
            columns.Add(CreateBoundField("PerformanceStatus", "Status"))
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildAnalysisGrid() As GridView
            Dim grid As GridView = CreateControl(Of GridView)()
            gvAnalysis = grid
            grid.TemplateControl = Me
            grid.ApplyStyleSheetSkin(Me)
            grid.ID = "gvAnalysis"
            grid.AutoGenerateColumns = False
            grid.CssClass = "data-grid history-grid compact-grid"
            grid.GridLines = GridLines.None
            grid.ShowFooter = True
            grid.EmptyDataText = "No customer investment analysis found."
            BuildAnalysisColumns(grid.Columns)
            Return grid
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildMainContent(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(CreateLiteral(vbLf &
                "    <section class=""panel-card history-shell"">" & vbLf &
                "        <div class=""panel-card-header"">" & vbLf &
                "            <div>" & vbLf &
                "                <span class=""section-kicker"">Reports</span>" & vbLf &
                "                <h2>Customer Investment Report</h2>" & vbLf &
                "                <p>Compare customer investment support against achieved sales, benchmark target, and monthly performance.</p>" & vbLf &
                "            </div>" & vbLf &
                "            <div class=""security-actions report-print-actions""><a href=""javascript:window.print();"" class=""button button-secondary button-inline"">Print</a></div>" & vbLf &
                "        </div>" & vbLf &
                "        "))
            parser.AddParsedSubObject(BuildMessageLabel())
            parser.AddParsedSubObject(CreateLiteral(vbLf &
                "        <div class=""dashboard-kpi-strip report-kpi-strip"">" & vbLf &
                "            <article class=""panel-card"">" & vbLf &
                "                <span class=""panel-label"">Invested customers</span>" & vbLf &
                "                <strong class=""metric-value"">"))
            parser.AddParsedSubObject(BuildCustomerCountLiteral())
            parser.AddParsedSubObject(CreateLiteral("</strong>" & vbLf &
                "                <span class=""muted"">Customers in selected range</span>" & vbLf &
                "            </article>" & vbLf &
                "            <article class=""panel-card"">" & vbLf &
                "                <span class=""panel-label"">Total investment</span>" & vbLf &
                "                <strong class=""metric-value"">"))
            parser.AddParsedSubObject(BuildTotalInvestmentLiteral())
            parser.AddParsedSubObject(CreateLiteral("</strong>" & vbLf &
                "                <span class=""muted"">Combined invested amount</span>" & vbLf &
                "            </article>" & vbLf &
                "            <article class=""panel-card"">" & vbLf &
                "                <span class=""panel-label"">Total sales</span>" & vbLf &
                "                <strong class=""metric-value"">"))
            parser.AddParsedSubObject(BuildTotalSalesLiteral())
            parser.AddParsedSubObject(CreateLiteral("</strong>" & vbLf &
                "                <span class=""muted"">Sales after investment</span>" & vbLf &
                "            </article>" & vbLf &
                "            <article class=""panel-card"">" & vbLf &
                "                <span class=""panel-label"">Average ratio</span>" & vbLf &
                "                <strong class=""metric-value"">"))
            parser.AddParsedSubObject(BuildAverageRatioLiteral())
            parser.AddParsedSubObject(CreateLiteral("</strong>" & vbLf &
                "                <span class=""muted"">Sales to investment multiple</span>" & vbLf &
                "            </article>" & vbLf &
                "        </div>" & vbLf &
                "        <div class=""transactions-filter-grid"">" & vbLf &
                "            <div><label for=""txtFromDate"">From date</label>"))
            parser.AddParsedSubObject(BuildFromDateTextBox())
            parser.AddParsedSubObject(CreateLiteral("</div>" & vbLf &
                "            <div><label for=""txtToDate"">To date</label>"))
            parser.AddParsedSubObject(BuildToDateTextBox())
            parser.AddParsedSubObject(CreateLiteral("</div>" & vbLf &
                "            <div><label for=""ddlCustomer"">Customer</label>"))
            parser.AddParsedSubObject(BuildCustomerDropDown())
            parser.AddParsedSubObject(CreateLiteral("</div>" & vbLf &
                "            <div><label for=""ddlInvestmentType"">Investment type</label>"))
            parser.AddParsedSubObject(BuildInvestmentTypeDropDown())
            parser.AddParsedSubObject(CreateLiteral("</div>" & vbLf &
                "            <div><label for=""ddlBenchmark"">Benchmark</label>"))
            parser.AddParsedSubObject(BuildBenchmarkDropDown())
            parser.AddParsedSubObject(CreateLiteral("</div>" & vbLf &
                "            <div class=""align-end filter-action-inline"">" & vbLf &
                "                "))
            parser.AddParsedSubObject(BuildLoadButton())
            parser.AddParsedSubObject(CreateLiteral(vbLf &
                "                "))
            parser.AddParsedSubObject(BuildClearButton())
            parser.AddParsedSubObject(CreateLiteral(vbLf &
                "            </div>" & vbLf &
                "        </div>" & vbLf &
                "        <div class=""history-grid-shell"">" & vbLf &
                "            "))
            parser.AddParsedSubObject(BuildAnalysisGrid())
            parser.AddParsedSubObject(CreateLiteral(vbLf &
                "        </div>" & vbLf &
                "    </section>" & vbLf))
        End Sub

        <DebuggerNonUserCode()>
        Private Sub BuildControlTree(page As reports_customerinvestmentreport_aspx)
            page.Title = "Customer Investment Report"
            page.MasterPageFile = "~/MasterPages/Site.master"
            page.MaintainScrollPositionOnPostBack = True
            Me.InitializeCulture()
            Me.AddContentTemplate("TitleContent", New CompiledTemplateBuilder(AddressOf BuildTitleContent))
            Me.AddContentTemplate("MainContent", New CompiledTemplateBuilder(AddressOf BuildMainContent))
            Dim parser As IParserAccessor = page
            parser.AddParsedSubObject(New LiteralControl(vbLf))
            parser.AddParsedSubObject(New LiteralControl(vbLf))
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            Me.AddWrappedFileDependencies(fileDependencies)
            Me.Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 724826611
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
