<%@ Page Title="Customer Analytics Report" Language="VB" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" CodeBehind="CustomerAnalyticsPage.aspx.vb" Inherits="Reports_CustomerAnalyticsPage" MaintainScrollPositionOnPostBack="true" %>

<asp:Content ID="CustomerAnalyticsTitle" ContentPlaceHolderID="TitleContent" runat="server">Customer Analytics Report</asp:Content>
<asp:Content ID="CustomerAnalyticsMain" ContentPlaceHolderID="MainContent" runat="server">
    <section class="panel-card history-shell">
        <div class="panel-card-header">
            <div>
                <span class="section-kicker">Reports</span>
                <h2>Customer Analytics Report</h2>
                <p>See unique customers, new vs repeat buyers, spending, and top customers.</p>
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
            <div class="align-end filter-action-inline">
                <asp:Button ID="btnLoad" runat="server" Text="Load" CssClass="button button-primary button-inline" />
                <asp:Button ID="btnClear" runat="server" Text="Clear" CssClass="button button-secondary button-inline" CausesValidation="false" />
            </div>
        </div>
        <asp:Label ID="lblMessage" runat="server" CssClass="status-message" />

        <section class="dashboard-kpi-strip report-kpi-strip">
            <article class="panel-card">
                <span class="panel-label">Unique customers</span>
                <strong class="metric-value"><asp:Literal ID="litUniqueCustomers" runat="server" /></strong>
                <span class="muted">Customers who purchased in range</span>
            </article>
            <article class="panel-card">
                <span class="panel-label">New customers</span>
                <strong class="metric-value"><asp:Literal ID="litNewCustomers" runat="server" /></strong>
                <span class="muted">First-time buyers in range</span>
            </article>
            <article class="panel-card">
                <span class="panel-label">Repeat customers</span>
                <strong class="metric-value"><asp:Literal ID="litRepeatCustomers" runat="server" /></strong>
                <span class="muted">Customers with multiple invoices</span>
            </article>
            <article class="panel-card">
                <span class="panel-label">Average order value</span>
                <strong class="metric-value"><asp:Literal ID="litAverageOrder" runat="server" /></strong>
                <span class="muted">Average billed amount</span>
            </article>
        </section>

        <div class="history-grid-shell">
            <asp:GridView ID="gvCustomers" runat="server" AutoGenerateColumns="false" CssClass="data-grid history-grid compact-grid" ShowFooter="true" GridLines="None">
                <Columns>
                    <asp:BoundField DataField="CustomerName" HeaderText="Customer" />
                    <asp:BoundField DataField="MobileNo" HeaderText="Mobile" />
                    <asp:BoundField DataField="InvoiceCount" HeaderText="Invoices" />
                    <asp:BoundField DataField="TotalSpending" HeaderText="Total spending" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="AverageOrderValue" HeaderText="Avg order" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="FirstInvoiceDate" HeaderText="First invoice" DataFormatString="{0:dd-MMM-yyyy}" />
                    <asp:BoundField DataField="LastInvoiceDate" HeaderText="Last invoice" DataFormatString="{0:dd-MMM-yyyy}" />
                </Columns>
            </asp:GridView>
        </div>
    </section>
</asp:Content>
