<%@ Page Title="Category / Brand Performance Report" Language="VB" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" CodeBehind="CategoryBrandPerformancePage.aspx.vb" Inherits="Reports_CategoryBrandPerformancePage" MaintainScrollPositionOnPostBack="true" %>
<asp:Content ID="CategoryBrandTitle" ContentPlaceHolderID="TitleContent" runat="server">Category / Brand Performance Report</asp:Content>
<asp:Content ID="CategoryBrandMain" ContentPlaceHolderID="MainContent" runat="server">
    <section class="panel-card history-shell">
        <div class="panel-card-header">
            <div>
                <span class="section-kicker">Reports</span>
                <h2>Category / Brand Performance Report</h2>
                <p>Review sales, quantity, profit, and contribution by category or brand.</p>
            </div>
            <div class="security-actions report-print-actions">
                <a href="javascript:window.print();" class="button button-secondary button-inline">Print</a>
            </div>
        </div>
        <div class="transactions-filter-grid">
            <div><label for="txtFromDate">From date</label><asp:TextBox ID="txtFromDate" runat="server" TextMode="Date" CssClass="text-input" /></div>
            <div><label for="txtToDate">To date</label><asp:TextBox ID="txtToDate" runat="server" TextMode="Date" CssClass="text-input" /></div>
            <div><label for="ddlDimension">View by</label><asp:DropDownList ID="ddlDimension" runat="server" CssClass="text-input" /></div>
            <div><label for="ddlUser">Cashier / user</label><asp:DropDownList ID="ddlUser" runat="server" CssClass="text-input" /></div>
            <div><label for="ddlCategory">Category filter</label><asp:DropDownList ID="ddlCategory" runat="server" CssClass="text-input" /></div>
            <div class="report-search-cell"><label for="txtSearch">Search</label><asp:TextBox ID="txtSearch" runat="server" CssClass="text-input" placeholder="Category, brand, or product" /></div>
            <div class="align-end filter-action-inline">
                <asp:Button ID="btnLoad" runat="server" Text="Load" CssClass="button button-primary button-inline" />
                <asp:Button ID="btnClear" runat="server" Text="Clear" CssClass="button button-secondary button-inline" CausesValidation="false" />
            </div>
        </div>
        <asp:Label ID="lblMessage" runat="server" CssClass="status-message" />
        <div class="history-grid-shell">
            <asp:GridView ID="gvPerformance" runat="server" AutoGenerateColumns="False" CssClass="data-grid history-grid compact-grid" ShowFooter="True" GridLines="None">
                <Columns>
                    <asp:BoundField DataField="DimensionName" HeaderText="Dimension" />
                    <asp:BoundField DataField="InvoiceCount" HeaderText="Invoices" />
                    <asp:BoundField DataField="QuantitySold" HeaderText="Qty sold" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="SalesAmount" HeaderText="Sales" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="ProfitAmount" HeaderText="Profit" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="ContributionPercent" HeaderText="Contribution %" DataFormatString="{0:N2}" />
                </Columns>
            </asp:GridView>
        </div>
    </section>
</asp:Content>
