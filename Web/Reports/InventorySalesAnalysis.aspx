<%@ Page Title="Inventory Sales Analysis" Language="VB" MasterPageFile="~/MasterPages/Site.master" MaintainScrollPositionOnPostBack="true" AutoEventWireup="false" CodeBehind="InventorySalesAnalysisPage.aspx.vb" Inherits="Reports_InventorySalesAnalysisPage" %>
<asp:Content ID="InventorySalesAnalysisTitle" ContentPlaceHolderID="TitleContent" runat="server">Inventory Sales Analysis</asp:Content>
<asp:Content ID="InventorySalesAnalysisMain" ContentPlaceHolderID="MainContent" runat="server">
    <section class="panel-card history-shell">
        <div class="panel-card-header">
            <div>
                <span class="section-kicker">Reports</span>
                <h2>Inventory Sales Analysis</h2>
                <p>Compare opening stock, purchase flow, net sales, bonus given, and closing values in one analytical inventory view.</p>
            </div>
            <div class="security-actions report-print-actions">
                <a href="javascript:window.print();" class="button button-secondary button-inline">Print</a>
            </div>
        </div>
        <div class="transactions-filter-grid">
            <div><label for="txtFromDate">From date</label><asp:TextBox ID="txtFromDate" runat="server" TextMode="Date" CssClass="text-input"></asp:TextBox></div>
            <div><label for="txtToDate">To date</label><asp:TextBox ID="txtToDate" runat="server" TextMode="Date" CssClass="text-input"></asp:TextBox></div>
            <div><label for="ddlCategory">Category</label><asp:DropDownList ID="ddlCategory" runat="server" CssClass="text-input"></asp:DropDownList></div>
            <div class="report-search-cell"><label for="txtSearch">Search</label><asp:TextBox ID="txtSearch" runat="server" CssClass="text-input" placeholder="Product or barcode"></asp:TextBox></div>
            <div class="align-end filter-action-inline">
                <asp:Button ID="btnLoad" runat="server" Text="Load" CssClass="button button-primary button-inline" />
                <asp:Button ID="btnClear" runat="server" Text="Clear" CssClass="button button-secondary button-inline" CausesValidation="false" />
            </div>
        </div>
        <asp:Label ID="lblMessage" runat="server" CssClass="status-message" />
        <div class="history-grid-shell">
            <asp:GridView ID="gvAnalysis" runat="server" AutoGenerateColumns="False" CssClass="data-grid history-grid compact-grid" ShowFooter="True" GridLines="None">
                <Columns>
                    <asp:TemplateField HeaderText="#">
                        <ItemTemplate><%# Container.DataItemIndex + 1 %></ItemTemplate>
                    </asp:TemplateField>
                    <asp:BoundField DataField="ProductName" HeaderText="Product" />
                    <asp:BoundField DataField="Barcode" HeaderText="Barcode" />
                    <asp:BoundField DataField="UnitOfMeasure" HeaderText="Base UOM" />
                    <asp:BoundField DataField="SalePrice" HeaderText="Sale Price" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="OpeningQty" HeaderText="Opening" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="PurchaseQty" HeaderText="Purchase" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="PurchaseReturnQty" HeaderText="Purchase Return" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="GoodsAvailableQty" HeaderText="Available" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="SaleQty" HeaderText="Sale Qty" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="SaleReturnQty" HeaderText="Sale Return" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="NetSaleQty" HeaderText="Net Sale Qty" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="BonusQty" HeaderText="Bonus Qty" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="NetSaleValue" HeaderText="Net Sale Value" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="TodaySaleValue" HeaderText="Today Sale" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="ClosingQty" HeaderText="Closing Qty" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="ClosingQtyCostValue" HeaderText="Closing Cost Value" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="ClosingQtySaleValue" HeaderText="Closing Sale Value" DataFormatString="{0:N2}" />
                </Columns>
            </asp:GridView>
        </div>
    </section>
</asp:Content>
