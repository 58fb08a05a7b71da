' Builds and renders a printable sales invoice page as an ASP.NET Web Forms control tree on top of
' the printSalesInvoice base page. FrameworkInitialize calls __BuildControlTree, which adds five
' children in order: the doctype literal, the head, the body literal, the server form and the
' closing literal. Each __BuildControl function creates one control, sets its declared properties,
' attaches its children and returns it to its parent. Server controls are also stored in inherited
' fields such as lblCustomer and gvPrintLines, which gives the base class typed access to them.
' Invoice lines come from data binding the GridView, whose Product template reads ProductName and
' Barcode for each row, and each control creation is reported to an optional tracing helper that
' does nothing when its assembly cannot be loaded.
Imports System.Globalization
Imports System.Reflection
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
''' <summary>
''' Concrete page class the runtime instantiates for printSalesInvoice.aspx. It inherits the
''' printSalesInvoice base page and adds the control tree, the custom head rendering and the tracing
''' hooks.
''' </summary>
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class printsalesinvoice_aspx
    Inherits Global.printSalesInvoice

    ''' <summary>
    ''' Shared by all instances of the page type. The first constructor sets it to True, so the
    ''' dependency list is built only once per application domain.
    ''' </summary>
    Private Shared __initialized As Boolean
    Private Shared __stringResource As Object
    ''' <summary>
    ''' Holds the wrapped dependency list that the constructor builds from the .aspx and .vb paths.
    ''' FrameworkInitialize passes it to AddWrappedFileDependencies on every request.
    ''' </summary>
    Private Shared __fileDependencies As Object
    ''' <summary>
    ''' The three helper MethodInfo fields are resolved once, in declaration order, when the type is
    ''' first initialized. Each one is Nothing when the tracing helper type cannot be loaded or has
    ''' no public method of that name, and every wrapper below checks for Nothing before invoking.
    ''' </summary>
    Private Shared __PageInspector_SetTraceDataMethod As MethodInfo = __PageInspector_LoadHelper("SetTraceData")
    Private Shared __PageInspector_BeginRenderTracingMethod As MethodInfo = __PageInspector_LoadHelper("BeginRenderTracing")
    Private Shared __PageInspector_EndRenderTracingMethod As MethodInfo = __PageInspector_LoadHelper("EndRenderTracing")

    <DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        ' Runs for each new page instance. The app-relative path is what the page uses to resolve
        ' ~ and relative URLs, such as the favicon URL written in __Render__control3.
        Me.AppRelativeVirtualPath = "~/printSalesInvoice.aspx"
        If Not __initialized Then
            ' Declares two entries, at indices 0 and 1: Dim x(1) sets an upper bound of 1, not a
            ' length of 1.
            Dim dependencies(1) As String
            dependencies(0) = "~/printSalesInvoice.aspx"
            dependencies(1) = "~/printSalesInvoice.aspx.vb"
            ' Packages the virtual paths into the form that AddWrappedFileDependencies accepts
            ' later, in FrameworkInitialize.
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            ' The flag is set only after __fileDependencies has been assigned, so the list is
            ' already in place when the guard stops later instances from rebuilding it.
            __initialized = True
        End If
        ' ScriptTimeout is in seconds, so 30000000 allows about 347 days (30000000 / 86400 ≈
        ' 347.2) before ASP.NET ends the request. The value is reapplied on every new page
        ' instance.
        Me.Server.ScriptTimeout = 30000000
    End Sub

    ''' <summary>
    ''' Returning False turns off automatic wiring of handlers named like Page_Load. Page events
    ''' then run only when handlers are attached explicitly, for example with Handles clauses.
    ''' </summary>
    Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
        Get
            Return False
        End Get
    End Property

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control2() As LiteralControl
        ' First child of the page: two blank lines, then the doctype and the opening html tag. The
        ' matching closing tag is written by __BuildControl__control57, the last child.
        Dim built As New LiteralControl(vbLf & vbLf & "<!DOCTYPE html>" & vbLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbLf)
        ' Reports the new control to the tracing helper, passing the argument array through
        ' unchanged. When no helper method was found, the call does nothing.
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 115, 62, True})
        Return built
    End Function

    ''' <summary>
    ''' Looks up the helper type by its assembly-qualified name with throwOnError False, so a
    ''' missing assembly yields Nothing instead of an exception. When the type is present, GetMethod
    ''' returns the public method of that name, or Nothing if there is none.
    ''' </summary>
    Private Shared Function __PageInspector_LoadHelper(ByVal helperName As String) As MethodInfo
        Dim helperType As Type = Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=17.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
        If helperType IsNot Nothing Then
            Return helperType.GetMethod(helperName)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Each trace wrapper invokes its helper as a static method, with Nothing as the target and the
    ''' caller's argument array. It skips the call when the MethodInfo is Nothing, so pages run
    ''' normally when the helper is absent.
    ''' </summary>
    Private Sub __PageInspector_SetTraceData(ByVal parameters As Object())
        If __PageInspector_SetTraceDataMethod IsNot Nothing Then
            __PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
        End If
    End Sub

    ''' <summary>
    ''' Called with the writer and tracing arguments just before a chunk of head markup is written
    ''' directly.
    ''' </summary>
    Private Sub __PageInspector_BeginRenderTracing(ByVal parameters As Object())
        If __PageInspector_BeginRenderTracingMethod IsNot Nothing Then
            __PageInspector_BeginRenderTracingMethod.Invoke(Nothing, parameters)
        End If
    End Sub

    ''' <summary>
    ''' Paired with __PageInspector_BeginRenderTracing around each direct write in
    ''' __Render__control3.
    ''' </summary>
    Private Sub __PageInspector_EndRenderTracing(ByVal parameters As Object())
        If __PageInspector_EndRenderTracingMethod IsNot Nothing Then
            __PageInspector_EndRenderTracingMethod.Invoke(Nothing, parameters)
        End If
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control4() As HtmlMeta
        ' When an application-wide WebObjectActivator is registered, controls are obtained from it
        ' so dependency injection can supply them; otherwise they are constructed directly. Every
        ' server control below repeats this same choice.
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim built As HtmlMeta
        If activator IsNot Nothing Then
            ' The activator must return an HtmlMeta here. CType passes Nothing through unchanged,
            ' and the SetAttribute call that follows needs a real instance.
            built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HtmlMeta)), HtmlMeta)
        Else
            built = New HtmlMeta()
        End If
        ' Sets charset through IAttributeAccessor as a plain attribute, and HtmlMeta writes it out
        ' with its other attributes.
        CType(built, IAttributeAccessor).SetAttribute("charset", "utf-8")
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 203, 24, False})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control6() As LiteralControl
        ' The title text is a child literal of the HtmlTitle rather than a property value, so it
        ' renders as the content of the title element.
        Dim built As New LiteralControl("Sales Invoice Print")
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 239, 19, True})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control5() As HtmlTitle
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim built As HtmlTitle
        If activator IsNot Nothing Then
            built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HtmlTitle)), HtmlTitle)
        Else
            built = New HtmlTitle()
        End If
        Dim accessor As IParserAccessor = built
        ' The title control is created with its text child already attached, before it is returned
        ' to the head.
        accessor.AddParsedSubObject(Me.__BuildControl__control6())
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 232, 34, False})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control3() As HtmlHead
        ' HtmlHead gives the page its Header. Its first two children must remain the meta (index
        ' 0) and the title (index 1), because __Render__control3 renders them by index.
        Dim built As New HtmlHead("head")
        Dim accessor As IParserAccessor = built
        accessor.AddParsedSubObject(Me.__BuildControl__control4())
        accessor.AddParsedSubObject(Me.__BuildControl__control5())
        ' Once a render delegate is set, the head's children are no longer rendered automatically.
        ' __Render__control3 alone decides what is written and in what order.
        built.SetRenderMethodDelegate(New RenderMethod(AddressOf __Render__control3))
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 177, 21, False})
        Return built
    End Function

    ''' <summary>
    ''' Writes the head in a fixed order: meta, title, then a favicon link.
    ''' </summary>
    Private Sub __Render__control3(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        ' Index 0 is the charset meta and index 1 the title, matching the order used in
        ' __BuildControl__control3. Adding or reordering head children there without updating
        ' these indexes would drop or misplace them.
        parameterContainer.Controls(0).RenderControl(__w)
        parameterContainer.Controls(1).RenderControl(__w)
        ' Each direct write below is bracketed by begin and end tracing calls that carry the page
        ' path and a pair of numbers. Without the helper these calls do nothing, and only the
        ' markup itself is written.
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/printSalesInvoice.aspx", 266, 48, True})
        __w.Write(vbLf & "    <link rel=""icon"" type=""image/x-icon"" href=""")
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/printSalesInvoice.aspx", 314, 44, False})
        ' ResolveClientUrl turns the ~ path into a URL relative to the current request. For a
        ' request to /printSalesInvoice.aspx in an application at the site root, it yields
        ' Content/fav.ico.
        __w.Write(Me.ResolveClientUrl("~/Content/fav.ico"))
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/printSalesInvoice.aspx", 358, 4171, True})
        ' Closes the href attribute and the link tag that were opened two writes earlier.
        __w.Write(""" />")
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/printSalesInvoice.aspx", 4529, 7, False})
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control7() As LiteralControl
        ' Opens the body. It sits between the head and the server form in __BuildControlTree, so
        ' the form renders inside it.
        Dim built As New LiteralControl(vbLf & "<body>" & vbLf & "    ")
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 4536, 12, True})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control8() As LiteralControl
        ' Opens the print-shell div that wraps all invoice content. The div is closed by
        ' __BuildControl__control56, near the end of the form.
        Dim built As New LiteralControl(vbLf & "        <div class=""print-shell"">" & vbLf & "            ")
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 4580, 47, True})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control9() As LiteralControl
        Dim built As New LiteralControl(vbLf & "                ")
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 4699, 17, True})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlimgLogo() As Image
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim built As Image
        If activator IsNot Nothing Then
            built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Image)), Image)
        Else
            built = New Image()
        End If
        ' Publishes this instance through the inherited imgLogo field, so the field refers to this
        ' control for the rest of the request.
        imgLogo = built
        ' The style sheet theme skin is applied before the ID and other declared properties, so
        ' values set in markup override values from the skin.
        built.ApplyStyleSheetSkin(Me)
        built.ID = "imgLogo"
        ' Only the alternate text is declared here. ImageUrl must be assigned before rendering for
        ' the img element to carry a source.
        built.AlternateText = "Branch logo"
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 4716, 69, False})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control10() As LiteralControl
        ' Opens the text block and the h2 that lblBranchName renders into.
        ' __BuildControl__control11 closes the h2.
        Dim built As New LiteralControl(vbLf & "                <div>" & vbLf & "                    <h2>")
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 4785, 47, True})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblBranchName() As Label
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim built As Label
        If activator IsNot Nothing Then
            built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
        Else
            built = New Label()
        End If
        ' Like every Label in this page, it starts with no Text, so it renders an empty span until
        ' its Text is assigned.
        lblBranchName = built
        built.ApplyStyleSheetSkin(Me)
        built.ID = "lblBranchName"
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 4832, 47, False})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control11() As LiteralControl
        ' Closes the h2 and opens the address paragraph. Each following branch label is wrapped
        ' the same way, by the literal before it and the one after it.
        Dim built As New LiteralControl("</h2>" & vbLf & "                    <p>")
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 4879, 29, True})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblBranchAddress() As Label
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim built As Label
        If activator IsNot Nothing Then
            built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
        Else
            built = New Label()
        End If
        lblBranchAddress = built
        built.ApplyStyleSheetSkin(Me)
        built.ID = "lblBranchAddress"
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 4908, 50, False})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control12() As LiteralControl
        Dim built As New LiteralControl("</p>" & vbLf & "                    <p>")
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 4958, 28, True})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblBranchEmail() As Label
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim built As Label
        If activator IsNot Nothing Then
            built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
        Else
            built = New Label()
        End If
        lblBranchEmail = built
        built.ApplyStyleSheetSkin(Me)
        built.ID = "lblBranchEmail"
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 4986, 48, False})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control13() As LiteralControl
        Dim built As New LiteralControl("</p>" & vbLf & "                    <p>")
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 5034, 28, True})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblBranchContact() As Label
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim built As Label
        If activator IsNot Nothing Then
            built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
        Else
            built = New Label()
        End If
        lblBranchContact = built
        built.ApplyStyleSheetSkin(Me)
        built.ID = "lblBranchContact"
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 5062, 50, False})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control14() As LiteralControl
        ' Closes the last paragraph and the text block. The Panel closes its own div when it
        ' renders.
        Dim built As New LiteralControl("</p>" & vbLf & "                </div>" & vbLf & "            ")
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 5112, 40, True})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlpnlCompanyBrand() As Panel
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim built As Panel
        If activator IsNot Nothing Then
            built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Panel)), Panel)
        Else
            built = New Panel()
        End If
        ' Grouping the logo and the branch details in one Panel lets pnlCompanyBrand.Visible show
        ' or hide the whole brand block at once.
        pnlCompanyBrand = built
        built.ApplyStyleSheetSkin(Me)
        built.ID = "pnlCompanyBrand"
        ' CssClass renders as class="company-brand" on the div that the Panel emits.
        built.CssClass = "company-brand"
        Dim accessor As IParserAccessor = built
        ' Children are added in render order: whitespace, the logo, the h2 with the name, then the
        ' address, email and contact paragraphs. Each label is wrapped by the literal before it
        ' and the one after it.
        accessor.AddParsedSubObject(Me.__BuildControl__control9())
        accessor.AddParsedSubObject(Me.__BuildControlimgLogo())
        accessor.AddParsedSubObject(Me.__BuildControl__control10())
        accessor.AddParsedSubObject(Me.__BuildControllblBranchName())
        accessor.AddParsedSubObject(Me.__BuildControl__control11())
        accessor.AddParsedSubObject(Me.__BuildControllblBranchAddress())
        accessor.AddParsedSubObject(Me.__BuildControl__control12())
        accessor.AddParsedSubObject(Me.__BuildControllblBranchEmail())
        accessor.AddParsedSubObject(Me.__BuildControl__control13())
        accessor.AddParsedSubObject(Me.__BuildControllblBranchContact())
        accessor.AddParsedSubObject(Me.__BuildControl__control14())
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 4627, 537, False})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control15() As LiteralControl
        ' Opens the header, the meta list and the span for the invoice number. Each label below
        ' sits inside a span opened by the preceding literal and closed by the next one, so these
        ' literals and labels must stay adjacent and in order.
        Dim built As New LiteralControl(vbLf & "            <div class=""print-header"">" & vbLf & "                <div>" & vbLf & "                    <h1>Sales Invoice</h1>" & vbLf & "                    <div class=""print-meta"">" & vbLf & "                        <div><strong>Invoice #</strong><span>")
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 5164, 211, True})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblSerialId() As Label
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim built As Label
        If activator IsNot Nothing Then
            built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
        Else
            built = New Label()
        End If
        lblSerialId = built
        built.ApplyStyleSheetSkin(Me)
        built.ID = "lblSerialId"
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 5375, 45, False})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control16() As LiteralControl
        ' Closes the invoice-number row and opens the Date row. The same pattern repeats for the
        ' Customer and Mobile rows.
        Dim built As New LiteralControl("</span></div>" & vbLf & "                        <div><strong>Date</strong><span>")
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 5420, 70, True})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblInvoiceDate() As Label
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim built As Label
        If activator IsNot Nothing Then
            built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
        Else
            built = New Label()
        End If
        lblInvoiceDate = built
        built.ApplyStyleSheetSkin(Me)
        built.ID = "lblInvoiceDate"
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 5490, 48, False})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control17() As LiteralControl
        Dim built As New LiteralControl("</span></div>" & vbLf & "                        <div><strong>Customer</strong><span>")
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 5538, 74, True})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblCustomer() As Label
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim built As Label
        If activator IsNot Nothing Then
            built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
        Else
            built = New Label()
        End If
        lblCustomer = built
        built.ApplyStyleSheetSkin(Me)
        built.ID = "lblCustomer"
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 5612, 45, False})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control18() As LiteralControl
        Dim built As New LiteralControl("</span></div>" & vbLf & "                        <div><strong>Mobile</strong><span>")
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 5657, 72, True})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblMobile() As Label
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim built As Label
        If activator IsNot Nothing Then
            built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
        Else
            built = New Label()
        End If
        lblMobile = built
        built.ApplyStyleSheetSkin(Me)
        built.ID = "lblMobile"
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 5729, 43, False})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control19() As LiteralControl
        ' Closes the Mobile row, the meta block and the left header column, then opens the totals
        ' column with the Gross row.
        Dim built As New LiteralControl("</span></div>" & vbLf & "                    </div>" & vbLf & "                </div>" & vbLf & "                <div class=""print-totals"">" & vbLf & "                    <div><strong>Gross</strong><span>")
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 5772, 160, True})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblGrossTotal() As Label
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim built As Label
        If activator IsNot Nothing Then
            built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
        Else
            built = New Label()
        End If
        lblGrossTotal = built
        built.ApplyStyleSheetSkin(Me)
        built.ID = "lblGrossTotal"
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 5932, 47, False})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control20() As LiteralControl
        Dim built As New LiteralControl("</span></div>" & vbLf & "                    <div><strong>Discount</strong><span>")
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 5979, 70, True})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblDiscountTotal() As Label
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim built As Label
        If activator IsNot Nothing Then
            built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
        Else
            built = New Label()
        End If
        lblDiscountTotal = built
        built.ApplyStyleSheetSkin(Me)
        built.ID = "lblDiscountTotal"
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 6049, 50, False})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control21() As LiteralControl
        ' Closes the Discount row. The GST row that follows is a server control rather than a
        ' literal, so it can be hidden as a unit.
        Dim built As New LiteralControl("</span></div>" & vbLf & "                    ")
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 6099, 34, True})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control22() As LiteralControl
        ' Opens the caption element inside gstTotalRow. lblGstTitle renders within it, and
        ' __BuildControl__control23 closes it.
        Dim built As New LiteralControl("<strong>")
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 6170, 8, True})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblGstTitle() As Label
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim built As Label
        If activator IsNot Nothing Then
            built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
        Else
            built = New Label()
        End If
        lblGstTitle = built
        built.ApplyStyleSheetSkin(Me)
        built.ID = "lblGstTitle"
        ' Default caption. It stays GST unless Text is replaced before rendering.
        built.Text = "GST"
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 6178, 56, False})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control23() As LiteralControl
        Dim built As New LiteralControl("</strong><span>")
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 6234, 15, True})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblGstTotal() As Label
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim built As Label
        If activator IsNot Nothing Then
            built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
        Else
            built = New Label()
        End If
        lblGstTotal = built
        built.ApplyStyleSheetSkin(Me)
        built.ID = "lblGstTotal"
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 6249, 45, False})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control24() As LiteralControl
        Dim built As New LiteralControl("</span>")
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 6294, 7, True})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlgstTotalRow() As HtmlGenericControl
        ' A server-side div with an ID. Setting gstTotalRow.Visible to False removes the GST
        ' caption and amount together and leaves the other total rows intact.
        Dim built As New HtmlGenericControl("div")
        gstTotalRow = built
        built.ID = "gstTotalRow"
        Dim accessor As IParserAccessor = built
        accessor.AddParsedSubObject(Me.__BuildControl__control22())
        accessor.AddParsedSubObject(Me.__BuildControllblGstTitle())
        accessor.AddParsedSubObject(Me.__BuildControl__control23())
        accessor.AddParsedSubObject(Me.__BuildControllblGstTotal())
        ' The five children reproduce the <div><strong>caption</strong><span>amount</span></div>
        ' shape that the literal total rows use.
        accessor.AddParsedSubObject(Me.__BuildControl__control24())
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 6133, 174, False})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control25() As LiteralControl
        ' Begins with a newline instead of closing a span, because the row before it is the
        ' self-contained gstTotalRow div.
        Dim built As New LiteralControl(vbLf & "                    <div><strong>Total</strong><span>")
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 6307, 54, True})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblGrandTotal() As Label
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim built As Label
        If activator IsNot Nothing Then
            built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
        Else
            built = New Label()
        End If
        lblGrandTotal = built
        built.ApplyStyleSheetSkin(Me)
        built.ID = "lblGrandTotal"
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 6361, 47, False})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control26() As LiteralControl
        Dim built As New LiteralControl("</span></div>" & vbLf & "                    <div><strong>Cash</strong><span>")
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 6408, 66, True})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblCashReceived() As Label
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim built As Label
        If activator IsNot Nothing Then
            built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
        Else
            built = New Label()
        End If
        lblCashReceived = built
        built.ApplyStyleSheetSkin(Me)
        built.ID = "lblCashReceived"
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 6474, 49, False})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control27() As LiteralControl
        ' Opens the caption element for the balance row, whose text comes from lblBalanceCaption
        ' instead of fixed markup.
        Dim built As New LiteralControl("</span></div>" & vbLf & "                    <div><strong>")
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 6523, 47, True})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblBalanceCaption() As Label
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim built As Label
        If activator IsNot Nothing Then
            built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
        Else
            built = New Label()
        End If
        lblBalanceCaption = built
        built.ApplyStyleSheetSkin(Me)
        built.ID = "lblBalanceCaption"
        ' Default caption Change. Because it is a label, the row's caption can be replaced at run
        ' time.
        built.Text = "Change"
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 6570, 65, False})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control28() As LiteralControl
        Dim built As New LiteralControl("</strong><span>")
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 6635, 15, True})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblChangeReturned() As Label
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim built As Label
        If activator IsNot Nothing Then
            built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
        Else
            built = New Label()
        End If
        lblChangeReturned = built
        built.ApplyStyleSheetSkin(Me)
        built.ID = "lblChangeReturned"
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 6650, 51, False})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control29() As LiteralControl
        ' Closes the Change row, the totals column and the header block. The lines grid renders
        ' next.
        Dim built As New LiteralControl("</span></div>" & vbLf & "                </div>" & vbLf & "            </div>" & vbLf & vbLf & "            ")
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 6701, 69, True})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control33() As DataBoundLiteralControl
        ' Holds two static strings and one bound string, rendered as static 0, bound 0, then
        ' static 1. For a ProductName of "Tea 500g", the output is the product-cell opening div,
        ' <span class="print-product-name">Tea 500g</span>, then whitespace.
        Dim built As New DataBoundLiteralControl(2, 1)
        built.TemplateControl = Me
        built.SetStaticString(0, vbLf & "                            <div class=""print-product-cell"">" & vbLf & "                                <span class=""print-product-name"">")
        built.SetStaticString(1, "</span>" & vbLf & "                                ")
        ' The bound string is filled in when the row's data binding runs, not when the control is
        ' built. Until then only the static parts exist.
        AddHandler built.DataBinding, AddressOf __DataBind__control33
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 6988, 153, False})
        Return built
    End Function

    Public Sub __DataBind__control33(ByVal sender As Object, ByVal e As EventArgs)
        Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
        Dim container As IDataItemContainer = CType(target.BindingContainer, IDataItemContainer)
        ' Eval reads ProductName from the data item currently being bound, which inside the
        ' GridView template is the row's item. Convert.ToString turns Nothing or DBNull into an
        ' empty string, so a missing name renders an empty span.
        target.SetDataBoundString(0, Convert.ToString(Me.Eval("ProductName"), CultureInfo.CurrentCulture))
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control35() As DataBoundLiteralControl
        Dim built As New DataBoundLiteralControl(2, 1)
        ' The static parts put the "Barcode: " caption before the value and a newline after it.
        built.SetStaticString(0, vbLf & "                                    Barcode: ")
        built.SetStaticString(1, vbLf & "                                ")
        AddHandler built.DataBinding, AddressOf __DataBind__control35
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 7338, 68, False})
        Return built
    End Function

    Public Sub __DataBind__control35(ByVal sender As Object, ByVal e As EventArgs)
        Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
        Dim container As IDataItemContainer = CType(target.BindingContainer, IDataItemContainer)
        ' Same pattern as the product name, but reads the Barcode field of the current row.
        target.SetDataBoundString(0, Convert.ToString(Me.Eval("Barcode"), CultureInfo.CurrentCulture))
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control34() As Panel
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim built As Panel
        If activator IsNot Nothing Then
            built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Panel)), Panel)
        Else
            built = New Panel()
        End If
        ' The panel is created fresh inside each row's template, so every row has its own
        ' pnlBarcode. The row acts as the naming container that keeps the repeated ID distinct on
        ' the client.
        built.TemplateControl = Me
        built.ApplyStyleSheetSkin(Me)
        built.ID = "pnlBarcode"
        built.CssClass = "print-product-barcode"
        Dim accessor As IParserAccessor = built
        accessor.AddParsedSubObject(Me.__BuildControl__control35())
        ' Visibility is decided per row during data binding, after the barcode literal has already
        ' been added as a child.
        AddHandler built.DataBinding, AddressOf __DataBinding__control34
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 7181, 270, False})
        Return built
    End Function

    Public Sub __DataBinding__control34(ByVal sender As Object, ByVal e As EventArgs)
        Dim target As Panel = CType(sender, Panel)
        Dim container As IDataItemContainer = CType(target.BindingContainer, IDataItemContainer)
        ' Convert.ToString maps Nothing and DBNull to an empty string, so the panel and its
        ' Barcode caption are hidden when the value is missing, empty or only whitespace, such as
        ' "  ". Any non-blank barcode, such as "890123", keeps the panel visible.
        target.Visible = Not String.IsNullOrWhiteSpace(Convert.ToString(Me.Eval("Barcode")))
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control36() As LiteralControl
        ' Closes the print-product-cell div opened by the first static string of
        ' __BuildControl__control33.
        Dim built As New LiteralControl(vbLf & "                            </div>" & vbLf & "                        ")
        built.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 7451, 60, True})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control32(ByVal __ctrl As Control)
        ' The template body, run once per GridView row with the row's cell as __ctrl. It adds the
        ' name literal, the barcode panel and the closing literal, in that order.
        Dim accessor As IParserAccessor = __ctrl
        accessor.AddParsedSubObject(Me.__BuildControl__control33())
        accessor.AddParsedSubObject(Me.__BuildControl__control34())
        accessor.AddParsedSubObject(Me.__BuildControl__control36())
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control31() As TemplateField
        Dim built As New TemplateField()
        ' CompiledBindableTemplateBuilder runs __BuildControl__control32 for each row. The Nothing
        ' second argument means no values are extracted back from the template for two-way
        ' binding.
        built.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control32), Nothing)
        built.HeaderText = "Product"
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control38(ByVal __ctrl As TableItemStyle)
        __ctrl.CssClass = "batch-col"
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control39(ByVal __ctrl As TableItemStyle)
        __ctrl.CssClass = "batch-col"
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control37() As BoundField
        Dim built As New BoundField()
        built.DataField = "BatchNo"
        built.HeaderText = "Batch"
        ' Header and data cells get the same batch-col class, so one CSS rule can style or hide
        ' the whole Batch column. The Expiry column does the same with expiry-col.
        Me.__BuildControl__control38(built.HeaderStyle)
        Me.__BuildControl__control39(built.ItemStyle)
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control41(ByVal __ctrl As TableItemStyle)
        __ctrl.CssClass = "expiry-col"
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control42(ByVal __ctrl As TableItemStyle)
        __ctrl.CssClass = "expiry-col"
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control40() As BoundField
        Dim built As New BoundField()
        ' ExpiryDateText, QtyText and BonusQtyText are bound without a format string, so each cell
        ' shows the value's own text.
        built.DataField = "ExpiryDateText"
        built.HeaderText = "Expiry"
        Me.__BuildControl__control41(built.HeaderStyle)
        Me.__BuildControl__control42(built.ItemStyle)
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control43() As BoundField
        Dim built As New BoundField()
        built.DataField = "QtyText"
        built.HeaderText = "Qty"
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control44() As BoundField
        Dim built As New BoundField()
        built.DataField = "BonusQtyText"
        built.HeaderText = "Bonus"
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control45() As BoundField
        Dim built As New BoundField()
        built.DataField = "Rate"
        built.HeaderText = "Rate"
        ' {0:N2} formats a number with two decimals and group separators in the current culture;
        ' for example, 1234.5 becomes 1,234.50 under en-US. A value that is already a string is
        ' shown unchanged. DiscountPerUnit and Amount use the same format.
        built.DataFormatString = "{0:N2}"
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control46() As BoundField
        Dim built As New BoundField()
        built.DataField = "DiscountPerUnit"
        built.HeaderText = "Discount"
        built.DataFormatString = "{0:N2}"
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control47() As BoundField
        Dim built As New BoundField()
        built.DataField = "Amount"
        built.HeaderText = "Amount"
        built.DataFormatString = "{0:N2}"
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control30(ByVal __ctrl As DataControlFieldCollection)
        ' Columns render left to right in the order added: Product, Batch, Expiry, Qty, Bonus,
        ' Rate, Discount, Amount.
        __ctrl.Add(Me.__BuildControl__control31())
        __ctrl.Add(Me.__BuildControl__control37())
        __ctrl.Add(Me.__BuildControl__control40())
        __ctrl.Add(Me.__BuildControl__control43())
        __ctrl.Add(Me.__BuildControl__control44())
        __ctrl.Add(Me.__BuildControl__control45())
        __ctrl.Add(Me.__BuildControl__control46())
        __ctrl.Add(Me.__BuildControl__control47())
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlgvPrintLines() As GridView
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim built As GridView
        If activator IsNot Nothing Then
            built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(GridView)), GridView)
        Else
            built = New GridView()
        End If
        gvPrintLines = built
        built.ApplyStyleSheetSkin(Me)
        built.ID = "gvPrintLines"
        ' With AutoGenerateColumns False, only the eight declared columns appear, whatever extra
        ' fields the data source carries.
        built.AutoGenerateColumns = False
        ' GridLines.None turns off the table's built-in cell rules, so any borders come from CSS.
        built.GridLines = GridLines.None
        ' Columns are attached before the grid is returned, so they exist before any DataBind
        ' call. Rows are created only when the grid is bound.
        Me.__BuildControl__control30(built.Columns)
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 6770, 1808, False})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control48() As LiteralControl
        ' Opens the invoice-terms block that holds the two sales-terms labels.
        Dim built As New LiteralControl(vbLf & vbLf & "            <div class=""invoice-terms"">" & vbLf & "                ")
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 8578, 58, True})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblSalesTerms1() As Label
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim built As Label
        If activator IsNot Nothing Then
            built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
        Else
            built = New Label()
        End If
        lblSalesTerms1 = built
        built.ApplyStyleSheetSkin(Me)
        built.ID = "lblSalesTerms1"
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 8636, 48, False})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control49() As LiteralControl
        Dim built As New LiteralControl(vbLf & "                ")
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 8684, 17, True})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblSalesTerms2() As Label
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim built As Label
        If activator IsNot Nothing Then
            built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
        Else
            built = New Label()
        End If
        lblSalesTerms2 = built
        built.ApplyStyleSheetSkin(Me)
        built.ID = "lblSalesTerms2"
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 8701, 48, False})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control50() As LiteralControl
        ' Closes the terms block, adds the fixed footer text and opens the actions bar. The Back
        ' button only calls window.history.back() in the browser and never posts to the server.
        Dim built As New LiteralControl(vbLf & "            </div>" & vbLf & vbLf & "            <div class=""print-footer"">Powered by Contoso Software</div>" & vbLf & vbLf & "            <div class=""print-actions"">" & vbLf & "                <button type=""button"" class=""secondary"" onclick=""window.history.back();"">Back</button>" & vbLf & "                ")
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 8749, 256, True})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control51() As LiteralControl
        ' The link text is a child literal. HyperLink renders its child controls as its content
        ' when its Text is empty.
        Dim built As New LiteralControl("Send Email")
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 9089, 10, True})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllnkEmail() As HyperLink
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim built As HyperLink
        If activator IsNot Nothing Then
            built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HyperLink)), HyperLink)
        Else
            built = New HyperLink()
        End If
        lnkEmail = built
        built.ApplyStyleSheetSkin(Me)
        built.ID = "lnkEmail"
        built.CssClass = "button email"
        ' Hidden by default, and an invisible control renders nothing at all. The Send Email link
        ' appears only if Visible is set to True before rendering, and no NavigateUrl is declared
        ' here.
        built.Visible = False
        Dim accessor As IParserAccessor = built
        accessor.AddParsedSubObject(Me.__BuildControl__control51())
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 9005, 110, False})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control52() As LiteralControl
        Dim built As New LiteralControl(vbLf & "                ")
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 9115, 17, True})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control53() As LiteralControl
        Dim built As New LiteralControl("Send SMS")
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 9212, 8, True})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllnkSms() As HyperLink
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim built As HyperLink
        If activator IsNot Nothing Then
            built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HyperLink)), HyperLink)
        Else
            built = New HyperLink()
        End If
        lnkSms = built
        built.ApplyStyleSheetSkin(Me)
        built.ID = "lnkSms"
        built.CssClass = "button sms"
        ' Like lnkEmail, it starts hidden and has no declared target URL.
        built.Visible = False
        Dim accessor As IParserAccessor = built
        accessor.AddParsedSubObject(Me.__BuildControl__control53())
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 9132, 104, False})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control54() As LiteralControl
        Dim built As New LiteralControl(vbLf & "                ")
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 9236, 17, True})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control55() As LiteralControl
        Dim built As New LiteralControl("Send WhatsApp")
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 9359, 13, True})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllnkWhatsApp() As HyperLink
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim built As HyperLink
        If activator IsNot Nothing Then
            built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HyperLink)), HyperLink)
        Else
            built = New HyperLink()
        End If
        lnkWhatsApp = built
        built.ApplyStyleSheetSkin(Me)
        built.ID = "lnkWhatsApp"
        built.CssClass = "button whatsapp"
        ' Target _blank opens the link in a new browser tab or window. Like the other send links,
        ' it starts hidden.
        built.Target = "_blank"
        built.Visible = False
        Dim accessor As IParserAccessor = built
        accessor.AddParsedSubObject(Me.__BuildControl__control55())
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 9253, 135, False})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control56() As LiteralControl
        ' The Print button calls window.print() in the browser. The literal then closes the
        ' actions bar and the print-shell div opened in __BuildControl__control8.
        Dim built As New LiteralControl(vbLf & "                <button type=""button"" class=""primary"" onclick=""window.print();"">Print</button>" & vbLf & "            </div>" & vbLf & "        </div>" & vbLf & "    ")
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 9388, 134, True})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlform1() As HtmlForm
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim built As HtmlForm
        If activator IsNot Nothing Then
            built = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HtmlForm)), HtmlForm)
        Else
            built = New HtmlForm()
        End If
        ' Stored in the inherited form1 field, like the other named server controls.
        form1 = built
        built.ID = "form1"
        Dim accessor As IParserAccessor = built
        ' Children are added in render order, and the literals carry half-open tags. Every literal
        ' and label must keep its position relative to its neighbours, or the HTML nesting breaks.
        accessor.AddParsedSubObject(Me.__BuildControl__control8())
        accessor.AddParsedSubObject(Me.__BuildControlpnlCompanyBrand())
        accessor.AddParsedSubObject(Me.__BuildControl__control15())
        accessor.AddParsedSubObject(Me.__BuildControllblSerialId())
        accessor.AddParsedSubObject(Me.__BuildControl__control16())
        accessor.AddParsedSubObject(Me.__BuildControllblInvoiceDate())
        accessor.AddParsedSubObject(Me.__BuildControl__control17())
        accessor.AddParsedSubObject(Me.__BuildControllblCustomer())
        accessor.AddParsedSubObject(Me.__BuildControl__control18())
        accessor.AddParsedSubObject(Me.__BuildControllblMobile())
        accessor.AddParsedSubObject(Me.__BuildControl__control19())
        accessor.AddParsedSubObject(Me.__BuildControllblGrossTotal())
        accessor.AddParsedSubObject(Me.__BuildControl__control20())
        accessor.AddParsedSubObject(Me.__BuildControllblDiscountTotal())
        accessor.AddParsedSubObject(Me.__BuildControl__control21())
        accessor.AddParsedSubObject(Me.__BuildControlgstTotalRow())
        accessor.AddParsedSubObject(Me.__BuildControl__control25())
        accessor.AddParsedSubObject(Me.__BuildControllblGrandTotal())
        accessor.AddParsedSubObject(Me.__BuildControl__control26())
        accessor.AddParsedSubObject(Me.__BuildControllblCashReceived())
        accessor.AddParsedSubObject(Me.__BuildControl__control27())
        accessor.AddParsedSubObject(Me.__BuildControllblBalanceCaption())
        accessor.AddParsedSubObject(Me.__BuildControl__control28())
        accessor.AddParsedSubObject(Me.__BuildControllblChangeReturned())
        accessor.AddParsedSubObject(Me.__BuildControl__control29())
        ' The lines grid comes after the totals block in the markup, so the printed invoice shows
        ' the totals above the item table.
        accessor.AddParsedSubObject(Me.__BuildControlgvPrintLines())
        accessor.AddParsedSubObject(Me.__BuildControl__control48())
        accessor.AddParsedSubObject(Me.__BuildControllblSalesTerms1())
        accessor.AddParsedSubObject(Me.__BuildControl__control49())
        accessor.AddParsedSubObject(Me.__BuildControllblSalesTerms2())
        accessor.AddParsedSubObject(Me.__BuildControl__control50())
        accessor.AddParsedSubObject(Me.__BuildControllnkEmail())
        accessor.AddParsedSubObject(Me.__BuildControl__control52())
        accessor.AddParsedSubObject(Me.__BuildControllnkSms())
        accessor.AddParsedSubObject(Me.__BuildControl__control54())
        accessor.AddParsedSubObject(Me.__BuildControllnkWhatsApp())
        accessor.AddParsedSubObject(Me.__BuildControl__control56())
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 4548, 4981, False})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control57() As LiteralControl
        ' Closes the body and html elements. This last literal ends with CRLF, while the earlier
        ' literals use LF only.
        Dim built As New LiteralControl(vbLf & "</body>" & vbLf & "</html>" & vbCrLf)
        Me.__PageInspector_SetTraceData(New Object() {built, Nothing, 9529, 18, True})
        Return built
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As printsalesinvoice_aspx)
        ' Culture is initialized before any control is built, so later culture-dependent work,
        ' such as N2 formatting and Eval conversions with CurrentCulture, uses the configured
        ' culture.
        Me.InitializeCulture()
        Dim accessor As IParserAccessor = __ctrl
        ' Top-level order: the doctype and opening html tag, the head, the body opening, the
        ' server form, then the closing tags.
        accessor.AddParsedSubObject(Me.__BuildControl__control2())
        accessor.AddParsedSubObject(Me.__BuildControl__control3())
        accessor.AddParsedSubObject(Me.__BuildControl__control7())
        accessor.AddParsedSubObject(Me.__BuildControlform1())
        accessor.AddParsedSubObject(Me.__BuildControl__control57())
    End Sub

    ''' <summary>
    ''' Order matters here: base setup, then the control tree, then file
    ''' dependencies, then input validation.
    ''' </summary>
    <DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.__BuildControlTree(Me)
        ' Registers the .aspx and .vb paths held in __fileDependencies as file dependencies of the
        ' response.
        Me.AddWrappedFileDependencies(__fileDependencies)
        ' Turns on request validation: form, query string and cookie values that look like markup
        ' raise HttpRequestValidationException when they are read later in the request.
        Me.Request.ValidateInput()
    End Sub

    <DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        ' Returns a constant that is the same for every instance of this page type.
        Return 1313627353
    End Function

    <DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
        ' Delegates all request handling to the base Page implementation.
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
