<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="printPurchaseReturn.aspx.vb" Inherits="printPurchaseReturn" %>

<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta charset="utf-8" />
    <title>Purchase Return Print</title>
    <link rel="icon" type="image/x-icon" href="<%= ResolveClientUrl("~/Content/fav.ico") %>" />
    <style>
        body {
            font-family: Arial, sans-serif;
            color: #212529;
            margin: 0;
        }

        .print-shell {
            max-width: 900px;
            margin: 0 auto;
            padding: 30px 24px 60px;
        }

        .print-header {
            display: flex;
            justify-content: space-between;
            align-items: flex-start;
            border-bottom: 2px solid #edeff2;
            padding-bottom: 16px;
            margin-bottom: 24px;
        }

        .print-header h1 {
            font-size: 26px;
            margin: 0 0 6px;
        }

        .print-meta {
            display: grid;
            gap: 6px;
            font-size: 14px;
        }

        .print-meta span {
            display: inline-block;
            min-width: 180px;
        }

        .print-summary {
            display: grid;
            grid-template-columns: 2fr 1fr;
            gap: 20px;
        }

        .print-card {
            border: 1px solid #dfe3ea;
            border-radius: 12px;
            padding: 16px;
            background: #fff;
        }

        .print-card h2 {
            margin: 0 0 12px;
            font-size: 16px;
        }

        .print-lines {
            margin-top: 24px;
        }

        .print-totals {
            display: grid;
            gap: 6px;
            font-size: 14px;
        }

        .print-totals span.total-line {
            font-weight: 600;
        }

        .print-actions {
            margin: 24px 0 0;
            display: flex;
            gap: 12px;
        }

        .print-actions button {
            padding: 10px 18px;
            font-size: 15px;
            border: 0;
            border-radius: 6px;
            cursor: pointer;
        }

        .print-actions .primary {
            background: #0d6efd;
            color: #fff;
        }

        .print-actions .secondary {
            background: #f8f9fa;
            color: #212529;
        }

        .print-lines table {
            font-size: 11px;
            width: 100%;
            border-collapse: collapse;
        }

        .print-lines th,
        .print-lines td {
            padding: 6px;
            border-bottom: 1px solid #ddd;
        }

        .print-lines th {
            text-align: left;
        }

        @media (max-width: 768px) {
            .print-summary {
                grid-template-columns: 1fr;
            }

            .print-actions {
                flex-direction: column;
            }
        }

        .print-footer {
            position: fixed;
            bottom: 16px;
            left: 0;
            right: 0;
            text-align: center;
            font-size: 11px;
            color: #666;
        }
    </style>
</head>
<body>
<form id="form1" runat="server">
<div class="print-shell">
    <div class="print-header">
        <div>
            <h1>Purchase Return</h1>
            <div class="print-meta">
                <div><strong>Return #</strong><span><asp:Label ID="lblSerialId" runat="server" /></span></div>
                <div><strong>Date</strong><span><asp:Label ID="lblInvoiceDate" runat="server" /></span></div>
                <div><strong>Supplier</strong><span><asp:Label ID="lblSupplier" runat="server" /></span></div>
                <div><strong>Mobile</strong><span><asp:Label ID="lblMobile" runat="server" /></span></div>
                <div><strong>Source purchase</strong><span><asp:Label ID="lblSourceInvoice" runat="server" /></span></div>
            </div>
        </div>
        <div class="print-totals">
            <div><strong>Gross</strong><span><asp:Label ID="lblGrossTotal" runat="server" /></span></div>
            <div><strong>Discount</strong><span><asp:Label ID="lblDiscountTotal" runat="server" /></span></div>
            <div><strong>Total Return</strong><span><asp:Label ID="lblGrandTotal" runat="server" /></span></div>
        </div>
    </div>
    <asp:GridView ID="gvPrintLines" runat="server" AutoGenerateColumns="false" GridLines="None">
        <Columns>
            <asp:BoundField DataField="ProductName" HeaderText="Product" />
            <asp:BoundField DataField="Barcode" HeaderText="Barcode" />
            <asp:BoundField DataField="BatchNo" HeaderText="Batch" />
            <asp:BoundField DataField="ExpiryText" HeaderText="Expiry" />
            <asp:BoundField DataField="Qty" HeaderText="Qty" DataFormatString="{0:N2}" />
            <asp:BoundField DataField="Rate" HeaderText="Rate" DataFormatString="{0:N2}" />
            <asp:BoundField DataField="DiscountPerUnit" HeaderText="Discount" DataFormatString="{0:N2}" />
            <asp:BoundField DataField="Amount" HeaderText="Amount" DataFormatString="{0:N2}" />
        </Columns>
    </asp:GridView>
    <div class="print-footer">Powered by Pelnolia Solutions</div>
    <div class="print-actions">
        <button type="button" class="secondary" onclick="window.history.back();">Back</button>
        <button type="button" class="primary" onclick="window.print();">Print</button>
    </div>
</div>
</form>
</body>
</html>
