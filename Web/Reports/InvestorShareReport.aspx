<%@ Page Language="VB" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" CodeBehind="InvestorShareReportPage.aspx.vb" Inherits="Reports_InvestorShareReportPage" Title="Investor Share Report" MaintainScrollPositionOnPostBack="true" %>
<asp:Content ID="InvestorShareTitle" ContentPlaceHolderID="TitleContent" runat="server">Investor Share Report</asp:Content>
<asp:Content ID="InvestorShareMain" ContentPlaceHolderID="MainContent" runat="server">
    <section class="panel-card history-shell">
        <div class="panel-card-header">
            <div>
                <span class="section-kicker">Reports</span>
                <h2>Investor Share Report</h2>
                <p>Compute each investor's share from the selected period net profit.</p>
            </div>
            <div class="security-actions report-print-actions">
                <a href="javascript:window.print();" class="button button-secondary button-inline">Print</a>
            </div>
        </div>
        <div class="transactions-filter-grid">
            <div><label for="txtFromDate">From date</label><asp:TextBox ID="txtFromDate" runat="server" TextMode="Date" CssClass="text-input" /></div>
            <div><label for="txtToDate">To date</label><asp:TextBox ID="txtToDate" runat="server" TextMode="Date" CssClass="text-input" /></div>
            <div class="report-search-cell"><label for="txtSearch">Search</label><asp:TextBox ID="txtSearch" runat="server" CssClass="text-input" placeholder="Investor name" /></div>
            <div class="inline-report-actions align-end">
                <asp:Button ID="btnSearch" runat="server" Text="Search" CssClass="button button-primary button-inline" />
                <asp:Button ID="btnClear" runat="server" Text="Clear" CssClass="button button-secondary button-inline" CausesValidation="false" />
            </div>
        </div>
        <asp:Label ID="lblMessage" runat="server" CssClass="status-message" />
        <div class="report-print-summary">
            <div class="report-print-summary-grid">
                <div><span class="report-print-label">From date</span><asp:Label ID="lblPrintFromDate" runat="server" CssClass="report-print-value" /></div>
                <div><span class="report-print-label">To date</span><asp:Label ID="lblPrintToDate" runat="server" CssClass="report-print-value" /></div>
                <div><span class="report-print-label">Net profit</span><asp:Label ID="lblPrintNetProfit" runat="server" CssClass="report-print-value" /></div>
            </div>
        </div>
        <div class="panel-card panel-card-subtle" style="margin-bottom:16px;">
            <span class="panel-label">Net Profit For Selected Period</span>
            <strong class="metric-value"><asp:Label ID="lblNetProfit" runat="server" Text="0.00" /></strong>
        </div>
        <div class="history-grid-shell">
            <asp:GridView ID="gvInvestorShare" runat="server" AutoGenerateColumns="false" CssClass="data-grid history-grid compact-grid" ShowFooter="true" GridLines="None">
                <Columns>
                    <asp:BoundField DataField="InvestorName" HeaderText="Investor" />
                    <asp:BoundField DataField="InvestmentAmount" HeaderText="Opening Investment" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="SharePercent" HeaderText="Share %" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="NetProfitAmount" HeaderText="Net Profit" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="ShareAmount" HeaderText="Investor Share" DataFormatString="{0:N2}" />
                </Columns>
            </asp:GridView>
        </div>
    </section>
</asp:Content>
