<%@ Page Title="Loyalty Ledger" Language="VB" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" CodeBehind="LoyaltyLedger.aspx.vb" Inherits="LoyaltyLedgerPage" %>
<asp:Content ID="LoyaltyLedgerTitle" ContentPlaceHolderID="TitleContent" runat="server">Loyalty Ledger</asp:Content>
<asp:Content ID="LoyaltyLedgerMain" ContentPlaceHolderID="MainContent" runat="server">
    <h2>Loyalty Ledger</h2>
    <p>
        <label>From date</label> <asp:TextBox ID="txtFromDate" runat="server" TextMode="Date" />
        <label>To date</label> <asp:TextBox ID="txtToDate" runat="server" TextMode="Date" />
        <label>Customer</label> <asp:DropDownList ID="ddlCustomer" runat="server" />
        <label>Search</label> <asp:TextBox ID="txtKeyword" runat="server" MaxLength="200" />
        <asp:Button ID="btnLoad" runat="server" Text="Load" />
    </p>
    <asp:GridView ID="gvLedger" runat="server" AutoGenerateColumns="false" EmptyDataText="No loyalty ledger entries found.">
        <Columns>
            <asp:BoundField DataField="EntryDate" HeaderText="Date" DataFormatString="{0:dd-MMM-yyyy}" />
            <asp:BoundField DataField="CustomerName" HeaderText="Customer" />
            <asp:BoundField DataField="TransactionType" HeaderText="Type" />
            <asp:BoundField DataField="PointsDelta" HeaderText="Points" DataFormatString="{0:N2}" />
            <asp:BoundField DataField="MonetaryValue" HeaderText="Value" DataFormatString="{0:N2}" />
            <asp:BoundField DataField="BalanceAfter" HeaderText="Balance" DataFormatString="{0:N2}" />
            <asp:BoundField DataField="SourceInvoiceSerialId" HeaderText="Invoice #" />
            <asp:BoundField DataField="SourceReturnSerialId" HeaderText="Return #" />
            <asp:BoundField DataField="ExpiryDate" HeaderText="Expiry" DataFormatString="{0:dd-MMM-yyyy}" />
            <asp:BoundField DataField="Remarks" HeaderText="Remarks" />
            <asp:BoundField DataField="LoginName" HeaderText="User" />
        </Columns>
    </asp:GridView>
</asp:Content>
