Option Strict On
Option Explicit On

Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP
    Public Class reports_paymentmethodreport_aspx
        Inherits Global.Reports_PaymentMethodReportPage
        Implements System.Web.SessionState.IRequiresSessionState

        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/Reports/PaymentMethodReport.aspx"
            Me.Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        Private Function CreateControl(Of T As {Control, New})() As T
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim created As T
            If activator IsNot Nothing Then
                created = DirectCast(activator.GetService(GetType(T)), T)
            Else
                created = New T()
            End If
            created.TemplateControl = Me
            created.ApplyStyleSheetSkin(Me)
            Return created
        End Function

        Private Function CreateLiteral(text As String) As LiteralControl
            Dim literal As New LiteralControl(text)
            literal.TemplateControl = Me
            Return literal
        End Function

        Private Sub BuildTitleContent(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(CreateLiteral("Payment Method Report"))
        End Sub

        Private Function BuildTxtFromDate() As TextBox
            txtFromDate = CreateControl(Of TextBox)()
            txtFromDate.ID = "txtFromDate"
            txtFromDate.TextMode = TextBoxMode.Date
            txtFromDate.CssClass = "text-input"
            Return txtFromDate
        End Function

        Private Function BuildTxtToDate() As TextBox
            txtToDate = CreateControl(Of TextBox)()
            txtToDate.ID = "txtToDate"
            txtToDate.TextMode = TextBoxMode.Date
            txtToDate.CssClass = "text-input"
            Return txtToDate
        End Function

        Private Function BuildDdlUser() As DropDownList
            ddlUser = CreateControl(Of DropDownList)()
            ddlUser.ID = "ddlUser"
            ddlUser.CssClass = "text-input"
            Return ddlUser
        End Function

        Private Function BuildDdlPaymentMethod() As DropDownList
            ddlPaymentMethod = CreateControl(Of DropDownList)()
            ddlPaymentMethod.ID = "ddlPaymentMethod"
            ddlPaymentMethod.CssClass = "text-input"
            Return ddlPaymentMethod
        End Function

        Private Function BuildBtnLoad() As Button
            btnLoad = CreateControl(Of Button)()
            btnLoad.ID = "btnLoad"
            btnLoad.Text = "Load"
            btnLoad.CssClass = "button button-primary button-inline"
            Return btnLoad
        End Function

        Private Function BuildBtnClear() As Button
            btnClear = CreateControl(Of Button)()
            btnClear.ID = "btnClear"
            btnClear.Text = "Clear"
            btnClear.CssClass = "button button-secondary button-inline"
            btnClear.CausesValidation = False
            Return btnClear
        End Function

        Private Function BuildLblMessage() As Label
            lblMessage = CreateControl(Of Label)()
            lblMessage.ID = "lblMessage"
            lblMessage.CssClass = "status-message"
            Return lblMessage
        End Function

        Private Function CreateBoundField(dataField As String, headerText As String, dataFormatString As String) As BoundField
            Dim field As New BoundField()
            field.DataField = dataField
            field.HeaderText = headerText
            If dataFormatString IsNot Nothing Then
                field.DataFormatString = dataFormatString
            End If
            Return field
        End Function

        Private Sub BuildPaymentMethodColumns(columns As DataControlFieldCollection)
            columns.Add(CreateBoundField("PaymentMethodName", "Payment method", Nothing))
            columns.Add(CreateBoundField("TransactionCount", "Transactions", Nothing))
            columns.Add(CreateBoundField("TotalAmount", "Total amount", "{0:N2}"))
            columns.Add(CreateBoundField("AverageAmount", "Average amount", "{0:N2}"))
        End Sub

        Private Function BuildGvPaymentMethods() As GridView
            gvPaymentMethods = CreateControl(Of GridView)()
            gvPaymentMethods.ID = "gvPaymentMethods"
            gvPaymentMethods.AutoGenerateColumns = False
            gvPaymentMethods.CssClass = "data-grid history-grid compact-grid"
            gvPaymentMethods.ShowFooter = True
            gvPaymentMethods.GridLines = GridLines.None
            BuildPaymentMethodColumns(gvPaymentMethods.Columns)
            Return gvPaymentMethods
        End Function

        Private Sub BuildMainContent(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(CreateLiteral(vbLf & "    <section class=""panel-card history-shell"">" & vbLf &
                "        <div class=""panel-card-header"">" & vbLf &
                "            <div>" & vbLf &
                "                <span class=""section-kicker"">Reports</span>" & vbLf &
                "                <h2>Payment Method Report</h2>" & vbLf &
                "                <p>Compare transaction count and collected amount by payment method.</p>" & vbLf &
                "            </div>" & vbLf &
                "            <div class=""security-actions report-print-actions"">" & vbLf &
                "                <a href=""javascript:window.print();"" class=""button button-secondary button-inline"">Print</a>" & vbLf &
                "            </div>" & vbLf &
                "        </div>" & vbLf &
                "        <div class=""transactions-filter-grid"">" & vbLf &
                "            <div><label for=""txtFromDate"">From date</label>"))
            parser.AddParsedSubObject(BuildTxtFromDate())
            parser.AddParsedSubObject(CreateLiteral("</div>" & vbLf & "            <div><label for=""txtToDate"">To date</label>"))
            parser.AddParsedSubObject(BuildTxtToDate())
            parser.AddParsedSubObject(CreateLiteral("</div>" & vbLf & "            <div><label for=""ddlUser"">Cashier / user</label>"))
            parser.AddParsedSubObject(BuildDdlUser())
            parser.AddParsedSubObject(CreateLiteral("</div>" & vbLf & "            <div><label for=""ddlPaymentMethod"">Payment method</label>"))
            parser.AddParsedSubObject(BuildDdlPaymentMethod())
            parser.AddParsedSubObject(CreateLiteral("</div>" & vbLf & "            <div class=""align-end filter-action-inline"">" & vbLf & "                "))
            parser.AddParsedSubObject(BuildBtnLoad())
            parser.AddParsedSubObject(CreateLiteral(vbLf & "                "))
            parser.AddParsedSubObject(BuildBtnClear())
            parser.AddParsedSubObject(CreateLiteral(vbLf & "            </div>" & vbLf & "        </div>" & vbLf & "        "))
            parser.AddParsedSubObject(BuildLblMessage())
            parser.AddParsedSubObject(CreateLiteral(vbLf & "        <div class=""history-grid-shell"">" & vbLf & "            "))
            parser.AddParsedSubObject(BuildGvPaymentMethods())
            parser.AddParsedSubObject(CreateLiteral(vbLf & "        </div>" & vbLf & "    </section>" & vbLf))
        End Sub

        Private Sub BuildControlTree(target As reports_paymentmethodreport_aspx)
            target.Title = "Payment Method Report"
            target.MasterPageFile = "~/MasterPages/Site.master"
            target.MaintainScrollPositionOnPostBack = True
            Me.InitializeCulture()
            Me.AddContentTemplate("TitleContent", New CompiledTemplateBuilder(AddressOf BuildTitleContent))
            Me.AddContentTemplate("MainContent", New CompiledTemplateBuilder(AddressOf BuildMainContent))
            Dim parser As IParserAccessor = target
            parser.AddParsedSubObject(New LiteralControl(vbLf))
            parser.AddParsedSubObject(New LiteralControl(vbLf))
        End Sub

        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            Me.Request.ValidateInput()
        End Sub

        Public Overrides Function GetTypeHashCode() As Integer
            Return 418495900
        End Function

        Public Overrides Sub ProcessRequest(context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
