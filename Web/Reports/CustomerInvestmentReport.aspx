<%@ Page Title="Customer Investment Report" Language="VB" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" CodeBehind="CustomerInvestmentReportPage.aspx.vb" Inherits="Reports_CustomerInvestmentReportPage" MaintainScrollPositionOnPostback="true" %>

<asp:Content ID="CustomerInvestmentReportTitle" ContentPlaceHolderID="TitleContent" runat="server">Customer Investment Report</asp:Content>

<asp:Content ID="CustomerInvestmentReportMain" ContentPlaceHolderID="MainContent" runat="server">
    <section class="panel-card history-shell">
        <div class="panel-card-header">
            <div>
                <span class="section-kicker">Reports</span>
                <h2>Customer Investment Report</h2>
                <p>Compare customer investment support against achieved sales, benchmark target, and monthly performance.</p>
            </div>
            <div class="security-actions report-print-actions"><a href="javascript:window.print();" class="button button-secondary button-inline">Print</a></div>
        </div>
        <asp:Label ID="lblMessage" runat="server" CssClass="status-message" />
        <div class="dashboard-kpi-strip report-kpi-strip">
            <article class="panel-card">
                <span class="panel-label">Invested customers</span>
                <strong class="metric-value"><asp:Literal ID="litCustomerCount" runat="server" /></strong>
                <span class="muted">Customers in selected range</span>
            </article>
            <article class="panel-card">
                <span class="panel-label">Total investment</span>
                <strong class="metric-value"><asp:Literal ID="litTotalInvestment" runat="server" /></strong>
                <span class="muted">Combined invested amount</span>
            </article>
            <article class="panel-card">
                <span class="panel-label">Total sales</span>
                <strong class="metric-value"><asp:Literal ID="litTotalSales" runat="server" /></strong>
                <span class="muted">Sales after investment</span>
            </article>
            <article class="panel-card">
                <span class="panel-label">Average ratio</span>
                <strong class="metric-value"><asp:Literal ID="litAverageRatio" runat="server" /></strong>
                <span class="muted">Sales to investment multiple</span>
            </article>
        </div>
        <div class="transactions-filter-grid">
            <div><label for="txtFromDate">From date</label><asp:TextBox ID="txtFromDate" runat="server" TextMode="Date" CssClass="text-input" /></div>
            <div><label for="txtToDate">To date</label><asp:TextBox ID="txtToDate" runat="server" TextMode="Date" CssClass="text-input" /></div>
            <div><label for="ddlCustomer">Customer</label><asp:DropDownList ID="ddlCustomer" runat="server" CssClass="text-input" /></div>
            <div><label for="ddlInvestmentType">Investment type</label><asp:DropDownList ID="ddlInvestmentType" runat="server" CssClass="text-input" /></div>
            <div><label for="ddlBenchmark">Benchmark</label><asp:DropDownList ID="ddlBenchmark" runat="server" CssClass="text-input" /></div>
            <div class="align-end filter-action-inline">
                <asp:Button ID="btnLoad" runat="server" Text="Load" CssClass="button button-primary button-inline" />
                <asp:Button ID="btnClear" runat="server" Text="Clear" CssClass="button button-secondary button-inline" CausesValidation="false" />
            </div>
        </div>
        <div class="history-grid-shell">
            <asp:GridView ID="gvAnalysis" runat="server" AutoGenerateColumns="false" CssClass="data-grid history-grid compact-grid" GridLines="None" ShowFooter="true" EmptyDataText="No customer investment analysis found.">
                <Columns>
                    <asp:BoundField DataField="CustomerName" HeaderText="Customer" />
                    <asp:BoundField DataField="BenchmarkName" HeaderText="Benchmark" />
                    <asp:BoundField DataField="TotalInvestment" HeaderText="Investment" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="TotalSales" HeaderText="Sales" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="SalesToInvestmentRatio" HeaderText="Ratio" DataFormatString="{0:N2}x" />
                    <asp:BoundField DataField="NetReturnValue" HeaderText="Net Return" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="MonthlyTargetSalesAmount" HeaderText="Monthly Target Sale" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="AverageMonthlySalesAfterInvestment" HeaderText="Avg Monthly Sales" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="TargetVsActualSalesPercentage" HeaderText="Target vs Actual %" DataFormatString="{0:N2}%" />
                    <asp:BoundField DataField="PerformanceStatus" HeaderText="Status" />
                </Columns>
            </asp:GridView>
        </div>
    </section>
</asp:Content>
