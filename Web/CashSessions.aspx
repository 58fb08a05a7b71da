<%@ Page Title="Cash Sessions" Language="VB" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false"
    CodeBehind="CashSessions.aspx.vb" Inherits="CashSessionsPage" MaintainScrollPositionOnPostBack="true" %>

<asp:Content ID="CashSessionsTitleContent" ContentPlaceHolderID="TitleContent" runat="server">
    Cash Sessions
</asp:Content>

<asp:Content ID="CashSessionsMainContent" ContentPlaceHolderID="MainContent" runat="server">
    <section class="panel-card history-shell">
        <div class="panel-card-header">
            <div>
                <span class="section-kicker">Cash Control</span>
                <h2>Cash Sessions</h2>
                <p>Open cash, close shifts, and monitor deposits and cash movement by user.</p>
            </div>
            <div class="security-actions payment-voucher-actions">
                <asp:HyperLink ID="lnkContinueSession" runat="server" CssClass="button button-secondary button-inline" Visible="False">Continue Open Session</asp:HyperLink>
                <asp:HyperLink ID="lnkNewSession" runat="server" NavigateUrl="~/CashSessionEntry.aspx" CssClass="button button-primary button-inline">New Opening Cash</asp:HyperLink>
            </div>
        </div>

        <div class="transactions-filter-grid">
            <div>
                <label for="txtFromDate">From date</label>
                <asp:TextBox ID="txtFromDate" runat="server" TextMode="Date" CssClass="text-input"></asp:TextBox>
            </div>
            <div>
                <label for="txtToDate">To date</label>
                <asp:TextBox ID="txtToDate" runat="server" TextMode="Date" CssClass="text-input"></asp:TextBox>
            </div>
            <div>
                <label for="txtKeyword">Search</label>
                <asp:TextBox ID="txtKeyword" runat="server" CssClass="text-input" placeholder="Session, cash account, remarks, user"></asp:TextBox>
            </div>
            <div class="align-end">
                <asp:Button ID="btnSearch" runat="server" Text="Search" CssClass="button button-primary button-inline" />
            </div>
        </div>

        <asp:Label ID="lblMessage" runat="server" CssClass="status-message"></asp:Label>

        <div class="history-grid-shell">
            <asp:GridView ID="gvCashSessions" runat="server" AutoGenerateColumns="False" CssClass="data-grid history-grid" GridLines="None" EmptyDataText="No cash sessions found for the selected criteria." ShowFooter="True">
                <Columns>
                    <asp:BoundField DataField="SerialId" HeaderText="Session #" />
                    <asp:BoundField DataField="SessionDate" HeaderText="Date" DataFormatString="{0:MM/dd/yyyy}" />
                    <asp:BoundField DataField="CashAccountName" HeaderText="Cash Account" />
                    <asp:BoundField DataField="AssignedLoginName" HeaderText="User" />
                    <asp:BoundField DataField="OpeningAmount" HeaderText="Opening" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="SalesAmount" HeaderText="Sales" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="ReceiptAmount" HeaderText="Receipts" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="PaymentVoucherAmount" HeaderText="Payments" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="DepositAmount" HeaderText="Deposits" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="ExpectedClosingAmount" HeaderText="Expected" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="ActualClosingAmount" HeaderText="Actual" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="OpenedByName" HeaderText="Opened By" />
                    <asp:TemplateField HeaderText="Status">
                        <ItemTemplate>
                            <span class='grid-status-pill <%# If(Convert.ToBoolean(Eval("IsClosed")), "grid-status-closed", "grid-status-open") %>'><%# If(Convert.ToBoolean(Eval("IsClosed")), "Closed", "Open") %></span>
                        </ItemTemplate>
                    </asp:TemplateField>
                    <asp:HyperLinkField HeaderText="Edit" Text="Open" DataNavigateUrlFields="SessionId" DataNavigateUrlFormatString="~/CashSessionEntry.aspx?Id={0}" />
                </Columns>
            </asp:GridView>
        </div>
    </section>
</asp:Content>
