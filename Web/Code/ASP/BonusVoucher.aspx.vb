' Builds the bonus voucher page on top of BonusVoucherPage: FrameworkInitialize calls
' __BuildControlTree, which sets the title and master page and registers two content templates
' whose builder methods create every literal and control in markup order and add each one to its
' container through IParserAccessor. Each builder for a named control also stores it in the
' matching inherited field (lblMessage, ddlPeriodType, gvBonusVoucher and so on), so those fields
' stay Nothing until the MainContent template runs. The grid gets eight fixed columns, and its
' per-row template adds a checkbox, two hidden fields and a pay-amount box that are filled from
' CalculationId, SalesPersonId and PendingAmount when each row is data bound. Every created
' element is also passed to a tracing method that is looked up once by reflection, and that call
' does nothing when the method is not found. Shared fields hold the file dependency list and that
' method, so each instance reuses them.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP
    ''' <summary>
    ''' The page class. It adds no behaviour of its own beyond building controls; all event handling
    ''' and data loading must come from BonusVoucherPage, because SupportAutoEvents is turned off
    ''' below.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class bonusvoucher_aspx
        Inherits Global.BonusVoucherPage

        ''' <summary>
        ''' Starts False for the application domain, and the constructor sets it to True once
        ''' __fileDependencies holds the wrapped list. There is no lock, so two first instances
        ''' built at the same time can each build the list, and both store a list made from the same
        ''' four paths.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Holds the value returned by GetWrappedFileDependencies. FrameworkInitialize passes it to
        ''' AddWrappedFileDependencies on every instance, so it must be filled before any instance
        ''' reaches that call, which the constructor guarantees.
        ''' </summary>
        Private Shared __fileDependencies As Object
        ''' <summary>
        ''' Evaluated once, when the class's shared fields are initialised. When the helper type
        ''' cannot be loaded, this stays Nothing, and every __PageInspector_SetTraceData call then
        ''' returns without doing anything.
        ''' </summary>
        Private Shared __PageInspector_SetTraceDataMethod As System.Reflection.MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Public Sub New()
            MyBase.New()
            ' The path is set on every instance before the dependency list is built, so each
            ' instance reports the same path that is listed first among the dependencies.
            Me.AppRelativeVirtualPath = "~/BonusVoucher.aspx"
            ' The dependency list is read once and stored in shared fields,
            ' then reused by every later instance in the same application domain.
            If (bonusvoucher_aspx.__initialized = False) Then
                ' In Visual Basic the bound 3 is the upper index, so this array has four slots, 0
                ' through 3, one for each file assigned below.
                Dim dependencies(3) As String
                dependencies(0) = "~/BonusVoucher.aspx"
                dependencies(1) = "~/MasterPages/Site.master"
                dependencies(2) = "~/MasterPages/Site.master.vb"
                dependencies(3) = "~/BonusVoucher.aspx.vb"
                ' The paths are converted once into the wrapped form that
                ' AddWrappedFileDependencies accepts, and that form is kept in the shared field.
                bonusvoucher_aspx.__fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                ' The flag is set only after the list is stored. That way, code running on the
                ' same thread that sees True also sees a filled __fileDependencies.
                bonusvoucher_aspx.__initialized = True
            End If
            ' Runs on every construction and not only on the first, so each request gets this
            ' value for HttpServerUtility.ScriptTimeout, which that property counts in seconds.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False turns off automatic event wiring by name, so methods named like
        ''' Page_Load are not bound automatically. The button and list handlers must be attached
        ''' explicitly in BonusVoucherPage, for example with Handles clauses.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControl__control2() As LiteralControl
            ' This text becomes the only child of the TitleContent container, through
            ' __BuildControlBonusVoucherTitle.
            Dim literal As LiteralControl = New LiteralControl("Bonus Voucher")
            literal.TemplateControl = Me
            ' The array is passed unchanged as the argument list of the reflected method, so its
            ' count and element types must match that method's parameters. Throughout this class
            ' the last element is True for literal markup and False for server controls.
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 302, 13, True})
            Return literal
        End Function

        ''' <summary>
        ''' Resolves a public method of the tracing helper type by name. It returns Nothing instead
        ''' of throwing when the type or the method is absent, so a failed lookup only switches
        ''' tracing off.
        ''' </summary>
        Private Shared Function __PageInspector_LoadHelper(ByVal helperName As String) As System.Reflection.MethodInfo
            ' The type name carries a full assembly identity, and both Boolean arguments are
            ' False: a missing assembly gives Nothing instead of an exception, and matching is
            ' case-sensitive.
            Dim helperType As System.Type = System.Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=17.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
            If (helperType IsNot Nothing) Then
                ' Type.GetMethod with only a name finds a public method and returns Nothing when
                ' there is none. It throws when more than one overload shares that name.
                Return helperType.GetMethod(helperName)
            End If
            Return Nothing
        End Function

        Private Sub __PageInspector_SetTraceData(ByVal parameters As Object())
            If (__PageInspector_SetTraceDataMethod IsNot Nothing) Then
                ' The first argument is Nothing because the target is a Shared method. Invoke
                ' wraps any exception the helper throws in a TargetInvocationException, which
                ' would reach the page build.
                __PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
            End If
        End Sub

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Sub __BuildControlBonusVoucherTitle(ByVal __ctrl As Control)
            ' This is the build method for the TitleContent template. It runs when the master page
            ' instantiates that template and gives it the placeholder container as __ctrl.
            Dim literal As LiteralControl = Me.__BuildControl__control2()
            Dim parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            ' AddParsedSubObject adds the literal as a child of the container, in the same way the
            ' markup parser would.
            parser.AddParsedSubObject(literal)
        End Sub

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControl__control3() As LiteralControl
            ' Opens the section and the header block and closes the header block, but leaves the
            ' section open. The section is closed only by the final literal built in
            ' __BuildControl__control34, so these two literals must stay paired.
            Dim literal As LiteralControl = New LiteralControl(vbLf & "    <section class=""panel-card history-shell"">" & vbLf & "        <div class=""panel-card-header"">" & vbLf & "            <div>" & vbLf & "                <span class=""section-kicker"">Bonus</span>" & vbLf & "                <h2>Bonus Voucher</h2>" & vbLf & "                <p>Review payable bonus and post linked payment vouchers with overpayment control.</p>" & vbLf & "            </div>" & vbLf & "        </div>" & vbLf & "        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 415, 348, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControllblMessage() As Label
            Dim ctrl As Label
            ' When the application has registered a service provider, each control comes from it;
            ' otherwise it is constructed directly. The provider's result is used without a
            ' Nothing check, so the provider must return a Label.
            If (HttpRuntime.WebObjectActivator IsNot Nothing) Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                ctrl = New Label()
            End If
            ' The inherited field is assigned before any property is set, so BonusVoucherPage and
            ' the container both refer to this same instance.
            Me.lblMessage = ctrl
            ctrl.TemplateControl = Me
            ' The theme's stylesheet skin is applied before ID and CssClass are set, so the
            ' CssClass assigned on the next lines replaces any CssClass the skin supplied.
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblMessage"
            ctrl.CssClass = "status-message"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 763, 70, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControl__control4() As LiteralControl
            ' Opens the filter grid and the first field wrapper. Each field literal after this one
            ' starts with a closing div that ends the previous wrapper, so the divs stay balanced
            ' only if the literals keep this order.
            Dim literal As LiteralControl = New LiteralControl(vbLf & "        <div class=""transactions-filter-grid"">" & vbLf & "            <div><label for=""ddlPeriodType"">Period type</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 833, 111, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControlddlPeriodType() As DropDownList
            Dim ctrl As DropDownList
            If (HttpRuntime.WebObjectActivator IsNot Nothing) Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(DropDownList)), DropDownList)
            Else
                ctrl = New DropDownList()
            End If
            ' ddlPeriodType is created without items; its list must be filled elsewhere before a
            ' selection can be made.
            Me.ddlPeriodType = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ddlPeriodType"
            ctrl.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 944, 76, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControl__control5() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("</div>" & vbLf & "            <div><label for=""txtFromDate"">From date</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1020, 66, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControltxtFromDate() As TextBox
            Dim ctrl As TextBox
            If (HttpRuntime.WebObjectActivator IsNot Nothing) Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                ctrl = New TextBox()
            End If
            Me.txtFromDate = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtFromDate"
            ' TextBoxMode.Date renders an HTML date input. Browsers submit its value in yyyy-mm-dd
            ' form, whatever the display culture, so any code that parses txtFromDate must accept
            ' that form.
            ctrl.TextMode = TextBoxMode.[Date]
            ctrl.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1086, 85, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControl__control6() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("</div>" & vbLf & "            <div><label for=""txtToDate"">To date</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1171, 62, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControltxtToDate() As TextBox
            Dim ctrl As TextBox
            If (HttpRuntime.WebObjectActivator IsNot Nothing) Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                ctrl = New TextBox()
            End If
            Me.txtToDate = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtToDate"
            ' This is the same date input as txtFromDate. Nothing here requires the to date to be
            ' on or after the from date.
            ctrl.TextMode = TextBoxMode.[Date]
            ctrl.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1233, 83, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControl__control7() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("</div>" & vbLf & "            <div><label for=""ddlSalesPerson"">Salesman</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1316, 68, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControlddlSalesPerson() As DropDownList
            Dim ctrl As DropDownList
            If (HttpRuntime.WebObjectActivator IsNot Nothing) Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(DropDownList)), DropDownList)
            Else
                ctrl = New DropDownList()
            End If
            ' Only the ID and style are set here. The salesman list is created empty, like the
            ' other drop-down lists on this page.
            Me.ddlSalesPerson = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ddlSalesPerson"
            ctrl.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1384, 77, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControl__control8() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("</div>" & vbLf & "            <div><label for=""txtPaymentDate"">Payment date</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1461, 72, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControltxtPaymentDate() As TextBox
            Dim ctrl As TextBox
            If (HttpRuntime.WebObjectActivator IsNot Nothing) Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                ctrl = New TextBox()
            End If
            Me.txtPaymentDate = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtPaymentDate"
            ' This is another date input, separate from the period range, for the date the payment
            ' is posted on.
            ctrl.TextMode = TextBoxMode.[Date]
            ctrl.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1533, 88, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControl__control9() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("</div>" & vbLf & "            <div><label for=""ddlPaidFromCategory"">Paid from category</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1621, 83, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControlddlPaidFromCategory() As DropDownList
            Dim ctrl As DropDownList
            If (HttpRuntime.WebObjectActivator IsNot Nothing) Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(DropDownList)), DropDownList)
            Else
                ctrl = New DropDownList()
            End If
            Me.ddlPaidFromCategory = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ddlPaidFromCategory"
            ctrl.CssClass = "text-input"
            ' This is the only control on the page with AutoPostBack set. Changing the category
            ' posts the form back at once, before either button is pressed, and
            ' MaintainScrollPositionOnPostBack keeps the scroll position across that post.
            ctrl.AutoPostBack = True
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1704, 102, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControl__control10() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("</div>" & vbLf & "            <div><label for=""ddlPaidFromAccount"">Paid from account</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1806, 81, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControlddlPaidFromAccount() As DropDownList
            Dim ctrl As DropDownList
            If (HttpRuntime.WebObjectActivator IsNot Nothing) Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(DropDownList)), DropDownList)
            Else
                ctrl = New DropDownList()
            End If
            Me.ddlPaidFromAccount = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ddlPaidFromAccount"
            ctrl.CssClass = "text-input"
            ' No AutoPostBack is set here, so a change to the account list is sent only with the
            ' next button post.
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1887, 81, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControl__control11() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl("</div>" & vbLf & "            <div><label for=""txtRemarks"">Remarks</label>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1968, 63, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControltxtRemarks() As TextBox
            Dim ctrl As TextBox
            If (HttpRuntime.WebObjectActivator IsNot Nothing) Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                ctrl = New TextBox()
            End If
            Me.txtRemarks = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtRemarks"
            ctrl.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2031, 68, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControl__control12() As LiteralControl
            ' Opens the action container that holds both buttons. It stays open until the literal
            ' built in __BuildControl__control14.
            Dim literal As LiteralControl = New LiteralControl("</div>" & vbLf & "            <div class=""align-end filter-action-inline"">" & vbLf & "                ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2099, 80, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControlbtnLoad() As Button
            Dim ctrl As Button
            If (HttpRuntime.WebObjectActivator IsNot Nothing) Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                ctrl = New Button()
            End If
            Me.btnLoad = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnLoad"
            ' No click handler is attached in this class; it must be bound explicitly in
            ' BonusVoucherPage, because automatic event wiring is off.
            ctrl.Text = "Load Payable"
            ctrl.CssClass = "button button-secondary button-inline"
            ' Clicking Load skips page validation, so the grid can be loaded even when other
            ' inputs would fail validators. Post Selected keeps the default of True.
            ctrl.CausesValidation = False
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2179, 136, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControl__control13() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl(vbLf & "                ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2315, 17, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControlbtnPostSelected() As Button
            Dim ctrl As Button
            If (HttpRuntime.WebObjectActivator IsNot Nothing) Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                ctrl = New Button()
            End If
            Me.btnPostSelected = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnPostSelected"
            ctrl.Text = "Post Selected"
            ' CausesValidation keeps its default of True, so any validators on the page must pass
            ' before the post handler sees Page.IsValid as True.
            ctrl.CssClass = "button button-primary button-inline"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2332, 118, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControl__control14() As LiteralControl
            ' Closes the action container and the filter grid, then opens the grid wrapper, which
            ' the footer literal closes after the GridView.
            Dim literal As LiteralControl = New LiteralControl(vbLf & "            </div>" & vbLf & "        </div>" & vbLf & "        <div class=""history-grid-shell"">" & vbLf & "            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2450, 88, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControl__control18() As CheckBox
            Dim ctrl As CheckBox
            If (HttpRuntime.WebObjectActivator IsNot Nothing) Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(CheckBox)), CheckBox)
            Else
                ctrl = New CheckBox()
            End If
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ' Every row uses the same ID. The rendered IDs stay unique because each GridViewRow is
            ' a naming container.
            ctrl.ID = "chkPost"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2863, 44, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Sub __BuildControl__control17(ByVal __ctrl As Control)
            Dim checkBox As CheckBox = Me.__BuildControl__control18()
            Dim parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            ' The checkbox is the only child of the Post cell, with no whitespace literals around
            ' it.
            parser.AddParsedSubObject(checkBox)
        End Sub

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControl__control16() As TemplateField
            Dim field As TemplateField = New TemplateField()
            ' The template builder is called once for each row the grid creates. Passing Nothing
            ' as the extractor means no two-way bound values are read back from this template.
            field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control17), Nothing)
            field.HeaderText = "Post"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControl__control19() As BoundField
            Dim field As BoundField = New BoundField()
            ' The data source rows must expose a SalesPersonName field. Because columns are not
            ' generated automatically, fields that no column names are not displayed.
            field.DataField = "SalesPersonName"
            field.HeaderText = "Salesman"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControl__control20() As BoundField
            Dim field As BoundField = New BoundField()
            field.DataField = "GrossBonus"
            field.HeaderText = "Gross"
            ' N2 groups digits and keeps two decimals in the current culture. Under en-US, for
            ' example, 1234.5 shows as 1,234.50 and 1234.567 as 1,234.57.
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControl__control21() As BoundField
            Dim field As BoundField = New BoundField()
            field.DataField = "ReturnDeduction"
            field.HeaderText = "Deduction"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControl__control22() As BoundField
            Dim field As BoundField = New BoundField()
            ' Net is displayed as supplied by the data source. This column does not compute it
            ' from Gross and Deduction.
            field.DataField = "NetBonus"
            field.HeaderText = "Net"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControl__control23() As BoundField
            Dim field As BoundField = New BoundField()
            field.DataField = "PaidAmount"
            field.HeaderText = "Paid"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControl__control24() As BoundField
            Dim field As BoundField = New BoundField()
            ' The same PendingAmount field also seeds the Pay Now box, but with a different format
            ' (see __DataBinding__control32), so the two show different text for one value.
            field.DataField = "PendingAmount"
            field.HeaderText = "Pending"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControl__control27() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl(vbLf & "                            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3696, 29, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControl__control28() As HiddenField
            Dim ctrl As HiddenField
            If (HttpRuntime.WebObjectActivator IsNot Nothing) Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HiddenField)), HiddenField)
            Else
                ctrl = New HiddenField()
            End If
            ctrl.TemplateControl = Me
            ctrl.ID = "hfCalculationId"
            ' The handler runs when the row's DataBind raises DataBinding, which is after the
            ' template has built the control, so the value exists only on bound rows. On a
            ' postback the value comes back from the submitted form field instead.
            AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control28
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3725, 92, False})
            Return ctrl
        End Function

        Public Sub __DataBinding__control28(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim target As HiddenField = CType(sender, HiddenField)
            Dim container As IDataItemContainer = CType(target.BindingContainer, IDataItemContainer)
            ' Page.Eval reads from the data item currently being bound, which during row binding
            ' is that row's item. Convert.ToString turns the value into text in the current
            ' culture so that it can be stored in the hidden field.
            target.Value = System.Convert.ToString(Me.Eval("CalculationId"), System.Globalization.CultureInfo.CurrentCulture)
        End Sub

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControl__control29() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl(vbLf & "                            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3817, 29, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControl__control30() As HiddenField
            Dim ctrl As HiddenField
            If (HttpRuntime.WebObjectActivator IsNot Nothing) Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HiddenField)), HiddenField)
            Else
                ctrl = New HiddenField()
            End If
            ctrl.TemplateControl = Me
            ctrl.ID = "hfSalesPersonId"
            AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control30
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3846, 92, False})
            Return ctrl
        End Function

        Public Sub __DataBinding__control30(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim target As HiddenField = CType(sender, HiddenField)
            Dim container As IDataItemContainer = CType(target.BindingContainer, IDataItemContainer)
            ' The salesman id travels with the row as a hidden field, so code reading a row can
            ' match it to a salesman without relying on the displayed SalesPersonName.
            target.Value = System.Convert.ToString(Me.Eval("SalesPersonId"), System.Globalization.CultureInfo.CurrentCulture)
        End Sub

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControl__control31() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl(vbLf & "                            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3938, 29, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControl__control32() As TextBox
            Dim ctrl As TextBox
            If (HttpRuntime.WebObjectActivator IsNot Nothing) Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                ctrl = New TextBox()
            End If
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtPayAmount"
            ' This box has no TextMode set, so it is a plain text input. Whatever the user types
            ' is submitted as text and has to be parsed before it can be used as an amount.
            ctrl.CssClass = "text-input grid-input-qty"
            AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control32
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3967, 133, False})
            Return ctrl
        End Function

        Public Sub __DataBinding__control32(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim target As TextBox = CType(sender, TextBox)
            Dim container As IDataItemContainer = CType(target.BindingContainer, IDataItemContainer)
            ' The format 0.00 uses no group separator, so the box holds text that can be parsed
            ' back as a number. For example, a pending amount of 1234.5 gives 1234.50 here, but
            ' 1,234.50 in the Pending column; the decimal mark still follows the current culture.
            target.Text = System.Convert.ToString(Me.Eval("PendingAmount", "{0:0.00}"), System.Globalization.CultureInfo.CurrentCulture)
        End Sub

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControl__control33() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl(vbLf & "                        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4100, 25, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Sub __BuildControl__control26(ByVal __ctrl As Control)
            ' This is the build method for one Pay Now cell. Its children are added in markup
            ' order: whitespace, hfCalculationId, whitespace, hfSalesPersonId, whitespace,
            ' txtPayAmount, whitespace.
            Dim literal1 As LiteralControl = Me.__BuildControl__control27()
            Dim hfCalculationId As HiddenField
            Dim literal2 As LiteralControl
            Dim hfSalesPersonId As HiddenField
            Dim literal3 As LiteralControl
            Dim txtPayAmount As TextBox
            Dim literal4 As LiteralControl
            Dim parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            parser.AddParsedSubObject(literal1)
            ' Each row gets fresh instances with fixed IDs. Code that reads a row therefore finds
            ' these controls by ID within that row's naming container.
            hfCalculationId = Me.__BuildControl__control28()
            parser.AddParsedSubObject(hfCalculationId)
            literal2 = Me.__BuildControl__control29()
            parser.AddParsedSubObject(literal2)
            hfSalesPersonId = Me.__BuildControl__control30()
            parser.AddParsedSubObject(hfSalesPersonId)
            literal3 = Me.__BuildControl__control31()
            parser.AddParsedSubObject(literal3)
            txtPayAmount = Me.__BuildControl__control32()
            parser.AddParsedSubObject(txtPayAmount)
            literal4 = Me.__BuildControl__control33()
            parser.AddParsedSubObject(literal4)
        End Sub

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControl__control25() As TemplateField
            Dim field As TemplateField = New TemplateField()
            ' Like the Post column, this template is built once for each row, and Nothing means no
            ' two-way values are extracted.
            field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control26), Nothing)
            field.HeaderText = "Pay Now"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Sub __BuildControl__control15(ByVal __ctrl As DataControlFieldCollection)
            ' The order in which columns are added fixes the cell indexes: 0 Post, 1 Salesman, 2
            ' Gross, 3 Deduction, 4 Net, 5 Paid, 6 Pending, 7 Pay Now. Any code that reads
            ' row.Cells by index depends on this order.
            Dim postField As TemplateField = Me.__BuildControl__control16()
            __ctrl.Add(postField)
            Dim salesmanField As BoundField = Me.__BuildControl__control19()
            __ctrl.Add(salesmanField)
            Dim grossField As BoundField = Me.__BuildControl__control20()
            __ctrl.Add(grossField)
            Dim deductionField As BoundField = Me.__BuildControl__control21()
            __ctrl.Add(deductionField)
            Dim netField As BoundField = Me.__BuildControl__control22()
            __ctrl.Add(netField)
            Dim paidField As BoundField = Me.__BuildControl__control23()
            __ctrl.Add(paidField)
            Dim pendingField As BoundField = Me.__BuildControl__control24()
            __ctrl.Add(pendingField)
            Dim payNowField As TemplateField = Me.__BuildControl__control25()
            __ctrl.Add(payNowField)
        End Sub

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControlgvBonusVoucher() As GridView
            Dim ctrl As GridView
            If (HttpRuntime.WebObjectActivator IsNot Nothing) Then
                ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(GridView)), GridView)
            Else
                ctrl = New GridView()
            End If
            Me.gvBonusVoucher = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "gvBonusVoucher"
            ' With automatic column generation off, only the eight columns defined above are
            ' rendered, whatever other fields the bound data contains.
            ctrl.AutoGenerateColumns = False
            ctrl.CssClass = "data-grid history-grid compact-grid"
            ctrl.GridLines = GridLines.None
            ' This text is rendered in place of the rows only when the grid is bound to a source
            ' that has no rows.
            ctrl.EmptyDataText = "Run bonus calculation first for this period."
            ' The columns are added while the grid is being built, before it joins the container,
            ' so they exist by the time any data binding happens.
            Me.__BuildControl__control15(ctrl.Columns)
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2538, 1698, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControl__control34() As LiteralControl
            ' Closes the grid wrapper opened in __BuildControl__control14 and the section opened
            ' in __BuildControl__control3, which completes the markup.
            Dim literal As LiteralControl = New LiteralControl(vbLf & "        </div>" & vbLf & "    </section>" & vbLf)
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4236, 31, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Sub __BuildControlBonusVoucherMain(ByVal __ctrl As Control)
            Dim headerLiteral As LiteralControl = Me.__BuildControl__control3()
            Dim salesPersonList As DropDownList
            Dim paymentDateLiteral As LiteralControl
            Dim paymentDateBox As TextBox
            Dim categoryLiteral As LiteralControl
            Dim categoryList As DropDownList
            Dim accountLiteral As LiteralControl
            Dim accountList As DropDownList
            Dim remarksLiteral As LiteralControl
            Dim remarksBox As TextBox
            Dim actionsLiteral As LiteralControl
            Dim messageLabel As Label
            Dim loadButton As Button
            Dim buttonSpacerLiteral As LiteralControl
            Dim postButton As Button
            Dim gridShellLiteral As LiteralControl
            Dim voucherGrid As GridView
            Dim footerLiteral As LiteralControl, periodTypeLiteral As LiteralControl
            Dim periodTypeList As DropDownList
            Dim fromDateLiteral As LiteralControl
            Dim fromDateBox As TextBox
            Dim toDateLiteral As LiteralControl
            Dim toDateBox As TextBox
            Dim salesPersonLiteral As LiteralControl
            Dim parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            parser.AddParsedSubObject(headerLiteral)
            ' The declarations above do not follow output order. The AddParsedSubObject calls fix
            ' the order, so the message label renders directly after the header and before the
            ' filter grid.
            messageLabel = Me.__BuildControllblMessage()
            parser.AddParsedSubObject(messageLabel)
            periodTypeLiteral = Me.__BuildControl__control4()
            parser.AddParsedSubObject(periodTypeLiteral)
            periodTypeList = Me.__BuildControlddlPeriodType()
            parser.AddParsedSubObject(periodTypeList)
            fromDateLiteral = Me.__BuildControl__control5()
            parser.AddParsedSubObject(fromDateLiteral)
            fromDateBox = Me.__BuildControltxtFromDate()
            parser.AddParsedSubObject(fromDateBox)
            toDateLiteral = Me.__BuildControl__control6()
            parser.AddParsedSubObject(toDateLiteral)
            toDateBox = Me.__BuildControltxtToDate()
            parser.AddParsedSubObject(toDateBox)
            salesPersonLiteral = Me.__BuildControl__control7()
            parser.AddParsedSubObject(salesPersonLiteral)
            salesPersonList = Me.__BuildControlddlSalesPerson()
            parser.AddParsedSubObject(salesPersonList)
            paymentDateLiteral = Me.__BuildControl__control8()
            parser.AddParsedSubObject(paymentDateLiteral)
            paymentDateBox = Me.__BuildControltxtPaymentDate()
            parser.AddParsedSubObject(paymentDateBox)
            categoryLiteral = Me.__BuildControl__control9()
            parser.AddParsedSubObject(categoryLiteral)
            ' The category and account lists are added next to each other, which keeps the
            ' auto-posting category list directly in front of the account list it is paired with.
            categoryList = Me.__BuildControlddlPaidFromCategory()
            parser.AddParsedSubObject(categoryList)
            accountLiteral = Me.__BuildControl__control10()
            parser.AddParsedSubObject(accountLiteral)
            accountList = Me.__BuildControlddlPaidFromAccount()
            parser.AddParsedSubObject(accountList)
            remarksLiteral = Me.__BuildControl__control11()
            parser.AddParsedSubObject(remarksLiteral)
            remarksBox = Me.__BuildControltxtRemarks()
            parser.AddParsedSubObject(remarksBox)
            actionsLiteral = Me.__BuildControl__control12()
            parser.AddParsedSubObject(actionsLiteral)
            loadButton = Me.__BuildControlbtnLoad()
            parser.AddParsedSubObject(loadButton)
            buttonSpacerLiteral = Me.__BuildControl__control13()
            parser.AddParsedSubObject(buttonSpacerLiteral)
            postButton = Me.__BuildControlbtnPostSelected()
            parser.AddParsedSubObject(postButton)
            gridShellLiteral = Me.__BuildControl__control14()
            parser.AddParsedSubObject(gridShellLiteral)
            ' The grid is added after both buttons and inside the wrapper opened by the literal
            ' just before it.
            voucherGrid = Me.__BuildControlgvBonusVoucher()
            parser.AddParsedSubObject(voucherGrid)
            footerLiteral = Me.__BuildControl__control34()
            parser.AddParsedSubObject(footerLiteral)
        End Sub

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Sub __BuildControlTree(ByVal __ctrl As bonusvoucher_aspx)
            ' These values are set during FrameworkInitialize, which comes before PreInit, so a
            ' base-class PreInit handler can still change MasterPageFile.
            __ctrl.Title = "Bonus Voucher"
            __ctrl.MasterPageFile = "~/MasterPages/Site.master"
            ' This keeps the scroll position across every postback, including the immediate one
            ' from ddlPaidFromCategory.
            __ctrl.MaintainScrollPositionOnPostBack = True
            ' The page's culture setup runs here, before any content template is registered or
            ' instantiated.
            Me.InitializeCulture()
            ' The names passed here must match the ContentPlaceHolder IDs in Site.master, because
            ' the master page instantiates each template into the placeholder with the same name.
            Me.AddContentTemplate("TitleContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlBonusVoucherTitle)))
            Me.AddContentTemplate("MainContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlBonusVoucherMain)))
            Dim parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            ' These two newline literals are the only direct children added to the page itself.
            ' All visible content comes through the two content templates.
            parser.AddParsedSubObject(New LiteralControl(vbLf))
            parser.AddParsedSubObject(New LiteralControl(vbLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Protected Overrides Sub FrameworkInitialize()
            ' The base initialisation runs first, then the control tree is built, and only after
            ' that are the shared dependencies attached to this instance.
            MyBase.FrameworkInitialize()
            Me.__BuildControlTree(Me)
            Me.AddWrappedFileDependencies(bonusvoucher_aspx.__fileDependencies)
            ' This turns on request validation for the form, query string and cookies, and the
            ' check runs when those collections are first read. Input such as markup typed into
            ' txtRemarks is therefore rejected when the form is read.
            Me.Request.ValidateInput()
        End Sub

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Public Overrides Function GetTypeHashCode() As Integer
            ' Returns a fixed value that is the same for every instance of this page type.
            Return -1945629423
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            ' This override only passes the request on to the base implementation, which runs the
            ' whole page lifecycle, starting with FrameworkInitialize above.
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
