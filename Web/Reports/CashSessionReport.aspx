<%@ Page Title="Cash Session Report" Language="vb" AutoEventWireup="false" MasterPageFile="~/MasterPages/Site.master" CodeBehind="CashSessionReportPage.aspx.vb" Inherits="Reports_CashSessionReportPage" %>
<asp:Content ID="CashSessionReportTitle" ContentPlaceHolderID="TitleContent" runat="server">Cash Session Report</asp:Content>
<asp:Content ID="CashSessionReportMain" ContentPlaceHolderID="MainContent" runat="server">
    <section class="panel-card history-shell">
        <h2>Cash Session Report</h2>
        <div>
            <label for="txtFromDate">From date</label> <asp:TextBox ID="txtFromDate" runat="server" TextMode="Date" />
            <label for="txtToDate">To date</label> <asp:TextBox ID="txtToDate" runat="server" TextMode="Date" />
            <label for="txtKeyword">Search</label> <asp:TextBox ID="txtKeyword" runat="server" />
            <asp:Button ID="btnSearch" runat="server" Text="Search" />
        </div>
        <asp:Label ID="lblMessage" runat="server" CssClass="status-message" />
        <asp:GridView ID="gvCashSessions" runat="server" AutoGenerateColumns="False" ShowFooter="True" GridLines="None">
            <Columns>
                <asp:BoundField DataField="SerialId" HeaderText="Session #" />
                <asp:BoundField DataField="SessionDate" HeaderText="Date" DataFormatString="{0:dd-MMM-yyyy}" />
                <asp:BoundField DataField="CashAccountName" HeaderText="Cash account" />
                <asp:BoundField DataField="AssignedLoginName" HeaderText="User" />
                <asp:BoundField DataField="OpeningAmount" HeaderText="Opening" DataFormatString="{0:N2}" />
                <asp:BoundField DataField="SalesAmount" HeaderText="Sales" DataFormatString="{0:N2}" />
                <asp:BoundField DataField="ReceiptAmount" HeaderText="Receipts" DataFormatString="{0:N2}" />
                <asp:BoundField DataField="PaymentVoucherAmount" HeaderText="Payments" DataFormatString="{0:N2}" />
                <asp:BoundField DataField="DepositAmount" HeaderText="Deposits" DataFormatString="{0:N2}" />
                <asp:BoundField DataField="ExpectedClosingAmount" HeaderText="Expected" DataFormatString="{0:N2}" />
                <asp:BoundField DataField="ActualClosingAmount" HeaderText="Actual" DataFormatString="{0:N2}" />
                <asp:BoundField DataField="DifferenceAmount" HeaderText="Difference" DataFormatString="{0:N2}" />
                <asp:BoundField DataField="IsClosed" HeaderText="Closed" />
                <asp:BoundField DataField="OpenedByName" HeaderText="Opened by" />
            </Columns>
        </asp:GridView>
    </section>
</asp:Content>
