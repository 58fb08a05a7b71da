<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="WhatsAppSend.aspx.vb" Inherits="WhatsAppSendPage" Title="WhatsApp Send" %>

<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta charset="utf-8" />
    <title>WhatsApp Send</title>
    <style>
        body { font-family: "Segoe UI", Tahoma, sans-serif; background: #f4f0e8; color: #1b232c; margin: 0; padding: 32px; }
        .status-shell { max-width: 720px; margin: 0 auto; background: #fff; border: 1px solid #d8d0c2; border-radius: 20px; padding: 28px; }
        .status-shell h1 { margin-top: 0; }
        .status-message { margin: 16px 0; padding: 14px 16px; border-radius: 14px; background: #f3f7ef; color: #1f5a1d; display:block; }
        .status-message.status-error { background: #fff2f2; color: #9f1f1f; }
        .button-row { display: flex; gap: 12px; margin-top: 20px; }
        .button-row a { display: inline-flex; align-items: center; justify-content: center; padding: 10px 18px; border-radius: 999px; text-decoration: none; font-weight: 700; }
        .button-secondary { background: #ece4d7; color: #1b232c; }
    </style>
</head>
<body>
    <form id="form1" runat="server">
        <div class="status-shell">
            <h1>WhatsApp Send</h1>
            <asp:Label ID="lblStatus" runat="server" CssClass="status-message"></asp:Label>
            <div class="button-row">
                <asp:HyperLink ID="lnkBack" runat="server" CssClass="button-secondary">Back</asp:HyperLink>
            </div>
        </div>
    </form>
</body>
</html>
