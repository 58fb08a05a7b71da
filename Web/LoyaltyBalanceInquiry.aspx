<%@ Page Title="Loyalty Balance Inquiry" Language="VB" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" CodeBehind="LoyaltyBalanceInquiry.aspx.vb" Inherits="LoyaltyBalanceInquiryPage" MaintainScrollPositionOnPostBack="true" %>
<asp:Content ID="LoyaltyBalanceTitle" ContentPlaceHolderID="TitleContent" runat="server">Loyalty Balance Inquiry</asp:Content>
<asp:Content ID="LoyaltyBalanceMain" ContentPlaceHolderID="MainContent" runat="server">
    <section class="panel-card history-shell">
        <div class="panel-card-header"><div><span class="section-kicker">Loyalty</span><h2>Loyalty Balance Inquiry</h2><p>Check available points, tier, sales value, and last activity for customers.</p></div></div>
        <div class="transactions-filter-grid">
            <div><label for="txtKeyword">Search</label><asp:TextBox ID="txtKeyword" runat="server" CssClass="text-input" MaxLength="200"></asp:TextBox></div>
            <div class="align-end filter-action-inline"><asp:Button ID="btnLoad" runat="server" CssClass="button button-primary button-inline" Text="Load" /></div>
        </div>
        <div class="history-grid-shell">
            <asp:GridView ID="gvBalances" runat="server" AutoGenerateColumns="false" CssClass="data-grid history-grid compact-grid" GridLines="None" EmptyDataText="No customer loyalty balances found.">
                <Columns>
                    <asp:BoundField DataField="CustomerName" HeaderText="Customer" />
                    <asp:BoundField DataField="TierName" HeaderText="Tier" />
                    <asp:BoundField DataField="AvailablePoints" HeaderText="Available" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="EarnedPoints" HeaderText="Earned" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="RedeemedPoints" HeaderText="Redeemed" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="ExpiredPoints" HeaderText="Expired" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="LifetimeSales" HeaderText="Lifetime Sales" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="LastActivityDate" HeaderText="Last Activity" DataFormatString="{0:MM/dd/yyyy}" />
                </Columns>
            </asp:GridView>
        </div>
    </section>
</asp:Content>
