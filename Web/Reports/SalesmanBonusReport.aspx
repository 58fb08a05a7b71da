<%@ Page Title="Salesman Performance Report" Language="VB" MasterPageFile="~/MasterPages/Site.master"
    AutoEventWireup="false" MaintainScrollPositionOnPostBack="true" CodeBehind="Salesman_Bonus_Report.aspx.vb" Inherits="Reports_SalesmanBonusReportPage" %>
<asp:Content ID="SalesmanBonusTitle" ContentPlaceHolderID="TitleContent" runat="server">Salesman Performance Report</asp:Content>
<asp:Content ID="SalesmanBonusMain" ContentPlaceHolderID="MainContent" runat="server">
    <section class="panel-card history-shell">
        <div class="panel-card-header">
            <div>
                <span class="section-kicker">Reports</span>
                <h2>Salesman Performance Report</h2>
                <p>Track total sales, returns, targets, and bonus by salesman for the selected bonus period.</p>
            </div>
            <div class="security-actions report-print-actions"><a href="javascript:window.print();" class="button button-secondary button-inline">Print</a></div>
        </div>
        <asp:Label ID="lblMessage" runat="server" CssClass="status-message" />
        <div class="transactions-filter-grid">
            <div><label for="ddlPeriodType">Period type</label><asp:DropDownList ID="ddlPeriodType" runat="server" CssClass="text-input" /></div>
            <div><label for="txtFromDate">From date</label><asp:TextBox ID="txtFromDate" runat="server" TextMode="Date" CssClass="text-input" /></div>
            <div><label for="txtToDate">To date</label><asp:TextBox ID="txtToDate" runat="server" TextMode="Date" CssClass="text-input" /></div>
            <div><label for="ddlSalesPerson">Salesman</label><asp:DropDownList ID="ddlSalesPerson" runat="server" CssClass="text-input" /></div>
            <div class="align-end filter-action-inline"><asp:Button ID="btnLoad" runat="server" Text="Load" CssClass="button button-primary button-inline" /></div>
        </div>
        <div class="history-grid-shell">
            <asp:GridView ID="gvPerformance" runat="server" AutoGenerateColumns="false" CssClass="data-grid history-grid compact-grid" GridLines="None" ShowFooter="true" EmptyDataText="Run bonus calculation first for this period.">
                <Columns>
                    <asp:BoundField DataField="SalesPersonName" HeaderText="Salesman" />
                    <asp:BoundField DataField="TotalSales" HeaderText="Total Sales" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="TotalInvoices" HeaderText="Invoices" />
                    <asp:BoundField DataField="ReturnsAmount" HeaderText="Returns" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="AdjustedSales" HeaderText="Adjusted Sales" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="TargetAmount" HeaderText="Target" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="AchievedPercent" HeaderText="Achieved %" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="AppliedRule" HeaderText="Applied Rule" />
                    <asp:BoundField DataField="GrossBonus" HeaderText="Gross Bonus" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="ReturnDeduction" HeaderText="Return Deduction" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="NetBonus" HeaderText="Net Bonus" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="PaidAmount" HeaderText="Paid" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="PendingAmount" HeaderText="Pending" DataFormatString="{0:N2}" />
                    <asp:TemplateField HeaderText="Voucher" HeaderStyle-CssClass="grid-col-action" ItemStyle-CssClass="grid-col-action">
                        <ItemTemplate>
                            <asp:HyperLink ID="lnkPostBonusVoucher" runat="server" CssClass="icon-action icon-action-add" ToolTip="Post bonus voucher"
                                NavigateUrl='<%# "~/BonusVoucher.aspx?period=" & Server.UrlEncode(ddlPeriodType.SelectedValue) & "&from=" & Server.UrlEncode(txtFromDate.Text) & "&to=" & Server.UrlEncode(txtToDate.Text) & "&salesPersonId=" & Eval("SalesPersonId") %>'>
                                <svg viewBox="0 0 24 24"><path d="M19 13h-6v6h-2v-6H5v-2h6V5h2v6h6z"></path></svg>
                            </asp:HyperLink>
                        </ItemTemplate>
                    </asp:TemplateField>
                </Columns>
            </asp:GridView>
        </div>
    </section>
</asp:Content>
