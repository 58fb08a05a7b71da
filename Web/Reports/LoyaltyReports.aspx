<%@ Page Title="Loyalty Reports" Language="VB" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" CodeBehind="LoyaltyReportsPage.aspx.vb" Inherits="Reports_LoyaltyReportsPage" MaintainScrollPositionOnPostBack="true" %>

<asp:Content ID="LoyaltyReportTitle" ContentPlaceHolderID="TitleContent" runat="server">Loyalty Reports</asp:Content>
<asp:Content ID="LoyaltyReportMain" ContentPlaceHolderID="MainContent" runat="server">
    <section class="panel-card history-shell">
        <div class="panel-card-header"><div><span class="section-kicker">Reports</span><h2>Loyalty Reports</h2><p>Review balances, earned, redeemed, expired points, top loyal customers, and liability.</p></div><div class="security-actions report-print-actions"><a href="javascript:window.print();" class="button button-secondary button-inline">Print</a></div></div>
        <div class="dashboard-kpi-strip report-kpi-strip">
            <article class="panel-card"><span class="panel-label">Customers with points</span><strong class="metric-value"><asp:Literal ID="litCustomers" runat="server" /></strong></article>
            <article class="panel-card"><span class="panel-label">Points earned</span><strong class="metric-value"><asp:Literal ID="litEarned" runat="server" /></strong></article>
            <article class="panel-card"><span class="panel-label">Points redeemed</span><strong class="metric-value"><asp:Literal ID="litRedeemed" runat="server" /></strong></article>
            <article class="panel-card"><span class="panel-label">Outstanding liability</span><strong class="metric-value"><asp:Literal ID="litLiability" runat="server" /></strong></article>
        </div>
        <div class="transactions-filter-grid">
            <div><label for="txtFromDate">From date</label><asp:TextBox ID="txtFromDate" runat="server" TextMode="Date" CssClass="text-input" /></div>
            <div><label for="txtToDate">To date</label><asp:TextBox ID="txtToDate" runat="server" TextMode="Date" CssClass="text-input" /></div>
            <div class="align-end filter-action-inline"><asp:Button ID="btnLoad" runat="server" Text="Load" CssClass="button button-primary button-inline" /></div>
        </div>
        <div class="history-grid-shell">
            <asp:GridView ID="gvTopCustomers" runat="server" AutoGenerateColumns="false" CssClass="data-grid history-grid compact-grid" GridLines="None" EmptyDataText="No loyalty customers found.">
                <Columns>
                    <asp:BoundField DataField="CustomerName" HeaderText="Customer" />
                    <asp:BoundField DataField="TierName" HeaderText="Tier" />
                    <asp:BoundField DataField="AvailablePoints" HeaderText="Balance" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="LifetimeSales" HeaderText="Lifetime Sales" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="LastActivityDate" HeaderText="Last Activity" DataFormatString="{0:MM/dd/yyyy}" />
                </Columns>
            </asp:GridView>
        </div>
        <div class="history-grid-shell">
            <asp:GridView ID="gvActivity" runat="server" AutoGenerateColumns="false" CssClass="data-grid history-grid compact-grid" GridLines="None" EmptyDataText="No loyalty activity found.">
                <Columns>
                    <asp:BoundField DataField="EntryDate" HeaderText="Date" DataFormatString="{0:MM/dd/yyyy}" />
                    <asp:BoundField DataField="CustomerName" HeaderText="Customer" />
                    <asp:BoundField DataField="TransactionType" HeaderText="Type" />
                    <asp:BoundField DataField="PointsDelta" HeaderText="Points" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="MonetaryValue" HeaderText="Amount" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="BalanceAfter" HeaderText="Balance" DataFormatString="{0:N2}" />
                </Columns>
            </asp:GridView>
        </div>
    </section>
</asp:Content>
