<%@ Page Title="Profit and Loss" Language="VB" MasterPageFile="~/MasterPages/Site.master" MaintainScrollPositionOnPostBack="true" CodeBehind="ProfitLoss.aspx.vb" Inherits="Reports_ProfitLossPage" AutoEventWireup="false" %>

<asp:Content ID="ProfitLossTitle" ContentPlaceHolderID="TitleContent" runat="server">Profit and Loss</asp:Content>
<asp:Content ID="ProfitLossMain" ContentPlaceHolderID="MainContent" runat="server">
    <section class="panel-card history-shell">
        <div class="panel-card-header">
            <div>
                <span class="section-kicker">Reports</span>
                <h2>Profit and Loss</h2>
                <p>Review net sales, cost, expenses, and profit for a selected period.</p>
            </div>
            <div class="security-actions report-print-actions">
                <a href="javascript:window.print();" class="button button-secondary button-inline">Print</a>
            </div>
        </div>
        <div class="transactions-filter-grid">
            <div><label for="txtFromDate">From date</label><asp:TextBox ID="txtFromDate" runat="server" TextMode="Date" CssClass="text-input" /></div>
            <div><label for="txtToDate">To date</label><asp:TextBox ID="txtToDate" runat="server" TextMode="Date" CssClass="text-input" /></div>
            <div class="report-search-cell"><label for="txtSearch">Search</label><asp:TextBox ID="txtSearch" runat="server" CssClass="text-input" placeholder="Reserved for report filtering" /></div>
            <div class="inline-report-actions align-end">
                <asp:Button ID="btnSearch" runat="server" Text="Search" CssClass="button button-primary button-inline" />
                <asp:Button ID="btnClear" runat="server" Text="Clear" CssClass="button button-secondary button-inline" CausesValidation="false" />
            </div>
        </div>
        <asp:Label ID="lblMessage" runat="server" CssClass="status-message" />
        <div class="history-grid-shell">
            <asp:GridView ID="gvProfitLoss" runat="server" AutoGenerateColumns="false" CssClass="data-grid history-grid compact-grid" GridLines="None">
                <Columns>
                    <asp:BoundField DataField="MetricName" HeaderText="Metric" />
                    <asp:BoundField DataField="MetricValue" HeaderText="Amount" DataFormatString="{0:N2}" />
                </Columns>
            </asp:GridView>
        </div>
    </section>
</asp:Content>
