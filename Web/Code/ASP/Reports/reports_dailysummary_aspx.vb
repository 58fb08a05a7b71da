' Builds the daily summary report page at run time by adding controls and literal markup, instead
' of reading them from markup. FrameworkInitialize calls BuildControlTree, which sets the title,
' master page and scroll behaviour, then registers two content templates for the master's
' TitleContent and MainContent placeholders. When MainContent is instantiated, BuildMainContent
' interleaves literal HTML with the date boxes, search box, buttons, message label and grid. Each
' Build helper assigns its control to the matching page field (txtFromDate, btnSearch and so on)
' so the page's code can use it. The shared dependency list is built on the first construction in
' the AppDomain and attached to every instance.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class reports_dailysummary_aspx
        Inherits Global.Reports_DailySummaryPage
        Implements System.Web.SessionState.IRequiresSessionState

        ''' <summary>
        ''' Set once the first constructor has filled _fileDependencies; because it is Shared, later
        ''' instances skip rebuilding the list.
        ''' </summary>
        Private Shared _initialized As Boolean
        ''' <summary>
        ''' Wrapped list of the page, master page and their code files, attached to each instance in
        ''' FrameworkInitialize.
        ''' </summary>
        Private Shared _fileDependencies As Object

        Public Sub New()
            AppRelativeVirtualPath = "~/Reports/DailySummary.aspx"
            If Not _initialized Then
                ' dependencies(3) declares four slots, indexes 0 through 3, one per path below.
                Dim dependencies(3) As String
                dependencies(0) = "~/Reports/DailySummary.aspx"
                dependencies(1) = "~/MasterPages/Site.master"
                dependencies(2) = "~/MasterPages/Site.master.vb"
                dependencies(3) = "~/Reports/DailySummary.aspx.vb"
                _fileDependencies = GetWrappedFileDependencies(dependencies)
                _initialized = True
            End If
            Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' False stops ASP.NET from wiring Page_* methods to events by name for this page.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Uses HttpRuntime.WebObjectActivator when one is registered, so a dependency-injection
        ''' provider can supply the control; otherwise it falls back to the parameterless
        ''' constructor required by the New constraint.
        ''' </summary>
        Private Shared Function CreateControl(Of T As {Control, New})() As T
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            If activator IsNot Nothing Then
                Return CType(activator.GetService(GetType(T)), T)
            End If
            Return New T()
        End Function

        ''' <summary>
        ''' Ties static markup to this page as its TemplateControl, like the server controls built
        ''' below.
        ''' </summary>
        Private Function CreateLiteral(text As String) As LiteralControl
            Dim literal As New LiteralControl(text)
            literal.TemplateControl = Me
            Return literal
        End Function

        ''' <summary>
        ''' Template callback for TitleContent; it adds only the heading text.
        ''' </summary>
        Private Sub BuildTitleContent(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(CreateLiteral("Daily Summary"))
        End Sub

        ''' <summary>
        ''' TextMode Date renders an HTML date input, which submits its value as yyyy-MM-dd.
        ''' </summary>
        Private Function BuildFromDate() As TextBox
            Dim textBox As TextBox = CreateControl(Of TextBox)()
            ' The field is assigned before configuration so the page's code reads the same
            ' instance that ends up in the tree.
            txtFromDate = textBox
            textBox.TemplateControl = Me
            ' The skin is applied before the explicit settings, so the ID, mode and CSS class set
            ' below override any skin values.
            textBox.ApplyStyleSheetSkin(Me)
            textBox.ID = "txtFromDate"
            textBox.TextMode = TextBoxMode.Date
            textBox.CssClass = "text-input"
            Return textBox
        End Function

        ''' <summary>
        ''' Same steps as BuildFromDate, for the upper date bound.
        ''' </summary>
        Private Function BuildToDate() As TextBox
            Dim textBox As TextBox = CreateControl(Of TextBox)()
            txtToDate = textBox
            textBox.TemplateControl = Me
            textBox.ApplyStyleSheetSkin(Me)
            textBox.ID = "txtToDate"
            textBox.TextMode = TextBoxMode.Date
            textBox.CssClass = "text-input"
            Return textBox
        End Function

        ''' <summary>
        ''' The placeholder goes through IAttributeAccessor because TextBox has no placeholder
        ''' property, so it renders as a raw HTML attribute.
        ''' </summary>
        Private Function BuildSearch() As TextBox
            Dim textBox As TextBox = CreateControl(Of TextBox)()
            txtSearch = textBox
            textBox.TemplateControl = Me
            textBox.ApplyStyleSheetSkin(Me)
            textBox.ID = "txtSearch"
            textBox.CssClass = "text-input"
            CType(textBox, IAttributeAccessor).SetAttribute("placeholder", "Date text")
            Return textBox
        End Function

        ''' <summary>
        ''' No Click handler is attached here; any handler must be wired elsewhere.
        ''' </summary>
        Private Function BuildSearchButton() As Button
            Dim button As Button = CreateControl(Of Button)()
            btnSearch = button
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me)
            button.ID = "btnSearch"
            button.Text = "Search"
            button.CssClass = "button button-primary button-inline"
            Return button
        End Function

        Private Function BuildClearButton() As Button
            Dim button As Button = CreateControl(Of Button)()
            btnClear = button
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me)
            button.ID = "btnClear"
            button.Text = "Clear"
            button.CssClass = "button button-secondary button-inline"
            ' With CausesValidation False, Clear posts back even when page validators would fail.
            button.CausesValidation = False
            Return button
        End Function

        ''' <summary>
        ''' The label sits between the filter row and the grid and carries status text.
        ''' </summary>
        Private Function BuildMessageLabel() As Label
            Dim label As Label = CreateControl(Of Label)()
            lblMessage = label
            label.TemplateControl = Me
            label.ApplyStyleSheetSkin(Me)
            label.ID = "lblMessage"
            label.CssClass = "status-message"
            Return label
        End Function

        ''' <summary>
        ''' DataFormatString is applied through String.Format, so "{0:N2}" shows 1234.5 as
        ''' "1,234.50" under an en-US culture.
        ''' </summary>
        Private Shared Function CreateBoundField(dataField As String, headerText As String, formatString As String) As BoundField
            Dim field As New BoundField()
            field.DataField = dataField
            field.HeaderText = headerText
            field.DataFormatString = formatString
            Return field
        End Function

        ''' <summary>
        ''' The order here sets the left-to-right column order. Each DataField must name a field of
        ''' the bound rows, or DataBind throws. dd-MMM-yyyy gives a two-digit day, an abbreviated
        ''' month name and a four-digit year.
        ''' </summary>
        Private Sub BuildSummaryColumns(columns As DataControlFieldCollection)
            columns.Add(CreateBoundField("SummaryDate", "Date", "{0:dd-MMM-yyyy}"))
            columns.Add(CreateBoundField("PurchaseAmount", "Purchase", "{0:N2}"))
            columns.Add(CreateBoundField("SalesAmount", "Sales", "{0:N2}"))
            columns.Add(CreateBoundField("SalesReturnAmount", "Sales Return", "{0:N2}"))
            columns.Add(CreateBoundField("NetSalesAmount", "Net Sales", "{0:N2}"))
            columns.Add(CreateBoundField("ExpenseAmount", "Expenses", "{0:N2}"))
            columns.Add(CreateBoundField("NetBusinessAmount", "Net Position", "{0:N2}"))
        End Sub

        ''' <summary>
        ''' With AutoGenerateColumns False, only the seven columns from BuildSummaryColumns appear.
        ''' ShowFooter adds a footer row that stays empty unless other code fills it.
        ''' </summary>
        Private Function BuildSummaryGrid() As GridView
            Dim grid As GridView = CreateControl(Of GridView)()
            gvDailySummary = grid
            grid.TemplateControl = Me
            grid.ApplyStyleSheetSkin(Me)
            grid.ID = "gvDailySummary"
            grid.AutoGenerateColumns = False
            grid.CssClass = "data-grid history-grid compact-grid"
            grid.ShowFooter = True
            grid.GridLines = GridLines.None
            BuildSummaryColumns(grid.Columns)
            Return grid
        End Function

        ''' <summary>
        ''' Template callback for MainContent. The order of AddParsedSubObject calls is the render
        ''' order, so each control must sit between the literals that open and close its div or the
        ''' HTML nesting breaks.
        ''' </summary>
        Private Sub BuildMainContent(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(CreateLiteral(vbLf &
                "    <section class=""panel-card history-shell"">" & vbLf &
                "        <div class=""panel-card-header"">" & vbLf &
                "            <div>" & vbLf &
                "                <span class=""section-kicker"">Reports</span>" & vbLf &
                "                <h2>Daily Summary</h2>" & vbLf &
                "                <p>Track business movement day by day across purchases, sales, returns, and expenses.</p>" & vbLf &
                "            </div>" & vbLf &
                "            <div class=""security-actions report-print-actions"">" & vbLf &
                "                <a href=""javascript:window.print();"" class=""button button-secondary button-inline"">Print</a>" & vbLf &
                "            </div>" & vbLf &
                "        </div>" & vbLf &
                "        <div class=""transactions-filter-grid"">" & vbLf &
                "            <div><label for=""txtFromDate"">From date</label>"))
            parser.AddParsedSubObject(BuildFromDate())
            parser.AddParsedSubObject(CreateLiteral("</div>" & vbLf &
                "            <div><label for=""txtToDate"">To date</label>"))
            parser.AddParsedSubObject(BuildToDate())
            parser.AddParsedSubObject(CreateLiteral("</div>" & vbLf &
                "            <div class=""report-search-cell""><label for=""txtSearch"">Search</label>"))
            parser.AddParsedSubObject(BuildSearch())
            parser.AddParsedSubObject(CreateLiteral("</div>" & vbLf &
                "            <div class=""inline-report-actions align-end"">" & vbLf &
                "                "))
            ' The literal after each button only adds indentation whitespace between the inline
            ' buttons.
            parser.AddParsedSubObject(BuildSearchButton())
            parser.AddParsedSubObject(CreateLiteral(vbLf & "                "))
            parser.AddParsedSubObject(BuildClearButton())
            parser.AddParsedSubObject(CreateLiteral(vbLf &
                "            </div>" & vbLf &
                "        </div>" & vbLf &
                "        "))
            parser.AddParsedSubObject(BuildMessageLabel())
            parser.AddParsedSubObject(CreateLiteral(vbLf &
                "        <div class=""history-grid-shell"">" & vbLf &
                "            "))
            parser.AddParsedSubObject(BuildSummaryGrid())
            parser.AddParsedSubObject(CreateLiteral(vbLf &
                "        </div>" & vbLf &
                "    </section>" & vbLf))
        End Sub

        ''' <summary>
        ''' Page settings are applied before the templates are registered; MasterPageFile must be
        ''' set this early because ASP.NET rejects changes to it after PreInit.
        ''' </summary>
        Private Sub BuildControlTree(page As reports_dailysummary_aspx)
            page.Title = "Daily Summary"
            page.MasterPageFile = "~/MasterPages/Site.master"
            page.MaintainScrollPositionOnPostBack = True
            ' Culture is set here, before any control formats values.
            InitializeCulture()
            ' CompiledTemplateBuilder defers each Build method until the master page instantiates
            ' the matching ContentPlaceHolder.
            AddContentTemplate("TitleContent", New CompiledTemplateBuilder(AddressOf BuildTitleContent))
            AddContentTemplate("MainContent", New CompiledTemplateBuilder(AddressOf BuildMainContent))
            Dim parser As IParserAccessor = page
            parser.AddParsedSubObject(New LiteralControl(vbLf))
            parser.AddParsedSubObject(New LiteralControl(vbLf))
        End Sub

        ''' <summary>
        ''' The base method runs first, then the tree is built, then the shared dependencies are
        ''' attached to this instance.
        ''' </summary>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            AddWrappedFileDependencies(_fileDependencies)
            ' Turns on request validation, so later reads of Form, QueryString and Cookies are
            ' checked for markup-like input.
            Request.ValidateInput()
        End Sub

        ''' <summary>
        ''' Returns the same constant for every instance of this page type.
        ''' </summary>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -483979631
        End Function

        Public Overrides Sub ProcessRequest(context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
