<%@ Page Language="VB" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" CodeBehind="PurchaseInvoiceReport.aspx.vb" Inherits="PurchaseInvoiceReport" MaintainScrollPositionOnPostBack="true" %>

<asp:Content ID="Content1" ContentPlaceHolderID="TitleContent" runat="server">Purchase Invoice Report</asp:Content>
<asp:Content ID="Content2" ContentPlaceHolderID="MainContent" runat="server">
    <article class="panel-card purchase-report-card">
        <div class="module-header purchase-report-header"><div><span class="eyebrow">Purchasing</span><h2>Purchase Invoice Report</h2></div><a href="PurchaseInvoiceEntry.aspx" class="button button-primary button-inline">New purchase</a></div>
        <asp:Label ID="lblReportMessage" runat="server" CssClass="status-message" />
        <div class="transactions-filter-grid report-filter-grid">
            <div><label for="txtFromDate">From date</label><asp:TextBox ID="txtFromDate" runat="server" CssClass="text-input" TextMode="Date" /></div>
            <div><label for="txtToDate">To date</label><asp:TextBox ID="txtToDate" runat="server" CssClass="text-input" TextMode="Date" /></div>
            <div class="report-search-cell"><label for="txtSearch">Search</label><div class="inline-search-action"><asp:TextBox ID="txtSearch" runat="server" CssClass="text-input" placeholder="Supplier, manual no, or serial" /><asp:Button ID="btnApplyFilters" runat="server" Text="Search" CssClass="button button-primary button-inline" OnClick="btnApplyFilters_Click" /></div></div>
        </div>
        <div class="grid-shell purchase-report-grid-shell security-grid-shell">
            <asp:GridView ID="gvInvoices" runat="server" AutoGenerateColumns="false" CssClass="data-grid sales-history-grid purchase-report-grid compact-grid" GridLines="None" DataKeyNames="InvoiceId" ShowFooter="true">
                <Columns>
                    <asp:BoundField DataField="SerialId" HeaderText="Serial #" />
                    <asp:BoundField DataField="InvoiceDate" HeaderText="Date" DataFormatString="{0:dd-MMM-yyyy}" />
                    <asp:BoundField DataField="CustomerName" HeaderText="Supplier" />
                    <asp:BoundField DataField="ManualInvoiceNo" HeaderText="Manual #" />
                    <asp:BoundField DataField="Total" HeaderText="Total" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="LoginName" HeaderText="Cashier" />
                    <asp:TemplateField HeaderText="Print">
                        <ItemTemplate>
                            <asp:HyperLink ID="lnkPrintInvoice" runat="server" CssClass="icon-action icon-action-print" Target="_blank" NavigateUrl='<%# "printPurchaseInvoice.aspx?Id=" & Eval("InvoiceId") %>' ToolTip="Print purchase invoice"><svg viewBox="0 0 24 24" focusable="false" aria-hidden="true"><path d="M6 9V3h12v6h2a2 2 0 0 1 2 2v7h-4v3H8v-3H2v-7a2 2 0 0 1 2-2zm2-4v4h8V5zm8 14v-4H8v4zm2-8a1 1 0 1 0 0 2 1 1 0 0 0 0-2z"></path></svg></asp:HyperLink>
                        </ItemTemplate>
                        <HeaderStyle CssClass="grid-col-action" />
                        <ItemStyle CssClass="grid-col-action" />
                    </asp:TemplateField>
                    <asp:TemplateField HeaderText="Edit">
                        <ItemTemplate>
                            <asp:HyperLink ID="lnkEditInvoice" runat="server" CssClass="icon-action icon-action-edit" NavigateUrl='<%# "PurchaseInvoiceEntry.aspx?Id=" & Eval("InvoiceId") %>' ToolTip="Edit purchase invoice"><svg viewBox="0 0 24 24" focusable="false" aria-hidden="true"><path d="M3 17.25V21h3.75L17.81 9.94l-3.75-3.75zm14.71-9.04a1.003 1.003 0 0 0 0-1.42l-2.5-2.5a1.003 1.003 0 0 0-1.42 0l-1.96 1.96 3.75 3.75z"></path></svg></asp:HyperLink>
                        </ItemTemplate>
                        <HeaderStyle CssClass="grid-col-action" />
                        <ItemStyle CssClass="grid-col-action" />
                    </asp:TemplateField>
                </Columns>
            </asp:GridView>
        </div>
    </article>
</asp:Content>
