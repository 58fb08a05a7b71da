Imports System.Web.UI.WebControls
Imports System.Web.UI
Namespace ASP
''' <summary>
''' This is the page type for ~/CashSessionEntry.aspx. It builds the cash session form and assigns
''' each control to the matching field of CashSessionEntryPage.
''' </summary>
<System.Runtime.CompilerServices.CompilerGlobalScope()>  _
Public Class cashsessionentry_aspx
Inherits CashSessionEntryPage
Implements System.Web.SessionState.IRequiresSessionState


    
    ''' <summary>
    ''' Builds the only child of the TitleContent template: a literal holding the page's title text.
    ''' It does not place itself anywhere. It is returned to __BuildControlCashSessionTitleContent,
    ''' which appends it to the container that the master supplies.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control2() As System.Web.UI.LiteralControl
        ' A LiteralControl writes its text exactly as given, with no encoding and no wrapping
        ' element. Here that renders the words Cash Session unchanged on every request.
        Dim __ctrl As New System.Web.UI.LiteralControl("Cash Session")
        
        ' Setting TemplateControl to this page means any relative path or template lookup made by
        ' the control is resolved against this page rather than against the master.
        __ctrl.TemplateControl = Me
' The control, Nothing and the trailing numbers and flag go to the trace helper unchanged. When
' the helper was not found, __PageInspector_SetTraceData returns at once and the control is left
' as built.
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 315, 12, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' The trace helper type is looked up by its full assembly-qualified name. If that assembly
    ''' cannot be loaded, the lookup returns Nothing instead of throwing, and page tracing simply
    ''' stays off.
    ''' </summary>
    Private Shared Function __PageInspector_LoadHelper(helperName As String) As System.Reflection.MethodInfo
        ' With False for throwOnError and False for ignoreCase, the lookup is exact and quiet: a
        ' missing or unloadable assembly yields Nothing instead of an exception escaping the
        ' shared field initializer.
        Dim helperType = Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=17.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
        If helperType IsNot Nothing Then
            ' GetMethod with only a name searches public members. If no method of that name exists
            ' it returns Nothing, which leaves the shared method field empty and tracing off, the
            ' same as a failed type lookup.
            Return helperType.GetMethod(helperName)
        End If
        ' Reached only when the type lookup failed, so the shared field below starts as Nothing.
        Return Nothing
    End Function
    
    ''' <summary>
    ''' This is resolved once, when the type is first used. If it is Nothing then, every trace call
    ''' on every instance is skipped for the life of the app domain.
    ''' </summary>
    Private Shared __PageInspector_SetTraceDataMethod As System.Reflection.MethodInfo = __PageInspector_LoadHelper("SetTraceData")
    
    ''' <summary>
    ''' Every trace call in this class funnels through here. ParamArray packs the arguments into one
    ''' Object array, so each call site can pass a control, Nothing, two numbers and a flag without
    ''' a typed signature on this side.
    ''' </summary>
    Private Sub __PageInspector_SetTraceData(ParamArray parameters() As Object)
        ' The shared field is read on each call. If the helper itself throws, Invoke wraps the
        ' exception in TargetInvocationException, and it propagates out of whichever build method
        ' made the call, stopping construction of the tree.
        If __PageInspector_SetTraceDataMethod IsNot Nothing Then
            ' The helper method is static, so Invoke gets Nothing as its target, and the parameter
            ' array is passed through as given.
            __PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
        End If
    End Sub
    
    
    ''' <summary>
    ''' Template callback for TitleContent. The master calls it with the container for its
    ''' TitleContent placeholder, and it appends the one title literal to that container.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Sub __BuildControlCashSessionTitleContent(ByVal __ctrl As System.Web.UI.Control)
        
        ' The container is used through IParserAccessor so children are appended the same way the
        ' page parser appends them. For a plain container, AddParsedSubObject adds the object to
        ' its Controls collection.
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        
        ' The literal is created only now, while the template runs, so it never exists on the page
        ' without a container.
        Dim __ctrl2 As System.Web.UI.LiteralControl = Me.__BuildControl__control2()
        parser.AddParsedSubObject(__ctrl2)
        
    End Sub
    
    ''' <summary>
    ''' Opens the section and article wrappers and leaves indentation for the hidden field that
    ''' follows. These tags stay open until the literal from __BuildControl__control56 closes them,
    ''' so these two literals must remain the first and last children of MainContent.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control3() As System.Web.UI.LiteralControl
        Dim __ctrl As New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(10) & "    <section class=""security-page"">" & Global.Microsoft.VisualBasic.ChrW(10) & "        <article class=""panel-card security-card"">" & Global.Microsoft.VisualBasic.ChrW(10) & "            ")
        
        __ctrl.TemplateControl = Me
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 433, 100, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Builds the hidden field that carries the session id between browser and server. It renders
    ''' as an input of type hidden with no visible text and sits outside every panel.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControlhidSessionId() As System.Web.UI.WebControls.HiddenField
        Dim __ctrl As System.Web.UI.WebControls.HiddenField
        ' When an object activator is registered, controls come from it instead of New. If it
        ' returns Nothing for this type, the next assignment throws NullReferenceException.
        If (HttpRuntime.WebObjectActivator Is Nothing) Then
            __ctrl = New System.Web.UI.WebControls.HiddenField()
        Else
            ' CType throws InvalidCastException if the activator returns an object of some other
            ' type. The same holds for every control in this class that is built through the
            ' activator.
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.HiddenField)),System.Web.UI.WebControls.HiddenField)
        End If
        ' The base page field is assigned before any property is set, so the field and the tree
        ' hold the same instance.
        Me.hidSessionId = __ctrl
        __ctrl.TemplateControl = Me
        
        ' The value round-trips through the browser on every postback. Until one is assigned, it
        ' holds and posts an empty string.
        __ctrl.ID = "hidSessionId"
' The field is traced after its ID is set, so the control handed to the helper already carries its
' final ID.
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 533, 52, false)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Opens the heading block: a section-heading div, an inner div and an h2. With litHeading and
    ''' the literal from __BuildControl__control5, it renders as &lt;h2&gt;New Opening
    ''' Cash&lt;/h2&gt; followed by an opening &lt;p&gt;, until page code replaces the heading text.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control4() As System.Web.UI.LiteralControl
        Dim __ctrl As New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(10) & "            <div class=""section-heading"">" & Global.Microsoft.VisualBasic.ChrW(10) & "                <div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                    <h2>")
        
        __ctrl.TemplateControl = Me
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 585, 89, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Builds the Literal for the page heading. Being a Literal, not a Label, it renders its text
    ''' alone, with no span and no id attribute, so CSS can reach it only through the surrounding
    ''' h2.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControllitHeading() As System.Web.UI.WebControls.Literal
        Dim __ctrl As System.Web.UI.WebControls.Literal
        If (HttpRuntime.WebObjectActivator Is Nothing) Then
            __ctrl = New System.Web.UI.WebControls.Literal()
        Else
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.Literal)),System.Web.UI.WebControls.Literal)
        End If
        ' The page field is assigned before ID and Text are set, so code that reads litHeading
        ' later works on the very object in the tree. Assigning a new object to the field would
        ' not change what renders.
        Me.litHeading = __ctrl
        __ctrl.TemplateControl = Me
        
        ' The ID also keys the control's view state. A Text change made during one request is
        ' carried across postbacks while view state is on and the ID stays the same.
        __ctrl.ID = "litHeading"
        
        ' This is only the initial heading. A Literal writes Text into the page as is, without
        ' HTML encoding.
        __ctrl.Text = "New Opening Cash"
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 674, 70, false)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Closes the heading h2 and opens the paragraph that litSubheading fills, so the two texts
    ''' stay in separate elements.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control5() As System.Web.UI.LiteralControl
        Dim __ctrl As New System.Web.UI.LiteralControl("</h2>" & Global.Microsoft.VisualBasic.ChrW(10) & "                    <p>")
        
        __ctrl.TemplateControl = Me
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 744, 29, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Builds the Literal for the sub-heading paragraph. Like litHeading, it writes raw text with
    ''' no encoding and no wrapping element of its own.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControllitSubheading() As System.Web.UI.WebControls.Literal
        Dim __ctrl As System.Web.UI.WebControls.Literal
        If (HttpRuntime.WebObjectActivator Is Nothing) Then
            __ctrl = New System.Web.UI.WebControls.Literal()
        Else
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.Literal)),System.Web.UI.WebControls.Literal)
        End If
        Me.litSubheading = __ctrl
        __ctrl.TemplateControl = Me
        
        __ctrl.ID = "litSubheading"
        
        ' As with the heading, this is the text on the first request. A value set later in the
        ' request replaces it and, once tracked, is kept in view state.
        __ctrl.Text = "Open a cash session, capture deposits, and close with counted cash."
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 773, 124, false)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Closes the sub-heading paragraph and the inner div but leaves the section-heading div open,
    ''' so the back link renders inside the heading block, next to the titles.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control6() As System.Web.UI.LiteralControl
        Dim __ctrl As New System.Web.UI.LiteralControl("</p>" & Global.Microsoft.VisualBasic.ChrW(10) & "                </div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                ")
        
        __ctrl.TemplateControl = Me
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 897, 44, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Supplies the visible text of the back link. It is never added as a child of its own; its
    ''' text is folded into the link.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control7() As System.Web.UI.LiteralControl
        Dim __ctrl As New System.Web.UI.LiteralControl("Back to Cash Sessions")
        
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 1073, 21, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Builds the link back to the cash session list. It renders as an anchor whose href is the
    ''' list address resolved against the application root.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControllnkBackToList() As System.Web.UI.WebControls.HyperLink
        Dim __ctrl As System.Web.UI.WebControls.HyperLink
        If (HttpRuntime.WebObjectActivator Is Nothing) Then
            __ctrl = New System.Web.UI.WebControls.HyperLink()
        Else
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.HyperLink)),System.Web.UI.WebControls.HyperLink)
        End If
        ' The field is set first, so page code holding lnkBackToList sees the same link that
        ' renders, including its resolved target.
        Me.lnkBackToList = __ctrl
        __ctrl.TemplateControl = Me
        ' The theme skin is applied before the explicit properties below. That lets CssClass and
        ' the other values set here win over the skin's values.
        __ctrl.ApplyStyleSheetSkin(Me)
        
        __ctrl.ID = "lnkBackToList"
        
        ' "~/" is resolved against the application root when the link renders, so the target stays
        ' correct under a virtual directory.
        __ctrl.NavigateUrl = "~/CashSessions.aspx"
        
        ' The three space-separated classes render in one class attribute. CssClass is a single
        ' string, so a skin's CssClass is replaced by this value rather than merged with it.
        __ctrl.CssClass = "button button-secondary button-inline"
        
        ' The link text comes from a literal rather than from a Text setting, mirroring how the
        ' markup nests text inside the link.
        Dim __ctrl5 As System.Web.UI.LiteralControl = Me.__BuildControl__control7()
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        
        ' For a HyperLink with no child controls yet, AddParsedSubObject copies a literal's text
        ' into the link's Text instead of adding a child, so the anchor renders Back to Cash
        ' Sessions as its text.
        parser.AddParsedSubObject(__ctrl5)
        
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 941, 169, false)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Closes the section-heading div and leaves a blank line before the message label, which
    ''' therefore renders below the heading block.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control8() As System.Web.UI.LiteralControl
        Dim __ctrl As New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(10) & "            </div>" & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(10) & "            ")
        
        __ctrl.TemplateControl = Me
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 1110, 33, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Builds the status message label. Until page code sets Text, it renders as an empty span
    ''' carrying the status-message class, taking up no text space.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControllblMessage() As System.Web.UI.WebControls.Label
        Dim __ctrl As System.Web.UI.WebControls.Label
        If (HttpRuntime.WebObjectActivator Is Nothing) Then
            __ctrl = New System.Web.UI.WebControls.Label()
        Else
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.Label)),System.Web.UI.WebControls.Label)
        End If
        ' The field lets page code write a message directly without searching the control tree.
        Me.lblMessage = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        
        __ctrl.ID = "lblMessage"
        
        ' A Label writes Text without HTML encoding, so any message text assigned here appears as
        ' markup in the page.
        __ctrl.CssClass = "status-message"
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 1143, 70, false)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Only whitespace between the message label and the audit panel. It contains no markup and
    ''' renders even while the panel is hidden.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control9() As System.Web.UI.LiteralControl
        Dim __ctrl As New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(10) & "            ")
        
        __ctrl.TemplateControl = Me
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 1213, 14, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Opens the audit grid and its first cell, captioned User. Each following literal closes the
    ''' previous cell and opens the next, so the five value labels each fall into their own cell, in
    ''' the order User, Opened, Last updated, Closed, Status.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control10() As System.Web.UI.LiteralControl
        Dim __ctrl As New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(10) & "                <div class=""voucher-audit-grid"">" & Global.Microsoft.VisualBasic.ChrW(10) & "                    <div><label>User</label>")
        
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 1314, 94, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Builds the value label for the assigned user. With no Text, it renders as an empty span
    ''' until page code fills it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControllblAssignedUserAudit() As System.Web.UI.WebControls.Label
        Dim __ctrl As System.Web.UI.WebControls.Label
        If (HttpRuntime.WebObjectActivator Is Nothing) Then
            __ctrl = New System.Web.UI.WebControls.Label()
        Else
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.Label)),System.Web.UI.WebControls.Label)
        End If
        Me.lblAssignedUserAudit = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        
        __ctrl.ID = "lblAssignedUserAudit"
        
        ' All five audit labels get the same voucher-audit-value class, so they share one style
        ' and differ only in their ids.
        __ctrl.CssClass = "voucher-audit-value"
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 1408, 85, false)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Closes the User cell and opens the Opened cell, with its caption written as a plain label
    ''' element.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control11() As System.Web.UI.LiteralControl
        Dim __ctrl As New System.Web.UI.LiteralControl("</div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                    <div><label>Opened</label>")
        
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 1493, 53, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Builds the value label for when the session was opened. Its text is whatever page code
    ''' assigns; no date format is applied here.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControllblOpenedAudit() As System.Web.UI.WebControls.Label
        Dim __ctrl As System.Web.UI.WebControls.Label
        If (HttpRuntime.WebObjectActivator Is Nothing) Then
            __ctrl = New System.Web.UI.WebControls.Label()
        Else
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.Label)),System.Web.UI.WebControls.Label)
        End If
        Me.lblOpenedAudit = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        
        __ctrl.ID = "lblOpenedAudit"
        
        __ctrl.CssClass = "voucher-audit-value"
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 1546, 79, false)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Closes the Opened cell and opens the Last updated cell.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control12() As System.Web.UI.LiteralControl
        Dim __ctrl As New System.Web.UI.LiteralControl("</div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                    <div><label>Last updated</label>")
        
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 1625, 59, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Builds the value label for the last update time. Like the other audit values, it is display
    ''' only and posts nothing back.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControllblModifiedAudit() As System.Web.UI.WebControls.Label
        Dim __ctrl As System.Web.UI.WebControls.Label
        If (HttpRuntime.WebObjectActivator Is Nothing) Then
            __ctrl = New System.Web.UI.WebControls.Label()
        Else
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.Label)),System.Web.UI.WebControls.Label)
        End If
        Me.lblModifiedAudit = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        
        __ctrl.ID = "lblModifiedAudit"
        
        __ctrl.CssClass = "voucher-audit-value"
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 1684, 81, false)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Closes the Last updated cell and opens the Closed cell.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control13() As System.Web.UI.LiteralControl
        Dim __ctrl As New System.Web.UI.LiteralControl("</div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                    <div><label>Closed</label>")
        
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 1765, 53, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Builds the value label for when the session was closed. It stays an empty span until page
    ''' code sets its text.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControllblClosedAudit() As System.Web.UI.WebControls.Label
        Dim __ctrl As System.Web.UI.WebControls.Label
        If (HttpRuntime.WebObjectActivator Is Nothing) Then
            __ctrl = New System.Web.UI.WebControls.Label()
        Else
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.Label)),System.Web.UI.WebControls.Label)
        End If
        Me.lblClosedAudit = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        
        __ctrl.ID = "lblClosedAudit"
        
        __ctrl.CssClass = "voucher-audit-value"
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 1818, 79, false)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Closes the Closed cell and opens the Status cell, the last of the five.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control14() As System.Web.UI.LiteralControl
        Dim __ctrl As New System.Web.UI.LiteralControl("</div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                    <div><label>Status</label>")
        
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 1897, 53, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Builds the value label for the session status, the final audit value.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControllblSessionStatus() As System.Web.UI.WebControls.Label
        Dim __ctrl As System.Web.UI.WebControls.Label
        If (HttpRuntime.WebObjectActivator Is Nothing) Then
            __ctrl = New System.Web.UI.WebControls.Label()
        Else
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.Label)),System.Web.UI.WebControls.Label)
        End If
        Me.lblSessionStatus = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        
        __ctrl.ID = "lblSessionStatus"
        
        __ctrl.CssClass = "voucher-audit-value"
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 1950, 81, false)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Closes the Status cell and the audit grid div, ending the panel's content. Nothing follows
    ''' it inside the panel.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control15() As System.Web.UI.LiteralControl
        Dim __ctrl As New System.Web.UI.LiteralControl("</div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                </div>" & Global.Microsoft.VisualBasic.ChrW(10) & "            ")
        
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 2031, 42, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' The audit panel holds five read-only labels: user, opened, last updated, closed and status.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControlpnlAudit() As System.Web.UI.WebControls.Panel
        Dim __ctrl As System.Web.UI.WebControls.Panel
        If (HttpRuntime.WebObjectActivator Is Nothing) Then
            __ctrl = New System.Web.UI.WebControls.Panel()
        Else
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.Panel)),System.Web.UI.WebControls.Panel)
        End If
        ' The field gives page code one switch, pnlAudit.Visible, to show or hide the five audit
        ' labels together.
        Me.pnlAudit = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        
        __ctrl.ID = "pnlAudit"
        
        ' A Panel renders as a div, so this class goes on the div that wraps the whole audit grid.
        __ctrl.CssClass = "voucher-audit-panel"
        
        ' The panel starts hidden, and a hidden panel renders none of its children. The audit
        ' labels reach the browser only after Visible is set True.
        __ctrl.Visible = false
        
        ' Only the leading literal is built at its declaration. Every other child is built just
        ' before it is appended, so building and appending run in one pass from top to bottom.
        Dim __ctrl10 As System.Web.UI.LiteralControl = Me.__BuildControl__control10()
        Dim __ctrl11 As System.Web.UI.WebControls.Label
        Dim __ctrl12 As System.Web.UI.LiteralControl
        Dim __ctrl13 As System.Web.UI.WebControls.Label
        Dim __ctrl14 As System.Web.UI.LiteralControl
        Dim __ctrl15 As System.Web.UI.WebControls.Label
        Dim __ctrl16 As System.Web.UI.LiteralControl
        Dim __ctrl17 As System.Web.UI.WebControls.Label
        Dim __ctrl18 As System.Web.UI.LiteralControl
        Dim __ctrl19 As System.Web.UI.WebControls.Label
        Dim __ctrl20 As System.Web.UI.LiteralControl
        ' Children are added to the panel's own Controls collection. The panel is not in the page
        ' yet; they join the page together when the panel itself is appended to MainContent.
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        
        ' Render order follows these AddParsedSubObject calls, not the numbering of the local
        ' variables. Moving a call moves its markup on the page.
        parser.AddParsedSubObject(__ctrl10)
        
        ' The user value comes first, right after the literal that supplies its User caption.
        __ctrl13 = Me.__BuildControllblAssignedUserAudit()
        parser.AddParsedSubObject(__ctrl13)
        
        __ctrl14 = Me.__BuildControl__control11()
        parser.AddParsedSubObject(__ctrl14)
        
        __ctrl15 = Me.__BuildControllblOpenedAudit()
        parser.AddParsedSubObject(__ctrl15)
        
        __ctrl16 = Me.__BuildControl__control12()
        parser.AddParsedSubObject(__ctrl16)
        
        __ctrl17 = Me.__BuildControllblModifiedAudit()
        parser.AddParsedSubObject(__ctrl17)
        
        __ctrl18 = Me.__BuildControl__control13()
        parser.AddParsedSubObject(__ctrl18)
        
        __ctrl19 = Me.__BuildControllblClosedAudit()
        parser.AddParsedSubObject(__ctrl19)
        
        __ctrl20 = Me.__BuildControl__control14()
        parser.AddParsedSubObject(__ctrl20)
        
        ' The status label is built last among the labels. The literal appended after it closes
        ' the final cell and the grid.
        __ctrl11 = Me.__BuildControllblSessionStatus()
        parser.AddParsedSubObject(__ctrl11)
        
        __ctrl12 = Me.__BuildControl__control15()
        parser.AddParsedSubObject(__ctrl12)
        
' The panel goes to the trace helper only after all ten of its children are in place.
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 1227, 858, false)
        Return __ctrl
        
    End Function
    
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control16() As System.Web.UI.LiteralControl
        ' Opens the three-column grid of the opening form and its first cell with the Opening date
        ' caption. The grid holds date, cash account and user, and is closed by the literal from
        ' __BuildControl__control19.
        Dim __ctrl As New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(10) & "            <div class=""security-form-grid security-form-grid-three"">" & Global.Microsoft.VisualBasic.ChrW(10) & "                <div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                    <label for=""txtSessionDate"">Opening date</label>" & Global.Microsoft.VisualBasic.ChrW(10) & "                    ")
        
        __ctrl.TemplateControl = Me
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 2085, 183, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Builds the opening date input. It sits directly in MainContent, outside every panel, so it
    ''' is rendered and posted on every request.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControltxtSessionDate() As System.Web.UI.WebControls.TextBox
        Dim __ctrl As System.Web.UI.WebControls.TextBox
        If (HttpRuntime.WebObjectActivator Is Nothing) Then
            __ctrl = New System.Web.UI.WebControls.TextBox()
        Else
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.TextBox)),System.Web.UI.WebControls.TextBox)
        End If
        Me.txtSessionDate = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        
        __ctrl.ID = "txtSessionDate"
        
        ' The text-input class is shared by every editable field on the page and by the read-only
        ' expected closing label, so one style change reaches all of them.
        __ctrl.CssClass = "text-input"
        
        ' Date mode renders an HTML date input, which posts and accepts values only as yyyy-MM-dd.
        ' Text set in any other form shows as an empty field in the browser.
        __ctrl.TextMode = System.Web.UI.WebControls.TextBoxMode.Date
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 2268, 88, false)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Closes the date cell and opens the cash account cell.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control17() As System.Web.UI.LiteralControl
        Dim __ctrl As New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(10) & "                </div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                <div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                    <label for=""ddlCashAccount"">Cash account</label>" & Global.Microsoft.VisualBasic.ChrW(10) & "                    ")
        
        __ctrl.TemplateControl = Me
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 2356, 135, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Builds the cash account list. No items are added here, so until page code fills it the list
    ''' renders empty and its SelectedIndex is -1.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControlddlCashAccount() As System.Web.UI.WebControls.DropDownList
        Dim __ctrl As System.Web.UI.WebControls.DropDownList
        If (HttpRuntime.WebObjectActivator Is Nothing) Then
            __ctrl = New System.Web.UI.WebControls.DropDownList()
        Else
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.DropDownList)),System.Web.UI.WebControls.DropDownList)
        End If
        Me.ddlCashAccount = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        
        __ctrl.ID = "ddlCashAccount"
        
        __ctrl.CssClass = "text-input"
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 2491, 77, false)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Closes the cash account cell and opens the user cell.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control18() As System.Web.UI.LiteralControl
        Dim __ctrl As New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(10) & "                </div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                <div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                    <label for=""ddlAssignedUser"">User</label>" & Global.Microsoft.VisualBasic.ChrW(10) & "                    ")
        
        __ctrl.TemplateControl = Me
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 2568, 128, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Builds the user list for the session. Like the cash account list it starts with no items;
    ''' items added during a request are saved in view state and return on postback.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControlddlAssignedUser() As System.Web.UI.WebControls.DropDownList
        Dim __ctrl As System.Web.UI.WebControls.DropDownList
        If (HttpRuntime.WebObjectActivator Is Nothing) Then
            __ctrl = New System.Web.UI.WebControls.DropDownList()
        Else
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.DropDownList)),System.Web.UI.WebControls.DropDownList)
        End If
        Me.ddlAssignedUser = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        
        __ctrl.ID = "ddlAssignedUser"
        
        __ctrl.CssClass = "text-input"
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 2696, 78, false)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Closes the user cell and the three-column grid, then opens a two-column grid whose first
    ''' cell holds the opening cash amount.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control19() As System.Web.UI.LiteralControl
        Dim __ctrl As New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(10) & "                </div>" & Global.Microsoft.VisualBasic.ChrW(10) & "            </div>" & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(10) & "            <div class=""security-form-grid security-form-grid-two"">" & Global.Microsoft.VisualBasic.ChrW(10) & "                <div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                    <label for=""txtOpeningAmount"">Opening cash</label>" & Global.Microsoft.VisualBasic.ChrW(10) & "                    ")
        
        __ctrl.TemplateControl = Me
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 2774, 225, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Builds the opening cash box as a plain single-line text input, with no numeric mode, so the
    ''' browser accepts any characters.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControltxtOpeningAmount() As System.Web.UI.WebControls.TextBox
        Dim __ctrl As System.Web.UI.WebControls.TextBox
        If (HttpRuntime.WebObjectActivator Is Nothing) Then
            __ctrl = New System.Web.UI.WebControls.TextBox()
        Else
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.TextBox)),System.Web.UI.WebControls.TextBox)
        End If
        Me.txtOpeningAmount = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        
        __ctrl.ID = "txtOpeningAmount"
        
        __ctrl.CssClass = "text-input"
        
        ' This is the starting text only. The amount comes back as plain text and must be parsed
        ' on the server; it may arrive empty or non-numeric.
        __ctrl.Text = "0.00"
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 2999, 86, false)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Closes the amount cell and its grid, and opens a full-width grid for the opening remarks.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control20() As System.Web.UI.LiteralControl
        Dim __ctrl As New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(10) & "                </div>" & Global.Microsoft.VisualBasic.ChrW(10) & "            </div>" & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(10) & "            <div class=""security-form-grid"">" & Global.Microsoft.VisualBasic.ChrW(10) & "                <div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                    <label for=""txtOpeningRemarks"">Opening remarks</label>" & Global.Microsoft.VisualBasic.ChrW(10) & "                    ")
        
        __ctrl.TemplateControl = Me
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 3085, 206, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Builds the opening remarks box. The deposit and closing remarks boxes use the same four
    ''' settings.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControltxtOpeningRemarks() As System.Web.UI.WebControls.TextBox
        Dim __ctrl As System.Web.UI.WebControls.TextBox
        If (HttpRuntime.WebObjectActivator Is Nothing) Then
            __ctrl = New System.Web.UI.WebControls.TextBox()
        Else
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.TextBox)),System.Web.UI.WebControls.TextBox)
        End If
        Me.txtOpeningRemarks = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        
        __ctrl.ID = "txtOpeningRemarks"
        
        __ctrl.CssClass = "text-input"
        
        ' MultiLine makes the control render as a textarea instead of an input element.
        __ctrl.TextMode = System.Web.UI.WebControls.TextBoxMode.MultiLine
        
        ' Rows sets the visible height to three lines. It does not limit how many lines can be
        ' typed.
        __ctrl.Rows = 3
        
        ' MaxLength only shapes rendering. When the posted value is read on the server, the
        ' TextBox does not trim or reject text longer than 500 characters.
        __ctrl.MaxLength = 500
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 3291, 121, false)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Closes the remarks cell and grid and opens the actions row for the save and clear buttons.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control21() As System.Web.UI.LiteralControl
        Dim __ctrl As New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(10) & "                </div>" & Global.Microsoft.VisualBasic.ChrW(10) & "            </div>" & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(10) & "            <div class=""security-actions"">" & Global.Microsoft.VisualBasic.ChrW(10) & "                ")
        
        __ctrl.TemplateControl = Me
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 3412, 103, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Builds the save button of the opening form. It renders as a submit input, and clicking it
    ''' posts the whole form, including the fields of every rendered panel.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControlbtnSaveSession() As System.Web.UI.WebControls.Button
        Dim __ctrl As System.Web.UI.WebControls.Button
        If (HttpRuntime.WebObjectActivator Is Nothing) Then
            __ctrl = New System.Web.UI.WebControls.Button()
        Else
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.Button)),System.Web.UI.WebControls.Button)
        End If
        Me.btnSaveSession = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        
        __ctrl.ID = "btnSaveSession"
        
        __ctrl.Text = "Save Opening Cash"
        
        ' CausesValidation is left at its default of True, so unlike Clear this button runs any
        ' validators on the page before its click is handled.
        __ctrl.CssClass = "button button-primary"
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 3515, 107, false)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Whitespace between the two buttons, so they render as separate inline items rather than
    ''' touching.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control22() As System.Web.UI.LiteralControl
        Dim __ctrl As New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(10) & "                ")
        
        __ctrl.TemplateControl = Me
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 3622, 17, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Builds the Clear button of the opening form. It also posts the whole form.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControlbtnClear() As System.Web.UI.WebControls.Button
        Dim __ctrl As System.Web.UI.WebControls.Button
        If (HttpRuntime.WebObjectActivator Is Nothing) Then
            __ctrl = New System.Web.UI.WebControls.Button()
        Else
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.Button)),System.Web.UI.WebControls.Button)
        End If
        Me.btnClear = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        
        __ctrl.ID = "btnClear"
        
        __ctrl.Text = "Clear"
        
        __ctrl.CssClass = "button button-secondary"
        
        ' Clear skips page validation, so it still posts back while other fields hold invalid
        ' values.
        __ctrl.CausesValidation = false
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 3639, 116, false)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Closes the actions row and leaves whitespace before the summary panel.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control23() As System.Web.UI.LiteralControl
        Dim __ctrl As New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(10) & "            </div>" & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(10) & "            ")
        
        __ctrl.TemplateControl = Me
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 3755, 33, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Opens the summary block: a divider, the Cash Summary heading and text, the metric grid and
    ''' the first metric. Each next literal closes the previous strong and div and opens the next
    ''' metric, so one metric renders as &lt;div
    ''' class="cash-session-metric"&gt;&lt;span&gt;Opening&lt;/span&gt;&lt;strong&gt;&lt;span
    ''' id=...&gt;value&lt;/span&gt;&lt;/strong&gt;&lt;/div&gt;.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control24() As System.Web.UI.LiteralControl
        Dim __ctrl As New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(10) & "                <div class=""security-divider""></div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                <div class=""section-heading-inline"">" & Global.Microsoft.VisualBasic.ChrW(10) & "                    <h3>Cash Summary</h3>" & Global.Microsoft.VisualBasic.ChrW(10) & "                    <p>Live session movement based on sales, receipts, vouchers, and deposits.</p>" & Global.Microsoft.VisualBasic.ChrW(10) & "                </div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                <div class=""cash-session-summary-grid"">" & Global.Microsoft.VisualBasic.ChrW(10) & "                    <div class=""cash-session-metric""><span>Opening</span><strong>")
        
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 3846, 408, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Builds the opening metric label. No CssClass is set, so it renders as a bare span inside the
    ''' strong element and takes its look from there.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControllblSummaryOpening() As System.Web.UI.WebControls.Label
        Dim __ctrl As System.Web.UI.WebControls.Label
        If (HttpRuntime.WebObjectActivator Is Nothing) Then
            __ctrl = New System.Web.UI.WebControls.Label()
        Else
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.Label)),System.Web.UI.WebControls.Label)
        End If
        Me.lblSummaryOpening = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        
        __ctrl.ID = "lblSummaryOpening"
        
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 4254, 51, false)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Closes the Opening metric and opens the Sales metric.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control25() As System.Web.UI.LiteralControl
        Dim __ctrl As New System.Web.UI.LiteralControl("</strong></div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                    <div class=""cash-session-metric""><span>Sales</span><strong>")
        
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 4305, 95, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Builds the sales metric label. It shows whatever text page code assigns; no number format is
    ''' applied here.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControllblSummarySales() As System.Web.UI.WebControls.Label
        Dim __ctrl As System.Web.UI.WebControls.Label
        If (HttpRuntime.WebObjectActivator Is Nothing) Then
            __ctrl = New System.Web.UI.WebControls.Label()
        Else
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.Label)),System.Web.UI.WebControls.Label)
        End If
        Me.lblSummarySales = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        
        __ctrl.ID = "lblSummarySales"
        
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 4400, 49, false)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Closes the Sales metric and opens the Receipts metric.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control26() As System.Web.UI.LiteralControl
        Dim __ctrl As New System.Web.UI.LiteralControl("</strong></div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                    <div class=""cash-session-metric""><span>Receipts</span><strong>")
        
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 4449, 98, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Builds the receipts metric label.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControllblSummaryReceipts() As System.Web.UI.WebControls.Label
        Dim __ctrl As System.Web.UI.WebControls.Label
        If (HttpRuntime.WebObjectActivator Is Nothing) Then
            __ctrl = New System.Web.UI.WebControls.Label()
        Else
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.Label)),System.Web.UI.WebControls.Label)
        End If
        Me.lblSummaryReceipts = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        
        __ctrl.ID = "lblSummaryReceipts"
        
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 4547, 52, false)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Closes the Receipts metric and opens the Payments metric.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control27() As System.Web.UI.LiteralControl
        Dim __ctrl As New System.Web.UI.LiteralControl("</strong></div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                    <div class=""cash-session-metric""><span>Payments</span><strong>")
        
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 4599, 98, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Builds the payments metric label.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControllblSummaryPayments() As System.Web.UI.WebControls.Label
        Dim __ctrl As System.Web.UI.WebControls.Label
        If (HttpRuntime.WebObjectActivator Is Nothing) Then
            __ctrl = New System.Web.UI.WebControls.Label()
        Else
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.Label)),System.Web.UI.WebControls.Label)
        End If
        Me.lblSummaryPayments = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        
        __ctrl.ID = "lblSummaryPayments"
        
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 4697, 52, false)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Closes the Payments metric and opens the Deposits metric.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control28() As System.Web.UI.LiteralControl
        Dim __ctrl As New System.Web.UI.LiteralControl("</strong></div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                    <div class=""cash-session-metric""><span>Deposits</span><strong>")
        
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 4749, 98, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Builds the deposits metric label. It is a separate control from the deposit grid, so
    ''' recording a deposit does not change it unless page code does.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControllblSummaryDeposits() As System.Web.UI.WebControls.Label
        Dim __ctrl As System.Web.UI.WebControls.Label
        If (HttpRuntime.WebObjectActivator Is Nothing) Then
            __ctrl = New System.Web.UI.WebControls.Label()
        Else
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.Label)),System.Web.UI.WebControls.Label)
        End If
        Me.lblSummaryDeposits = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        
        __ctrl.ID = "lblSummaryDeposits"
        
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 4847, 52, false)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Closes the Deposits metric and opens the Expected closing metric.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control29() As System.Web.UI.LiteralControl
        Dim __ctrl As New System.Web.UI.LiteralControl("</strong></div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                    <div class=""cash-session-metric""><span>Expected closing</span><strong>")
        
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 4899, 106, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Builds the summary's expected closing label. It is a separate control from
    ''' lblExpectedClosingDisplay in the closing panel; each holds its own text, so they show the
    ''' same amount only when both are set.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControllblSummaryExpected() As System.Web.UI.WebControls.Label
        Dim __ctrl As System.Web.UI.WebControls.Label
        If (HttpRuntime.WebObjectActivator Is Nothing) Then
            __ctrl = New System.Web.UI.WebControls.Label()
        Else
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.Label)),System.Web.UI.WebControls.Label)
        End If
        Me.lblSummaryExpected = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        
        __ctrl.ID = "lblSummaryExpected"
        
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 5005, 52, false)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Closes the Expected closing metric and opens the Actual closing metric.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control30() As System.Web.UI.LiteralControl
        Dim __ctrl As New System.Web.UI.LiteralControl("</strong></div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                    <div class=""cash-session-metric""><span>Actual closing</span><strong>")
        
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 5057, 104, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Builds the actual closing metric label. It is display only and is not linked to the counted
    ''' cash box in the closing panel.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControllblSummaryActual() As System.Web.UI.WebControls.Label
        Dim __ctrl As System.Web.UI.WebControls.Label
        If (HttpRuntime.WebObjectActivator Is Nothing) Then
            __ctrl = New System.Web.UI.WebControls.Label()
        Else
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.Label)),System.Web.UI.WebControls.Label)
        End If
        Me.lblSummaryActual = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        
        __ctrl.ID = "lblSummaryActual"
        
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 5161, 50, false)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Closes the Actual closing metric and opens the Difference metric.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control31() As System.Web.UI.LiteralControl
        Dim __ctrl As New System.Web.UI.LiteralControl("</strong></div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                    <div class=""cash-session-metric""><span>Difference</span><strong>")
        
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 5211, 100, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Builds the difference metric label. It holds whatever text page code assigns; no sign or
    ''' format is applied here.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControllblSummaryDifference() As System.Web.UI.WebControls.Label
        Dim __ctrl As System.Web.UI.WebControls.Label
        If (HttpRuntime.WebObjectActivator Is Nothing) Then
            __ctrl = New System.Web.UI.WebControls.Label()
        Else
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.Label)),System.Web.UI.WebControls.Label)
        End If
        Me.lblSummaryDifference = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        
        __ctrl.ID = "lblSummaryDifference"
        
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 5311, 54, false)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Closes the Difference metric and the metric grid, ending the panel's content.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control32() As System.Web.UI.LiteralControl
        Dim __ctrl As New System.Web.UI.LiteralControl("</strong></div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                </div>" & Global.Microsoft.VisualBasic.ChrW(10) & "            ")
        
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 5365, 51, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' The summary panel holds eight metric labels: opening, sales, receipts, payments, deposits,
    ''' expected closing, actual closing and difference.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControlpnlSummary() As System.Web.UI.WebControls.Panel
        Dim __ctrl As System.Web.UI.WebControls.Panel
        If (HttpRuntime.WebObjectActivator Is Nothing) Then
            __ctrl = New System.Web.UI.WebControls.Panel()
        Else
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.Panel)),System.Web.UI.WebControls.Panel)
        End If
        Me.pnlSummary = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        
        ' The panel has no CssClass, so it renders as a plain div carrying only its id.
        __ctrl.ID = "pnlSummary"
        
        ' The panel starts hidden. Its labels keep any text assigned to them, but nothing shows
        ' until Visible is set True.
        __ctrl.Visible = false
        
        ' As in the audit panel, only the leading literal is built at its declaration; the rest
        ' are built and appended in order below.
        Dim __ctrl24 As System.Web.UI.LiteralControl = Me.__BuildControl__control24()
        Dim __ctrl37 As System.Web.UI.WebControls.Label
        Dim __ctrl38 As System.Web.UI.LiteralControl
        Dim __ctrl41 As System.Web.UI.WebControls.Label
        Dim __ctrl42 As System.Web.UI.LiteralControl
        Dim __ctrl45 As System.Web.UI.WebControls.Label
        Dim __ctrl46 As System.Web.UI.LiteralControl
        Dim __ctrl49 As System.Web.UI.WebControls.Label
        Dim __ctrl50 As System.Web.UI.LiteralControl
        Dim __ctrl53 As System.Web.UI.WebControls.Label
        Dim __ctrl54 As System.Web.UI.LiteralControl
        Dim __ctrl57 As System.Web.UI.WebControls.Label
        Dim __ctrl58 As System.Web.UI.LiteralControl
        Dim __ctrl61 As System.Web.UI.WebControls.Label
        Dim __ctrl62 As System.Web.UI.LiteralControl
        Dim __ctrl65 As System.Web.UI.WebControls.Label
        Dim __ctrl66 As System.Web.UI.LiteralControl
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        
        ' Children are added in the order the metrics appear on screen. The local variable numbers
        ' do not follow that order, so go by the calls when rearranging.
        parser.AddParsedSubObject(__ctrl24)
        
        ' The opening label follows the literal that opens the first metric. After it, label and
        ' literal pairs alternate for the remaining seven metrics.
        __ctrl41 = Me.__BuildControllblSummaryOpening()
        parser.AddParsedSubObject(__ctrl41)
        
        __ctrl42 = Me.__BuildControl__control25()
        parser.AddParsedSubObject(__ctrl42)
        
        __ctrl45 = Me.__BuildControllblSummarySales()
        parser.AddParsedSubObject(__ctrl45)
        
        __ctrl46 = Me.__BuildControl__control26()
        parser.AddParsedSubObject(__ctrl46)
        
        __ctrl49 = Me.__BuildControllblSummaryReceipts()
        parser.AddParsedSubObject(__ctrl49)
        
        __ctrl50 = Me.__BuildControl__control27()
        parser.AddParsedSubObject(__ctrl50)
        
        __ctrl53 = Me.__BuildControllblSummaryPayments()
        parser.AddParsedSubObject(__ctrl53)
        
        __ctrl54 = Me.__BuildControl__control28()
        parser.AddParsedSubObject(__ctrl54)
        
        __ctrl37 = Me.__BuildControllblSummaryDeposits()
        parser.AddParsedSubObject(__ctrl37)
        
        __ctrl38 = Me.__BuildControl__control29()
        parser.AddParsedSubObject(__ctrl38)
        
        __ctrl57 = Me.__BuildControllblSummaryExpected()
        parser.AddParsedSubObject(__ctrl57)
        
        __ctrl58 = Me.__BuildControl__control30()
        parser.AddParsedSubObject(__ctrl58)
        
        __ctrl61 = Me.__BuildControllblSummaryActual()
        parser.AddParsedSubObject(__ctrl61)
        
        __ctrl62 = Me.__BuildControl__control31()
        parser.AddParsedSubObject(__ctrl62)
        
        __ctrl65 = Me.__BuildControllblSummaryDifference()
        parser.AddParsedSubObject(__ctrl65)
        
        __ctrl66 = Me.__BuildControl__control32()
        parser.AddParsedSubObject(__ctrl66)
        
' The panel is traced only once its sixteen children after the leading literal are in place.
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 3788, 1640, false)
        Return __ctrl
        
    End Function
    
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control33() As System.Web.UI.LiteralControl
        ' Whitespace between the summary and deposit panels. It sits outside both, so it renders
        ' even when both are hidden.
        Dim __ctrl As New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(10) & "            ")
        
        __ctrl.TemplateControl = Me
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 5428, 14, true)
        Return __ctrl
        
    End Function
    
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control34() As System.Web.UI.LiteralControl
        ' Opens the deposit block: a divider, the Cash Deposits heading and text, the entry grid
        ' and its first cell with the Deposit date caption.
        Dim __ctrl As New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(10) & "                <div class=""security-divider""></div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                <div class=""section-heading-inline"">" & Global.Microsoft.VisualBasic.ChrW(10) & "                    <h3>Cash Deposits</h3>" & Global.Microsoft.VisualBasic.ChrW(10) & "                    <p>Move cash from this session to a bank account or another cash account.</p>" & Global.Microsoft.VisualBasic.ChrW(10) & "                </div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                <div class=""security-form-grid security-form-grid-three"">" & Global.Microsoft.VisualBasic.ChrW(10) & "                    <div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                        <label for=""txtDepositDate"">Deposit date</label>" & Global.Microsoft.VisualBasic.ChrW(10) & "                        ")
        
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 5501, 468, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Builds the deposit date input. It is posted only while the deposit panel is visible.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControltxtDepositDate() As System.Web.UI.WebControls.TextBox
        Dim __ctrl As System.Web.UI.WebControls.TextBox
        If (HttpRuntime.WebObjectActivator Is Nothing) Then
            __ctrl = New System.Web.UI.WebControls.TextBox()
        Else
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.TextBox)),System.Web.UI.WebControls.TextBox)
        End If
        Me.txtDepositDate = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        
        __ctrl.ID = "txtDepositDate"
        
        __ctrl.CssClass = "text-input"
        
        ' This is the same date input as the opening date, so values go in and come back as
        ' yyyy-MM-dd.
        __ctrl.TextMode = System.Web.UI.WebControls.TextBoxMode.Date
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 5969, 88, false)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Closes the date cell and opens the category cell.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control35() As System.Web.UI.LiteralControl
        Dim __ctrl As New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(10) & "                    </div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                    <div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                        <label for=""ddlDepositToCategory"">Deposit to category</label>" & Global.Microsoft.VisualBasic.ChrW(10) & "                        ")
        
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 6057, 164, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Builds the category list that selects where the deposit goes. It has no items here; its
    ''' contents come from page code.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControlddlDepositToCategory() As System.Web.UI.WebControls.DropDownList
        Dim __ctrl As System.Web.UI.WebControls.DropDownList
        If (HttpRuntime.WebObjectActivator Is Nothing) Then
            __ctrl = New System.Web.UI.WebControls.DropDownList()
        Else
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.DropDownList)),System.Web.UI.WebControls.DropDownList)
        End If
        Me.ddlDepositToCategory = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        
        ' On postback, a change is found by comparing the posted value with the selection saved in
        ' view state. SelectedIndexChanged runs only if a handler has been attached.
        __ctrl.ID = "ddlDepositToCategory"
        
        __ctrl.CssClass = "text-input"
        
        ' Each category change posts the whole form at once, before Add Deposit is pressed. The
        ' other deposit fields are posted with it and keep their typed values.
        __ctrl.AutoPostBack = true
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 6221, 103, false)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Closes the category cell and opens the account cell.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control36() As System.Web.UI.LiteralControl
        Dim __ctrl As New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(10) & "                    </div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                    <div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                        <label for=""ddlDepositToAccount"">Deposit to account</label>" & Global.Microsoft.VisualBasic.ChrW(10) & "                        ")
        
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 6324, 162, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Builds the target account list. No items are set here, so its contents come entirely from
    ''' page code.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControlddlDepositToAccount() As System.Web.UI.WebControls.DropDownList
        Dim __ctrl As System.Web.UI.WebControls.DropDownList
        If (HttpRuntime.WebObjectActivator Is Nothing) Then
            __ctrl = New System.Web.UI.WebControls.DropDownList()
        Else
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.DropDownList)),System.Web.UI.WebControls.DropDownList)
        End If
        Me.ddlDepositToAccount = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        
        __ctrl.ID = "ddlDepositToAccount"
        
        __ctrl.CssClass = "text-input"
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 6486, 82, false)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Closes the account cell and opens the amount cell, the fourth cell of this grid.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control37() As System.Web.UI.LiteralControl
        Dim __ctrl As New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(10) & "                    </div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                    <div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                        <label for=""txtDepositAmount"">Deposit amount</label>" & Global.Microsoft.VisualBasic.ChrW(10) & "                        ")
        
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 6568, 155, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Builds the deposit amount box, a plain single-line input with no numeric mode.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControltxtDepositAmount() As System.Web.UI.WebControls.TextBox
        Dim __ctrl As System.Web.UI.WebControls.TextBox
        If (HttpRuntime.WebObjectActivator Is Nothing) Then
            __ctrl = New System.Web.UI.WebControls.TextBox()
        Else
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.TextBox)),System.Web.UI.WebControls.TextBox)
        End If
        Me.txtDepositAmount = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        
        __ctrl.ID = "txtDepositAmount"
        
        __ctrl.CssClass = "text-input"
        
        ' The deposit amount starts at 0.00 and, like the opening amount, is read back as unparsed
        ' text.
        __ctrl.Text = "0.00"
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 6723, 86, false)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Closes the amount cell and the entry grid, and opens a full-width grid for the deposit
    ''' remarks.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control38() As System.Web.UI.LiteralControl
        Dim __ctrl As New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(10) & "                    </div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                </div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                <div class=""security-form-grid"">" & Global.Microsoft.VisualBasic.ChrW(10) & "                    <div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                        <label for=""txtDepositRemarks"">Deposit remarks</label>" & Global.Microsoft.VisualBasic.ChrW(10) & "                        ")
        
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 6809, 229, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Builds the deposit remarks box, a three-row textarea with MaxLength 500 like the other two
    ''' remarks boxes.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControltxtDepositRemarks() As System.Web.UI.WebControls.TextBox
        Dim __ctrl As System.Web.UI.WebControls.TextBox
        If (HttpRuntime.WebObjectActivator Is Nothing) Then
            __ctrl = New System.Web.UI.WebControls.TextBox()
        Else
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.TextBox)),System.Web.UI.WebControls.TextBox)
        End If
        Me.txtDepositRemarks = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        
        __ctrl.ID = "txtDepositRemarks"
        
        __ctrl.CssClass = "text-input"
        
        __ctrl.TextMode = System.Web.UI.WebControls.TextBoxMode.MultiLine
        
        __ctrl.Rows = 3
        
        __ctrl.MaxLength = 500
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 7038, 121, false)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Closes the remarks cell and grid and opens the actions row for the Add Deposit button.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control39() As System.Web.UI.LiteralControl
        Dim __ctrl As New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(10) & "                    </div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                </div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                <div class=""security-actions"">" & Global.Microsoft.VisualBasic.ChrW(10) & "                    ")
        
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 7159, 118, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Builds the Add Deposit button. It renders as a submit input, runs validators by default, and
    ''' posts the deposit fields together with every other rendered field.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControlbtnAddDeposit() As System.Web.UI.WebControls.Button
        Dim __ctrl As System.Web.UI.WebControls.Button
        If (HttpRuntime.WebObjectActivator Is Nothing) Then
            __ctrl = New System.Web.UI.WebControls.Button()
        Else
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.Button)),System.Web.UI.WebControls.Button)
        End If
        Me.btnAddDeposit = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        
        __ctrl.ID = "btnAddDeposit"
        
        __ctrl.Text = "Add Deposit"
        
        __ctrl.CssClass = "button button-secondary"
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 7277, 102, false)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Closes the actions row and opens the shell div that wraps the deposit grid.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control40() As System.Web.UI.LiteralControl
        Dim __ctrl As New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(10) & "                </div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                <div class=""history-grid-shell"">" & Global.Microsoft.VisualBasic.ChrW(10) & "                    ")
        
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 7379, 93, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Builds the Deposit # column, the first from the left. A BoundField is not a control, so no
    ''' TemplateControl or trace call is applied to it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control42() As System.Web.UI.WebControls.BoundField
        Dim __ctrl As New System.Web.UI.WebControls.BoundField()
        
        ' Every DataField here must match a member of the bound items. If a name has no match,
        ' DataBind throws HttpException.
        __ctrl.DataField = "SerialId"
        
        __ctrl.HeaderText = "Deposit #"
        
        Return __ctrl
        
    End Function
    
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control43() As System.Web.UI.WebControls.BoundField
        Dim __ctrl As New System.Web.UI.WebControls.BoundField()
        
        ' The date format is applied only when the bound value is a date. If DepositDate arrives
        ' as text, the text shows unchanged.
        __ctrl.DataField = "DepositDate"
        
        __ctrl.HeaderText = "Date"
        
        ' In a .NET date format, "/" stands for the current culture's date separator, not a
        ' literal slash. The month always comes first. For example, under a culture whose
        ' separator is "-", the column shows MM-dd-yyyy.
        __ctrl.DataFormatString = "{0:MM/dd/yyyy}"
        
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Builds the Category column, the third from the left.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control44() As System.Web.UI.WebControls.BoundField
        Dim __ctrl As New System.Web.UI.WebControls.BoundField()
        
        ' The column shows the DepositToCategoryKey value unchanged, with no format applied.
        __ctrl.DataField = "DepositToCategoryKey"
        
        __ctrl.HeaderText = "Category"
        
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Builds the Deposit To column. It shows DepositToAccountName as given, with no format.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control45() As System.Web.UI.WebControls.BoundField
        Dim __ctrl As New System.Web.UI.WebControls.BoundField()
        
        __ctrl.DataField = "DepositToAccountName"
        
        __ctrl.HeaderText = "Deposit To"
        
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Builds the Amount column, the fifth from the left.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control46() As System.Web.UI.WebControls.BoundField
        Dim __ctrl As New System.Web.UI.WebControls.BoundField()
        
        ' If Amount arrives as text rather than as a number, N2 has no effect and the text shows
        ' unchanged.
        __ctrl.DataField = "Amount"
        
        __ctrl.HeaderText = "Amount"
        
        ' N2 gives two decimals plus group separators from the current culture. For example,
        ' 1234.5 shows as 1,234.50 under en-US.
        __ctrl.DataFormatString = "{0:N2}"
        
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Builds the Created By column, which shows CreatedByName unformatted.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control47() As System.Web.UI.WebControls.BoundField
        Dim __ctrl As New System.Web.UI.WebControls.BoundField()
        
        __ctrl.DataField = "CreatedByName"
        
        __ctrl.HeaderText = "Created By"
        
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Builds the Remarks column, the last from the left.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control48() As System.Web.UI.WebControls.BoundField
        Dim __ctrl As New System.Web.UI.WebControls.BoundField()
        
        ' BoundField HtmlEncode defaults to True, so free-text remarks are HTML-encoded when shown
        ' rather than rendered as markup.
        __ctrl.DataField = "Remarks"
        
        __ctrl.HeaderText = "Remarks"
        
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' This adds the deposit grid's seven bound columns, left to right: number, date, category,
    ''' target account, amount, creator and remarks.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Sub __BuildControl__control41(ByVal __ctrl As System.Web.UI.WebControls.DataControlFieldCollection)
        ' Each column is built and added before the next, so the collection index equals screen
        ' position: 0 Deposit #, 1 Date, 2 Category, 3 Deposit To, 4 Amount, 5 Created By, 6
        ' Remarks. Code that reads cells by index depends on this order.
        Dim __ctrl43 As System.Web.UI.WebControls.BoundField = Me.__BuildControl__control42()
        __ctrl.Add(__ctrl43)
        
        Dim __ctrl44 As System.Web.UI.WebControls.BoundField = Me.__BuildControl__control43()
        __ctrl.Add(__ctrl44)
        
        Dim __ctrl45 As System.Web.UI.WebControls.BoundField = Me.__BuildControl__control44()
        __ctrl.Add(__ctrl45)
        
        Dim __ctrl46 As System.Web.UI.WebControls.BoundField = Me.__BuildControl__control45()
        __ctrl.Add(__ctrl46)
        
        Dim __ctrl47 As System.Web.UI.WebControls.BoundField = Me.__BuildControl__control46()
        __ctrl.Add(__ctrl47)
        
        Dim __ctrl48 As System.Web.UI.WebControls.BoundField = Me.__BuildControl__control47()
        __ctrl.Add(__ctrl48)
        
        Dim __ctrl49 As System.Web.UI.WebControls.BoundField = Me.__BuildControl__control48()
        __ctrl.Add(__ctrl49)
        
    End Sub
    
    ''' <summary>
    ''' Builds the deposit history grid. Until page code binds it to data, it renders no table; once
    ''' bound, its rows are rebuilt from view state on later postbacks.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControlgvDeposits() As System.Web.UI.WebControls.GridView
        Dim __ctrl As System.Web.UI.WebControls.GridView
        If (HttpRuntime.WebObjectActivator Is Nothing) Then
            __ctrl = New System.Web.UI.WebControls.GridView()
        Else
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.GridView)),System.Web.UI.WebControls.GridView)
        End If
        Me.gvDeposits = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        
        __ctrl.ID = "gvDeposits"
        
        ' Only the seven columns added below appear; any other fields in the bound data are not
        ' shown.
        __ctrl.AutoGenerateColumns = false
        
        __ctrl.CssClass = "data-grid history-grid"
        
        ' GridLines None drops the table's border rules, leaving lines to the data-grid and
        ' history-grid classes.
        __ctrl.GridLines = System.Web.UI.WebControls.GridLines.None
        
        ' This text replaces the grid when it is bound to zero rows.
        __ctrl.EmptyDataText = "No deposits have been recorded for this session yet."
        
        ' Columns are added in this order, which is the on-screen column order of the deposit
        ' grid.
        Me.__BuildControl__control41(__ctrl.Columns)
        
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 7472, 1015, false)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Closes the grid shell div, ending the panel's content.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control49() As System.Web.UI.LiteralControl
        Dim __ctrl As New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(10) & "                </div>" & Global.Microsoft.VisualBasic.ChrW(10) & "            ")
        
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 8487, 36, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' The deposit panel holds the deposit entry fields, the Add Deposit button and the grid of
    ''' deposits already recorded for the session.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControlpnlDeposits() As System.Web.UI.WebControls.Panel
        Dim __ctrl As System.Web.UI.WebControls.Panel
        If (HttpRuntime.WebObjectActivator Is Nothing) Then
            __ctrl = New System.Web.UI.WebControls.Panel()
        Else
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.Panel)),System.Web.UI.WebControls.Panel)
        End If
        Me.pnlDeposits = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        
        __ctrl.ID = "pnlDeposits"
        
        ' The panel starts hidden, so the deposit inputs are not rendered. While it is hidden they
        ' post no values, and the category list cannot trigger its postback.
        __ctrl.Visible = false
        
        ' Only the leading literal is built at its declaration; each field, the button and the
        ' grid are built and appended one at a time below.
        Dim __ctrl34 As System.Web.UI.LiteralControl = Me.__BuildControl__control34()
        Dim __ctrl37 As System.Web.UI.WebControls.TextBox
        Dim __ctrl38 As System.Web.UI.LiteralControl
        Dim __ctrl40 As System.Web.UI.WebControls.Button
        Dim __ctrl41 As System.Web.UI.LiteralControl
        Dim __ctrl42 As System.Web.UI.WebControls.GridView
        Dim __ctrl43 As System.Web.UI.LiteralControl
        Dim __ctrl44 As System.Web.UI.WebControls.TextBox
        Dim __ctrl45 As System.Web.UI.LiteralControl
        Dim __ctrl46 As System.Web.UI.WebControls.DropDownList
        Dim __ctrl47 As System.Web.UI.LiteralControl
        Dim __ctrl48 As System.Web.UI.WebControls.DropDownList
        Dim __ctrl49 As System.Web.UI.LiteralControl
        Dim __ctrl50 As System.Web.UI.WebControls.TextBox
        Dim __ctrl51 As System.Web.UI.LiteralControl
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        
        ' The deposit form fields, the Add Deposit button and then the history grid are appended
        ' in this order, which is the order they render.
        parser.AddParsedSubObject(__ctrl34)
        
        __ctrl44 = Me.__BuildControltxtDepositDate()
        parser.AddParsedSubObject(__ctrl44)
        
        __ctrl45 = Me.__BuildControl__control35()
        parser.AddParsedSubObject(__ctrl45)
        
        __ctrl46 = Me.__BuildControlddlDepositToCategory()
        parser.AddParsedSubObject(__ctrl46)
        
        __ctrl47 = Me.__BuildControl__control36()
        parser.AddParsedSubObject(__ctrl47)
        
        __ctrl48 = Me.__BuildControlddlDepositToAccount()
        parser.AddParsedSubObject(__ctrl48)
        
        __ctrl49 = Me.__BuildControl__control37()
        parser.AddParsedSubObject(__ctrl49)
        
        __ctrl50 = Me.__BuildControltxtDepositAmount()
        parser.AddParsedSubObject(__ctrl50)
        
        __ctrl51 = Me.__BuildControl__control38()
        parser.AddParsedSubObject(__ctrl51)
        
        __ctrl37 = Me.__BuildControltxtDepositRemarks()
        parser.AddParsedSubObject(__ctrl37)
        
        __ctrl38 = Me.__BuildControl__control39()
        parser.AddParsedSubObject(__ctrl38)
        
        __ctrl40 = Me.__BuildControlbtnAddDeposit()
        parser.AddParsedSubObject(__ctrl40)
        
        __ctrl41 = Me.__BuildControl__control40()
        parser.AddParsedSubObject(__ctrl41)
        
        ' The grid is appended after the Add Deposit button, so it renders below the entry form.
        __ctrl42 = Me.__BuildControlgvDeposits()
        parser.AddParsedSubObject(__ctrl42)
        
        __ctrl43 = Me.__BuildControl__control49()
        parser.AddParsedSubObject(__ctrl43)
        
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 5442, 3093, false)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Whitespace between the deposit and closing panels, outside both, so it renders whichever is
    ''' hidden.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control50() As System.Web.UI.LiteralControl
        Dim __ctrl As New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(10) & "            ")
        
        __ctrl.TemplateControl = Me
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 8535, 14, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Opens the closing block: a divider, the Closing Cash heading and text, a two-column grid and
    ''' its first cell. The Expected closing caption has no for attribute, since the value beside it
    ''' is a label, not an input.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control51() As System.Web.UI.LiteralControl
        Dim __ctrl As New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(10) & "                <div class=""security-divider""></div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                <div class=""section-heading-inline"">" & Global.Microsoft.VisualBasic.ChrW(10) & "                    <h3>Closing Cash</h3>" & Global.Microsoft.VisualBasic.ChrW(10) & "                    <p>Count the cash on hand and close this session.</p>" & Global.Microsoft.VisualBasic.ChrW(10) & "                </div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                <div class=""security-form-grid security-form-grid-two"">" & Global.Microsoft.VisualBasic.ChrW(10) & "                    <div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                        <label>Expected closing</label>" & Global.Microsoft.VisualBasic.ChrW(10) & "                        ")
        
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 8607, 424, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Builds the expected closing display in the closing panel, shown beside the counted cash box.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControllblExpectedClosingDisplay() As System.Web.UI.WebControls.Label
        Dim __ctrl As System.Web.UI.WebControls.Label
        If (HttpRuntime.WebObjectActivator Is Nothing) Then
            __ctrl = New System.Web.UI.WebControls.Label()
        Else
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.Label)),System.Web.UI.WebControls.Label)
        End If
        Me.lblExpectedClosingDisplay = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        
        __ctrl.ID = "lblExpectedClosingDisplay"
        
        ' This is a Label, not an input, so the expected amount is display only and posts nothing
        ' back. After a postback it shows the text held in view state.
        __ctrl.CssClass = "text-input text-input-readonly"
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 9031, 101, false)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Closes the expected closing cell and opens the actual closing cash cell.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control52() As System.Web.UI.LiteralControl
        Dim __ctrl As New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(10) & "                    </div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                    <div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                        <label for=""txtActualClosingAmount"">Actual closing cash</label>" & Global.Microsoft.VisualBasic.ChrW(10) & "                        ")
        
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 9132, 166, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Builds the counted cash box, a plain single-line input with no numeric mode.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControltxtActualClosingAmount() As System.Web.UI.WebControls.TextBox
        Dim __ctrl As System.Web.UI.WebControls.TextBox
        If (HttpRuntime.WebObjectActivator Is Nothing) Then
            __ctrl = New System.Web.UI.WebControls.TextBox()
        Else
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.TextBox)),System.Web.UI.WebControls.TextBox)
        End If
        Me.txtActualClosingAmount = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        
        __ctrl.ID = "txtActualClosingAmount"
        
        __ctrl.CssClass = "text-input"
        
        ' The counted cash starts at 0.00 and is read as text on postback. It is not derived from
        ' the expected closing amount shown beside it.
        __ctrl.Text = "0.00"
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 9298, 92, false)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Closes the counted cash cell and its grid, and opens a full-width grid for the closing
    ''' remarks.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control53() As System.Web.UI.LiteralControl
        Dim __ctrl As New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(10) & "                    </div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                </div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                <div class=""security-form-grid"">" & Global.Microsoft.VisualBasic.ChrW(10) & "                    <div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                        <label for=""txtClosingRemarks"">Closing remarks</label>" & Global.Microsoft.VisualBasic.ChrW(10) & "                        ")
        
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 9390, 229, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Builds the closing remarks box, a three-row textarea with MaxLength 500 like the other
    ''' remarks boxes.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControltxtClosingRemarks() As System.Web.UI.WebControls.TextBox
        Dim __ctrl As System.Web.UI.WebControls.TextBox
        If (HttpRuntime.WebObjectActivator Is Nothing) Then
            __ctrl = New System.Web.UI.WebControls.TextBox()
        Else
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.TextBox)),System.Web.UI.WebControls.TextBox)
        End If
        Me.txtClosingRemarks = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        
        __ctrl.ID = "txtClosingRemarks"
        
        __ctrl.CssClass = "text-input"
        
        __ctrl.TextMode = System.Web.UI.WebControls.TextBoxMode.MultiLine
        
        __ctrl.Rows = 3
        
        __ctrl.MaxLength = 500
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 9619, 121, false)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Closes the remarks cell and grid and opens the actions row for the close button.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control54() As System.Web.UI.LiteralControl
        Dim __ctrl As New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(10) & "                    </div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                </div>" & Global.Microsoft.VisualBasic.ChrW(10) & "                <div class=""security-actions"">" & Global.Microsoft.VisualBasic.ChrW(10) & "                    ")
        
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 9740, 118, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Builds the Close Cash Session button. It renders as a submit input and posts the closing
    ''' fields together with every other rendered field.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControlbtnCloseSession() As System.Web.UI.WebControls.Button
        Dim __ctrl As System.Web.UI.WebControls.Button
        If (HttpRuntime.WebObjectActivator Is Nothing) Then
            __ctrl = New System.Web.UI.WebControls.Button()
        Else
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.Button)),System.Web.UI.WebControls.Button)
        End If
        Me.btnCloseSession = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        
        __ctrl.ID = "btnCloseSession"
        
        __ctrl.Text = "Close Cash Session"
        
        __ctrl.CssClass = "button button-primary"
        
        ' If confirm returns false, the submit is cancelled and nothing reaches the server. The
        ' prompt exists only in client script; without script, the button posts without asking.
        __ctrl.OnClientClick = "return confirm('Close this cash session?');"
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 9858, 169, false)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Closes the actions row, ending the closing panel's content.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control55() As System.Web.UI.LiteralControl
        Dim __ctrl As New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(10) & "                </div>" & Global.Microsoft.VisualBasic.ChrW(10) & "            ")
        
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 10027, 36, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' The closing panel holds the read-only expected amount, the counted cash, the closing remarks
    ''' and the close button, in that order.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControlpnlClosing() As System.Web.UI.WebControls.Panel
        Dim __ctrl As System.Web.UI.WebControls.Panel
        If (HttpRuntime.WebObjectActivator Is Nothing) Then
            __ctrl = New System.Web.UI.WebControls.Panel()
        Else
            __ctrl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(System.Web.UI.WebControls.Panel)),System.Web.UI.WebControls.Panel)
        End If
        Me.pnlClosing = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        
        __ctrl.ID = "pnlClosing"
        
        ' The panel starts hidden. While it is hidden, the counted cash and closing remarks are
        ' not rendered, and the close button cannot be clicked.
        __ctrl.Visible = false
        
        ' As in the other panels, only the leading literal is built at its declaration; the label,
        ' two boxes and button are built and appended in order below.
        Dim __ctrl51 As System.Web.UI.LiteralControl = Me.__BuildControl__control51()
        Dim __ctrl52 As System.Web.UI.WebControls.Label
        Dim __ctrl53 As System.Web.UI.LiteralControl
        Dim __ctrl54 As System.Web.UI.WebControls.TextBox
        Dim __ctrl55 As System.Web.UI.LiteralControl
        Dim __ctrl56 As System.Web.UI.WebControls.TextBox
        Dim __ctrl57 As System.Web.UI.LiteralControl
        Dim __ctrl58 As System.Web.UI.WebControls.Button
        Dim __ctrl59 As System.Web.UI.LiteralControl
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        
        parser.AddParsedSubObject(__ctrl51)
        
        __ctrl52 = Me.__BuildControllblExpectedClosingDisplay()
        parser.AddParsedSubObject(__ctrl52)
        
        __ctrl53 = Me.__BuildControl__control52()
        parser.AddParsedSubObject(__ctrl53)
        
        __ctrl54 = Me.__BuildControltxtActualClosingAmount()
        parser.AddParsedSubObject(__ctrl54)
        
        __ctrl55 = Me.__BuildControl__control53()
        parser.AddParsedSubObject(__ctrl55)
        
        __ctrl56 = Me.__BuildControltxtClosingRemarks()
        parser.AddParsedSubObject(__ctrl56)
        
        __ctrl57 = Me.__BuildControl__control54()
        parser.AddParsedSubObject(__ctrl57)
        
        __ctrl58 = Me.__BuildControlbtnCloseSession()
        parser.AddParsedSubObject(__ctrl58)
        
        __ctrl59 = Me.__BuildControl__control55()
        parser.AddParsedSubObject(__ctrl59)
        
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 8549, 1526, false)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' Closes the article and section opened by __BuildControl__control3 and ends with a newline.
    ''' It must stay the last child of MainContent.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control56() As System.Web.UI.LiteralControl
        Dim __ctrl As New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(10) & "        </article>" & Global.Microsoft.VisualBasic.ChrW(10) & "    </section>" & Global.Microsoft.VisualBasic.ChrW(10))
        
        __ctrl.TemplateControl = Me
Me.__PageInspector_SetTraceData(__ctrl, Nothing, 10075, 35, true)
        Return __ctrl
        
    End Function
    
    ''' <summary>
    ''' This fills the MainContent placeholder in render order. It builds the header, back link and
    ''' message, then the audit panel and the opening form, and then the summary, deposit and
    ''' closing panels.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Sub __BuildControlCashSessionMainContent(ByVal __ctrl As System.Web.UI.Control)
        
        ' The MainContent container is filled through IParserAccessor, exactly as the TitleContent
        ' container is.
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        
        ' This first child opens the wrappers; everything appended below renders inside them until
        ' the final literal closes them.
        Dim __ctrl3 As System.Web.UI.LiteralControl = Me.__BuildControl__control3()
        parser.AddParsedSubObject(__ctrl3)
        
        ' The session id field sits directly in MainContent, outside every panel. It is rendered
        ' and posted back whichever panels are hidden.
        Dim __ctrl4 As System.Web.UI.WebControls.HiddenField = Me.__BuildControlhidSessionId()
        parser.AddParsedSubObject(__ctrl4)
        
        ' The heading fragments and the two Literals must stay in this order, since each fragment
        ' closes a tag the one before it opened.
        Dim __ctrl5 As System.Web.UI.LiteralControl = Me.__BuildControl__control4()
        parser.AddParsedSubObject(__ctrl5)
        
        Dim __ctrl8 As System.Web.UI.WebControls.Literal = Me.__BuildControllitHeading()
        parser.AddParsedSubObject(__ctrl8)
        
        Dim __ctrl9 As System.Web.UI.LiteralControl = Me.__BuildControl__control5()
        parser.AddParsedSubObject(__ctrl9)
        
        Dim __ctrl10 As System.Web.UI.WebControls.Literal = Me.__BuildControllitSubheading()
        parser.AddParsedSubObject(__ctrl10)
        
        Dim __ctrl11 As System.Web.UI.LiteralControl = Me.__BuildControl__control6()
        parser.AddParsedSubObject(__ctrl11)
        
        ' The back link is appended while the section-heading div is still open, so it renders
        ' inside the heading block.
        Dim __ctrl12 As System.Web.UI.WebControls.HyperLink = Me.__BuildControllnkBackToList()
        parser.AddParsedSubObject(__ctrl12)
        
        Dim __ctrl13 As System.Web.UI.LiteralControl = Me.__BuildControl__control8()
        parser.AddParsedSubObject(__ctrl13)
        
        ' The message label also sits outside the panels, so a message can show while all four
        ' panels are still hidden.
        Dim __ctrl2 As System.Web.UI.WebControls.Label = Me.__BuildControllblMessage()
        parser.AddParsedSubObject(__ctrl2)
        
        Dim __ctrl14 As System.Web.UI.LiteralControl = Me.__BuildControl__control9()
        parser.AddParsedSubObject(__ctrl14)
        
        ' The audit panel comes after the message and before the opening form, so when it is
        ' visible the audit details render above the form.
        Dim __ctrl1 As System.Web.UI.WebControls.Panel = Me.__BuildControlpnlAudit()
        parser.AddParsedSubObject(__ctrl1)
        
        Dim __ctrl15 As System.Web.UI.LiteralControl = Me.__BuildControl__control16()
        parser.AddParsedSubObject(__ctrl15)
        
        ' The opening form fields sit directly in MainContent, not in a panel, so they render and
        ' post on every request whichever panels are hidden.
        Dim __ctrl25 As System.Web.UI.WebControls.TextBox = Me.__BuildControltxtSessionDate()
        parser.AddParsedSubObject(__ctrl25)
        
        Dim __ctrl16 As System.Web.UI.LiteralControl = Me.__BuildControl__control17()
        parser.AddParsedSubObject(__ctrl16)
        
        Dim __ctrl19 As System.Web.UI.WebControls.DropDownList = Me.__BuildControlddlCashAccount()
        parser.AddParsedSubObject(__ctrl19)
        
        Dim __ctrl17 As System.Web.UI.LiteralControl = Me.__BuildControl__control18()
        parser.AddParsedSubObject(__ctrl17)
        
        Dim __ctrl20 As System.Web.UI.WebControls.DropDownList = Me.__BuildControlddlAssignedUser()
        parser.AddParsedSubObject(__ctrl20)
        
        Dim __ctrl18 As System.Web.UI.LiteralControl = Me.__BuildControl__control19()
        parser.AddParsedSubObject(__ctrl18)
        
        Dim __ctrl23 As System.Web.UI.WebControls.TextBox = Me.__BuildControltxtOpeningAmount()
        parser.AddParsedSubObject(__ctrl23)
        
        Dim __ctrl24 As System.Web.UI.LiteralControl = Me.__BuildControl__control20()
        parser.AddParsedSubObject(__ctrl24)
        
        Dim __ctrl21 As System.Web.UI.WebControls.TextBox = Me.__BuildControltxtOpeningRemarks()
        parser.AddParsedSubObject(__ctrl21)
        
        Dim __ctrl22 As System.Web.UI.LiteralControl = Me.__BuildControl__control21()
        parser.AddParsedSubObject(__ctrl22)
        
        ' Save and Clear follow the opening fields, in one actions row.
        Dim __ctrl6 As System.Web.UI.WebControls.Button = Me.__BuildControlbtnSaveSession()
        parser.AddParsedSubObject(__ctrl6)
        
        Dim __ctrl26 As System.Web.UI.LiteralControl = Me.__BuildControl__control22()
        parser.AddParsedSubObject(__ctrl26)
        
        Dim __ctrl7 As System.Web.UI.WebControls.Button = Me.__BuildControlbtnClear()
        parser.AddParsedSubObject(__ctrl7)
        
        Dim __ctrl27 As System.Web.UI.LiteralControl = Me.__BuildControl__control23()
        parser.AddParsedSubObject(__ctrl27)
        
        ' The summary, deposit and closing panels are appended in this order, each followed by a
        ' whitespace literal that renders even while its neighbours are hidden.
        Dim __ctrl31 As System.Web.UI.WebControls.Panel = Me.__BuildControlpnlSummary()
        parser.AddParsedSubObject(__ctrl31)
        
        Dim __ctrl28 As System.Web.UI.LiteralControl = Me.__BuildControl__control33()
        parser.AddParsedSubObject(__ctrl28)
        
        Dim __ctrl32 As System.Web.UI.WebControls.Panel = Me.__BuildControlpnlDeposits()
        parser.AddParsedSubObject(__ctrl32)
        
        Dim __ctrl29 As System.Web.UI.LiteralControl = Me.__BuildControl__control50()
        parser.AddParsedSubObject(__ctrl29)
        
        Dim __ctrl33 As System.Web.UI.WebControls.Panel = Me.__BuildControlpnlClosing()
        parser.AddParsedSubObject(__ctrl33)
        
        ' The last child closes the wrapper tags opened by the first one.
        Dim __ctrl30 As System.Web.UI.LiteralControl = Me.__BuildControl__control56()
        parser.AddParsedSubObject(__ctrl30)
        
    End Sub
    
    ''' <summary>
    ''' Page settings come first, then the two content templates. The two newline literals are only
    ''' the whitespace between the page's content blocks.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Sub __BuildControlTree(ByVal __ctrl As cashsessionentry_aspx)
        
        ' The head element does not exist yet; the title is held and applied to it once the
        ' master's header is created.
        __ctrl.Title = "Cash Session"
        
        ' The master is chosen here, before PreInit runs. Any code that changes MasterPageFile
        ' must do so no later than PreInit.
        __ctrl.MasterPageFile = "~/MasterPages/Site.master"
        
        ' This adds client script that restores the scroll position after each postback. It
        ' matters here because the deposit category list posts back on every change.
        __ctrl.MaintainScrollPositionOnPostBack = true
        
        ' InitializeCulture runs before any template or control is built. A culture chosen there
        ' is therefore already in force when amounts and dates are later read from the posted
        ' form.
        Me.InitializeCulture()
        
        ' "TitleContent" and "MainContent" must match ContentPlaceHolder IDs in Site.master. If a
        ' name has no matching placeholder, the page fails when the master is applied.
        Me.AddContentTemplate("TitleContent", New System.Web.UI.CompiledTemplateBuilder(AddressOf Me.__BuildControlCashSessionTitleContent))
        
        ' Each template is a delegate, not a set of controls. The master calls it when it fills
        ' the matching placeholder, and only then are fields such as txtSessionDate assigned;
        ' before that call they are Nothing.
        Me.AddContentTemplate("MainContent", New System.Web.UI.CompiledTemplateBuilder(AddressOf Me.__BuildControlCashSessionMainContent))
        
        ' The page's own Controls receive only the two newline literals; all visible content comes
        ' through the two templates.
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(10) & ""))
        
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(10) & ""))
        
    End Sub
    
    ''' <summary>
    ''' Base initialization runs first. After that, the control tree is set up,
    ''' file dependencies are registered, and finally input validation is switched on.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Protected Overrides Sub FrameworkInitialize()
        ' The base setup runs first, so the page object is ready before its tree is built.
        MyBase.FrameworkInitialize()
        
        ' Building the tree sets Title, MasterPageFile and the content templates on this instance.
        Me.__BuildControlTree(Me)
        ' This registers, on this instance, the dependency list that the first instance built in
        ' the constructor.
        Me.AddWrappedFileDependencies(__fileDependencies)
        ' This turns on request validation for form, query string and cookie values. If a posted
        ' value looks like markup, reading it throws HttpRequestValidationException. That includes
        ' the three remarks boxes, so remarks containing tag-like text fail when read.
        Me.Request.ValidateInput
        
    End Sub
    
    ''' <summary>
    ''' Returns a fixed value for this page type; it does not depend on the request or on the
    ''' instance.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Overrides Function GetTypeHashCode() As Integer
        Return -496611348
    End Function
    
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        ' Only delegates to the base, which runs the whole page life cycle for the request, from
        ' FrameworkInitialize through rendering.
        MyBase.ProcessRequest(context)
        
    End Sub
    
    ''' <summary>
    ''' Returning False means handlers such as Page_Load are not wired up by their names. Each
    ''' handler in the base page must be attached explicitly, or it never runs.
    ''' </summary>
    Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
        Get
            Return false
        End Get
    End Property
    
    ''' <summary>
    ''' Shared by all instances. It becomes True once the first instance has stored the dependency
    ''' list.
    ''' </summary>
    Private Shared __initialized As Boolean
    
    
    ''' <summary>
    ''' Holds the wrapped dependency list built once in the constructor and handed to each instance
    ''' in FrameworkInitialize.
    ''' </summary>
    Private Shared __fileDependencies As Object
    
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Sub New()
        ' The base constructor runs before the virtual path is set, so the path is in place before
        ' FrameworkInitialize runs.
        MyBase.New
        ' This ties the type to its app-relative path; the dependency list below starts with the
        ' same path.
        Me.AppRelativeVirtualPath = "~/CashSessionEntry.aspx"
        ' The shared fields are filled by the first instance only. Later instances reuse the same
        ' dependency list for the life of the app domain.
        If Global.ASP.cashsessionentry_aspx.__initialized = false Then
            ' The page, its master and both code files are watched. Editing any of them causes the
            ' page to be rebuilt on its next request.
            Global.ASP.cashsessionentry_aspx.__fileDependencies = Me.GetWrappedFileDependencies(New String() {"~/CashSessionEntry.aspx", "~/MasterPages/Site.master", "~/MasterPages/Site.master.vb", "~/CashSessionEntry.aspx.vb"})
            ' The flag is set after the list is stored, so every later instance skips the block
            ' and reuses the same list.
            Global.ASP.cashsessionentry_aspx.__initialized = true
        End If
        ' ScriptTimeout is measured in seconds. 30000000 seconds is about 347 days (30000000 /
        ' 86400 ≈ 347.2), so in practice a request on this page is never stopped by the script
        ' timeout. The value is set in the constructor, so every instance that serves a request
        ' applies it.
        Me.Server.ScriptTimeout = 30000000
    End Sub
End Class
End Namespace
