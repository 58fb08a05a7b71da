<%@ Page Title="Analytics" Language="vb" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" CodeBehind="Index.aspx.vb" Inherits="Analytics_IndexPage" %>
<asp:Content ID="AnalyticsIndexTitle" ContentPlaceHolderID="TitleContent" runat="server">Analytics</asp:Content>
<asp:Content ID="AnalyticsIndexMain" ContentPlaceHolderID="MainContent" runat="server">
    <section class="panel-card analytics-hub-panel">
        <div class="panel-card-header analytics-hub-header">
            <div>
                <span class="section-kicker">Analytics</span>
                <h2>Explore branch-aware dashboards</h2>
                <p>Open comparison dashboards for sales, inventory, loyalty, business performance, and branch operations.</p>
            </div>
        </div>
        <asp:Repeater ID="rptDashboards" runat="server">
            <HeaderTemplate><div class="analytics-hub-grid"></HeaderTemplate>
            <ItemTemplate>
                <a class="analytics-hub-link" href='<%# ResolveUrl(Convert.ToString(Eval("NavigateUrl"), System.Globalization.CultureInfo.InvariantCulture)) %>'>
                    <strong><%# Eval("Title") %></strong>
                    <span><%# Eval("Description") %></span>
                </a>
            </ItemTemplate>
            <FooterTemplate></div></FooterTemplate>
        </asp:Repeater>
    </section>
</asp:Content>
