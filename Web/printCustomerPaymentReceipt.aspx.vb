' Shows one customer payment receipt for printing, chosen by the "Id" query value and looked up
' for the current user. A missing, non-numeric or non-positive id, or a lookup that returns
' nothing, ends the response with a 404 message. Otherwise the receipt fields fill the labels in
' invariant-culture formats. The payee's mobile number then decides which send links appear: email
' whenever the links are set up, and SMS and WhatsApp only when the number holds a digit.
Imports System
Imports System.Globalization
Imports System.Linq
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI

Public Class printCustomerPaymentReceipt
    Inherits AuthenticatedPage
    Implements System.Web.SessionState.IRequiresSessionState

    Private ReadOnly _emailService As New EmailEnterpriseService()
    Private ReadOnly _service As New CustomerPaymentReceiptService()
    Private ReadOnly _currentUserService As New CurrentUserService()
    Private ReadOnly _smsService As New SmsEnterpriseService()
    Private ReadOnly _whatsAppService As New WhatsAppEnterpriseService()

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Loading and binding happen only on the first request.
        If IsPostBack Then Exit Sub

        Dim voucherId As Integer
        ' TryParse fails on a missing or empty value, so no Id gets the same 404 as "0" or "-5".
        If Not Integer.TryParse(Request.QueryString("Id"), voucherId) OrElse voucherId <= 0 Then
            Response.StatusCode = 404
            Response.Write("Receipt not found.")
            Response.End()
            Exit Sub
        End If

        ' The current user goes with the id, so the service may return Nothing, which is handled
        ' like a bad id.
        Dim receipt As PaymentVoucherRecord = _service.GetReceiptById(_currentUserService.GetCurrentUser(), voucherId)
        If receipt Is Nothing Then
            Response.StatusCode = 404
            Response.Write("Receipt not found.")
            Response.End()
            Exit Sub
        End If

        lblSerialId.Text = receipt.SerialId.ToString(CultureInfo.InvariantCulture)
        lblVoucherDate.Text = receipt.VoucherDate.ToString("dd-MMM-yyyy", CultureInfo.InvariantCulture)
        lblPaidTo.Text = receipt.PaidToName
        lblMobile.Text = receipt.PaidToMobileNo
        lblPaidFrom.Text = receipt.PaidFromName
        lblRemarks.Text = receipt.Remarks
        ' N2 with invariant culture turns 1234.5 into "1,234.50".
        lblAmount.Text = receipt.Amount.ToString("N2", CultureInfo.InvariantCulture)

        ConfigureSendLinks(receipt.PaidToMobileNo, voucherId)
    End Sub

    Private Sub ConfigureSendLinks(ByVal mobileNo As String, ByVal voucherId As Integer)
        ' Keeps only digits, so "+91 98-765" becomes "919876"; Nothing counts as empty, and the
        ' check below is true only when no digit exists.
        Dim digitsOnly As String = New String((If(mobileNo Is Nothing, String.Empty, mobileNo)).Where(Function(ch) Char.IsDigit(ch)).ToArray())
        If String.IsNullOrWhiteSpace(digitsOnly) Then
            lnkWhatsApp.Visible = False
            lnkSms.Visible = False
            ' The email link is set up in both branches.
            lnkEmail.NavigateUrl = ResolveUrl(_emailService.BuildSendUrl("CustomerReceipt", voucherId, Request.RawUrl))
            lnkEmail.ToolTip = "Send payment receipt by email"
            lnkEmail.Visible = True
            Exit Sub
        End If

        lnkEmail.NavigateUrl = ResolveUrl(_emailService.BuildSendUrl("CustomerReceipt", voucherId, Request.RawUrl))
        lnkEmail.ToolTip = "Send payment receipt by email"
        lnkEmail.Visible = True

        lnkSms.NavigateUrl = ResolveUrl(_smsService.BuildSendUrl("CustomerReceipt", voucherId, Request.RawUrl))
        lnkSms.ToolTip = "Send payment receipt by SMS"
        lnkSms.Visible = True

        lnkWhatsApp.NavigateUrl = ResolveUrl(_whatsAppService.BuildSendUrl("CustomerReceipt", voucherId, Request.RawUrl))
        lnkWhatsApp.ToolTip = "Send payment receipt on WhatsApp"
        lnkWhatsApp.Visible = True
    End Sub
End Class
