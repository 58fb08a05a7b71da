' Builds the Purchase Returns page for ASP.NET Web Forms. When the framework calls
' FrameworkInitialize, it assembles a control tree under the site master page with two content
' blocks: a title and a main body. The main body renders a header with a link to create a new
' return, a status label, and a filter row with two date boxes, a search box and a Search button.
' Below that sits a GridView of returns whose columns are declared here; each row gets edit and
' print links built from its InvoiceId. Built controls are stored in fields of the base page so
' its code can reach them, and every build step passes the new control to an optional trace hook.
Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class purchasereturns_aspx
        Inherits Global.PurchaseReturnsPage
        Implements System.Web.SessionState.IRequiresSessionState

        ''' <summary>
        ''' Shared by every instance of the page type, so the dependency list below is built only by
        ''' the first instance constructed and reused afterwards.
        ''' </summary>
        Private Shared __initialized As Boolean

        ''' <summary>
        ''' Holds the wrapped dependency list from GetWrappedFileDependencies; FrameworkInitialize
        ''' hands it back to AddWrappedFileDependencies on every request.
        ''' </summary>
        Private Shared __fileDependencies As Object

        ''' <summary>
        ''' Resolved once when the type is first used. It stays Nothing when the helper type cannot
        ''' be found, and then every __PageInspector_SetTraceData call does nothing.
        ''' </summary>
        Private Shared __PageInspector_SetTraceDataMethod As System.Reflection.MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            ' The app-relative path ties this instance to its markup file, so relative URLs and
            ' master/content resolution work from the site root.
            Me.AppRelativeVirtualPath = "~/PurchaseReturns.aspx"
            ' The check-then-set on a shared flag means only the first constructed instance fills
            ' __fileDependencies; later instances skip this block.
            If Not __initialized Then
                Dim dependencies(3) As String
                dependencies(0) = "~/PurchaseReturns.aspx"
                dependencies(1) = "~/MasterPages/Site.master"
                dependencies(2) = "~/MasterPages/Site.master.vb"
                dependencies(3) = "~/PurchaseReturns.aspx.vb"
                ' A change to any of the four listed files (the page markup, its code-behind, the
                ' master page and its code-behind) marks this page as out of date.
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' ScriptTimeout is measured in seconds and is set on every construction, so it applies
            ' to each request this page serves.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False means handlers are not hooked up automatically by method name (for
        ''' example a method called Page_Load); page events must be attached explicitly.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As System.Web.UI.LiteralControl
            Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl("Purchase Returns")
            literal.TemplateControl = Me
            ' Passes the literal to the trace hook together with two fixed numbers; nothing
            ' happens here when the hook was not resolved.
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 277, 16, True})
            Return literal
        End Function

        ''' <summary>
        ''' Looks up a public method by name on the trace helper type. It returns Nothing when the
        ''' type cannot be loaded or has no method with that name.
        ''' </summary>
        Private Shared Function __PageInspector_LoadHelper(ByVal helperName As String) As System.Reflection.MethodInfo
            ' Calling Type.GetType with throwOnError False returns Nothing instead of throwing
            ' when the assembly is absent, so the page runs the same without the tracing library.
            Dim helperType As System.Type = System.Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=17.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
            If helperType IsNot Nothing Then
                Return helperType.GetMethod(helperName)
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Calls the resolved helper as a shared method, with the array as its argument list; the
        ''' array must match that method's parameter list or Invoke throws.
        ''' </summary>
        Private Sub __PageInspector_SetTraceData(ByVal parameters As Object())
            If __PageInspector_SetTraceDataMethod IsNot Nothing Then
                __PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
            End If
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlContent1(ByVal __ctrl As System.Web.UI.Control)
            Dim literal As System.Web.UI.LiteralControl = Me.__BuildControl__control2()
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(literal)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As System.Web.UI.LiteralControl
            ' This literal opens the article and header elements without closing the article;
            ' __BuildControl__control28 closes it later, so these two must stay paired and in
            ' order.
            Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbLf & "    <article class=""panel-card purchase-report-card"">" & vbLf & "        <div class=""module-header purchase-report-header"">" & vbLf & "            <div><span class=""eyebrow"">Purchasing</span><h2>Purchase Returns</h2></div>" & vbLf & "            <a href=""PurchaseReturnEntry.aspx"" class=""button button-primary button-inline"">New purchase return</a>" & vbLf & "        </div>" & vbLf & "        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 385, 340, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllblHistoryMessage() As System.Web.UI.WebControls.Label
            ' When an object activator is registered with the runtime, controls are created
            ' through it (allowing dependency injection); otherwise they are created directly with
            ' New.
            Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim ctrl As System.Web.UI.WebControls.Label
            If activator IsNot Nothing Then
                ctrl = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.Label)), System.Web.UI.WebControls.Label)
            Else
                ctrl = New System.Web.UI.WebControls.Label()
            End If
            ' Stores the label in the inherited field, which is how the base page's code reaches
            ' it to show status text.
            Me.lblHistoryMessage = ctrl
            ctrl.TemplateControl = Me
            ' The stylesheet skin is applied before ID and CssClass are set, so the explicit
            ' values here override any matching skin values.
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblHistoryMessage"
            ctrl.CssClass = "status-message"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 725, 77, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As System.Web.UI.LiteralControl
            ' This literal opens the filter grid div and the first cell, leaving both open; the
            ' following literals and text boxes close and reopen cells in sequence.
            Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbLf & "        <div class=""transactions-filter-grid report-filter-grid"">" & vbLf & "            <div><label for=""txtFromDate"">From date</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 802, 126, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltxtFromDate() As System.Web.UI.WebControls.TextBox
            Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim ctrl As System.Web.UI.WebControls.TextBox
            If activator IsNot Nothing Then
                ctrl = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.TextBox)), System.Web.UI.WebControls.TextBox)
            Else
                ctrl = New System.Web.UI.WebControls.TextBox()
            End If
            Me.txtFromDate = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtFromDate"
            ctrl.CssClass = "text-input"
            ' Date mode renders an HTML input of type date, which browsers post back in yyyy-MM-dd
            ' form whatever their display format.
            ctrl.TextMode = System.Web.UI.WebControls.TextBoxMode.Date
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 928, 85, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As System.Web.UI.LiteralControl
            ' Closes the from-date cell and opens the to-date cell, so it must sit between the two
            ' date text boxes.
            Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl("</div>" & vbLf & "            <div><label for=""txtToDate"">To date</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1013, 62, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltxtToDate() As System.Web.UI.WebControls.TextBox
            Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim ctrl As System.Web.UI.WebControls.TextBox
            If activator IsNot Nothing Then
                ctrl = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.TextBox)), System.Web.UI.WebControls.TextBox)
            Else
                ctrl = New System.Web.UI.WebControls.TextBox()
            End If
            Me.txtToDate = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtToDate"
            ctrl.CssClass = "text-input"
            ctrl.TextMode = System.Web.UI.WebControls.TextBoxMode.Date
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1075, 83, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As System.Web.UI.LiteralControl
            ' Closes the to-date cell and opens the search cell plus an inner action div. Both
            ' stay open until __BuildControl__control8 closes them.
            Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl("</div>" & vbLf & "            <div class=""report-search-cell"">" & vbLf & "                <label for=""txtSearch"">Search</label>" & vbLf & "                <div class=""inline-search-action"">" & vbLf & "                    ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1158, 177, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltxtSearch() As System.Web.UI.WebControls.TextBox
            Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim ctrl As System.Web.UI.WebControls.TextBox
            If activator IsNot Nothing Then
                ctrl = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.TextBox)), System.Web.UI.WebControls.TextBox)
            Else
                ctrl = New System.Web.UI.WebControls.TextBox()
            End If
            Me.txtSearch = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtSearch"
            ctrl.CssClass = "text-input"
            ' MaxLength is rendered as the maxlength attribute, which limits typing in the
            ' browser; this setting does not hold a posted value to 200 characters.
            ctrl.MaxLength = 200
            ' Setting the attribute through IAttributeAccessor writes it verbatim into the
            ' rendered input tag.
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("placeholder", "Supplier, return no, or source purchase no")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1335, 140, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As System.Web.UI.LiteralControl
            Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbLf & "                    ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1475, 21, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtnApplyFilters() As System.Web.UI.WebControls.Button
            Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim ctrl As System.Web.UI.WebControls.Button
            If activator IsNot Nothing Then
                ctrl = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.Button)), System.Web.UI.WebControls.Button)
            Else
                ctrl = New System.Web.UI.WebControls.Button()
            End If
            Me.btnApplyFilters = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnApplyFilters"
            ctrl.Text = "Search"
            ctrl.CssClass = "button button-primary button-inline"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1496, 111, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As System.Web.UI.LiteralControl
            ' Closes the inner action div, the search cell and the filter grid, then opens the
            ' grid shell div that will wrap the GridView.
            Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbLf & "                </div>" & vbLf & "            </div>" & vbLf & "        </div>" & vbLf & "        <div class=""grid-shell purchase-report-grid-shell security-grid-shell"">" & vbLf & "            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1607, 150, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control10() As System.Web.UI.WebControls.BoundField
            Dim field As System.Web.UI.WebControls.BoundField = New System.Web.UI.WebControls.BoundField()
            field.DataField = "SerialId"
            field.HeaderText = "Return #"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As System.Web.UI.WebControls.BoundField
            Dim field As System.Web.UI.WebControls.BoundField = New System.Web.UI.WebControls.BoundField()
            field.DataField = "InvoiceDate"
            field.HeaderText = "Date"
            ' Formats the date as day-month-year with the month's abbreviated name, which comes
            ' from the current culture.
            field.DataFormatString = "{0:dd-MMM-yyyy}"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control12() As System.Web.UI.WebControls.BoundField
            Dim field As System.Web.UI.WebControls.BoundField = New System.Web.UI.WebControls.BoundField()
            field.DataField = "CustomerName"
            field.HeaderText = "Supplier"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control13() As System.Web.UI.WebControls.BoundField
            Dim field As System.Web.UI.WebControls.BoundField = New System.Web.UI.WebControls.BoundField()
            field.DataField = "ManualInvoiceNo"
            field.HeaderText = "Manual #"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control14() As System.Web.UI.WebControls.BoundField
            Dim field As System.Web.UI.WebControls.BoundField = New System.Web.UI.WebControls.BoundField()
            field.DataField = "Total"
            field.HeaderText = "Total"
            ' N2 gives two decimals with group separators from the current culture, so 1234.5
            ' shows as 1,234.50 under an English culture.
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control15() As System.Web.UI.WebControls.BoundField
            Dim field As System.Web.UI.WebControls.BoundField = New System.Web.UI.WebControls.BoundField()
            field.DataField = "LoginName"
            field.HeaderText = "User"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control19() As System.Web.UI.LiteralControl
            ' Icon markup that is added inside the edit hyperlink as its visible content.
            Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl("<svg viewBox=""0 0 24 24"" focusable=""false"" aria-hidden=""true""><path d=""M3 17.25V21h3.75L17.81 9.94l-3.75-3.75zm14.71-9.04a1.003 1.003 0 0 0 0-1.42l-2.5-2.5a1.003 1.003 0 0 0-1.42 0l-1.96 1.96 3.75 3.75z""></path></svg>")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2938, 217, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control18() As System.Web.UI.WebControls.HyperLink
            Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim ctrl As System.Web.UI.WebControls.HyperLink
            If activator IsNot Nothing Then
                ctrl = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.HyperLink)), System.Web.UI.WebControls.HyperLink)
            Else
                ctrl = New System.Web.UI.WebControls.HyperLink()
            End If
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lnkEditInvoice"
            ctrl.CssClass = "icon-action icon-action-edit"
            ctrl.ToolTip = "Edit purchase return"
            Dim icon As System.Web.UI.LiteralControl = Me.__BuildControl__control19()
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(icon)
            ' The URL is not known until the row is data bound, so it is set in this DataBinding
            ' handler rather than at build time.
            AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control18
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2676, 495, False})
            Return ctrl
        End Function

        ''' <summary>
        ''' Runs during each row's data binding. Me.Eval reads from the page's current data binding
        ''' context, which at that moment holds that row's data item.
        ''' </summary>
        Public Sub __DataBinding__control18(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim Container As System.Web.UI.IDataItemContainer
            Dim target As System.Web.UI.WebControls.HyperLink = CType(sender, System.Web.UI.WebControls.HyperLink)
            Container = CType(target.BindingContainer, System.Web.UI.IDataItemContainer)
            ' InvoiceId is converted with the invariant culture so the query value never picks up
            ' culture-specific digits; an InvoiceId of 42 gives PurchaseReturnEntry.aspx?Id=42,
            ' and a DBNull value gives Id= with nothing after it.
            target.NavigateUrl = System.Convert.ToString("PurchaseReturnEntry.aspx?Id=" & System.Convert.ToString(Me.Eval("InvoiceId"), System.Globalization.CultureInfo.InvariantCulture), System.Globalization.CultureInfo.CurrentCulture)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control17(ByVal __ctrl As System.Web.UI.Control)
            Dim link As System.Web.UI.WebControls.HyperLink = Me.__BuildControl__control18()
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(link)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control20(ByVal __ctrl As System.Web.UI.WebControls.TableItemStyle)
            __ctrl.CssClass = "grid-col-action"
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control21(ByVal __ctrl As System.Web.UI.WebControls.TableItemStyle)
            __ctrl.CssClass = "grid-col-action"
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control16() As System.Web.UI.WebControls.TemplateField
            Dim field As System.Web.UI.WebControls.TemplateField = New System.Web.UI.WebControls.TemplateField()
            ' Passing Nothing as the extract method means the template only renders; no values are
            ' read back from it for two-way binding.
            field.ItemTemplate = New System.Web.UI.CompiledBindableTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControl__control17), Nothing)
            field.HeaderText = "Edit"
            Me.__BuildControl__control20(field.HeaderStyle)
            Me.__BuildControl__control21(field.ItemStyle)
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control25() As System.Web.UI.LiteralControl
            Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl("<svg viewBox=""0 0 24 24"" focusable=""false"" aria-hidden=""true""><path d=""M6 9V3h12v6h2a2 2 0 0 1 2 2v7h-4v3H8v-3H2v-7a2 2 0 0 1 2-2zm2-4v4h8V5zm8 14v-4H8v4zm2-8a1 1 0 1 0 0 2 1 1 0 0 0 0-2z""></path></svg>")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3642, 202, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control24() As System.Web.UI.WebControls.HyperLink
            Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim ctrl As System.Web.UI.WebControls.HyperLink
            If activator IsNot Nothing Then
                ctrl = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.HyperLink)), System.Web.UI.WebControls.HyperLink)
            Else
                ctrl = New System.Web.UI.WebControls.HyperLink()
            End If
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lnkPrintInvoice"
            ctrl.CssClass = "icon-action icon-action-print"
            ' _blank makes the browser open the print view in a new window or tab, leaving the
            ' returns list in place.
            ctrl.Target = "_blank"
            ctrl.ToolTip = "Print purchase return"
            Dim icon As System.Web.UI.LiteralControl = Me.__BuildControl__control25()
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(icon)
            AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control24
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3361, 499, False})
            Return ctrl
        End Function

        Public Sub __DataBinding__control24(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim Container As System.Web.UI.IDataItemContainer
            Dim target As System.Web.UI.WebControls.HyperLink = CType(sender, System.Web.UI.WebControls.HyperLink)
            Container = CType(target.BindingContainer, System.Web.UI.IDataItemContainer)
            ' Built the same way as the edit URL; for InvoiceId 42 the result is
            ' printPurchaseReturn.aspx?Id=42.
            target.NavigateUrl = System.Convert.ToString("printPurchaseReturn.aspx?Id=" & System.Convert.ToString(Me.Eval("InvoiceId"), System.Globalization.CultureInfo.InvariantCulture), System.Globalization.CultureInfo.CurrentCulture)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control23(ByVal __ctrl As System.Web.UI.Control)
            Dim link As System.Web.UI.WebControls.HyperLink = Me.__BuildControl__control24()
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(link)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control26(ByVal __ctrl As System.Web.UI.WebControls.TableItemStyle)
            __ctrl.CssClass = "grid-col-action"
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control27(ByVal __ctrl As System.Web.UI.WebControls.TableItemStyle)
            __ctrl.CssClass = "grid-col-action"
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control22() As System.Web.UI.WebControls.TemplateField
            Dim field As System.Web.UI.WebControls.TemplateField = New System.Web.UI.WebControls.TemplateField()
            field.ItemTemplate = New System.Web.UI.CompiledBindableTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControl__control23), Nothing)
            field.HeaderText = "Print"
            Me.__BuildControl__control26(field.HeaderStyle)
            Me.__BuildControl__control27(field.ItemStyle)
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control9(ByVal __ctrl As System.Web.UI.WebControls.DataControlFieldCollection)
            Dim serialField As System.Web.UI.WebControls.BoundField = Me.__BuildControl__control10()
            __ctrl.Add(serialField)
            Dim dateField As System.Web.UI.WebControls.BoundField = Me.__BuildControl__control11()
            __ctrl.Add(dateField)
            Dim supplierField As System.Web.UI.WebControls.BoundField = Me.__BuildControl__control12()
            __ctrl.Add(supplierField)
            Dim manualField As System.Web.UI.WebControls.BoundField = Me.__BuildControl__control13()
            __ctrl.Add(manualField)
            Dim totalField As System.Web.UI.WebControls.BoundField = Me.__BuildControl__control14()
            __ctrl.Add(totalField)
            Dim userField As System.Web.UI.WebControls.BoundField = Me.__BuildControl__control15()
            __ctrl.Add(userField)
            Dim editField As System.Web.UI.WebControls.TemplateField = Me.__BuildControl__control16()
            __ctrl.Add(editField)
            Dim printField As System.Web.UI.WebControls.TemplateField = Me.__BuildControl__control22()
            __ctrl.Add(printField)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlgvReturns() As System.Web.UI.WebControls.GridView
            Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim ctrl As System.Web.UI.WebControls.GridView
            If activator IsNot Nothing Then
                ctrl = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.GridView)), System.Web.UI.WebControls.GridView)
            Else
                ctrl = New System.Web.UI.WebControls.GridView()
            End If
            Me.gvReturns = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "gvReturns"
            ' With auto-generation off, only the columns added in __BuildControl__control9 appear,
            ' whatever other columns the data source carries.
            ctrl.AutoGenerateColumns = False
            ctrl.CssClass = "data-grid sales-history-grid compact-grid"
            ctrl.GridLines = System.Web.UI.WebControls.GridLines.None
            ' DataKeyNames makes each row's InvoiceId available through the grid's DataKeys, kept
            ' across postbacks in control state.
            ctrl.DataKeyNames = New String() {"InvoiceId"}
            ' Adds a footer row to the grid, which the base page can fill during row events;
            ' nothing in this class writes to it.
            ctrl.ShowFooter = True
            Me.__BuildControl__control9(ctrl.Columns)
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1757, 2193, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control28() As System.Web.UI.LiteralControl
            ' Closes the grid shell div and the article element opened by
            ' __BuildControl__control3.
            Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbLf & "        </div>" & vbLf & "    </article>" & vbLf)
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3950, 31, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlContent2(ByVal __ctrl As System.Web.UI.Control)
            Dim headerLiteral As System.Web.UI.LiteralControl = Me.__BuildControl__control3()
            Dim applyButton As System.Web.UI.WebControls.Button
            Dim gridShellLiteral As System.Web.UI.LiteralControl
            Dim returnsGrid As System.Web.UI.WebControls.GridView
            Dim closingLiteral As System.Web.UI.LiteralControl
            Dim messageLabel As System.Web.UI.WebControls.Label
            Dim fromDateLiteral As System.Web.UI.LiteralControl
            Dim fromDateBox As System.Web.UI.WebControls.TextBox
            Dim toDateLiteral As System.Web.UI.LiteralControl
            Dim toDateBox As System.Web.UI.WebControls.TextBox
            Dim searchLiteral As System.Web.UI.LiteralControl
            Dim searchBox As System.Web.UI.WebControls.TextBox
            Dim buttonLiteral As System.Web.UI.LiteralControl
            ' Every child is added through IParserAccessor, the same path the framework uses when
            ' it parses markup, so the container handles each child as parsed content.
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(headerLiteral)
            messageLabel = Me.__BuildControllblHistoryMessage()
            parser.AddParsedSubObject(messageLabel)
            fromDateLiteral = Me.__BuildControl__control4()
            parser.AddParsedSubObject(fromDateLiteral)
            fromDateBox = Me.__BuildControltxtFromDate()
            parser.AddParsedSubObject(fromDateBox)
            toDateLiteral = Me.__BuildControl__control5()
            parser.AddParsedSubObject(toDateLiteral)
            toDateBox = Me.__BuildControltxtToDate()
            parser.AddParsedSubObject(toDateBox)
            searchLiteral = Me.__BuildControl__control6()
            parser.AddParsedSubObject(searchLiteral)
            searchBox = Me.__BuildControltxtSearch()
            parser.AddParsedSubObject(searchBox)
            buttonLiteral = Me.__BuildControl__control7()
            parser.AddParsedSubObject(buttonLiteral)
            applyButton = Me.__BuildControlbtnApplyFilters()
            parser.AddParsedSubObject(applyButton)
            gridShellLiteral = Me.__BuildControl__control8()
            parser.AddParsedSubObject(gridShellLiteral)
            returnsGrid = Me.__BuildControlgvReturns()
            parser.AddParsedSubObject(returnsGrid)
            closingLiteral = Me.__BuildControl__control28()
            parser.AddParsedSubObject(closingLiteral)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As purchasereturns_aspx)
            ' The master page file must be set before PreInit ends; setting it later in the
            ' lifecycle throws.
            __ctrl.MasterPageFile = "~/MasterPages/Site.master"
            __ctrl.MaintainScrollPositionOnPostBack = True
            ' The culture is set before the content templates are created, so culture-dependent
            ' formatting in the grid uses the request's culture.
            Me.InitializeCulture()
            ' The template names must match ContentPlaceHolder IDs in the master page; a name with
            ' no matching placeholder causes a run-time error.
            Me.AddContentTemplate("TitleContent", New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControlContent1)))
            Me.AddContentTemplate("MainContent", New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControlContent2)))
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            ' Only whitespace sits outside the content templates at page level, which a page using
            ' a master page permits.
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbLf))
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' All controls and their inherited fields exist only after this call returns, so code
            ' in the base page can rely on them from Init onward.
            Me.__BuildControlTree(Me)
            ' Registers the dependencies computed in the constructor with this request's page.
            Me.AddWrappedFileDependencies(__fileDependencies)
            ' Switches on request validation: reading a form, query string or cookie value that
            ' looks like markup throws an HttpRequestValidationException.
            Me.Request.ValidateInput()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -1880609302
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
