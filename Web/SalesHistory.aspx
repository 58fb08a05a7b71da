<%@ Page Language="VB" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" CodeBehind="SalesHistory.aspx.vb" Inherits="SalesHistory" MaintainScrollPositionOnPostBack="true" %>

<asp:Content ID="Content1" ContentPlaceHolderID="TitleContent" runat="server">Sales History</asp:Content>
<asp:Content ID="Content2" ContentPlaceHolderID="MainContent" runat="server">
    <article class="panel-card purchase-report-card">
        <div class="module-header purchase-report-header">
            <div><span class="eyebrow">Sales</span><h2>Invoice History</h2></div>
            <a href="SalesInvoiceEntry.aspx" class="button button-primary button-inline">New sale invoice</a>
        </div>
        <asp:Label ID="lblHistoryMessage" runat="server" CssClass="status-message" />
        <div class="transactions-filter-grid report-filter-grid">
            <div><label for="txtFromDate">From date</label><asp:TextBox ID="txtFromDate" runat="server" CssClass="text-input" TextMode="Date" /></div>
            <div><label for="txtToDate">To date</label><asp:TextBox ID="txtToDate" runat="server" CssClass="text-input" TextMode="Date" /></div>
            <div class="report-search-cell">
                <label for="txtSearch">Search</label>
                <div class="inline-search-action">
                    <asp:TextBox ID="txtSearch" runat="server" CssClass="text-input" placeholder="Customer, manual no, or serial" />
                    <asp:Button ID="btnApplyFilters" runat="server" Text="Search" CssClass="button button-primary button-inline" OnClick="btnApplyFilters_Click" />
                </div>
            </div>
        </div>
        <div class="grid-shell purchase-report-grid-shell security-grid-shell">
            <asp:GridView ID="gvInvoices" runat="server" AutoGenerateColumns="false" CssClass="data-grid sales-history-grid compact-grid" GridLines="None" DataKeyNames="InvoiceId" ShowFooter="true">
                <Columns>
                    <asp:BoundField DataField="SerialId" HeaderText="Serial #" />
                    <asp:BoundField DataField="InvoiceDate" HeaderText="Date" DataFormatString="{0:dd-MMM-yyyy}" />
                    <asp:BoundField DataField="CustomerName" HeaderText="Customer" />
                    <asp:BoundField DataField="ManualInvoiceNo" HeaderText="Manual #" />
                    <asp:BoundField DataField="Total" HeaderText="Total" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="LoginName" HeaderText="Cashier" />
                    <asp:TemplateField HeaderText="Print">
                        <ItemTemplate>
                            <asp:HyperLink ID="lnkPrintInvoice" runat="server" CssClass="icon-action icon-action-print" Target="_blank" ToolTip="Print invoice" NavigateUrl='<%# "printSalesInvoice.aspx?Id=" & Eval("InvoiceId") %>'><svg viewBox="0 0 24 24" focusable="false" aria-hidden="true"><path d="M6 9V3h12v6h2a2 2 0 0 1 2 2v7h-4v3H8v-3H2v-7a2 2 0 0 1 2-2zm2-4v4h8V5zm8 14v-4H8v4zm2-8a1 1 0 1 0 0 2 1 1 0 0 0 0-2z"></path></svg></asp:HyperLink>
                        </ItemTemplate>
                        <HeaderStyle CssClass="grid-col-action" />
                        <ItemStyle CssClass="grid-col-action" />
                    </asp:TemplateField>
                    <asp:TemplateField HeaderText="Delete" ItemStyle-CssClass="invoice-delete-cell" HeaderStyle-CssClass="invoice-delete-cell">
                        <ItemTemplate><div class="invoice-delete-stack"><asp:TextBox ID="txtDeleteReason" runat="server" CssClass="text-input invoice-delete-reason" placeholder="Delete reason" /><asp:LinkButton ID="btnDeleteInvoice" runat="server" CommandName="DeleteInvoice" CommandArgument='<%# Eval("InvoiceId") %>' CssClass="icon-action icon-action-remove icon-action-remove-solid" ToolTip="Delete invoice" CausesValidation="false"><svg viewBox="0 0 24 24" focusable="false" aria-hidden="true"><path d="M18.3 7.71 16.89 6.3 12 11.19 7.11 6.3 5.7 7.71 10.59 12 5.7 16.89 7.11 18.3 12 13.41 16.89 18.3 18.3 16.89 13.41 12z"></path></svg></asp:LinkButton></div></ItemTemplate>
                    </asp:TemplateField>
                </Columns>
            </asp:GridView>
        </div>
    </article>
</asp:Content>
