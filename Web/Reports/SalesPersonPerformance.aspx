<%@ Page Title="Staff Performance Report" Language="vb" AutoEventWireup="false" MasterPageFile="~/MasterPages/Site.master" CodeBehind="SalesPersonPerformancePage.aspx.vb" Inherits="Reports_SalesPersonPerformancePage" MaintainScrollPositionOnPostBack="true" %>

<asp:Content ID="SalesPersonTitle" ContentPlaceHolderID="TitleContent" runat="server">Staff Performance Report</asp:Content>

<asp:Content ID="SalesPersonMain" ContentPlaceHolderID="MainContent" runat="server">
    <section class="panel-card history-shell">
        <div class="panel-card-header">
            <div>
                <span class="section-kicker">Reports</span>
                <h2>Staff Performance Report</h2>
                <p>Measure invoice count, sales, discounts, and bill size by selected salesperson.</p>
            </div>
            <div class="security-actions report-print-actions">
                <a href="javascript:window.print();" class="button button-secondary button-inline">Print</a>
            </div>
        </div>
        <div class="transactions-filter-grid">
            <div><label for="txtFromDate">From date</label><asp:TextBox ID="txtFromDate" runat="server" TextMode="Date" CssClass="text-input" /></div>
            <div><label for="txtToDate">To date</label><asp:TextBox ID="txtToDate" runat="server" TextMode="Date" CssClass="text-input" /></div>
            <div><label for="ddlSalesPerson">Salesperson</label><asp:DropDownList ID="ddlSalesPerson" runat="server" CssClass="text-input" /></div>
            <div class="align-end filter-action-inline">
                <asp:Button ID="btnLoad" runat="server" Text="Load" CssClass="button button-primary button-inline" />
                <asp:Button ID="btnClear" runat="server" Text="Clear" CssClass="button button-secondary button-inline" CausesValidation="False" />
            </div>
        </div>
        <asp:Label ID="lblMessage" runat="server" CssClass="status-message" />
        <div class="history-grid-shell">
            <asp:GridView ID="gvSalesPersons" runat="server" AutoGenerateColumns="False" CssClass="data-grid history-grid compact-grid" ShowFooter="True" GridLines="None">
                <Columns>
                    <asp:BoundField DataField="RankNo" HeaderText="Rank" />
                    <asp:BoundField DataField="SalesPersonName" HeaderText="Salesperson" />
                    <asp:BoundField DataField="InvoiceCount" HeaderText="Invoices" />
                    <asp:BoundField DataField="SalesAmount" HeaderText="Sales" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="AverageBillAmount" HeaderText="Avg bill" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="DiscountAmount" HeaderText="Discount" DataFormatString="{0:N2}" />
                </Columns>
            </asp:GridView>
        </div>
    </section>
</asp:Content>
