<%@ Page Title="Change Password" Language="VB" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" CodeBehind="ResetPassword.aspx.vb" Inherits="Account_ResetPassword" %>

<asp:Content ContentPlaceHolderID="TitleContent" runat="server">Change Password</asp:Content>
<asp:Content ContentPlaceHolderID="MainContent" runat="server">
    <section class="panel-card">
        <h2>Change Password</h2>
        <asp:Label ID="lblMessage" runat="server" CssClass="status-message" EnableViewState="false" />

        <label for="<%= txtCurrentPassword.ClientID %>">Current password</label>
        <asp:TextBox ID="txtCurrentPassword" runat="server" TextMode="Password" CssClass="text-input" />

        <label for="<%= txtNewPassword.ClientID %>">New password</label>
        <asp:TextBox ID="txtNewPassword" runat="server" TextMode="Password" CssClass="text-input" />

        <label for="<%= txtConfirmPassword.ClientID %>">Confirm new password</label>
        <asp:TextBox ID="txtConfirmPassword" runat="server" TextMode="Password" CssClass="text-input" />

        <asp:Button ID="btnChangePassword" runat="server" Text="Change password" CssClass="button button-primary" />
    </section>
</asp:Content>
