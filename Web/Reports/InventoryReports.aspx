<%@ Page Title="Inventory Reports" Language="VB" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" MaintainScrollPositionOnPostBack="true" CodeBehind="InventoryReportsPage.aspx.vb" Inherits="Reports_InventoryReportsPage" %>

<asp:Content ID="InventoryTitle" ContentPlaceHolderID="TitleContent" runat="server">Inventory Reports</asp:Content>
<asp:Content ID="InventoryMain" ContentPlaceHolderID="MainContent" runat="server">
    <section class="panel-card history-shell">
        <div class="panel-card-header">
            <div>
                <span class="section-kicker">Reports</span>
                <h2>Inventory Reports</h2>
                <p>Stock movement, valuation, and reorder visibility in one place. Quantities are shown in base stock units only.</p>
            </div>
            <div class="security-actions report-print-actions">
                <a href="javascript:window.print();" class="button button-secondary button-inline">Print</a>
            </div>
        </div>
        <div class="transactions-filter-grid inventory-report-filter-grid">
            <div>
                <label for="txtSearch">Search</label>
                <div class="inline-search-action">
                    <asp:TextBox ID="txtSearch" runat="server" CssClass="text-input" placeholder="Product, code, or barcode"></asp:TextBox>
                    <asp:Button ID="btnSearch" runat="server" Text="Load" CssClass="button button-primary button-inline" />
                    <asp:Button ID="btnClear" runat="server" Text="Clear" CssClass="button button-secondary button-inline" CausesValidation="false" />
                </div>
            </div>
            <div><label for="ddlMode">Report mode</label><asp:DropDownList ID="ddlMode" runat="server" CssClass="text-input">
                    <asp:ListItem Text="All inventory" Value="all"></asp:ListItem>
                    <asp:ListItem Text="Reorder only" Value="reorder"></asp:ListItem>
                </asp:DropDownList></div>
        </div>
        <asp:Label ID="lblMessage" runat="server" CssClass="status-message"></asp:Label>
        <div class="history-grid-shell">
            <asp:GridView ID="gvInventory" runat="server" AutoGenerateColumns="false" CssClass="data-grid history-grid compact-grid" ShowFooter="true" GridLines="None">
                <Columns>
                    <asp:BoundField DataField="ProductCode" HeaderText="Code" />
                    <asp:BoundField DataField="Barcode" HeaderText="Barcode" />
                    <asp:BoundField DataField="ProductName" HeaderText="Product" />
                    <asp:BoundField DataField="UnitOfMeasure" HeaderText="Base UOM" />
                    <asp:BoundField DataField="GroupName" HeaderText="Group" />
                    <asp:BoundField DataField="CompanyName" HeaderText="Company" />
                    <asp:BoundField DataField="PurchaseQty" HeaderText="Purchased" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="SalesQty" HeaderText="Sold" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="BonusQty" HeaderText="Bonus Given" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="ReturnQty" HeaderText="Sale Return" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="PurchaseReturnQty" HeaderText="Purchase Return" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="DamageQty" HeaderText="Damage" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="TransferInQty" HeaderText="Transfer In" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="TransferOutQty" HeaderText="Transfer Out" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="OnHandQty" HeaderText="On Hand" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="PurchasePrice" HeaderText="Cost" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="SalePrice" HeaderText="Sale Price" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="StockValue" HeaderText="Stock Value" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="ReorderStatus" HeaderText="Status" />
                </Columns>
            </asp:GridView>
        </div>
    </section>
</asp:Content>
