<%@ Page Title="Customer Ledger" Language="vb" AutoEventWireup="false" MasterPageFile="~/MasterPages/Site.master" CodeBehind="CustomerLedgerPage.aspx.vb" Inherits="Reports_CustomerLedgerPage" %>
<asp:Content ID="CustomerLedgerTitle" ContentPlaceHolderID="TitleContent" runat="server">Customer Ledger</asp:Content>
<asp:Content ID="CustomerLedgerMain" ContentPlaceHolderID="MainContent" runat="server">
    <section class="panel-card history-shell">
        <h2>Customer Ledger</h2>
        <a href="javascript:window.print();">Print</a>
        <div>
            Customer: <asp:Label ID="lblPrintCustomer" runat="server" />
            From date: <asp:Label ID="lblPrintFromDate" runat="server" />
            To date: <asp:Label ID="lblPrintToDate" runat="server" />
        </div>
        <div>
            <label for="ddlCustomer">Customer</label> <asp:DropDownList ID="ddlCustomer" runat="server" />
            <label for="txtFromDate">From date</label> <asp:TextBox ID="txtFromDate" runat="server" TextMode="Date" />
            <label for="txtToDate">To date</label> <asp:TextBox ID="txtToDate" runat="server" TextMode="Date" />
            <asp:Button ID="btnSearch" runat="server" Text="Load Ledger" />
            <asp:Button ID="btnClear" runat="server" Text="Clear" CausesValidation="false" />
        </div>
        <div>
            Opening balance: <asp:Label ID="lblOpeningBalance" runat="server" Text="0.00" />
            Closing balance: <asp:Label ID="lblClosingBalance" runat="server" Text="0.00" />
        </div>
        <asp:Label ID="lblMessage" runat="server" CssClass="status-message" />
        <asp:GridView ID="gvLedger" runat="server" AutoGenerateColumns="False" ShowFooter="True" GridLines="None">
            <Columns>
                <asp:BoundField DataField="EntryDate" HeaderText="Date" DataFormatString="{0:dd-MMM-yyyy}" />
                <asp:BoundField DataField="SourceType" HeaderText="Type" />
                <asp:BoundField DataField="DocumentNo" HeaderText="Document #" />
                <asp:BoundField DataField="ReferenceNo" HeaderText="Reference" />
                <asp:BoundField DataField="Description" HeaderText="Remarks" />
                <asp:TemplateField HeaderText="WhatsApp">
                    <ItemTemplate><asp:HyperLink ID="lnkLedgerWhatsApp" runat="server" Target="_blank" Text="WhatsApp" /></ItemTemplate>
                </asp:TemplateField>
                <asp:BoundField DataField="DebitAmount" HeaderText="Debit" DataFormatString="{0:N2}" />
                <asp:BoundField DataField="CreditAmount" HeaderText="Credit" DataFormatString="{0:N2}" />
                <asp:BoundField DataField="RunningBalance" HeaderText="Balance" DataFormatString="{0:N2}" />
            </Columns>
        </asp:GridView>
    </section>
</asp:Content>
