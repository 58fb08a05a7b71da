<%@ Page Language="VB" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" MaintainScrollPositionOnPostBack="true" CodeBehind="SalesReturns.aspx.vb" Inherits="SalesReturnsPage" %>

<asp:Content ID="Content1" ContentPlaceHolderID="TitleContent" runat="server">Sales Returns</asp:Content>
<asp:Content ID="Content2" ContentPlaceHolderID="MainContent" runat="server">
    <article class="panel-card purchase-report-card">
        <div class="module-header purchase-report-header">
            <div><span class="eyebrow">Sales</span><h2>Sales Returns</h2></div>
            <a href="SalesReturnEntry.aspx" class="button button-primary button-inline">New return</a>
        </div>
        <asp:Label ID="lblHistoryMessage" runat="server" CssClass="status-message" />
        <div class="transactions-filter-grid report-filter-grid">
            <div><label for="txtFromDate">From date</label><asp:TextBox ID="txtFromDate" runat="server" TextMode="Date" CssClass="text-input" /></div>
            <div><label for="txtToDate">To date</label><asp:TextBox ID="txtToDate" runat="server" TextMode="Date" CssClass="text-input" /></div>
            <div class="report-search-cell">
                <label for="txtSearch">Search</label>
                <div class="inline-search-action">
                    <asp:TextBox ID="txtSearch" runat="server" CssClass="text-input" placeholder="Customer, return no, or source sale no" />
                    <asp:Button ID="btnApplyFilters" runat="server" Text="Search" CssClass="button button-primary button-inline" />
                </div>
            </div>
        </div>
        <div class="grid-shell purchase-report-grid-shell security-grid-shell">
            <asp:GridView ID="gvReturns" runat="server" AutoGenerateColumns="false" CssClass="data-grid sales-history-grid compact-grid" GridLines="None" DataKeyNames="InvoiceId" ShowFooter="true">
                <Columns>
                    <asp:BoundField DataField="SerialId" HeaderText="Return #" />
                    <asp:BoundField DataField="InvoiceDate" HeaderText="Date" DataFormatString="{0:dd-MMM-yyyy}" />
                    <asp:BoundField DataField="CustomerName" HeaderText="Customer" />
                    <asp:BoundField DataField="ManualInvoiceNo" HeaderText="Manual #" />
                    <asp:BoundField DataField="Total" HeaderText="Total" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="LoginName" HeaderText="User" />
                    <asp:TemplateField HeaderText="Print">
                        <HeaderStyle CssClass="grid-col-action" />
                        <ItemStyle CssClass="grid-col-action" />
                        <ItemTemplate>
                            <asp:HyperLink ID="lnkPrintInvoice" runat="server" CssClass="icon-action icon-action-print" Target="_blank" NavigateUrl='<%# "printSalesReturn.aspx?Id=" & Eval("InvoiceId") %>' ToolTip="Print return">
                                <svg viewBox="0 0 24 24" focusable="false" aria-hidden="true"><path d="M6 9V3h12v6h2a2 2 0 0 1 2 2v7h-4v3H8v-3H2v-7a2 2 0 0 1 2-2zm2-4v4h8V5zm8 14v-4H8v4zm2-8a1 1 0 1 0 0 2 1 1 0 0 0 0-2z"></path></svg>
                            </asp:HyperLink>
                        </ItemTemplate>
                    </asp:TemplateField>
                    <asp:TemplateField HeaderText="Edit">
                        <HeaderStyle CssClass="grid-col-action" />
                        <ItemStyle CssClass="grid-col-action" />
                        <ItemTemplate>
                            <asp:HyperLink ID="lnkEditInvoice" runat="server" CssClass="icon-action icon-action-edit" NavigateUrl='<%# "SalesReturnEntry.aspx?Id=" & Eval("InvoiceId") %>' ToolTip="Edit return">
                                <svg viewBox="0 0 24 24" focusable="false" aria-hidden="true"><path d="M3 17.25V21h3.75L17.81 9.94l-3.75-3.75zm14.71-9.04a1.003 1.003 0 0 0 0-1.42l-2.5-2.5a1.003 1.003 0 0 0-1.42 0l-1.96 1.96 3.75 3.75z"></path></svg>
                            </asp:HyperLink>
                        </ItemTemplate>
                    </asp:TemplateField>
                </Columns>
            </asp:GridView>
        </div>
    </article>
</asp:Content>
