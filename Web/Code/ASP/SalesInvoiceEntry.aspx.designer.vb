Option Strict On
Option Explicit On

Imports System.Globalization
Imports System.Reflection
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
    <Global.System.Runtime.CompilerServices.CompilerGlobalScope>
    Public Class salesinvoiceentry_aspx
        Inherits Global.SalesInvoiceEntry

        Private Shared __initialized As Boolean
        Private Shared __stringResource As Object
        Private Shared __fileDependencies As Object
        Private Shared __PageInspector_SetTraceDataMethod As MethodInfo = __PageInspector_LoadHelper("SetTraceData")
        Private Shared __PageInspector_BeginRenderTracingMethod As MethodInfo = __PageInspector_LoadHelper("BeginRenderTracing")
        Private Shared __PageInspector_EndRenderTracingMethod As MethodInfo = __PageInspector_LoadHelper("EndRenderTracing")

        <DebuggerNonUserCode>
        Public Sub New()
            MyBase.New()
            AppRelativeVirtualPath = "~/SalesInvoiceEntry.aspx"
            If Not __initialized Then
                __stringResource = ReadStringResource()
                Dim dependencies(3) As String
                dependencies(0) = "~/SalesInvoiceEntry.aspx"
                dependencies(1) = "~/MasterPages/Site.master"
                dependencies(2) = "~/MasterPages/Site.master.vb"
                dependencies(3) = "~/SalesInvoiceEntry.aspx.vb"
                __fileDependencies = GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        <DebuggerNonUserCode>
        Private Function __BuildControl__control2() As LiteralControl
            Dim ctrl As New LiteralControl(vbLf & "    Sales Invoice" & vbLf)
            ctrl.TemplateControl = Me
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 325, 19, True})
            Return ctrl
        End Function

        Private Shared Function __PageInspector_LoadHelper(helperName As String) As MethodInfo
            Dim helperType As Type = Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=17.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
            If helperType IsNot Nothing Then
                Return helperType.GetMethod(helperName)
            Else
                Return Nothing
            End If
        End Function

        Private Sub __PageInspector_SetTraceData(parameters As Object())
            If __PageInspector_SetTraceDataMethod IsNot Nothing Then
                __PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
            End If
        End Sub

        Private Sub __PageInspector_BeginRenderTracing(parameters As Object())
            If __PageInspector_BeginRenderTracingMethod IsNot Nothing Then
                __PageInspector_BeginRenderTracingMethod.Invoke(Nothing, parameters)
            End If
        End Sub

        Private Sub __PageInspector_EndRenderTracing(parameters As Object())
            If __PageInspector_EndRenderTracingMethod IsNot Nothing Then
                __PageInspector_EndRenderTracingMethod.Invoke(Nothing, parameters)
            End If
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControlContent1(__ctrl As Control)
            Dim title As LiteralControl = __BuildControl__control2()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(title)
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControlhfUserMaxDiscountPercent() As HiddenField
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As HiddenField
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HiddenField)), HiddenField)
            Else
                ctrl = New HiddenField()
            End If
            hfUserMaxDiscountPercent = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "hfUserMaxDiscountPercent"
            ctrl.ClientIDMode = System.Web.UI.ClientIDMode.Static
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 503, 86, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlhfMinimumMarginPercent() As HiddenField
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As HiddenField
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HiddenField)), HiddenField)
            Else
                ctrl = New HiddenField()
            End If
            hfMinimumMarginPercent = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "hfMinimumMarginPercent"
            ctrl.ClientIDMode = System.Web.UI.ClientIDMode.Static
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 598, 84, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlhfGstPercent() As HiddenField
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As HiddenField
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HiddenField)), HiddenField)
            Else
                ctrl = New HiddenField()
            End If
            hfGstPercent = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "hfGstPercent"
            ctrl.ClientIDMode = System.Web.UI.ClientIDMode.Static
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 691, 74, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlhfLoyaltyRedeemValue() As HiddenField
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As HiddenField
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HiddenField)), HiddenField)
            Else
                ctrl = New HiddenField()
            End If
            hfLoyaltyRedeemValue = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "hfLoyaltyRedeemValue"
            ctrl.ClientIDMode = System.Web.UI.ClientIDMode.Static
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 774, 82, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlhfSalesActiveTab() As HiddenField
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As HiddenField
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HiddenField)), HiddenField)
            Else
                ctrl = New HiddenField()
            End If
            hfSalesActiveTab = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "hfSalesActiveTab"
            ctrl.ClientIDMode = System.Web.UI.ClientIDMode.Static
            ctrl.Value = "scan"
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 865, 91, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlhfAllowBonusItems() As HiddenField
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As HiddenField
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HiddenField)), HiddenField)
            Else
                ctrl = New HiddenField()
            End If
            hfAllowBonusItems = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "hfAllowBonusItems"
            ctrl.ClientIDMode = System.Web.UI.ClientIDMode.Static
            ctrl.Value = "0"
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 965, 89, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlhfDraftId() As HiddenField
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As HiddenField
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HiddenField)), HiddenField)
            Else
                ctrl = New HiddenField()
            End If
            hfDraftId = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "hfDraftId"
            ctrl.ClientIDMode = System.Web.UI.ClientIDMode.Static
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1063, 71, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlhfDraftLinesSnapshot() As HiddenField
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As HiddenField
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HiddenField)), HiddenField)
            Else
                ctrl = New HiddenField()
            End If
            hfDraftLinesSnapshot = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "hfDraftLinesSnapshot"
            ctrl.ClientIDMode = System.Web.UI.ClientIDMode.Static
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1143, 82, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllblInvoiceMessage() As Label
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As Label
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                ctrl = New Label()
            End If
            lblInvoiceMessage = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblInvoiceMessage"
            ctrl.CssClass = "status-message"
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1234, 77, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtBarcodeEntry() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As TextBox
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                ctrl = New TextBox()
            End If
            txtBarcodeEntry = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtBarcodeEntry"
            ctrl.CssClass = "text-input sales-scan-input"
            ctrl.AutoPostBack = True
            ctrl.MaxLength = 50
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2173, 125, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtProductSearch() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As TextBox
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                ctrl = New TextBox()
            End If
            txtProductSearch = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtProductSearch"
            ctrl.CssClass = "text-input sales-product-search-input"
            ctrl.MaxLength = 200
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2636, 117, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlbtnSearchProducts() As Button
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As Button
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                ctrl = New Button()
            End If
            btnSearchProducts = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnSearchProducts"
            ctrl.Text = "Search"
            ctrl.CssClass = "button button-secondary button-inline sales-search-button"
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2886, 135, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control3() As LiteralControl
            Dim ctrl As New LiteralControl(vbLf & "                            ")
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3293, 29, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control7() As DataBoundLiteralControl
            Dim ctrl As New DataBoundLiteralControl(9, 8)
            ctrl.TemplateControl = Me
            ctrl.SetStaticString(0, vbLf & "                                            <div class=""entry-card entry-card-search"">" & vbLf & "                                                <div class=""entry-card-title""><span class=""entry-kind-prefix"">")
            ctrl.SetStaticString(1, "</span><span class=""entry-kind-separator""> - </span>")
            ctrl.SetStaticString(2, "</div>" & vbLf & "                                                <div class=""entry-card-meta"">" & vbLf & "                                                    <span>Barcode: ")
            ctrl.SetStaticString(3, "</span>" & vbLf & "                                                    <span>Base: ")
            ctrl.SetStaticString(4, "</span>" & vbLf & "                                                    <span>On hand: ")
            ctrl.SetStaticString(5, "</span>" & vbLf & "                                                    <span>Rate: ")
            ctrl.SetStaticString(6, "</span>" & vbLf & "                                                    <span>")
            ctrl.SetStaticString(7, "</span>" & vbLf & "                                                    <span>")
            ctrl.SetStaticString(8, "</span>" & vbLf & "                                                </div>" & vbLf & "                                            </div>" & vbLf & "                                        ")
            AddHandler ctrl.DataBinding, AddressOf __DataBind__control7
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3816, 1595, False})
            Return ctrl
        End Function

        Public Sub __DataBind__control7(sender As Object, e As EventArgs)
            Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            Dim container As IDataItemContainer = CType(target.BindingContainer, IDataItemContainer)
            target.SetDataBoundString(0, Convert.ToString(If(Convert.ToBoolean(Eval("IsServiceItem")), "Service", "Product"), CultureInfo.CurrentCulture))
            target.SetDataBoundString(1, Convert.ToString(Eval("ProductName"), CultureInfo.CurrentCulture))
            target.SetDataBoundString(2, Convert.ToString(If(String.IsNullOrWhiteSpace(Convert.ToString(Eval("Barcode"))), "-", Eval("Barcode")), CultureInfo.CurrentCulture))
            target.SetDataBoundString(3, Convert.ToString(If(String.IsNullOrWhiteSpace(Convert.ToString(Eval("UnitOfMeasure"))), "Unit", Eval("UnitOfMeasure")), CultureInfo.CurrentCulture))
            target.SetDataBoundString(4, Convert.ToString(String.Format(CultureInfo.InvariantCulture, "{0:N2}", Eval("QtyOnHand")), CultureInfo.CurrentCulture))
            target.SetDataBoundString(5, Convert.ToString(String.Format(CultureInfo.InvariantCulture, "{0:N2}", Eval("SalePrice")), CultureInfo.CurrentCulture))
            target.SetDataBoundString(6, Convert.ToString(If(String.IsNullOrWhiteSpace(Convert.ToString(Eval("BatchNo"))), "Batch: -", "Batch: " & Convert.ToString(Eval("BatchNo"))), CultureInfo.CurrentCulture))
            target.SetDataBoundString(7, Convert.ToString(If(Eval("ExpiryDate") Is DBNull.Value OrElse Eval("ExpiryDate") Is Nothing, "Expiry: -", "Expiry: " & String.Format(CultureInfo.InvariantCulture, "{0:MM/dd/yyyy}", Eval("ExpiryDate"))), CultureInfo.CurrentCulture))
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control6(__ctrl As Control)
            Dim card As DataBoundLiteralControl = __BuildControl__control7()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(card)
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control8(__ctrl As TableItemStyle)
            __ctrl.CssClass = "entry-card-cell"
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control5() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control6), Nothing)
            field.HeaderText = "Item"
            __BuildControl__control8(field.ItemStyle)
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control11() As LiteralControl
            Dim ctrl As New LiteralControl(vbLf & "                                            ")
            ctrl.TemplateControl = Me
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5926, 45, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control13() As LiteralControl
            Dim ctrl As New LiteralControl(vbLf & "                                                <svg viewBox=""0 0 24 24"" focusable=""false"" aria-hidden=""true""><path d=""M19 11H13V5h-2v6H5v2h6v6h2v-6h6z""></path></svg>" & vbLf & "                                            ")
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 6321, 212, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control12() As LinkButton
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As LinkButton
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(LinkButton)), LinkButton)
            Else
                ctrl = New LinkButton()
            End If
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnAddProduct"
            ctrl.CommandName = "AddProduct"
            ctrl.CssClass = "icon-action icon-action-add"
            ctrl.ToolTip = "Add product"
            ctrl.CausesValidation = False
            ctrl.OnClientClick = "if(window.event){window.event.cancelBubble=true;} if(event&&event.stopPropagation){event.stopPropagation();}"
            Dim icon As LiteralControl = __BuildControl__control13()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(icon)
            AddHandler ctrl.DataBinding, AddressOf __DataBinding__control12
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5971, 579, False})
            Return ctrl
        End Function

        Public Sub __DataBinding__control12(sender As Object, e As EventArgs)
            Dim target As LinkButton = CType(sender, LinkButton)
            Dim container As IDataItemContainer = CType(target.BindingContainer, IDataItemContainer)
            target.CommandArgument = Convert.ToString(CType(container, GridViewRow).RowIndex, CultureInfo.CurrentCulture)
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control14() As LiteralControl
            Dim ctrl As New LiteralControl(vbLf & "                                        ")
            ctrl.TemplateControl = Me
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 6550, 41, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control10(__ctrl As Control)
            Dim leading As LiteralControl = __BuildControl__control11()
            Dim addButton As LinkButton
            Dim trailing As LiteralControl
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(leading)
            addButton = __BuildControl__control12()
            parser.AddParsedSubObject(addButton)
            trailing = __BuildControl__control14()
            parser.AddParsedSubObject(trailing)
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control15(__ctrl As TableItemStyle)
            __ctrl.CssClass = "grid-col-action"
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control16(__ctrl As TableItemStyle)
            __ctrl.CssClass = "grid-col-action"
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control9() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control10), Nothing)
            field.HeaderText = ""
            __BuildControl__control15(field.HeaderStyle)
            __BuildControl__control16(field.ItemStyle)
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control4(__ctrl As DataControlFieldCollection)
            Dim itemField As TemplateField = __BuildControl__control5()
            __ctrl.Add(itemField)
            Dim actionField As TemplateField = __BuildControl__control9()
            __ctrl.Add(actionField)
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControlgvSearchProducts() As GridView
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As GridView
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(GridView)), GridView)
            Else
                ctrl = New GridView()
            End If
            gvSearchProducts = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "gvSearchProducts"
            ctrl.AutoGenerateColumns = False
            ctrl.CssClass = "data-grid data-grid-clickable sales-search-results-grid compact-entry-grid"
            ctrl.GridLines = GridLines.None
            Dim keyNames(0) As String
            keyNames(0) = "ProductId"
            ctrl.DataKeyNames = keyNames
            ctrl.EmptyDataText = "No products found."
            __BuildControl__control4(ctrl.Columns)
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3322, 3428, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control17() As LiteralControl
            Dim ctrl As New LiteralControl(vbLf & "                        ")
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 6750, 25, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlsearchResultsShell() As HtmlGenericControl
            Dim ctrl As New HtmlGenericControl("div")
            searchResultsShell = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "grid-shell sales-search-grid")
            ctrl.ID = "searchResultsShell"
            Dim leading As LiteralControl = __BuildControl__control3()
            Dim grid As GridView
            Dim trailing As LiteralControl
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(leading)
            grid = __BuildControlgvSearchProducts()
            parser.AddParsedSubObject(grid)
            trailing = __BuildControl__control17()
            parser.AddParsedSubObject(trailing)
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3212, 3569, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control21() As DataBoundLiteralControl
            Dim ctrl As New DataBoundLiteralControl(6, 5)
            ctrl.TemplateControl = Me
            ctrl.SetStaticString(0, vbLf & "                                            <div class=""entry-card entry-card-line"">" & vbLf & "                                                <div class=""entry-card-title""><span class=""entry-kind-prefix"">")
            ctrl.SetStaticString(1, "</span><span class=""entry-kind-separator""> - </span>")
            ctrl.SetStaticString(2, "</div>" & vbLf & "                                                <div class=""entry-card-meta"">" & vbLf & "                                                    <span>Barcode: ")
            ctrl.SetStaticString(3, "</span>" & vbLf & "                                                    <span>")
            ctrl.SetStaticString(4, "</span>" & vbLf & "                                                    <span>")
            ctrl.SetStaticString(5, "</span>" & vbLf & "                                                </div>" & vbLf & "                                                <div class=""entry-line-metrics"">" & vbLf & "                                                    <div class=""entry-line-metric entry-line-metric-unit"">" & vbLf & "                                                        <span class=""entry-line-label"">Unit</span>" & vbLf & "                                                        ")
            AddHandler ctrl.DataBinding, AddressOf __DataBind__control21
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 7841, 1066, False})
            Return ctrl
        End Function

        Public Sub __DataBind__control21(sender As Object, e As EventArgs)
            Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            Dim container As IDataItemContainer = CType(target.BindingContainer, IDataItemContainer)
            target.SetDataBoundString(0, Convert.ToString(If(Convert.ToBoolean(Eval("IsServiceItem")), "Service", "Product"), CultureInfo.CurrentCulture))
            target.SetDataBoundString(1, Convert.ToString(Eval("ProductName"), CultureInfo.CurrentCulture))
            target.SetDataBoundString(2, Convert.ToString(If(String.IsNullOrWhiteSpace(Convert.ToString(Eval("Barcode"))), "-", Eval("Barcode")), CultureInfo.CurrentCulture))
            target.SetDataBoundString(3, Convert.ToString(If(String.IsNullOrWhiteSpace(Convert.ToString(Eval("BatchNo"))), "Batch: -", "Batch: " & Convert.ToString(Eval("BatchNo"))), CultureInfo.CurrentCulture))
            target.SetDataBoundString(4, Convert.ToString(If(Eval("ExpiryDate") Is DBNull.Value OrElse Eval("ExpiryDate") Is Nothing, "Expiry: -", "Expiry: " & String.Format(CultureInfo.InvariantCulture, "{0:MM/dd/yyyy}", Eval("ExpiryDate"))), CultureInfo.CurrentCulture))
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control22() As DropDownList
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As DropDownList
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(DropDownList)), DropDownList)
            Else
                ctrl = New DropDownList()
            End If
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ddlLineUnit"
            ctrl.CssClass = "text-input dropdown-input grid-unit-input entry-line-input"
            ctrl.AutoPostBack = True
            AddHandler ctrl.SelectedIndexChanged, AddressOf InvoiceLineChanged
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 9313, 186, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control23() As LiteralControl
            Dim ctrl As New LiteralControl(vbLf & "                                                    </div>" & vbLf & "                                                    <div class=""entry-line-metric"">" & vbLf & "                                                        <span class=""entry-line-label"">Qty</span>" & vbLf & "                                                        ")
            ctrl.TemplateControl = Me
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 9499, 298, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control24() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As TextBox
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                ctrl = New TextBox()
            End If
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtLineQty"
            ctrl.CssClass = "text-input line-input js-sales-line grid-qty-input entry-line-input"
            ctrl.AutoPostBack = True
            CType(ctrl, IAttributeAccessor).SetAttribute("oninput", "window.evoShUpdateSalesTotals&&window.evoShUpdateSalesTotals();")
            CType(ctrl, IAttributeAccessor).SetAttribute("onkeyup", "window.evoShUpdateSalesTotals&&window.evoShUpdateSalesTotals();")
            CType(ctrl, IAttributeAccessor).SetAttribute("onchange", "window.evoShUpdateSalesTotals&&window.evoShUpdateSalesTotals();")
            AddHandler ctrl.DataBinding, AddressOf __DataBinding__control24
            AddHandler ctrl.TextChanged, AddressOf InvoiceLineChanged
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 9797, 448, False})
            Return ctrl
        End Function

        Public Sub __DataBinding__control24(sender As Object, e As EventArgs)
            Dim target As TextBox = CType(sender, TextBox)
            Dim container As IDataItemContainer = CType(target.BindingContainer, IDataItemContainer)
            target.Text = Convert.ToString(Eval("InvoiceQty", "{0:0.00}"), CultureInfo.CurrentCulture)
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control25() As LiteralControl
            Dim ctrl As New LiteralControl(vbLf & "                                                    </div>" & vbLf & "                                                    <div class=""entry-line-metric"">" & vbLf & "                                                        <span class=""entry-line-label"">Bonus</span>" & vbLf & "                                                        ")
            ctrl.TemplateControl = Me
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 10245, 300, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control26() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As TextBox
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                ctrl = New TextBox()
            End If
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtLineBonusQty"
            ctrl.CssClass = "text-input line-input js-sales-line grid-qty-input entry-line-input"
            ctrl.AutoPostBack = True
            CType(ctrl, IAttributeAccessor).SetAttribute("oninput", "window.evoShUpdateSalesTotals&&window.evoShUpdateSalesTotals();")
            CType(ctrl, IAttributeAccessor).SetAttribute("onkeyup", "window.evoShUpdateSalesTotals&&window.evoShUpdateSalesTotals();")
            CType(ctrl, IAttributeAccessor).SetAttribute("onchange", "window.evoShUpdateSalesTotals&&window.evoShUpdateSalesTotals();")
            AddHandler ctrl.DataBinding, AddressOf __DataBinding__control26
            AddHandler ctrl.TextChanged, AddressOf InvoiceLineChanged
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 10545, 458, False})
            Return ctrl
        End Function

        Public Sub __DataBinding__control26(sender As Object, e As EventArgs)
            Dim target As TextBox = CType(sender, TextBox)
            Dim container As IDataItemContainer = CType(target.BindingContainer, IDataItemContainer)
            target.Text = Convert.ToString(Eval("BonusDisplayQty", "{0:0.00}"), CultureInfo.CurrentCulture)
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control27() As DataBoundLiteralControl
            Dim ctrl As New DataBoundLiteralControl(2, 1)
            ctrl.TemplateControl = Me
            ctrl.SetStaticString(0, vbLf & "                                                    </div>" & vbLf & "                                                    <div class=""entry-line-metric"">" & vbLf & "                                                        <span class=""entry-line-label"">Rate</span>" & vbLf & "                                                        <span class=""entry-line-value"">")
            ctrl.SetStaticString(1, "</span>" & vbLf & "                                                    </div>" & vbLf & "                                                    <div class=""entry-line-metric"">" & vbLf & "                                                        <span class=""entry-line-label"">Discount %</span>" & vbLf & "                                                        ")
            AddHandler ctrl.DataBinding, AddressOf __DataBind__control27
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 11003, 425, False})
            Return ctrl
        End Function

        Public Sub __DataBind__control27(sender As Object, e As EventArgs)
            Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            Dim container As IDataItemContainer = CType(target.BindingContainer, IDataItemContainer)
            target.SetDataBoundString(0, Convert.ToString(String.Format(CultureInfo.InvariantCulture, "{0:N2}", Eval("Rate")), CultureInfo.CurrentCulture))
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control28() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As TextBox
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                ctrl = New TextBox()
            End If
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtLineDiscountPercent"
            ctrl.CssClass = "text-input line-input js-sales-line js-sales-discount grid-cost-input entry-line-input"
            ctrl.AutoPostBack = True
            CType(ctrl, IAttributeAccessor).SetAttribute("oninput", "window.evoShUpdateSalesTotals&&window.evoShUpdateSalesTotals();")
            CType(ctrl, IAttributeAccessor).SetAttribute("onkeyup", "window.evoShUpdateSalesTotals&&window.evoShUpdateSalesTotals();")
            CType(ctrl, IAttributeAccessor).SetAttribute("onchange", "window.evoShUpdateSalesTotals&&window.evoShUpdateSalesTotals();")
            AddHandler ctrl.DataBinding, AddressOf __DataBinding__control28
            AddHandler ctrl.TextChanged, AddressOf InvoiceLineChanged
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 11740, 484, False})
            Return ctrl
        End Function

        Public Sub __DataBinding__control28(sender As Object, e As EventArgs)
            Dim target As TextBox = CType(sender, TextBox)
            Dim container As IDataItemContainer = CType(target.BindingContainer, IDataItemContainer)
            target.Text = Convert.ToString(Eval("DiscountPercent", "{0:0.00}"), CultureInfo.CurrentCulture)
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control29() As DataBoundLiteralControl
            Dim ctrl As New DataBoundLiteralControl(2, 1)
            ctrl.TemplateControl = Me
            ctrl.SetStaticString(0, vbLf & "                                                    </div>" & vbLf & "                                                    <div class=""entry-line-metric"">" & vbLf & "                                                        <span class=""entry-line-label"">Amount</span>" & vbLf & "                                                        <span class=""entry-line-value js-line-amount"">")
            ctrl.SetStaticString(1, "</span>" & vbLf & "                                                    </div>" & vbLf & "                                                </div>" & vbLf & "                                            </div>" & vbLf & "                                        ")
            AddHandler ctrl.DataBinding, AddressOf __DataBind__control29
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 12224, 444, False})
            Return ctrl
        End Function

        Public Sub __DataBind__control29(sender As Object, e As EventArgs)
            Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            Dim container As IDataItemContainer = CType(target.BindingContainer, IDataItemContainer)
            target.SetDataBoundString(0, Convert.ToString(String.Format(CultureInfo.InvariantCulture, "{0:N2}", Eval("Amount")), CultureInfo.CurrentCulture))
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control20(__ctrl As Control)
            Dim cardStart As DataBoundLiteralControl = __BuildControl__control21()
            Dim unitList As DropDownList
            Dim qtyLabel As LiteralControl
            Dim qtyBox As TextBox
            Dim bonusLabel As LiteralControl
            Dim bonusBox As TextBox
            Dim rateBlock As DataBoundLiteralControl
            Dim discountBox As TextBox
            Dim amountBlock As DataBoundLiteralControl
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(cardStart)
            unitList = __BuildControl__control22()
            parser.AddParsedSubObject(unitList)
            qtyLabel = __BuildControl__control23()
            parser.AddParsedSubObject(qtyLabel)
            qtyBox = __BuildControl__control24()
            parser.AddParsedSubObject(qtyBox)
            bonusLabel = __BuildControl__control25()
            parser.AddParsedSubObject(bonusLabel)
            bonusBox = __BuildControl__control26()
            parser.AddParsedSubObject(bonusBox)
            rateBlock = __BuildControl__control27()
            parser.AddParsedSubObject(rateBlock)
            discountBox = __BuildControl__control28()
            parser.AddParsedSubObject(discountBox)
            amountBlock = __BuildControl__control29()
            parser.AddParsedSubObject(amountBlock)
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control30(__ctrl As TableItemStyle)
            __ctrl.CssClass = "entry-card-cell"
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control19() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control20), Nothing)
            field.HeaderText = "Draft item"
            __BuildControl__control30(field.ItemStyle)
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control33() As LiteralControl
            Dim ctrl As New LiteralControl(vbLf & "                                            ")
            ctrl.TemplateControl = Me
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 13242, 45, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control35() As LiteralControl
            Dim ctrl As New LiteralControl(vbLf & "                                                <svg viewBox=""0 0 24 24"" focusable=""false"" aria-hidden=""true""><path d=""M19 11H5v2h14z""></path></svg>" & vbLf & "                                            ")
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 13447, 194, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control34() As LinkButton
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As LinkButton
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(LinkButton)), LinkButton)
            Else
                ctrl = New LinkButton()
            End If
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnRemoveLine"
            ctrl.CommandName = "Delete"
            ctrl.CssClass = "icon-action icon-action-remove"
            ctrl.ToolTip = "Remove item"
            ctrl.CausesValidation = False
            Dim icon As LiteralControl = __BuildControl__control35()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(icon)
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 13287, 371, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control36() As LiteralControl
            Dim ctrl As New LiteralControl(vbLf & "                                        ")
            ctrl.TemplateControl = Me
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 13658, 41, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control32(__ctrl As Control)
            Dim leading As LiteralControl = __BuildControl__control33()
            Dim removeButton As LinkButton
            Dim trailing As LiteralControl
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(leading)
            removeButton = __BuildControl__control34()
            parser.AddParsedSubObject(removeButton)
            trailing = __BuildControl__control36()
            parser.AddParsedSubObject(trailing)
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control37(__ctrl As TableItemStyle)
            __ctrl.CssClass = "grid-col-action"
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control38(__ctrl As TableItemStyle)
            __ctrl.CssClass = "grid-col-action"
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control31() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control32), Nothing)
            field.HeaderText = ""
            __BuildControl__control37(field.HeaderStyle)
            __BuildControl__control38(field.ItemStyle)
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control18(__ctrl As DataControlFieldCollection)
            Dim itemField As TemplateField = __BuildControl__control19()
            __ctrl.Add(itemField)
            Dim actionField As TemplateField = __BuildControl__control31()
            __ctrl.Add(actionField)
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControlgvInvoiceLines() As GridView
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As GridView
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(GridView)), GridView)
            Else
                ctrl = New GridView()
            End If
            gvInvoiceLines = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "gvInvoiceLines"
            ctrl.AutoGenerateColumns = False
            ctrl.ShowHeader = False
            ctrl.CssClass = "data-grid sales-lines-grid compact-entry-grid"
            ctrl.GridLines = GridLines.None
            Dim keyNames(0) As String
            keyNames(0) = "ProductId"
            ctrl.DataKeyNames = keyNames
            ctrl.EmptyDataText = "Add products by barcode or search to start the invoice."
            __BuildControl__control18(ctrl.Columns)
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 7316, 6542, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtCustomerSearch() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As TextBox
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                ctrl = New TextBox()
            End If
            txtCustomerSearch = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtCustomerSearch"
            ctrl.CssClass = "text-input"
            ctrl.ClientIDMode = System.Web.UI.ClientIDMode.Static
            ctrl.MaxLength = 200
            CType(ctrl, IAttributeAccessor).SetAttribute("onkeyup", "window.evoShFilterCustomers&&window.evoShFilterCustomers();")
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 14589, 183, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlddlCustomer() As DropDownList
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As DropDownList
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(DropDownList)), DropDownList)
            Else
                ctrl = New DropDownList()
            End If
            ddlCustomer = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ddlCustomer"
            ctrl.CssClass = "text-input dropdown-input"
            ctrl.AutoPostBack = True
            AddHandler ctrl.SelectedIndexChanged, AddressOf CustomerSelectionChanged
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 15017, 159, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlddlSalesPerson() As DropDownList
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As DropDownList
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(DropDownList)), DropDownList)
            Else
                ctrl = New DropDownList()
            End If
            ddlSalesPerson = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ddlSalesPerson"
            ctrl.ClientIDMode = System.Web.UI.ClientIDMode.Static
            ctrl.CssClass = "text-input dropdown-input sales-summary-select sales-touch-select"
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 15453, 154, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlrfvSalesPerson() As RequiredFieldValidator
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As RequiredFieldValidator
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(RequiredFieldValidator)), RequiredFieldValidator)
            Else
                ctrl = New RequiredFieldValidator()
            End If
            rfvSalesPerson = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "rfvSalesPerson"
            ctrl.ControlToValidate = "ddlSalesPerson"
            ctrl.InitialValue = "0"
            ctrl.ErrorMessage = "Select a sales person."
            ctrl.Display = ValidatorDisplay.Dynamic
            ctrl.CssClass = "status-message status-error"
            ctrl.ValidationGroup = "SaveSale"
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 15644, 239, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtQuickCustomerMobile() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As TextBox
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                ctrl = New TextBox()
            End If
            txtQuickCustomerMobile = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtQuickCustomerMobile"
            ctrl.CssClass = "text-input"
            ctrl.MaxLength = 100
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 16271, 96, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtQuickCustomerName() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As TextBox
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                ctrl = New TextBox()
            End If
            txtQuickCustomerName = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtQuickCustomerName"
            ctrl.CssClass = "text-input"
            ctrl.MaxLength = 200
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 16630, 94, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlbtnQuickAddCustomer() As Button
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As Button
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                ctrl = New Button()
            End If
            btnQuickAddCustomer = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnQuickAddCustomer"
            ctrl.Text = "Add customer"
            ctrl.CssClass = "button button-secondary button-inline sales-touch-add-customer"
            ctrl.CausesValidation = False
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 16945, 173, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtManualInvoiceNo() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As TextBox
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                ctrl = New TextBox()
            End If
            txtManualInvoiceNo = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtManualInvoiceNo"
            ctrl.CssClass = "text-input"
            ctrl.MaxLength = 100
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 17504, 92, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtRemarks() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As TextBox
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                ctrl = New TextBox()
            End If
            txtRemarks = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtRemarks"
            ctrl.CssClass = "text-input"
            ctrl.MaxLength = 1000
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 17838, 85, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlddlPaymentMethod() As DropDownList
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As DropDownList
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(DropDownList)), DropDownList)
            Else
                ctrl = New DropDownList()
            End If
            ddlPaymentMethod = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ddlPaymentMethod"
            ctrl.CssClass = "text-input dropdown-input sales-summary-select sales-touch-select"
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 18178, 134, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllblNetPayable() As Label
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As Label
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                ctrl = New Label()
            End If
            lblNetPayable = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblNetPayable"
            ctrl.Text = "0.00"
            ctrl.ClientIDMode = System.Web.UI.ClientIDMode.Static
            ctrl.CssClass = "sales-touch-stat-value"
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 18717, 115, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllitAvailablePoints() As Literal
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As Literal
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Literal)), Literal)
            Else
                ctrl = New Literal()
            End If
            litAvailablePoints = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "litAvailablePoints"
            ctrl.Text = "0.00"
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 19168, 66, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtRedeemPoints() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As TextBox
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                ctrl = New TextBox()
            End If
            txtRedeemPoints = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtRedeemPoints"
            ctrl.CssClass = "text-input sales-summary-input sales-summary-input-compact"
            ctrl.Text = "0.00"
            ctrl.AutoPostBack = True
            AddHandler ctrl.TextChanged, AddressOf RedeemPointsChanged
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 19494, 189, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtCashReceived() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As TextBox
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                ctrl = New TextBox()
            End If
            txtCashReceived = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtCashReceived"
            ctrl.CssClass = "text-input sales-summary-input sales-summary-input-compact sales-amount-input"
            ctrl.Text = "0.00"
            ctrl.ClientIDMode = System.Web.UI.ClientIDMode.Static
            ctrl.AutoPostBack = True
            CType(ctrl, IAttributeAccessor).SetAttribute("oninput", "window.evoShUpdateSalesTotals&&window.evoShUpdateSalesTotals();")
            CType(ctrl, IAttributeAccessor).SetAttribute("onkeyup", "window.evoShUpdateSalesTotals&&window.evoShUpdateSalesTotals();")
            CType(ctrl, IAttributeAccessor).SetAttribute("onchange", "window.evoShUpdateSalesTotals&&window.evoShUpdateSalesTotals();")
            AddHandler ctrl.TextChanged, AddressOf CashReceivedChanged
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 19965, 453, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllblChangeReturned() As Label
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As Label
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                ctrl = New Label()
            End If
            lblChangeReturned = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblChangeReturned"
            ctrl.Text = "0.00"
            ctrl.ClientIDMode = System.Web.UI.ClientIDMode.Static
            ctrl.CssClass = "sales-touch-stat-value sales-touch-stat-value-small"
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 20644, 148, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllblTotalQty() As Label
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As Label
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                ctrl = New Label()
            End If
            lblTotalQty = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblTotalQty"
            ctrl.Text = "0.00"
            ctrl.ClientIDMode = System.Web.UI.ClientIDMode.Static
            ctrl.CssClass = "sales-touch-kpi-value"
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 21130, 112, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllblGrossAmount() As Label
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As Label
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                ctrl = New Label()
            End If
            lblGrossAmount = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblGrossAmount"
            ctrl.Text = "0.00"
            ctrl.ClientIDMode = System.Web.UI.ClientIDMode.Static
            ctrl.CssClass = "sales-touch-kpi-value"
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 21465, 115, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllblLineDiscount() As Label
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As Label
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                ctrl = New Label()
            End If
            lblLineDiscount = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblLineDiscount"
            ctrl.Text = "0.00"
            ctrl.ClientIDMode = System.Web.UI.ClientIDMode.Static
            ctrl.CssClass = "sales-touch-kpi-value"
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 21806, 116, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control39() As LiteralControl
            Dim ctrl As New LiteralControl(vbLf & "                                    <span class=""sales-touch-kpi-label"">")
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 22060, 73, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllitGstHeader() As Literal
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As Literal
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Literal)), Literal)
            Else
                ctrl = New Literal()
            End If
            litGstHeader = ctrl
            ctrl.ID = "litGstHeader"
            ctrl.Text = "GST"
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 22133, 59, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control40() As LiteralControl
            Dim ctrl As New LiteralControl("</span>" & vbLf & "                                    ")
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 22192, 44, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllblGstAmount() As Label
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As Label
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                ctrl = New Label()
            End If
            lblGstAmount = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblGstAmount"
            ctrl.Text = "0.00"
            ctrl.ClientIDMode = System.Web.UI.ClientIDMode.Static
            ctrl.CssClass = "sales-touch-kpi-value"
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 22236, 113, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control41() As LiteralControl
            Dim ctrl As New LiteralControl(vbLf & "                                ")
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 22349, 33, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlsalesTouchGstKpi() As HtmlGenericControl
            Dim ctrl As New HtmlGenericControl("div")
            salesTouchGstKpi = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "sales-touch-kpi")
            ctrl.ID = "salesTouchGstKpi"
            Dim labelStart As LiteralControl = __BuildControl__control39()
            Dim header As Literal
            Dim labelEnd As LiteralControl
            Dim amount As Label
            Dim trailing As LiteralControl
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(labelStart)
            header = __BuildControllitGstHeader()
            parser.AddParsedSubObject(header)
            labelEnd = __BuildControl__control40()
            parser.AddParsedSubObject(labelEnd)
            amount = __BuildControllblGstAmount()
            parser.AddParsedSubObject(amount)
            trailing = __BuildControl__control41()
            parser.AddParsedSubObject(trailing)
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 21994, 394, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllblGrandTotal() As Label
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As Label
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                ctrl = New Label()
            End If
            lblGrandTotal = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblGrandTotal"
            ctrl.Text = "0.00"
            ctrl.ClientIDMode = System.Web.UI.ClientIDMode.Static
            ctrl.CssClass = "sales-touch-kpi-value"
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 22572, 114, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllblLoyaltyRedemptionAmount() As Label
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As Label
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                ctrl = New Label()
            End If
            lblLoyaltyRedemptionAmount = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblLoyaltyRedemptionAmount"
            ctrl.Text = "0.00"
            ctrl.ClientIDMode = System.Web.UI.ClientIDMode.Static
            ctrl.CssClass = "sales-touch-kpi-value"
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 22916, 127, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlbtnSaveInvoice() As Button
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As Button
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                ctrl = New Button()
            End If
            btnSaveInvoice = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnSaveInvoice"
            ctrl.Text = "Save invoice"
            ctrl.CssClass = "button button-primary button-inline sales-touch-save-button"
            ctrl.ValidationGroup = "SaveSale"
            ctrl.OnClientClick = "return false;"
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 23264, 197, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlbtnClearInvoice() As Button
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As Button
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                ctrl = New Button()
            End If
            btnClearInvoice = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnClearInvoice"
            ctrl.Text = "Clear draft"
            ctrl.CssClass = "button button-secondary button-inline"
            ctrl.CausesValidation = False
            __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 23494, 143, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Sub __BuildControlContent2(__ctrl As Control)
            Dim userMaxDiscount As HiddenField = __BuildControlhfUserMaxDiscountPercent()
            Dim barcodeEntry, productSearch As TextBox
            Dim searchButton As Button
            Dim resultsShell As HtmlGenericControl
            Dim invoiceLines As GridView
            Dim customerSearch As TextBox
            Dim customerList, salesPersonList As DropDownList
            Dim salesPersonValidator As RequiredFieldValidator
            Dim quickMobile As TextBox
            Dim minimumMargin As HiddenField
            Dim quickName As TextBox
            Dim quickAddButton As Button
            Dim manualInvoiceNo, remarks As TextBox
            Dim paymentMethodList As DropDownList
            Dim netPayable As Label
            Dim availablePoints As Literal
            Dim redeemPoints, cashReceived As TextBox
            Dim changeReturned As Label
            Dim gstPercent As HiddenField
            Dim totalQty, grossAmount, lineDiscount As Label
            Dim gstKpi As HtmlGenericControl
            Dim grandTotal, loyaltyRedemption As Label
            Dim saveButton, clearButton As Button
            Dim loyaltyRedeemValue, salesActiveTab, allowBonusItems, draftId, draftLinesSnapshot As HiddenField
            Dim invoiceMessage As Label
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(userMaxDiscount)
            minimumMargin = __BuildControlhfMinimumMarginPercent()
            parser.AddParsedSubObject(minimumMargin)
            gstPercent = __BuildControlhfGstPercent()
            parser.AddParsedSubObject(gstPercent)
            loyaltyRedeemValue = __BuildControlhfLoyaltyRedeemValue()
            parser.AddParsedSubObject(loyaltyRedeemValue)
            salesActiveTab = __BuildControlhfSalesActiveTab()
            parser.AddParsedSubObject(salesActiveTab)
            allowBonusItems = __BuildControlhfAllowBonusItems()
            parser.AddParsedSubObject(allowBonusItems)
            draftId = __BuildControlhfDraftId()
            parser.AddParsedSubObject(draftId)
            draftLinesSnapshot = __BuildControlhfDraftLinesSnapshot()
            parser.AddParsedSubObject(draftLinesSnapshot)
            invoiceMessage = __BuildControllblInvoiceMessage()
            parser.AddParsedSubObject(invoiceMessage)
            barcodeEntry = __BuildControltxtBarcodeEntry()
            parser.AddParsedSubObject(barcodeEntry)
            productSearch = __BuildControltxtProductSearch()
            parser.AddParsedSubObject(productSearch)
            searchButton = __BuildControlbtnSearchProducts()
            parser.AddParsedSubObject(searchButton)
            resultsShell = __BuildControlsearchResultsShell()
            parser.AddParsedSubObject(resultsShell)
            invoiceLines = __BuildControlgvInvoiceLines()
            parser.AddParsedSubObject(invoiceLines)
            customerSearch = __BuildControltxtCustomerSearch()
            parser.AddParsedSubObject(customerSearch)
            customerList = __BuildControlddlCustomer()
            parser.AddParsedSubObject(customerList)
            salesPersonList = __BuildControlddlSalesPerson()
            parser.AddParsedSubObject(salesPersonList)
            salesPersonValidator = __BuildControlrfvSalesPerson()
            parser.AddParsedSubObject(salesPersonValidator)
            quickMobile = __BuildControltxtQuickCustomerMobile()
            parser.AddParsedSubObject(quickMobile)
            quickName = __BuildControltxtQuickCustomerName()
            parser.AddParsedSubObject(quickName)
            quickAddButton = __BuildControlbtnQuickAddCustomer()
            parser.AddParsedSubObject(quickAddButton)
            manualInvoiceNo = __BuildControltxtManualInvoiceNo()
            parser.AddParsedSubObject(manualInvoiceNo)
            remarks = __BuildControltxtRemarks()
            parser.AddParsedSubObject(remarks)
            paymentMethodList = __BuildControlddlPaymentMethod()
            parser.AddParsedSubObject(paymentMethodList)
            netPayable = __BuildControllblNetPayable()
            parser.AddParsedSubObject(netPayable)
            availablePoints = __BuildControllitAvailablePoints()
            parser.AddParsedSubObject(availablePoints)
            redeemPoints = __BuildControltxtRedeemPoints()
            parser.AddParsedSubObject(redeemPoints)
            cashReceived = __BuildControltxtCashReceived()
            parser.AddParsedSubObject(cashReceived)
            changeReturned = __BuildControllblChangeReturned()
            parser.AddParsedSubObject(changeReturned)
            totalQty = __BuildControllblTotalQty()
            parser.AddParsedSubObject(totalQty)
            grossAmount = __BuildControllblGrossAmount()
            parser.AddParsedSubObject(grossAmount)
            lineDiscount = __BuildControllblLineDiscount()
            parser.AddParsedSubObject(lineDiscount)
            gstKpi = __BuildControlsalesTouchGstKpi()
            parser.AddParsedSubObject(gstKpi)
            grandTotal = __BuildControllblGrandTotal()
            parser.AddParsedSubObject(grandTotal)
            loyaltyRedemption = __BuildControllblLoyaltyRedemptionAmount()
            parser.AddParsedSubObject(loyaltyRedemption)
            saveButton = __BuildControlbtnSaveInvoice()
            parser.AddParsedSubObject(saveButton)
            clearButton = __BuildControlbtnClearInvoice()
            parser.AddParsedSubObject(clearButton)
            __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf __RenderContent2))
        End Sub

        Private Sub __RenderContent2(writer As HtmlTextWriter, parameterContainer As Control)
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 437, 66, True})
            writer.Write(vbLf & "    <section class=""sales-pos-screen sales-pos-compact"">" & vbLf & "        ")
            __PageInspector_EndRenderTracing(New Object() {writer})
            parameterContainer.Controls(0).RenderControl(writer)
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 589, 9, True})
            writer.Write(vbLf & "        ")
            __PageInspector_EndRenderTracing(New Object() {writer})
            parameterContainer.Controls(1).RenderControl(writer)
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 682, 9, True})
            writer.Write(vbLf & "        ")
            __PageInspector_EndRenderTracing(New Object() {writer})
            parameterContainer.Controls(2).RenderControl(writer)
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 765, 9, True})
            writer.Write(vbLf & "        ")
            __PageInspector_EndRenderTracing(New Object() {writer})
            parameterContainer.Controls(3).RenderControl(writer)
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 856, 9, True})
            writer.Write(vbLf & "        ")
            __PageInspector_EndRenderTracing(New Object() {writer})
            parameterContainer.Controls(4).RenderControl(writer)
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 956, 9, True})
            writer.Write(vbLf & "        ")
            __PageInspector_EndRenderTracing(New Object() {writer})
            parameterContainer.Controls(5).RenderControl(writer)
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 1054, 9, True})
            writer.Write(vbLf & "        ")
            __PageInspector_EndRenderTracing(New Object() {writer})
            parameterContainer.Controls(6).RenderControl(writer)
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 1134, 9, True})
            writer.Write(vbLf & "        ")
            __PageInspector_EndRenderTracing(New Object() {writer})
            parameterContainer.Controls(7).RenderControl(writer)
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 1225, 9, True})
            writer.Write(vbLf & "        ")
            __PageInspector_EndRenderTracing(New Object() {writer})
            parameterContainer.Controls(8).RenderControl(writer)
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 1311, 862, True})
            WriteUTF8ResourceString(writer, 1312, 862, True)
            __PageInspector_EndRenderTracing(New Object() {writer})
            parameterContainer.Controls(9).RenderControl(writer)
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 2298, 338, True})
            WriteUTF8ResourceString(writer, 2174, 338, True)
            __PageInspector_EndRenderTracing(New Object() {writer})
            parameterContainer.Controls(10).RenderControl(writer)
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 2753, 133, True})
            writer.Write(vbLf & "                            </td>" & vbLf & "                            <td class=""sales-search-button-cell"">" & vbLf & "                                ")
            __PageInspector_EndRenderTracing(New Object() {writer})
            parameterContainer.Controls(11).RenderControl(writer)
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 3021, 191, True})
            writer.Write(vbLf & "                            </td>" & vbLf & "                        </tr>" & vbLf & "                    </table>" & vbLf & vbLf & "                    <div class=""sales-search-results sales-fixed-list"">" & vbLf & "                        ")
            __PageInspector_EndRenderTracing(New Object() {writer})
            parameterContainer.Controls(12).RenderControl(writer)
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 6781, 535, True})
            WriteUTF8ResourceString(writer, 2512, 535, True)
            __PageInspector_EndRenderTracing(New Object() {writer})
            parameterContainer.Controls(13).RenderControl(writer)
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 13858, 731, True})
            WriteUTF8ResourceString(writer, 3047, 731, True)
            __PageInspector_EndRenderTracing(New Object() {writer})
            parameterContainer.Controls(14).RenderControl(writer)
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 14772, 245, True})
            writer.Write(vbLf & "                                </div>" & vbLf & "                                <div class=""sales-touch-field sales-touch-field-customer"">" & vbLf & "                                    <label for=""ddlCustomer"">Customer</label>" & vbLf & "                                    ")
            __PageInspector_EndRenderTracing(New Object() {writer})
            parameterContainer.Controls(15).RenderControl(writer)
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 15176, 277, True})
            WriteUTF8ResourceString(writer, 3778, 277, True)
            __PageInspector_EndRenderTracing(New Object() {writer})
            parameterContainer.Controls(16).RenderControl(writer)
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 15607, 37, True})
            writer.Write(vbLf & "                                    ")
            __PageInspector_EndRenderTracing(New Object() {writer})
            parameterContainer.Controls(17).RenderControl(writer)
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 15883, 388, True})
            WriteUTF8ResourceString(writer, 4055, 388, True)
            __PageInspector_EndRenderTracing(New Object() {writer})
            parameterContainer.Controls(18).RenderControl(writer)
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 16367, 263, True})
            WriteUTF8ResourceString(writer, 4443, 263, True)
            __PageInspector_EndRenderTracing(New Object() {writer})
            parameterContainer.Controls(19).RenderControl(writer)
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 16724, 221, True})
            writer.Write(vbLf & "                                </div>" & vbLf & "                                <div class=""sales-touch-field sales-touch-field-auto"">" & vbLf & "                                    <label>&nbsp;</label>" & vbLf & "                                    ")
            __PageInspector_EndRenderTracing(New Object() {writer})
            parameterContainer.Controls(20).RenderControl(writer)
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 17118, 386, True})
            WriteUTF8ResourceString(writer, 4706, 386, True)
            __PageInspector_EndRenderTracing(New Object() {writer})
            parameterContainer.Controls(21).RenderControl(writer)
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 17596, 242, True})
            writer.Write(vbLf & "                                </div>" & vbLf & "                                <div class=""sales-touch-field sales-touch-field-remarks"">" & vbLf & "                                    <label for=""txtRemarks"">Remarks</label>" & vbLf & "                                    ")
            __PageInspector_EndRenderTracing(New Object() {writer})
            parameterContainer.Controls(22).RenderControl(writer)
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 17923, 255, True})
            writer.Write(vbLf & "                                </div>" & vbLf & "                                <div class=""sales-touch-field sales-touch-field-compact"">" & vbLf & "                                    <label for=""ddlPaymentMethod"">Payment method</label>" & vbLf & "                                    ")
            __PageInspector_EndRenderTracing(New Object() {writer})
            parameterContainer.Controls(23).RenderControl(writer)
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 18312, 405, True})
            WriteUTF8ResourceString(writer, 5092, 405, True)
            __PageInspector_EndRenderTracing(New Object() {writer})
            parameterContainer.Controls(24).RenderControl(writer)
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 18832, 336, True})
            WriteUTF8ResourceString(writer, 5497, 336, True)
            __PageInspector_EndRenderTracing(New Object() {writer})
            parameterContainer.Controls(25).RenderControl(writer)
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 19234, 260, True})
            WriteUTF8ResourceString(writer, 5833, 260, True)
            __PageInspector_EndRenderTracing(New Object() {writer})
            parameterContainer.Controls(26).RenderControl(writer)
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 19683, 282, True})
            WriteUTF8ResourceString(writer, 6093, 282, True)
            __PageInspector_EndRenderTracing(New Object() {writer})
            parameterContainer.Controls(27).RenderControl(writer)
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 20418, 226, True})
            writer.Write(vbLf & "                                </div>" & vbLf & "                                <div class=""sales-touch-stat"">" & vbLf & "                                    <span class=""sales-touch-stat-label"">Change</span>" & vbLf & "                                    ")
            __PageInspector_EndRenderTracing(New Object() {writer})
            parameterContainer.Controls(28).RenderControl(writer)
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 20792, 338, True})
            WriteUTF8ResourceString(writer, 6375, 338, True)
            __PageInspector_EndRenderTracing(New Object() {writer})
            parameterContainer.Controls(29).RenderControl(writer)
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 21242, 223, True})
            writer.Write(vbLf & "                                </div>" & vbLf & "                                <div class=""sales-touch-kpi"">" & vbLf & "                                    <span class=""sales-touch-kpi-label"">Gross</span>" & vbLf & "                                    ")
            __PageInspector_EndRenderTracing(New Object() {writer})
            parameterContainer.Controls(30).RenderControl(writer)
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 21580, 226, True})
            writer.Write(vbLf & "                                </div>" & vbLf & "                                <div class=""sales-touch-kpi"">" & vbLf & "                                    <span class=""sales-touch-kpi-label"">Discount</span>" & vbLf & "                                    ")
            __PageInspector_EndRenderTracing(New Object() {writer})
            parameterContainer.Controls(31).RenderControl(writer)
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 21922, 72, True})
            writer.Write(vbLf & "                                </div>" & vbLf & "                                ")
            __PageInspector_EndRenderTracing(New Object() {writer})
            parameterContainer.Controls(32).RenderControl(writer)
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 22388, 184, True})
            writer.Write(vbLf & "                                <div class=""sales-touch-kpi"">" & vbLf & "                                    <span class=""sales-touch-kpi-label"">Total</span>" & vbLf & "                                    ")
            __PageInspector_EndRenderTracing(New Object() {writer})
            parameterContainer.Controls(33).RenderControl(writer)
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 22686, 230, True})
            writer.Write(vbLf & "                                </div>" & vbLf & "                                <div class=""sales-touch-kpi"">" & vbLf & "                                    <span class=""sales-touch-kpi-label"">Loyalty less</span>" & vbLf & "                                    ")
            __PageInspector_EndRenderTracing(New Object() {writer})
            parameterContainer.Controls(34).RenderControl(writer)
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 23043, 221, True})
            writer.Write(vbLf & "                                </div>" & vbLf & "                            </div>" & vbLf & vbLf & "                            <div class=""sales-summary-actions sales-summary-actions-inline sales-touch-actions"">" & vbLf & "                                ")
            __PageInspector_EndRenderTracing(New Object() {writer})
            parameterContainer.Controls(35).RenderControl(writer)
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 23461, 33, True})
            writer.Write(vbLf & "                                ")
            __PageInspector_EndRenderTracing(New Object() {writer})
            parameterContainer.Controls(36).RenderControl(writer)
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 23637, 440, True})
            WriteUTF8ResourceString(writer, 6713, 440, True)
            __PageInspector_EndRenderTracing(New Object() {writer})
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 24077, 27, False})
            writer.Write(ddlCustomer.ClientID)
            __PageInspector_EndRenderTracing(New Object() {writer})
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 24104, 882, True})
            WriteUTF8ResourceString(writer, 7153, 882, True)
            __PageInspector_EndRenderTracing(New Object() {writer})
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 24986, 30, False})
            writer.Write(btnSaveInvoice.UniqueID)
            __PageInspector_EndRenderTracing(New Object() {writer})
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 25016, 340, True})
            WriteUTF8ResourceString(writer, 8035, 340, True)
            __PageInspector_EndRenderTracing(New Object() {writer})
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 25356, 27, False})
            writer.Write(ddlCustomer.ClientID)
            __PageInspector_EndRenderTracing(New Object() {writer})
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 25383, 3433, True})
            WriteUTF8ResourceString(writer, 8375, 3433, True)
            __PageInspector_EndRenderTracing(New Object() {writer})
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 28816, 30, False})
            writer.Write(btnSaveInvoice.ClientID)
            __PageInspector_EndRenderTracing(New Object() {writer})
            __PageInspector_BeginRenderTracing(New Object() {writer, "/SalesInvoiceEntry.aspx", 28846, 1475, True})
            WriteUTF8ResourceString(writer, 11808, 1475, True)
            __PageInspector_EndRenderTracing(New Object() {writer})
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControlTree(__ctrl As salesinvoiceentry_aspx)
            __ctrl.MasterPageFile = "~/MasterPages/Site.master"
            __ctrl.MaintainScrollPositionOnPostBack = True
            __ctrl.EnableViewState = True
            __ctrl.ViewStateMode = System.Web.UI.ViewStateMode.Enabled
            InitializeCulture()
            AddContentTemplate("TitleContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent1)))
            AddContentTemplate("MainContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent2)))
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbLf & vbLf))
            parser.AddParsedSubObject(New LiteralControl(vbLf))
        End Sub

        <DebuggerNonUserCode>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            AddWrappedFileDependencies(__fileDependencies)
            Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -2107006603
        End Function

        <DebuggerNonUserCode>
        Public Overrides Sub ProcessRequest(context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
