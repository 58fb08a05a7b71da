<%@ Page Language="VB" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" CodeBehind="InventoryTransfers.aspx.vb" Inherits="InventoryTransfersPage" ValidateRequest="true" MaintainScrollPositionOnPostBack="true" %>

<asp:Content ID="TitleContent" ContentPlaceHolderID="TitleContent" runat="server">Inventory Transfers</asp:Content>
<asp:Content ID="MainContent" ContentPlaceHolderID="MainContent" runat="server">
    <article class="panel-card purchase-report-card">
        <div class="module-header purchase-report-header">
            <div><span class="eyebrow">Inventory</span><h2>Inventory Transfers</h2></div>
            <a href="InventoryTransferEntry.aspx" class="button button-primary button-inline">New transfer</a>
        </div>
        <asp:Label ID="lblHistoryMessage" runat="server" CssClass="status-message"></asp:Label>
        <div class="transactions-filter-grid report-filter-grid">
            <div><label for="txtFromDate">From date</label><asp:TextBox ID="txtFromDate" runat="server" CssClass="text-input" TextMode="Date"></asp:TextBox></div>
            <div><label for="txtToDate">To date</label><asp:TextBox ID="txtToDate" runat="server" CssClass="text-input" TextMode="Date"></asp:TextBox></div>
            <div class="report-search-cell">
                <label for="txtSearch">Search</label>
                <div class="inline-search-action">
                    <asp:TextBox ID="txtSearch" runat="server" CssClass="text-input" MaxLength="200" placeholder="Transfer #, branch, or remarks"></asp:TextBox>
                    <asp:Button ID="btnApplyFilters" runat="server" Text="Search" CssClass="button button-primary button-inline" />
                </div>
            </div>
        </div>
        <div class="grid-shell purchase-report-grid-shell security-grid-shell">
            <asp:GridView ID="gvTransfers" runat="server" AutoGenerateColumns="false" CssClass="data-grid sales-history-grid compact-grid" GridLines="None" DataKeyNames="TransferId" ShowFooter="true">
                <Columns>
                    <asp:BoundField DataField="SerialId" HeaderText="Transfer #" />
                    <asp:BoundField DataField="TransferDate" HeaderText="Date" DataFormatString="{0:dd-MMM-yyyy}" />
                    <asp:BoundField DataField="FromBranchName" HeaderText="From" />
                    <asp:BoundField DataField="ToBranchName" HeaderText="To" />
                    <asp:BoundField DataField="TotalAmount" HeaderText="Total" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="LoginName" HeaderText="User" />
                    <asp:TemplateField HeaderText="Edit">
                        <ItemTemplate><asp:HyperLink ID="lnkEditTransfer" runat="server" CssClass="icon-action icon-action-edit" NavigateUrl='<%# "InventoryTransferEntry.aspx?Id=" & Eval("TransferId") %>' ToolTip="Edit transfer"><svg viewBox="0 0 24 24" focusable="false" aria-hidden="true"><path d="M3 17.25V21h3.75L17.81 9.94l-3.75-3.75zm14.71-9.04a1.003 1.003 0 0 0 0-1.42l-2.5-2.5a1.003 1.003 0 0 0-1.42 0l-1.96 1.96 3.75 3.75z"></path></svg></asp:HyperLink></ItemTemplate>
                        <HeaderStyle CssClass="grid-col-action" /><ItemStyle CssClass="grid-col-action" />
                    </asp:TemplateField>
                    <asp:TemplateField HeaderText="Print">
                        <ItemTemplate><asp:HyperLink ID="lnkPrintTransfer" runat="server" CssClass="icon-action icon-action-print" NavigateUrl='<%# "printInventoryTransfer.aspx?Id=" & Eval("TransferId") %>' Target="_blank" ToolTip="Print transfer"><svg viewBox="0 0 24 24" focusable="false" aria-hidden="true"><path d="M6 9V3h12v6h2a2 2 0 0 1 2 2v7h-4v3H8v-3H2v-7a2 2 0 0 1 2-2zm2-4v4h8V5zm8 14v-4H8v4zm2-8a1 1 0 1 0 0 2 1 1 0 0 0 0-2z"></path></svg></asp:HyperLink></ItemTemplate>
                        <HeaderStyle CssClass="grid-col-action" /><ItemStyle CssClass="grid-col-action" />
                    </asp:TemplateField>
                </Columns>
            </asp:GridView>
        </div>
    </article>
</asp:Content>
