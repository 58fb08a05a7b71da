Imports System.Globalization
Imports System.Reflection
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope>
Public Class reports_systemerrors_aspx
    Inherits Global.Reports_SystemErrorsPage

    Private Shared __initialized As Boolean
    Private Shared __fileDependencies As Object
    Private Shared __PageInspector_SetTraceDataMethod As MethodInfo = __PageInspector_LoadHelper("SetTraceData")

    <DebuggerNonUserCode>
    Public Sub New()
        MyBase.New()
        Me.AppRelativeVirtualPath = "~/Reports/SystemErrors.aspx"
        If Not __initialized Then
            Dim dependencies(3) As String
            dependencies(0) = "~/Reports/SystemErrors.aspx"
            dependencies(1) = "~/MasterPages/Site.master"
            dependencies(2) = "~/MasterPages/Site.master.vb"
            dependencies(3) = "~/Reports/SystemErrors.aspx.vb"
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
        Dim literal As New LiteralControl("System Errors")
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 239, 13, True})
        Return literal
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
        Dim literal As LiteralControl = Me.__BuildControl__control2()
        Dim parser As IParserAccessor = CType(__ctrl, IParserAccessor)
        parser.AddParsedSubObject(literal)
    End Sub

    <DebuggerNonUserCode>
    Private Function __BuildControl__control3() As LiteralControl
        Dim literal As New LiteralControl(vbLf &
            "    <section class=""history-shell"">" & vbLf &
            "        <article class=""panel-card history-card"">" & vbLf &
            "            <div class=""history-header"">" & vbLf &
            "                <div>" & vbLf &
            "                    <span class=""eyebrow"">Reports</span>" & vbLf &
            "                    <h2>System errors</h2>" & vbLf &
            "                    <p>Captured runtime errors with reference codes and request details.</p>" & vbLf &
            "                </div>" & vbLf &
            "            </div>" & vbLf &
            vbLf &
            "            <div class=""history-filters compact-history-filters"">" & vbLf &
            "                <div class=""inline-filter-row"">" & vbLf &
            "                    <div class=""field-wrap"">" & vbLf &
            "                        <label for=""txtFromDate"">From</label>" & vbLf &
            "                        ")
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 344, 631, True})
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControltxtFromDate() As TextBox
        Dim serviceProvider As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim box As TextBox
        If serviceProvider IsNot Nothing Then
            box = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
        Else
            box = New TextBox()
        End If
        Me.txtFromDate = box
        box.TemplateControl = Me
        box.ApplyStyleSheetSkin(Me)
        box.ID = "txtFromDate"
        box.CssClass = "text-input"
        box.TextMode = TextBoxMode.Date
        Me.__PageInspector_SetTraceData(New Object() {box, Nothing, 975, 85, False})
        Return box
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control4() As LiteralControl
        Dim literal As New LiteralControl(vbLf &
            "                    </div>" & vbLf &
            "                    <div class=""field-wrap"">" & vbLf &
            "                        <label for=""txtToDate"">To</label>" & vbLf &
            "                        ")
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1060, 155, True})
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControltxtToDate() As TextBox
        Dim serviceProvider As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim box As TextBox
        If serviceProvider IsNot Nothing Then
            box = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
        Else
            box = New TextBox()
        End If
        Me.txtToDate = box
        box.TemplateControl = Me
        box.ApplyStyleSheetSkin(Me)
        box.ID = "txtToDate"
        box.CssClass = "text-input"
        box.TextMode = TextBoxMode.Date
        Me.__PageInspector_SetTraceData(New Object() {box, Nothing, 1215, 83, False})
        Return box
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control5() As LiteralControl
        Dim literal As New LiteralControl(vbLf &
            "                    </div>" & vbLf &
            "                    <div class=""field-wrap field-wrap-wide"">" & vbLf &
            "                        <label for=""txtKeyword"">Search</label>" & vbLf &
            "                        ")
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1298, 176, True})
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControltxtKeyword() As TextBox
        Dim serviceProvider As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim box As TextBox
        If serviceProvider IsNot Nothing Then
            box = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
        Else
            box = New TextBox()
        End If
        Me.txtKeyword = box
        box.TemplateControl = Me
        box.ApplyStyleSheetSkin(Me)
        box.ID = "txtKeyword"
        box.CssClass = "text-input"
        box.MaxLength = 200
        Me.__PageInspector_SetTraceData(New Object() {box, Nothing, 1474, 84, False})
        Return box
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control6() As LiteralControl
        Dim literal As New LiteralControl(vbLf &
            "                    </div>" & vbLf &
            "                    <div class=""history-actions"">" & vbLf &
            "                        ")
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1558, 102, True})
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControlbtnSearch() As Button
        Dim serviceProvider As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim searchButton As Button
        If serviceProvider IsNot Nothing Then
            searchButton = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
        Else
            searchButton = New Button()
        End If
        Me.btnSearch = searchButton
        searchButton.TemplateControl = Me
        searchButton.ApplyStyleSheetSkin(Me)
        searchButton.ID = "btnSearch"
        searchButton.Text = "Search"
        searchButton.CssClass = "button button-primary button-inline"
        Me.__PageInspector_SetTraceData(New Object() {searchButton, Nothing, 1660, 105, False})
        Return searchButton
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control7() As LiteralControl
        Dim literal As New LiteralControl(vbLf &
            "                    </div>" & vbLf &
            "                </div>" & vbLf &
            "            </div>" & vbLf &
            vbLf &
            "            ")
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1765, 83, True})
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControllblMessage() As Label
        Dim serviceProvider As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim messageLabel As Label
        If serviceProvider IsNot Nothing Then
            messageLabel = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
        Else
            messageLabel = New Label()
        End If
        Me.lblMessage = messageLabel
        messageLabel.TemplateControl = Me
        messageLabel.ApplyStyleSheetSkin(Me)
        messageLabel.ID = "lblMessage"
        messageLabel.CssClass = "status-message"
        Me.__PageInspector_SetTraceData(New Object() {messageLabel, Nothing, 1848, 70, False})
        Return messageLabel
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control8() As LiteralControl
        Dim literal As New LiteralControl(vbLf &
            vbLf &
            "            <div class=""history-grid-wrap"">" & vbLf &
            "                ")
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1918, 62, True})
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control10() As BoundField
        Dim column As New BoundField()
        column.DataField = "CreatedOn"
        column.HeaderText = "Date / Time"
        column.DataFormatString = "{0:dd-MMM-yyyy hh:mm tt}"
        Return column
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control11() As BoundField
        Dim column As New BoundField()
        column.DataField = "ReferenceCode"
        column.HeaderText = "Reference"
        Return column
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control12() As BoundField
        Dim column As New BoundField()
        column.DataField = "LoginName"
        column.HeaderText = "Login"
        Return column
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control13() As BoundField
        Dim column As New BoundField()
        column.DataField = "RequestUrl"
        column.HeaderText = "Request"
        Return column
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control14() As BoundField
        Dim column As New BoundField()
        column.DataField = "ErrorMessage"
        column.HeaderText = "Error"
        Return column
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control15() As BoundField
        Dim column As New BoundField()
        column.DataField = "InnerErrorMessage"
        column.HeaderText = "Inner error"
        Return column
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control16() As BoundField
        Dim column As New BoundField()
        column.DataField = "SourceIp"
        column.HeaderText = "IP"
        Return column
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control19() As LiteralControl
        Dim literal As New LiteralControl(vbLf &
            "                                <button type=""button"" class=""icon-action-button"" title=""View details"" onclick=""openSystemErrorDetails(this); return false;"">" & vbLf &
            "                                    <span class=""icon-action icon-action-open"" aria-hidden=""true""></span>" & vbLf &
            "                                </button>" & vbLf &
            "                                ")
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3070, 338, True})
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control20() As HiddenField
        Dim serviceProvider As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim hidden As HiddenField
        If serviceProvider IsNot Nothing Then
            hidden = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HiddenField)), HiddenField)
        Else
            hidden = New HiddenField()
        End If
        hidden.TemplateControl = Me
        hidden.ID = "hfReferenceCode"
        AddHandler hidden.DataBinding, AddressOf Me.__DataBinding__control20
        Me.__PageInspector_SetTraceData(New Object() {hidden, Nothing, 3408, 92, False})
        Return hidden
    End Function

    Public Sub __DataBinding__control20(sender As Object, e As EventArgs)
        Dim hidden As HiddenField = CType(sender, HiddenField)
        Dim dataContainer As IDataItemContainer = CType(hidden.BindingContainer, IDataItemContainer)
        hidden.Value = Convert.ToString(Me.Eval("ReferenceCode"), CultureInfo.CurrentCulture)
    End Sub

    <DebuggerNonUserCode>
    Private Function __BuildControl__control21() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "                                ")
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3500, 33, True})
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control22() As HiddenField
        Dim serviceProvider As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim hidden As HiddenField
        If serviceProvider IsNot Nothing Then
            hidden = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HiddenField)), HiddenField)
        Else
            hidden = New HiddenField()
        End If
        hidden.TemplateControl = Me
        hidden.ID = "hfCreatedOn"
        AddHandler hidden.DataBinding, AddressOf Me.__DataBinding__control22
        Me.__PageInspector_SetTraceData(New Object() {hidden, Nothing, 3533, 112, False})
        Return hidden
    End Function

    Public Sub __DataBinding__control22(sender As Object, e As EventArgs)
        Dim hidden As HiddenField = CType(sender, HiddenField)
        Dim dataContainer As IDataItemContainer = CType(hidden.BindingContainer, IDataItemContainer)
        hidden.Value = Convert.ToString(Me.Eval("CreatedOn", "{0:dd-MMM-yyyy hh:mm tt}"), CultureInfo.CurrentCulture)
    End Sub

    <DebuggerNonUserCode>
    Private Function __BuildControl__control23() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "                                ")
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3645, 33, True})
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control24() As HiddenField
        Dim serviceProvider As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim hidden As HiddenField
        If serviceProvider IsNot Nothing Then
            hidden = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HiddenField)), HiddenField)
        Else
            hidden = New HiddenField()
        End If
        hidden.TemplateControl = Me
        hidden.ID = "hfLoginName"
        AddHandler hidden.DataBinding, AddressOf Me.__DataBinding__control24
        Me.__PageInspector_SetTraceData(New Object() {hidden, Nothing, 3678, 84, False})
        Return hidden
    End Function

    Public Sub __DataBinding__control24(sender As Object, e As EventArgs)
        Dim hidden As HiddenField = CType(sender, HiddenField)
        Dim dataContainer As IDataItemContainer = CType(hidden.BindingContainer, IDataItemContainer)
        hidden.Value = Convert.ToString(Me.Eval("LoginName"), CultureInfo.CurrentCulture)
    End Sub

    <DebuggerNonUserCode>
    Private Function __BuildControl__control25() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "                                ")
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3762, 33, True})
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control26() As HiddenField
        Dim serviceProvider As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim hidden As HiddenField
        If serviceProvider IsNot Nothing Then
            hidden = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HiddenField)), HiddenField)
        Else
            hidden = New HiddenField()
        End If
        hidden.TemplateControl = Me
        hidden.ID = "hfRequestUrl"
        AddHandler hidden.DataBinding, AddressOf Me.__DataBinding__control26
        Me.__PageInspector_SetTraceData(New Object() {hidden, Nothing, 3795, 86, False})
        Return hidden
    End Function

    Public Sub __DataBinding__control26(sender As Object, e As EventArgs)
        Dim hidden As HiddenField = CType(sender, HiddenField)
        Dim dataContainer As IDataItemContainer = CType(hidden.BindingContainer, IDataItemContainer)
        hidden.Value = Convert.ToString(Me.Eval("RequestUrl"), CultureInfo.CurrentCulture)
    End Sub

    <DebuggerNonUserCode>
    Private Function __BuildControl__control27() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "                                ")
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3881, 33, True})
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control28() As HiddenField
        Dim serviceProvider As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim hidden As HiddenField
        If serviceProvider IsNot Nothing Then
            hidden = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HiddenField)), HiddenField)
        Else
            hidden = New HiddenField()
        End If
        hidden.TemplateControl = Me
        hidden.ID = "hfHttpMethod"
        AddHandler hidden.DataBinding, AddressOf Me.__DataBinding__control28
        Me.__PageInspector_SetTraceData(New Object() {hidden, Nothing, 3914, 86, False})
        Return hidden
    End Function

    Public Sub __DataBinding__control28(sender As Object, e As EventArgs)
        Dim hidden As HiddenField = CType(sender, HiddenField)
        Dim dataContainer As IDataItemContainer = CType(hidden.BindingContainer, IDataItemContainer)
        hidden.Value = Convert.ToString(Me.Eval("HttpMethod"), CultureInfo.CurrentCulture)
    End Sub

    <DebuggerNonUserCode>
    Private Function __BuildControl__control29() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "                                ")
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4000, 33, True})
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control30() As HiddenField
        Dim serviceProvider As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim hidden As HiddenField
        If serviceProvider IsNot Nothing Then
            hidden = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HiddenField)), HiddenField)
        Else
            hidden = New HiddenField()
        End If
        hidden.TemplateControl = Me
        hidden.ID = "hfErrorMessage"
        AddHandler hidden.DataBinding, AddressOf Me.__DataBinding__control30
        Me.__PageInspector_SetTraceData(New Object() {hidden, Nothing, 4033, 90, False})
        Return hidden
    End Function

    Public Sub __DataBinding__control30(sender As Object, e As EventArgs)
        Dim hidden As HiddenField = CType(sender, HiddenField)
        Dim dataContainer As IDataItemContainer = CType(hidden.BindingContainer, IDataItemContainer)
        hidden.Value = Convert.ToString(Me.Eval("ErrorMessage"), CultureInfo.CurrentCulture)
    End Sub

    <DebuggerNonUserCode>
    Private Function __BuildControl__control31() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "                                ")
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4123, 33, True})
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control32() As HiddenField
        Dim serviceProvider As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim hidden As HiddenField
        If serviceProvider IsNot Nothing Then
            hidden = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HiddenField)), HiddenField)
        Else
            hidden = New HiddenField()
        End If
        hidden.TemplateControl = Me
        hidden.ID = "hfInnerErrorMessage"
        AddHandler hidden.DataBinding, AddressOf Me.__DataBinding__control32
        Me.__PageInspector_SetTraceData(New Object() {hidden, Nothing, 4156, 100, False})
        Return hidden
    End Function

    Public Sub __DataBinding__control32(sender As Object, e As EventArgs)
        Dim hidden As HiddenField = CType(sender, HiddenField)
        Dim dataContainer As IDataItemContainer = CType(hidden.BindingContainer, IDataItemContainer)
        hidden.Value = Convert.ToString(Me.Eval("InnerErrorMessage"), CultureInfo.CurrentCulture)
    End Sub

    <DebuggerNonUserCode>
    Private Function __BuildControl__control33() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "                                ")
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4256, 33, True})
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control34() As HiddenField
        Dim serviceProvider As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim hidden As HiddenField
        If serviceProvider IsNot Nothing Then
            hidden = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HiddenField)), HiddenField)
        Else
            hidden = New HiddenField()
        End If
        hidden.TemplateControl = Me
        hidden.ID = "hfSourcePage"
        AddHandler hidden.DataBinding, AddressOf Me.__DataBinding__control34
        Me.__PageInspector_SetTraceData(New Object() {hidden, Nothing, 4289, 86, False})
        Return hidden
    End Function

    Public Sub __DataBinding__control34(sender As Object, e As EventArgs)
        Dim hidden As HiddenField = CType(sender, HiddenField)
        Dim dataContainer As IDataItemContainer = CType(hidden.BindingContainer, IDataItemContainer)
        hidden.Value = Convert.ToString(Me.Eval("SourcePage"), CultureInfo.CurrentCulture)
    End Sub

    <DebuggerNonUserCode>
    Private Function __BuildControl__control35() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "                                ")
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4375, 33, True})
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control36() As HiddenField
        Dim serviceProvider As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim hidden As HiddenField
        If serviceProvider IsNot Nothing Then
            hidden = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HiddenField)), HiddenField)
        Else
            hidden = New HiddenField()
        End If
        hidden.TemplateControl = Me
        hidden.ID = "hfSourceIp"
        AddHandler hidden.DataBinding, AddressOf Me.__DataBinding__control36
        Me.__PageInspector_SetTraceData(New Object() {hidden, Nothing, 4408, 82, False})
        Return hidden
    End Function

    Public Sub __DataBinding__control36(sender As Object, e As EventArgs)
        Dim hidden As HiddenField = CType(sender, HiddenField)
        Dim dataContainer As IDataItemContainer = CType(hidden.BindingContainer, IDataItemContainer)
        hidden.Value = Convert.ToString(Me.Eval("SourceIp"), CultureInfo.CurrentCulture)
    End Sub

    <DebuggerNonUserCode>
    Private Function __BuildControl__control37() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "                                ")
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4490, 33, True})
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control38() As HiddenField
        Dim serviceProvider As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim hidden As HiddenField
        If serviceProvider IsNot Nothing Then
            hidden = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HiddenField)), HiddenField)
        Else
            hidden = New HiddenField()
        End If
        hidden.TemplateControl = Me
        hidden.ID = "hfUserAgent"
        AddHandler hidden.DataBinding, AddressOf Me.__DataBinding__control38
        Me.__PageInspector_SetTraceData(New Object() {hidden, Nothing, 4523, 84, False})
        Return hidden
    End Function

    Public Sub __DataBinding__control38(sender As Object, e As EventArgs)
        Dim hidden As HiddenField = CType(sender, HiddenField)
        Dim dataContainer As IDataItemContainer = CType(hidden.BindingContainer, IDataItemContainer)
        hidden.Value = Convert.ToString(Me.Eval("UserAgent"), CultureInfo.CurrentCulture)
    End Sub

    <DebuggerNonUserCode>
    Private Function __BuildControl__control39() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "                                ")
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4607, 33, True})
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control40() As HiddenField
        Dim serviceProvider As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim hidden As HiddenField
        If serviceProvider IsNot Nothing Then
            hidden = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HiddenField)), HiddenField)
        Else
            hidden = New HiddenField()
        End If
        hidden.TemplateControl = Me
        hidden.ID = "hfStackTrace"
        AddHandler hidden.DataBinding, AddressOf Me.__DataBinding__control40
        Me.__PageInspector_SetTraceData(New Object() {hidden, Nothing, 4640, 86, False})
        Return hidden
    End Function

    Public Sub __DataBinding__control40(sender As Object, e As EventArgs)
        Dim hidden As HiddenField = CType(sender, HiddenField)
        Dim dataContainer As IDataItemContainer = CType(hidden.BindingContainer, IDataItemContainer)
        hidden.Value = Convert.ToString(Me.Eval("StackTrace"), CultureInfo.CurrentCulture)
    End Sub

    <DebuggerNonUserCode>
    Private Function __BuildControl__control41() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "                            ")
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4726, 29, True})
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Sub __BuildControl__control18(__ctrl As Control)
        Dim parser As IParserAccessor = CType(__ctrl, IParserAccessor)
        parser.AddParsedSubObject(Me.__BuildControl__control19())
        parser.AddParsedSubObject(Me.__BuildControl__control20())
        parser.AddParsedSubObject(Me.__BuildControl__control21())
        parser.AddParsedSubObject(Me.__BuildControl__control22())
        parser.AddParsedSubObject(Me.__BuildControl__control23())
        parser.AddParsedSubObject(Me.__BuildControl__control24())
        parser.AddParsedSubObject(Me.__BuildControl__control25())
        parser.AddParsedSubObject(Me.__BuildControl__control26())
        parser.AddParsedSubObject(Me.__BuildControl__control27())
        parser.AddParsedSubObject(Me.__BuildControl__control28())
        parser.AddParsedSubObject(Me.__BuildControl__control29())
        parser.AddParsedSubObject(Me.__BuildControl__control30())
        parser.AddParsedSubObject(Me.__BuildControl__control31())
        parser.AddParsedSubObject(Me.__BuildControl__control32())
        parser.AddParsedSubObject(Me.__BuildControl__control33())
        parser.AddParsedSubObject(Me.__BuildControl__control34())
        parser.AddParsedSubObject(Me.__BuildControl__control35())
        parser.AddParsedSubObject(Me.__BuildControl__control36())
        parser.AddParsedSubObject(Me.__BuildControl__control37())
        parser.AddParsedSubObject(Me.__BuildControl__control38())
        parser.AddParsedSubObject(Me.__BuildControl__control39())
        parser.AddParsedSubObject(Me.__BuildControl__control40())
        parser.AddParsedSubObject(Me.__BuildControl__control41())
    End Sub

    <DebuggerNonUserCode>
    Private Function __BuildControl__control17() As TemplateField
        Dim column As New TemplateField()
        column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control18), Nothing)
        column.HeaderText = "Details"
        column.HeaderStyle.CssClass = "action-col"
        column.ItemStyle.CssClass = "action-col action-col-tight"
        Return column
    End Function

    <DebuggerNonUserCode>
    Private Sub __BuildControl__control9(__ctrl As DataControlFieldCollection)
        __ctrl.Add(Me.__BuildControl__control10())
        __ctrl.Add(Me.__BuildControl__control11())
        __ctrl.Add(Me.__BuildControl__control12())
        __ctrl.Add(Me.__BuildControl__control13())
        __ctrl.Add(Me.__BuildControl__control14())
        __ctrl.Add(Me.__BuildControl__control15())
        __ctrl.Add(Me.__BuildControl__control16())
        __ctrl.Add(Me.__BuildControl__control17())
    End Sub

    <DebuggerNonUserCode>
    Private Function __BuildControlgvErrors() As GridView
        Dim serviceProvider As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim grid As GridView
        If serviceProvider IsNot Nothing Then
            grid = CType(HttpRuntime.WebObjectActivator.GetService(GetType(GridView)), GridView)
        Else
            grid = New GridView()
        End If
        Me.gvErrors = grid
        grid.TemplateControl = Me
        grid.ApplyStyleSheetSkin(Me)
        grid.ID = "gvErrors"
        grid.AutoGenerateColumns = False
        grid.CssClass = "data-grid history-grid"
        grid.GridLines = GridLines.None
        grid.ShowFooter = False
        grid.EmptyDataText = "No system errors found for the selected criteria."
        Me.__BuildControl__control9(grid.Columns)
        Me.__PageInspector_SetTraceData(New Object() {grid, Nothing, 1980, 2898, False})
        Return grid
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control42() As LiteralControl
        Dim literal As New LiteralControl(vbLf &
            "            </div>" & vbLf &
            "        </article>" & vbLf &
            "    </section>" & vbLf &
            vbLf &
            "    <div id=""systemErrorDetailsModal"" class=""details-modal"" style=""display: none;"" onclick=""closeSystemErrorDetails(event);"">" & vbLf &
            "        <div class=""details-modal-card panel-card"" onclick=""event.stopPropagation();"">" & vbLf &
            "            <div class=""panel-card-header"">" & vbLf &
            "                <div>" & vbLf &
            "                    <span class=""eyebrow"">System Error</span>" & vbLf &
            "                    <h2 id=""systemErrorDetailsTitle"">Error details</h2>" & vbLf &
            "                    <p>Captured request and technical trace.</p>" & vbLf &
            "                </div>" & vbLf &
            "                <button type=""button"" class=""icon-action-button"" title=""Close"" onclick=""closeSystemErrorDetails(); return false;"">" & vbLf &
            "                    <span class=""icon-action icon-action-remove-solid"" aria-hidden=""true"">x</span>" & vbLf &
            "                </button>" & vbLf &
            "            </div>" & vbLf &
            vbLf &
            "            <div class=""details-modal-grid"">" & vbLf &
            "                <div class=""details-item"">" & vbLf &
            "                    <span class=""details-label"">Reference</span>" & vbLf &
            "                    <div id=""detailReferenceCode"" class=""details-value""></div>" & vbLf &
            "                </div>" & vbLf &
            "                <div class=""details-item"">" & vbLf &
            "                    <span class=""details-label"">Date / Time</span>" & vbLf &
            "                    <div id=""detailCreatedOn"" class=""details-value""></div>" & vbLf &
            "                </div>" & vbLf &
            "                <div class=""details-item"">" & vbLf &
            "                    <span class=""details-label"">Login</span>" & vbLf &
            "                    <div id=""detailLoginName"" class=""details-value""></div>" & vbLf &
            "                </div>" & vbLf &
            "                <div class=""details-item"">" & vbLf &
            "                    <span class=""details-label"">IP</span>" & vbLf &
            "                    <div id=""detailSourceIp"" class=""details-value""></div>" & vbLf &
            "                </div>" & vbLf &
            "                <div class=""details-item details-item-wide"">" & vbLf &
            "                    <span class=""details-label"">Request URL</span>" & vbLf &
            "                    <div id=""detailRequestUrl"" class=""details-value""></div>" & vbLf &
            "                </div>" & vbLf &
            "                <div class=""details-item"">" & vbLf &
            "                    <span class=""details-label"">Method</span>" & vbLf &
            "                    <div id=""detailHttpMethod"" class=""details-value""></div>" & vbLf &
            "                </div>" & vbLf &
            "                <div class=""details-item details-item-wide"">" & vbLf &
            "                    <span class=""details-label"">Source page</span>" & vbLf &
            "                    <div id=""detailSourcePage"" class=""details-value""></div>" & vbLf &
            "                </div>" & vbLf &
            "                <div class=""details-item details-item-wide"">" & vbLf &
            "                    <span class=""details-label"">Error message</span>" & vbLf &
            "                    <div id=""detailErrorMessage"" class=""details-value details-value-block""></div>" & vbLf &
            "                </div>" & vbLf &
            "                <div class=""details-item details-item-wide"">" & vbLf &
            "                    <span class=""details-label"">Inner error</span>" & vbLf &
            "                    <div id=""detailInnerErrorMessage"" class=""details-value details-value-block""></div>" & vbLf &
            "                </div>" & vbLf &
            "                <div class=""details-item details-item-wide"">" & vbLf &
            "                    <span class=""details-label"">User agent</span>" & vbLf &
            "                    <div id=""detailUserAgent"" class=""details-value details-value-block""></div>" & vbLf &
            "                </div>" & vbLf &
            "                <div class=""details-item details-item-wide"">" & vbLf &
            "                    <span class=""details-label"">Stack trace</span>" & vbLf &
            "                    <pre id=""detailStackTrace"" class=""details-stacktrace""></pre>" & vbLf &
            "                </div>" & vbLf &
            "            </div>" & vbLf &
            "        </div>" & vbLf &
            "    </div>" & vbLf &
            vbLf &
            "    <script type=""text/javascript"">" & vbLf &
            "        function openSystemErrorDetails(button) {" & vbLf &
            "            var row = button.closest('tr');" & vbLf &
            "            if (!row) return;" & vbLf &
            vbLf &
            "            setDetailsValue('detailReferenceCode', getHiddenValue(row, 'hfReferenceCode'));" & vbLf &
            "            setDetailsValue('detailCreatedOn', getHiddenValue(row, 'hfCreatedOn'));" & vbLf &
            "            setDetailsValue('detailLoginName', getHiddenValue(row, 'hfLoginName'));" & vbLf &
            "            setDetailsValue('detailRequestUrl', getHiddenValue(row, 'hfRequestUrl'));" & vbLf &
            "            setDetailsValue('detailHttpMethod', getHiddenValue(row, 'hfHttpMethod'));" & vbLf &
            "            setDetailsValue('detailErrorMessage', getHiddenValue(row, 'hfErrorMessage'));" & vbLf &
            "            setDetailsValue('detailInnerErrorMessage', getHiddenValue(row, 'hfInnerErrorMessage'));" & vbLf &
            "            setDetailsValue('detailSourcePage', getHiddenValue(row, 'hfSourcePage'));" & vbLf &
            "            setDetailsValue('detailSourceIp', getHiddenValue(row, 'hfSourceIp'));" & vbLf &
            "            setDetailsValue('detailUserAgent', getHiddenValue(row, 'hfUserAgent'));" & vbLf &
            "            setDetailsValue('detailStackTrace', getHiddenValue(row, 'hfStackTrace'));" & vbLf &
            vbLf &
            "            var modal = document.getElementById('systemErrorDetailsModal');" & vbLf &
            "            if (modal) {" & vbLf &
            "                modal.style.display = 'flex';" & vbLf &
            "            }" & vbLf &
            "        }" & vbLf &
            vbLf &
            "        function closeSystemErrorDetails(event) {" & vbLf &
            "            if (event && event.target && event.target !== event.currentTarget) {" & vbLf &
            "                return;" & vbLf &
            "            }" & vbLf &
            vbLf &
            "            var modal = document.getElementById('systemErrorDetailsModal');" & vbLf &
            "            if (modal) {" & vbLf &
            "                modal.style.display = 'none';" & vbLf &
            "            }" & vbLf &
            "        }" & vbLf &
            vbLf &
            "        function getHiddenValue(row, suffix) {" & vbLf &
            "            var field = row.querySelector('[id$=""' + suffix + '""]');" & vbLf &
            "            return field ? field.value : '';" & vbLf &
            "        }" & vbLf &
            vbLf &
            "        function setDetailsValue(id, value) {" & vbLf &
            "            var target = document.getElementById(id);" & vbLf &
            "            if (!target) return;" & vbLf &
            "            target.textContent = value && value.length ? value : 'Not available';" & vbLf &
            "        }" & vbLf &
            "    </script>" & vbLf)
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4878, 5428, True})
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Sub __BuildControlContent2(__ctrl As Control)
        Dim parser As IParserAccessor = CType(__ctrl, IParserAccessor)
        parser.AddParsedSubObject(Me.__BuildControl__control3())
        parser.AddParsedSubObject(Me.__BuildControltxtFromDate())
        parser.AddParsedSubObject(Me.__BuildControl__control4())
        parser.AddParsedSubObject(Me.__BuildControltxtToDate())
        parser.AddParsedSubObject(Me.__BuildControl__control5())
        parser.AddParsedSubObject(Me.__BuildControltxtKeyword())
        parser.AddParsedSubObject(Me.__BuildControl__control6())
        parser.AddParsedSubObject(Me.__BuildControlbtnSearch())
        parser.AddParsedSubObject(Me.__BuildControl__control7())
        parser.AddParsedSubObject(Me.__BuildControllblMessage())
        parser.AddParsedSubObject(Me.__BuildControl__control8())
        parser.AddParsedSubObject(Me.__BuildControlgvErrors())
        parser.AddParsedSubObject(Me.__BuildControl__control42())
    End Sub

    <DebuggerNonUserCode>
    Private Sub __BuildControlTree(__ctrl As reports_systemerrors_aspx)
        __ctrl.MasterPageFile = "~/MasterPages/Site.master"
        Me.InitializeCulture()
        Me.AddContentTemplate("TitleContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlContent1)))
        Me.AddContentTemplate("MainContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlContent2)))
        Dim parser As IParserAccessor = CType(__ctrl, IParserAccessor)
        parser.AddParsedSubObject(New LiteralControl(vbLf))
        parser.AddParsedSubObject(New LiteralControl(vbLf))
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
        Return -621992858
    End Function

    <DebuggerNonUserCode>
    Public Overrides Sub ProcessRequest(context As HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
