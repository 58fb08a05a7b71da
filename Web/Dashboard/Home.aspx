<%@ Page Language="VB" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" CodeBehind="Home.aspx.vb" Inherits="Dashboard_Home" %>

<asp:Content ID="TitleContent" ContentPlaceHolderID="TitleContent" runat="server">
    Dashboard
</asp:Content>

<asp:Content ID="MainContent" ContentPlaceHolderID="MainContent" runat="server">
    <asp:Label ID="lblDashboardMessage" runat="server" CssClass="status-message"></asp:Label>
    <section class="hero-banner dashboard-hero">
        <div class="dashboard-trend-copy">
            <span class="eyebrow">Dashboard</span>
            <h2>Weekly sales trend</h2>
            <p>Sales and return movement for the last 7 days.</p>
            <span class="analytics-period-chip"><asp:Literal ID="litWeeklyTrendPeriod" runat="server" /></span>
        </div>
        <div class="dashboard-trend-card">
            <asp:Repeater ID="rptWeeklyTrend" runat="server">
                <HeaderTemplate><div class="analytics-trend-list"></HeaderTemplate>
                <ItemTemplate>
                    <div class="analytics-trend-item">
                        <strong><%#: Eval("Label") %></strong>
                        <div class="analytics-trend-bars">
                            <div class="analytics-trend-row">
                                <span class="analytics-trend-label">Sales</span>
                                <div class="analytics-bar-track">
                                    <span class="analytics-bar-fill analytics-bar-fill-sales" style='<%# "width:" & Convert.ToDecimal(Eval("SalesWidthPercent"), Globalization.CultureInfo.InvariantCulture).ToString("0.##", Globalization.CultureInfo.InvariantCulture) & "%;" %>'></span>
                                </div>
                                <span class="analytics-trend-value"><%#: Eval("SalesValue") %></span>
                            </div>
                            <div class="analytics-trend-row">
                                <span class="analytics-trend-label">Returns</span>
                                <div class="analytics-bar-track">
                                    <span class="analytics-bar-fill analytics-bar-fill-returns" style='<%# "width:" & Convert.ToDecimal(Eval("ReturnWidthPercent"), Globalization.CultureInfo.InvariantCulture).ToString("0.##", Globalization.CultureInfo.InvariantCulture) & "%;" %>'></span>
                                </div>
                                <span class="analytics-trend-value"><%#: Eval("ReturnValue") %></span>
                            </div>
                        </div>
                    </div>
                </ItemTemplate>
                <FooterTemplate></div></FooterTemplate>
            </asp:Repeater>
        </div>
        <div class="stat-stack">
            <article class="stat-card accent-blue">
                <span>Today's sales</span>
                <strong><asp:Literal ID="litTotalSales" runat="server" /></strong>
                <small><asp:Literal ID="litSalesCount" runat="server" /></small>
            </article>
            <article class="stat-card accent-gold">
                <span>Today's returns</span>
                <strong><asp:Literal ID="litTotalReturns" runat="server" /></strong>
                <small><asp:Literal ID="litReturnCount" runat="server" /></small>
            </article>
            <article ID="pnlNetSalesCard" runat="server" class="stat-card accent-teal">
                <span>Net sales</span>
                <strong><asp:Literal ID="litNetSales" runat="server" /></strong>
                <small>Sales less returns for today</small>
            </article>
            <article ID="pnlPurchasesCard" runat="server" class="stat-card accent-green">
                <span>Today's purchases</span>
                <strong><asp:Literal ID="litTotalPurchases" runat="server" /></strong>
                <small><asp:Literal ID="litPurchaseCount" runat="server" /></small>
            </article>
        </div>
    </section>

    <section class="dashboard-grid">
        <article class="panel-card dashboard-actions-card">
            <div class="module-header">
                <div>
                    <span class="eyebrow">Quick actions</span>
                    <h3>Daily operations</h3>
                </div>
            </div>
            <div class="dashboard-action-grid">
                <asp:HyperLink ID="lnkNewSale" runat="server" NavigateUrl="~/SalesInvoiceEntry.aspx" CssClass="dashboard-action-link" Visible="false">
                    <strong>New sale</strong>
                    <span>Create and print a sales invoice.</span>
                </asp:HyperLink>
                <asp:HyperLink ID="lnkNewPurchase" runat="server" NavigateUrl="~/PurchaseInvoiceEntry.aspx" CssClass="dashboard-action-link" Visible="false">
                    <strong>New purchase</strong>
                    <span>Record stock intake with batch and expiry.</span>
                </asp:HyperLink>
                <asp:HyperLink ID="lnkSalesReturn" runat="server" NavigateUrl="~/SalesReturnEntry.aspx" CssClass="dashboard-action-link" Visible="false">
                    <strong>Sales return</strong>
                    <span>Capture returned items and issue return paperwork.</span>
                </asp:HyperLink>
                <asp:HyperLink ID="lnkTransactions" runat="server" NavigateUrl="~/Transactions.aspx" CssClass="dashboard-action-link" Visible="false">
                    <strong>Transaction history</strong>
                    <span>Search invoices by date range and keywords.</span>
                </asp:HyperLink>
                <asp:HyperLink ID="lnkCustomerReceipts" runat="server" NavigateUrl="~/CustomerPaymentReceipts.aspx" CssClass="dashboard-action-link" Visible="false">
                    <strong>Customer receipts</strong>
                    <span>Capture and review incoming customer payments.</span>
                </asp:HyperLink>
            </div>
        </article>

        <article class="panel-card dashboard-activity-card">
            <div class="module-header">
                <div>
                    <span class="eyebrow">Recent activity</span>
                    <h3>Your latest invoices</h3>
                </div>
            </div>
            <div class="dashboard-activity-scroll">
                <asp:Repeater ID="rptRecentActivity" runat="server">
                    <HeaderTemplate>
                        <div class="dashboard-activity-list">
                    </HeaderTemplate>
                    <ItemTemplate>
                        <div class="dashboard-activity-item">
                            <div>
                                <strong><%#: Eval("InvoiceTypeName") %> #<%#: Eval("SerialId") %></strong>
                                <span><%#: Eval("PartyName") %></span>
                            </div>
                            <div class="dashboard-activity-meta">
                                <strong><%# String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:N2}", Eval("Total")) %></strong>
                                <span><%# String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:dd-MMM-yyyy}", Eval("InvoiceDate")) %></span>
                            </div>
                        </div>
                    </ItemTemplate>
                    <FooterTemplate>
                        </div>
                    </FooterTemplate>
                </asp:Repeater>
                <asp:Panel ID="pnlNoRecentActivity" runat="server" Visible="false" CssClass="dashboard-empty-state">
                    <strong>No recent activity</strong>
                    <span>Your latest invoices will appear here once you start posting transactions.</span>
                </asp:Panel>
            </div>
        </article>
    </section>

    <section class="dashboard-kpi-strip">
        <article class="panel-card">
            <span class="panel-label">Last 30 days sales</span>
            <strong class="metric-value"><asp:Literal ID="litManagementSales" runat="server" /></strong>
            <span class="muted"><asp:Literal ID="litManagementInvoices" runat="server" /> invoices</span>
        </article>
        <article class="panel-card">
            <span class="panel-label">Average bill</span>
            <strong class="metric-value"><asp:Literal ID="litManagementAverageBill" runat="server" /></strong>
            <span class="muted">Based on posted sales</span>
        </article>
        <article class="panel-card">
            <span class="panel-label">Gross sales</span>
            <strong class="metric-value"><asp:Literal ID="litManagementGrossSales" runat="server" /></strong>
            <span class="muted">Before discounts</span>
        </article>
        <article class="panel-card">
            <span class="panel-label">GST / tax</span>
            <strong class="metric-value"><asp:Literal ID="litManagementTax" runat="server" /></strong>
            <span class="muted">Captured tax amount</span>
        </article>
    </section>

    <section class="dashboard-grid">
        <article class="panel-card dashboard-actions-card">
            <div class="module-header">
                <div>
                    <span class="eyebrow">Top products</span>
                    <h3>Best sellers</h3>
                </div>
            </div>
            <div class="dashboard-activity-scroll">
                <asp:Repeater ID="rptTopProducts" runat="server">
                    <HeaderTemplate><div class="dashboard-activity-list"></HeaderTemplate>
                    <ItemTemplate>
                        <div class="dashboard-activity-item">
                            <div>
                                <strong><%#: Eval("ProductName") %></strong>
                                <span><%#: Eval("GroupName") %></span>
                            </div>
                            <div class="dashboard-activity-meta">
                                <strong><%# String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:N2}", Eval("QuantitySold")) %></strong>
                                <span><%# String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:N2}", Eval("RevenueAmount")) %></span>
                            </div>
                        </div>
                    </ItemTemplate>
                    <FooterTemplate></div></FooterTemplate>
                </asp:Repeater>
                <asp:Panel ID="pnlNoTopProducts" runat="server" Visible="false" CssClass="dashboard-empty-state">
                    <strong>No top-selling data</strong>
                    <span>Posted sales will appear here after invoices are generated.</span>
                </asp:Panel>
            </div>
        </article>

        <article class="panel-card dashboard-activity-card">
            <div class="module-header">
                <div>
                    <span class="eyebrow">Slow stock</span>
                    <h3>Items needing attention</h3>
                </div>
            </div>
            <div class="dashboard-activity-scroll">
                <asp:Repeater ID="rptSlowStock" runat="server">
                    <HeaderTemplate><div class="dashboard-activity-list"></HeaderTemplate>
                    <ItemTemplate>
                        <div class="dashboard-activity-item">
                            <div>
                                <strong><%#: Eval("ProductName") %></strong>
                                <span><%#: Eval("StockStatus") %></span>
                            </div>
                            <div class="dashboard-activity-meta">
                                <strong><%# String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:N2}", Eval("OnHandQty")) %></strong>
                                <span><%#: Eval("DaysSinceLastSale") %> days idle</span>
                            </div>
                        </div>
                    </ItemTemplate>
                    <FooterTemplate></div></FooterTemplate>
                </asp:Repeater>
                <asp:Panel ID="pnlNoSlowStock" runat="server" Visible="false" CssClass="dashboard-empty-state">
                    <strong>No slow stock</strong>
                    <span>Items with slow movement will appear here when stock builds up.</span>
                </asp:Panel>
            </div>
        </article>
    </section>

    <section ID="pnlCustomerInvestmentSummary" runat="server" class="dashboard-grid">
        <article class="panel-card dashboard-actions-card">
            <div class="module-header">
                <div>
                    <span class="eyebrow">Invested customers</span>
                    <h3>Top performers</h3>
                </div>
            </div>
            <div class="dashboard-activity-scroll">
                <asp:Repeater ID="rptTopInvestmentCustomers" runat="server">
                    <HeaderTemplate><div class="dashboard-activity-list"></HeaderTemplate>
                    <ItemTemplate>
                        <div class="dashboard-activity-item">
                            <div>
                                <strong><%#: Eval("CustomerName") %></strong>
                                <span><%#: Eval("BenchmarkName") %> | <%#: Eval("PerformanceStatus") %></span>
                            </div>
                            <div class="dashboard-activity-meta">
                                <strong><%# String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:N2}x", Eval("SalesToInvestmentRatio")) %></strong>
                                <span><%# String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:N2}", Eval("TotalSales")) %></span>
                            </div>
                        </div>
                    </ItemTemplate>
                    <FooterTemplate></div></FooterTemplate>
                </asp:Repeater>
                <asp:Panel ID="pnlNoTopInvestmentCustomers" runat="server" Visible="false" CssClass="dashboard-empty-state">
                    <strong>No investment leaders</strong>
                    <span>Top invested-customer performance will appear here after investments and sales are posted.</span>
                </asp:Panel>
            </div>
        </article>

        <article class="panel-card dashboard-activity-card">
            <div class="module-header">
                <div>
                    <span class="eyebrow">Invested customers</span>
                    <h3>Low performers</h3>
                </div>
            </div>
            <div class="dashboard-activity-scroll">
                <asp:Repeater ID="rptLowInvestmentCustomers" runat="server">
                    <HeaderTemplate><div class="dashboard-activity-list"></HeaderTemplate>
                    <ItemTemplate>
                        <div class="dashboard-activity-item">
                            <div>
                                <strong><%#: Eval("CustomerName") %></strong>
                                <span><%#: Eval("BenchmarkName") %> | <%#: Eval("PerformanceStatus") %></span>
                            </div>
                            <div class="dashboard-activity-meta">
                                <strong><%# String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:N2}x", Eval("SalesToInvestmentRatio")) %></strong>
                                <span><%# String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:N2}", Eval("TotalInvestment")) %></span>
                            </div>
                        </div>
                    </ItemTemplate>
                    <FooterTemplate></div></FooterTemplate>
                </asp:Repeater>
                <asp:Panel ID="pnlNoLowInvestmentCustomers" runat="server" Visible="false" CssClass="dashboard-empty-state">
                    <strong>No low performers</strong>
                    <span>Lower performing invested customers will appear here when enough activity exists.</span>
                </asp:Panel>
            </div>
        </article>
    </section>
</asp:Content>
