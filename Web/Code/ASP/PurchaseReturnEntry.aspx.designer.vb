Imports System.Globalization
Imports System.Reflection
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope>
    Public Class purchasereturnentry_aspx
        Inherits Global.PurchaseReturnEntry

        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object
        Private Shared __PageInspector_SetTraceDataMethod As MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        <DebuggerNonUserCode>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/PurchaseReturnEntry.aspx"
            If Not __initialized Then
                Dim dependencies As String() = New String() {
                    "~/PurchaseReturnEntry.aspx",
                    "~/MasterPages/Site.master",
                    "~/MasterPages/Site.master.vb",
                    "~/PurchaseReturnEntry.aspx.vb"}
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
            Dim literal As New LiteralControl("Purchase Return")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 329, 15, True})
            Return literal
        End Function

        Private Shared Function __PageInspector_LoadHelper(helperName As String) As MethodInfo
            Dim helperType As System.Type = System.Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=17.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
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
        Private Sub __BuildControlContent1(container As Control)
            Dim literal As LiteralControl = Me.__BuildControl__control2()
            Dim accessor As IParserAccessor = container
            accessor.AddParsedSubObject(literal)
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control3() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "    <section class=""sales-pos-screen sales-pos-compact"">" & vbLf & "        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 437, 66, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlhfDraftId() As HiddenField
            Dim field As HiddenField
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                field = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HiddenField)), HiddenField)
            Else
                field = New HiddenField()
            End If
            hfDraftId = field
            field.TemplateControl = Me
            field.ID = "hfDraftId"
            field.ClientIDMode = System.Web.UI.ClientIDMode.Static
            Me.__PageInspector_SetTraceData(New Object() {field, Nothing, 503, 71, False})
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control4() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 574, 9, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlhfDraftLinesSnapshot() As HiddenField
            Dim field As HiddenField
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                field = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HiddenField)), HiddenField)
            Else
                field = New HiddenField()
            End If
            hfDraftLinesSnapshot = field
            field.TemplateControl = Me
            field.ID = "hfDraftLinesSnapshot"
            field.ClientIDMode = System.Web.UI.ClientIDMode.Static
            Me.__PageInspector_SetTraceData(New Object() {field, Nothing, 583, 82, False})
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control5() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 665, 9, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlhfSourceInvoiceSnapshot() As HiddenField
            Dim field As HiddenField
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                field = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HiddenField)), HiddenField)
            Else
                field = New HiddenField()
            End If
            hfSourceInvoiceSnapshot = field
            field.TemplateControl = Me
            field.ID = "hfSourceInvoiceSnapshot"
            field.ClientIDMode = System.Web.UI.ClientIDMode.Static
            Me.__PageInspector_SetTraceData(New Object() {field, Nothing, 674, 85, False})
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control6() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 759, 9, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllblInvoiceMessage() As Label
            Dim label As Label
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                label = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                label = New Label()
            End If
            lblInvoiceMessage = label
            label.TemplateControl = Me
            label.ApplyStyleSheetSkin(Me)
            label.ID = "lblInvoiceMessage"
            label.CssClass = "status-message"
            Me.__PageInspector_SetTraceData(New Object() {label, Nothing, 768, 77, False})
            Return label
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control7() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 845, 9, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlhidSourceInvoiceId() As HiddenField
            Dim field As HiddenField
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                field = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HiddenField)), HiddenField)
            Else
                field = New HiddenField()
            End If
            hidSourceInvoiceId = field
            field.TemplateControl = Me
            field.ID = "hidSourceInvoiceId"
            Me.__PageInspector_SetTraceData(New Object() {field, Nothing, 854, 58, False})
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control8() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 912, 9, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlhidReturnInvoiceId() As HiddenField
            Dim field As HiddenField
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                field = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HiddenField)), HiddenField)
            Else
                field = New HiddenField()
            End If
            hidReturnInvoiceId = field
            field.TemplateControl = Me
            field.ID = "hidReturnInvoiceId"
            Me.__PageInspector_SetTraceData(New Object() {field, Nothing, 921, 58, False})
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control9() As LiteralControl
            Dim literal As New LiteralControl(vbLf & vbLf &
                "        <div class=""sales-workspace sales-workspace-compact sales-register-three-shell"">" & vbLf &
                "            <article class=""panel-card sales-search-pane sales-search-pane-compact sales-register-search-pane"">" & vbLf &
                "                <div class=""sales-pane-heading"">" & vbLf &
                "                    <h3>Purchased items</h3>" & vbLf &
                "                    <span>Load a purchase invoice and add return lines</span>" & vbLf &
                "                </div>" & vbLf &
                "                <div class=""sales-search-results sales-fixed-list"">" & vbLf &
                "                    <div class=""grid-shell sales-search-grid"">" & vbLf &
                "                        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 979, 553, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control13() As DataBoundLiteralControl
            Dim literal As New DataBoundLiteralControl(6, 5)
            literal.TemplateControl = Me
            literal.SetStaticString(0, vbLf &
                "                                        <div class=""entry-card entry-card-search"">" & vbLf &
                "                                            <div class=""entry-card-title""><span class=""entry-kind-prefix"">")
            literal.SetStaticString(1, "</span><span class=""entry-kind-separator""> - </span>")
            literal.SetStaticString(2, "</div>" & vbLf &
                "                                            <div class=""entry-card-meta"">" & vbLf &
                "                                                <span>Barcode: ")
            literal.SetStaticString(3, "</span>" & vbLf &
                "                                                <span>Purchased qty: ")
            literal.SetStaticString(4, "</span>" & vbLf &
                "                                                <span>Rate: ")
            literal.SetStaticString(5, "</span>" & vbLf &
                "                                            </div>" & vbLf &
                "                                        </div>" & vbLf &
                "                                    ")
            AddHandler literal.DataBinding, AddressOf Me.__DataBind__control13
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2043, 922, False})
            Return literal
        End Function

        Public Sub __DataBind__control13(sender As Object, e As EventArgs)
            Dim literal As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            Dim container As IDataItemContainer = CType(literal.BindingContainer, IDataItemContainer)
            literal.SetDataBoundString(0, Convert.ToString(If(Convert.ToBoolean(Me.Eval("IsServiceItem")), "Service", "Product"), CultureInfo.CurrentCulture))
            literal.SetDataBoundString(1, Convert.ToString(Me.Eval("ProductName"), CultureInfo.CurrentCulture))
            literal.SetDataBoundString(2, Convert.ToString(If(String.IsNullOrWhiteSpace(Convert.ToString(Me.Eval("Barcode"))), "-", Me.Eval("Barcode")), CultureInfo.CurrentCulture))
            literal.SetDataBoundString(3, Convert.ToString(String.Format(CultureInfo.InvariantCulture, "{0:N2}", Me.Eval("ReturnableQty")), CultureInfo.CurrentCulture))
            literal.SetDataBoundString(4, Convert.ToString(String.Format(CultureInfo.InvariantCulture, "{0:N2}", Me.Eval("Rate")), CultureInfo.CurrentCulture))
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control12(container As Control)
            Dim literal As DataBoundLiteralControl = Me.__BuildControl__control13()
            Dim accessor As IParserAccessor = container
            accessor.AddParsedSubObject(literal)
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control14(style As TableItemStyle)
            style.CssClass = "entry-card-cell"
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control11() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control12), Nothing)
            field.HeaderText = "Purchased item"
            Me.__BuildControl__control14(field.ItemStyle)
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control17() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                                        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3448, 41, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control19() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                "                                            <svg viewBox=""0 0 24 24"" focusable=""false"" aria-hidden=""true""><path d=""M19 11H13V5h-2v6H5v2h6v6h2v-6h6z""></path></svg>" & vbLf &
                "                                        ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3839, 204, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control18() As LinkButton
            Dim button As LinkButton
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                button = CType(HttpRuntime.WebObjectActivator.GetService(GetType(LinkButton)), LinkButton)
            Else
                button = New LinkButton()
            End If
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me)
            button.ID = "btnAddProduct"
            button.CommandName = "AddProduct"
            button.CssClass = "icon-action icon-action-add"
            button.ToolTip = "Add product"
            button.CausesValidation = False
            button.OnClientClick = "if(window.event){window.event.cancelBubble=true;} if(event&&event.stopPropagation){event.stopPropagation();}"
            Dim icon As LiteralControl = Me.__BuildControl__control19()
            Dim accessor As IParserAccessor = button
            accessor.AddParsedSubObject(icon)
            AddHandler button.DataBinding, AddressOf Me.__DataBinding__control18
            Me.__PageInspector_SetTraceData(New Object() {button, Nothing, 3489, 571, False})
            Return button
        End Function

        Public Sub __DataBinding__control18(sender As Object, e As EventArgs)
            Dim button As LinkButton = CType(sender, LinkButton)
            Dim container As IDataItemContainer = CType(button.BindingContainer, IDataItemContainer)
            button.CommandArgument = Convert.ToString(CType(container, GridViewRow).RowIndex, CultureInfo.CurrentCulture)
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control20() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                                    ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4060, 37, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control16(container As Control)
            Dim accessor As IParserAccessor = container
            accessor.AddParsedSubObject(Me.__BuildControl__control17())
            accessor.AddParsedSubObject(Me.__BuildControl__control18())
            accessor.AddParsedSubObject(Me.__BuildControl__control20())
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control21(style As TableItemStyle)
            style.CssClass = "grid-col-action"
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control22(style As TableItemStyle)
            style.CssClass = "grid-col-action"
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control15() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control16), Nothing)
            field.HeaderText = ""
            Me.__BuildControl__control21(field.HeaderStyle)
            Me.__BuildControl__control22(field.ItemStyle)
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control10(columns As DataControlFieldCollection)
            columns.Add(Me.__BuildControl__control11())
            columns.Add(Me.__BuildControl__control15())
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControlgvSearchProducts() As GridView
            Dim grid As GridView
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                grid = CType(HttpRuntime.WebObjectActivator.GetService(GetType(GridView)), GridView)
            Else
                grid = New GridView()
            End If
            gvSearchProducts = grid
            grid.TemplateControl = Me
            grid.ApplyStyleSheetSkin(Me)
            grid.ID = "gvSearchProducts"
            grid.AutoGenerateColumns = False
            grid.CssClass = "data-grid data-grid-clickable sales-search-results-grid compact-entry-grid"
            grid.GridLines = GridLines.None
            grid.DataKeyNames = New String() {"ProductId"}
            grid.EmptyDataText = "Load a purchase invoice to see its items."
            Me.__BuildControl__control10(grid.Columns)
            Me.__PageInspector_SetTraceData(New Object() {grid, Nothing, 1532, 2712, False})
            Return grid
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control23() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                "                    </div>" & vbLf &
                "                </div>" & vbLf &
                "            </article>" & vbLf & vbLf &
                "            <article class=""panel-card sales-items-pane sales-items-pane-compact sales-register-cart-pane"">" & vbLf &
                "                <div class=""sales-pane-heading"">" & vbLf &
                "                    <h3>Draft items</h3>" & vbLf &
                "                    <span>Review quantities, discount, and amount</span>" & vbLf &
                "                </div>" & vbLf &
                "                <div class=""sales-items-scroll sales-fixed-list"">" & vbLf &
                "                    <div class=""grid-shell sales-lines-shell"">" & vbLf &
                "                        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4244, 522, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control27() As DataBoundLiteralControl
            Dim literal As New DataBoundLiteralControl(7, 6)
            literal.TemplateControl = Me
            literal.SetStaticString(0, vbLf &
                "                                        <div class=""entry-card entry-card-line"">" & vbLf &
                "                                            <div class=""entry-card-title""><span class=""entry-kind-prefix"">")
            literal.SetStaticString(1, "</span><span class=""entry-kind-separator""> - </span>")
            literal.SetStaticString(2, "</div>" & vbLf &
                "                                            <div class=""entry-card-meta"">" & vbLf &
                "                                                <span>Barcode: ")
            literal.SetStaticString(3, "</span>" & vbLf &
                "                                                <span>")
            literal.SetStaticString(4, "</span>" & vbLf &
                "                                                <span>")
            literal.SetStaticString(5, "</span>" & vbLf &
                "                                                <span>Max qty: ")
            literal.SetStaticString(6, "</span>" & vbLf &
                "                                            </div>" & vbLf &
                "                                            <div class=""entry-line-metrics"">" & vbLf &
                "                                                <div class=""entry-line-metric""><span class=""entry-line-label"">Qty</span>")
            AddHandler literal.DataBinding, AddressOf Me.__DataBind__control27
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 5261, 1305, False})
            Return literal
        End Function

        Public Sub __DataBind__control27(sender As Object, e As EventArgs)
            Dim literal As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            Dim container As IDataItemContainer = CType(literal.BindingContainer, IDataItemContainer)
            literal.SetDataBoundString(0, Convert.ToString(If(Convert.ToBoolean(Me.Eval("IsServiceItem")), "Service", "Product"), CultureInfo.CurrentCulture))
            literal.SetDataBoundString(1, Convert.ToString(Me.Eval("ProductName"), CultureInfo.CurrentCulture))
            literal.SetDataBoundString(2, Convert.ToString(If(String.IsNullOrWhiteSpace(Convert.ToString(Me.Eval("Barcode"))), "-", Me.Eval("Barcode")), CultureInfo.CurrentCulture))
            literal.SetDataBoundString(3, Convert.ToString(If(String.IsNullOrWhiteSpace(Convert.ToString(Me.Eval("BatchNo"))), "Batch: -", "Batch: " & Convert.ToString(Me.Eval("BatchNo"))), CultureInfo.CurrentCulture))
            Dim expiryText As String
            If Me.Eval("ExpiryDate") Is Nothing OrElse Me.Eval("ExpiryDate") Is DBNull.Value OrElse String.IsNullOrWhiteSpace(Convert.ToString(Me.Eval("ExpiryDate"))) Then
                expiryText = "Expiry: -"
            Else
                expiryText = "Expiry: " & String.Format(CultureInfo.InvariantCulture, "{0:MM/dd/yyyy}", Me.Eval("ExpiryDate"))
            End If
            literal.SetDataBoundString(4, Convert.ToString(expiryText, CultureInfo.CurrentCulture))
            literal.SetDataBoundString(5, Convert.ToString(String.Format(CultureInfo.InvariantCulture, "{0:N2}", Me.Eval("ReturnableQty")), CultureInfo.CurrentCulture))
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control28() As TextBox
            Dim textBox As TextBox
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                textBox = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                textBox = New TextBox()
            End If
            textBox.TemplateControl = Me
            textBox.ApplyStyleSheetSkin(Me)
            textBox.ID = "txtLineQty"
            textBox.CssClass = "text-input line-input grid-qty-input entry-line-input"
            textBox.AutoPostBack = True
            AddHandler textBox.DataBinding, AddressOf Me.__DataBinding__control28
            AddHandler textBox.TextChanged, AddressOf Me.InvoiceLineChanged
            Me.__PageInspector_SetTraceData(New Object() {textBox, Nothing, 6822, 204, False})
            Return textBox
        End Function

        Public Sub __DataBinding__control28(sender As Object, e As EventArgs)
            Dim textBox As TextBox = CType(sender, TextBox)
            Dim container As IDataItemContainer = CType(textBox.BindingContainer, IDataItemContainer)
            textBox.Text = Convert.ToString(Me.Eval("Qty", "{0:0.00}"), CultureInfo.CurrentCulture)
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control29() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf &
                "                                                <div class=""entry-line-metric""><span class=""entry-line-label"">Rate</span>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 7026, 128, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control30() As TextBox
            Dim textBox As TextBox
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                textBox = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                textBox = New TextBox()
            End If
            textBox.TemplateControl = Me
            textBox.ApplyStyleSheetSkin(Me)
            textBox.ID = "txtLineRate"
            textBox.CssClass = "text-input line-input grid-cost-input entry-line-input"
            textBox.AutoPostBack = True
            AddHandler textBox.DataBinding, AddressOf Me.__DataBinding__control30
            AddHandler textBox.TextChanged, AddressOf Me.InvoiceLineChanged
            Me.__PageInspector_SetTraceData(New Object() {textBox, Nothing, 7154, 207, False})
            Return textBox
        End Function

        Public Sub __DataBinding__control30(sender As Object, e As EventArgs)
            Dim textBox As TextBox = CType(sender, TextBox)
            Dim container As IDataItemContainer = CType(textBox.BindingContainer, IDataItemContainer)
            textBox.Text = Convert.ToString(Me.Eval("Rate", "{0:0.00}"), CultureInfo.CurrentCulture)
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control31() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf &
                "                                                <div class=""entry-line-metric""><span class=""entry-line-label"">Discount</span>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 7361, 132, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control32() As TextBox
            Dim textBox As TextBox
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                textBox = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                textBox = New TextBox()
            End If
            textBox.TemplateControl = Me
            textBox.ApplyStyleSheetSkin(Me)
            textBox.ID = "txtLineDiscount"
            textBox.CssClass = "text-input line-input grid-cost-input entry-line-input"
            textBox.AutoPostBack = True
            AddHandler textBox.DataBinding, AddressOf Me.__DataBinding__control32
            AddHandler textBox.TextChanged, AddressOf Me.InvoiceLineChanged
            Me.__PageInspector_SetTraceData(New Object() {textBox, Nothing, 7493, 222, False})
            Return textBox
        End Function

        Public Sub __DataBinding__control32(sender As Object, e As EventArgs)
            Dim textBox As TextBox = CType(sender, TextBox)
            Dim container As IDataItemContainer = CType(textBox.BindingContainer, IDataItemContainer)
            textBox.Text = Convert.ToString(Me.Eval("DiscountPerUnit", "{0:0.00}"), CultureInfo.CurrentCulture)
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control33() As DataBoundLiteralControl
            Dim literal As New DataBoundLiteralControl(2, 1)
            literal.TemplateControl = Me
            literal.SetStaticString(0, "</div>" & vbLf &
                "                                                <div class=""entry-line-metric""><span class=""entry-line-label"">Amount</span><span class=""entry-line-value"">")
            literal.SetStaticString(1, "</span></div>" & vbLf &
                "                                            </div>" & vbLf &
                "                                        </div>" & vbLf &
                "                                    ")
            AddHandler literal.DataBinding, AddressOf Me.__DataBind__control33
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 7715, 258, False})
            Return literal
        End Function

        Public Sub __DataBind__control33(sender As Object, e As EventArgs)
            Dim literal As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            Dim container As IDataItemContainer = CType(literal.BindingContainer, IDataItemContainer)
            literal.SetDataBoundString(0, Convert.ToString(String.Format(CultureInfo.InvariantCulture, "{0:N2}", Me.Eval("Amount")), CultureInfo.CurrentCulture))
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control26(container As Control)
            Dim accessor As IParserAccessor = container
            accessor.AddParsedSubObject(Me.__BuildControl__control27())
            accessor.AddParsedSubObject(Me.__BuildControl__control28())
            accessor.AddParsedSubObject(Me.__BuildControl__control29())
            accessor.AddParsedSubObject(Me.__BuildControl__control30())
            accessor.AddParsedSubObject(Me.__BuildControl__control31())
            accessor.AddParsedSubObject(Me.__BuildControl__control32())
            accessor.AddParsedSubObject(Me.__BuildControl__control33())
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control34(style As TableItemStyle)
            style.CssClass = "entry-card-cell"
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control25() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control26), Nothing)
            field.HeaderText = "Return item"
            Me.__BuildControl__control34(field.ItemStyle)
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control38() As LiteralControl
            Dim literal As New LiteralControl("<svg viewBox=""0 0 24 24"" focusable=""false"" aria-hidden=""true""><path d=""M19 11H5v2h14z""></path></svg>")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 8511, 100, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control37() As LinkButton
            Dim button As LinkButton
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                button = CType(HttpRuntime.WebObjectActivator.GetService(GetType(LinkButton)), LinkButton)
            Else
                button = New LinkButton()
            End If
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me)
            button.ID = "btnRemoveLine"
            button.CommandName = "Delete"
            button.CssClass = "icon-action icon-action-remove"
            button.ToolTip = "Remove item"
            button.CausesValidation = False
            Dim icon As LiteralControl = Me.__BuildControl__control38()
            Dim accessor As IParserAccessor = button
            accessor.AddParsedSubObject(icon)
            Me.__PageInspector_SetTraceData(New Object() {button, Nothing, 8351, 277, False})
            Return button
        End Function

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control36(container As Control)
            Dim button As LinkButton = Me.__BuildControl__control37()
            Dim accessor As IParserAccessor = container
            accessor.AddParsedSubObject(button)
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control39(style As TableItemStyle)
            style.CssClass = "grid-col-action"
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control40(style As TableItemStyle)
            style.CssClass = "grid-col-action"
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control35() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control36), Nothing)
            field.HeaderText = ""
            Me.__BuildControl__control39(field.HeaderStyle)
            Me.__BuildControl__control40(field.ItemStyle)
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control24(columns As DataControlFieldCollection)
            columns.Add(Me.__BuildControl__control25())
            columns.Add(Me.__BuildControl__control35())
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControlgvInvoiceLines() As GridView
            Dim grid As GridView
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                grid = CType(HttpRuntime.WebObjectActivator.GetService(GetType(GridView)), GridView)
            Else
                grid = New GridView()
            End If
            gvInvoiceLines = grid
            grid.TemplateControl = Me
            grid.ApplyStyleSheetSkin(Me)
            grid.ID = "gvInvoiceLines"
            grid.AutoGenerateColumns = False
            grid.ShowHeader = False
            grid.CssClass = "data-grid sales-lines-grid compact-entry-grid"
            grid.GridLines = GridLines.None
            grid.DataKeyNames = New String() {"ProductId"}
            grid.EmptyDataText = "Add purchased items to start the return."
            Me.__BuildControl__control24(grid.Columns)
            Me.__PageInspector_SetTraceData(New Object() {grid, Nothing, 4766, 3976, False})
            Return grid
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control41() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                "                    </div>" & vbLf &
                "                </div>" & vbLf &
                "            </article>" & vbLf & vbLf &
                "            <article class=""panel-card sales-detail-card"">" & vbLf &
                "                <div class=""sales-pane-heading"">" & vbLf &
                "                    <h3>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 8742, 207, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllitReturnHeading() As Literal
            Dim literal As Literal
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                literal = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Literal)), Literal)
            Else
                literal = New Literal()
            End If
            litReturnHeading = literal
            literal.TemplateControl = Me
            literal.ID = "litReturnHeading"
            literal.Text = "New Purchase Return"
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 8949, 79, False})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control42() As LiteralControl
            Dim literal As New LiteralControl("</h3>" & vbLf & "                    <span>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 9028, 32, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllitReturnSubheading() As Literal
            Dim literal As Literal
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                literal = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Literal)), Literal)
            Else
                literal = New Literal()
            End If
            litReturnSubheading = literal
            literal.TemplateControl = Me
            literal.ID = "litReturnSubheading"
            literal.Text = "Load an original purchase invoice, pick the items to return, and save the supplier return."
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 9060, 153, False})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control43() As LiteralControl
            Dim literal As New LiteralControl("</span>" & vbLf & "                </div>" & vbLf & "                ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 9213, 47, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control44() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                "                    <div class=""voucher-audit-grid"">" & vbLf &
                "                        <div><label>Created</label>")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 9363, 105, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllblCreatedAudit() As Label
            Dim label As Label
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                label = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                label = New Label()
            End If
            lblCreatedAudit = label
            label.ApplyStyleSheetSkin(Me)
            label.ID = "lblCreatedAudit"
            label.CssClass = "voucher-audit-value"
            Me.__PageInspector_SetTraceData(New Object() {label, Nothing, 9468, 80, False})
            Return label
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control45() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "                        <div><label>Last updated</label>")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 9548, 63, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllblModifiedAudit() As Label
            Dim label As Label
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                label = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                label = New Label()
            End If
            lblModifiedAudit = label
            label.ApplyStyleSheetSkin(Me)
            label.ID = "lblModifiedAudit"
            label.CssClass = "voucher-audit-value"
            Me.__PageInspector_SetTraceData(New Object() {label, Nothing, 9611, 81, False})
            Return label
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control46() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "                    </div>" & vbLf & "                ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 9692, 50, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlpnlReturnAudit() As Panel
            Dim panel As Panel
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                panel = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Panel)), Panel)
            Else
                panel = New Panel()
            End If
            pnlReturnAudit = panel
            panel.TemplateControl = Me
            panel.ApplyStyleSheetSkin(Me)
            panel.ID = "pnlReturnAudit"
            panel.CssClass = "voucher-audit-panel voucher-audit-panel-tight"
            Dim accessor As IParserAccessor = panel
            accessor.AddParsedSubObject(Me.__BuildControl__control44())
            accessor.AddParsedSubObject(Me.__BuildControllblCreatedAudit())
            accessor.AddParsedSubObject(Me.__BuildControl__control45())
            accessor.AddParsedSubObject(Me.__BuildControllblModifiedAudit())
            accessor.AddParsedSubObject(Me.__BuildControl__control46())
            Me.__PageInspector_SetTraceData(New Object() {panel, Nothing, 9260, 494, False})
            Return panel
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control47() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                "                <div class=""invoice-side-grid"">" & vbLf &
                "                    <div class=""invoice-side-field"">" & vbLf &
                "                        <label for=""txtSourceInvoiceNo"">Purchase invoice no</label>" & vbLf &
                "                        <div class=""sales-source-invoice-row"">" & vbLf &
                "                            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 9754, 277, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtSourceInvoiceNo() As TextBox
            Dim textBox As TextBox
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                textBox = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                textBox = New TextBox()
            End If
            txtSourceInvoiceNo = textBox
            textBox.TemplateControl = Me
            textBox.ApplyStyleSheetSkin(Me)
            textBox.ID = "txtSourceInvoiceNo"
            textBox.CssClass = "text-input"
            textBox.MaxLength = 100
            Me.__PageInspector_SetTraceData(New Object() {textBox, Nothing, 10031, 92, False})
            Return textBox
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control48() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 10123, 29, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlbtnLoadPurchaseInvoice() As Button
            Dim button As Button
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                button = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                button = New Button()
            End If
            btnLoadPurchaseInvoice = button
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me)
            button.ID = "btnLoadPurchaseInvoice"
            button.Text = "Load"
            button.CssClass = "button button-secondary button-inline"
            Me.__PageInspector_SetTraceData(New Object() {button, Nothing, 10152, 118, False})
            Return button
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control49() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                "                        </div>" & vbLf &
                "                    </div>" & vbLf &
                "                    <div class=""invoice-side-field invoice-side-field-wide"">" & vbLf &
                "                        <label for=""txtRemarks"">Remarks</label>" & vbLf &
                "                        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 10270, 224, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtRemarks() As TextBox
            Dim textBox As TextBox
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                textBox = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                textBox = New TextBox()
            End If
            txtRemarks = textBox
            textBox.TemplateControl = Me
            textBox.ApplyStyleSheetSkin(Me)
            textBox.ID = "txtRemarks"
            textBox.CssClass = "text-input"
            textBox.MaxLength = 1000
            Me.__PageInspector_SetTraceData(New Object() {textBox, Nothing, 10494, 85, False})
            Return textBox
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control50() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                "                    </div>" & vbLf &
                "                    <div class=""invoice-side-field invoice-side-field-wide"">" & vbLf &
                "                        <label>Loaded purchase</label>" & vbLf &
                "                        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 10579, 184, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllblLoadedPurchaseInfo() As Label
            Dim label As Label
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                label = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                label = New Label()
            End If
            lblLoadedPurchaseInfo = label
            label.TemplateControl = Me
            label.ApplyStyleSheetSkin(Me)
            label.ID = "lblLoadedPurchaseInfo"
            label.CssClass = "status-message"
            Me.__PageInspector_SetTraceData(New Object() {label, Nothing, 10763, 81, False})
            Return label
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control51() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                "                    </div>" & vbLf &
                "                </div>" & vbLf &
                "                <div class=""invoice-summary-table"">" & vbLf &
                "                    <div class=""invoice-summary-row"">" & vbLf &
                "                        <span>Gross</span>" & vbLf &
                "                        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 10844, 224, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllblGrossAmount() As Label
            Dim label As Label
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                label = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                label = New Label()
            End If
            lblGrossAmount = label
            label.TemplateControl = Me
            label.ApplyStyleSheetSkin(Me)
            label.ID = "lblGrossAmount"
            label.Text = "0.00"
            Me.__PageInspector_SetTraceData(New Object() {label, Nothing, 11068, 60, False})
            Return label
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control52() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                "                    </div>" & vbLf &
                "                    <div class=""invoice-summary-row"">" & vbLf &
                "                        <span>Discount</span>" & vbLf &
                "                        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 11128, 152, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllblLineDiscount() As Label
            Dim label As Label
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                label = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                label = New Label()
            End If
            lblLineDiscount = label
            label.TemplateControl = Me
            label.ApplyStyleSheetSkin(Me)
            label.ID = "lblLineDiscount"
            label.Text = "0.00"
            Me.__PageInspector_SetTraceData(New Object() {label, Nothing, 11280, 61, False})
            Return label
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control53() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                "                    </div>" & vbLf &
                "                    <div class=""invoice-summary-row invoice-summary-row-strong"">" & vbLf &
                "                        <span>Total return</span>" & vbLf &
                "                        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 11341, 183, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllblGrandTotal() As Label
            Dim label As Label
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                label = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                label = New Label()
            End If
            lblGrandTotal = label
            label.TemplateControl = Me
            label.ApplyStyleSheetSkin(Me)
            label.ID = "lblGrandTotal"
            label.Text = "0.00"
            Me.__PageInspector_SetTraceData(New Object() {label, Nothing, 11524, 59, False})
            Return label
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control54() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                "                    </div>" & vbLf &
                "                </div>" & vbLf &
                "                <div class=""sales-summary-actions sales-summary-actions-inline sales-touch-actions"">" & vbLf &
                "                    ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 11583, 172, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlbtnSaveInvoice() As Button
            Dim button As Button
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                button = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                button = New Button()
            End If
            btnSaveInvoice = button
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me)
            button.ID = "btnSaveInvoice"
            button.Text = "Save return"
            button.CssClass = "button button-primary button-inline sales-touch-save-button"
            button.OnClientClick = "if(this.disabled){return false;} var btn=this; window.setTimeout(function(){btn.disabled=true; btn.value='Saving...';}, 0);"
            Me.__PageInspector_SetTraceData(New Object() {button, Nothing, 11755, 279, False})
            Return button
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control55() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                    ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 12034, 21, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlbtnClearInvoice() As Button
            Dim button As Button
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                button = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                button = New Button()
            End If
            btnClearInvoice = button
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me)
            button.ID = "btnClearInvoice"
            button.Text = "Clear draft"
            button.CssClass = "button button-secondary button-inline"
            button.CausesValidation = False
            Me.__PageInspector_SetTraceData(New Object() {button, Nothing, 12055, 143, False})
            Return button
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control56() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                "                </div>" & vbLf &
                "            </article>" & vbLf &
                "        </div>" & vbLf & vbLf &
                "        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 12198, 71, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control57() As LiteralControl
            Dim literal As New LiteralControl(vbLf &
                "            <div class=""section-heading-inline""><h3>Delete Return</h3><p>Admins can soft-delete this return with a mandatory reason.</p></div>" & vbLf &
                "            <div class=""security-form-grid"">" & vbLf &
                "                <div><label for=""txtDeleteReason"">Delete reason</label>")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 12359, 260, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtDeleteReason() As TextBox
            Dim textBox As TextBox
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                textBox = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                textBox = New TextBox()
            End If
            txtDeleteReason = textBox
            textBox.ApplyStyleSheetSkin(Me)
            textBox.ID = "txtDeleteReason"
            textBox.CssClass = "text-input"
            textBox.TextMode = TextBoxMode.MultiLine
            textBox.Rows = 3
            textBox.MaxLength = 500
            Me.__PageInspector_SetTraceData(New Object() {textBox, Nothing, 12619, 119, False})
            Return textBox
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control58() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf &
                "            </div>" & vbLf &
                "            <div class=""security-actions"">")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 12738, 68, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlbtnDeleteReturn() As Button
            Dim button As Button
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                button = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                button = New Button()
            End If
            btnDeleteReturn = button
            button.ApplyStyleSheetSkin(Me)
            button.ID = "btnDeleteReturn"
            button.Text = "Delete Return"
            button.CssClass = "button button-danger button-inline"
            button.CausesValidation = False
            button.OnClientClick = "return confirm('Delete this purchase return?');"
            Me.__PageInspector_SetTraceData(New Object() {button, Nothing, 12806, 206, False})
            Return button
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control59() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 13012, 15, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlpnlDeleteReturn() As Panel
            Dim panel As Panel
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                panel = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Panel)), Panel)
            Else
                panel = New Panel()
            End If
            pnlDeleteReturn = panel
            panel.TemplateControl = Me
            panel.ApplyStyleSheetSkin(Me)
            panel.ID = "pnlDeleteReturn"
            panel.CssClass = "panel-card voucher-delete-panel"
            Dim accessor As IParserAccessor = panel
            accessor.AddParsedSubObject(Me.__BuildControl__control57())
            accessor.AddParsedSubObject(Me.__BuildControltxtDeleteReason())
            accessor.AddParsedSubObject(Me.__BuildControl__control58())
            accessor.AddParsedSubObject(Me.__BuildControlbtnDeleteReturn())
            accessor.AddParsedSubObject(Me.__BuildControl__control59())
            Me.__PageInspector_SetTraceData(New Object() {panel, Nothing, 12269, 770, False})
            Return panel
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control60() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "    </section>" & vbLf)
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 13039, 16, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Sub __BuildControlContent2(container As Control)
            Dim accessor As IParserAccessor = container
            accessor.AddParsedSubObject(Me.__BuildControl__control3())
            accessor.AddParsedSubObject(Me.__BuildControlhfDraftId())
            accessor.AddParsedSubObject(Me.__BuildControl__control4())
            accessor.AddParsedSubObject(Me.__BuildControlhfDraftLinesSnapshot())
            accessor.AddParsedSubObject(Me.__BuildControl__control5())
            accessor.AddParsedSubObject(Me.__BuildControlhfSourceInvoiceSnapshot())
            accessor.AddParsedSubObject(Me.__BuildControl__control6())
            accessor.AddParsedSubObject(Me.__BuildControllblInvoiceMessage())
            accessor.AddParsedSubObject(Me.__BuildControl__control7())
            accessor.AddParsedSubObject(Me.__BuildControlhidSourceInvoiceId())
            accessor.AddParsedSubObject(Me.__BuildControl__control8())
            accessor.AddParsedSubObject(Me.__BuildControlhidReturnInvoiceId())
            accessor.AddParsedSubObject(Me.__BuildControl__control9())
            accessor.AddParsedSubObject(Me.__BuildControlgvSearchProducts())
            accessor.AddParsedSubObject(Me.__BuildControl__control23())
            accessor.AddParsedSubObject(Me.__BuildControlgvInvoiceLines())
            accessor.AddParsedSubObject(Me.__BuildControl__control41())
            accessor.AddParsedSubObject(Me.__BuildControllitReturnHeading())
            accessor.AddParsedSubObject(Me.__BuildControl__control42())
            accessor.AddParsedSubObject(Me.__BuildControllitReturnSubheading())
            accessor.AddParsedSubObject(Me.__BuildControl__control43())
            accessor.AddParsedSubObject(Me.__BuildControlpnlReturnAudit())
            accessor.AddParsedSubObject(Me.__BuildControl__control47())
            accessor.AddParsedSubObject(Me.__BuildControltxtSourceInvoiceNo())
            accessor.AddParsedSubObject(Me.__BuildControl__control48())
            accessor.AddParsedSubObject(Me.__BuildControlbtnLoadPurchaseInvoice())
            accessor.AddParsedSubObject(Me.__BuildControl__control49())
            accessor.AddParsedSubObject(Me.__BuildControltxtRemarks())
            accessor.AddParsedSubObject(Me.__BuildControl__control50())
            accessor.AddParsedSubObject(Me.__BuildControllblLoadedPurchaseInfo())
            accessor.AddParsedSubObject(Me.__BuildControl__control51())
            accessor.AddParsedSubObject(Me.__BuildControllblGrossAmount())
            accessor.AddParsedSubObject(Me.__BuildControl__control52())
            accessor.AddParsedSubObject(Me.__BuildControllblLineDiscount())
            accessor.AddParsedSubObject(Me.__BuildControl__control53())
            accessor.AddParsedSubObject(Me.__BuildControllblGrandTotal())
            accessor.AddParsedSubObject(Me.__BuildControl__control54())
            accessor.AddParsedSubObject(Me.__BuildControlbtnSaveInvoice())
            accessor.AddParsedSubObject(Me.__BuildControl__control55())
            accessor.AddParsedSubObject(Me.__BuildControlbtnClearInvoice())
            accessor.AddParsedSubObject(Me.__BuildControl__control56())
            accessor.AddParsedSubObject(Me.__BuildControlpnlDeleteReturn())
            accessor.AddParsedSubObject(Me.__BuildControl__control60())
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControlTree(page As purchasereturnentry_aspx)
            page.MasterPageFile = "~/MasterPages/Site.master"
            page.MaintainScrollPositionOnPostBack = True
            page.EnableViewState = True
            page.ViewStateMode = System.Web.UI.ViewStateMode.Enabled
            Me.InitializeCulture()
            Me.AddContentTemplate("TitleContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlContent1)))
            Me.AddContentTemplate("MainContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlContent2)))
            Dim accessor As IParserAccessor = page
            accessor.AddParsedSubObject(New LiteralControl(vbLf & vbLf))
            accessor.AddParsedSubObject(New LiteralControl(vbLf))
        End Sub

        <DebuggerNonUserCode>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.__BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
            Me.Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 143466771
        End Function

        <DebuggerNonUserCode>
        Public Overrides Sub ProcessRequest(context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
