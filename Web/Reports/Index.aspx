<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="index.aspx.vb" Inherits="Reports_IndexPage" MasterPageFile="~/MasterPages/Site.master" Title="Reports" %>

<asp:Content ID="ReportsIndexTitle" ContentPlaceHolderID="TitleContent" runat="server">Reports</asp:Content>
<asp:Content ID="ReportsIndexMain" ContentPlaceHolderID="MainContent" runat="server">
    <section class="panel-card feature-hub-panel">
        <div class="panel-card-header feature-hub-header">
            <div>
                <span class="section-kicker">Reports</span>
                <h2>Choose a report</h2>
                <p>Open the reporting and analysis area available for your role.</p>
            </div>
        </div>
        <asp:Repeater ID="rptGroups" runat="server">
            <ItemTemplate>
                <section class="feature-hub-section">
                    <div class="feature-hub-section-header">
                        <h3><%# Eval("Title") %></h3>
                        <p><%# Eval("Description") %></p>
                    </div>
                    <asp:Repeater ID="rptTiles" runat="server" DataSource='<%# Eval("Tiles") %>'>
                        <HeaderTemplate><div class="dashboard-action-grid feature-hub-grid"></HeaderTemplate>
                        <ItemTemplate>
                            <a class="dashboard-action-link" href='<%# ResolveUrl(Convert.ToString(Eval("NavigateUrl"), System.Globalization.CultureInfo.InvariantCulture)) %>'>
                                <strong><%# Eval("Title") %></strong>
                                <span><%# Eval("Description") %></span>
                            </a>
                        </ItemTemplate>
                        <FooterTemplate></div></FooterTemplate>
                    </asp:Repeater>
                </section>
            </ItemTemplate>
        </asp:Repeater>
    </section>
</asp:Content>
