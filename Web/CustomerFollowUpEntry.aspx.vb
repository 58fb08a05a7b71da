' Lets a user record a follow-up against one invoice, which is chosen by the InvoiceId query
' string. On first load the page fills the status choices, defaults the follow-up date to today
' and copies the id into a hidden field. It then binds the invoice summary and the follow-up
' history from CustomerFollowUpService. Every later read of the invoice id goes through that
' hidden field. A save sends the parsed form values to the service. A failed save shows
' errorMessage in place, while a successful one redirects back to this page with status=saved, so
' the confirmation appears on a fresh GET.
Imports System
Imports System.Globalization
Imports System.Web.UI.WebControls

Public Class CustomerFollowUpEntryPage
    Inherits AuthenticatedPage
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents hidInvoiceId As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents lnkBackToList As Global.System.Web.UI.WebControls.HyperLink
    Protected WithEvents lblMessage As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblInvoiceSerial As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblInvoiceDate As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCustomerName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblMobileNo As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblInvoiceTotal As Global.System.Web.UI.WebControls.Label
    Protected WithEvents pnlInvoiceSummary As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents txtFollowUpDate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlStatus As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtNextFollowUpDate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFeedback As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents btnSave As Global.System.Web.UI.WebControls.Button
    Protected WithEvents gvHistory As Global.System.Web.UI.WebControls.GridView

    ''' <summary>
    ''' Each request builds a new page instance, so each request gets its own service object.
    ''' </summary>
    Private ReadOnly _service As New CustomerFollowUpService()

    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As Global.ASP._global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP._global_asax)
        End Get
    End Property

    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            ' A single key is returned, and the same page class also handles saving.
            Return {"FOLLOWUP_VIEW"}
        End Get
    End Property

    Private ReadOnly Property CurrentInvoiceId() As Int32
        Get
            Dim invoiceId As Int32
            ' A failed parse leaves invoiceId at 0, so an empty or non-numeric value such as "abc"
            ' reads as 0. BindPage treats 0 as not found.
            Int32.TryParse(hidInvoiceId.Value, invoiceId)
            Return invoiceId
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Title = "Customer Follow Up Entry"

        If Not IsPostBack Then
            ' This has to run before BindPage, because BindPage selects the invoice's saved status
            ' from these items.
            BindStatusOptions()
            txtFollowUpDate.Text = DateTime.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            ' A missing query parameter becomes an empty string here, which CurrentInvoiceId then
            ' reads as 0.
            hidInvoiceId.Value = Convert.ToString(Request.QueryString("InvoiceId"), CultureInfo.InvariantCulture)

            BindPage()
            ShowStatusFromQuery()
        End If
    End Sub

    Protected Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim errorMessage As String = String.Empty
        ' An unparsable follow-up date falls back to today. A blank or invalid next date is passed
        ' as Nothing. When the call returns False, errorMessage is shown as an error and the form
        ' keeps what the user typed.
        If Not _service.SaveFollowUp(CurrentUser, CurrentInvoiceId, ParseDate(txtFollowUpDate.Text, DateTime.Today), txtFeedback.Text, ParseNullableDate(txtNextFollowUpDate.Text), ddlStatus.SelectedValue, errorMessage) Then
            ShowMessage(errorMessage, True)
            Return
        End If

        ' Passing False and then calling CompleteRequest ends the request without aborting the
        ' thread. Redirecting after a save means a browser refresh does not post the form again.
        Response.Redirect("~/CustomerFollowUpEntry.aspx?InvoiceId=" & CurrentInvoiceId.ToString(CultureInfo.InvariantCulture) & "&status=saved", False)
        Context.ApplicationInstance.CompleteRequest()
    End Sub

    Private Sub BindPage()
        ' Zero or negative ids skip the service call. The summary and Save button are hidden and
        ' the history grid is bound empty.
        If CurrentInvoiceId <= 0 Then
            pnlInvoiceSummary.Visible = False
            btnSave.Visible = False
            ShowMessage("Invoice was not found.", True)
            gvHistory.DataSource = Nothing
            gvHistory.DataBind()
            Return
        End If

        Dim invoice = _service.GetInvoiceInfo(CurrentUser, CurrentInvoiceId)
        ' A Nothing result from the service gets the same not-found treatment as a bad id.
        If invoice Is Nothing Then
            pnlInvoiceSummary.Visible = False
            btnSave.Visible = False
            ShowMessage("Invoice was not found.", True)
            gvHistory.DataSource = Nothing
            gvHistory.DataBind()
            Return
        End If

        pnlInvoiceSummary.Visible = True
        btnSave.Visible = True
        lblInvoiceSerial.Text = invoice.SerialId.ToString(CultureInfo.InvariantCulture)
        lblInvoiceDate.Text = invoice.InvoiceDate.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture)
        lblCustomerName.Text = invoice.CustomerName
        lblMobileNo.Text = invoice.MobileNo
        lblInvoiceTotal.Text = invoice.TotalAmount.ToString("N2", CultureInfo.InvariantCulture)

        ' The stored next date is copied in only when the textbox is empty, so a value already in
        ' the box is never overwritten.
        If invoice.NextFollowUpDate.HasValue AndAlso String.IsNullOrWhiteSpace(txtNextFollowUpDate.Text) Then
            txtNextFollowUpDate.Text = invoice.NextFollowUpDate.Value.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        End If

        If Not String.IsNullOrWhiteSpace(invoice.FollowUpStatus) Then
            ' The match is on the exact item value. A stored status that matches no item leaves
            ' the list's default, the first item "Pending", selected.
            Dim item As ListItem = ddlStatus.Items.FindByValue(invoice.FollowUpStatus)
            If item IsNot Nothing Then
                ddlStatus.ClearSelection()
                item.Selected = True
            End If
        End If

        gvHistory.DataSource = _service.GetFollowUps(CurrentUser, CurrentInvoiceId)
        gvHistory.DataBind()
    End Sub

    Private Sub BindStatusOptions()
        ddlStatus.Items.Clear()
        ddlStatus.Items.Add(New ListItem("Pending", "Pending"))
        ddlStatus.Items.Add(New ListItem("Contacted", "Contacted"))
        ddlStatus.Items.Add(New ListItem("Closed", "Closed"))
        ddlStatus.Items.Add(New ListItem("Rescheduled", "Rescheduled"))
        ddlStatus.Items.Add(New ListItem("No Response", "No Response"))
    End Sub

    Private Sub ShowStatusFromQuery()
        ' The comparison ignores case, so "SAVED" also shows the confirmation.
        If String.Equals(Convert.ToString(Request.QueryString("status")), "saved", StringComparison.OrdinalIgnoreCase) Then
            ShowMessage("Customer follow up saved successfully.", False)
        End If
    End Sub

    Private Function ParseDate(value As String, fallbackValue As DateTime) As DateTime
        Dim parsedValue As DateTime
        ' DateTime.TryParse uses the current culture, not the invariant format the textboxes are
        ' filled with. Any time part is kept here.
        If DateTime.TryParse(value, parsedValue) Then
            Return parsedValue
        End If

        Return fallbackValue
    End Function

    Private Function ParseNullableDate(value As String) As DateTime?
        Dim parsedValue As DateTime
        If DateTime.TryParse(value, parsedValue) Then
            ' Unlike ParseDate, this returns only the date part of the parsed value.
            Return parsedValue.Date
        End If

        Return Nothing
    End Function

    Private Sub ShowMessage(message As String, isError As Boolean)
        lblMessage.Text = message
        ' An empty message drops the error and success classes and keeps only the base class.
        lblMessage.CssClass = If(String.IsNullOrWhiteSpace(message), "status-message", If(isError, "status-message status-error", "status-message status-success"))
    End Sub
End Class
