<%@ Page Title="Hourly Sales Report" Language="VB" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" CodeBehind="HourlySalesReportPage.aspx.vb" Inherits="Reports_HourlySalesReportPage" %>
<asp:Content ID="HourlySalesTitle" ContentPlaceHolderID="TitleContent" Runat="Server">Hourly Sales Report</asp:Content>
<asp:Content ID="HourlySalesMain" ContentPlaceHolderID="MainContent" Runat="Server">
    <h2>Hourly Sales Report</h2>
    <div>
        <label for="txtFromDate">From date</label> <asp:TextBox ID="txtFromDate" runat="server" TextMode="Date" />
        <label for="txtToDate">To date</label> <asp:TextBox ID="txtToDate" runat="server" TextMode="Date" />
        <label for="ddlUser">User</label> <asp:DropDownList ID="ddlUser" runat="server" />
        <asp:Button ID="btnSearch" runat="server" Text="Search" />
        <asp:Button ID="btnClear" runat="server" Text="Clear" CausesValidation="false" />
    </div>
    <asp:Label ID="lblMessage" runat="server" />
    <asp:GridView ID="gvHourlySales" runat="server" AutoGenerateColumns="false" ShowFooter="true">
        <Columns>
            <asp:BoundField DataField="HourLabel" HeaderText="Hour" />
            <asp:BoundField DataField="TransactionCount" HeaderText="Transactions" />
            <asp:BoundField DataField="SalesAmount" HeaderText="Sales" DataFormatString="{0:N2}" />
            <asp:BoundField DataField="AverageBillAmount" HeaderText="Average Bill" DataFormatString="{0:N2}" />
        </Columns>
    </asp:GridView>
</asp:Content>
