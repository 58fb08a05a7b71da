<%@ Page Title="Setup" Language="VB" MasterPageFile="~/MasterPages/Site.master"
    AutoEventWireup="false" CodeBehind="Index.aspx.vb" Inherits="Setup_IndexPage" %>

<asp:Content ID="SetupIndexTitle" ContentPlaceHolderID="TitleContent" runat="server">Setup</asp:Content>

<asp:Content ID="SetupIndexMain" ContentPlaceHolderID="MainContent" runat="server">
    <section class="panel-card feature-hub-panel">
        <div class="panel-card-header feature-hub-header">
            <div>
                <span class="section-kicker">Setup</span>
                <h2>Choose a setup area</h2>
                <p>Open the configuration and master-data areas available for your role.</p>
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
                            <a class="dashboard-action-link" href='<%# ResolveUrl(Convert.ToString(Eval("NavigateUrl"))) %>'>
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
