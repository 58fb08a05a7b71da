<%@ Page Title="Sales GST Report" Language="VB" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" CodeBehind="SalesGstReportPage.aspx.vb" Inherits="Reports_SalesGstReportPage" %>
<asp:Content ID="SalesGstTitle" ContentPlaceHolderID="TitleContent" Runat="Server">Sales GST Report</asp:Content>
<asp:Content ID="SalesGstMain" ContentPlaceHolderID="MainContent" Runat="Server">
    <h2>Sales GST Report</h2>
    <div>
        <label for="txtFromDate">From date</label> <asp:TextBox ID="txtFromDate" runat="server" TextMode="Date" />
        <label for="txtToDate">To date</label> <asp:TextBox ID="txtToDate" runat="server" TextMode="Date" />
        <label for="txtSearch">Search</label> <asp:TextBox ID="txtSearch" runat="server" />
        <asp:Button ID="btnSearch" runat="server" Text="Search" />
        <asp:Button ID="btnClear" runat="server" Text="Clear" CausesValidation="false" />
    </div>
    <asp:Label ID="lblMessage" runat="server" />
    <asp:GridView ID="gvSalesGstReport" runat="server" AutoGenerateColumns="false" ShowFooter="true">
        <Columns>
            <asp:BoundField DataField="SerialId" HeaderText="Invoice #" />
            <asp:BoundField DataField="InvoiceDate" HeaderText="Date" DataFormatString="{0:dd-MMM-yyyy}" />
            <asp:BoundField DataField="CustomerName" HeaderText="Customer" />
            <asp:BoundField DataField="ManualInvoiceNo" HeaderText="Manual #" />
            <asp:BoundField DataField="GstPercent" HeaderText="GST %" DataFormatString="{0:N2}" />
            <asp:BoundField DataField="GstAmount" HeaderText="GST Amount" DataFormatString="{0:N2}" />
            <asp:BoundField DataField="TotalAmount" HeaderText="Invoice Total" DataFormatString="{0:N2}" />
            <asp:BoundField DataField="LoginName" HeaderText="User" />
            <asp:HyperLinkField HeaderText="Print" Text="Print" DataNavigateUrlFields="InvoiceId" DataNavigateUrlFormatString="~/printSalesInvoice.aspx?Id={0}" Target="_blank" />
        </Columns>
    </asp:GridView>
</asp:Content>
