' Builds the Transactions page's control tree on top of the inherited TransactionsPage. The tree
' holds a title, a status label, and a filter bar with two date boxes, a type drop-down, a search
' box and a Search button. It also holds a grid with eleven bound columns and two icon-link
' columns, all placed into the site master page's TitleContent and MainContent regions.
' FrameworkInitialize calls __BuildControlTree, which registers two content templates whose
' builder methods create each control in markup order. Named controls are stored in fields
' declared by the base class, where its Click and RowDataBound handlers (wired here) can reach
' them. Shared state is the dependency list filled by the first constructor call and a reflection
' handle to an optional trace helper, which each builder calls.
Imports System.Reflection
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP
    ''' <summary>
    ''' Page class for ~/Transactions.aspx. It only builds markup and wires events, while the
    ''' control fields and the handler methods it references are declared on the inherited
    ''' TransactionsPage.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class transactions_aspx
        Inherits Global.TransactionsPage

        ''' <summary>
        ''' Set after the first instance has stored the dependency list. Because it is Shared, it
        ''' holds for every later request served by this type in the same app domain.
        ''' </summary>
        Private Shared __initialized As Boolean
        Private Shared __stringResource As Object
        ''' <summary>
        ''' Wrapped dependency list built once in the constructor and added by FrameworkInitialize
        ''' on every instance. It is Nothing until the first constructor has run.
        ''' </summary>
        Private Shared __fileDependencies As Object
        ''' <summary>
        ''' Resolved once when the type is first used. It is Nothing when the helper type cannot be
        ''' loaded, which turns every __PageInspector_SetTraceData call into a no-op.
        ''' </summary>
        Private Shared __PageInspector_SetTraceDataMethod As MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        <DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            ' Lets the base Page resolve ~ paths and relative references against the .aspx
            ' location for this instance.
            Me.AppRelativeVirtualPath = "~/Transactions.aspx"
            ' Runs once per type. The dependency list lives in a Shared
            ' field and is reused by every request's instance. Because the master page and both
            ' code files are listed, editing any of them recompiles this page.
            If Not transactions_aspx.__initialized Then
                ' Visual Basic array bounds are the last index, so (3) gives four slots numbered 0
                ' to 3; adding a dependency means raising the bound as well.
                Dim dependencies(3) As String
                dependencies(0) = "~/Transactions.aspx"
                dependencies(1) = "~/MasterPages/Site.master"
                dependencies(2) = "~/MasterPages/Site.master.vb"
                dependencies(3) = "~/Transactions.aspx.vb"
                transactions_aspx.__fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                transactions_aspx.__initialized = True
            End If
            ' ScriptTimeout is measured in seconds and only applies when debug compilation is off.
            ' It is set again on every instance because the constructor runs per request.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False stops the page from hooking Page_Load-style methods by name, so handlers
        ''' must be attached explicitly, as the AddHandler calls in the builders below do.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As LiteralControl
            ' Sole content of the TitleContent region. Being a LiteralControl, its text is written
            ' to the response as is, without HTML encoding.
            Dim literal As New LiteralControl("Transactions")
            literal.TemplateControl = Me
            ' The array goes to the trace helper unchanged: the control, Nothing, two integers and
            ' a flag that is True for the literal markup pieces in this file and False for the
            ' server controls.
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 292, 12, True})
            Return literal
        End Function

        ''' <summary>
        ''' throwOnError is False, so a missing helper assembly yields Nothing instead of an
        ''' exception. GetMethod on a found type returns Nothing too when no public method has the
        ''' requested name.
        ''' </summary>
        Private Shared Function __PageInspector_LoadHelper(ByVal helperName As String) As MethodInfo
            Dim helperType As Type = Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=17.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
            If helperType IsNot Nothing Then
                Return helperType.GetMethod(helperName)
            Else
                Return Nothing
            End If
        End Function

        Private Sub __PageInspector_SetTraceData(ByVal parameters As Object())
            ' Invoke with a Nothing target calls a Shared method. The guard keeps every builder
            ' working when the helper could not be resolved.
            If transactions_aspx.__PageInspector_SetTraceDataMethod IsNot Nothing Then
                transactions_aspx.__PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
            End If
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControlContent1(ByVal __ctrl As Control)
            Dim literal As LiteralControl = Me.__BuildControl__control2()
            Dim parser As IParserAccessor = __ctrl
            ' AddParsedSubObject appends to the container's Controls, so call order is render
            ' order.
            parser.AddParsedSubObject(literal)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As LiteralControl
            ' Opens the section and article elements and writes the heading block. The section and
            ' article stay open across all the filter and grid controls and are closed only by
            ' __BuildControl__control45, so these literal pieces must be edited together to keep
            ' the HTML balanced.
            Dim literal As New LiteralControl(vbLf & "    <section class=""transactions-page"">" & vbLf & "        <article class=""panel-card transactions-card"">" & vbLf & "            <div class=""section-heading"">" & vbLf & "                <div>" & vbLf & "                    <h2>Transactions</h2>" & vbLf & "                    <p>Combined history for purchase, sales, and return documents.</p>" & vbLf & "                </div>" & vbLf & "            </div>" & vbLf & "            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 396, 343, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllblTransactionsMessage() As Label
            ' When the application has registered a WebObjectActivator, the label is obtained from
            ' that service provider so it can receive injected dependencies; otherwise it is
            ' constructed directly. Every server control builder below repeats this pattern.
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As Label
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                ctrl = New Label()
            End If
            ' Stored in the base-class field before any property is set, so inherited code works
            ' with this exact instance.
            Me.lblTransactionsMessage = ctrl
            ctrl.TemplateControl = Me
            ' The skin is applied before ID and CssClass are assigned, so the explicit values set
            ' next win over any StyleSheetTheme skin values.
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblTransactionsMessage"
            ctrl.CssClass = "status-message"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 739, 82, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As LiteralControl
            ' Opens the filter grid and its first cell. The cell stays open until
            ' __BuildControl__control5 and the grid until __BuildControl__control16.
            Dim literal As New LiteralControl(vbLf & "            <div class=""transactions-filter-grid"">" & vbLf & "                <div>" & vbLf & "                    <label for=""txtFromDate"">From date</label>" & vbLf & "                    ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 821, 157, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtFromDate() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As TextBox
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                ctrl = New TextBox()
            End If
            ' Same creation and skin order as the label builder. The field gives code in the base
            ' class access to this box.
            Me.txtFromDate = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtFromDate"
            ctrl.CssClass = "text-input"
            ' Date mode renders an HTML input of type date, whose submitted value uses the
            ' yyyy-MM-dd form whatever format the browser displays.
            ctrl.TextMode = TextBoxMode.Date
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 978, 85, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As LiteralControl
            ' Closes the From date cell and opens the To date cell.
            Dim literal As New LiteralControl(vbLf & "                </div>" & vbLf & "                <div>" & vbLf & "                    <label for=""txtToDate"">To date</label>" & vbLf & "                    ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1063, 125, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtToDate() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As TextBox
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                ctrl = New TextBox()
            End If
            Me.txtToDate = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtToDate"
            ctrl.CssClass = "text-input"
            ' Same date input as the From box, so its posted text also arrives in yyyy-MM-dd form.
            ctrl.TextMode = TextBoxMode.Date
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1188, 83, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As LiteralControl
            ' Closes the To date cell and opens the Type cell.
            Dim literal As New LiteralControl(vbLf & "                </div>" & vbLf & "                <div>" & vbLf & "                    <label for=""ddlTransactionType"">Type</label>" & vbLf & "                    ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1271, 131, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As ListItem
            ' As the first item, it is the one a DropDownList shows selected when nothing else has
            ' been chosen. It is also the only item whose Value is not a number.
            Dim item As New ListItem()
            item.Text = "All types"
            item.Value = ""
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As ListItem
            Dim item As New ListItem()
            ' Text is what the user sees and Value is what posts back. The codes are not
            ' contiguous (2 to 5, then 98), so anything reading SelectedValue must compare against
            ' these exact strings.
            item.Text = "Purchase Invoice"
            item.Value = "2"
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control10() As ListItem
            Dim item As New ListItem()
            item.Text = "Purchase Return"
            item.Value = "3"
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As ListItem
            Dim item As New ListItem()
            item.Text = "Sales Invoice"
            item.Value = "4"
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control12() As ListItem
            Dim item As New ListItem()
            item.Text = "Sales Return"
            item.Value = "5"
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control13() As ListItem
            Dim item As New ListItem()
            item.Text = "Inventory Transfer"
            item.Value = "98"
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control7(ByVal __ctrl As ListItemCollection)
            Dim allTypesItem As ListItem = Me.__BuildControl__control8()
            __ctrl.Add(allTypesItem)
            Dim purchaseInvoiceItem As ListItem = Me.__BuildControl__control9()
            __ctrl.Add(purchaseInvoiceItem)
            Dim purchaseReturnItem As ListItem = Me.__BuildControl__control10()
            __ctrl.Add(purchaseReturnItem)
            Dim salesInvoiceItem As ListItem = Me.__BuildControl__control11()
            __ctrl.Add(salesInvoiceItem)
            Dim salesReturnItem As ListItem = Me.__BuildControl__control12()
            __ctrl.Add(salesReturnItem)
            Dim transferItem As ListItem = Me.__BuildControl__control13()
            __ctrl.Add(transferItem)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlddlTransactionType() As DropDownList
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As DropDownList
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(DropDownList)), DropDownList)
            Else
                ctrl = New DropDownList()
            End If
            Me.ddlTransactionType = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ddlTransactionType"
            ctrl.CssClass = "text-input"
            ' The six items are in place before the list is returned. On postback, posted data and
            ' view state select among these same items.
            Me.__BuildControl__control7(ctrl.Items)
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1402, 556, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control14() As LiteralControl
            ' Closes the Type cell and opens the search cell plus an inline wrapper that holds
            ' both the search box and the Search button.
            Dim literal As New LiteralControl(vbLf & "                </div>" & vbLf & "                <div class=""report-search-cell"">" & vbLf & "                    <label for=""txtSearch"">Search</label>" & vbLf & "                    <div class=""inline-search-action"">" & vbLf & "                        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1958, 210, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtSearch() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As TextBox
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                ctrl = New TextBox()
            End If
            Me.txtSearch = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtSearch"
            ctrl.CssClass = "text-input"
            ' TextBox has no placeholder property, so the value goes through IAttributeAccessor
            ' into the control's attributes and renders unchanged on the input element.
            CType(ctrl, IAttributeAccessor).SetAttribute("placeholder", "Party, manual no, or serial")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2168, 109, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control15() As LiteralControl
            ' Whitespace between the search box and the button.
            Dim literal As New LiteralControl(vbLf & "                        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2277, 25, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnApplyFilters() As Button
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As Button
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                ctrl = New Button()
            End If
            Me.btnApplyFilters = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnApplyFilters"
            ctrl.Text = "Search"
            ctrl.CssClass = "button button-primary button-inline"
            ' Click is wired explicitly because auto event wiring is off. The handler lives on the
            ' inherited page and runs during postback event processing, after Load.
            AddHandler ctrl.Click, AddressOf Me.btnApplyFilters_Click
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2302, 143, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control16() As LiteralControl
            ' Closes the inline wrapper, the search cell and the filter grid, then opens the grid
            ' wrapper, which stays open until __BuildControl__control45.
            Dim literal As New LiteralControl(vbLf & "                    </div>" & vbLf & "                </div>" & vbLf & "            </div>" & vbLf & "            <div class=""transactions-grid-wrap"">" & vbLf & "                ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2445, 135, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control18() As BoundField
            Dim field As New BoundField()
            ' Each bound column reads the named field or property from every data item. A data
            ' source lacking one of these names makes binding throw, so renames must be made on
            ' both sides.
            field.DataField = "SerialId"
            field.HeaderText = "Serial #"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control19() As BoundField
            Dim field As New BoundField()
            field.DataField = "InvoiceDate"
            field.HeaderText = "Date"
            ' dd pads the day to two digits and MMM uses the current culture's abbreviated month
            ' names. Day 7 prints as 07, and the month text follows the culture in effect when the
            ' grid is bound.
            field.DataFormatString = "{0:dd-MMM-yyyy}"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control20() As BoundField
            Dim field As New BoundField()
            field.DataField = "InvoiceTypeName"
            field.HeaderText = "Type"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control21() As BoundField
            Dim field As New BoundField()
            field.DataField = "PartyName"
            field.HeaderText = "Party"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control22() As BoundField
            Dim field As New BoundField()
            field.DataField = "ManualInvoiceNo"
            field.HeaderText = "Manual #"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control23() As BoundField
            Dim field As New BoundField()
            field.DataField = "GrossAmount"
            field.HeaderText = "Gross"
            ' N2 groups thousands and keeps two decimals in the current culture. For example,
            ' 1234.5 renders as 1,234.50 under an English culture, and 0 renders as 0.00.
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control24() As BoundField
            Dim field As New BoundField()
            field.DataField = "DiscountAmount"
            field.HeaderText = "Discount"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control25() As BoundField
            Dim field As New BoundField()
            field.DataField = "TotalAmount"
            field.HeaderText = "Total"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control26() As BoundField
            Dim field As New BoundField()
            field.DataField = "PaymentAmount"
            field.HeaderText = "Payment"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control27() As BoundField
            Dim field As New BoundField()
            field.DataField = "BalanceAmount"
            field.HeaderText = "Balance"
            ' Same N2 format as the other amount columns, so a negative balance such as -12.3
            ' shows as -12.30.
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control28() As BoundField
            Dim field As New BoundField()
            field.DataField = "LoginName"
            field.HeaderText = "User"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control31() As LiteralControl
            ' Leading whitespace inside each Open cell, before the link.
            Dim literal As New LiteralControl(vbLf & "                                ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4176, 33, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control33() As LiteralControl
            ' Inline SVG used as the link's icon. aria-hidden and focusable false keep the drawing
            ' out of the accessibility tree and tab order, leaving the link's title text as its
            ' label.
            Dim literal As New LiteralControl("<svg viewBox=""0 0 24 24"" focusable=""false"" aria-hidden=""true""><path d=""M10 17l5-5-5-5v10zm-6 2V5h2v14H4zm12 0v-2h4V7h-4V5h6v14z""></path></svg>")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4319, 142, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control32() As HyperLink
            ' Runs once per grid row when the Open template is instantiated, not once per page.
            ' The link is not stored in any page field, so per-row code must find it through its
            ' row, and its ID only has to be unique within that row.
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As HyperLink
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HyperLink)), HyperLink)
            Else
                ctrl = New HyperLink()
            End If
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lnkOpen"
            ctrl.CssClass = "icon-action icon-action-open"
            ctrl.ToolTip = "Open transaction"
            Dim icon As LiteralControl = Me.__BuildControl__control33()
            Dim parser As IParserAccessor = ctrl
            ' The SVG literal becomes the link's child control and is rendered as the anchor's
            ' content.
            parser.AddParsedSubObject(icon)
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4209, 268, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control34() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4477, 29, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control30(ByVal __ctrl As Control)
            Dim leadingLiteral As LiteralControl = Me.__BuildControl__control31()
            Dim openLink As HyperLink
            Dim trailingLiteral As LiteralControl
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(leadingLiteral)
            openLink = Me.__BuildControl__control32()
            parser.AddParsedSubObject(openLink)
            trailingLiteral = Me.__BuildControl__control34()
            parser.AddParsedSubObject(trailingLiteral)
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control35(ByVal __ctrl As TableItemStyle)
            __ctrl.CssClass = "grid-col-action"
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control36(ByVal __ctrl As TableItemStyle)
            __ctrl.CssClass = "grid-col-action"
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control29() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control30), Nothing)
            field.HeaderText = "Open"
            Me.__BuildControl__control35(field.HeaderStyle)
            Me.__BuildControl__control36(field.ItemStyle)
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control39() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                                ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4812, 33, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control41() As LiteralControl
            Dim literal As New LiteralControl("<svg viewBox=""0 0 24 24"" focusable=""false"" aria-hidden=""true""><path d=""M6 9V3h12v6h2a2 2 0 0 1 2 2v7h-4v3H8v-3H2v-7a2 2 0 0 1 2-2zm2-4v4h8V5zm8 14v-4H8v4zm2-8a1 1 0 1 0 0 2 1 1 0 0 0 0-2z""></path></svg>")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4974, 202, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control40() As HyperLink
            ' Per-row print link, built the same way as lnkOpen, with no page field; it is
            ' reachable only through its row.
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As HyperLink
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HyperLink)), HyperLink)
            Else
                ctrl = New HyperLink()
            End If
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lnkPrint"
            ctrl.CssClass = "icon-action icon-action-print"
            ctrl.ToolTip = "Print transaction"
            ' Target _blank makes the browser open the link in a new window or tab, leaving this
            ' list in place.
            ctrl.Target = "_blank"
            Dim icon As LiteralControl = Me.__BuildControl__control41()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(icon)
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4845, 347, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control42() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 5192, 29, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control38(ByVal __ctrl As Control)
            Dim leadingLiteral As LiteralControl = Me.__BuildControl__control39()
            Dim printLink As HyperLink
            Dim trailingLiteral As LiteralControl
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(leadingLiteral)
            printLink = Me.__BuildControl__control40()
            parser.AddParsedSubObject(printLink)
            trailingLiteral = Me.__BuildControl__control42()
            parser.AddParsedSubObject(trailingLiteral)
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control43(ByVal __ctrl As TableItemStyle)
            __ctrl.CssClass = "grid-col-action"
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control44(ByVal __ctrl As TableItemStyle)
            __ctrl.CssClass = "grid-col-action"
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control37() As TemplateField
            Dim field As New TemplateField()
            ' Configured like the Open column: a display-only template with grid-col-action on
            ' header and item cells.
            field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control38), Nothing)
            field.HeaderText = "Print"
            Me.__BuildControl__control43(field.HeaderStyle)
            Me.__BuildControl__control44(field.ItemStyle)
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control17(ByVal __ctrl As DataControlFieldCollection)
            Dim serialField As BoundField = Me.__BuildControl__control18()
            __ctrl.Add(serialField)
            Dim balanceField, userField As BoundField
            Dim openField, printField As TemplateField
            Dim dateField As BoundField = Me.__BuildControl__control19()
            __ctrl.Add(dateField)
            Dim typeField As BoundField = Me.__BuildControl__control20()
            __ctrl.Add(typeField)
            Dim partyField As BoundField = Me.__BuildControl__control21()
            __ctrl.Add(partyField)
            Dim manualNoField As BoundField = Me.__BuildControl__control22()
            __ctrl.Add(manualNoField)
            Dim grossField As BoundField = Me.__BuildControl__control23()
            __ctrl.Add(grossField)
            Dim discountField As BoundField = Me.__BuildControl__control24()
            __ctrl.Add(discountField)
            Dim totalField As BoundField = Me.__BuildControl__control25()
            __ctrl.Add(totalField)
            Dim paymentField As BoundField = Me.__BuildControl__control26()
            __ctrl.Add(paymentField)
            balanceField = Me.__BuildControl__control27()
            __ctrl.Add(balanceField)
            userField = Me.__BuildControl__control28()
            __ctrl.Add(userField)
            openField = Me.__BuildControl__control29()
            __ctrl.Add(openField)
            printField = Me.__BuildControl__control37()
            __ctrl.Add(printField)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlgvTransactions() As GridView
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim ctrl As GridView
            If activator IsNot Nothing Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(GridView)), GridView)
            Else
                ctrl = New GridView()
            End If
            Me.gvTransactions = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "gvTransactions"
            ' With auto-generation off, only the thirteen declared columns render, however many
            ' fields the data source exposes.
            ctrl.AutoGenerateColumns = False
            ctrl.CssClass = "data-grid compact-grid transactions-grid"
            ' The footer row is created on each bind and, like header and data rows, passes
            ' through RowDataBound, where its cells can be filled.
            ctrl.ShowFooter = True
            Me.__BuildControl__control17(ctrl.Columns)
            ' RowDataBound is wired explicitly. It fires for each row after that row's template
            ' links have been created, so the handler can find and set them.
            AddHandler ctrl.RowDataBound, AddressOf Me.gvTransactions_RowDataBound
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2580, 2764, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control45() As LiteralControl
            ' Closes the grid wrapper, then the article and section opened by
            ' __BuildControl__control3.
            Dim literal As New LiteralControl(vbLf & "            </div>" & vbLf & "        </article>" & vbLf & "    </section>" & vbLf)
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 5344, 54, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlContent2(ByVal __ctrl As Control)
            Dim headerLiteral As LiteralControl = Me.__BuildControl__control3()
            Dim searchBox As TextBox
            Dim searchSpacer As LiteralControl
            Dim applyButton As Button
            Dim gridWrapLiteral As LiteralControl
            Dim grid As GridView
            Dim closingLiteral As LiteralControl
            Dim messageLabel As Label
            Dim filterLiteral As LiteralControl
            Dim fromDateBox As TextBox
            Dim toDateLiteral As LiteralControl
            Dim toDateBox As TextBox
            Dim typeLiteral As LiteralControl
            Dim typeList As DropDownList
            Dim searchLiteral As LiteralControl
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(headerLiteral)
            messageLabel = Me.__BuildControllblTransactionsMessage()
            parser.AddParsedSubObject(messageLabel)
            filterLiteral = Me.__BuildControl__control4()
            parser.AddParsedSubObject(filterLiteral)
            fromDateBox = Me.__BuildControltxtFromDate()
            parser.AddParsedSubObject(fromDateBox)
            toDateLiteral = Me.__BuildControl__control5()
            parser.AddParsedSubObject(toDateLiteral)
            toDateBox = Me.__BuildControltxtToDate()
            parser.AddParsedSubObject(toDateBox)
            typeLiteral = Me.__BuildControl__control6()
            parser.AddParsedSubObject(typeLiteral)
            typeList = Me.__BuildControlddlTransactionType()
            parser.AddParsedSubObject(typeList)
            searchLiteral = Me.__BuildControl__control14()
            parser.AddParsedSubObject(searchLiteral)
            searchBox = Me.__BuildControltxtSearch()
            parser.AddParsedSubObject(searchBox)
            searchSpacer = Me.__BuildControl__control15()
            parser.AddParsedSubObject(searchSpacer)
            applyButton = Me.__BuildControlbtnApplyFilters()
            parser.AddParsedSubObject(applyButton)
            gridWrapLiteral = Me.__BuildControl__control16()
            parser.AddParsedSubObject(gridWrapLiteral)
            ' The grid is created without rows; it shows data only after it is bound.
            grid = Me.__BuildControlgvTransactions()
            parser.AddParsedSubObject(grid)
            closingLiteral = Me.__BuildControl__control45()
            parser.AddParsedSubObject(closingLiteral)
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As transactions_aspx)
            ' Title and MasterPageFile are set during FrameworkInitialize because MasterPageFile
            ' can only be changed before the page's PreInit stage ends.
            __ctrl.Title = "Transactions"
            __ctrl.MasterPageFile = "~/MasterPages/Site.master"
            __ctrl.MaintainScrollPositionOnPostBack = True
            ' Called before the content templates are registered, so the culture it sets is in
            ' place for the culture-dependent date and N2 column formats.
            Me.InitializeCulture()
            ' These names must match ContentPlaceHolder IDs in the master page. The builder
            ' methods run later, when the master instantiates each template.
            Me.AddContentTemplate("TitleContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlContent1)))
            Me.AddContentTemplate("MainContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlContent2)))
            Dim parser As IParserAccessor = __ctrl
            ' Only whitespace goes into the page's own collection, since with a master page the
            ' visible content comes from the templates above.
            parser.AddParsedSubObject(New LiteralControl(vbLf))
            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            ' Base initialization must come first, then the control tree, dependencies and input
            ' validation.
            MyBase.FrameworkInitialize()
            Me.__BuildControlTree(Me)
            ' Relies on the shared list having been filled, which holds because the constructor
            ' always runs before FrameworkInitialize on the same instance.
            Me.AddWrappedFileDependencies(transactions_aspx.__fileDependencies)
            ' Turns on request validation for form, query string and cookie values. The check runs
            ' when those collections are first read, so markup-like text posted in the filter
            ' boxes raises an exception at that point.
            Me.Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            ' Fixed per-type constant that the page framework uses to identify this page class,
            ' for example when checking view state. It carries no data of its own.
            Return -1910540945
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            ' Delegates to the base pipeline, which runs FrameworkInitialize and then the full
            ' page lifecycle for this request.
            MyBase.ProcessRequest(context)
        End Sub

    End Class
End Namespace
