' Builds the Sales Reports page's control tree and wires it into the site master page.
' BuildControlTree sets the title and master page, then registers two content templates. Their
' build methods put the filter form, buttons, status label and report grid together as HTML
' literals placed between server controls. The constructor builds the file dependency list once
' per app domain, and FrameworkInitialize attaches it to every instance after the tree is built.
' Each control builder assigns the new control to a page member before configuring it, so page
' logic can reach it by name.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class reports_salesreport_aspx
        Inherits Global.Reports_SalesReportPage
        Implements System.Web.SessionState.IRequiresSessionState

        ''' <summary>
        ''' Shared by every instance in the app domain; it becomes True after the first
        ''' construction, so the dependency list is built only once.
        ''' </summary>
        Private Shared initialized As Boolean
        ''' <summary>
        ''' Holds the wrapped dependency list from the first construction. FrameworkInitialize hands
        ''' it to every later instance.
        ''' </summary>
        Private Shared fileDependencies As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            ' The page resolves "~" paths against this app-relative path, such as the master page
            ' and the print links in the grid.
            Me.AppRelativeVirtualPath = "~/Reports/SalesReport.aspx"
            If Not initialized Then
                ' A VB array declared with upper bound 3 has four slots, 0 through 3, one for each
                ' path assigned below.
                Dim dependencies(3) As String
                dependencies(0) = "~/Reports/SalesReport.aspx"
                dependencies(1) = "~/MasterPages/Site.master"
                dependencies(2) = "~/MasterPages/Site.master.vb"
                dependencies(3) = "~/Reports/SalesReport.aspx.vb"
                fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                initialized = True
            End If
            ' ScriptTimeout is in seconds and is set on every construction, not only the first.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False turns off wiring of handlers by naming convention. Page and control
        ''' events must be hooked explicitly, for example with Handles clauses.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <DebuggerNonUserCode()>
        Private Function BuildTitleLiteral() As LiteralControl
            Dim literal As New LiteralControl("Sales Reports")
            ' Linking the literal to this page gives it the page as its template context, the same
            ' as every other control built here.
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildTitleContent(ByVal container As Control)
            Dim literal As LiteralControl = BuildTitleLiteral()
            ' Any Control converts to IParserAccessor, so the literal joins the container as a
            ' parsed child.
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(literal)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildHeaderLiteral() As LiteralControl
            ' Opens the section, header, print link and filter grid, and leaves the "From date"
            ' cell open. The next TextBox renders inside that cell, and BuildToDateLabelLiteral
            ' closes it.
            Dim literal As New LiteralControl(vbLf &
                "    <section class=""panel-card history-shell"">" & vbLf &
                "        <div class=""panel-card-header"">" & vbLf &
                "            <div>" & vbLf &
                "                <span class=""section-kicker"">Reports</span>" & vbLf &
                "                <h2>Sales Reports</h2>" & vbLf &
                "                <p>Invoice-level sales analysis with search criteria and totals.</p>" & vbLf &
                "            </div>" & vbLf &
                "            <div class=""security-actions report-print-actions"">" & vbLf &
                "                <a href=""javascript:window.print();"" class=""button button-secondary button-inline"">Print</a>" & vbLf &
                "            </div>" & vbLf &
                "        </div>" & vbLf &
                "        <div class=""transactions-filter-grid"">" & vbLf &
                "            <div><label for=""txtFromDate"">From date</label>")
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTxtFromDate() As TextBox
            ' When a web object activator is registered, the TextBox comes from it so it can be
            ' created by dependency injection; otherwise it is constructed directly.
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim box As TextBox
            If activator IsNot Nothing Then
                box = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                box = New TextBox()
            End If
            ' Storing the control in the page member first lets page logic read its value after
            ' postback through txtFromDate.
            txtFromDate = box
            box.TemplateControl = Me
            ' The theme skin is applied before the properties below are set, so the explicit ID,
            ' TextMode and CssClass override any skin values.
            box.ApplyStyleSheetSkin(Me)
            box.ID = "txtFromDate"
            ' Date mode renders an HTML date input. Browsers submit its value in yyyy-MM-dd form
            ' whatever the user's locale.
            box.TextMode = TextBoxMode.Date
            box.CssClass = "text-input"
            Return box
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildToDateLabelLiteral() As LiteralControl
            ' Closes the From date cell and opens the To date cell, where BuildTxtToDate's box
            ' renders.
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div><label for=""txtToDate"">To date</label>")
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTxtToDate() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim box As TextBox
            If activator IsNot Nothing Then
                box = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                box = New TextBox()
            End If
            txtToDate = box
            box.TemplateControl = Me
            box.ApplyStyleSheetSkin(Me)
            box.ID = "txtToDate"
            ' Same date input as txtFromDate; the two boxes together give the report's date range.
            box.TextMode = TextBoxMode.Date
            box.CssClass = "text-input"
            Return box
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildSearchLabelLiteral() As LiteralControl
            ' Closes the To date cell and opens the search cell, whose label targets txtSearch.
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div class=""report-search-cell""><label for=""txtSearch"">Search</label>")
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTxtSearch() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim box As TextBox
            If activator IsNot Nothing Then
                box = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                box = New TextBox()
            End If
            txtSearch = box
            box.TemplateControl = Me
            box.ApplyStyleSheetSkin(Me)
            box.ID = "txtSearch"
            box.CssClass = "text-input"
            ' TextBox has no placeholder property, so the attribute is written through
            ' IAttributeAccessor and rendered as is.
            CType(box, IAttributeAccessor).SetAttribute("placeholder", "Customer, invoice no, manual no, or user")
            Return box
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildSearchButtonCellLiteral() As LiteralControl
            ' Closes the search cell and opens a right-aligned cell that holds only the Search
            ' button.
            Dim literal As New LiteralControl("</div>" & vbLf & "            <div class=""align-end"">")
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildBtnSearch() As Button
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim btn As Button
            If activator IsNot Nothing Then
                btn = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                btn = New Button()
            End If
            btnSearch = btn
            btn.TemplateControl = Me
            btn.ApplyStyleSheetSkin(Me)
            btn.ID = "btnSearch"
            btn.Text = "Search"
            ' Search keeps the default CausesValidation, so any validators on the page run before
            ' its click is handled.
            btn.CssClass = "button button-primary button-inline"
            Return btn
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildActionsLiteral() As LiteralControl
            ' Closes the button cell and the filter grid, then opens the actions row that holds
            ' the Clear button.
            Dim literal As New LiteralControl("</div>" & vbLf & "        </div>" & vbLf & "        <div class=""security-actions"">" & vbLf & "            ")
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildBtnClear() As Button
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim btn As Button
            If activator IsNot Nothing Then
                btn = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                btn = New Button()
            End If
            btnClear = btn
            btn.TemplateControl = Me
            btn.ApplyStyleSheetSkin(Me)
            btn.ID = "btnClear"
            btn.Text = "Clear"
            btn.CssClass = "button button-secondary button-inline"
            ' Clear posts back without running page validators, so it works even when the filter
            ' fields hold invalid input.
            btn.CausesValidation = False
            Return btn
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildMessageLiteral() As LiteralControl
            ' Closes the actions row. The status label that follows sits directly inside the
            ' section.
            Dim literal As New LiteralControl(vbLf & "        </div>" & vbLf & "        ")
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLblMessage() As Label
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim lbl As Label
            If activator IsNot Nothing Then
                lbl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                lbl = New Label()
            End If
            lblMessage = lbl
            lbl.TemplateControl = Me
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "lblMessage"
            ' The label starts with no text, so it renders empty until page logic sets a message.
            lbl.CssClass = "status-message"
            Return lbl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildGridShellLiteral() As LiteralControl
            ' Opens the wrapper around the grid; BuildClosingLiteral closes it together with the
            ' section.
            Dim literal As New LiteralControl(vbLf & "        <div class=""history-grid-shell"">" & vbLf & "            ")
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildInvoiceNumberField() As BoundField
            Dim field As New BoundField()
            ' Each BoundField reads its DataField by name from every data item, so binding fails
            ' if the source lacks a column named here.
            field.DataField = "SerialId"
            field.HeaderText = "Invoice #"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildDateField() As BoundField
            Dim field As New BoundField()
            field.DataField = "InvoiceDate"
            field.HeaderText = "Date"
            ' Renders a two-digit day, the abbreviated month name in the current culture and a
            ' four-digit year, separated by hyphens.
            field.DataFormatString = "{0:dd-MMM-yyyy}"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildCustomerField() As BoundField
            Dim field As New BoundField()
            field.DataField = "CustomerName"
            field.HeaderText = "Customer"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildManualNumberField() As BoundField
            Dim field As New BoundField()
            field.DataField = "ManualInvoiceNo"
            field.HeaderText = "Manual #"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildGrossField() As BoundField
            Dim field As New BoundField()
            field.DataField = "GrossAmount"
            field.HeaderText = "Gross"
            ' N2 gives two decimals with group separators, for example 1234.5 as "1,234.50" under
            ' an en-US culture. The separators follow the request culture.
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildDiscountField() As BoundField
            Dim field As New BoundField()
            field.DataField = "DiscountAmount"
            field.HeaderText = "Discount"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTotalField() As BoundField
            Dim field As New BoundField()
            field.DataField = "TotalAmount"
            field.HeaderText = "Total"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildPaymentField() As BoundField
            Dim field As New BoundField()
            field.DataField = "PaymentAmount"
            field.HeaderText = "Payment"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildBalanceField() As BoundField
            Dim field As New BoundField()
            field.DataField = "BalanceAmount"
            field.HeaderText = "Balance"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildUserField() As BoundField
            Dim field As New BoundField()
            field.DataField = "LoginName"
            field.HeaderText = "User"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildPrintField() As HyperLinkField
            ' The link URL is built by putting each row's InvoiceId into the format string.
            ' InvoiceId 42 gives "~/printSalesInvoice.aspx?Id=42", resolved against the app root
            ' and opened in a new window.
            Dim field As New HyperLinkField()
            field.HeaderText = "Print"
            field.Text = "Print"
            Dim urlFields(0) As String
            urlFields(0) = "InvoiceId"
            field.DataNavigateUrlFields = urlFields
            field.DataNavigateUrlFormatString = "~/printSalesInvoice.aspx?Id={0}"
            field.Target = "_blank"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildGridColumns(ByVal columns As DataControlFieldCollection)
            ' The order of the Add calls sets the left-to-right order of the eleven columns.
            columns.Add(BuildInvoiceNumberField())
            columns.Add(BuildDateField())
            columns.Add(BuildCustomerField())
            columns.Add(BuildManualNumberField())
            columns.Add(BuildGrossField())
            columns.Add(BuildDiscountField())
            columns.Add(BuildTotalField())
            columns.Add(BuildPaymentField())
            columns.Add(BuildBalanceField())
            columns.Add(BuildUserField())
            columns.Add(BuildPrintField())
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildGvSalesReport() As GridView
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim grid As GridView
            If activator IsNot Nothing Then
                grid = CType(HttpRuntime.WebObjectActivator.GetService(GetType(GridView)), GridView)
            Else
                grid = New GridView()
            End If
            gvSalesReport = grid
            grid.TemplateControl = Me
            grid.ApplyStyleSheetSkin(Me)
            grid.ID = "gvSalesReport"
            ' With auto generation off, only the eleven declared columns appear, even if the data
            ' source carries more fields.
            grid.AutoGenerateColumns = False
            grid.CssClass = "data-grid history-grid compact-grid"
            ' A footer row renders, but none of these fields sets footer text, so any totals shown
            ' there must be filled in during binding.
            grid.ShowFooter = True
            grid.GridLines = GridLines.None
            ' Columns are added after the skin is applied, so a skin cannot replace this column
            ' set.
            BuildGridColumns(grid.Columns)
            Return grid
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildClosingLiteral() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "        </div>" & vbLf & "    </section>" & vbLf)
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildMainContent(ByVal container As Control)
            ' The order of these fifteen calls fixes the rendered markup, because each literal
            ' closes tags that the one before it opened. Moving a control between literals moves
            ' it to a different cell.
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(BuildHeaderLiteral())
            parser.AddParsedSubObject(BuildTxtFromDate())
            parser.AddParsedSubObject(BuildToDateLabelLiteral())
            parser.AddParsedSubObject(BuildTxtToDate())
            parser.AddParsedSubObject(BuildSearchLabelLiteral())
            parser.AddParsedSubObject(BuildTxtSearch())
            parser.AddParsedSubObject(BuildSearchButtonCellLiteral())
            parser.AddParsedSubObject(BuildBtnSearch())
            parser.AddParsedSubObject(BuildActionsLiteral())
            parser.AddParsedSubObject(BuildBtnClear())
            parser.AddParsedSubObject(BuildMessageLiteral())
            parser.AddParsedSubObject(BuildLblMessage())
            parser.AddParsedSubObject(BuildGridShellLiteral())
            parser.AddParsedSubObject(BuildGvSalesReport())
            parser.AddParsedSubObject(BuildClosingLiteral())
        End Sub

        <DebuggerNonUserCode()>
        Private Sub BuildControlTree(ByVal page As reports_salesreport_aspx)
            page.Title = "Sales Reports"
            ' The master page must be set before PreInit ends. Setting it here, during
            ' FrameworkInitialize, is early enough.
            page.MasterPageFile = "~/MasterPages/Site.master"
            page.MaintainScrollPositionOnPostBack = True
            ' Culture is initialized during setup, so the date and N2 formats above follow the
            ' request culture.
            Me.InitializeCulture()
            ' The names must match ContentPlaceHolder IDs in the master page, which instantiates
            ' each template into its placeholder.
            Me.AddContentTemplate("TitleContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildTitleContent)))
            Me.AddContentTemplate("MainContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildMainContent)))
            Dim parser As IParserAccessor = page
            ' A page that uses a master page may hold only whitespace literals besides its content
            ' templates, so these newline literals are the only other top-level children.
            parser.AddParsedSubObject(New LiteralControl(vbLf))
            parser.AddParsedSubObject(New LiteralControl(vbLf))
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            ' The base setup runs first, then the tree is built, then dependencies are attached.
            ' The tree needs the initialized page, and the dependency list is shared from the
            ' constructor.
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            Me.AddWrappedFileDependencies(fileDependencies)
            ' Turns on request validation. Form or query values that look like markup raise an
            ' HttpRequestValidationException when they are read.
            Me.Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            ' Returns a fixed value. The framework uses it when checking that posted view state
            ' belongs to this page type, so changing it rejects view state from pages already
            ' rendered.
            Return -1306932257
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            ' Passes the request straight to the base page pipeline, which drives initialization,
            ' postback handling and rendering.
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
