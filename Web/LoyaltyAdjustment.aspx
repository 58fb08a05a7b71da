<%@ Page Title="Loyalty Adjustment" Language="VB" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" CodeBehind="LoyaltyAdjustment.aspx.vb" Inherits="LoyaltyAdjustmentPage" %>
<asp:Content ID="LoyaltyAdjustmentTitle" ContentPlaceHolderID="TitleContent" runat="server">Loyalty Adjustment</asp:Content>
<asp:Content ID="LoyaltyAdjustmentMain" ContentPlaceHolderID="MainContent" runat="server">
    <h2>Loyalty Adjustment</h2>
    <asp:Label ID="lblMessage" runat="server" CssClass="status-message" />
    <p><label>Customer</label> <asp:DropDownList ID="ddlCustomer" runat="server" AutoPostBack="true" /></p>
    <p>Available points: <asp:Label ID="lblAvailablePoints" runat="server" Text="0.00" /></p>
    <p><label>Points (+ to add, - to deduct)</label> <asp:TextBox ID="txtPoints" runat="server" /></p>
    <p><label>Remarks</label> <asp:TextBox ID="txtRemarks" runat="server" MaxLength="500" /></p>
    <p><asp:Button ID="btnSave" runat="server" Text="Save adjustment" /></p>
</asp:Content>
