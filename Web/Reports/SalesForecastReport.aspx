<%@ Page Title="Sales Forecast Report" Language="VB" AutoEventWireup="false" MasterPageFile="~/MasterPages/Site.master" CodeBehind="SalesForecastReportPage.aspx.vb" Inherits="Reports_SalesForecastReportPage" MaintainScrollPositionOnPostBack="true" %>
<asp:Content ID="SalesForecastTitle" ContentPlaceHolderID="TitleContent" runat="server">Sales Forecast Report</asp:Content>
<asp:Content ID="SalesForecastMain" ContentPlaceHolderID="MainContent" runat="server">
    <section class="panel-card history-shell">
        <div class="panel-card-header">
            <div>
                <span class="section-kicker">Reports</span>
                <h2>Sales Forecast Report</h2>
                <p>Project the next 12 months of sales using customer investment, historical sales trend, or both combined.</p>
            </div>
            <div class="security-actions report-print-actions"><a href="javascript:window.print();" class="button button-secondary button-inline">Print</a></div>
        </div>
        <asp:Label ID="lblMessage" runat="server" CssClass="status-message" />
        <div class="dashboard-kpi-strip report-kpi-strip">
            <article class="panel-card">
                <span class="panel-label">Forecast total</span>
                <strong class="metric-value"><asp:Literal ID="litForecastTotal" runat="server" /></strong>
                <span class="muted">Next 12 months forecast</span>
            </article>
            <article class="panel-card">
                <span class="panel-label">Avg monthly forecast</span>
                <strong class="metric-value"><asp:Literal ID="litAverageForecast" runat="server" /></strong>
                <span class="muted">Across forecast horizon</span>
            </article>
            <article class="panel-card">
                <span class="panel-label">Historical support</span>
                <strong class="metric-value"><asp:Literal ID="litHistoricalSupport" runat="server" /></strong>
                <span class="muted">Years contributing to trend</span>
            </article>
        </div>
        <div class="transactions-filter-grid">
            <div>
                <label for="ddlForecastCriteria">Forecast criteria</label>
                <asp:DropDownList ID="ddlForecastCriteria" runat="server" CssClass="text-input" AutoPostBack="true" />
            </div>
            <div>
                <label for="ddlIncludeHistorical">Include Historical Data</label>
                <asp:DropDownList ID="ddlIncludeHistorical" runat="server" CssClass="text-input" AutoPostBack="true" />
            </div>
            <div>
                <label for="ddlYearSelectionMode">Historical years</label>
                <asp:DropDownList ID="ddlYearSelectionMode" runat="server" CssClass="text-input" AutoPostBack="true" />
            </div>
            <div class="align-end filter-action-inline">
                <asp:Button ID="btnLoad" runat="server" Text="Load" CssClass="button button-primary button-inline" />
                <asp:Button ID="btnClear" runat="server" Text="Clear" CssClass="button button-secondary button-inline" CausesValidation="false" />
            </div>
        </div>
        <asp:Panel ID="pnlCustomers" runat="server" CssClass="panel-card" Visible="false">
            <div class="panel-card-header compact-panel-header">
                <div>
                    <h3>Selected Customers</h3>
                    <p>Pick one or more customers to build the forecast for the selected customer group.</p>
                </div>
            </div>
            <asp:CheckBoxList ID="cblCustomers" runat="server" CssClass="compact-checkbox-list" RepeatColumns="3" />
        </asp:Panel>
        <asp:Panel ID="pnlYears" runat="server" CssClass="panel-card" Visible="false">
            <div class="panel-card-header compact-panel-header">
                <div>
                    <h3>Historical Years</h3>
                    <p>Select the sales years to include in the trend calculation.</p>
                </div>
            </div>
            <asp:CheckBoxList ID="cblYears" runat="server" CssClass="compact-checkbox-list" RepeatColumns="6" />
        </asp:Panel>
        <div class="history-grid-shell">
            <asp:GridView ID="gvForecast" runat="server" AutoGenerateColumns="false" CssClass="data-grid history-grid compact-grid" GridLines="None" ShowFooter="true" EmptyDataText="No forecast data available for the selected criteria.">
                <Columns>
                    <asp:BoundField DataField="MonthLabel" HeaderText="Month" />
                    <asp:BoundField DataField="ForecastSaleAmount" HeaderText="Forecast Sale Amount" DataFormatString="{0:N2}" />
                </Columns>
            </asp:GridView>
        </div>
    </section>
</asp:Content>
