<%@ Page Title="Slow Moving Stock Report" Language="vb" AutoEventWireup="false" MasterPageFile="~/MasterPages/Site.master" CodeBehind="SlowMovingStockPage.aspx.vb" Inherits="Reports_SlowMovingStockPage" MaintainScrollPositionOnPostBack="true" %>
<asp:Content ID="SlowStockTitle" ContentPlaceHolderID="TitleContent" runat="server">Slow Moving Stock Report</asp:Content>
<asp:Content ID="SlowStockMain" ContentPlaceHolderID="MainContent" runat="server">
    <section class="panel-card history-shell">
        <div class="panel-card-header">
            <div>
                <span class="section-kicker">Reports</span>
                <h2>Slow Moving / Dead Stock Report</h2>
                <p>Highlight items with stock on hand but low or zero sales in the selected period. Quantities are shown in base stock units only.</p>
            </div>
            <div class="security-actions report-print-actions">
                <a href="javascript:window.print();" class="button button-secondary button-inline">Print</a>
            </div>
        </div>
        <div class="transactions-filter-grid">
            <div><label for="txtFromDate">From date</label><asp:TextBox ID="txtFromDate" runat="server" TextMode="Date" CssClass="text-input" /></div>
            <div><label for="txtToDate">To date</label><asp:TextBox ID="txtToDate" runat="server" TextMode="Date" CssClass="text-input" /></div>
            <div><label for="ddlCategory">Category</label><asp:DropDownList ID="ddlCategory" runat="server" CssClass="text-input" /></div>
            <div><label for="txtThreshold">Slow qty limit</label><asp:TextBox ID="txtThreshold" runat="server" CssClass="text-input" Text="5" /></div>
            <div class="report-search-cell"><label for="txtSearch">Search</label><asp:TextBox ID="txtSearch" runat="server" CssClass="text-input" placeholder="Product, code, or barcode" /></div>
            <div class="checkbox-inline-cell">
                <label>&nbsp;</label>
                <asp:CheckBox ID="chkDeadOnly" runat="server" Text="Dead stock only" />
            </div>
            <div class="align-end filter-action-inline">
                <asp:Button ID="btnLoad" runat="server" Text="Load" CssClass="button button-primary button-inline" />
                <asp:Button ID="btnClear" runat="server" Text="Clear" CssClass="button button-secondary button-inline" CausesValidation="false" />
            </div>
        </div>
        <asp:Label ID="lblMessage" runat="server" CssClass="status-message" />
        <div class="history-grid-shell">
            <asp:GridView ID="gvSlowStock" runat="server" AutoGenerateColumns="false" CssClass="data-grid history-grid compact-grid" ShowFooter="true" GridLines="None">
                <Columns>
                    <asp:BoundField DataField="ProductName" HeaderText="Product" />
                    <asp:BoundField DataField="Barcode" HeaderText="Barcode" />
                    <asp:BoundField DataField="UnitOfMeasure" HeaderText="Base UOM" />
                    <asp:BoundField DataField="GroupName" HeaderText="Category" />
                    <asp:BoundField DataField="OnHandQty" HeaderText="On hand" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="SoldQty" HeaderText="Sold qty" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="LastSoldDate" HeaderText="Last sold" DataFormatString="{0:dd-MMM-yyyy}" />
                    <asp:BoundField DataField="DaysSinceLastSale" HeaderText="Days idle" />
                    <asp:BoundField DataField="StockValue" HeaderText="Stock value" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="StockStatus" HeaderText="Status" />
                </Columns>
            </asp:GridView>
        </div>
    </section>
</asp:Content>
