' Shows one payment voucher on the first GET request and does nothing on postbacks. It reads the
' Id from the query string, loads the voucher for the current user, and fills the labels with
' encoded or fixed-format values. It then sets up the send links. The email link is always shown,
' while the SMS and WhatsApp links appear only when the stored mobile number contains at least one
' digit.
Imports System.Globalization
Imports System.Web.UI

Partial Class printPaymentVoucher
    Inherits AuthenticatedPage

    Private ReadOnly _emailService As New EmailEnterpriseService()
    Private ReadOnly _service As New PaymentVoucherService()
    Private ReadOnly _currentUserService As New CurrentUserService()
    Private ReadOnly _smsService As New SmsEnterpriseService()
    Private ReadOnly _whatsAppService As New WhatsAppEnterpriseService()

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If IsPostBack Then
            Return
        End If

        Dim voucherId As Integer
        ' TryParse fails on a missing or non-numeric Id, and values such as "0" or "-3" are
        ' rejected too, all with the same 404 text as a voucher that is not found.
        If Not Integer.TryParse(Request.QueryString("Id"), voucherId) OrElse voucherId <= 0 Then
            Response.StatusCode = 404
            Response.Write("Voucher not found.")
            Response.End()
            Return
        End If

        ' The lookup is given the current user, and a Nothing result becomes the 404 below.
        Dim voucher As PaymentVoucherRecord = _service.GetVoucherById(_currentUserService.GetCurrentUser(), voucherId)
        If voucher Is Nothing Then
            Response.StatusCode = 404
            Response.Write("Voucher not found.")
            Response.End()
            Return
        End If

        lblSerialId.Text = voucher.SerialId.ToString(CultureInfo.InvariantCulture)
        ' Invariant culture keeps the format and month abbreviation the same whatever the server
        ' culture is.
        lblVoucherDate.Text = voucher.VoucherDate.ToString("dd-MMM-yyyy", CultureInfo.InvariantCulture)
        lblPaidTo.Text = Server.HtmlEncode(voucher.PaidToName)
        lblMobile.Text = Server.HtmlEncode(voucher.PaidToMobileNo)
        lblPaidFrom.Text = Server.HtmlEncode(voucher.PaidFromName)
        lblRemarks.Text = Server.HtmlEncode(voucher.Remarks)
        ' For example, 1234.5 renders as "1,234.50".
        lblAmount.Text = voucher.Amount.ToString("N2", CultureInfo.InvariantCulture)
        ConfigureSendLinks(voucher.PaidToMobileNo, voucherId)
    End Sub

    Private Sub ConfigureSendLinks(mobileNo As String, voucherId As Integer)
        ' Null becomes empty before filtering, so "(12) 3-4" yields "1234". The digits only decide
        ' visibility, since every link is built from the voucher id.
        Dim digitsOnlyMobileNo As String = New String(If(mobileNo, String.Empty).Where(Function(ch) Char.IsDigit(ch)).ToArray())
        If String.IsNullOrWhiteSpace(digitsOnlyMobileNo) Then
            lnkWhatsApp.Visible = False
            lnkSms.Visible = False
            ' Each link builder gets the same type key, the voucher id and the current raw URL.
            lnkEmail.NavigateUrl = ResolveUrl(_emailService.BuildSendUrl("PaymentVoucher", voucherId, Request.RawUrl))
            lnkEmail.ToolTip = "Send payment voucher by email"
            lnkEmail.Visible = True
            Return
        End If

        lnkEmail.NavigateUrl = ResolveUrl(_emailService.BuildSendUrl("PaymentVoucher", voucherId, Request.RawUrl))
        lnkEmail.ToolTip = "Send payment voucher by email"
        lnkEmail.Visible = True

        lnkSms.NavigateUrl = ResolveUrl(_smsService.BuildSendUrl("PaymentVoucher", voucherId, Request.RawUrl))
        lnkSms.ToolTip = "Send payment voucher by SMS"
        lnkSms.Visible = True

        lnkWhatsApp.NavigateUrl = ResolveUrl(_whatsAppService.BuildSendUrl("PaymentVoucher", voucherId, Request.RawUrl))
        lnkWhatsApp.ToolTip = "Send payment voucher on WhatsApp"
        lnkWhatsApp.Visible = True
    End Sub
End Class
