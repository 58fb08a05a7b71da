<%@ Page Title="Supplier Ledger" Language="vb" AutoEventWireup="false" MasterPageFile="~/MasterPages/Site.master" CodeBehind="SupplierLedgerPage.aspx.vb" Inherits="Reports_SupplierLedgerPage" MaintainScrollPositionOnPostBack="true" %>
<asp:Content ID="SupplierLedgerTitle" ContentPlaceHolderID="TitleContent" runat="server">Supplier Ledger</asp:Content>
<asp:Content ID="SupplierLedgerMain" ContentPlaceHolderID="MainContent" runat="server">
    <section class="panel-card history-shell">
        <div class="panel-card-header">
            <div>
                <span class="section-kicker">Reports</span>
                <h2>Supplier Ledger</h2>
                <p>Running statement for one supplier with purchases and payments.</p>
            </div>
            <div class="security-actions report-print-actions">
                <a href="javascript:window.print();" class="button button-secondary button-inline">Print</a>
            </div>
        </div>
        <div class="report-print-summary">
            <div class="report-print-summary-grid">
                <div><span class="report-print-label">Supplier</span><asp:Label ID="lblPrintSupplier" runat="server" CssClass="report-print-value" /></div>
                <div><span class="report-print-label">From date</span><asp:Label ID="lblPrintFromDate" runat="server" CssClass="report-print-value" /></div>
                <div><span class="report-print-label">To date</span><asp:Label ID="lblPrintToDate" runat="server" CssClass="report-print-value" /></div>
            </div>
        </div>
        <div class="transactions-filter-grid">
            <div><label for="ddlSupplier">Supplier</label><asp:DropDownList ID="ddlSupplier" runat="server" CssClass="text-input" /></div>
            <div><label for="txtFromDate">From date</label><asp:TextBox ID="txtFromDate" runat="server" TextMode="Date" CssClass="text-input" /></div>
            <div><label for="txtToDate">To date</label><asp:TextBox ID="txtToDate" runat="server" TextMode="Date" CssClass="text-input" /></div>
            <div class="align-end">
                <div class="inline-report-actions">
                    <asp:Button ID="btnSearch" runat="server" Text="Load Ledger" CssClass="button button-primary button-inline" />
                    <asp:Button ID="btnClear" runat="server" Text="Clear" CssClass="button button-secondary button-inline" CausesValidation="false" />
                </div>
            </div>
        </div>
        <div class="sales-summary-bar sales-summary-bar-compact">
            <table class="sales-totals-table">
                <tr>
                    <th>Opening balance</th>
                    <td><asp:Label ID="lblOpeningBalance" runat="server" Text="0.00" /></td>
                    <th>Closing balance</th>
                    <td><asp:Label ID="lblClosingBalance" runat="server" Text="0.00" /></td>
                </tr>
            </table>
        </div>
        <asp:Label ID="lblMessage" runat="server" CssClass="status-message" />
        <div class="history-grid-shell">
            <asp:GridView ID="gvLedger" runat="server" AutoGenerateColumns="False" CssClass="data-grid history-grid compact-grid" ShowFooter="True" GridLines="None">
                <Columns>
                    <asp:BoundField DataField="EntryDate" HeaderText="Date" DataFormatString="{0:dd-MMM-yyyy}" />
                    <asp:BoundField DataField="SourceType" HeaderText="Type" />
                    <asp:BoundField DataField="DocumentNo" HeaderText="Document #" />
                    <asp:BoundField DataField="ReferenceNo" HeaderText="Reference" />
                    <asp:BoundField DataField="Description" HeaderText="Remarks" />
                    <asp:BoundField DataField="DebitAmount" HeaderText="Debit" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="CreditAmount" HeaderText="Credit" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="RunningBalance" HeaderText="Balance" DataFormatString="{0:N2}" />
                </Columns>
            </asp:GridView>
        </div>
    </section>
</asp:Content>
