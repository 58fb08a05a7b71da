<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="printPurchaseInvoice.aspx.vb" Inherits="printPurchaseInvoice" %>

<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta charset="utf-8" />
    <title>Purchase Invoice Print</title>
</head>
<body>
<form id="form1" runat="server">
    <h1>Purchase Invoice</h1>
    <div>Invoice # <asp:Label ID="lblSerialId" runat="server" /></div>
    <div>Date <asp:Label ID="lblInvoiceDate" runat="server" /></div>
    <div>Supplier <asp:Label ID="lblCustomer" runat="server" /></div>
    <div>Mobile <asp:Label ID="lblMobile" runat="server" /></div>
    <asp:GridView ID="gvPrintLines" runat="server" AutoGenerateColumns="false">
        <Columns>
            <asp:BoundField DataField="ProductName" HeaderText="Product" />
            <asp:BoundField DataField="Barcode" HeaderText="Barcode" />
            <asp:BoundField DataField="Qty" HeaderText="Qty" DataFormatString="{0:N2}" />
            <asp:BoundField DataField="Rate" HeaderText="Rate" DataFormatString="{0:N2}" />
            <asp:BoundField DataField="DiscountPerUnit" HeaderText="Discount" DataFormatString="{0:N2}" />
            <asp:BoundField DataField="Amount" HeaderText="Amount" DataFormatString="{0:N2}" />
        </Columns>
    </asp:GridView>
    <div>Gross <asp:Label ID="lblGrossTotal" runat="server" /></div>
    <div>Discount <asp:Label ID="lblDiscountTotal" runat="server" /></div>
    <div>Total <asp:Label ID="lblGrandTotal" runat="server" /></div>
    <div>Payment <asp:Label ID="lblPayment" runat="server" /></div>
    <div>Balance <asp:Label ID="lblBalance" runat="server" /></div>
    <button type="button" onclick="window.print();">Print</button>
</form>
</body>
</html>
