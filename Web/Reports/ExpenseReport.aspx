<%@ Page Title="Expense Reports" Language="vb" AutoEventWireup="false" MasterPageFile="~/MasterPages/Site.master" CodeBehind="ExpenseReportPage.aspx.vb" Inherits="Reports_ExpenseReportPage" MaintainScrollPositionOnPostBack="true" %>
<asp:Content ID="ExpenseReportTitle" ContentPlaceHolderID="TitleContent" runat="server">Expense Reports</asp:Content>
<asp:Content ID="ExpenseReportMain" ContentPlaceHolderID="MainContent" runat="server">
    <section class="panel-card history-shell">
        <div class="panel-card-header">
            <div>
                <span class="section-kicker">Reports</span>
                <h2>Expense Reports</h2>
                <p>Track expense payments by category, account, and posting user.</p>
            </div>
            <div class="security-actions report-print-actions">
                <a href="javascript:window.print();" class="button button-secondary button-inline">Print</a>
            </div>
        </div>
        <div class="transactions-filter-grid">
            <div><label for="txtFromDate">From date</label><asp:TextBox ID="txtFromDate" runat="server" TextMode="Date" CssClass="text-input" /></div>
            <div><label for="txtToDate">To date</label><asp:TextBox ID="txtToDate" runat="server" TextMode="Date" CssClass="text-input" /></div>
            <div class="report-search-cell"><label for="txtSearch">Search</label><asp:TextBox ID="txtSearch" runat="server" CssClass="text-input" placeholder="Expense, category, remarks, or user" /></div>
            <div class="align-end"><asp:Button ID="btnSearch" runat="server" Text="Search" CssClass="button button-primary button-inline" /></div>
        </div>
        <div class="security-actions">
            <asp:Button ID="btnClear" runat="server" Text="Clear" CssClass="button button-secondary button-inline" CausesValidation="false" />
        </div>
        <asp:Label ID="lblMessage" runat="server" CssClass="status-message" />
        <div class="history-grid-shell">
            <asp:GridView ID="gvExpenseReport" runat="server" AutoGenerateColumns="false" CssClass="data-grid history-grid compact-grid" ShowFooter="true" GridLines="None">
                <Columns>
                    <asp:BoundField DataField="SerialId" HeaderText="Voucher #" />
                    <asp:BoundField DataField="VoucherDate" HeaderText="Date" DataFormatString="{0:dd-MMM-yyyy}" />
                    <asp:BoundField DataField="ExpenseCategoryName" HeaderText="Category" />
                    <asp:BoundField DataField="ExpenseName" HeaderText="Expense" />
                    <asp:BoundField DataField="PaidFromName" HeaderText="Paid From" />
                    <asp:BoundField DataField="Amount" HeaderText="Amount" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="CreatedBy" HeaderText="User" />
                    <asp:BoundField DataField="Remarks" HeaderText="Remarks" />
                </Columns>
            </asp:GridView>
        </div>
    </section>
</asp:Content>
