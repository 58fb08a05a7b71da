<%@ Page Title="SMS Send" Language="VB" AutoEventWireup="false" CodeBehind="SmsSendPage.aspx.vb" Inherits="SmsSendPage" %>

<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta charset="utf-8" />
    <title>SMS Send</title>
    <style>
        body { font-family: "Segoe UI", Tahoma, sans-serif; background: #f4f0e8; color: #1b232c; margin: 0; padding: 32px; }
        .status-shell { max-width: 760px; margin: 0 auto; background: #fff; border: 1px solid #d8d0c2; border-radius: 20px; padding: 28px; }
        .status-shell h1 { margin-top: 0; }
        .status-message { margin: 16px 0; padding: 14px 16px; border-radius: 14px; display:block; }
        .status-success { background: #f3f7ef; color: #1f5a1d; }
        .status-error { background: #fff2f2; color: #9f1f1f; }
        .form-grid { display:grid; gap:16px; }
        .form-grid label { display:block; margin-bottom:6px; font-weight:600; }
        .text-input { width:100%; box-sizing:border-box; padding:10px 12px; border:1px solid #d8d0c2; border-radius:12px; font:inherit; }
        .button-row { display: flex; gap: 12px; margin-top: 20px; }
        .button-row a, .button-row input { display: inline-flex; align-items: center; justify-content: center; padding: 10px 18px; border-radius: 999px; text-decoration: none; font-weight: 700; border:none; cursor:pointer; }
        .button-primary { background: #0d5c63; color: #fff; }
        .button-secondary { background: #ece4d7; color: #1b232c; }
    </style>
</head>
<body>
    <form id="form1" runat="server">
        <div class="status-shell">
            <h1>SMS Send</h1>
            <div class="form-grid">
                <div>
                    <label for="txtMobileNo">Mobile number</label>
                    <asp:TextBox ID="txtMobileNo" runat="server" CssClass="text-input" MaxLength="30"></asp:TextBox>
                </div>
                <div>
                    <label for="txtBody">Message</label>
                    <asp:TextBox ID="txtBody" runat="server" CssClass="text-input" TextMode="MultiLine" Rows="8" MaxLength="2000"></asp:TextBox>
                </div>
            </div>
            <asp:Label ID="lblStatus" runat="server" CssClass="status-message"></asp:Label>
            <div class="button-row">
                <asp:HyperLink ID="lnkBack" runat="server" CssClass="button-secondary">Back</asp:HyperLink>
                <asp:Button ID="btnSend" runat="server" Text="Send SMS" CssClass="button-primary" />
            </div>
        </div>
    </form>
</body>
</html>
