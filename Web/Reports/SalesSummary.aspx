<%@ Page Title="Sales Summary Report" Language="VB" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" CodeBehind="SalesSummaryPage.aspx.vb" Inherits="Reports_SalesSummaryPage" MaintainScrollPositionOnPostBack="true" %>
<asp:Content ID="SalesSummaryTitle" ContentPlaceHolderID="TitleContent" runat="server">Sales Summary Report</asp:Content>
<asp:Content ID="SalesSummaryMain" ContentPlaceHolderID="MainContent" runat="server">
    <section class="panel-card history-shell">
        <div class="panel-card-header">
            <div>
                <span class="section-kicker">Reports</span>
                <h2>Sales Summary Report</h2>
                <p>Track totals, bill size, GST, and sales trend for the selected period.</p>
            </div>
            <div class="security-actions report-print-actions">
                <a href="javascript:window.print();" class="button button-secondary button-inline">Print</a>
            </div>
        </div>
        <div class="transactions-filter-grid">
            <div><label for="txtFromDate">From date</label><asp:TextBox ID="txtFromDate" runat="server" TextMode="Date" CssClass="text-input" /></div>
            <div><label for="txtToDate">To date</label><asp:TextBox ID="txtToDate" runat="server" TextMode="Date" CssClass="text-input" /></div>
            <div><label for="ddlUser">Cashier / user</label><asp:DropDownList ID="ddlUser" runat="server" CssClass="text-input" /></div>
            <div><label for="ddlCustomer">Customer</label><asp:DropDownList ID="ddlCustomer" runat="server" CssClass="text-input" /></div>
            <div><label for="ddlPaymentMethod">Payment method</label><asp:DropDownList ID="ddlPaymentMethod" runat="server" CssClass="text-input" /></div>
            <div><label for="ddlTrendMode">Trend mode</label><asp:DropDownList ID="ddlTrendMode" runat="server" CssClass="text-input" /></div>
            <div class="align-end filter-action-inline">
                <asp:Button ID="btnLoad" runat="server" Text="Load" CssClass="button button-primary button-inline" />
                <asp:Button ID="btnClear" runat="server" Text="Clear" CssClass="button button-secondary button-inline" CausesValidation="false" />
            </div>
        </div>
        <asp:Label ID="lblMessage" runat="server" CssClass="status-message" />

        <section class="dashboard-kpi-strip report-kpi-strip">
            <article class="panel-card">
                <span class="panel-label">Total sales</span>
                <strong class="metric-value"><asp:Literal ID="litTotalSales" runat="server" /></strong>
                <span class="muted">Net posted sales</span>
            </article>
            <article class="panel-card">
                <span class="panel-label">Total invoices</span>
                <strong class="metric-value"><asp:Literal ID="litTotalInvoices" runat="server" /></strong>
                <span class="muted">Invoices in selected period</span>
            </article>
            <article class="panel-card">
                <span class="panel-label">Average bill</span>
                <strong class="metric-value"><asp:Literal ID="litAverageBill" runat="server" /></strong>
                <span class="muted">Average invoice value</span>
            </article>
            <article class="panel-card">
                <span class="panel-label">Gross sales</span>
                <strong class="metric-value"><asp:Literal ID="litGrossSales" runat="server" /></strong>
                <span class="muted">Before discounts</span>
            </article>
            <article class="panel-card">
                <span class="panel-label">Discounts</span>
                <strong class="metric-value"><asp:Literal ID="litDiscounts" runat="server" /></strong>
                <span class="muted">Total discounts given</span>
            </article>
            <article class="panel-card">
                <span class="panel-label">GST / tax</span>
                <strong class="metric-value"><asp:Literal ID="litTax" runat="server" /></strong>
                <span class="muted">Captured tax amount</span>
            </article>
        </section>

        <div class="history-grid-shell">
            <asp:GridView ID="gvTrend" runat="server" AutoGenerateColumns="false" CssClass="data-grid history-grid compact-grid" ShowFooter="true" GridLines="None">
                <Columns>
                    <asp:BoundField DataField="PeriodLabel" HeaderText="Period" />
                    <asp:BoundField DataField="InvoiceCount" HeaderText="Invoices" />
                    <asp:BoundField DataField="GrossSalesAmount" HeaderText="Gross" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="DiscountAmount" HeaderText="Discount" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="NetSalesAmount" HeaderText="Net sales" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="TaxAmount" HeaderText="Tax" DataFormatString="{0:N2}" />
                </Columns>
            </asp:GridView>
        </div>
    </section>
</asp:Content>
