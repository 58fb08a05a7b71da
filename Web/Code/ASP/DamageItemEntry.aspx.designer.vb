Imports System.Globalization
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope>
    Public Class damageitementry_aspx
        Inherits Global.DamageItemEntryPage
        Implements System.Web.SessionState.IRequiresSessionState

        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object
        Private Shared __PageInspector_SetTraceDataMethod As System.Reflection.MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        <DebuggerNonUserCode>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/DamageItemEntry.aspx"
            If Not __initialized Then
                Dim dependencies As String() = New String(3) {}
                dependencies(0) = "~/DamageItemEntry.aspx"
                dependencies(1) = "~/MasterPages/Site.master"
                dependencies(2) = "~/MasterPages/Site.master.vb"
                dependencies(3) = "~/DamageItemEntry.aspx.vb"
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
            Dim literal As New LiteralControl("Damage Item Entry")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 318, 17, True})
            Return literal
        End Function

        Private Shared Function __PageInspector_LoadHelper(helperName As String) As System.Reflection.MethodInfo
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
        Private Sub __BuildControlDamageEntryTitleContent(__ctrl As Control)
            Dim literal As LiteralControl = __BuildControl__control2()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(literal)
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control3() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "    <section class=""security-page"">" & vbLf & "        <article class=""panel-card security-card"">" & vbLf & "            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 441, 100, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlhidDamageId() As HiddenField
            Dim activator As IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As HiddenField
            If activator IsNot Nothing Then
                control = DirectCast(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(HiddenField)), HiddenField)
            Else
                control = New HiddenField()
            End If
            hidDamageId = control
            control.TemplateControl = Me
            control.ID = "hidDamageId"
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 541, 51, False})
            Return control
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control4() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "            <div class=""section-heading"">" & vbLf & "                <div>" & vbLf & "                    <h2>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 592, 89, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllitHeading() As Literal
            Dim activator As IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As Literal
            If activator IsNot Nothing Then
                control = DirectCast(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(Literal)), Literal)
            Else
                control = New Literal()
            End If
            litHeading = control
            control.TemplateControl = Me
            control.ID = "litHeading"
            control.Text = "New Damage Entry"
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 681, 70, False})
            Return control
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control5() As LiteralControl
            Dim literal As New LiteralControl("</h2>" & vbLf & "                    <p>Capture damaged stock items and keep an auditable write-off record per branch.</p>" & vbLf & "                </div>" & vbLf & "                ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 751, 151, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control6() As LiteralControl
            Dim literal As New LiteralControl("Back to Damage History")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1036, 22, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllnkBackToHistory() As HyperLink
            Dim activator As IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As HyperLink
            If activator IsNot Nothing Then
                control = DirectCast(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(HyperLink)), HyperLink)
            Else
                control = New HyperLink()
            End If
            lnkBackToHistory = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "lnkBackToHistory"
            control.NavigateUrl = "~/DamageItems.aspx"
            control.CssClass = "button button-secondary button-inline"
            Dim literal As LiteralControl = __BuildControl__control6()
            Dim parser As IParserAccessor = control
            parser.AddParsedSubObject(literal)
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 902, 172, False})
            Return control
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control7() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "            </div>" & vbLf & vbLf & "            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1074, 33, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllblMessage() As Label
            Dim activator As IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As Label
            If activator IsNot Nothing Then
                control = DirectCast(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                control = New Label()
            End If
            lblMessage = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "lblMessage"
            control.CssClass = "status-message"
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 1107, 70, False})
            Return control
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control8() As LiteralControl
            Dim literal As New LiteralControl(vbLf & vbLf & "            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1177, 14, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control9() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                <div class=""voucher-audit-grid"">" & vbLf & "                    <div>" & vbLf & "                        <label>Created</label>" & vbLf & "                        ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1262, 147, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllblCreatedAudit() As Label
            Dim activator As IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As Label
            If activator IsNot Nothing Then
                control = DirectCast(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                control = New Label()
            End If
            lblCreatedAudit = control
            control.ApplyStyleSheetSkin(Me)
            control.ID = "lblCreatedAudit"
            control.CssClass = "voucher-audit-value"
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 1409, 80, False})
            Return control
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control10() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                    </div>" & vbLf & "                    <div>" & vbLf & "                        <label>Last updated</label>" & vbLf & "                        ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1489, 130, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllblModifiedAudit() As Label
            Dim activator As IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As Label
            If activator IsNot Nothing Then
                control = DirectCast(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                control = New Label()
            End If
            lblModifiedAudit = control
            control.ApplyStyleSheetSkin(Me)
            control.ID = "lblModifiedAudit"
            control.CssClass = "voucher-audit-value"
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 1619, 81, False})
            Return control
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control11() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                    </div>" & vbLf & "                </div>" & vbLf & "            ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1700, 63, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlpnlAudit() As Panel
            Dim activator As IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As Panel
            If activator IsNot Nothing Then
                control = DirectCast(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(Panel)), Panel)
            Else
                control = New Panel()
            End If
            pnlAudit = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "pnlAudit"
            control.CssClass = "voucher-audit-panel"
            Dim openingLiteral As LiteralControl = __BuildControl__control9()
            Dim parser As IParserAccessor = control
            parser.AddParsedSubObject(openingLiteral)
            parser.AddParsedSubObject(__BuildControllblCreatedAudit())
            parser.AddParsedSubObject(__BuildControl__control10())
            parser.AddParsedSubObject(__BuildControllblModifiedAudit())
            parser.AddParsedSubObject(__BuildControl__control11())
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 1191, 584, False})
            Return control
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control12() As LiteralControl
            Dim literal As New LiteralControl(vbLf & vbLf & "            <div class=""security-form-grid security-form-grid-three"">" & vbLf & "                <div>" & vbLf & "                    <label for=""txtEntryDate"">Damage date</label>" & vbLf & "                    ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1775, 180, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtEntryDate() As TextBox
            Dim activator As IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As TextBox
            If activator IsNot Nothing Then
                control = DirectCast(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                control = New TextBox()
            End If
            txtEntryDate = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "txtEntryDate"
            control.CssClass = "text-input"
            control.TextMode = TextBoxMode.Date
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 1955, 86, False})
            Return control
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control13() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                </div>" & vbLf & "                <div>" & vbLf & "                    <label for=""txtProductSearch"">Search item</label>" & vbLf & "                    <div class=""inline-search-group"">" & vbLf & "                        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2041, 194, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtProductSearch() As TextBox
            Dim activator As IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As TextBox
            If activator IsNot Nothing Then
                control = DirectCast(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                control = New TextBox()
            End If
            txtProductSearch = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "txtProductSearch"
            control.CssClass = "text-input"
            DirectCast(control, IAttributeAccessor).SetAttribute("placeholder", "Name, barcode, code")
            control.MaxLength = 200
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 2235, 124, False})
            Return control
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control14() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2359, 25, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlbtnSearchProducts() As Button
            Dim activator As IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As Button
            If activator IsNot Nothing Then
                control = DirectCast(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                control = New Button()
            End If
            btnSearchProducts = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "btnSearchProducts"
            control.Text = "Search"
            control.CssClass = "button button-secondary button-inline"
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 2384, 115, False})
            Return control
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control15() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                    </div>" & vbLf & "                </div>" & vbLf & "                <div>" & vbLf & "                    <label for=""txtRemarks"">Remarks</label>" & vbLf & "                    ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2499, 153, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtRemarks() As TextBox
            Dim activator As IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As TextBox
            If activator IsNot Nothing Then
                control = DirectCast(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                control = New TextBox()
            End If
            txtRemarks = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "txtRemarks"
            control.CssClass = "text-input"
            control.MaxLength = 500
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 2652, 84, False})
            Return control
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control16() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                </div>" & vbLf & "            </div>" & vbLf & vbLf & "            <div class=""security-form-grid security-form-grid-two damage-entry-grid"">" & vbLf & "                <div>" & vbLf & "                    <label>Matching products</label>" & vbLf & "                    <div class=""history-grid-shell"">" & vbLf & "                        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2736, 282, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control20() As DataBoundLiteralControl
            Dim literal As New DataBoundLiteralControl(4, 3)
            literal.TemplateControl = Me
            literal.SetStaticString(0, vbLf & "                                        <div class=""entry-card entry-card-search"">" & vbLf & "                                            <div class=""entry-card-title""><span class=""entry-kind-prefix"">Product</span><span class=""entry-kind-separator""> - </span>")
            literal.SetStaticString(1, "</div>" & vbLf & "                                            <div class=""entry-card-meta"">" & vbLf & "                                                <span>Barcode: ")
            literal.SetStaticString(2, "</span>" & vbLf & "                                                <span>Cost: ")
            literal.SetStaticString(3, "</span>" & vbLf & "                                            </div>" & vbLf & "                                        </div>" & vbLf & "                                    ")
            AddHandler literal.DataBinding, AddressOf Me.__DataBind__control20
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3570, 684, False})
            Return literal
        End Function

        Public Sub __DataBind__control20(sender As Object, e As EventArgs)
            Dim target As DataBoundLiteralControl = DirectCast(sender, DataBoundLiteralControl)
            Dim dataItemContainer As IDataItemContainer = DirectCast(target.BindingContainer, IDataItemContainer)
            target.SetDataBoundString(0, System.Web.HttpUtility.HtmlEncode(Convert.ToString(Me.Eval("ProductName"), CultureInfo.CurrentCulture)))
            target.SetDataBoundString(1, System.Web.HttpUtility.HtmlEncode(Convert.ToString(If(String.IsNullOrWhiteSpace(Convert.ToString(Me.Eval("Barcode"))), "-", Me.Eval("Barcode")), CultureInfo.CurrentCulture)))
            target.SetDataBoundString(2, Convert.ToString(String.Format(CultureInfo.InvariantCulture, "{0:N2}", Me.Eval("PurchasePrice")), CultureInfo.CurrentCulture))
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control19(__ctrl As Control)
            Dim literal As DataBoundLiteralControl = __BuildControl__control20()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(literal)
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control21(__ctrl As TableItemStyle)
            __ctrl.CssClass = "entry-card-cell"
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control18() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control19), Nothing)
            field.HeaderText = "Product"
            __BuildControl__control21(field.ItemStyle)
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control24() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                                        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4737, 41, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control26() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                                            <svg viewBox=""0 0 24 24"" focusable=""false"" aria-hidden=""true""><path d=""M19 11H13V5h-2v6H5v2h6v6h2v-6h6z""></path></svg>" & vbLf & "                                        ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 5128, 204, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control25() As LinkButton
            Dim activator As IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As LinkButton
            If activator IsNot Nothing Then
                control = DirectCast(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(LinkButton)), LinkButton)
            Else
                control = New LinkButton()
            End If
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "btnAddProduct"
            control.CommandName = "AddProduct"
            control.CssClass = "icon-action icon-action-add"
            control.ToolTip = "Add product"
            control.CausesValidation = False
            control.OnClientClick = "if(window.event){window.event.cancelBubble=true;} if(event&&event.stopPropagation){event.stopPropagation();}"
            Dim literal As LiteralControl = __BuildControl__control26()
            Dim parser As IParserAccessor = control
            parser.AddParsedSubObject(literal)
            AddHandler control.DataBinding, AddressOf Me.__DataBinding__control25
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 4778, 571, False})
            Return control
        End Function

        Public Sub __DataBinding__control25(sender As Object, e As EventArgs)
            Dim target As LinkButton = DirectCast(sender, LinkButton)
            Dim dataItemContainer As IDataItemContainer = DirectCast(target.BindingContainer, IDataItemContainer)
            target.CommandArgument = Convert.ToString(DirectCast(dataItemContainer, GridViewRow).RowIndex, CultureInfo.CurrentCulture)
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control27() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                                    ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 5349, 37, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control23(__ctrl As Control)
            Dim openingLiteral As LiteralControl = __BuildControl__control24()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(openingLiteral)
            parser.AddParsedSubObject(__BuildControl__control25())
            parser.AddParsedSubObject(__BuildControl__control27())
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control28(__ctrl As TableItemStyle)
            __ctrl.CssClass = "grid-col-action"
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control29(__ctrl As TableItemStyle)
            __ctrl.CssClass = "grid-col-action"
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control22() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control23), Nothing)
            field.HeaderText = ""
            __BuildControl__control28(field.HeaderStyle)
            __BuildControl__control29(field.ItemStyle)
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control17(__ctrl As DataControlFieldCollection)
            Dim productField As TemplateField = __BuildControl__control18()
            __ctrl.Add(productField)
            Dim actionField As TemplateField = __BuildControl__control22()
            __ctrl.Add(actionField)
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControlgvSearchProducts() As GridView
            Dim activator As IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As GridView
            If activator IsNot Nothing Then
                control = DirectCast(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(GridView)), GridView)
            Else
                control = New GridView()
            End If
            gvSearchProducts = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "gvSearchProducts"
            control.AutoGenerateColumns = False
            control.DataKeyNames = New String() {"ProductId"}
            control.CssClass = "data-grid data-grid-clickable damage-search-grid compact-entry-grid"
            control.GridLines = GridLines.None
            control.EmptyDataText = "Search for a product to add it into the damage draft."
            __BuildControl__control17(control.Columns)
            AddHandler control.RowCommand, AddressOf Me.gvSearchProducts_RowCommand
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 3018, 2515, False})
            Return control
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control30() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                    </div>" & vbLf & "                </div>" & vbLf & "                <div>" & vbLf & "                    <label>Damage draft</label>" & vbLf & "                    <div class=""history-grid-shell"">" & vbLf & "                        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 5533, 198, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control34() As DataBoundLiteralControl
            Dim literal As New DataBoundLiteralControl(3, 2)
            literal.TemplateControl = Me
            literal.SetStaticString(0, vbLf & "                                        <div class=""entry-card entry-card-line"">" & vbLf & "                                            <div class=""entry-card-title""><span class=""entry-kind-prefix"">Product</span><span class=""entry-kind-separator""> - </span>")
            literal.SetStaticString(1, "</div>" & vbLf & "                                            <div class=""entry-card-meta"">" & vbLf & "                                                <span>Barcode: ")
            literal.SetStaticString(2, "</span>" & vbLf & "                                            </div>" & vbLf & "                                            <div class=""entry-line-metrics"">" & vbLf & "                                                <div class=""entry-line-metric""><span class=""entry-line-label"">Qty</span>")
            AddHandler literal.DataBinding, AddressOf Me.__DataBind__control34
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 6288, 510, False})
            Return literal
        End Function

        Public Sub __DataBind__control34(sender As Object, e As EventArgs)
            Dim target As DataBoundLiteralControl = DirectCast(sender, DataBoundLiteralControl)
            Dim dataItemContainer As IDataItemContainer = DirectCast(target.BindingContainer, IDataItemContainer)
            target.SetDataBoundString(0, System.Web.HttpUtility.HtmlEncode(Convert.ToString(Me.Eval("ProductName"), CultureInfo.CurrentCulture)))
            target.SetDataBoundString(1, System.Web.HttpUtility.HtmlEncode(Convert.ToString(If(String.IsNullOrWhiteSpace(Convert.ToString(Me.Eval("Barcode"))), "-", Me.Eval("Barcode")), CultureInfo.CurrentCulture)))
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control35() As TextBox
            Dim activator As IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As TextBox
            If activator IsNot Nothing Then
                control = DirectCast(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                control = New TextBox()
            End If
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "txtQty"
            control.CssClass = "text-input grid-qty-input entry-line-input"
            control.AutoPostBack = True
            AddHandler control.DataBinding, AddressOf Me.__DataBinding__control35
            AddHandler control.TextChanged, AddressOf Me.txtQty_TextChanged
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 7054, 189, False})
            Return control
        End Function

        Public Sub __DataBinding__control35(sender As Object, e As EventArgs)
            Dim target As TextBox = DirectCast(sender, TextBox)
            Dim dataItemContainer As IDataItemContainer = DirectCast(target.BindingContainer, IDataItemContainer)
            target.Text = Convert.ToString(Me.Eval("Qty", "{0:0.##}"), CultureInfo.CurrentCulture)
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control36() As DataBoundLiteralControl
            Dim literal As New DataBoundLiteralControl(3, 2)
            literal.TemplateControl = Me
            literal.SetStaticString(0, "</div>" & vbLf & "                                                <div class=""entry-line-metric""><span class=""entry-line-label"">Rate</span><span class=""entry-line-value"">")
            literal.SetStaticString(1, "</span></div>" & vbLf & "                                                <div class=""entry-line-metric""><span class=""entry-line-label"">Amount</span><span class=""entry-line-value"">")
            literal.SetStaticString(2, "</span></div>" & vbLf & "                                            </div>" & vbLf & "                                        </div>" & vbLf & "                                    ")
            AddHandler literal.DataBinding, AddressOf Me.__DataBind__control36
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 7243, 519, False})
            Return literal
        End Function

        Public Sub __DataBind__control36(sender As Object, e As EventArgs)
            Dim target As DataBoundLiteralControl = DirectCast(sender, DataBoundLiteralControl)
            Dim dataItemContainer As IDataItemContainer = DirectCast(target.BindingContainer, IDataItemContainer)
            target.SetDataBoundString(0, Convert.ToString(String.Format(CultureInfo.InvariantCulture, "{0:N2}", Me.Eval("Rate")), CultureInfo.CurrentCulture))
            target.SetDataBoundString(1, Convert.ToString(String.Format(CultureInfo.InvariantCulture, "{0:N2}", Me.Eval("Amount")), CultureInfo.CurrentCulture))
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control33(__ctrl As Control)
            Dim openingLiteral As DataBoundLiteralControl = __BuildControl__control34()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(openingLiteral)
            parser.AddParsedSubObject(__BuildControl__control35())
            parser.AddParsedSubObject(__BuildControl__control36())
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control37(__ctrl As TableItemStyle)
            __ctrl.CssClass = "entry-card-cell"
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control32() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control33), Nothing)
            field.HeaderText = "Draft item"
            __BuildControl__control37(field.ItemStyle)
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control40() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                                        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 8251, 41, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control42() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                                            <svg viewBox=""0 0 24 24"" focusable=""false"" aria-hidden=""true""><path d=""M19 11H5v2h14z""></path></svg>" & vbLf & "                                        ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 8520, 186, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control41() As LinkButton
            Dim activator As IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As LinkButton
            If activator IsNot Nothing Then
                control = DirectCast(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(LinkButton)), LinkButton)
            Else
                control = New LinkButton()
            End If
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "btnRemoveLine"
            control.CommandName = "RemoveLine"
            control.CssClass = "icon-action icon-action-remove"
            control.ToolTip = "Remove item"
            control.CausesValidation = False
            Dim literal As LiteralControl = __BuildControl__control42()
            Dim parser As IParserAccessor = control
            parser.AddParsedSubObject(literal)
            AddHandler control.DataBinding, AddressOf Me.__DataBinding__control41
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 8292, 431, False})
            Return control
        End Function

        Public Sub __DataBinding__control41(sender As Object, e As EventArgs)
            Dim target As LinkButton = DirectCast(sender, LinkButton)
            Dim dataItemContainer As IDataItemContainer = DirectCast(target.BindingContainer, IDataItemContainer)
            target.CommandArgument = Convert.ToString(DirectCast(dataItemContainer, GridViewRow).RowIndex, CultureInfo.CurrentCulture)
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control43() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                                    ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 8723, 37, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control39(__ctrl As Control)
            Dim openingLiteral As LiteralControl = __BuildControl__control40()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(openingLiteral)
            parser.AddParsedSubObject(__BuildControl__control41())
            parser.AddParsedSubObject(__BuildControl__control43())
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control44(__ctrl As TableItemStyle)
            __ctrl.CssClass = "grid-col-action"
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control45(__ctrl As TableItemStyle)
            __ctrl.CssClass = "grid-col-action"
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControl__control38() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control39), Nothing)
            field.HeaderText = ""
            __BuildControl__control44(field.HeaderStyle)
            __BuildControl__control45(field.ItemStyle)
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Sub __BuildControl__control31(__ctrl As DataControlFieldCollection)
            Dim lineField As TemplateField = __BuildControl__control32()
            __ctrl.Add(lineField)
            Dim actionField As TemplateField = __BuildControl__control38()
            __ctrl.Add(actionField)
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControlgvDamageLines() As GridView
            Dim activator As IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As GridView
            If activator IsNot Nothing Then
                control = DirectCast(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(GridView)), GridView)
            Else
                control = New GridView()
            End If
            gvDamageLines = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "gvDamageLines"
            control.AutoGenerateColumns = False
            control.ShowHeader = False
            control.CssClass = "data-grid damage-lines-grid compact-entry-grid"
            control.GridLines = GridLines.None
            control.EmptyDataText = "No damage items added yet."
            control.ShowFooter = True
            __BuildControl__control31(control.Columns)
            AddHandler control.RowCommand, AddressOf Me.gvDamageLines_RowCommand
            AddHandler control.RowDataBound, AddressOf Me.gvDamageLines_RowDataBound
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 5731, 3176, False})
            Return control
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control46() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                    </div>" & vbLf & "                    <div class=""security-actions damage-draft-actions"">" & vbLf & "                        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 8907, 124, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlbtnSave() As Button
            Dim activator As IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As Button
            If activator IsNot Nothing Then
                control = DirectCast(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                control = New Button()
            End If
            btnSave = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "btnSave"
            control.Text = "Save Damage Entry"
            control.CssClass = "button button-primary button-inline"
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 9031, 114, False})
            Return control
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control47() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 9145, 25, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlbtnClear() As Button
            Dim activator As IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As Button
            If activator IsNot Nothing Then
                control = DirectCast(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                control = New Button()
            End If
            btnClear = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "btnClear"
            control.Text = "Clear"
            control.CssClass = "button button-secondary button-inline"
            control.CausesValidation = False
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 9170, 130, False})
            Return control
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control48() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                    </div>" & vbLf & "                </div>" & vbLf & "            </div>" & vbLf & vbLf & "            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 9300, 83, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control49() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                <div class=""security-divider""></div>" & vbLf & "                <div class=""section-heading-inline"">" & vbLf & "                    <h3>Delete Damage Entry</h3>" & vbLf & "                    <p>Admins can soft-delete this damage entry with a mandatory reason.</p>" & vbLf & "                </div>" & vbLf & "                <div class=""security-form-grid"">" & vbLf & "                    <div>" & vbLf & "                        <label for=""txtDeleteReason"">Delete reason</label>" & vbLf & "                        ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 9456, 446, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtDeleteReason() As TextBox
            Dim activator As IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As TextBox
            If activator IsNot Nothing Then
                control = DirectCast(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                control = New TextBox()
            End If
            txtDeleteReason = control
            control.ApplyStyleSheetSkin(Me)
            control.ID = "txtDeleteReason"
            control.CssClass = "text-input"
            control.TextMode = TextBoxMode.MultiLine
            control.Rows = 3
            control.MaxLength = 500
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 9902, 119, False})
            Return control
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control50() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                    </div>" & vbLf & "                </div>" & vbLf & "                <div class=""security-actions"">" & vbLf & "                    ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 10021, 118, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlbtnDelete() As Button
            Dim activator As IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As Button
            If activator IsNot Nothing Then
                control = DirectCast(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                control = New Button()
            End If
            btnDelete = control
            control.ApplyStyleSheetSkin(Me)
            control.ID = "btnDelete"
            control.Text = "Delete Damage Entry"
            control.CssClass = "button button-danger button-inline"
            control.CausesValidation = False
            control.OnClientClick = "return confirm('Delete this damage entry?');"
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 10139, 203, False})
            Return control
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control51() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                </div>" & vbLf & "            ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 10342, 36, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlpnlDelete() As Panel
            Dim activator As IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As Panel
            If activator IsNot Nothing Then
                control = DirectCast(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(Panel)), Panel)
            Else
                control = New Panel()
            End If
            pnlDelete = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "pnlDelete"
            control.CssClass = "voucher-delete-panel"
            Dim openingLiteral As LiteralControl = __BuildControl__control49()
            Dim parser As IParserAccessor = control
            parser.AddParsedSubObject(openingLiteral)
            parser.AddParsedSubObject(__BuildControltxtDeleteReason())
            parser.AddParsedSubObject(__BuildControl__control50())
            parser.AddParsedSubObject(__BuildControlbtnDelete())
            parser.AddParsedSubObject(__BuildControl__control51())
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 9383, 1007, False})
            Return control
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control52() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "        </article>" & vbLf & "    </section>" & vbLf)
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 10390, 35, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Sub __BuildControlDamageEntryMainContent(__ctrl As Control)
            Dim openingLiteral As LiteralControl = __BuildControl__control3()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(openingLiteral)
            parser.AddParsedSubObject(__BuildControlhidDamageId())
            parser.AddParsedSubObject(__BuildControl__control4())
            parser.AddParsedSubObject(__BuildControllitHeading())
            parser.AddParsedSubObject(__BuildControl__control5())
            parser.AddParsedSubObject(__BuildControllnkBackToHistory())
            parser.AddParsedSubObject(__BuildControl__control7())
            parser.AddParsedSubObject(__BuildControllblMessage())
            parser.AddParsedSubObject(__BuildControl__control8())
            parser.AddParsedSubObject(__BuildControlpnlAudit())
            parser.AddParsedSubObject(__BuildControl__control12())
            parser.AddParsedSubObject(__BuildControltxtEntryDate())
            parser.AddParsedSubObject(__BuildControl__control13())
            parser.AddParsedSubObject(__BuildControltxtProductSearch())
            parser.AddParsedSubObject(__BuildControl__control14())
            parser.AddParsedSubObject(__BuildControlbtnSearchProducts())
            parser.AddParsedSubObject(__BuildControl__control15())
            parser.AddParsedSubObject(__BuildControltxtRemarks())
            parser.AddParsedSubObject(__BuildControl__control16())
            parser.AddParsedSubObject(__BuildControlgvSearchProducts())
            parser.AddParsedSubObject(__BuildControl__control30())
            parser.AddParsedSubObject(__BuildControlgvDamageLines())
            parser.AddParsedSubObject(__BuildControl__control46())
            parser.AddParsedSubObject(__BuildControlbtnSave())
            parser.AddParsedSubObject(__BuildControl__control47())
            parser.AddParsedSubObject(__BuildControlbtnClear())
            parser.AddParsedSubObject(__BuildControl__control48())
            parser.AddParsedSubObject(__BuildControlpnlDelete())
            parser.AddParsedSubObject(__BuildControl__control52())
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControlTree(__ctrl As damageitementry_aspx)
            __ctrl.Title = "Damage Item Entry"
            __ctrl.MasterPageFile = "~/MasterPages/Site.master"
            __ctrl.MaintainScrollPositionOnPostBack = True
            Me.InitializeCulture()
            Me.AddContentTemplate("TitleContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlDamageEntryTitleContent)))
            Me.AddContentTemplate("MainContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlDamageEntryMainContent)))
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
            Return 659185955
        End Function

        <DebuggerNonUserCode>
        Public Overrides Sub ProcessRequest(context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
