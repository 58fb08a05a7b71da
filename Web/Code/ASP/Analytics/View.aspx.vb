' Builds the Analytics dashboard page. It points the page at Site.master and fills the master's
' TitleContent and MainContent placeholders from templates. MainContent holds header labels, a
' branch selector, date filters, an Apply button, and repeaters for trend bars, navigation links,
' metric cards, branch cards and nested panels. Each builder creates its control, through
' HttpRuntime.WebObjectActivator when one is registered, stores it in the matching page member,
' and attaches it to its parent in a fixed order. __RenderAnalyticsViewMain later reads those
' children back by index. Repeater templates turn each data item into HTML through
' DataBoundLiteralControl slots, and those slots are filled by Eval calls only while the item is
' being data-bound.
Imports System.Globalization
Imports System.Runtime.CompilerServices
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP
''' <summary>
''' Page type served for ~/Analytics/View.aspx. The members it assigns and wires, such as lblTitle,
''' rptPanels and rptPanels_ItemDataBound, are not declared in this class. They therefore come from
''' Analytics_ViewPage, and that base class reaches the same control instances through them.
''' </summary>
<CompilerGlobalScope()>
Public Class analytics_view_aspx
    Inherits Global.Analytics_ViewPage

    ''' <summary>
    ''' Shared by every instance in the application domain. It becomes True after the first
    ''' construction, so the dependency list below is built once rather than on every request.
    ''' </summary>
    Private Shared __initialized As Boolean
    ''' <summary>
    ''' Wrapped dependency list built once by the constructor. FrameworkInitialize hands it to
    ''' AddWrappedFileDependencies for each page instance.
    ''' </summary>
    Private Shared __fileDependencies As Object

    ''' <summary>
    ''' Runs once per page instance, which means once per request. The dependency list is set up
    ''' only on the first run, but the virtual path and script timeout are set on every instance.
    ''' </summary>
    <DebuggerNonUserCode()>
    Public Sub New()
        ' App-relative path of this page. ResolveUrl calls, including the one in the link
        ' template, resolve "~" and relative paths against it.
        Me.AppRelativeVirtualPath = "~/Analytics/View.aspx"
        If Not __initialized Then
            ' VB array bounds are inclusive, so an upper bound of 3 gives the four slots filled
            ' below. Adding a fifth dependency needs the bound raised to 4.
            Dim dependencies(3) As String
            dependencies(0) = "~/Analytics/View.aspx"
            dependencies(1) = "~/MasterPages/Site.master"
            dependencies(2) = "~/MasterPages/Site.master.vb"
            dependencies(3) = "~/Analytics/View.aspx.vb"
            ' The four files become dependencies of the page: the markup, the master page, and
            ' both code files. A change to any of them invalidates the cached page.
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
        ' Set on the Server utility for each request that constructs this page; the value is in
        ' seconds.
        Me.Server.ScriptTimeout = 30000000
    End Sub

    ''' <summary>
    ''' Returning False turns off name-based event wiring, so a method called Page_Load is not
    ''' hooked up just by its name. Handlers must be attached explicitly, as rptPanels_ItemDataBound
    ''' is in __BuildControlrptPanels.
    ''' </summary>
    Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Creates the fixed text placed in the master's TitleContent placeholder. TemplateControl ties
    ''' the literal to this page.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControl__control2() As LiteralControl
        Dim literal As New LiteralControl("Analytics Dashboard")
        literal.TemplateControl = Me
        Return literal
    End Function

    ''' <summary>
    ''' Template method for TitleContent. The master instantiates the template with its content
    ''' container as __ctrl, and the title literal is appended as that container's child.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Sub __BuildControlAnalyticsViewTitle(ByVal __ctrl As Control)
        Dim literal As LiteralControl = __BuildControl__control2()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(literal)
    End Sub

    ''' <summary>
    ''' Pattern shared by every control builder below. Ask HttpRuntime.WebObjectActivator for the
    ''' control when one is registered, otherwise construct it directly. Store it in the page
    ''' member, then apply the theme's stylesheet skin before setting explicit properties, so the
    ''' values set here override skin values. This label becomes child 0 of MainContent.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControllblEyebrow() As Label
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctrl As Label
        ' If a registered activator returns Nothing for Label, ctrl stays Nothing and the property
        ' assignments that follow throw NullReferenceException.
        If activator IsNot Nothing Then
            ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
        Else
            ctrl = New Label()
        End If
        ' Assigned before configuration, so lblEyebrow refers to the exact instance that is added
        ' to MainContent and rendered first in the hero copy block.
        lblEyebrow = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblEyebrow"
        ctrl.CssClass = "analytics-eyebrow"
        Return ctrl
    End Function

    ''' <summary>
    ''' Child 1 of MainContent; __RenderAnalyticsViewMain writes it inside the hero h2 element.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControllblTitle() As Label
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctrl As Label
        If activator IsNot Nothing Then
            ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
        Else
            ctrl = New Label()
        End If
        lblTitle = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblTitle"
        Return ctrl
    End Function

    ''' <summary>
    ''' Child 2 of MainContent, rendered inside the paragraph under the title.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControllblDescription() As Label
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctrl As Label
        If activator IsNot Nothing Then
            ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
        Else
            ctrl = New Label()
        End If
        lblDescription = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblDescription"
        Return ctrl
    End Function

    ''' <summary>
    ''' Child 3 of MainContent. The render method writes a label whose for attribute uses this
    ''' control's ClientID, so the label stays linked to the select element whatever id prefix the
    ''' master page adds.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControlddlBranchScope() As DropDownList
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctrl As DropDownList
        If activator IsNot Nothing Then
            ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(DropDownList)), DropDownList)
        Else
            ctrl = New DropDownList()
        End If
        ddlBranchScope = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "ddlBranchScope"
        ctrl.CssClass = "text-input analytics-branch-selector"
        ' Changing the selection submits the form at once. The date boxes only travel with the
        ' next submit, such as a click on btnApplyFilters.
        ctrl.AutoPostBack = True
        Return ctrl
    End Function

    ''' <summary>
    ''' Child 4 of MainContent; the From Date label points at its ClientID.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControltxtFromDate() As TextBox
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctrl As TextBox
        If activator IsNot Nothing Then
            ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
        Else
            ctrl = New TextBox()
        End If
        txtFromDate = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "txtFromDate"
        ctrl.CssClass = "text-input"
        ' Date mode renders an input of type date. Per the HTML standard, browsers submit its
        ' value as yyyy-MM-dd, for example 2024-03-05, whatever format they display.
        ctrl.TextMode = TextBoxMode.Date
        Return ctrl
    End Function

    ''' <summary>
    ''' Child 5 of MainContent; the To Date label points at its ClientID and it uses the same date
    ''' input mode as txtFromDate.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControltxtToDate() As TextBox
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctrl As TextBox
        If activator IsNot Nothing Then
            ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
        Else
            ctrl = New TextBox()
        End If
        txtToDate = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "txtToDate"
        ctrl.CssClass = "text-input"
        ctrl.TextMode = TextBoxMode.Date
        Return ctrl
    End Function

    ''' <summary>
    ''' Child 6 of MainContent, rendered right after the date boxes in the filter block as a button
    ''' captioned Apply.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnApplyFilters() As Button
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctrl As Button
        If activator IsNot Nothing Then
            ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
        Else
            ctrl = New Button()
        End If
        btnApplyFilters = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btnApplyFilters"
        ctrl.Text = "Apply"
        ctrl.CssClass = "button button-secondary button-inline"
        Return ctrl
    End Function

    ''' <summary>
    ''' Child 7 of MainContent, wrapped in a small element below the filters.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControllblScopeSummary() As Label
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctrl As Label
        If activator IsNot Nothing Then
            ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
        Else
            ctrl = New Label()
        End If
        lblScopeSummary = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblScopeSummary"
        Return ctrl
    End Function

    ''' <summary>
    ''' Child 8 of MainContent, rendered inside the analytics-period-chip span.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControllblPeriod() As Label
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctrl As Label
        If activator IsNot Nothing Then
            ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
        Else
            ctrl = New Label()
        End If
        lblPeriod = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblPeriod"
        Return ctrl
    End Function

    ''' <summary>
    ''' Opens the trend header div and its h3. lblTrendTitle sits between this literal and the one
    ''' from __BuildControl__control4, which closes both elements, so pnlTrend must keep the three
    ''' adjacent and in that order.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControl__control3() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "            <div class=""analytics-panel-head"">" & vbLf & "                <h3>")
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblTrendTitle() As Label
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctrl As Label
        If activator IsNot Nothing Then
            ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
        Else
            ctrl = New Label()
        End If
        lblTrendTitle = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblTrendTitle"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control4() As LiteralControl
        Dim literal As New LiteralControl("</h3>" & vbLf & "                <p>Sales and returns for the selected date range.</p>" & vbLf & "            </div>" & vbLf & "            ")
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control6() As LiteralControl
        Dim literal As New LiteralControl("<div class=""analytics-trend-list"">")
        literal.TemplateControl = Me
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control5(ByVal __ctrl As Control)
        Dim literal As LiteralControl = __BuildControl__control6()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(literal)
    End Sub

    ''' <summary>
    ''' DataBoundLiteralControl(6, 5) holds 6 static strings and 5 bound strings and renders them
    ''' interleaved: static 0, bound 0, static 1, and so on through bound 4 and static 5. Bound 1
    ''' and 3 land inside the style attributes of the sales and returns bar fills. Bound 2 and 4 are
    ''' the values printed beside the bars, and bound 0 is the row label.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControl__control8() As DataBoundLiteralControl
        Dim literal As New DataBoundLiteralControl(6, 5)
        literal.TemplateControl = Me
        literal.SetStaticString(0, vbLf & "                    <div class=""analytics-trend-item"">" & vbLf & "                        <strong>")
        literal.SetStaticString(1, "</strong>" & vbLf & "                        <div class=""analytics-trend-bars"">" & vbLf & "                            <div class=""analytics-trend-row"">" & vbLf & "                                <span class=""analytics-trend-label"">Sales</span>" & vbLf & "                                <div class=""analytics-bar-track"">" & vbLf & "                                    <span class=""analytics-bar-fill analytics-bar-fill-sales"" style='")
        literal.SetStaticString(2, "'></span>" & vbLf & "                                </div>" & vbLf & "                                <span class=""analytics-trend-value"">")
        literal.SetStaticString(3, "</span>" & vbLf & "                            </div>" & vbLf & "                            <div class=""analytics-trend-row"">" & vbLf & "                                <span class=""analytics-trend-label"">Returns</span>" & vbLf & "                                <div class=""analytics-bar-track"">" & vbLf & "                                    <span class=""analytics-bar-fill analytics-bar-fill-returns"" style='")
        literal.SetStaticString(4, "'></span>" & vbLf & "                                </div>" & vbLf & "                                <span class=""analytics-trend-value"">")
        literal.SetStaticString(5, "</span>" & vbLf & "                            </div>" & vbLf & "                        </div>" & vbLf & "                    </div>" & vbLf & "                ")
        ' The bound slots stay empty until DataBinding fires on this literal, which happens as
        ' part of its repeater item's data binding.
        AddHandler literal.DataBinding, AddressOf __DataBind__control8
        Return literal
    End Function

    ''' <summary>
    ''' Eval reads named properties of the current data item. While a RepeaterItem is being bound it
    ''' is the top binding container, so Label, SalesWidthPercent, SalesValue, ReturnWidthPercent
    ''' and ReturnValue come from that item's DataItem. Calling Eval outside data binding throws.
    ''' The text values are converted with the current culture.
    ''' </summary>
    Public Sub __DataBind__control8(ByVal sender As Object, ByVal e As EventArgs)
        Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
        Dim container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        target.SetDataBoundString(0, Convert.ToString(Eval("Label"), CultureInfo.CurrentCulture))
        ' The width is converted to Decimal and formatted as "0.##", both with the invariant
        ' culture, so the CSS always uses a dot. For example, 66.6667 becomes "width:66.67%;",
        ' 12.5 becomes "width:12.5%;" and 50 becomes "width:50%;". Nothing converts to 0, giving
        ' "width:0%;", while a non-numeric string throws FormatException. Values above 100 are not
        ' clamped.
        target.SetDataBoundString(1, Convert.ToString("width:" & Convert.ToDecimal(Eval("SalesWidthPercent"), CultureInfo.InvariantCulture).ToString("0.##", CultureInfo.InvariantCulture) & "%;", CultureInfo.CurrentCulture))
        target.SetDataBoundString(2, Convert.ToString(Eval("SalesValue"), CultureInfo.CurrentCulture))
        ' Same invariant conversion for the returns bar, reading ReturnWidthPercent; 7.005 formats
        ' as "width:7%;" after rounding to two places.
        target.SetDataBoundString(3, Convert.ToString("width:" & Convert.ToDecimal(Eval("ReturnWidthPercent"), CultureInfo.InvariantCulture).ToString("0.##", CultureInfo.InvariantCulture) & "%;", CultureInfo.CurrentCulture))
        target.SetDataBoundString(4, Convert.ToString(Eval("ReturnValue"), CultureInfo.CurrentCulture))
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control7(ByVal __ctrl As Control)
        Dim literal As DataBoundLiteralControl = __BuildControl__control8()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(literal)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control10() As LiteralControl
        Dim literal As New LiteralControl("</div>")
        literal.TemplateControl = Me
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control9(ByVal __ctrl As Control)
        Dim literal As LiteralControl = __BuildControl__control10()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(literal)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlrptTrendBars() As Repeater
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctrl As Repeater
        If activator IsNot Nothing Then
            ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Repeater)), Repeater)
        Else
            ctrl = New Repeater()
        End If
        rptTrendBars = ctrl
        ctrl.HeaderTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control5))
        ctrl.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control7))
        ctrl.FooterTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control9))
        ctrl.ID = "rptTrendBars"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control11() As LiteralControl
        ' Whitespace that follows the repeater inside pnlTrend.
        Dim literal As New LiteralControl(vbLf & "        ")
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlpnlTrend() As Panel
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctrl As Panel
        If activator IsNot Nothing Then
            ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Panel)), Panel)
        Else
            ctrl = New Panel()
        End If
        pnlTrend = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "pnlTrend"
        ctrl.CssClass = "analytics-trend-shell"
        Dim headLiteral As LiteralControl = __BuildControl__control3()
        Dim titleLabel As Label
        Dim subtitleLiteral As LiteralControl
        Dim trendRepeater As Repeater
        Dim endLiteral As LiteralControl
        Dim parser As IParserAccessor = ctrl
        ' Children are appended in rendering order. The header literal must precede the title
        ' label and the closing literal must follow it, or the h3 markup breaks.
        parser.AddParsedSubObject(headLiteral)
        titleLabel = __BuildControllblTrendTitle()
        parser.AddParsedSubObject(titleLabel)
        subtitleLiteral = __BuildControl__control4()
        parser.AddParsedSubObject(subtitleLiteral)
        trendRepeater = __BuildControlrptTrendBars()
        parser.AddParsedSubObject(trendRepeater)
        endLiteral = __BuildControl__control11()
        parser.AddParsedSubObject(endLiteral)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control13() As LiteralControl
        Dim literal As New LiteralControl("<div class=""analytics-link-strip"">")
        ' Opens the analytics-link-strip wrapper. The footer from __BuildControl__control17 closes
        ' it.
        literal.TemplateControl = Me
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control12(ByVal __ctrl As Control)
        Dim literal As LiteralControl = __BuildControl__control13()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(literal)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control15() As DataBoundLiteralControl
        Dim literal As New DataBoundLiteralControl(4, 3)
        literal.TemplateControl = Me
        literal.SetStaticString(0, vbLf & "                <a class='")
        literal.SetStaticString(1, "' href='")
        literal.SetStaticString(2, "'>" & vbLf & "                    ")
        literal.SetStaticString(3, vbLf & "                </a>" & vbLf & "            ")
        AddHandler literal.DataBinding, AddressOf __DataBind__control15
        Return literal
    End Function

    ''' <summary>
    ''' Fills one navigation pill per data item from IsActive, NavigateUrl and Title.
    ''' </summary>
    Public Sub __DataBind__control15(ByVal sender As Object, ByVal e As EventArgs)
        Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
        Dim container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        ' IsActive goes through Convert.ToBoolean with the invariant culture. True gives
        ' "analytics-link-pill analytics-link-pill-active", and False or Nothing gives
        ' "analytics-link-pill". A string such as "yes" throws FormatException, while "True" and
        ' "false" parse.
        target.SetDataBoundString(0, Convert.ToString(If(Convert.ToBoolean(Eval("IsActive"), CultureInfo.InvariantCulture), "analytics-link-pill analytics-link-pill-active", "analytics-link-pill"), CultureInfo.CurrentCulture))
        ' NavigateUrl passes through this page's ResolveUrl. "~/Analytics/View.aspx" becomes an
        ' application-rooted path, such as "/app/Analytics/View.aspx" for an application at /app,
        ' and absolute URLs pass through unchanged.
        target.SetDataBoundString(1, Convert.ToString(ResolveUrl(Convert.ToString(Eval("NavigateUrl"), CultureInfo.InvariantCulture)), CultureInfo.CurrentCulture))
        target.SetDataBoundString(2, Convert.ToString(Eval("Title"), CultureInfo.CurrentCulture))
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control14(ByVal __ctrl As Control)
        Dim literal As DataBoundLiteralControl = __BuildControl__control15()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(literal)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control17() As LiteralControl
        Dim literal As New LiteralControl("</div>")
        literal.TemplateControl = Me
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control16(ByVal __ctrl As Control)
        Dim literal As LiteralControl = __BuildControl__control17()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(literal)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlrptDashboardLinks() As Repeater
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctrl As Repeater
        If activator IsNot Nothing Then
            ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Repeater)), Repeater)
        Else
            ctrl = New Repeater()
        End If
        rptDashboardLinks = ctrl
        ctrl.TemplateControl = Me
        ctrl.HeaderTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control12))
        ctrl.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control14))
        ctrl.FooterTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control16))
        ctrl.ID = "rptDashboardLinks"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control19() As LiteralControl
        ' Opens the analytics-metric-grid wrapper that the footer from __BuildControl__control23
        ' closes.
        Dim literal As New LiteralControl("<div class=""analytics-metric-grid"">")
        literal.TemplateControl = Me
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control18(ByVal __ctrl As Control)
        Dim literal As LiteralControl = __BuildControl__control19()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(literal)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control21() As DataBoundLiteralControl
        Dim literal As New DataBoundLiteralControl(5, 4)
        literal.TemplateControl = Me
        literal.SetStaticString(0, vbLf & "                <article class='analytics-metric-card ")
        literal.SetStaticString(1, "'>" & vbLf & "                    <span>")
        literal.SetStaticString(2, "</span>" & vbLf & "                    <strong>")
        literal.SetStaticString(3, "</strong>" & vbLf & "                    <small>")
        literal.SetStaticString(4, "</small>" & vbLf & "                </article>" & vbLf & "            ")
        AddHandler literal.DataBinding, AddressOf __DataBind__control21
        Return literal
    End Function

    ''' <summary>
    ''' Fills a metric card from AccentClass, Label, Value and Note.
    ''' </summary>
    Public Sub __DataBind__control21(ByVal sender As Object, ByVal e As EventArgs)
        Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
        Dim container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        ' AccentClass "accent-up" renders class='analytics-metric-card accent-up'. An empty value
        ' leaves just the base class, followed by a harmless trailing space.
        target.SetDataBoundString(0, Convert.ToString(Eval("AccentClass"), CultureInfo.CurrentCulture))
        target.SetDataBoundString(1, Convert.ToString(Eval("Label"), CultureInfo.CurrentCulture))
        target.SetDataBoundString(2, Convert.ToString(Eval("Value"), CultureInfo.CurrentCulture))
        target.SetDataBoundString(3, Convert.ToString(Eval("Note"), CultureInfo.CurrentCulture))
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control20(ByVal __ctrl As Control)
        Dim literal As DataBoundLiteralControl = __BuildControl__control21()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(literal)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control23() As LiteralControl
        Dim literal As New LiteralControl("</div>")
        literal.TemplateControl = Me
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control22(ByVal __ctrl As Control)
        Dim literal As LiteralControl = __BuildControl__control23()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(literal)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlrptMetrics() As Repeater
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctrl As Repeater
        If activator IsNot Nothing Then
            ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Repeater)), Repeater)
        Else
            ctrl = New Repeater()
        End If
        rptMetrics = ctrl
        ctrl.TemplateControl = Me
        ctrl.HeaderTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control18))
        ctrl.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control20))
        ctrl.FooterTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control22))
        ctrl.ID = "rptMetrics"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control24() As LiteralControl
        ' Leading whitespace inside pnlBranchCards, before the branch repeater.
        Dim literal As New LiteralControl(vbLf & "            ")
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control26() As LiteralControl
        ' Opens the analytics-branch-grid wrapper, closed by the footer from
        ' __BuildControl__control30.
        Dim literal As New LiteralControl("<div class=""analytics-branch-grid"">")
        literal.TemplateControl = Me
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control25(ByVal __ctrl As Control)
        Dim literal As LiteralControl = __BuildControl__control26()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(literal)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control28() As DataBoundLiteralControl
        Dim literal As New DataBoundLiteralControl(6, 5)
        literal.TemplateControl = Me
        literal.SetStaticString(0, vbLf & "                    <article class=""analytics-branch-card"">" & vbLf & "                        <h3>")
        literal.SetStaticString(1, "</h3>" & vbLf & "                        <strong>")
        literal.SetStaticString(2, "</strong>" & vbLf & "                        <span>")
        literal.SetStaticString(3, "</span>" & vbLf & "                        <span>")
        literal.SetStaticString(4, "</span>" & vbLf & "                        <small>")
        literal.SetStaticString(5, "</small>" & vbLf & "                    </article>" & vbLf & "                ")
        AddHandler literal.DataBinding, AddressOf __DataBind__control28
        Return literal
    End Function

    ''' <summary>
    ''' Fills a branch card from the current item's five properties, each converted with the current
    ''' culture, so numbers preformatted as strings pass through as they are.
    ''' </summary>
    Public Sub __DataBind__control28(ByVal sender As Object, ByVal e As EventArgs)
        Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
        Dim container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        target.SetDataBoundString(0, Convert.ToString(Eval("BranchName"), CultureInfo.CurrentCulture))
        target.SetDataBoundString(1, Convert.ToString(Eval("PrimaryValue"), CultureInfo.CurrentCulture))
        target.SetDataBoundString(2, Convert.ToString(Eval("SecondaryValue"), CultureInfo.CurrentCulture))
        target.SetDataBoundString(3, Convert.ToString(Eval("TertiaryValue"), CultureInfo.CurrentCulture))
        target.SetDataBoundString(4, Convert.ToString(Eval("Note"), CultureInfo.CurrentCulture))
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control27(ByVal __ctrl As Control)
        Dim literal As DataBoundLiteralControl = __BuildControl__control28()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(literal)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control30() As LiteralControl
        Dim literal As New LiteralControl("</div>")
        literal.TemplateControl = Me
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control29(ByVal __ctrl As Control)
        Dim literal As LiteralControl = __BuildControl__control30()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(literal)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlrptBranchCards() As Repeater
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctrl As Repeater
        If activator IsNot Nothing Then
            ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Repeater)), Repeater)
        Else
            ctrl = New Repeater()
        End If
        rptBranchCards = ctrl
        ctrl.HeaderTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control25))
        ctrl.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control27))
        ctrl.FooterTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control29))
        ctrl.ID = "rptBranchCards"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control31() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "        ")
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlpnlBranchCards() As Panel
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctrl As Panel
        If activator IsNot Nothing Then
            ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Panel)), Panel)
        Else
            ctrl = New Panel()
        End If
        pnlBranchCards = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "pnlBranchCards"
        Dim startLiteral As LiteralControl = __BuildControl__control24()
        Dim branchRepeater As Repeater
        Dim endLiteral As LiteralControl
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(startLiteral)
        branchRepeater = __BuildControlrptBranchCards()
        parser.AddParsedSubObject(branchRepeater)
        endLiteral = __BuildControl__control31()
        parser.AddParsedSubObject(endLiteral)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control33() As LiteralControl
        ' Opens the analytics-panel-grid wrapper, closed by the footer from
        ' __BuildControl__control64.
        Dim literal As New LiteralControl("<div class=""analytics-panel-grid"">")
        literal.TemplateControl = Me
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control32(ByVal __ctrl As Control)
        Dim literal As LiteralControl = __BuildControl__control33()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(literal)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control35() As DataBoundLiteralControl
        Dim literal As New DataBoundLiteralControl(3, 2)
        literal.TemplateControl = Me
        literal.SetStaticString(0, vbLf & "                <article class=""analytics-panel-card"">" & vbLf & "                    <div class=""analytics-panel-head"">" & vbLf & "                        <h3>")
        literal.SetStaticString(1, "</h3>" & vbLf & "                        <p>")
        literal.SetStaticString(2, "</p>" & vbLf & "                    </div>" & vbLf & "                    ")
        AddHandler literal.DataBinding, AddressOf __DataBind__control35
        Return literal
    End Function

    ''' <summary>
    ''' Fills the panel header from the outer rptPanels item's Title and Subtitle.
    ''' </summary>
    Public Sub __DataBind__control35(ByVal sender As Object, ByVal e As EventArgs)
        Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
        Dim container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        target.SetDataBoundString(0, Convert.ToString(Eval("Title"), CultureInfo.CurrentCulture))
        target.SetDataBoundString(1, Convert.ToString(Eval("Subtitle"), CultureInfo.CurrentCulture))
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control37() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "                        ")
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control40() As LiteralControl
        ' Opens the analytics-bar-list wrapper for one panel's bars, closed by the footer from
        ' __BuildControl__control44.
        Dim literal As New LiteralControl("<div class=""analytics-bar-list"">")
        literal.TemplateControl = Me
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control39(ByVal __ctrl As Control)
        Dim literal As LiteralControl = __BuildControl__control40()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(literal)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control42() As DataBoundLiteralControl
        Dim literal As New DataBoundLiteralControl(5, 4)
        literal.TemplateControl = Me
        literal.SetStaticString(0, vbLf & "                                <div class=""analytics-bar-item"">" & vbLf & "                                    <div class=""analytics-bar-copy"">" & vbLf & "                                        <strong>")
        literal.SetStaticString(1, "</strong>" & vbLf & "                                        <span>")
        literal.SetStaticString(2, "</span>" & vbLf & "                                    </div>" & vbLf & "                                    <div class=""analytics-bar-track"">" & vbLf & "                                        <span class=""analytics-bar-fill"" style='")
        literal.SetStaticString(3, "'></span>" & vbLf & "                                    </div>" & vbLf & "                                    <div class=""analytics-bar-value"">")
        literal.SetStaticString(4, "</div>" & vbLf & "                                </div>" & vbLf & "                            ")
        AddHandler literal.DataBinding, AddressOf __DataBind__control42
        Return literal
    End Function

    ''' <summary>
    ''' Runs while an rptBars item is bound. That inner item sits on top of the binding stack, so
    ''' Eval reads the bar's own data item rather than the enclosing panel's.
    ''' </summary>
    Public Sub __DataBind__control42(ByVal sender As Object, ByVal e As EventArgs)
        Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
        Dim container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        target.SetDataBoundString(0, Convert.ToString(Eval("Label"), CultureInfo.CurrentCulture))
        target.SetDataBoundString(1, Convert.ToString(Eval("Note"), CultureInfo.CurrentCulture))
        ' Same invariant width rule as the trend bars. WidthPercent 0.5 gives "width:0.5%;" and
        ' 33.333 gives "width:33.33%;".
        target.SetDataBoundString(2, Convert.ToString("width:" & Convert.ToDecimal(Eval("WidthPercent"), CultureInfo.InvariantCulture).ToString("0.##", CultureInfo.InvariantCulture) & "%;", CultureInfo.CurrentCulture))
        target.SetDataBoundString(3, Convert.ToString(Eval("Value"), CultureInfo.CurrentCulture))
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control41(ByVal __ctrl As Control)
        Dim literal As DataBoundLiteralControl = __BuildControl__control42()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(literal)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control44() As LiteralControl
        Dim literal As New LiteralControl("</div>")
        literal.TemplateControl = Me
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control43(ByVal __ctrl As Control)
        Dim literal As LiteralControl = __BuildControl__control44()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(literal)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control38() As Repeater
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctrl As Repeater
        If activator IsNot Nothing Then
            ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Repeater)), Repeater)
        Else
            ctrl = New Repeater()
        End If
        ctrl.HeaderTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control39))
        ctrl.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control41))
        ctrl.FooterTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control43))
        ' The ID only has to be unique within one panel item, because each RepeaterItem is a
        ' naming container that prefixes the client ids of its children.
        ctrl.ID = "rptBars"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control45() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "                    ")
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control36() As Panel
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctrl As Panel
        If activator IsNot Nothing Then
            ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Panel)), Panel)
        Else
            ctrl = New Panel()
        End If
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "pnlBars"
        Dim startLiteral As LiteralControl = __BuildControl__control37()
        Dim barsRepeater As Repeater
        Dim endLiteral As LiteralControl
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(startLiteral)
        barsRepeater = __BuildControl__control38()
        parser.AddParsedSubObject(barsRepeater)
        endLiteral = __BuildControl__control45()
        parser.AddParsedSubObject(endLiteral)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control46() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "                    ")
        literal.TemplateControl = Me
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control48() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "                        ")
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control51() As LiteralControl
        ' Opens the analytics-row-list wrapper, closed by the footer from
        ' __BuildControl__control55.
        Dim literal As New LiteralControl("<div class=""analytics-row-list"">")
        literal.TemplateControl = Me
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control50(ByVal __ctrl As Control)
        Dim literal As LiteralControl = __BuildControl__control51()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(literal)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control53() As DataBoundLiteralControl
        Dim literal As New DataBoundLiteralControl(5, 4)
        literal.TemplateControl = Me
        literal.SetStaticString(0, vbLf & "                                <div class=""analytics-row-item"">" & vbLf & "                                    <div>" & vbLf & "                                        <strong>")
        literal.SetStaticString(1, "</strong>" & vbLf & "                                        <span>")
        literal.SetStaticString(2, "</span>" & vbLf & "                                    </div>" & vbLf & "                                    <div class=""analytics-row-value"">" & vbLf & "                                        <strong>")
        literal.SetStaticString(3, "</strong>" & vbLf & "                                        <span>")
        literal.SetStaticString(4, "</span>" & vbLf & "                                    </div>" & vbLf & "                                </div>" & vbLf & "                            ")
        AddHandler literal.DataBinding, AddressOf __DataBind__control53
        Return literal
    End Function

    ''' <summary>
    ''' Reads the inner rptRows item, so the four text properties belong to the row's data item, not
    ''' to the panel item.
    ''' </summary>
    Public Sub __DataBind__control53(ByVal sender As Object, ByVal e As EventArgs)
        Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
        Dim container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        target.SetDataBoundString(0, Convert.ToString(Eval("PrimaryText"), CultureInfo.CurrentCulture))
        target.SetDataBoundString(1, Convert.ToString(Eval("SecondaryText"), CultureInfo.CurrentCulture))
        target.SetDataBoundString(2, Convert.ToString(Eval("ValueText"), CultureInfo.CurrentCulture))
        target.SetDataBoundString(3, Convert.ToString(Eval("NoteText"), CultureInfo.CurrentCulture))
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control52(ByVal __ctrl As Control)
        Dim literal As DataBoundLiteralControl = __BuildControl__control53()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(literal)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control55() As LiteralControl
        Dim literal As New LiteralControl("</div>")
        literal.TemplateControl = Me
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control54(ByVal __ctrl As Control)
        Dim literal As LiteralControl = __BuildControl__control55()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(literal)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control49() As Repeater
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctrl As Repeater
        If activator IsNot Nothing Then
            ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Repeater)), Repeater)
        Else
            ctrl = New Repeater()
        End If
        ctrl.HeaderTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control50))
        ctrl.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control52))
        ctrl.FooterTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control54))
        ctrl.ID = "rptRows"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control56() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "                    ")
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control47() As Panel
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctrl As Panel
        If activator IsNot Nothing Then
            ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Panel)), Panel)
        Else
            ctrl = New Panel()
        End If
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "pnlRows"
        Dim startLiteral As LiteralControl = __BuildControl__control48()
        Dim rowsRepeater As Repeater
        Dim endLiteral As LiteralControl
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(startLiteral)
        rowsRepeater = __BuildControl__control49()
        parser.AddParsedSubObject(rowsRepeater)
        endLiteral = __BuildControl__control56()
        parser.AddParsedSubObject(endLiteral)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control57() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "                    ")
        literal.TemplateControl = Me
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control59() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "                        ")
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control60() As Label
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctrl As Label
        If activator IsNot Nothing Then
            ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
        Else
            ctrl = New Label()
        End If
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblPanelNote"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control61() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "                    ")
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control58() As Panel
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctrl As Panel
        If activator IsNot Nothing Then
            ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Panel)), Panel)
        Else
            ctrl = New Panel()
        End If
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "pnlNote"
        ctrl.CssClass = "analytics-panel-note"
        Dim startLiteral As LiteralControl = __BuildControl__control59()
        Dim noteLabel As Label
        Dim endLiteral As LiteralControl
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(startLiteral)
        noteLabel = __BuildControl__control60()
        parser.AddParsedSubObject(noteLabel)
        endLiteral = __BuildControl__control61()
        parser.AddParsedSubObject(endLiteral)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control62() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "                </article>" & vbLf & "            ")
        literal.TemplateControl = Me
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control34(ByVal __ctrl As Control)
        Dim headLiteral As DataBoundLiteralControl = __BuildControl__control35()
        Dim barsPanel As Panel
        Dim afterBarsLiteral As LiteralControl
        Dim rowsPanel As Panel
        Dim afterRowsLiteral As LiteralControl
        Dim notePanel As Panel
        Dim endLiteral As LiteralControl
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(headLiteral)
        barsPanel = __BuildControl__control36()
        parser.AddParsedSubObject(barsPanel)
        afterBarsLiteral = __BuildControl__control46()
        parser.AddParsedSubObject(afterBarsLiteral)
        rowsPanel = __BuildControl__control47()
        parser.AddParsedSubObject(rowsPanel)
        afterRowsLiteral = __BuildControl__control57()
        parser.AddParsedSubObject(afterRowsLiteral)
        notePanel = __BuildControl__control58()
        parser.AddParsedSubObject(notePanel)
        endLiteral = __BuildControl__control62()
        parser.AddParsedSubObject(endLiteral)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control64() As LiteralControl
        Dim literal As New LiteralControl("</div>")
        literal.TemplateControl = Me
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control63(ByVal __ctrl As Control)
        Dim literal As LiteralControl = __BuildControl__control64()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(literal)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlrptPanels() As Repeater
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim ctrl As Repeater
        If activator IsNot Nothing Then
            ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Repeater)), Repeater)
        Else
            ctrl = New Repeater()
        End If
        rptPanels = ctrl
        ctrl.TemplateControl = Me
        ctrl.HeaderTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control32))
        ctrl.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control34))
        ctrl.FooterTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control63))
        ctrl.ID = "rptPanels"
        ' Wired explicitly because automatic event wiring is off for this page.
        AddHandler ctrl.ItemDataBound, AddressOf rptPanels_ItemDataBound
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControlAnalyticsViewMain(ByVal __ctrl As Control)
        Dim eyebrowLabel As Label = __BuildControllblEyebrow()
        Dim trendPanel As Panel
        Dim linksRepeater, metricsRepeater As Repeater
        Dim branchCardsPanel As Panel
        Dim panelsRepeater As Repeater
        Dim titleLabel, descriptionLabel As Label
        Dim branchScopeList As DropDownList
        Dim fromDateBox, toDateBox As TextBox
        Dim applyButton As Button
        Dim scopeSummaryLabel, periodLabel As Label
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(eyebrowLabel)
        titleLabel = __BuildControllblTitle()
        parser.AddParsedSubObject(titleLabel)
        descriptionLabel = __BuildControllblDescription()
        parser.AddParsedSubObject(descriptionLabel)
        branchScopeList = __BuildControlddlBranchScope()
        parser.AddParsedSubObject(branchScopeList)
        fromDateBox = __BuildControltxtFromDate()
        parser.AddParsedSubObject(fromDateBox)
        toDateBox = __BuildControltxtToDate()
        parser.AddParsedSubObject(toDateBox)
        applyButton = __BuildControlbtnApplyFilters()
        parser.AddParsedSubObject(applyButton)
        scopeSummaryLabel = __BuildControllblScopeSummary()
        parser.AddParsedSubObject(scopeSummaryLabel)
        periodLabel = __BuildControllblPeriod()
        parser.AddParsedSubObject(periodLabel)
        trendPanel = __BuildControlpnlTrend()
        parser.AddParsedSubObject(trendPanel)
        linksRepeater = __BuildControlrptDashboardLinks()
        parser.AddParsedSubObject(linksRepeater)
        metricsRepeater = __BuildControlrptMetrics()
        parser.AddParsedSubObject(metricsRepeater)
        branchCardsPanel = __BuildControlpnlBranchCards()
        parser.AddParsedSubObject(branchCardsPanel)
        panelsRepeater = __BuildControlrptPanels()
        parser.AddParsedSubObject(panelsRepeater)
        ' Replaces the container's default child rendering with __RenderAnalyticsViewMain, which
        ' writes the static layout and renders each child by index.
        __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf __RenderAnalyticsViewMain))
    End Sub

    ''' <summary>
    ''' Writes the dashboard section and hero markup, rendering parameterContainer.Controls(n) into
    ''' fixed slots. For example, Controls(3) must be the branch DropDownList because its label is
    ''' written just before it.
    ''' </summary>
    Private Sub __RenderAnalyticsViewMain(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
        __w.Write(vbLf & "    <section class=""panel-card analytics-dashboard-shell"">" & vbLf & "        <div class=""analytics-dashboard-hero"">" & vbLf & "            <div class=""analytics-dashboard-copy"">" & vbLf & "                ")
        parameterContainer.Controls(0).RenderControl(__w)
        __w.Write(vbLf & "                <h2>")
        parameterContainer.Controls(1).RenderControl(__w)
        __w.Write("</h2>" & vbLf & "                <p>")
        parameterContainer.Controls(2).RenderControl(__w)
        __w.Write("</p>" & vbLf & "            </div>" & vbLf & "            <div class=""analytics-dashboard-filter"">" & vbLf & "                <label for=""")
        ' Uses ClientID rather than the literal ID. Inside the master's content placeholder the
        ' rendered id carries a prefix, so a hard-coded "ddlBranchScope" would not match.
        __w.Write(ddlBranchScope.ClientID)
        __w.Write(""">Branch Scope</label>" & vbLf & "                ")
        parameterContainer.Controls(3).RenderControl(__w)
        __w.Write(vbLf & "                <label for=""")
        __w.Write(txtFromDate.ClientID)
        __w.Write(""">From Date</label>" & vbLf & "                ")
        parameterContainer.Controls(4).RenderControl(__w)
        __w.Write(vbLf & "                <label for=""")
        __w.Write(txtToDate.ClientID)
        __w.Write(""">To Date</label>" & vbLf & "                ")
        parameterContainer.Controls(5).RenderControl(__w)
        __w.Write(vbLf & "                ")
        parameterContainer.Controls(6).RenderControl(__w)
        __w.Write(vbLf & "                <small>")
        parameterContainer.Controls(7).RenderControl(__w)
        __w.Write("</small>" & vbLf & "                <span class=""analytics-period-chip"">")
        parameterContainer.Controls(8).RenderControl(__w)
        __w.Write("</span>" & vbLf & "            </div>" & vbLf & "        </div>" & vbLf & vbLf & "        ")
        ' Controls 9 to 13 are the large blocks below the hero, each separated by blank lines
        ' inside the section.
        parameterContainer.Controls(9).RenderControl(__w)
        __w.Write(vbLf & vbLf & "        ")
        parameterContainer.Controls(10).RenderControl(__w)
        __w.Write(vbLf & vbLf & "        ")
        parameterContainer.Controls(11).RenderControl(__w)
        __w.Write(vbLf & vbLf & "        ")
        parameterContainer.Controls(12).RenderControl(__w)
        __w.Write(vbLf & vbLf & "        ")
        parameterContainer.Controls(13).RenderControl(__w)
        ' Closes the panel-card section opened at the start of this method.
        __w.Write(vbLf & "    </section>" & vbLf)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As analytics_view_aspx)
        __ctrl.Title = "Analytics Dashboard"
        ' Setting MasterPageFile here, during FrameworkInitialize, comes before PreInit, so it
        ' takes effect for this request.
        __ctrl.MasterPageFile = "~/MasterPages/Site.master"
        ' Culture is initialized before any content template is built. Later Eval conversions that
        ' use CultureInfo.CurrentCulture see that culture.
        Me.InitializeCulture()
        ' The keys must match ContentPlaceHolder IDs in Site.master. Content for a placeholder ID
        ' the master lacks makes the page fail when the master is applied.
        Me.AddContentTemplate("TitleContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlAnalyticsViewTitle)))
        Me.AddContentTemplate("MainContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlAnalyticsViewMain)))
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(New LiteralControl(vbLf))
        parser.AddParsedSubObject(New LiteralControl(vbLf))
    End Sub

    <DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        __BuildControlTree(Me)
        Me.AddWrappedFileDependencies(__fileDependencies)
        ' Turns on ASP.NET request validation for form, query string and cookie values; the checks
        ' run when those collections are read.
        Me.Request.ValidateInput()
    End Sub

    <DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        Return -1894216470
    End Function

    <DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
