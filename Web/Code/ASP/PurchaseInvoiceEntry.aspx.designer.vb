Imports System.Globalization
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP
    <CompilerGlobalScope>
    Public Class purchaseinvoiceentry_aspx
        Inherits Global.PurchaseInvoiceEntry
        Implements System.Web.SessionState.IRequiresSessionState

        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object
        Private Shared __PageInspector_SetTraceDataMethod As MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        <DebuggerNonUserCode>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/PurchaseInvoiceEntry.aspx"
            If Not __initialized Then
                Dim dependencies As String() = New String(3) {}
                dependencies(0) = "~/PurchaseInvoiceEntry.aspx"
                dependencies(1) = "~/MasterPages/Site.master"
                dependencies(2) = "~/MasterPages/Site.master.vb"
                dependencies(3) = "~/PurchaseInvoiceEntry.aspx.vb"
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

        <DebuggerNonUserCode>
        Private Function __BuildControl__control2() As LiteralControl
            Dim built As New LiteralControl("Purchase Invoice")
            built.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 330, 16, True})
            Return built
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

        <DebuggerNonUserCode>
        Private Sub __BuildControlContent1(__ctrl As Control)
            Dim built As LiteralControl = __BuildControl__control2()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(built)
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control3() As LiteralControl
            Dim built As New LiteralControl(vbLf & "    <section class=""sales-pos-screen sales-pos-compact purchase-pos-screen"">" & vbLf & "        ")
            built.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 438, 86, True})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlhfPurchaseActiveTab() As HiddenField
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As HiddenField
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HiddenField)), HiddenField)
            Else
                built = New HiddenField()
            End If
            hfPurchaseActiveTab = built
            built.TemplateControl = Me
            built.ID = "hfPurchaseActiveTab"
            built.ClientIDMode = ClientIDMode.[Static]
            built.Value = "scan"
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 524, 94, False})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control4() As LiteralControl
            Dim built As New LiteralControl(vbLf & "        ")
            built.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 618, 9, True})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlhfDraftId() As HiddenField
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As HiddenField
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HiddenField)), HiddenField)
            Else
                built = New HiddenField()
            End If
            hfDraftId = built
            built.TemplateControl = Me
            built.ID = "hfDraftId"
            built.ClientIDMode = ClientIDMode.[Static]
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 627, 71, False})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control5() As LiteralControl
            Dim built As New LiteralControl(vbLf & "        ")
            built.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 698, 9, True})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlhfDraftLinesSnapshot() As HiddenField
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As HiddenField
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HiddenField)), HiddenField)
            Else
                built = New HiddenField()
            End If
            hfDraftLinesSnapshot = built
            built.TemplateControl = Me
            built.ID = "hfDraftLinesSnapshot"
            built.ClientIDMode = ClientIDMode.[Static]
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 707, 82, False})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control6() As LiteralControl
            Dim built As New LiteralControl(vbLf & "        ")
            built.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 789, 9, True})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllblInvoiceMessage() As Label
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As Label
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                built = New Label()
            End If
            lblInvoiceMessage = built
            built.TemplateControl = Me
            built.ApplyStyleSheetSkin(Me)
            built.ID = "lblInvoiceMessage"
            built.CssClass = "status-message"
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 798, 77, False})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control7() As LiteralControl
            Dim built As New LiteralControl(vbLf & "        ")
            built.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 875, 9, True})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtPayment() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As TextBox
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                built = New TextBox()
            End If
            txtPayment = built
            built.TemplateControl = Me
            built.ApplyStyleSheetSkin(Me)
            built.ID = "txtPayment"
            built.CssClass = "text-input"
            built.Text = "0.00"
            built.ClientIDMode = ClientIDMode.[Static]
            CType(built, IAttributeAccessor).SetAttribute("Style", "display:none;")
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 884, 124, False})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control8() As LiteralControl
            Dim built As New LiteralControl(vbLf & vbLf &
                "        <div class=""sales-workspace sales-workspace-compact sales-register-three-shell purchase-register-shell"">" & vbLf &
                "            <article class=""panel-card sales-search-pane sales-search-pane-compact sales-register-search-pane purchase-search-pane purchase-intake-pane"">" & vbLf &
                "                <div class=""sales-pane-heading"">" & vbLf &
                "                    <h3>Scan or find item</h3>" & vbLf &
                "                    <span>Barcode first, then product search</span>" & vbLf &
                "                </div>" & vbLf &
                "                <table class=""sales-entry-table sales-product-entry-table purchase-product-entry-table"">" & vbLf &
                "                    <tr>" & vbLf &
                "                        <td class=""sales-entry-label-cell""><label for=""txtBarcodeEntry"">Barcode</label></td>" & vbLf &
                "                        <td class=""sales-entry-field-cell sales-barcode-cell"" colspan=""3"">")
            built.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 1008, 785, True})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtBarcodeEntry() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As TextBox
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                built = New TextBox()
            End If
            txtBarcodeEntry = built
            built.TemplateControl = Me
            built.ApplyStyleSheetSkin(Me)
            built.ID = "txtBarcodeEntry"
            built.CssClass = "text-input sales-scan-input"
            built.AutoPostBack = True
            built.MaxLength = 50
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 1793, 125, False})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control9() As LiteralControl
            Dim built As New LiteralControl("</td>" & vbLf &
                "                        <td class=""sales-search-button-cell"" rowspan=""2"">")
            built.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 1918, 79, True})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlbtnSearchProducts() As Button
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As Button
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                built = New Button()
            End If
            btnSearchProducts = built
            built.TemplateControl = Me
            built.ApplyStyleSheetSkin(Me)
            built.ID = "btnSearchProducts"
            built.Text = "Search"
            built.CssClass = "button button-secondary button-inline sales-search-button"
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 1997, 135, False})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control10() As LiteralControl
            Dim built As New LiteralControl("</td>" & vbLf &
                "                    </tr>" & vbLf &
                "                    <tr>" & vbLf &
                "                        <td class=""sales-entry-label-cell""><label for=""txtProductSearch"">Product name</label></td>" & vbLf &
                "                        <td class=""sales-entry-field-cell sales-product-search-cell"" colspan=""3"">")
            built.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 2132, 269, True})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtProductSearch() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As TextBox
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                built = New TextBox()
            End If
            txtProductSearch = built
            built.TemplateControl = Me
            built.ApplyStyleSheetSkin(Me)
            built.ID = "txtProductSearch"
            built.CssClass = "text-input sales-product-search-input purchase-product-name-input"
            built.MaxLength = 200
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 2401, 145, False})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control11() As LiteralControl
            Dim built As New LiteralControl("</td>" & vbLf &
                "                    </tr>" & vbLf &
                "                </table>" & vbLf &
                "                <div class=""sales-search-results sales-fixed-list"">" & vbLf &
                "                    <div class=""grid-shell sales-search-grid"">" & vbLf &
                "                        ")
            built.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 2546, 212, True})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control15() As DataBoundLiteralControl
            Dim built As New DataBoundLiteralControl(5, 4)
            built.TemplateControl = Me
            built.SetStaticString(0, vbLf &
                "                                        <div class=""entry-card entry-card-search"">" & vbLf &
                "                                            <div class=""entry-card-title""><span class=""entry-kind-prefix"">")
            built.SetStaticString(1, "</span><span class=""entry-kind-separator""> - </span>")
            built.SetStaticString(2, "</div>" & vbLf &
                "                                            <div class=""entry-card-meta"">" & vbLf &
                "                                                <span>Barcode: ")
            built.SetStaticString(3, "</span>" & vbLf &
                "                                                <span>Cost: ")
            built.SetStaticString(4, "</span>" & vbLf &
                "                                            </div>" & vbLf &
                "                                            <div class=""entry-line-metrics entry-line-metrics-compact"">" & vbLf &
                "                                                <div class=""entry-line-metric entry-line-metric-wide"">" & vbLf &
                "                                                    <span class=""entry-line-label"">Batch</span>" & vbLf &
                "                                                    ")
            AddHandler built.DataBinding, AddressOf __DataBind__control15
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 3257, 750, False})
            Return built
        End Function

        Public Sub __DataBind__control15(sender As Object, e As EventArgs)
            Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            Dim container As IDataItemContainer = CType(target.BindingContainer, IDataItemContainer)
            target.SetDataBoundString(0, Convert.ToString(If(Convert.ToBoolean(Me.Eval("IsServiceItem")), "Service", "Product"), CultureInfo.CurrentCulture))
            target.SetDataBoundString(1, Convert.ToString(Me.Eval("ProductName"), CultureInfo.CurrentCulture))
            target.SetDataBoundString(2, Convert.ToString(If(String.IsNullOrWhiteSpace(Convert.ToString(Me.Eval("Barcode"))), "-", Me.Eval("Barcode")), CultureInfo.CurrentCulture))
            target.SetDataBoundString(3, Convert.ToString(String.Format(CultureInfo.InvariantCulture, "{0:N2}", Me.Eval("PurchasePrice")), CultureInfo.CurrentCulture))
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control16() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As TextBox
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                built = New TextBox()
            End If
            built.TemplateControl = Me
            built.ApplyStyleSheetSkin(Me)
            built.ID = "txtSearchBatchNo"
            built.CssClass = "text-input line-input grid-cost-input entry-line-input purchase-batch-input"
            built.MaxLength = 100
            AddHandler built.DataBinding, AddressOf __DataBinding__control16
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 4421, 203, False})
            Return built
        End Function

        Public Sub __DataBinding__control16(sender As Object, e As EventArgs)
            Dim target As TextBox = CType(sender, TextBox)
            Dim container As IDataItemContainer = CType(target.BindingContainer, IDataItemContainer)
            target.Text = Convert.ToString(Convert.ToString(Me.Eval("BatchNo")), CultureInfo.CurrentCulture)
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control17() As LiteralControl
            Dim built As New LiteralControl(vbLf &
                "                                                </div>" & vbLf &
                "                                                <div class=""entry-line-metric entry-line-metric-wide"">" & vbLf &
                "                                                    <span class=""entry-line-label"">Expiry</span>" & vbLf &
                "                                                    ")
            built.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 4624, 308, True})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control18() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As TextBox
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                built = New TextBox()
            End If
            built.TemplateControl = Me
            built.ApplyStyleSheetSkin(Me)
            built.ID = "txtSearchExpiryDate"
            built.CssClass = "text-input line-input grid-cost-input entry-line-input purchase-expiry-input"
            built.TextMode = TextBoxMode.[Date]
            AddHandler built.DataBinding, AddressOf __DataBinding__control18
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 4932, 367, False})
            Return built
        End Function

        Public Sub __DataBinding__control18(sender As Object, e As EventArgs)
            Dim target As TextBox = CType(sender, TextBox)
            Dim container As IDataItemContainer = CType(target.BindingContainer, IDataItemContainer)
            target.Text = Convert.ToString(If(Me.Eval("ExpiryDate") Is DBNull.Value OrElse Me.Eval("ExpiryDate") Is Nothing, String.Empty, String.Format(CultureInfo.InvariantCulture, "{0:yyyy-MM-dd}", Me.Eval("ExpiryDate"))), CultureInfo.CurrentCulture)
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control19() As LiteralControl
            Dim built As New LiteralControl(vbLf &
                "                                                </div>" & vbLf &
                "                                            </div>" & vbLf &
                "                                        </div>" & vbLf &
                "                                    ")
            built.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 5299, 190, True})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control14(__ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(__BuildControl__control15())
            parser.AddParsedSubObject(__BuildControl__control16())
            parser.AddParsedSubObject(__BuildControl__control17())
            parser.AddParsedSubObject(__BuildControl__control18())
            parser.AddParsedSubObject(__BuildControl__control19())
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control20(__ctrl As TableItemStyle)
            __ctrl.CssClass = "entry-card-cell"
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control13() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control14), Nothing)
            field.HeaderText = "Item"
            __BuildControl__control20(field.ItemStyle)
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control23() As LiteralControl
            Dim built As New LiteralControl(vbLf & "                                        ")
            built.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 5830, 41, True})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control25() As LiteralControl
            Dim built As New LiteralControl(vbLf &
                "                                            <svg viewBox=""0 0 24 24"" focusable=""false"" aria-hidden=""true""><path d=""M19 11H13V5h-2v6H5v2h6v6h2v-6h6z""></path></svg>" & vbLf &
                "                                        ")
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 6221, 204, True})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control24() As LinkButton
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As LinkButton
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(LinkButton)), LinkButton)
            Else
                built = New LinkButton()
            End If
            built.TemplateControl = Me
            built.ApplyStyleSheetSkin(Me)
            built.ID = "btnAddProduct"
            built.CommandName = "AddProduct"
            built.CssClass = "icon-action icon-action-add"
            built.ToolTip = "Add product"
            built.CausesValidation = False
            built.OnClientClick = "if(window.event){window.event.cancelBubble=true;} if(event&&event.stopPropagation){event.stopPropagation();}"
            Dim parser As IParserAccessor = built
            parser.AddParsedSubObject(__BuildControl__control25())
            AddHandler built.DataBinding, AddressOf __DataBinding__control24
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 5871, 571, False})
            Return built
        End Function

        Public Sub __DataBinding__control24(sender As Object, e As EventArgs)
            Dim target As LinkButton = CType(sender, LinkButton)
            Dim container As IDataItemContainer = CType(target.BindingContainer, IDataItemContainer)
            target.CommandArgument = Convert.ToString(CType(container, GridViewRow).RowIndex, CultureInfo.CurrentCulture)
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control26() As LiteralControl
            Dim built As New LiteralControl(vbLf & "                                    ")
            built.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 6442, 37, True})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control22(__ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(__BuildControl__control23())
            parser.AddParsedSubObject(__BuildControl__control24())
            parser.AddParsedSubObject(__BuildControl__control26())
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control27(__ctrl As TableItemStyle)
            __ctrl.CssClass = "grid-col-action"
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control28(__ctrl As TableItemStyle)
            __ctrl.CssClass = "grid-col-action"
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control21() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control22), Nothing)
            field.HeaderText = ""
            __BuildControl__control27(field.HeaderStyle)
            __BuildControl__control28(field.ItemStyle)
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control12(__ctrl As DataControlFieldCollection)
            __ctrl.Add(__BuildControl__control13())
            __ctrl.Add(__BuildControl__control21())
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControlgvSearchProducts() As GridView
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As GridView
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(GridView)), GridView)
            Else
                built = New GridView()
            End If
            gvSearchProducts = built
            built.TemplateControl = Me
            built.ApplyStyleSheetSkin(Me)
            built.ID = "gvSearchProducts"
            built.AutoGenerateColumns = False
            built.CssClass = "data-grid data-grid-clickable sales-search-results-grid purchase-search-grid compact-entry-grid"
            built.GridLines = GridLines.None
            built.DataKeyNames = New String() {"ProductId"}
            built.EmptyDataText = "No products found."
            __BuildControl__control12(built.Columns)
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 2758, 3868, False})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control29() As LiteralControl
            Dim built As New LiteralControl(vbLf &
                "                    </div>" & vbLf &
                "                </div>" & vbLf &
                "            </article>" & vbLf & vbLf &
                "            <article class=""panel-card sales-items-pane sales-items-pane-compact sales-register-cart-pane purchase-items-pane"">" & vbLf &
                "                <div class=""sales-pane-heading"">" & vbLf &
                "                    <h3>Draft items</h3>" & vbLf &
                "                    <span>Review quantities, cost, discount, and amount</span>" & vbLf &
                "                </div>" & vbLf &
                "                <div class=""sales-items-scroll sales-fixed-list"">" & vbLf &
                "                    <div class=""grid-shell sales-lines-shell"">" & vbLf &
                "                        ")
            built.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 6626, 548, True})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control33() As DataBoundLiteralControl
            Dim built As New DataBoundLiteralControl(6, 5)
            built.TemplateControl = Me
            built.SetStaticString(0, vbLf &
                "                                        <div class=""entry-card entry-card-line"">" & vbLf &
                "                                            <div class=""entry-card-title""><span class=""entry-kind-prefix"">")
            built.SetStaticString(1, "</span><span class=""entry-kind-separator""> - </span>")
            built.SetStaticString(2, "</div>" & vbLf &
                "                                            <div class=""entry-card-meta"">" & vbLf &
                "                                                <span>Barcode: ")
            built.SetStaticString(3, "</span>" & vbLf &
                "                                                <span>")
            built.SetStaticString(4, "</span>" & vbLf &
                "                                                <span>")
            built.SetStaticString(5, "</span>" & vbLf &
                "                                            </div>" & vbLf &
                "                                            <div class=""entry-line-metrics"">" & vbLf &
                "                                                <div class=""entry-line-metric"">" & vbLf &
                "                                                    <span class=""entry-line-label"">Qty</span>" & vbLf &
                "                                                    ")
            AddHandler built.DataBinding, AddressOf __DataBind__control33
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 7703, 1130, False})
            Return built
        End Function

        Public Sub __DataBind__control33(sender As Object, e As EventArgs)
            Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            Dim container As IDataItemContainer = CType(target.BindingContainer, IDataItemContainer)
            target.SetDataBoundString(0, Convert.ToString(If(Convert.ToBoolean(Me.Eval("IsServiceItem")), "Service", "Product"), CultureInfo.CurrentCulture))
            target.SetDataBoundString(1, HttpUtility.HtmlEncode(Convert.ToString(Me.Eval("ProductName"), CultureInfo.CurrentCulture)))
            target.SetDataBoundString(2, HttpUtility.HtmlEncode(Convert.ToString(If(String.IsNullOrWhiteSpace(Convert.ToString(Me.Eval("Barcode"))), "-", Me.Eval("Barcode")), CultureInfo.CurrentCulture)))
            target.SetDataBoundString(3, HttpUtility.HtmlEncode(Convert.ToString(If(String.IsNullOrWhiteSpace(Convert.ToString(Me.Eval("BatchNo"))), "Batch: -", "Batch: " & Convert.ToString(Me.Eval("BatchNo"))), CultureInfo.CurrentCulture)))
            target.SetDataBoundString(4, Convert.ToString(If(Me.Eval("ExpiryDate") Is Nothing OrElse Me.Eval("ExpiryDate") Is DBNull.Value OrElse String.IsNullOrWhiteSpace(Convert.ToString(Me.Eval("ExpiryDate"))), "Expiry: -", "Expiry: " & String.Format(CultureInfo.InvariantCulture, "{0:MM/dd/yyyy}", Me.Eval("ExpiryDate"))), CultureInfo.CurrentCulture))
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control34() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As TextBox
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                built = New TextBox()
            End If
            built.TemplateControl = Me
            built.ApplyStyleSheetSkin(Me)
            built.ID = "txtLineQty"
            built.CssClass = "text-input line-input js-sales-line grid-qty-input entry-line-input"
            built.AutoPostBack = True
            CType(built, IAttributeAccessor).SetAttribute("oninput", "window.cynoRoUpdatePurchaseTotals&&window.cynoRoUpdatePurchaseTotals();")
            CType(built, IAttributeAccessor).SetAttribute("onkeyup", "window.cynoRoUpdatePurchaseTotals&&window.cynoRoUpdatePurchaseTotals();")
            CType(built, IAttributeAccessor).SetAttribute("onchange", "window.cynoRoUpdatePurchaseTotals&&window.cynoRoUpdatePurchaseTotals();")
            AddHandler built.DataBinding, AddressOf __DataBinding__control34
            AddHandler built.TextChanged, AddressOf InvoiceLineChanged
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 9195, 459, False})
            Return built
        End Function

        Public Sub __DataBinding__control34(sender As Object, e As EventArgs)
            Dim target As TextBox = CType(sender, TextBox)
            Dim container As IDataItemContainer = CType(target.BindingContainer, IDataItemContainer)
            target.Text = Convert.ToString(Me.Eval("Qty", "{0:0.00}"), CultureInfo.CurrentCulture)
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control35() As LiteralControl
            Dim built As New LiteralControl(vbLf &
                "                                                </div>" & vbLf &
                "                                                <div class=""entry-line-metric"">" & vbLf &
                "                                                    <span class=""entry-line-label"">Rate</span>" & vbLf &
                "                                                    ")
            built.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 9654, 283, True})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control36() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As TextBox
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                built = New TextBox()
            End If
            built.TemplateControl = Me
            built.ApplyStyleSheetSkin(Me)
            built.ID = "txtLineRate"
            built.CssClass = "text-input line-input js-sales-line grid-cost-input entry-line-input"
            built.AutoPostBack = True
            CType(built, IAttributeAccessor).SetAttribute("oninput", "window.cynoRoUpdatePurchaseTotals&&window.cynoRoUpdatePurchaseTotals();")
            CType(built, IAttributeAccessor).SetAttribute("onkeyup", "window.cynoRoUpdatePurchaseTotals&&window.cynoRoUpdatePurchaseTotals();")
            CType(built, IAttributeAccessor).SetAttribute("onchange", "window.cynoRoUpdatePurchaseTotals&&window.cynoRoUpdatePurchaseTotals();")
            AddHandler built.DataBinding, AddressOf __DataBinding__control36
            AddHandler built.TextChanged, AddressOf InvoiceLineChanged
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 9937, 462, False})
            Return built
        End Function

        Public Sub __DataBinding__control36(sender As Object, e As EventArgs)
            Dim target As TextBox = CType(sender, TextBox)
            Dim container As IDataItemContainer = CType(target.BindingContainer, IDataItemContainer)
            target.Text = Convert.ToString(Me.Eval("Rate", "{0:0.00}"), CultureInfo.CurrentCulture)
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control37() As LiteralControl
            Dim built As New LiteralControl(vbLf &
                "                                                </div>" & vbLf &
                "                                                <div class=""entry-line-metric"">" & vbLf &
                "                                                    <span class=""entry-line-label"">Discount</span>" & vbLf &
                "                                                    ")
            built.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 10399, 287, True})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control38() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As TextBox
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                built = New TextBox()
            End If
            built.TemplateControl = Me
            built.ApplyStyleSheetSkin(Me)
            built.ID = "txtLineDiscount"
            built.CssClass = "text-input line-input js-sales-line grid-cost-input entry-line-input"
            built.AutoPostBack = True
            CType(built, IAttributeAccessor).SetAttribute("oninput", "window.cynoRoUpdatePurchaseTotals&&window.cynoRoUpdatePurchaseTotals();")
            CType(built, IAttributeAccessor).SetAttribute("onkeyup", "window.cynoRoUpdatePurchaseTotals&&window.cynoRoUpdatePurchaseTotals();")
            CType(built, IAttributeAccessor).SetAttribute("onchange", "window.cynoRoUpdatePurchaseTotals&&window.cynoRoUpdatePurchaseTotals();")
            AddHandler built.DataBinding, AddressOf __DataBinding__control38
            AddHandler built.TextChanged, AddressOf InvoiceLineChanged
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 10686, 477, False})
            Return built
        End Function

        Public Sub __DataBinding__control38(sender As Object, e As EventArgs)
            Dim target As TextBox = CType(sender, TextBox)
            Dim container As IDataItemContainer = CType(target.BindingContainer, IDataItemContainer)
            target.Text = Convert.ToString(Me.Eval("DiscountPerUnit", "{0:0.00}"), CultureInfo.CurrentCulture)
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control39() As DataBoundLiteralControl
            Dim built As New DataBoundLiteralControl(2, 1)
            built.TemplateControl = Me
            built.SetStaticString(0, vbLf &
                "                                                </div>" & vbLf &
                "                                                <div class=""entry-line-metric"">" & vbLf &
                "                                                    <span class=""entry-line-label"">Amount</span>" & vbLf &
                "                                                    <span class=""entry-line-value js-line-amount"">")
            built.SetStaticString(1, "</span>" & vbLf &
                "                                                </div>" & vbLf &
                "                                            </div>" & vbLf &
                "                                        </div>" & vbLf &
                "                                    ")
            AddHandler built.DataBinding, AddressOf __DataBind__control39
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 11163, 428, False})
            Return built
        End Function

        Public Sub __DataBind__control39(sender As Object, e As EventArgs)
            Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            Dim container As IDataItemContainer = CType(target.BindingContainer, IDataItemContainer)
            target.SetDataBoundString(0, Convert.ToString(String.Format(CultureInfo.InvariantCulture, "{0:N2}", Me.Eval("Amount")), CultureInfo.CurrentCulture))
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control32(__ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(__BuildControl__control33())
            parser.AddParsedSubObject(__BuildControl__control34())
            parser.AddParsedSubObject(__BuildControl__control35())
            parser.AddParsedSubObject(__BuildControl__control36())
            parser.AddParsedSubObject(__BuildControl__control37())
            parser.AddParsedSubObject(__BuildControl__control38())
            parser.AddParsedSubObject(__BuildControl__control39())
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control40(__ctrl As TableItemStyle)
            __ctrl.CssClass = "entry-card-cell"
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control31() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control32), Nothing)
            field.HeaderText = "Draft item"
            __BuildControl__control40(field.ItemStyle)
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control43() As LiteralControl
            Dim built As New LiteralControl(vbLf & "                                        ")
            built.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 12129, 41, True})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control45() As LiteralControl
            Dim built As New LiteralControl(vbLf &
                "                                            <svg viewBox=""0 0 24 24"" focusable=""false"" aria-hidden=""true""><path d=""M19 11H5v2h14z""></path></svg>" & vbLf &
                "                                        ")
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 12330, 186, True})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control44() As LinkButton
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As LinkButton
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(LinkButton)), LinkButton)
            Else
                built = New LinkButton()
            End If
            built.TemplateControl = Me
            built.ApplyStyleSheetSkin(Me)
            built.ID = "btnRemoveLine"
            built.CommandName = "Delete"
            built.CssClass = "icon-action icon-action-remove"
            built.ToolTip = "Remove item"
            built.CausesValidation = False
            Dim parser As IParserAccessor = built
            parser.AddParsedSubObject(__BuildControl__control45())
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 12170, 363, False})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control46() As LiteralControl
            Dim built As New LiteralControl(vbLf & "                                    ")
            built.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 12533, 37, True})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control42(__ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(__BuildControl__control43())
            parser.AddParsedSubObject(__BuildControl__control44())
            parser.AddParsedSubObject(__BuildControl__control46())
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control47(__ctrl As TableItemStyle)
            __ctrl.CssClass = "grid-col-action"
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control48(__ctrl As TableItemStyle)
            __ctrl.CssClass = "grid-col-action"
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control41() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control42), Nothing)
            field.HeaderText = ""
            __BuildControl__control47(field.HeaderStyle)
            __BuildControl__control48(field.ItemStyle)
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control30(__ctrl As DataControlFieldCollection)
            __ctrl.Add(__BuildControl__control31())
            __ctrl.Add(__BuildControl__control41())
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControlgvInvoiceLines() As GridView
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As GridView
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(GridView)), GridView)
            Else
                built = New GridView()
            End If
            gvInvoiceLines = built
            built.TemplateControl = Me
            built.ApplyStyleSheetSkin(Me)
            built.ID = "gvInvoiceLines"
            built.AutoGenerateColumns = False
            built.ShowHeader = False
            built.CssClass = "data-grid sales-lines-grid purchase-lines-grid compact-entry-grid"
            built.GridLines = GridLines.None
            built.DataKeyNames = New String() {"ProductId"}
            built.EmptyDataText = "Add products by barcode or search to start the invoice."
            __BuildControl__control30(built.Columns)
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 7174, 5543, False})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control49() As LiteralControl
            Dim built As New LiteralControl(vbLf &
                "                    </div>" & vbLf &
                "                </div>" & vbLf &
                "            </article>" & vbLf & vbLf &
                "            <article class=""panel-card sales-detail-card purchase-detail-card"">" & vbLf &
                "                <div class=""sales-pane-heading"">" & vbLf &
                "                    <h3>")
            built.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 12717, 228, True})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllitPurchaseHeading() As Literal
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As Literal
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Literal)), Literal)
            Else
                built = New Literal()
            End If
            litPurchaseHeading = built
            built.TemplateControl = Me
            built.ID = "litPurchaseHeading"
            built.Text = "Purchase invoice"
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 12945, 78, False})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control50() As LiteralControl
            Dim built As New LiteralControl("</h3>" & vbLf &
                "                    <span>Supplier, dates, totals, and payment</span>" & vbLf &
                "                </div>" & vbLf &
                "                <div class=""invoice-side-grid"">" & vbLf &
                "                    <div class=""invoice-side-field"">" & vbLf &
                "                        <label for=""ddlSupplier"">Supplier</label>" & vbLf &
                "                        ")
            built.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 13023, 290, True})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlddlSupplier() As DropDownList
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As DropDownList
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(DropDownList)), DropDownList)
            Else
                built = New DropDownList()
            End If
            ddlSupplier = built
            built.TemplateControl = Me
            built.ApplyStyleSheetSkin(Me)
            built.ID = "ddlSupplier"
            built.CssClass = "text-input dropdown-input"
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 13313, 89, False})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control51() As LiteralControl
            Dim built As New LiteralControl(vbLf &
                "                    </div>" & vbLf &
                "                    <div class=""invoice-side-field"">" & vbLf &
                "                        <label for=""txtInvoiceDate"">Invoice date</label>" & vbLf &
                "                        ")
            built.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 13402, 178, True})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtInvoiceDate() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As TextBox
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                built = New TextBox()
            End If
            txtInvoiceDate = built
            built.TemplateControl = Me
            built.ApplyStyleSheetSkin(Me)
            built.ID = "txtInvoiceDate"
            built.CssClass = "text-input"
            built.TextMode = TextBoxMode.[Date]
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 13580, 88, False})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control52() As LiteralControl
            Dim built As New LiteralControl(vbLf &
                "                    </div>" & vbLf &
                "                    <div class=""invoice-side-field"">" & vbLf &
                "                        <label for=""txtManualInvoiceNo"">Manual invoice no</label>" & vbLf &
                "                        ")
            built.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 13668, 187, True})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtManualInvoiceNo() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As TextBox
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                built = New TextBox()
            End If
            txtManualInvoiceNo = built
            built.TemplateControl = Me
            built.ApplyStyleSheetSkin(Me)
            built.ID = "txtManualInvoiceNo"
            built.CssClass = "text-input"
            built.MaxLength = 100
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 13855, 92, False})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control53() As LiteralControl
            Dim built As New LiteralControl(vbLf &
                "                    </div>" & vbLf &
                "                    <div class=""invoice-side-field invoice-side-field-wide"">" & vbLf &
                "                        <label for=""txtRemarks"">Remarks</label>" & vbLf &
                "                        ")
            built.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 13947, 193, True})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtRemarks() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As TextBox
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                built = New TextBox()
            End If
            txtRemarks = built
            built.TemplateControl = Me
            built.ApplyStyleSheetSkin(Me)
            built.ID = "txtRemarks"
            built.CssClass = "text-input"
            built.MaxLength = 1000
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 14140, 85, False})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control54() As LiteralControl
            Dim built As New LiteralControl(vbLf &
                "                    </div>" & vbLf &
                "                </div>" & vbLf &
                "                <div class=""invoice-summary-table"">" & vbLf &
                "                    <div class=""invoice-summary-row"">" & vbLf &
                "                        <span>Qty total</span>" & vbLf &
                "                        ")
            built.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 14225, 228, True})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllblQtyTotal() As Label
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As Label
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                built = New Label()
            End If
            lblQtyTotal = built
            built.TemplateControl = Me
            built.ApplyStyleSheetSkin(Me)
            built.ID = "lblQtyTotal"
            built.Text = "0.00"
            built.ClientIDMode = ClientIDMode.[Static]
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 14453, 79, False})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control55() As LiteralControl
            Dim built As New LiteralControl(vbLf &
                "                    </div>" & vbLf &
                "                    <div class=""invoice-summary-row"">" & vbLf &
                "                        <span>Gross</span>" & vbLf &
                "                        ")
            built.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 14532, 149, True})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllblGrossAmount() As Label
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As Label
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                built = New Label()
            End If
            lblGrossAmount = built
            built.TemplateControl = Me
            built.ApplyStyleSheetSkin(Me)
            built.ID = "lblGrossAmount"
            built.Text = "0.00"
            built.ClientIDMode = ClientIDMode.[Static]
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 14681, 82, False})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control56() As LiteralControl
            Dim built As New LiteralControl(vbLf &
                "                    </div>" & vbLf &
                "                    <div class=""invoice-summary-row"">" & vbLf &
                "                        <span>Discount</span>" & vbLf &
                "                        ")
            built.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 14763, 152, True})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllblLineDiscount() As Label
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As Label
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                built = New Label()
            End If
            lblLineDiscount = built
            built.TemplateControl = Me
            built.ApplyStyleSheetSkin(Me)
            built.ID = "lblLineDiscount"
            built.Text = "0.00"
            built.ClientIDMode = ClientIDMode.[Static]
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 14915, 83, False})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control57() As LiteralControl
            Dim built As New LiteralControl(vbLf &
                "                    </div>" & vbLf &
                "                    <div class=""invoice-summary-row invoice-summary-row-strong"">" & vbLf &
                "                        <span>Total</span>" & vbLf &
                "                        ")
            built.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 14998, 176, True})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllblGrandTotal() As Label
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As Label
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                built = New Label()
            End If
            lblGrandTotal = built
            built.TemplateControl = Me
            built.ApplyStyleSheetSkin(Me)
            built.ID = "lblGrandTotal"
            built.Text = "0.00"
            built.ClientIDMode = ClientIDMode.[Static]
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 15174, 81, False})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control58() As LiteralControl
            Dim built As New LiteralControl(vbLf &
                "                    </div>" & vbLf &
                "                </div>" & vbLf &
                "                <div class=""invoice-side-grid invoice-side-grid-tight"">" & vbLf &
                "                    <div class=""invoice-side-field"">" & vbLf &
                "                        <label for=""txtPaymentBottom"">Payment</label>" & vbLf &
                "                        ")
            built.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 15255, 270, True})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtPaymentBottom() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As TextBox
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                built = New TextBox()
            End If
            txtPaymentBottom = built
            built.TemplateControl = Me
            built.ApplyStyleSheetSkin(Me)
            built.ID = "txtPaymentBottom"
            built.CssClass = "text-input sales-summary-input sales-summary-input-compact"
            built.Text = "0.00"
            built.ClientIDMode = ClientIDMode.[Static]
            built.AutoPostBack = True
            CType(built, IAttributeAccessor).SetAttribute("oninput", "window.cynoRoUpdatePurchaseTotals&&window.cynoRoUpdatePurchaseTotals();")
            CType(built, IAttributeAccessor).SetAttribute("onkeyup", "window.cynoRoUpdatePurchaseTotals&&window.cynoRoUpdatePurchaseTotals();")
            CType(built, IAttributeAccessor).SetAttribute("onchange", "window.cynoRoUpdatePurchaseTotals&&window.cynoRoUpdatePurchaseTotals();")
            AddHandler built.TextChanged, AddressOf PaymentChanged
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 15525, 448, False})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control59() As LiteralControl
            Dim built As New LiteralControl(vbLf &
                "                    </div>" & vbLf &
                "                    <div class=""invoice-side-field"">" & vbLf &
                "                        <label>Balance</label>" & vbLf &
                "                        <div class=""invoice-side-stat"">")
            built.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 15973, 183, True})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllblBalance() As Label
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As Label
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                built = New Label()
            End If
            lblBalance = built
            built.TemplateControl = Me
            built.ApplyStyleSheetSkin(Me)
            built.ID = "lblBalance"
            built.Text = "0.00"
            built.ClientIDMode = ClientIDMode.[Static]
            built.CssClass = "invoice-side-stat-value"
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 16156, 113, False})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control60() As LiteralControl
            Dim built As New LiteralControl("</div>" & vbLf &
                "                    </div>" & vbLf &
                "                </div>" & vbLf &
                "                <div class=""sales-summary-actions sales-summary-actions-inline sales-touch-actions"">" & vbLf &
                "                    ")
            built.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 16269, 178, True})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlbtnSaveInvoice() As Button
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As Button
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                built = New Button()
            End If
            btnSaveInvoice = built
            built.TemplateControl = Me
            built.ApplyStyleSheetSkin(Me)
            built.ID = "btnSaveInvoice"
            built.Text = "Save purchase"
            built.CssClass = "button button-primary button-inline sales-touch-save-button"
            built.OnClientClick = "if(this.disabled){return false;} var btn=this; window.setTimeout(function(){btn.disabled=true; btn.value='Saving...';}, 0);"
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 16447, 281, False})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control61() As LiteralControl
            Dim built As New LiteralControl(vbLf & "                ")
            built.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 16728, 17, True})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlbtnClearInvoice() As Button
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim built As Button
            If activator IsNot Nothing Then
                built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                built = New Button()
            End If
            btnClearInvoice = built
            built.TemplateControl = Me
            built.ApplyStyleSheetSkin(Me)
            built.ID = "btnClearInvoice"
            built.Text = "Clear draft"
            built.CssClass = "button button-secondary button-inline"
            built.CausesValidation = False
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 16745, 143, False})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control62() As LiteralControl
            Dim built As New LiteralControl(vbLf &
                "                </div>" & vbLf &
                "            </article>" & vbLf &
                "        </div>" & vbLf &
                "    </section>" & vbLf)
            built.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 16888, 77, True})
            Return built
        End Function

        <DebuggerNonUserCode>
        Private Sub __BuildControlContent2(__ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(__BuildControl__control3())
            parser.AddParsedSubObject(__BuildControlhfPurchaseActiveTab())
            parser.AddParsedSubObject(__BuildControl__control4())
            parser.AddParsedSubObject(__BuildControlhfDraftId())
            parser.AddParsedSubObject(__BuildControl__control5())
            parser.AddParsedSubObject(__BuildControlhfDraftLinesSnapshot())
            parser.AddParsedSubObject(__BuildControl__control6())
            parser.AddParsedSubObject(__BuildControllblInvoiceMessage())
            parser.AddParsedSubObject(__BuildControl__control7())
            parser.AddParsedSubObject(__BuildControltxtPayment())
            parser.AddParsedSubObject(__BuildControl__control8())
            parser.AddParsedSubObject(__BuildControltxtBarcodeEntry())
            parser.AddParsedSubObject(__BuildControl__control9())
            parser.AddParsedSubObject(__BuildControlbtnSearchProducts())
            parser.AddParsedSubObject(__BuildControl__control10())
            parser.AddParsedSubObject(__BuildControltxtProductSearch())
            parser.AddParsedSubObject(__BuildControl__control11())
            parser.AddParsedSubObject(__BuildControlgvSearchProducts())
            parser.AddParsedSubObject(__BuildControl__control29())
            parser.AddParsedSubObject(__BuildControlgvInvoiceLines())
            parser.AddParsedSubObject(__BuildControl__control49())
            parser.AddParsedSubObject(__BuildControllitPurchaseHeading())
            parser.AddParsedSubObject(__BuildControl__control50())
            parser.AddParsedSubObject(__BuildControlddlSupplier())
            parser.AddParsedSubObject(__BuildControl__control51())
            parser.AddParsedSubObject(__BuildControltxtInvoiceDate())
            parser.AddParsedSubObject(__BuildControl__control52())
            parser.AddParsedSubObject(__BuildControltxtManualInvoiceNo())
            parser.AddParsedSubObject(__BuildControl__control53())
            parser.AddParsedSubObject(__BuildControltxtRemarks())
            parser.AddParsedSubObject(__BuildControl__control54())
            parser.AddParsedSubObject(__BuildControllblQtyTotal())
            parser.AddParsedSubObject(__BuildControl__control55())
            parser.AddParsedSubObject(__BuildControllblGrossAmount())
            parser.AddParsedSubObject(__BuildControl__control56())
            parser.AddParsedSubObject(__BuildControllblLineDiscount())
            parser.AddParsedSubObject(__BuildControl__control57())
            parser.AddParsedSubObject(__BuildControllblGrandTotal())
            parser.AddParsedSubObject(__BuildControl__control58())
            parser.AddParsedSubObject(__BuildControltxtPaymentBottom())
            parser.AddParsedSubObject(__BuildControl__control59())
            parser.AddParsedSubObject(__BuildControllblBalance())
            parser.AddParsedSubObject(__BuildControl__control60())
            parser.AddParsedSubObject(__BuildControlbtnSaveInvoice())
            parser.AddParsedSubObject(__BuildControl__control61())
            parser.AddParsedSubObject(__BuildControlbtnClearInvoice())
            parser.AddParsedSubObject(__BuildControl__control62())
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControlTree(__ctrl As purchaseinvoiceentry_aspx)
            __ctrl.MasterPageFile = "~/MasterPages/Site.master"
            __ctrl.MaintainScrollPositionOnPostBack = True
            CType(__ctrl, Page).EnableViewState = True
            __ctrl.ViewStateMode = ViewStateMode.Enabled
            Me.InitializeCulture()
            Me.AddContentTemplate("TitleContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent1)))
            Me.AddContentTemplate("MainContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent2)))
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbLf))
            parser.AddParsedSubObject(New LiteralControl(vbLf))
        End Sub

        <DebuggerNonUserCode>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            __BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
            Me.Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 1653768588
        End Function

        <DebuggerNonUserCode>
        Public Overrides Sub ProcessRequest(context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
