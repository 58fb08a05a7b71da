<%@ Page Language="VB" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" CodeBehind="CustomerFollowUps.aspx.vb" Inherits="CustomerFollowUpsPage" Title="Customer Follow Up" MaintainScrollPositionOnPostBack="true" %>

<asp:Content ID="FollowUpTitleContent" ContentPlaceHolderID="TitleContent" runat="server">Customer Follow Up</asp:Content>

<asp:Content ID="FollowUpMainContent" ContentPlaceHolderID="MainContent" runat="server">
    <section class="panel-card history-shell">
        <div class="panel-card-header">
            <div>
                <span class="section-kicker">Engagement</span>
                <h2>Customer Follow Up</h2>
                <p>Review sales invoices that need customer contact and log follow-up outcomes.</p>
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
                <asp:TextBox ID="txtKeyword" runat="server" CssClass="text-input" placeholder="Invoice, customer, mobile, feedback"></asp:TextBox>
            </div>
            <div class="align-end">
                <asp:Button ID="btnSearch" runat="server" Text="Search" CssClass="button button-primary button-inline" />
            </div>
        </div>

        <asp:Label ID="lblMessage" runat="server" CssClass="status-message"></asp:Label>

        <div class="history-grid-shell">
            <asp:GridView ID="gvInvoices" runat="server" AutoGenerateColumns="False" CssClass="data-grid history-grid" GridLines="None" EmptyDataText="No invoices found for the selected follow-up criteria.">
                <Columns>
                    <asp:BoundField DataField="SerialId" HeaderText="Invoice #" />
                    <asp:BoundField DataField="InvoiceDate" HeaderText="Date" DataFormatString="{0:MM/dd/yyyy}" />
                    <asp:BoundField DataField="CustomerName" HeaderText="Customer" />
                    <asp:BoundField DataField="MobileNo" HeaderText="Mobile" />
                    <asp:BoundField DataField="TotalAmount" HeaderText="Invoice Total" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="LastFollowUpDate" HeaderText="Last Follow Up" DataFormatString="{0:MM/dd/yyyy}" />
                    <asp:BoundField DataField="NextFollowUpDate" HeaderText="Next Follow Up" DataFormatString="{0:MM/dd/yyyy}" />
                    <asp:BoundField DataField="FollowUpStatus" HeaderText="Status" />
                    <asp:HyperLinkField HeaderText="Action" Text="Follow Up" DataNavigateUrlFields="InvoiceId" DataNavigateUrlFormatString="~/CustomerFollowUpEntry.aspx?InvoiceId={0}" />
                </Columns>
            </asp:GridView>
        </div>
    </section>
</asp:Content>
