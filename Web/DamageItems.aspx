<%@ Page Title="Damage Items" Language="VB" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" CodeBehind="DamageItemsPage.aspx.vb" Inherits="DamageItemsPage" MaintainScrollPositionOnPostBack="true" %>
<asp:Content ID="DamageTitleContent" ContentPlaceHolderID="TitleContent" runat="server">Damage Items</asp:Content>
<asp:Content ID="DamageMainContent" ContentPlaceHolderID="MainContent" runat="server">
    <section class="panel-card history-shell">
        <div class="panel-card-header">
            <div>
                <span class="section-kicker">Inventory</span>
                <h2>Damage Items</h2>
                <p>Track damaged stock write-offs with audit visibility and branch date controls.</p>
            </div>
            <div class="security-actions payment-voucher-actions">
                <asp:HyperLink ID="lnkNewDamage" runat="server" CssClass="button button-primary button-inline" NavigateUrl="~/DamageItemEntry.aspx">New Damage Entry</asp:HyperLink>
            </div>
        </div>

        <div class="transactions-filter-grid">
            <div>
                <label for="txtFromDate">From date</label>
                <asp:TextBox ID="txtFromDate" runat="server" CssClass="text-input" TextMode="Date" />
            </div>
            <div>
                <label for="txtToDate">To date</label>
                <asp:TextBox ID="txtToDate" runat="server" CssClass="text-input" TextMode="Date" />
            </div>
            <div>
                <label for="txtKeyword">Search</label>
                <asp:TextBox ID="txtKeyword" runat="server" CssClass="text-input" placeholder="Damage no, remarks, user" />
            </div>
            <div class="align-end">
                <asp:Button ID="btnSearch" runat="server" Text="Search" CssClass="button button-primary button-inline" />
            </div>
        </div>

        <asp:Label ID="lblDamageMessage" runat="server" CssClass="status-message" />

        <div class="history-grid-shell">
            <asp:GridView ID="gvDamageItems" runat="server" AutoGenerateColumns="false" CssClass="data-grid history-grid" GridLines="None" EmptyDataText="No damage entries found for the selected criteria." ShowFooter="true">
                <Columns>
                    <asp:BoundField DataField="SerialId" HeaderText="Damage #" />
                    <asp:BoundField DataField="EntryDate" HeaderText="Date" DataFormatString="{0:MM/dd/yyyy}" />
                    <asp:BoundField DataField="Remarks" HeaderText="Remarks" />
                    <asp:BoundField DataField="TotalAmount" HeaderText="Amount" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="LoginName" HeaderText="Created By" />
                    <asp:TemplateField HeaderText="Edit">
                        <HeaderStyle CssClass="grid-col-action master-action-header" />
                        <ItemStyle CssClass="grid-col-action" />
                        <ItemTemplate>
                            <asp:HyperLink ID="lnkEditDamage" runat="server" CssClass="icon-action icon-action-edit" ToolTip="Edit damage entry" NavigateUrl='<%# "~/DamageItemEntry.aspx?Id=" & Convert.ToString(Eval("DamageId"), System.Globalization.CultureInfo.InvariantCulture) %>'>
                                <svg viewBox="0 0 24 24" focusable="false" aria-hidden="true"><path d="M3 17.25V21h3.75L17.81 9.94l-3.75-3.75L3 17.25zm2.92 2.33H5v-.92l8.06-8.06.92.92L5.92 19.58zM20.71 7.04a1.003 1.003 0 0 0 0-1.42L18.37 3.29a1.003 1.003 0 0 0-1.42 0l-1.83 1.83 3.75 3.75 1.84-1.83z"></path></svg>
                            </asp:HyperLink>
                        </ItemTemplate>
                    </asp:TemplateField>
                </Columns>
            </asp:GridView>
        </div>
    </section>
</asp:Content>
