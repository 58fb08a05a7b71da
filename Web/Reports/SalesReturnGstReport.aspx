<%@ Page Title="Sales Return GST Report" Language="VB" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" CodeBehind="SalesReturnGstReportPage.aspx.vb" Inherits="Reports_SalesReturnGstReportPage" MaintainScrollPositionOnPostBack="true" %>
<asp:Content ID="SalesReturnGstTitle" ContentPlaceHolderID="TitleContent" Runat="Server">Sales Return GST Report</asp:Content>
<asp:Content ID="SalesReturnGstMain" ContentPlaceHolderID="MainContent" Runat="Server">
    <section class="panel-card history-shell">
        <div class="panel-card-header">
            <div>
                <span class="section-kicker">Reports</span>
                <h2>Sales Return GST Report</h2>
                <p>Review GST reversed through posted sales return invoices.</p>
            </div>
            <div class="security-actions report-print-actions">
                <a href="javascript:window.print();" class="button button-secondary button-inline">Print</a>
            </div>
        </div>
        <div class="transactions-filter-grid">
            <div><label for="txtFromDate">From date</label><asp:TextBox ID="txtFromDate" runat="server" TextMode="Date" CssClass="text-input" /></div>
            <div><label for="txtToDate">To date</label><asp:TextBox ID="txtToDate" runat="server" TextMode="Date" CssClass="text-input" /></div>
            <div class="report-search-cell"><label for="txtSearch">Search</label><asp:TextBox ID="txtSearch" runat="server" CssClass="text-input" placeholder="Customer, return no, source sale no, or user" /></div>
            <div class="inline-report-actions align-end">
                <asp:Button ID="btnSearch" runat="server" Text="Search" CssClass="button button-primary button-inline" />
                <asp:Button ID="btnClear" runat="server" Text="Clear" CssClass="button button-secondary button-inline" CausesValidation="false" />
            </div>
        </div>
        <asp:Label ID="lblMessage" runat="server" CssClass="status-message" />
        <div class="history-grid-shell">
            <asp:GridView ID="gvSalesReturnGstReport" runat="server" AutoGenerateColumns="false" CssClass="data-grid history-grid compact-grid" ShowFooter="true" GridLines="None">
                <Columns>
                    <asp:BoundField DataField="SerialId" HeaderText="Return #" />
                    <asp:BoundField DataField="InvoiceDate" HeaderText="Date" DataFormatString="{0:dd-MMM-yyyy}" />
                    <asp:BoundField DataField="CustomerName" HeaderText="Customer" />
                    <asp:BoundField DataField="SourceDocumentNo" HeaderText="Source Sale #" />
                    <asp:BoundField DataField="GstPercent" HeaderText="GST %" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="GstAmount" HeaderText="GST Amount" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="TotalAmount" HeaderText="Return Total" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="LoginName" HeaderText="User" />
                    <asp:HyperLinkField HeaderText="Print" Text="Print" DataNavigateUrlFields="InvoiceId" DataNavigateUrlFormatString="~/printSalesReturn.aspx?Id={0}" Target="_blank" />
                </Columns>
            </asp:GridView>
        </div>
    </section>
</asp:Content>
