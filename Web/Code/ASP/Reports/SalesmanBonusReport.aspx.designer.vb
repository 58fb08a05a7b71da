Imports System.Globalization
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class reports_salesmanbonusreport_aspx
        Inherits Global.Reports_SalesmanBonusReportPage

        Private Shared initialized As Boolean
        Private Shared fileDependencies As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/Reports/SalesmanBonusReport.aspx"
            If Not initialized Then
                Dim dependencies(3) As String
                dependencies(0) = "~/Reports/SalesmanBonusReport.aspx"
                dependencies(1) = "~/MasterPages/Site.master"
                dependencies(2) = "~/MasterPages/Site.master.vb"
                dependencies(3) = "~/Reports/SalesmanBonusReport.aspx.vb"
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

        Private Shared Function CreateControl(Of T As {Control, New})() As T
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                Return CType(HttpRuntime.WebObjectActivator.GetService(GetType(T)), T)
            End If
            Return New T()
        End Function

        Private Function CreateLiteral(text As String) As LiteralControl
            Dim literal As New LiteralControl(text)
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildTitleContent(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(CreateLiteral("Salesman Performance Report"))
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildLblMessage() As Label
            Dim ctrl As Label = CreateControl(Of Label)()
            lblMessage = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblMessage"
            ctrl.CssClass = "status-message"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildDdlPeriodType() As DropDownList
            Dim ctrl As DropDownList = CreateControl(Of DropDownList)()
            ddlPeriodType = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ddlPeriodType"
            ctrl.CssClass = "text-input"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTxtFromDate() As TextBox
            Dim ctrl As TextBox = CreateControl(Of TextBox)()
            txtFromDate = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtFromDate"
            ctrl.TextMode = TextBoxMode.Date
            ctrl.CssClass = "text-input"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTxtToDate() As TextBox
            Dim ctrl As TextBox = CreateControl(Of TextBox)()
            txtToDate = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtToDate"
            ctrl.TextMode = TextBoxMode.Date
            ctrl.CssClass = "text-input"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildDdlSalesPerson() As DropDownList
            Dim ctrl As DropDownList = CreateControl(Of DropDownList)()
            ddlSalesPerson = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ddlSalesPerson"
            ctrl.CssClass = "text-input"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildBtnLoad() As Button
            Dim ctrl As Button = CreateControl(Of Button)()
            btnLoad = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnLoad"
            ctrl.Text = "Load"
            ctrl.CssClass = "button button-primary button-inline"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Shared Function BuildBoundField(dataField As String, headerText As String, dataFormatString As String) As BoundField
            Dim field As New BoundField()
            field.DataField = dataField
            field.HeaderText = headerText
            If dataFormatString IsNot Nothing Then
                field.DataFormatString = dataFormatString
            End If
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildVoucherLink() As HyperLink
            Dim ctrl As HyperLink = CreateControl(Of HyperLink)()
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lnkPostBonusVoucher"
            ctrl.CssClass = "icon-action icon-action-add"
            ctrl.ToolTip = "Post bonus voucher"
            Dim icon As New LiteralControl(vbLf & "                                <svg viewBox=""0 0 24 24""><path d=""M19 13h-6v6h-2v-6H5v-2h6V5h2v6h6z""></path></svg>" & vbLf & "                            ")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(icon)
            AddHandler ctrl.DataBinding, AddressOf VoucherLink_DataBinding
            Return ctrl
        End Function

        Public Sub VoucherLink_DataBinding(sender As Object, e As EventArgs)
            Dim link As HyperLink = CType(sender, HyperLink)
            link.NavigateUrl = "~/BonusVoucher.aspx?period=" & Me.Server.UrlEncode(ddlPeriodType.SelectedValue) &
                "&from=" & Me.Server.UrlEncode(txtFromDate.Text) &
                "&to=" & Me.Server.UrlEncode(txtToDate.Text) &
                "&salesPersonId=" & Convert.ToString(Me.Eval("SalesPersonId"), CultureInfo.InvariantCulture)
        End Sub

        <DebuggerNonUserCode()>
        Private Sub BuildVoucherTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(CreateLiteral(vbLf & "                            "))
            parser.AddParsedSubObject(BuildVoucherLink())
            parser.AddParsedSubObject(CreateLiteral(vbLf & "                        "))
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildVoucherField() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildVoucherTemplate, Nothing)
            field.HeaderText = "Voucher"
            field.HeaderStyle.CssClass = "grid-col-action"
            field.ItemStyle.CssClass = "grid-col-action"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildPerformanceColumns(columns As DataControlFieldCollection)
            columns.Add(BuildBoundField("SalesPersonName", "Salesman", Nothing))
            columns.Add(BuildBoundField("TotalSales", "Total Sales", "{0:N2}"))
            columns.Add(BuildBoundField("TotalInvoices", "Invoices", Nothing))
            columns.Add(BuildBoundField("ReturnsAmount", "Returns", "{0:N2}"))
            columns.Add(BuildBoundField("AdjustedSales", "Adjusted Sales", "{0:N2}"))
            columns.Add(BuildBoundField("TargetAmount", "Target", "{0:N2}"))
            columns.Add(BuildBoundField("AchievedPercent", "Achieved %", "{0:N2}"))
            columns.Add(BuildBoundField("AppliedRule", "Applied Rule", Nothing))
            columns.Add(BuildBoundField("GrossBonus", "Gross Bonus", "{0:N2}"))
            columns.Add(BuildBoundField("ReturnDeduction", "Return Deduction", "{0:N2}"))
            columns.Add(BuildBoundField("NetBonus", "Net Bonus", "{0:N2}"))
            columns.Add(BuildBoundField("PaidAmount", "Paid", "{0:N2}"))
            columns.Add(BuildBoundField("PendingAmount", "Pending", "{0:N2}"))
            columns.Add(BuildVoucherField())
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildGvPerformance() As GridView
            Dim ctrl As GridView = CreateControl(Of GridView)()
            gvPerformance = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "gvPerformance"
            ctrl.AutoGenerateColumns = False
            ctrl.CssClass = "data-grid history-grid compact-grid"
            ctrl.GridLines = GridLines.None
            ctrl.ShowFooter = True
            ctrl.EmptyDataText = "Run bonus calculation first for this period."
            BuildPerformanceColumns(ctrl.Columns)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildMainContent(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(CreateLiteral(vbLf &
                "    <section class=""panel-card history-shell"">" & vbLf &
                "        <div class=""panel-card-header"">" & vbLf &
                "            <div>" & vbLf &
                "                <span class=""section-kicker"">Reports</span>" & vbLf &
                "                <h2>Salesman Performance Report</h2>" & vbLf &
                "                <p>Track total sales, returns, targets, and bonus by salesman for the selected bonus period.</p>" & vbLf &
                "            </div>" & vbLf &
                "            <div class=""security-actions report-print-actions""><a href=""javascript:window.print();"" class=""button button-secondary button-inline"">Print</a></div>" & vbLf &
                "        </div>" & vbLf &
                "        "))
            parser.AddParsedSubObject(BuildLblMessage())
            parser.AddParsedSubObject(CreateLiteral(vbLf & "        <div class=""transactions-filter-grid"">" & vbLf & "            <div><label for=""ddlPeriodType"">Period type</label>"))
            parser.AddParsedSubObject(BuildDdlPeriodType())
            parser.AddParsedSubObject(CreateLiteral("</div>" & vbLf & "            <div><label for=""txtFromDate"">From date</label>"))
            parser.AddParsedSubObject(BuildTxtFromDate())
            parser.AddParsedSubObject(CreateLiteral("</div>" & vbLf & "            <div><label for=""txtToDate"">To date</label>"))
            parser.AddParsedSubObject(BuildTxtToDate())
            parser.AddParsedSubObject(CreateLiteral("</div>" & vbLf & "            <div><label for=""ddlSalesPerson"">Salesman</label>"))
            parser.AddParsedSubObject(BuildDdlSalesPerson())
            parser.AddParsedSubObject(CreateLiteral("</div>" & vbLf & "            <div class=""align-end filter-action-inline"">"))
            parser.AddParsedSubObject(BuildBtnLoad())
            parser.AddParsedSubObject(CreateLiteral("</div>" & vbLf & "        </div>" & vbLf & "        <div class=""history-grid-shell"">" & vbLf & "            "))
            parser.AddParsedSubObject(BuildGvPerformance())
            parser.AddParsedSubObject(CreateLiteral(vbLf & "        </div>" & vbLf & "    </section>" & vbLf))
        End Sub

        <DebuggerNonUserCode()>
        Private Sub BuildControlTree(page As reports_salesmanbonusreport_aspx)
            page.Title = "Salesman Performance Report"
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
            Return -672313340
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
