<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="printPaymentVoucher.aspx.vb" Inherits="printPaymentVoucher" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title>Payment Voucher</title>
</head>
<body>
    <form id="form1" runat="server">
        <h2>Payment Voucher</h2>
        <p>Voucher #: <asp:Label ID="lblSerialId" runat="server" /></p>
        <p>Date: <asp:Label ID="lblVoucherDate" runat="server" /></p>
        <p>Paid to: <asp:Label ID="lblPaidTo" runat="server" /></p>
        <p>Mobile: <asp:Label ID="lblMobile" runat="server" /></p>
        <p>Paid from: <asp:Label ID="lblPaidFrom" runat="server" /></p>
        <p>Remarks: <asp:Label ID="lblRemarks" runat="server" /></p>
        <p>Amount: <asp:Label ID="lblAmount" runat="server" /></p>
        <p>
            <asp:HyperLink ID="lnkEmail" runat="server" Text="Email" Visible="false" />
            <asp:HyperLink ID="lnkSms" runat="server" Text="SMS" Visible="false" />
            <asp:HyperLink ID="lnkWhatsApp" runat="server" Text="WhatsApp" Target="_blank" Visible="false" />
        </p>
    </form>
</body>
</html>
