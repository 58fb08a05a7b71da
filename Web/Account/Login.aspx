<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="Login.aspx.vb" Inherits="Account_Login" %>

<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta charset="utf-8" />
    <meta name="viewport" content="width=device-width, initial-scale=1" />
    <title>Pelnolia Solutions | Sign In</title>
    <link rel="stylesheet" type="text/css" href="<%=ResolveUrl("~/Content/site.css")%>" />
</head>
<body class="login-body">
    <form id="form1" runat="server">
        <div class="login-shell">
            <section class="login-hero">
                <img src="<%=ResolveUrl("~/Content/pelnolia-website-logo.svg")%>" alt="Pelnolia Solutions" />
            </section>
            <section class="login-card">
                <div>
                    <h1>Sign in</h1>
                    <asp:ValidationSummary ID="ValidationSummary1" runat="server" CssClass="validation-summary" />

                    <label for="txtUserName">Username</label>
                    <asp:TextBox ID="txtUserName" runat="server" CssClass="text-input" MaxLength="100" />
                    <asp:RequiredFieldValidator ID="rfvUserName" runat="server" ControlToValidate="txtUserName" ErrorMessage="Username is required." Display="Dynamic" CssClass="field-error" />

                    <label for="txtPassword">Password</label>
                    <asp:TextBox ID="txtPassword" runat="server" TextMode="Password" CssClass="text-input" MaxLength="200" />
                    <asp:RequiredFieldValidator ID="rfvPassword" runat="server" ControlToValidate="txtPassword" ErrorMessage="Password is required." Display="Dynamic" CssClass="field-error" />

                    <label class="checkbox-row">
                        <asp:CheckBox ID="chkRememberMe" runat="server" />
                        <span>Keep me signed in on this device</span>
                    </label>

                    <asp:Label ID="lblMessage" runat="server" CssClass="field-error" EnableViewState="false" />

                    <asp:Button ID="btnLogin" runat="server" Text="Enter workspace" CssClass="button button-primary" />
                </div>
            </section>
        </div>
    </form>
</body>
</html>
