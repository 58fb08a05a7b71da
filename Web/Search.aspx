<%@ Page Title="Search" Language="VB" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" CodeBehind="Search.aspx.vb" Inherits="SearchPage" %>

<asp:Content ID="SearchTitle" ContentPlaceHolderID="TitleContent" runat="server">Search</asp:Content>
<asp:Content ID="SearchMain" ContentPlaceHolderID="MainContent" runat="server">
    <section class="panel-card">
        <div class="panel-card-header">
            <div>
                <span class="section-kicker">Search</span>
                <h2>Global Search</h2>
                <p>Find records and transactions you can access across the system.</p>
            </div>
        </div>

        <div class="report-filter-row">
            <div class="report-filter-field report-filter-field-search-wide">
                <label for="txtSearchTerm">Search</label>
                <asp:TextBox ID="txtSearchTerm" runat="server" CssClass="text-input" MaxLength="200" />
            </div>
            <div class="report-filter-actions">
                <asp:Button ID="btnSearch" runat="server" Text="Search" CssClass="button button-primary button-inline" />
            </div>
        </div>

        <asp:Label ID="lblSearchMessage" runat="server" CssClass="status-message" />
        <asp:Panel ID="pnlRecommendations" runat="server" CssClass="search-recommendations-panel">
            <div class="panel-card-header">
                <div>
                    <span class="section-kicker">Suggestions</span>
                    <h3>Recommended Areas</h3>
                </div>
            </div>
            <asp:Repeater ID="rptRecommendations" runat="server">
                <HeaderTemplate><div class="dashboard-action-grid feature-hub-grid search-recommendations-grid"></HeaderTemplate>
                <ItemTemplate>
                    <a class="dashboard-action-link" href='<%# ResolveUrl(Convert.ToString(Eval("NavigateUrl"), System.Globalization.CultureInfo.InvariantCulture)) %>'>
                        <strong><%# Eval("Title") %></strong>
                        <span><%# Eval("Subtitle") %></span>
                    </a>
                </ItemTemplate>
                <FooterTemplate></div></FooterTemplate>
            </asp:Repeater>
        </asp:Panel>

        <div class="history-grid-shell">
            <asp:GridView ID="gvSearchResults" runat="server" AutoGenerateColumns="false" CssClass="data-grid history-grid compact-grid" GridLines="None" EmptyDataText="No matching results were found.">
                <Columns>
                    <asp:BoundField DataField="Category" HeaderText="Area" />
                    <asp:BoundField DataField="Title" HeaderText="Result" />
                    <asp:BoundField DataField="Subtitle" HeaderText="Details" />
                    <asp:HyperLinkField HeaderText="Open" Text="Open" DataNavigateUrlFields="NavigateUrl" />
                </Columns>
            </asp:GridView>
        </div>
    </section>
</asp:Content>
