<%@ Page Title="Profitability Report" Language="VB" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false"
    CodeBehind="ProfitabilityReport.aspx.vb" Inherits="Reports_ProfitabilityReportPage" MaintainScrollPositionOnPostBack="true" %>

<asp:Content ID="ProfitabilityTitle" ContentPlaceHolderID="TitleContent" runat="server">Profitability Report</asp:Content>
<asp:Content ID="ProfitabilityMain" ContentPlaceHolderID="MainContent" runat="server">
    <section class="panel-card history-shell">
        <div class="panel-card-header">
            <div>
                <span class="section-kicker">Reports</span>
                <h2>Profitability Report</h2>
                <p>Review profit by invoice, product, or category with margin percentage.</p>
            </div>
            <div class="security-actions report-print-actions">
                <a href="javascript:window.print();" class="button button-secondary button-inline">Print</a>
            </div>
        </div>
        <div class="transactions-filter-grid">
            <div><label for="txtFromDate">From date</label><asp:TextBox ID="txtFromDate" runat="server" TextMode="Date" CssClass="text-input"></asp:TextBox></div>
            <div><label for="txtToDate">To date</label><asp:TextBox ID="txtToDate" runat="server" TextMode="Date" CssClass="text-input"></asp:TextBox></div>
            <div><label for="ddlGroupBy">View by</label><asp:DropDownList ID="ddlGroupBy" runat="server" CssClass="text-input"></asp:DropDownList></div>
            <div><label for="ddlCategory">Category</label><asp:DropDownList ID="ddlCategory" runat="server" CssClass="text-input"></asp:DropDownList></div>
            <div class="report-search-cell"><label for="txtSearch">Search</label><asp:TextBox ID="txtSearch" runat="server" CssClass="text-input" placeholder="Invoice, product, or category"></asp:TextBox></div>
            <div class="align-end filter-action-inline">
                <asp:Button ID="btnLoad" runat="server" Text="Load" CssClass="button button-primary button-inline" />
                <asp:Button ID="btnClear" runat="server" Text="Clear" CssClass="button button-secondary button-inline" CausesValidation="False" />
            </div>
        </div>
        <asp:Label ID="lblMessage" runat="server" CssClass="status-message"></asp:Label>
        <div class="history-grid-shell">
            <asp:GridView ID="gvProfitability" runat="server" AutoGenerateColumns="False" CssClass="data-grid history-grid compact-grid" ShowFooter="true" GridLines="None">
                <Columns>
                <asp:BoundField DataField="ScopeLabel" HeaderText="Scope"></asp:BoundField><asp:BoundField DataField="InvoiceCount" HeaderText="Invoices"></asp:BoundField><asp:BoundField DataField="RevenueAmount" HeaderText="Revenue" DataFormatString="{0:N2}"></asp:BoundField><asp:BoundField DataField="CostAmount" HeaderText="Cost" DataFormatString="{0:N2}"></asp:BoundField><asp:BoundField DataField="ProfitAmount" HeaderText="Profit" DataFormatString="{0:N2}"></asp:BoundField><asp:BoundField DataField="MarginPercent" HeaderText="Margin %" DataFormatString="{0:N2}"></asp:BoundField></Columns>
            </asp:GridView>
        </div>
    </section>
</asp:Content>
