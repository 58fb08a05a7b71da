<%@ Page Language="VB" AutoEventWireup="false" CodeFile="ProfitabilityReport.aspx.vb" Inherits="Reports_ProfitabilityReportPage" MasterPageFile="~/MasterPages/Site.master" Title="Profitability Report" ResponseEncoding="utf-8" ValidateRequest="false" %>

<asp:Content ID="ProfitabilityReportTitle" ContentPlaceHolderID="TitleContent" runat="server">Profitability Report</asp:Content>
<asp:Content ID="ProfitabilityReportMain" ContentPlaceHolderID="MainContent" runat="server">
    <section class="screen-header">
        <div class="screen-header-copy">
            <span class="section-kicker">Reports</span>
            <h2>Profitability Report</h2>
            <p>Measure sales, cost, and profit in the current beverage store catalog.</p>
        </div>
        <a class="secondary-button" href="<%= ResolveUrl("~/Reports/Index.aspx") %>">Back to reports</a>
    </section>
    <section class="panel-card">
        <div class="panel-card-header">
            <div>
                <span class="section-kicker">Filters</span>
                <h3>Find the period and report scope</h3>
                <p>Choose the report date range and how you want results grouped.</p>
            </div>
        </div>
        <div class="field-grid three-columns">
            <div class="field-group">
                <label for="txtFromDate">From Date</label>
                <asp:TextBox ID="txtFromDate" runat="server" TextMode="Date" CssClass="text-input field-control txt-from-date" />
            </div>
            <div class="field-group">
                <label for="txtToDate">To Date</label>
                <asp:TextBox ID="txtToDate" runat="server" TextMode="Date" CssClass="text-input field-control txt-to-date" />
            </div>
            <div class="field-group">
                <label for="ddlGroupBy">Group By</label>
                <asp:DropDownList ID="ddlGroupBy" runat="server" CssClass="select-input field-control ddl-group-by" />
            </div>
            <div class="field-group">
                <label for="ddlCategory">Product Type</label>
                <asp:DropDownList ID="ddlCategory" runat="server" CssClass="select-input field-control ddl-category" />
            </div>
            <div class="field-group field-span-two">
                <label for="txtSearch">Search</label>
                <asp:TextBox ID="txtSearch" runat="server" CssClass="text-input field-control txt-search" Placeholder="Search invoice or product" />
            </div>
        </div>
        <div class="action-row compact-action-row">
            <asp:Button ID="btnLoad" runat="server" Text="Load Report" CssClass="primary-button btn-load" />
            <asp:Button ID="btnClear" runat="server" Text="Clear" CssClass="secondary-button btn-clear" CausesValidation="false" UseSubmitBehavior="false" />
        </div>
        <asp:Label ID="lblMessage" runat="server" CssClass="status-message warning-message lbl-message" EnableViewState="false" />
    </section>
    <section class="panel-card">
        <asp:GridView ID="gvProfitability" runat="server" AutoGenerateColumns="false" CssClass="data-grid profitability-grid gv-profitability" ShowFooter="true" AllowPaging="true" PageSize="20" EmptyDataText="No profitability data found for the selected filters.">
            <Columns>
                <asp:BoundField DataField="GroupLabel" HeaderText="Invoice / Product / Category" />
                <asp:BoundField DataField="InvoiceCount" HeaderText="Invoices" DataFormatString="{0:N0}" ItemStyle-HorizontalAlign="Right" HeaderStyle-HorizontalAlign="Right" ItemStyle-Width="120px" FooterStyle-HorizontalAlign="Right" />
                <asp:BoundField DataField="RevenueAmount" HeaderText="Revenue" DataFormatString="{0:N2}" ItemStyle-HorizontalAlign="Right" HeaderStyle-HorizontalAlign="Right" ItemStyle-Width="140px" FooterStyle-HorizontalAlign="Right" />
                <asp:BoundField DataField="CostAmount" HeaderText="Cost" DataFormatString="{0:N2}" ItemStyle-HorizontalAlign="Right" HeaderStyle-HorizontalAlign="Right" ItemStyle-Width="140px" FooterStyle-HorizontalAlign="Right" />
                <asp:BoundField DataField="ProfitAmount" HeaderText="Profit" DataFormatString="{0:N2}" ItemStyle-HorizontalAlign="Right" HeaderStyle-HorizontalAlign="Right" ItemStyle-Width="140px" FooterStyle-HorizontalAlign="Right" />
                <asp:BoundField DataField="ProfitMargin" HeaderText="Margin %" DataFormatString="{0:N2}" ItemStyle-HorizontalAlign="Right" HeaderStyle-HorizontalAlign="Right" ItemStyle-Width="110px" FooterStyle-HorizontalAlign="Right" />
            </Columns>
            <PagerStyle CssClass="grid-pager" HorizontalAlign="Center" />
        </asp:GridView>
    </section>
</asp:Content>
