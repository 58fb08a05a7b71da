Imports System.Runtime.CompilerServices
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP
    <CompilerGlobalScope>
    Public Class customerfollowupentry_aspx
        Inherits Global.CustomerFollowUpEntryPage

        Private Shared __initialized As Boolean
        Private Shared __stringResource As Object
        Private Shared __fileDependencies As Object

        <DebuggerNonUserCode>
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/CustomerFollowUpEntry.aspx"
            If Not __initialized Then
                Dim dependencies(3) As String
                dependencies(0) = "~/CustomerFollowUpEntry.aspx"
                dependencies(1) = "~/MasterPages/Site.master"
                dependencies(2) = "~/MasterPages/Site.master.vb"
                dependencies(3) = "~/CustomerFollowUpEntry.aspx.vb"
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
        Private Function __BuildControlTitleText() As LiteralControl
            Dim literal As New LiteralControl("Customer Follow Up Entry")
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Sub __BuildControlFollowUpEntryTitleContent(ByVal container As Control)
            Dim literal As LiteralControl = Me.__BuildControlTitleText()
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(literal)
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControlMainOpening() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "    <section class=""security-page"">" & vbLf & "        <article class=""panel-card security-card"">" & vbLf & "            ")
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlhidInvoiceId() As HiddenField
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim control As HiddenField
            If activator IsNot Nothing Then
                control = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HiddenField)), HiddenField)
            Else
                control = New HiddenField()
            End If
            hidInvoiceId = control
            control.TemplateControl = Me
            control.ID = "hidInvoiceId"
            Return control
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlHeadingText() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "            <div class=""section-heading"">" & vbLf & "                <div>" & vbLf & "                    <h2>Customer Follow Up Entry</h2>" & vbLf & "                    <p>Capture customer feedback and schedule the next contact against a sales invoice.</p>" & vbLf & "                </div>" & vbLf & "                ")
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlBackLinkText() As LiteralControl
            Dim literal As New LiteralControl("Back to Follow Up List")
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllnkBackToList() As HyperLink
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim control As HyperLink
            If activator IsNot Nothing Then
                control = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HyperLink)), HyperLink)
            Else
                control = New HyperLink()
            End If
            lnkBackToList = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "lnkBackToList"
            control.NavigateUrl = "~/CustomerFollowUps.aspx"
            control.CssClass = "button button-secondary button-inline"
            Dim linkText As LiteralControl = Me.__BuildControlBackLinkText()
            Dim parser As IParserAccessor = control
            parser.AddParsedSubObject(linkText)
            Return control
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlHeadingClose() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "            </div>" & vbLf & vbLf & "            ")
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllblMessage() As Label
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim control As Label
            If activator IsNot Nothing Then
                control = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                control = New Label()
            End If
            lblMessage = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "lblMessage"
            control.CssClass = "status-message"
            Return control
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlMessageSpacer() As LiteralControl
            Dim literal As New LiteralControl(vbLf & vbLf & "            ")
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlSerialLabelText() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                <div class=""voucher-audit-grid"">" & vbLf & "                    <div>" & vbLf & "                        <label>Invoice #</label>" & vbLf & "                        ")
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllblInvoiceSerial() As Label
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim control As Label
            If activator IsNot Nothing Then
                control = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                control = New Label()
            End If
            lblInvoiceSerial = control
            control.ApplyStyleSheetSkin(Me)
            control.ID = "lblInvoiceSerial"
            control.CssClass = "voucher-audit-value"
            Return control
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlDateLabelText() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                    </div>" & vbLf & "                    <div>" & vbLf & "                        <label>Invoice date</label>" & vbLf & "                        ")
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllblInvoiceDate() As Label
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim control As Label
            If activator IsNot Nothing Then
                control = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                control = New Label()
            End If
            lblInvoiceDate = control
            control.ApplyStyleSheetSkin(Me)
            control.ID = "lblInvoiceDate"
            control.CssClass = "voucher-audit-value"
            Return control
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlCustomerLabelText() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                    </div>" & vbLf & "                    <div>" & vbLf & "                        <label>Customer</label>" & vbLf & "                        ")
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllblCustomerName() As Label
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim control As Label
            If activator IsNot Nothing Then
                control = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                control = New Label()
            End If
            lblCustomerName = control
            control.ApplyStyleSheetSkin(Me)
            control.ID = "lblCustomerName"
            control.CssClass = "voucher-audit-value"
            Return control
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlMobileLabelText() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                    </div>" & vbLf & "                    <div>" & vbLf & "                        <label>Mobile</label>" & vbLf & "                        ")
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllblMobileNo() As Label
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim control As Label
            If activator IsNot Nothing Then
                control = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                control = New Label()
            End If
            lblMobileNo = control
            control.ApplyStyleSheetSkin(Me)
            control.ID = "lblMobileNo"
            control.CssClass = "voucher-audit-value"
            Return control
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlTotalLabelText() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                    </div>" & vbLf & "                    <div>" & vbLf & "                        <label>Invoice total</label>" & vbLf & "                        ")
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllblInvoiceTotal() As Label
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim control As Label
            If activator IsNot Nothing Then
                control = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                control = New Label()
            End If
            lblInvoiceTotal = control
            control.ApplyStyleSheetSkin(Me)
            control.ID = "lblInvoiceTotal"
            control.CssClass = "voucher-audit-value"
            Return control
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlSummaryClose() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                    </div>" & vbLf & "                </div>" & vbLf & "            ")
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlpnlInvoiceSummary() As Panel
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim control As Panel
            If activator IsNot Nothing Then
                control = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Panel)), Panel)
            Else
                control = New Panel()
            End If
            pnlInvoiceSummary = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "pnlInvoiceSummary"
            control.CssClass = "voucher-audit-panel"
            Dim serialText As LiteralControl = Me.__BuildControlSerialLabelText()
            Dim totalLabel As Label
            Dim summaryClose As LiteralControl
            Dim serialLabel As Label
            Dim dateText As LiteralControl
            Dim dateLabel As Label
            Dim customerText As LiteralControl
            Dim customerLabel As Label
            Dim mobileText As LiteralControl
            Dim mobileLabel As Label
            Dim totalText As LiteralControl
            Dim parser As IParserAccessor = control
            parser.AddParsedSubObject(serialText)
            serialLabel = Me.__BuildControllblInvoiceSerial()
            parser.AddParsedSubObject(serialLabel)
            dateText = Me.__BuildControlDateLabelText()
            parser.AddParsedSubObject(dateText)
            dateLabel = Me.__BuildControllblInvoiceDate()
            parser.AddParsedSubObject(dateLabel)
            customerText = Me.__BuildControlCustomerLabelText()
            parser.AddParsedSubObject(customerText)
            customerLabel = Me.__BuildControllblCustomerName()
            parser.AddParsedSubObject(customerLabel)
            mobileText = Me.__BuildControlMobileLabelText()
            parser.AddParsedSubObject(mobileText)
            mobileLabel = Me.__BuildControllblMobileNo()
            parser.AddParsedSubObject(mobileLabel)
            totalText = Me.__BuildControlTotalLabelText()
            parser.AddParsedSubObject(totalText)
            totalLabel = Me.__BuildControllblInvoiceTotal()
            parser.AddParsedSubObject(totalLabel)
            summaryClose = Me.__BuildControlSummaryClose()
            parser.AddParsedSubObject(summaryClose)
            Return control
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlFollowUpDateLabel() As LiteralControl
            Dim literal As New LiteralControl(vbLf & vbLf & "            <div class=""security-form-grid security-form-grid-three"">" & vbLf & "                <div>" & vbLf & "                    <label for=""txtFollowUpDate"">Follow up date</label>" & vbLf & "                    ")
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtFollowUpDate() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim control As TextBox
            If activator IsNot Nothing Then
                control = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                control = New TextBox()
            End If
            txtFollowUpDate = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "txtFollowUpDate"
            control.CssClass = "text-input"
            control.TextMode = TextBoxMode.Date
            Return control
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlStatusLabel() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                </div>" & vbLf & "                <div>" & vbLf & "                    <label for=""ddlStatus"">Status</label>" & vbLf & "                    ")
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlddlStatus() As DropDownList
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim control As DropDownList
            If activator IsNot Nothing Then
                control = CType(HttpRuntime.WebObjectActivator.GetService(GetType(DropDownList)), DropDownList)
            Else
                control = New DropDownList()
            End If
            ddlStatus = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "ddlStatus"
            control.CssClass = "text-input"
            Return control
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlNextDateLabel() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                </div>" & vbLf & "                <div>" & vbLf & "                    <label for=""txtNextFollowUpDate"">Next follow up date</label>" & vbLf & "                    ")
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtNextFollowUpDate() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim control As TextBox
            If activator IsNot Nothing Then
                control = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                control = New TextBox()
            End If
            txtNextFollowUpDate = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "txtNextFollowUpDate"
            control.CssClass = "text-input"
            control.TextMode = TextBoxMode.Date
            Return control
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlFeedbackLabel() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                </div>" & vbLf & "            </div>" & vbLf & vbLf & "            <div class=""security-form-grid"">" & vbLf & "                <div>" & vbLf & "                    <label for=""txtFeedback"">Customer feedback</label>" & vbLf & "                    ")
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtFeedback() As TextBox
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim control As TextBox
            If activator IsNot Nothing Then
                control = CType(HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                control = New TextBox()
            End If
            txtFeedback = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "txtFeedback"
            control.CssClass = "text-input"
            control.TextMode = TextBoxMode.MultiLine
            control.Rows = 5
            Return control
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlActionsOpen() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                </div>" & vbLf & "            </div>" & vbLf & vbLf & "            <div class=""security-actions"">" & vbLf & "                ")
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlbtnSave() As Button
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim control As Button
            If activator IsNot Nothing Then
                control = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                control = New Button()
            End If
            btnSave = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "btnSave"
            control.Text = "Save Follow Up"
            control.CssClass = "button button-primary"
            Return control
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlHistoryHeading() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "            </div>" & vbLf & vbLf & "            <div class=""security-divider""></div>" & vbLf & "            <div class=""section-heading-inline"">" & vbLf & "                <h3>Follow Up History</h3>" & vbLf & "                <p>View all previous customer feedback and next-action dates for this invoice.</p>" & vbLf & "            </div>" & vbLf & vbLf & "            <div class=""history-grid-shell"">" & vbLf & "                ")
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlDateColumn() As BoundField
            Dim field As New BoundField()
            field.DataField = "FollowUpDate"
            field.HeaderText = "Date"
            field.DataFormatString = "{0:MM/dd/yyyy}"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlStatusColumn() As BoundField
            Dim field As New BoundField()
            field.DataField = "Status"
            field.HeaderText = "Status"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlFeedbackColumn() As BoundField
            Dim field As New BoundField()
            field.DataField = "Feedback"
            field.HeaderText = "Feedback"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlNextDateColumn() As BoundField
            Dim field As New BoundField()
            field.DataField = "NextFollowUpDate"
            field.HeaderText = "Next Follow Up"
            field.DataFormatString = "{0:MM/dd/yyyy}"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlCreatedByColumn() As BoundField
            Dim field As New BoundField()
            field.DataField = "LoginName"
            field.HeaderText = "Created By"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Sub __BuildControlHistoryColumns(ByVal columns As DataControlFieldCollection)
            Dim dateColumn As BoundField = Me.__BuildControlDateColumn()
            columns.Add(dateColumn)
            Dim statusColumn As BoundField = Me.__BuildControlStatusColumn()
            columns.Add(statusColumn)
            Dim feedbackColumn As BoundField = Me.__BuildControlFeedbackColumn()
            columns.Add(feedbackColumn)
            Dim nextDateColumn As BoundField = Me.__BuildControlNextDateColumn()
            columns.Add(nextDateColumn)
            Dim createdByColumn As BoundField = Me.__BuildControlCreatedByColumn()
            columns.Add(createdByColumn)
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControlgvHistory() As GridView
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim control As GridView
            If activator IsNot Nothing Then
                control = CType(HttpRuntime.WebObjectActivator.GetService(GetType(GridView)), GridView)
            Else
                control = New GridView()
            End If
            gvHistory = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "gvHistory"
            control.AutoGenerateColumns = False
            control.CssClass = "data-grid history-grid"
            control.GridLines = GridLines.None
            control.EmptyDataText = "No follow-up history captured yet."
            Me.__BuildControlHistoryColumns(control.Columns)
            Return control
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlMainClose() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "            </div>" & vbLf & "        </article>" & vbLf & "    </section>" & vbLf)
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Sub __BuildControlFollowUpEntryMainContent(ByVal container As Control)
            Dim mainOpening As LiteralControl = Me.__BuildControlMainOpening()
            Dim followUpDateBox As TextBox
            Dim statusLabel As LiteralControl
            Dim statusList As DropDownList
            Dim nextDateLabel As LiteralControl
            Dim nextDateBox As TextBox
            Dim feedbackLabel As LiteralControl
            Dim feedbackBox As TextBox
            Dim actionsOpen As LiteralControl
            Dim saveButton As Button
            Dim historyHeading As LiteralControl
            Dim invoiceIdField As HiddenField
            Dim historyGrid As GridView
            Dim mainClose As LiteralControl, headingText As LiteralControl
            Dim backLink As HyperLink
            Dim headingClose As LiteralControl
            Dim messageLabel As Label
            Dim messageSpacer As LiteralControl
            Dim summaryPanel As Panel
            Dim followUpDateLabel As LiteralControl
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(mainOpening)
            invoiceIdField = Me.__BuildControlhidInvoiceId()
            parser.AddParsedSubObject(invoiceIdField)
            headingText = Me.__BuildControlHeadingText()
            parser.AddParsedSubObject(headingText)
            backLink = Me.__BuildControllnkBackToList()
            parser.AddParsedSubObject(backLink)
            headingClose = Me.__BuildControlHeadingClose()
            parser.AddParsedSubObject(headingClose)
            messageLabel = Me.__BuildControllblMessage()
            parser.AddParsedSubObject(messageLabel)
            messageSpacer = Me.__BuildControlMessageSpacer()
            parser.AddParsedSubObject(messageSpacer)
            summaryPanel = Me.__BuildControlpnlInvoiceSummary()
            parser.AddParsedSubObject(summaryPanel)
            followUpDateLabel = Me.__BuildControlFollowUpDateLabel()
            parser.AddParsedSubObject(followUpDateLabel)
            followUpDateBox = Me.__BuildControltxtFollowUpDate()
            parser.AddParsedSubObject(followUpDateBox)
            statusLabel = Me.__BuildControlStatusLabel()
            parser.AddParsedSubObject(statusLabel)
            statusList = Me.__BuildControlddlStatus()
            parser.AddParsedSubObject(statusList)
            nextDateLabel = Me.__BuildControlNextDateLabel()
            parser.AddParsedSubObject(nextDateLabel)
            nextDateBox = Me.__BuildControltxtNextFollowUpDate()
            parser.AddParsedSubObject(nextDateBox)
            feedbackLabel = Me.__BuildControlFeedbackLabel()
            parser.AddParsedSubObject(feedbackLabel)
            feedbackBox = Me.__BuildControltxtFeedback()
            parser.AddParsedSubObject(feedbackBox)
            actionsOpen = Me.__BuildControlActionsOpen()
            parser.AddParsedSubObject(actionsOpen)
            saveButton = Me.__BuildControlbtnSave()
            parser.AddParsedSubObject(saveButton)
            historyHeading = Me.__BuildControlHistoryHeading()
            parser.AddParsedSubObject(historyHeading)
            historyGrid = Me.__BuildControlgvHistory()
            parser.AddParsedSubObject(historyGrid)
            mainClose = Me.__BuildControlMainClose()
            parser.AddParsedSubObject(mainClose)
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControlTree(ByVal page As customerfollowupentry_aspx)
            page.Title = "Customer Follow Up Entry"
            page.MasterPageFile = "~/MasterPages/Site.master"
            page.MaintainScrollPositionOnPostBack = True
            Me.InitializeCulture()
            Me.AddContentTemplate("TitleContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlFollowUpEntryTitleContent)))
            Me.AddContentTemplate("MainContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlFollowUpEntryMainContent)))
            Dim parser As IParserAccessor = page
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
            Return 1856176307
        End Function

        <DebuggerNonUserCode>
        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
