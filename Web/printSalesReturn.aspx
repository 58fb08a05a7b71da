<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="printSalesReturn.aspx.vb" Inherits="printSalesReturn" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title>Sales Return</title>
</head>
<body>
    <form id="form1" runat="server">
        <h2>Sales Return</h2>
        <p>Return #: <asp:Label ID="lblSerialId" runat="server" /></p>
        <p>Date: <asp:Label ID="lblInvoiceDate" runat="server" /></p>
        <p>Customer: <asp:Label ID="lblCustomer" runat="server" /></p>
        <p>Mobile: <asp:Label ID="lblMobile" runat="server" /></p>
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
        <p>Gross: <asp:Label ID="lblGrossTotal" runat="server" /></p>
        <p>Discount: <asp:Label ID="lblDiscountTotal" runat="server" /></p>
        <p id="gstRow" runat="server"><asp:Label ID="lblGstTitle" runat="server" Text="GST" />: <asp:Label ID="lblGstTotal" runat="server" /></p>
        <p>Total: <asp:Label ID="lblGrandTotal" runat="server" /></p>
        <p>
            <asp:HyperLink ID="lnkEmail" runat="server" Text="Email" Visible="false" />
            <asp:HyperLink ID="lnkSms" runat="server" Text="SMS" Visible="false" />
            <asp:HyperLink ID="lnkWhatsApp" runat="server" Text="WhatsApp" Target="_blank" Visible="false" />
        </p>
    </form>
</body>
</html>
