Option Strict On
Option Explicit On

Imports System.Globalization
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class masterpages_site_master
        Inherits Global.SiteMaster

        Private titleContentTemplate As ITemplate
        Private mainContentTemplate As ITemplate

        <DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/MasterPages/Site.master"
            ContentPlaceHolders.Add("titlecontent")
            ContentPlaceHolders.Add("maincontent")
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        <TemplateInstanceAttribute(TemplateInstance.Single)>
        <TemplateContainerAttribute(GetType(MasterPage))>
        Public Overridable Property Template_TitleContent As ITemplate
            Get
                Return titleContentTemplate
            End Get
            Set(value As ITemplate)
                titleContentTemplate = value
            End Set
        End Property

        <TemplateContainerAttribute(GetType(MasterPage))>
        <TemplateInstanceAttribute(TemplateInstance.Single)>
        Public Overridable Property Template_MainContent As ITemplate
            Get
                Return mainContentTemplate
            End Get
            Set(value As ITemplate)
                mainContentTemplate = value
            End Set
        End Property

        Private Shared Function CreateControl(Of T As {Control, New})() As T
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            If activator IsNot Nothing Then
                Return CType(activator.GetService(GetType(T)), T)
            End If
            Return New T()
        End Function

        Private Function BuildLabel(id As String, cssClass As String, text As String) As Label
            Dim result As Label = CreateControl(Of Label)()
            result.ApplyStyleSheetSkin(Me.Page)
            result.ID = id
            If cssClass IsNot Nothing Then
                result.CssClass = cssClass
            End If
            If text IsNot Nothing Then
                result.Text = text
            End If
            Return result
        End Function

        Private Function BuildNavLink(id As String, href As String, title As String, iconPath As String, caption As String, description As String) As HtmlAnchor
            Dim link As HtmlAnchor = CreateControl(Of HtmlAnchor)()
            link.ID = id
            link.HRef = href
            link.Attributes("class") = "nav-link"
            link.Title = title
            Dim parser As IParserAccessor = link
            parser.AddParsedSubObject(New LiteralControl("<span class=""nav-icon"" aria-hidden=""true""><svg viewBox=""0 0 24 24"" focusable=""false""><path d=""" & iconPath & """></path></svg></span><span class=""nav-copy""><strong>" & caption & "</strong><small>" & description & "</small></span>"))
            Return link
        End Function

        Private Function BuildShortcutLink(id As String, navigateUrl As String, toolTip As String, iconPath As String) As HyperLink
            Dim link As HyperLink = CreateControl(Of HyperLink)()
            link.ApplyStyleSheetSkin(Me.Page)
            link.ID = id
            link.NavigateUrl = navigateUrl
            link.CssClass = "topbar-icon-action topbar-action-secondary"
            link.ToolTip = toolTip
            link.Attributes("aria-label") = toolTip
            link.Visible = False
            Dim parser As IParserAccessor = link
            parser.AddParsedSubObject(New LiteralControl(vbLf & "                                    <svg viewBox=""0 0 24 24"" focusable=""false"" aria-hidden=""true""><path d=""" & iconPath & """></path></svg>" & vbLf & "                                "))
            Return link
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildCharsetMeta() As HtmlMeta
            Dim meta As HtmlMeta = CreateControl(Of HtmlMeta)()
            meta.Attributes("charset") = "utf-8"
            Return meta
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildViewportMeta() As HtmlMeta
            Dim meta As HtmlMeta = CreateControl(Of HtmlMeta)()
            meta.Name = "viewport"
            meta.Content = "width=device-width, initial-scale=1"
            Return meta
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTitleContent() As ContentPlaceHolder
            Dim placeHolder As ContentPlaceHolder = CreateControl(Of ContentPlaceHolder)()
            TitleContent = placeHolder
            placeHolder.ID = "TitleContent"
            If ContentTemplates IsNot Nothing Then
                titleContentTemplate = CType(ContentTemplates("TitleContent"), ITemplate)
            End If
            If titleContentTemplate IsNot Nothing Then
                InstantiateInContentPlaceHolder(placeHolder, titleContentTemplate)
            End If
            Return placeHolder
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTitle() As HtmlTitle
            Dim htmlTitle As HtmlTitle = CreateControl(Of HtmlTitle)()
            Dim placeHolder As ContentPlaceHolder = BuildTitleContent()
            Dim parser As IParserAccessor = htmlTitle
            parser.AddParsedSubObject(placeHolder)
            Return htmlTitle
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildHead() As HtmlHead
            Dim head As New HtmlHead("head")
            Dim parser As IParserAccessor = head
            parser.AddParsedSubObject(BuildCharsetMeta())
            parser.AddParsedSubObject(BuildViewportMeta())
            parser.AddParsedSubObject(BuildTitle())
            head.SetRenderMethodDelegate(AddressOf RenderHead)
            Return head
        End Function

        Private Sub RenderHead(writer As HtmlTextWriter, container As Control)
            container.Controls(0).RenderControl(writer)
            container.Controls(1).RenderControl(writer)
            container.Controls(2).RenderControl(writer)
            writer.Write(vbLf & "    <link rel=""icon"" type=""image/x-icon"" href=""")
            writer.Write(Me.ResolveUrl("~/Content/fav.ico"))
            writer.Write(""" />" & vbLf & "    <link rel=""stylesheet"" type=""text/css"" href=""")
            writer.Write(Me.ResolveUrl("~/Content/site.css"))
            writer.Write(""" />" & vbLf & "    <script src=""")
            writer.Write(Me.ResolveUrl("~/Scripts/site.js"))
            writer.Write(""" defer></script>" & vbLf)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildUserInitial() As Literal
            Dim initial As Literal = CreateControl(Of Literal)()
            initial.ID = "litUserInitial"
            Return initial
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildGlobalSearchBox() As TextBox
            Dim searchBox As TextBox = CreateControl(Of TextBox)()
            searchBox.ApplyStyleSheetSkin(Me.Page)
            searchBox.ID = "txtGlobalSearch"
            searchBox.CssClass = "text-input topbar-search-input"
            Return searchBox
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildGlobalSearchButton() As LinkButton
            Dim searchButton As LinkButton = CreateControl(Of LinkButton)()
            searchButton.ApplyStyleSheetSkin(Me.Page)
            searchButton.ID = "btnGlobalSearch"
            searchButton.CssClass = "topbar-icon-action topbar-action-secondary"
            searchButton.ToolTip = "Search"
            searchButton.Attributes("aria-label") = "Search"
            searchButton.CausesValidation = False
            Dim parser As IParserAccessor = searchButton
            parser.AddParsedSubObject(New LiteralControl(vbLf & "                                <svg viewBox=""0 0 24 24"" focusable=""false"" aria-hidden=""true""><path d=""M10 4a6 6 0 1 0 3.87 10.59l4.27 4.27 1.41-1.41-4.27-4.27A6 6 0 0 0 10 4zm0 2a4 4 0 1 1 0 8 4 4 0 0 1 0-8z""></path></svg>" & vbLf & "                            "))
            Return searchButton
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildSearchResultsHeader(container As Control)
            Dim header As New LiteralControl("<div class=""top-search-results"">")
            header.TemplateControl = Me
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(header)
        End Sub

        <DebuggerNonUserCode()>
        Private Sub BuildSearchResultItem(container As Control)
            Dim resultLink As New DataBoundLiteralControl(4, 3)
            resultLink.TemplateControl = Me
            resultLink.SetStaticString(0, vbLf & "                                        <a class=""top-search-result-link"" href='")
            resultLink.SetStaticString(1, "'>" & vbLf & "                                            <strong>")
            resultLink.SetStaticString(2, "</strong>" & vbLf & "                                            <span>")
            resultLink.SetStaticString(3, "</span>" & vbLf & "                                        </a>" & vbLf & "                                    ")
            AddHandler resultLink.DataBinding, AddressOf __DataBind__control38
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(resultLink)
        End Sub

        Public Sub __DataBind__control38(sender As Object, e As EventArgs)
            Dim boundLiteral As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            Dim item As RepeaterItem = CType(boundLiteral.BindingContainer, RepeaterItem)
            boundLiteral.SetDataBoundString(0, Convert.ToString(Me.ResolveUrl(Convert.ToString(Eval("NavigateUrl"), CultureInfo.InvariantCulture)), CultureInfo.CurrentCulture))
            boundLiteral.SetDataBoundString(1, Convert.ToString(Eval("Title"), CultureInfo.CurrentCulture))
            boundLiteral.SetDataBoundString(2, Convert.ToString(Eval("Subtitle"), CultureInfo.CurrentCulture))
        End Sub

        <DebuggerNonUserCode()>
        Private Sub BuildSearchResultsFooter(container As Control)
            Dim footer As New LiteralControl("</div>")
            footer.TemplateControl = Me
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(footer)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildTopSearchRepeater() As Repeater
            Dim resultsRepeater As Repeater = CreateControl(Of Repeater)()
            rptTopSearchRecommendations = resultsRepeater
            resultsRepeater.HeaderTemplate = New CompiledTemplateBuilder(AddressOf BuildSearchResultsHeader)
            resultsRepeater.ItemTemplate = New CompiledTemplateBuilder(AddressOf BuildSearchResultItem)
            resultsRepeater.FooterTemplate = New CompiledTemplateBuilder(AddressOf BuildSearchResultsFooter)
            resultsRepeater.ID = "rptTopSearchRecommendations"
            Return resultsRepeater
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTopSearchAllResultsLink() As HyperLink
            Dim link As HyperLink = CreateControl(Of HyperLink)()
            lnkTopSearchAllResults = link
            link.ApplyStyleSheetSkin(Me.Page)
            link.ID = "lnkTopSearchAllResults"
            link.CssClass = "button button-secondary button-inline"
            Dim parser As IParserAccessor = link
            parser.AddParsedSubObject(New LiteralControl("View all search results"))
            Return link
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTopSearchPanel() As Panel
            Dim searchPanel As Panel = CreateControl(Of Panel)()
            pnlTopSearchRecommendations = searchPanel
            searchPanel.ApplyStyleSheetSkin(Me.Page)
            searchPanel.ID = "pnlTopSearchRecommendations"
            searchPanel.CssClass = "top-search-dropdown"
            Dim parser As IParserAccessor = searchPanel
            parser.AddParsedSubObject(New LiteralControl(vbLf & "                                "))
            parser.AddParsedSubObject(BuildTopSearchRepeater())
            parser.AddParsedSubObject(New LiteralControl(vbLf & "                                <div class=""top-search-footer"">" & vbLf & "                                    "))
            parser.AddParsedSubObject(BuildTopSearchAllResultsLink())
            parser.AddParsedSubObject(New LiteralControl(vbLf & "                                </div>" & vbLf & "                            "))
            Return searchPanel
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildBranchSwitcher() As DropDownList
            Dim switcher As DropDownList = CreateControl(Of DropDownList)()
            switcher.ApplyStyleSheetSkin(Me.Page)
            switcher.ID = "ddlBranchSwitcher"
            switcher.CssClass = "text-input topbar-branch-switcher"
            switcher.AutoPostBack = True
            Return switcher
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildUserPasswordLink() As HyperLink
            Dim link As HyperLink = CreateControl(Of HyperLink)()
            link.ApplyStyleSheetSkin(Me.Page)
            link.ID = "lnkUserPassword"
            link.NavigateUrl = "~/Account/ResetPassword.aspx"
            link.CssClass = "topbar-icon-action topbar-action-secondary"
            link.ToolTip = "Change password"
            link.Attributes("aria-label") = "Change password"
            Dim parser As IParserAccessor = link
            parser.AddParsedSubObject(New LiteralControl(vbLf & "                            <svg viewBox=""0 0 24 24"" focusable=""false"" aria-hidden=""true""><path d=""M12 1a5 5 0 0 0-5 5v3H6a2 2 0 0 0-2 2v9a2 2 0 0 0 2 2h12a2 2 0 0 0 2-2v-9a2 2 0 0 0-2-2h-1V6a5 5 0 0 0-5-5zm-3 8V6a3 3 0 0 1 6 0v3zm3 4a2 2 0 0 1 1 3.73V19h-2v-2.27A2 2 0 0 1 12 13z""></path></svg>" & vbLf & "                        "))
            Return link
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLogoutButton() As LinkButton
            Dim logoutButton As LinkButton = CreateControl(Of LinkButton)()
            logoutButton.ApplyStyleSheetSkin(Me.Page)
            logoutButton.ID = "btnLogout"
            logoutButton.CssClass = "topbar-icon-action topbar-action-primary"
            logoutButton.ToolTip = "Logout"
            logoutButton.Attributes("aria-label") = "Logout"
            logoutButton.CausesValidation = False
            Dim parser As IParserAccessor = logoutButton
            parser.AddParsedSubObject(New LiteralControl(vbLf & "                            <svg viewBox=""0 0 24 24"" focusable=""false"" aria-hidden=""true""><path d=""M10 17v-2h5V9h-5V7h5a2 2 0 0 1 2 2v6a2 2 0 0 1-2 2zm-1.71-1.29L4 11.41l4.29-4.3 1.42 1.42L7.83 10.5H20v2H7.83l1.88 1.79z""></path></svg>" & vbLf & "                        "))
            Return logoutButton
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildBreadcrumbBackLink() As HyperLink
            Dim link As HyperLink = CreateControl(Of HyperLink)()
            lnkBreadcrumbBack = link
            link.ApplyStyleSheetSkin(Me.Page)
            link.ID = "lnkBreadcrumbBack"
            link.CssClass = "page-breadcrumb-back"
            Dim parser As IParserAccessor = link
            parser.AddParsedSubObject(New LiteralControl(vbLf & "                        <span class=""page-breadcrumb-back-icon"" aria-hidden=""true"">" & vbLf & "                            <svg viewBox=""0 0 24 24"" focusable=""false""><path d=""M15.41 7.41 14 6l-6 6 6 6 1.41-1.41L10.83 12z""></path></svg>" & vbLf & "                        </span>" & vbLf & "                        <span>"))
            lblBreadcrumbBackText = BuildLabel("lblBreadcrumbBackText", Nothing, "Back")
            parser.AddParsedSubObject(lblBreadcrumbBackText)
            parser.AddParsedSubObject(New LiteralControl("</span>" & vbLf & "                    "))
            Return link
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildBreadcrumbBar() As Panel
            Dim bar As Panel = CreateControl(Of Panel)()
            pnlBreadcrumbBar = bar
            bar.ApplyStyleSheetSkin(Me.Page)
            bar.ID = "pnlBreadcrumbBar"
            bar.CssClass = "page-breadcrumb-bar"
            Dim parser As IParserAccessor = bar
            parser.AddParsedSubObject(New LiteralControl(vbLf & "                    "))
            parser.AddParsedSubObject(BuildBreadcrumbBackLink())
            parser.AddParsedSubObject(New LiteralControl(vbLf & "                    <div class=""page-breadcrumb-trail"">" & vbLf & "                        "))
            lblBreadcrumbSection = BuildLabel("lblBreadcrumbSection", "page-breadcrumb-section", Nothing)
            parser.AddParsedSubObject(lblBreadcrumbSection)
            parser.AddParsedSubObject(New LiteralControl(vbLf & "                        <span class=""page-breadcrumb-separator"" aria-hidden=""true"">/</span>" & vbLf & "                        "))
            lblBreadcrumbCurrent = BuildLabel("lblBreadcrumbCurrent", "page-breadcrumb-current", Nothing)
            parser.AddParsedSubObject(lblBreadcrumbCurrent)
            parser.AddParsedSubObject(New LiteralControl(vbLf & "                    </div>" & vbLf & "                "))
            Return bar
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildReportPrintLogo() As Image
            Dim logo As Image = CreateControl(Of Image)()
            logo.ApplyStyleSheetSkin(Me.Page)
            logo.ID = "imgReportPrintLogo"
            logo.CssClass = "report-print-logo"
            Return logo
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildReportPrintHeader() As Panel
            Dim header As Panel = CreateControl(Of Panel)()
            pnlReportPrintHeader = header
            header.ApplyStyleSheetSkin(Me.Page)
            header.ID = "pnlReportPrintHeader"
            header.CssClass = "report-print-header"
            Dim parser As IParserAccessor = header
            parser.AddParsedSubObject(New LiteralControl(vbLf & "                        <div class=""report-print-brand"">" & vbLf & "                            "))
            imgReportPrintLogo = BuildReportPrintLogo()
            parser.AddParsedSubObject(imgReportPrintLogo)
            parser.AddParsedSubObject(New LiteralControl(vbLf & "                            <div class=""report-print-company"">" & vbLf & "                                "))
            lblReportPrintCompanyName = BuildLabel("lblReportPrintCompanyName", "report-print-company-name", Nothing)
            parser.AddParsedSubObject(lblReportPrintCompanyName)
            parser.AddParsedSubObject(New LiteralControl(vbLf & "                                "))
            lblReportPrintCompanyDetails = BuildLabel("lblReportPrintCompanyDetails", "report-print-company-details", Nothing)
            parser.AddParsedSubObject(lblReportPrintCompanyDetails)
            parser.AddParsedSubObject(New LiteralControl(vbLf & "                            </div>" & vbLf & "                        </div>" & vbLf & "                    "))
            Return header
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildMainContent() As ContentPlaceHolder
            Dim placeHolder As ContentPlaceHolder = CreateControl(Of ContentPlaceHolder)()
            MainContent = placeHolder
            placeHolder.ID = "MainContent"
            If ContentTemplates IsNot Nothing Then
                mainContentTemplate = CType(ContentTemplates("MainContent"), ITemplate)
            End If
            If mainContentTemplate IsNot Nothing Then
                InstantiateInContentPlaceHolder(placeHolder, mainContentTemplate)
            End If
            Return placeHolder
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildAiHelpToggle() As HtmlButton
            Dim toggle As HtmlButton = CreateControl(Of HtmlButton)()
            aiHelpToggle = toggle
            toggle.Attributes("type") = "button"
            toggle.ID = "aiHelpToggle"
            toggle.Attributes("class") = "ai-help-toggle"
            toggle.Attributes("aria-label") = "Open AI help"
            toggle.Attributes("title") = "AI Help"
            Dim parser As IParserAccessor = toggle
            parser.AddParsedSubObject(New LiteralControl(vbLf & "            <span class=""ai-help-toggle-icon"" aria-hidden=""true"">?</span>" & vbLf & "            <span class=""ai-help-toggle-text"">AI Help</span>" & vbLf & "        "))
            Return toggle
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildMainForm() As HtmlForm
            Dim form As HtmlForm = CreateControl(Of HtmlForm)()
            MainForm = form
            form.ID = "MainForm"
            Dim parser As IParserAccessor = form

            lblBrandTitle = BuildLabel("lblBrandTitle", "brand-title", "Vendro")
            parser.AddParsedSubObject(lblBrandTitle)

            lnkDashboard = BuildNavLink("lnkDashboard", "~/Dashboard/Home.aspx", "Dashboard", "M3 13.2 12 4l9 9.2v6.3a1.5 1.5 0 0 1-1.5 1.5h-4.8v-6h-5.4v6H4.5A1.5 1.5 0 0 1 3 19.5z", "Dashboard", "Overview and activity")
            parser.AddParsedSubObject(lnkDashboard)
            lnkCustomers = BuildNavLink("lnkCustomers", "~/Customers/Index.aspx", "Customers", "M16 13a4 4 0 1 0-3.999-4A4 4 0 0 0 16 13zm-8 1a3 3 0 1 0-3-3 3 3 0 0 0 3 3zm8 2c-2.67 0-8 1.34-8 4v1h16v-1c0-2.66-5.33-4-8-4zM8 16c-.46 0-.97.03-1.5.08C4.43 16.29 1 17.32 1 19.99V21h6v-1c0-1.53.79-2.87 2.16-3.9A9.86 9.86 0 0 0 8 16z", "Customers", "Customer master records")
            parser.AddParsedSubObject(lnkCustomers)
            lnkSuppliers = BuildNavLink("lnkSuppliers", "~/Suppliers/Index.aspx", "Suppliers", "M21 7h-3V5a2 2 0 0 0-2-2H8a2 2 0 0 0-2 2v2H3a1 1 0 0 0-1 1v4a3 3 0 0 0 2 2.82V19a2 2 0 0 0 2 2h12a2 2 0 0 0 2-2v-4.18A3 3 0 0 0 22 12V8a1 1 0 0 0-1-1zM8 5h8v2H8zm10 14H6v-4h12zm2-7a1 1 0 0 1-1 1H5a1 1 0 0 1-1-1V9h16z", "Suppliers", "Supplier master records")
            parser.AddParsedSubObject(lnkSuppliers)
            lnkEmployees = BuildNavLink("lnkEmployees", "~/Employees/Index.aspx", "Employees", "M16 11a4 4 0 1 0-4-4 4 4 0 0 0 4 4zm-8 1a3 3 0 1 0-3-3 3 3 0 0 0 3 3zm8 2c-2.67 0-8 1.34-8 4v1h16v-1c0-2.66-5.33-4-8-4zM8 14c-.46 0-.97.03-1.5.08C4.43 14.29 1 15.32 1 17.99V19h6v-1c0-1.53.79-2.87 2.16-3.9A9.86 9.86 0 0 0 8 14z", "Employees", "Employee master records")
            parser.AddParsedSubObject(lnkEmployees)
            lnkProducts = BuildNavLink("lnkProducts", "~/ProductsIndex.aspx", "Products", "M4 7.5 12 4l8 3.5-8 3.5zm0 3.8 7 3.1v5.1l-7-3.1zm9 8.2v-5.1l7-3.1v5.1z", "Products", "Families, variants, barcodes")
            parser.AddParsedSubObject(lnkProducts)
            lnkPurchase = BuildNavLink("lnkPurchase", "~/PurchaseInvoiceReport.aspx", "Purchase Invoices", "M7 4h11l2 4v11a1 1 0 0 1-1 1h-2v-6H7v6H5a1 1 0 0 1-1-1V5a1 1 0 0 1 1-1h2zm0 2v4h10V6z", "Purchase", "Master page and new invoice")
            parser.AddParsedSubObject(lnkPurchase)
            lnkPurchaseReturns = BuildNavLink("lnkPurchaseReturns", "~/PurchaseReturns.aspx", "Purchase Returns", "M14 5v4H8a4 4 0 0 0-4 4v1H2v-1a6 6 0 0 1 6-6h6V3l7 7-7 7v-4H8v-2h6V5z", "Purchase Returns", "Supplier returns and history")
            parser.AddParsedSubObject(lnkPurchaseReturns)
            lnkSales = BuildNavLink("lnkSales", "~/SalesHistory.aspx", "Sales Invoices", "M5 4h12a2 2 0 0 1 2 2v12.5a1.5 1.5 0 0 1-2.56 1.06L13 16.12l-3.44 3.44A1.5 1.5 0 0 1 7 18.5V6a2 2 0 0 1 2-2zm1.5 4h9v2h-9zm0 4h9v2h-9z", "Sales", "Master page and new invoice")
            parser.AddParsedSubObject(lnkSales)
            lnkInventoryTransfers = BuildNavLink("lnkInventoryTransfers", "~/InventoryTransfers.aspx", "Inventory Transfers", "m7 7 4-4v3h6a3 3 0 0 1 3 3v2h-2V9a1 1 0 0 0-1-1h-6v3zm10 10-4 4v-3H7a3 3 0 0 1-3-3v-2h2v2a1 1 0 0 0 1 1h6v-3z", "Inventory Transfers", "Move stock across branches")
            parser.AddParsedSubObject(lnkInventoryTransfers)
            lnkPaymentVoucher = BuildNavLink("lnkPaymentVoucher", "~/PaymentVouchers.aspx", "Payment Vouchers", "M3 7a3 3 0 0 1 3-3h12a3 3 0 0 1 3 3v8a3 3 0 0 1-3 3H6a3 3 0 0 1-3-3zm3-1a1 1 0 0 0-1 1v1h14V7a1 1 0 0 0-1-1zm13 4H5v5a1 1 0 0 0 1 1h12a1 1 0 0 0 1-1zm-7 1a3 3 0 0 1 2.83 2H16v2h-1.17A3 3 0 0 1 12 17a3 3 0 0 1-2.83-2H8v-2h1.17A3 3 0 0 1 12 11z", "Payment Vouchers", "History and new voucher entry")
            parser.AddParsedSubObject(lnkPaymentVoucher)
            lnkCustomerPaymentReceipt = BuildNavLink("lnkCustomerPaymentReceipt", "~/CustomerPaymentReceipts.aspx", "Customer Payment Receipts", "M12 3a7 7 0 0 0-6.93 6H3l3.6 3.6L10.2 9H7.07A5 5 0 1 1 12 17a4.92 4.92 0 0 1-3.54-1.46l-1.42 1.42A6.91 6.91 0 0 0 12 19a7 7 0 0 0 0-14zm-.75 4v5h4.5v-2h-2.5V7z", "Customer Receipts", "History and new receipt entry")
            parser.AddParsedSubObject(lnkCustomerPaymentReceipt)
            lnkCashSessions = BuildNavLink("lnkCashSessions", "~/CashSessions.aspx", "Cash Sessions", "M4 6a2 2 0 0 1 2-2h11a3 3 0 0 1 3 3v9a4 4 0 0 1-4 4H6a2 2 0 0 1-2-2zm2 0v12h10a2 2 0 0 0 2-2V9H6zm3 4h6v2H9zm0 4h4v2H9z", "Cash Sessions", "Opening, closing, and deposits")
            parser.AddParsedSubObject(lnkCashSessions)
            lnkCustomerFollowUp = BuildNavLink("lnkCustomerFollowUp", "~/CustomerFollowUps.aspx", "Customer Follow Up", "M12 2a10 10 0 1 0 6.32 17.74L22 21l-1.27-3.68A10 10 0 0 0 12 2zm-.75 5h1.5v5.19l3.53 2.1-.76 1.23-4.27-2.55z", "Customer Follow Up", "Invoice follow-up tracking")
            parser.AddParsedSubObject(lnkCustomerFollowUp)
            lnkSalesReturn = BuildNavLink("lnkSalesReturn", "~/SalesReturns.aspx", "Sales Returns", "M10 9V5l-7 7 7 7v-4h4a6 6 0 0 0 6-6V9h-2v4a4 4 0 0 1-4 4z", "Sales Returns", "History and return entry")
            parser.AddParsedSubObject(lnkSalesReturn)
            lnkDamageItems = BuildNavLink("lnkDamageItems", "~/DamageItems.aspx", "Damage Items", "M5 5h14v2H5zm1 4h12l-1.3 10.39A2 2 0 0 1 14.72 21H9.28a2 2 0 0 1-1.98-1.61zm4 2v6h2v-6zm4 0v6h2v-6z", "Damage Items", "Write-off and stock damage log")
            parser.AddParsedSubObject(lnkDamageItems)
            lnkAnalytics = BuildNavLink("lnkAnalytics", "~/Analytics/Index.aspx", "Analytics", "M5 19h14v2H3V5h2zm3-2H6v-5h2zm5 0h-2V7h2zm5 0h-2v-8h2z", "Analytics", "Branch dashboards and comparison")
            parser.AddParsedSubObject(lnkAnalytics)
            lnkHelpGuide = BuildNavLink("lnkHelpGuide", "~/Help/Index.aspx", "Help & Guide", "M12 2a10 10 0 1 0 10 10A10 10 0 0 0 12 2zm.13 15.5a1.37 1.37 0 1 1 1.37-1.37 1.37 1.37 0 0 1-1.37 1.37zM14.2 10.3l-.9.92a2.35 2.35 0 0 0-.67 1.66v.37h-1.8v-.55a3.4 3.4 0 0 1 1-2.42l1.23-1.26a1.67 1.67 0 1 0-2.84-1.18H8.4a3.47 3.47 0 1 1 5.8 2.46z", "Help", "Features and how-to guide")
            parser.AddParsedSubObject(lnkHelpGuide)
            lnkReportsRoot = BuildNavLink("lnkReportsRoot", "~/Reports/Index.aspx", "Reports", "M5 4h14a2 2 0 0 1 2 2v12a2 2 0 0 1-2 2H5a2 2 0 0 1-2-2V6a2 2 0 0 1 2-2zm2 4v2h10V8zm0 4v2h10v-2zm0 4v2h6v-2z", "Reports", "Analysis, ledgers, and print")
            parser.AddParsedSubObject(lnkReportsRoot)
            lnkSetupRoot = BuildNavLink("lnkSetupRoot", "~/Setup/Index.aspx", "Setup", "M19.14 12.94a7.43 7.43 0 0 0 .05-.94 7.43 7.43 0 0 0-.05-.94l2.03-1.58a.5.5 0 0 0 .12-.64l-1.92-3.32a.5.5 0 0 0-.6-.22l-2.39.96a7.28 7.28 0 0 0-1.63-.94l-.36-2.54A.5.5 0 0 0 13.9 2h-3.8a.5.5 0 0 0-.49.42l-.36 2.54a7.28 7.28 0 0 0-1.63.94l-2.39-.96a.5.5 0 0 0-.6.22L2.71 8.48a.5.5 0 0 0 .12.64l2.03 1.58a7.43 7.43 0 0 0-.05.94 7.43 7.43 0 0 0 .05.94l-2.03 1.58a.5.5 0 0 0-.12.64l1.92 3.32a.5.5 0 0 0 .6.22l2.39-.96c.5.38 1.04.69 1.63.94l.36 2.54a.5.5 0 0 0 .49.42h3.8a.5.5 0 0 0 .49-.42l.36-2.54c.59-.25 1.13-.56 1.63-.94l2.39.96a.5.5 0 0 0 .6-.22l1.92-3.32a.5.5 0 0 0-.12-.64zM12 15.5A3.5 3.5 0 1 1 15.5 12 3.5 3.5 0 0 1 12 15.5z", "Setup", "Configuration and masters")
            parser.AddParsedSubObject(lnkSetupRoot)
            lnkPasswordReset = BuildNavLink("lnkPasswordReset", "~/Account/ResetPassword.aspx", "Password", "M12 1a5 5 0 0 0-5 5v3H6a2 2 0 0 0-2 2v9a2 2 0 0 0 2 2h12a2 2 0 0 0 2-2v-9a2 2 0 0 0-2-2h-1V6a5 5 0 0 0-5-5zm-3 8V6a3 3 0 0 1 6 0v3zm3 4a2 2 0 0 1 1 3.73V19h-2v-2.27A2 2 0 0 1 12 13z", "Password", "Change your current password")
            parser.AddParsedSubObject(lnkPasswordReset)

            litUserInitial = BuildUserInitial()
            parser.AddParsedSubObject(litUserInitial)
            lblSidebarUser = BuildLabel("lblSidebarUser", Nothing, Nothing)
            parser.AddParsedSubObject(lblSidebarUser)
            lblPageKicker = BuildLabel("lblPageKicker", "page-kicker", "Vendro")
            parser.AddParsedSubObject(lblPageKicker)
            lblPageTitle = BuildLabel("lblPageTitle", "page-title", "Dashboard")
            parser.AddParsedSubObject(lblPageTitle)
            txtGlobalSearch = BuildGlobalSearchBox()
            parser.AddParsedSubObject(txtGlobalSearch)
            btnGlobalSearch = BuildGlobalSearchButton()
            parser.AddParsedSubObject(btnGlobalSearch)

            lnkQuickSale = BuildShortcutLink("lnkQuickSale", "~/SalesInvoiceEntry.aspx", "New sale invoice", "M5 4h12a2 2 0 0 1 2 2v12.5a1.5 1.5 0 0 1-2.56 1.06L13 16.12l-3.44 3.44A1.5 1.5 0 0 1 7 18.5V6a2 2 0 0 1 2-2zm1.5 4h9v2h-9zm0 4h9v2h-9z")
            parser.AddParsedSubObject(lnkQuickSale)
            lnkQuickReturn = BuildShortcutLink("lnkQuickReturn", "~/SalesReturnEntry.aspx", "New sales return", "M10 9V5l-7 7 7 7v-4h4a6 6 0 0 0 6-6V9h-2v4a4 4 0 0 1-4 4z")
            parser.AddParsedSubObject(lnkQuickReturn)
            lnkQuickPurchase = BuildShortcutLink("lnkQuickPurchase", "~/PurchaseInvoiceEntry.aspx", "New purchase invoice", "M7 4h11l2 4v11a1 1 0 0 1-1 1h-2v-6H7v6H5a1 1 0 0 1-1-1V5a1 1 0 0 1 1-1h2zm0 2v4h10V6z")
            parser.AddParsedSubObject(lnkQuickPurchase)
            lnkQuickPurchaseReturn = BuildShortcutLink("lnkQuickPurchaseReturn", "~/PurchaseReturnEntry.aspx", "New purchase return", "M14 5v4H8a4 4 0 0 0-4 4v1H2v-1a6 6 0 0 1 6-6h6V3l7 7-7 7v-4H8v-2h6V5z")
            parser.AddParsedSubObject(lnkQuickPurchaseReturn)
            lnkQuickVoucher = BuildShortcutLink("lnkQuickVoucher", "~/PaymentVoucherEntry.aspx", "New payment voucher", "M3 7a3 3 0 0 1 3-3h12a3 3 0 0 1 3 3v8a3 3 0 0 1-3 3H6a3 3 0 0 1-3-3zm3-1a1 1 0 0 0-1 1v1h14V7a1 1 0 0 0-1-1zm13 4H5v5a1 1 0 0 0 1 1h12a1 1 0 0 0 1-1zm-7 1a3 3 0 0 1 2.83 2H16v2h-1.17A3 3 0 0 1 12 17a3 3 0 0 1-2.83-2H8v-2h1.17A3 3 0 0 1 12 11z")
            parser.AddParsedSubObject(lnkQuickVoucher)

            parser.AddParsedSubObject(BuildTopSearchPanel())
            lblUser = BuildLabel("lblUser", Nothing, Nothing)
            parser.AddParsedSubObject(lblUser)
            ddlBranchSwitcher = BuildBranchSwitcher()
            parser.AddParsedSubObject(ddlBranchSwitcher)
            lnkUserPassword = BuildUserPasswordLink()
            parser.AddParsedSubObject(lnkUserPassword)
            btnLogout = BuildLogoutButton()
            parser.AddParsedSubObject(btnLogout)
            parser.AddParsedSubObject(BuildBreadcrumbBar())
            parser.AddParsedSubObject(BuildReportPrintHeader())
            parser.AddParsedSubObject(BuildMainContent())
            parser.AddParsedSubObject(BuildAiHelpToggle())
            form.SetRenderMethodDelegate(AddressOf RenderMainForm)
            Return form
        End Function

        Private Sub RenderMainForm(writer As HtmlTextWriter, container As Control)
            writer.Write(vbLf & "        <div class=""app-shell"">" & vbLf & "            <aside id=""appSidebar"" class=""sidebar"">" & vbLf & "                <div class=""brand"">" & vbLf & "                    <img src=""")
            writer.Write(Me.ResolveUrl("~/Content/pelnolia-menu-icon.svg"))
            writer.Write(""" alt=""Pelnolia Solutions"" class=""brand-logo brand-logo-menu-icon"" />" & vbLf & "                    <div class=""brand-copy"">" & vbLf & "                        ")
            container.Controls(0).RenderControl(writer)
            writer.Write(vbLf & "                        <p class=""brand-meta""><strong>Vendro 2.0</strong></p>" & vbLf & "                    </div>" & vbLf & "                </div>" & vbLf & vbLf & "                <div class=""sidebar-scroll"">" & vbLf & "                <nav class=""nav"">" & vbLf & "                    ")
            container.Controls(1).RenderControl(writer)
            For index As Integer = 2 To 20
                writer.Write(vbLf & "                    ")
                container.Controls(index).RenderControl(writer)
            Next
            writer.Write(vbLf & "                </nav>" & vbLf & "                </div>" & vbLf & "                    <div class=""sidebar-user"">" & vbLf & "                        <div class=""sidebar-user-avatar"" id=""appSidebarAvatar"">" & vbLf & "                            <span>")
            container.Controls(21).RenderControl(writer)
            writer.Write("</span>" & vbLf & "                        </div>" & vbLf & "                        <div class=""sidebar-user-copy"">" & vbLf & "                            <strong>")
            container.Controls(22).RenderControl(writer)
            writer.Write("</strong>" & vbLf & "                        </div>" & vbLf & "                    </div>" & vbLf & "            </aside>" & vbLf & "            <main class=""workspace"">" & vbLf & "                <header class=""topbar"">" & vbLf & "                    <div class=""topbar-left"">" & vbLf & "                        <button type=""button"" class=""sidebar-toggle"" onclick=""toggleSidebar(); return false;"">" & vbLf & "                            <span class=""sidebar-toggle-icon"" aria-hidden=""true""></span>" & vbLf & "                        </button>" & vbLf & "                        <div class=""page-intro"">" & vbLf & "                            ")
            container.Controls(23).RenderControl(writer)
            writer.Write(vbLf & "                            ")
            container.Controls(24).RenderControl(writer)
            writer.Write(vbLf & "                        </div>" & vbLf & "                        <div class=""topbar-search-group"">" & vbLf & "                            ")
            container.Controls(25).RenderControl(writer)
            writer.Write(vbLf & "                            ")
            container.Controls(26).RenderControl(writer)
            writer.Write(vbLf & "                            <div class=""topbar-shortcuts"">" & vbLf & "                                ")
            container.Controls(27).RenderControl(writer)
            writer.Write(vbLf & "                                ")
            container.Controls(28).RenderControl(writer)
            writer.Write(vbLf & "                                ")
            container.Controls(29).RenderControl(writer)
            writer.Write(vbLf & "                                ")
            container.Controls(30).RenderControl(writer)
            writer.Write(vbLf & "                                ")
            container.Controls(31).RenderControl(writer)
            writer.Write(vbLf & "                            </div>" & vbLf & "                            ")
            container.Controls(32).RenderControl(writer)
            writer.Write(vbLf & "                        </div>" & vbLf & "                    </div>" & vbLf & "                    <div class=""topbar-actions"">" & vbLf & "                        <span class=""topbar-user"">")
            container.Controls(33).RenderControl(writer)
            writer.Write("</span>" & vbLf & "                        ")
            container.Controls(34).RenderControl(writer)
            writer.Write(vbLf & "                        ")
            container.Controls(35).RenderControl(writer)
            writer.Write(vbLf & "                        ")
            container.Controls(36).RenderControl(writer)
            writer.Write(vbLf & "                    </div>" & vbLf & "                </header>" & vbLf & vbLf & "                ")
            container.Controls(37).RenderControl(writer)
            writer.Write(vbLf & vbLf & "                <section class=""page-body"">" & vbLf & "                    ")
            container.Controls(38).RenderControl(writer)
            writer.Write(vbLf & "                    ")
            container.Controls(39).RenderControl(writer)
            writer.Write(vbLf & "                </section>" & vbLf & "            </main>" & vbLf & "        </div>" & vbLf & "        <div id=""sidebarBackdrop"" class=""sidebar-backdrop""></div>" & vbLf & "        ")
            container.Controls(40).RenderControl(writer)
            writer.Write(vbLf & "    ")
        End Sub

        <DebuggerNonUserCode()>
        Private Sub BuildControlTree(master As masterpages_site_master)
            Dim parser As IParserAccessor = master
            parser.AddParsedSubObject(New LiteralControl(vbLf & vbLf & "<!DOCTYPE html>" & vbLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbLf))
            parser.AddParsedSubObject(BuildHead())
            parser.AddParsedSubObject(New LiteralControl(vbLf & "<body>" & vbLf & "    "))
            parser.AddParsedSubObject(BuildMainForm())
            parser.AddParsedSubObject(New LiteralControl(vbLf & "</body>" & vbLf & "</html>" & vbLf))
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
        End Sub
    End Class
End Namespace
