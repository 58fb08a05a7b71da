<%@ Page Title="Inventory Movement Report"
    Language="VB"
    AutoEventWireup="false"
    MasterPageFile="~/MasterPages/Site.master"
    CodeBehind="inventorymovementreport.aspx.vb"
    Inherits="Reports_InventoryMovementReportPage"
    MaintainScrollPositionOnPostBack="true" %>

<asp:Content ID="InventoryMovementTitle" ContentPlaceHolderID="TitleContent" runat="server">Inventory Movement Report</asp:Content>
<asp:Content ID="InventoryMovementMain" ContentPlaceHolderID="MainContent" runat="server">
    <section class="panel-card history-shell">
        <div class="panel-card-header">
            <div>
                <span class="section-kicker">Reports</span>
                <h2>Inventory Movement Report</h2>
                <p>Review opening, stock in, stock out, sold, adjusted, and closing stock by product. Quantities are shown in base stock units only.</p>
            </div>
            <div class="security-actions report-print-actions">
                <a href="javascript:window.print();" class="button button-secondary button-inline">Print</a>
            </div>
        </div>
        <div class="transactions-filter-grid">
            <div><label for="txtFromDate">From date</label><asp:TextBox ID="txtFromDate" runat="server" TextMode="Date" CssClass="text-input" /></div>
            <div><label for="txtToDate">To date</label><asp:TextBox ID="txtToDate" runat="server" TextMode="Date" CssClass="text-input" /></div>
            <div><label for="ddlCategory">Category</label><asp:DropDownList ID="ddlCategory" runat="server" CssClass="text-input" /></div>
            <div class="report-search-cell"><label for="txtSearch">Search</label><asp:TextBox ID="txtSearch" runat="server" CssClass="text-input" placeholder="Product, barcode, or category" /></div>
            <div class="align-end filter-action-inline">
                <asp:Button ID="btnLoad" runat="server" Text="Load" CssClass="button button-primary button-inline" />
                <asp:Button ID="btnClear" runat="server" Text="Clear" CssClass="button button-secondary button-inline" CausesValidation="false" />
            </div>
        </div>
        <asp:Label ID="lblMessage" runat="server" CssClass="status-message" />
        <div class="history-grid-shell">
            <asp:GridView ID="gvMovement" runat="server" AutoGenerateColumns="false" CssClass="data-grid history-grid compact-grid" ShowFooter="true" GridLines="None">
                <Columns>
                    <asp:BoundField DataField="ProductName" HeaderText="Product" />
                    <asp:BoundField DataField="Barcode" HeaderText="Barcode" />
                    <asp:BoundField DataField="UnitOfMeasure" HeaderText="Base UOM" />
                    <asp:BoundField DataField="GroupName" HeaderText="Category" />
                    <asp:BoundField DataField="OpeningStockQty" HeaderText="Opening" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="StockInQty" HeaderText="Stock in" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="StockOutQty" HeaderText="Stock out" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="SoldQty" HeaderText="Sold" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="BonusQty" HeaderText="Bonus Given" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="AdjustedQty" HeaderText="Adjusted" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="ClosingStockQty" HeaderText="Closing" DataFormatString="{0:N2}" />
                </Columns>
            </asp:GridView>
        </div>
    </section>
</asp:Content>
