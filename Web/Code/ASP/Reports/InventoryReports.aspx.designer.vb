Option Strict On
Option Explicit On

Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope>
    Public Class reports_inventoryreports_aspx
        Inherits Global.Reports_InventoryReportsPage

        Private Shared initialized As Boolean
        Private Shared fileDependencies As Object

        <DebuggerNonUserCode>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/Reports/InventoryReports.aspx"
            If Not initialized Then
                Dim dependencies(3) As String
                dependencies(0) = "~/Reports/InventoryReports.aspx"
                dependencies(1) = "~/MasterPages/Site.master"
                dependencies(2) = "~/MasterPages/Site.master.vb"
                dependencies(3) = "~/Reports/InventoryReports.aspx.vb"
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

        <DebuggerNonUserCode>
        Private Function BuildTitleText() As LiteralControl
            Dim literal As New LiteralControl("Inventory Reports")
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Sub BuildInventoryTitle(container As Control)
            Dim titleText As LiteralControl = BuildTitleText()
            Dim accessor As IParserAccessor = container
            accessor.AddParsedSubObject(titleText)
        End Sub

        <DebuggerNonUserCode>
        Private Function BuildMainOpeningText() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                "    <section class=""panel-card history-shell"">" & vbLf &
                "        <div class=""panel-card-header"">" & vbLf &
                "            <div>" & vbLf &
                "                <span class=""section-kicker"">Reports</span>" & vbLf &
                "                <h2>Inventory Reports</h2>" & vbLf &
                "                <p>Stock movement, valuation, and reorder visibility in one place. Quantities are shown in base stock units only.</p>" & vbLf &
                "            </div>" & vbLf &
                "            <div class=""security-actions report-print-actions"">" & vbLf &
                "                <a href=""javascript:window.print();"" class=""button button-secondary button-inline"">Print</a>" & vbLf &
                "            </div>" & vbLf &
                "        </div>" & vbLf &
                "        <div class=""transactions-filter-grid inventory-report-filter-grid"">" & vbLf &
                "            <div>" & vbLf &
                "                <label for=""txtSearch"">Search</label>" & vbLf &
                "                <div class=""inline-search-action"">" & vbLf &
                "                    ")
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function BuildTxtSearch() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim searchBox As TextBox
            If activator IsNot Nothing Then
                searchBox = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                searchBox = New TextBox()
            End If
            txtSearch = searchBox
            searchBox.TemplateControl = Me
            searchBox.ApplyStyleSheetSkin(Me)
            searchBox.ID = "txtSearch"
            searchBox.CssClass = "text-input"
            CType(searchBox, IAttributeAccessor).SetAttribute("placeholder", "Product, code, or barcode")
            Return searchBox
        End Function

        <DebuggerNonUserCode>
        Private Function BuildSearchSpacerText() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                    ")
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function BuildBtnSearch() As Button
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim searchButton As Button
            If activator IsNot Nothing Then
                searchButton = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                searchButton = New Button()
            End If
            btnSearch = searchButton
            searchButton.TemplateControl = Me
            searchButton.ApplyStyleSheetSkin(Me)
            searchButton.ID = "btnSearch"
            searchButton.Text = "Load"
            searchButton.CssClass = "button button-primary button-inline"
            Return searchButton
        End Function

        <DebuggerNonUserCode>
        Private Function BuildClearSpacerText() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                    ")
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function BuildBtnClear() As Button
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim clearButton As Button
            If activator IsNot Nothing Then
                clearButton = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                clearButton = New Button()
            End If
            btnClear = clearButton
            clearButton.TemplateControl = Me
            clearButton.ApplyStyleSheetSkin(Me)
            clearButton.ID = "btnClear"
            clearButton.Text = "Clear"
            clearButton.CssClass = "button button-secondary button-inline"
            clearButton.CausesValidation = False
            Return clearButton
        End Function

        <DebuggerNonUserCode>
        Private Function BuildModeLabelText() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                "                </div>" & vbLf &
                "            </div>" & vbLf &
                "            <div><label for=""ddlMode"">Report mode</label>")
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function BuildAllInventoryItem() As ListItem
            Dim item As New ListItem()
            item.Text = "All inventory"
            item.Value = "all"
            Return item
        End Function

        <DebuggerNonUserCode>
        Private Function BuildReorderOnlyItem() As ListItem
            Dim item As New ListItem()
            item.Text = "Reorder only"
            item.Value = "reorder"
            Return item
        End Function

        <DebuggerNonUserCode>
        Private Sub BuildModeItems(items As ListItemCollection)
            Dim allItem As ListItem = BuildAllInventoryItem()
            items.Add(allItem)
            Dim reorderItem As ListItem = BuildReorderOnlyItem()
            items.Add(reorderItem)
        End Sub

        <DebuggerNonUserCode>
        Private Function BuildDdlMode() As DropDownList
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim modeList As DropDownList
            If activator IsNot Nothing Then
                modeList = CType(HttpRuntime.WebObjectActivator.GetService(GetType(DropDownList)), DropDownList)
            Else
                modeList = New DropDownList()
            End If
            ddlMode = modeList
            modeList.TemplateControl = Me
            modeList.ApplyStyleSheetSkin(Me)
            modeList.ID = "ddlMode"
            modeList.CssClass = "text-input"
            BuildModeItems(modeList.Items)
            Return modeList
        End Function

        <DebuggerNonUserCode>
        Private Function BuildModeClosingText() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf &
                "        </div>" & vbLf &
                "        ")
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function BuildLblMessage() As Label
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim messageLabel As Label
            If activator IsNot Nothing Then
                messageLabel = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                messageLabel = New Label()
            End If
            lblMessage = messageLabel
            messageLabel.TemplateControl = Me
            messageLabel.ApplyStyleSheetSkin(Me)
            messageLabel.ID = "lblMessage"
            messageLabel.CssClass = "status-message"
            Return messageLabel
        End Function

        <DebuggerNonUserCode>
        Private Function BuildGridOpeningText() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                "        <div class=""history-grid-shell"">" & vbLf &
                "            ")
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function BuildCodeField() As BoundField
            Dim field As New BoundField()
            field.DataField = "ProductCode"
            field.HeaderText = "Code"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function BuildBarcodeField() As BoundField
            Dim field As New BoundField()
            field.DataField = "Barcode"
            field.HeaderText = "Barcode"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function BuildProductField() As BoundField
            Dim field As New BoundField()
            field.DataField = "ProductName"
            field.HeaderText = "Product"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function BuildUnitField() As BoundField
            Dim field As New BoundField()
            field.DataField = "UnitOfMeasure"
            field.HeaderText = "Base UOM"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function BuildGroupField() As BoundField
            Dim field As New BoundField()
            field.DataField = "GroupName"
            field.HeaderText = "Group"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function BuildCompanyField() As BoundField
            Dim field As New BoundField()
            field.DataField = "CompanyName"
            field.HeaderText = "Company"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function BuildPurchasedField() As BoundField
            Dim field As New BoundField()
            field.DataField = "PurchaseQty"
            field.HeaderText = "Purchased"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function BuildSoldField() As BoundField
            Dim field As New BoundField()
            field.DataField = "SalesQty"
            field.HeaderText = "Sold"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function BuildBonusField() As BoundField
            Dim field As New BoundField()
            field.DataField = "BonusQty"
            field.HeaderText = "Bonus Given"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function BuildSaleReturnField() As BoundField
            Dim field As New BoundField()
            field.DataField = "ReturnQty"
            field.HeaderText = "Sale Return"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function BuildPurchaseReturnField() As BoundField
            Dim field As New BoundField()
            field.DataField = "PurchaseReturnQty"
            field.HeaderText = "Purchase Return"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function BuildDamageField() As BoundField
            Dim field As New BoundField()
            field.DataField = "DamageQty"
            field.HeaderText = "Damage"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function BuildTransferInField() As BoundField
            Dim field As New BoundField()
            field.DataField = "TransferInQty"
            field.HeaderText = "Transfer In"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function BuildTransferOutField() As BoundField
            Dim field As New BoundField()
            field.DataField = "TransferOutQty"
            field.HeaderText = "Transfer Out"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function BuildOnHandField() As BoundField
            Dim field As New BoundField()
            field.DataField = "OnHandQty"
            field.HeaderText = "On Hand"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function BuildCostField() As BoundField
            Dim field As New BoundField()
            field.DataField = "PurchasePrice"
            field.HeaderText = "Cost"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function BuildSalePriceField() As BoundField
            Dim field As New BoundField()
            field.DataField = "SalePrice"
            field.HeaderText = "Sale Price"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function BuildStockValueField() As BoundField
            Dim field As New BoundField()
            field.DataField = "StockValue"
            field.HeaderText = "Stock Value"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function BuildStatusField() As BoundField
            Dim field As New BoundField()
            field.DataField = "ReorderStatus"
            field.HeaderText = "Status"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Sub BuildInventoryColumns(columns As DataControlFieldCollection)
            columns.Add(BuildCodeField())
            columns.Add(BuildBarcodeField())
            columns.Add(BuildProductField())
            columns.Add(BuildUnitField())
            columns.Add(BuildGroupField())
            columns.Add(BuildCompanyField())
            columns.Add(BuildPurchasedField())
            columns.Add(BuildSoldField())
            columns.Add(BuildBonusField())
            columns.Add(BuildSaleReturnField())
            columns.Add(BuildPurchaseReturnField())
            columns.Add(BuildDamageField())
            columns.Add(BuildTransferInField())
            columns.Add(BuildTransferOutField())
            columns.Add(BuildOnHandField())
            columns.Add(BuildCostField())
            columns.Add(BuildSalePriceField())
            columns.Add(BuildStockValueField())
            columns.Add(BuildStatusField())
        End Sub

        <DebuggerNonUserCode>
        Private Function BuildGvInventory() As GridView
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim inventoryGrid As GridView
            If activator IsNot Nothing Then
                inventoryGrid = CType(HttpRuntime.WebObjectActivator.GetService(GetType(GridView)), GridView)
            Else
                inventoryGrid = New GridView()
            End If
            gvInventory = inventoryGrid
            inventoryGrid.TemplateControl = Me
            inventoryGrid.ApplyStyleSheetSkin(Me)
            inventoryGrid.ID = "gvInventory"
            inventoryGrid.AutoGenerateColumns = False
            inventoryGrid.CssClass = "data-grid history-grid compact-grid"
            inventoryGrid.ShowFooter = True
            inventoryGrid.GridLines = GridLines.None
            BuildInventoryColumns(inventoryGrid.Columns)
            Return inventoryGrid
        End Function

        <DebuggerNonUserCode>
        Private Function BuildMainClosingText() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                "        </div>" & vbLf &
                "    </section>" & vbLf)
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Sub BuildInventoryMain(container As Control)
            Dim accessor As IParserAccessor = container
            accessor.AddParsedSubObject(BuildMainOpeningText())
            accessor.AddParsedSubObject(BuildTxtSearch())
            accessor.AddParsedSubObject(BuildSearchSpacerText())
            accessor.AddParsedSubObject(BuildBtnSearch())
            accessor.AddParsedSubObject(BuildClearSpacerText())
            accessor.AddParsedSubObject(BuildBtnClear())
            accessor.AddParsedSubObject(BuildModeLabelText())
            accessor.AddParsedSubObject(BuildDdlMode())
            accessor.AddParsedSubObject(BuildModeClosingText())
            accessor.AddParsedSubObject(BuildLblMessage())
            accessor.AddParsedSubObject(BuildGridOpeningText())
            accessor.AddParsedSubObject(BuildGvInventory())
            accessor.AddParsedSubObject(BuildMainClosingText())
        End Sub

        <DebuggerNonUserCode>
        Private Sub BuildControlTree(page As reports_inventoryreports_aspx)
            page.Title = "Inventory Reports"
            page.MasterPageFile = "~/MasterPages/Site.master"
            page.MaintainScrollPositionOnPostBack = True
            Me.InitializeCulture()
            Me.AddContentTemplate("TitleContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildInventoryTitle)))
            Me.AddContentTemplate("MainContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildInventoryMain)))
            Dim accessor As IParserAccessor = page
            accessor.AddParsedSubObject(New LiteralControl(vbLf))
            accessor.AddParsedSubObject(New LiteralControl(vbLf))
        End Sub

        <DebuggerNonUserCode>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            Me.AddWrappedFileDependencies(fileDependencies)
            Me.Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -690741447
        End Function

        <DebuggerNonUserCode>
        Public Overrides Sub ProcessRequest(context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
