Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class reports_loyaltyreports_aspx
        Inherits Global.Reports_LoyaltyReportsPage

        Public Sub New()
            Me.AppRelativeVirtualPath = "~/Reports/LoyaltyReports.aspx"
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree()
            Me.Request.ValidateInput()
        End Sub

        Private Sub BuildControlTree()
            Me.Title = "Loyalty Reports"
            Me.MasterPageFile = "~/MasterPages/Site.master"
            Me.MaintainScrollPositionOnPostBack = True
            Me.InitializeCulture()
            Me.AddContentTemplate("TitleContent", New CompiledTemplateBuilder(AddressOf BuildLoyaltyReportTitle))
            Me.AddContentTemplate("MainContent", New CompiledTemplateBuilder(AddressOf BuildLoyaltyReportMain))
            Dim parser As IParserAccessor = Me
            parser.AddParsedSubObject(New LiteralControl(vbLf))
            parser.AddParsedSubObject(New LiteralControl(vbLf))
        End Sub

        Private Sub BuildLoyaltyReportTitle(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(CreateLiteral("Loyalty Reports"))
        End Sub

        Private Sub BuildLoyaltyReportMain(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(CreateLiteral(vbLf & "    <section class=""panel-card history-shell"">" & vbLf &
                "        <div class=""panel-card-header""><div><span class=""section-kicker"">Reports</span><h2>Loyalty Reports</h2><p>Review balances, earned, redeemed, expired points, top loyal customers, and liability.</p></div><div class=""security-actions report-print-actions""><a href=""javascript:window.print();"" class=""button button-secondary button-inline"">Print</a></div></div>" & vbLf &
                "        <div class=""dashboard-kpi-strip report-kpi-strip"">" & vbLf &
                "            <article class=""panel-card""><span class=""panel-label"">Customers with points</span><strong class=""metric-value"">"))
            parser.AddParsedSubObject(BuildLitCustomers())
            parser.AddParsedSubObject(CreateLiteral("</strong></article>" & vbLf &
                "            <article class=""panel-card""><span class=""panel-label"">Points earned</span><strong class=""metric-value"">"))
            parser.AddParsedSubObject(BuildLitEarned())
            parser.AddParsedSubObject(CreateLiteral("</strong></article>" & vbLf &
                "            <article class=""panel-card""><span class=""panel-label"">Points redeemed</span><strong class=""metric-value"">"))
            parser.AddParsedSubObject(BuildLitRedeemed())
            parser.AddParsedSubObject(CreateLiteral("</strong></article>" & vbLf &
                "            <article class=""panel-card""><span class=""panel-label"">Outstanding liability</span><strong class=""metric-value"">"))
            parser.AddParsedSubObject(BuildLitLiability())
            parser.AddParsedSubObject(CreateLiteral("</strong></article>" & vbLf &
                "        </div>" & vbLf &
                "        <div class=""transactions-filter-grid"">" & vbLf &
                "            <div><label for=""txtFromDate"">From date</label>"))
            parser.AddParsedSubObject(BuildTxtFromDate())
            parser.AddParsedSubObject(CreateLiteral("</div>" & vbLf &
                "            <div><label for=""txtToDate"">To date</label>"))
            parser.AddParsedSubObject(BuildTxtToDate())
            parser.AddParsedSubObject(CreateLiteral("</div>" & vbLf &
                "            <div class=""align-end filter-action-inline"">"))
            parser.AddParsedSubObject(BuildBtnLoad())
            parser.AddParsedSubObject(CreateLiteral("</div>" & vbLf &
                "        </div>" & vbLf &
                "        <div class=""history-grid-shell"">" & vbLf &
                "            "))
            parser.AddParsedSubObject(BuildGvTopCustomers())
            parser.AddParsedSubObject(CreateLiteral(vbLf & "        </div>" & vbLf &
                "        <div class=""history-grid-shell"">" & vbLf &
                "            "))
            parser.AddParsedSubObject(BuildGvActivity())
            parser.AddParsedSubObject(CreateLiteral(vbLf & "        </div>" & vbLf &
                "    </section>" & vbLf))
        End Sub

        Private Function CreateLiteral(text As String) As LiteralControl
            Dim literal As New LiteralControl(text)
            literal.TemplateControl = Me
            Return literal
        End Function

        Private Shared Function CreateControl(Of T As New)() As T
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            If activator IsNot Nothing Then
                Return CType(activator.GetService(GetType(T)), T)
            End If
            Return New T()
        End Function

        Private Function BuildLitCustomers() As Literal
            Dim lit As Literal = CreateControl(Of Literal)()
            litCustomers = lit
            lit.TemplateControl = Me
            lit.ID = "litCustomers"
            Return lit
        End Function

        Private Function BuildLitEarned() As Literal
            Dim lit As Literal = CreateControl(Of Literal)()
            litEarned = lit
            lit.TemplateControl = Me
            lit.ID = "litEarned"
            Return lit
        End Function

        Private Function BuildLitRedeemed() As Literal
            Dim lit As Literal = CreateControl(Of Literal)()
            litRedeemed = lit
            lit.TemplateControl = Me
            lit.ID = "litRedeemed"
            Return lit
        End Function

        Private Function BuildLitLiability() As Literal
            Dim lit As Literal = CreateControl(Of Literal)()
            litLiability = lit
            lit.TemplateControl = Me
            lit.ID = "litLiability"
            Return lit
        End Function

        Private Function BuildTxtFromDate() As TextBox
            Dim box As TextBox = CreateControl(Of TextBox)()
            txtFromDate = box
            box.TemplateControl = Me
            box.ApplyStyleSheetSkin(Me)
            box.ID = "txtFromDate"
            box.TextMode = TextBoxMode.Date
            box.CssClass = "text-input"
            Return box
        End Function

        Private Function BuildTxtToDate() As TextBox
            Dim box As TextBox = CreateControl(Of TextBox)()
            txtToDate = box
            box.TemplateControl = Me
            box.ApplyStyleSheetSkin(Me)
            box.ID = "txtToDate"
            box.TextMode = TextBoxMode.Date
            box.CssClass = "text-input"
            Return box
        End Function

        Private Function BuildBtnLoad() As Button
            Dim btn As Button = CreateControl(Of Button)()
            btnLoad = btn
            btn.TemplateControl = Me
            btn.ApplyStyleSheetSkin(Me)
            btn.ID = "btnLoad"
            btn.Text = "Load"
            btn.CssClass = "button button-primary button-inline"
            Return btn
        End Function

        Private Shared Function CreateBoundField(dataField As String, headerText As String) As BoundField
            Dim field As New BoundField()
            field.DataField = dataField
            field.HeaderText = headerText
            Return field
        End Function

        Private Shared Function CreateBoundField(dataField As String, headerText As String, dataFormatString As String) As BoundField
            Dim field As BoundField = CreateBoundField(dataField, headerText)
            field.DataFormatString = dataFormatString
            Return field
        End Function

        Private Function BuildGvTopCustomers() As GridView
            Dim grid As GridView = CreateControl(Of GridView)()
            gvTopCustomers = grid
            grid.TemplateControl = Me
            grid.ApplyStyleSheetSkin(Me)
            grid.ID = "gvTopCustomers"
            grid.AutoGenerateColumns = False
            grid.CssClass = "data-grid history-grid compact-grid"
            grid.GridLines = GridLines.None
            grid.EmptyDataText = "No loyalty customers found."
            grid.Columns.Add(CreateBoundField("CustomerName", "Customer"))
            grid.Columns.Add(CreateBoundField("TierName", "Tier"))
            grid.Columns.Add(CreateBoundField("AvailablePoints", "Balance", "{0:N2}"))
            grid.Columns.Add(CreateBoundField("LifetimeSales", "Lifetime Sales", "{0:N2}"))
            grid.Columns.Add(CreateBoundField("LastActivityDate", "Last Activity", "{0:MM/dd/yyyy}"))
            Return grid
        End Function

        Private Function BuildGvActivity() As GridView
            Dim grid As GridView = CreateControl(Of GridView)()
            gvActivity = grid
            grid.TemplateControl = Me
            grid.ApplyStyleSheetSkin(Me)
            grid.ID = "gvActivity"
            grid.AutoGenerateColumns = False
            grid.CssClass = "data-grid history-grid compact-grid"
            grid.GridLines = GridLines.None
            grid.EmptyDataText = "No loyalty activity found."
            grid.Columns.Add(CreateBoundField("EntryDate", "Date", "{0:MM/dd/yyyy}"))
            grid.Columns.Add(CreateBoundField("CustomerName", "Customer"))
            grid.Columns.Add(CreateBoundField("TransactionType", "Type"))
            grid.Columns.Add(CreateBoundField("PointsDelta", "Points", "{0:N2}"))
            grid.Columns.Add(CreateBoundField("MonetaryValue", "Amount", "{0:N2}"))
            grid.Columns.Add(CreateBoundField("BalanceAfter", "Balance", "{0:N2}"))
            Return grid
        End Function

    End Class

End Namespace
