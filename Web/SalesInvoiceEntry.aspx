<%@ Page Language="VB" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" CodeBehind="SalesInvoiceEntry.aspx.vb" Inherits="SalesInvoiceEntry" MaintainScrollPositionOnPostBack="true" EnableViewState="true" ViewStateMode="Enabled" %>

<asp:Content ID="Content1" ContentPlaceHolderID="TitleContent" runat="server">Sales Invoice</asp:Content>
<asp:Content ID="Content2" ContentPlaceHolderID="MainContent" runat="server">
    <section class="sales-pos-screen">
        <asp:HiddenField ID="hfUserMaxDiscountPercent" runat="server" />
        <asp:HiddenField ID="hfMinimumMarginPercent" runat="server" />
        <asp:HiddenField ID="hfGstPercent" runat="server" />
        <asp:HiddenField ID="hfLoyaltyRedeemValue" runat="server" />
        <asp:HiddenField ID="hfSalesActiveTab" runat="server" />
        <asp:HiddenField ID="hfAllowBonusItems" runat="server" />
        <asp:HiddenField ID="hfDraftId" runat="server" />
        <asp:HiddenField ID="hfDraftLinesSnapshot" runat="server" />
        <h2>Sales Invoice</h2>
        <asp:Label ID="lblInvoiceMessage" runat="server" CssClass="status-message" />

        <h3>Products</h3>
        <p>
            <label>Barcode</label>
            <asp:TextBox ID="txtBarcodeEntry" runat="server" CssClass="text-input" AutoPostBack="true" MaxLength="50" />
        </p>
        <p>
            <label>Search product</label>
            <asp:TextBox ID="txtProductSearch" runat="server" CssClass="text-input" MaxLength="200" />
            <asp:Button ID="btnSearchProducts" runat="server" Text="Search" CssClass="button" />
        </p>
        <div id="searchResultsShell" runat="server">
            <asp:GridView ID="gvSearchProducts" runat="server" AutoGenerateColumns="false" CssClass="data-grid" GridLines="None" DataKeyNames="ProductId" EmptyDataText="No products found.">
                <Columns>
                    <asp:TemplateField HeaderText="Item">
                        <ItemTemplate>
                            <%# If(Convert.ToBoolean(Eval("IsServiceItem")), "Service", "Product") %> - <%#: Eval("ProductName") %>
                            | Barcode: <%#: Eval("Barcode") %> | Base: <%#: Eval("UnitOfMeasure") %>
                            | On hand: <%# String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:N2}", Eval("QtyOnHand")) %>
                            | Rate: <%# String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:N2}", Eval("SalePrice")) %>
                        </ItemTemplate>
                    </asp:TemplateField>
                    <asp:TemplateField>
                        <ItemTemplate>
                            <asp:LinkButton ID="btnAddProduct" runat="server" CommandName="AddProduct" CommandArgument='<%# CType(Container, GridViewRow).RowIndex %>' CausesValidation="false" Text="Add" ToolTip="Add product" />
                        </ItemTemplate>
                    </asp:TemplateField>
                </Columns>
            </asp:GridView>
        </div>

        <h3>Invoice lines</h3>
        <asp:GridView ID="gvInvoiceLines" runat="server" AutoGenerateColumns="false" CssClass="data-grid" GridLines="None" DataKeyNames="ProductId" EmptyDataText="Add products by barcode or search to start the invoice.">
            <Columns>
                <asp:TemplateField HeaderText="Draft item">
                    <ItemTemplate>
                        <%#: Eval("ProductName") %> | Barcode: <%#: Eval("Barcode") %>
                        | Unit <asp:DropDownList ID="ddlLineUnit" runat="server" AutoPostBack="true" OnSelectedIndexChanged="InvoiceLineChanged" />
                        | Qty <asp:TextBox ID="txtLineQty" runat="server" AutoPostBack="true" OnTextChanged="InvoiceLineChanged" Text='<%# Eval("InvoiceQty", "{0:0.00}") %>' />
                        | Bonus <asp:TextBox ID="txtLineBonusQty" runat="server" AutoPostBack="true" OnTextChanged="InvoiceLineChanged" Text='<%# Eval("BonusDisplayQty", "{0:0.00}") %>' />
                        | Rate <%# String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:N2}", Eval("Rate")) %>
                        | Discount % <asp:TextBox ID="txtLineDiscountPercent" runat="server" AutoPostBack="true" OnTextChanged="InvoiceLineChanged" Text='<%# Eval("DiscountPercent", "{0:0.00}") %>' />
                        | Amount <%# String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:N2}", Eval("Amount")) %>
                    </ItemTemplate>
                </asp:TemplateField>
                <asp:TemplateField>
                    <ItemTemplate>
                        <asp:LinkButton ID="btnRemoveLine" runat="server" CommandName="Delete" CausesValidation="false" Text="Remove" ToolTip="Remove item" />
                    </ItemTemplate>
                </asp:TemplateField>
            </Columns>
        </asp:GridView>

        <h3>Customer and payment</h3>
        <p>
            <label for="txtCustomerSearch">Find customer</label>
            <asp:TextBox ID="txtCustomerSearch" runat="server" CssClass="text-input" ClientIDMode="Static" MaxLength="200" />
        </p>
        <p>
            <label>Customer</label>
            <asp:DropDownList ID="ddlCustomer" runat="server" AutoPostBack="true" OnSelectedIndexChanged="CustomerSelectionChanged" />
        </p>
        <p>
            <label for="ddlSalesPerson">Sales person</label>
            <asp:DropDownList ID="ddlSalesPerson" runat="server" ClientIDMode="Static" />
            <asp:RequiredFieldValidator ID="rfvSalesPerson" runat="server" ControlToValidate="ddlSalesPerson" InitialValue="0" ErrorMessage="Select a sales person." Display="Dynamic" CssClass="status-message status-error" ValidationGroup="SaveSale" />
        </p>
        <p>
            <label>New customer mobile</label>
            <asp:TextBox ID="txtQuickCustomerMobile" runat="server" CssClass="text-input" MaxLength="100" />
            <label>Name</label>
            <asp:TextBox ID="txtQuickCustomerName" runat="server" CssClass="text-input" MaxLength="200" />
            <asp:Button ID="btnQuickAddCustomer" runat="server" Text="Add customer" CssClass="button" CausesValidation="false" />
        </p>
        <p>
            <label>Manual invoice #</label>
            <asp:TextBox ID="txtManualInvoiceNo" runat="server" CssClass="text-input" MaxLength="100" />
        </p>
        <p>
            <label>Remarks</label>
            <asp:TextBox ID="txtRemarks" runat="server" CssClass="text-input" MaxLength="1000" />
        </p>
        <p>
            <label>Payment method</label>
            <asp:DropDownList ID="ddlPaymentMethod" runat="server" />
        </p>
        <p>Available points: <asp:Literal ID="litAvailablePoints" runat="server" Text="0.00" /></p>
        <p>
            <label>Redeem points</label>
            <asp:TextBox ID="txtRedeemPoints" runat="server" CssClass="text-input" Text="0.00" AutoPostBack="true" OnTextChanged="RedeemPointsChanged" />
        </p>
        <p>
            <label for="txtCashReceived">Cash received</label>
            <asp:TextBox ID="txtCashReceived" runat="server" CssClass="text-input" Text="0.00" ClientIDMode="Static" AutoPostBack="true" OnTextChanged="CashReceivedChanged" />
        </p>

        <h3>Totals</h3>
        <p>Quantity: <asp:Label ID="lblTotalQty" runat="server" Text="0.00" ClientIDMode="Static" /></p>
        <p>Gross: <asp:Label ID="lblGrossAmount" runat="server" Text="0.00" ClientIDMode="Static" /></p>
        <p>Discount: <asp:Label ID="lblLineDiscount" runat="server" Text="0.00" ClientIDMode="Static" /></p>
        <p id="salesTouchGstKpi" runat="server"><asp:Literal ID="litGstHeader" runat="server" Text="GST" />: <asp:Label ID="lblGstAmount" runat="server" Text="0.00" ClientIDMode="Static" /></p>
        <p>Total: <asp:Label ID="lblGrandTotal" runat="server" Text="0.00" ClientIDMode="Static" /></p>
        <p>Loyalty less: <asp:Label ID="lblLoyaltyRedemptionAmount" runat="server" Text="0.00" ClientIDMode="Static" /></p>
        <p>Net payable: <asp:Label ID="lblNetPayable" runat="server" Text="0.00" ClientIDMode="Static" /></p>
        <p>Change: <asp:Label ID="lblChangeReturned" runat="server" Text="0.00" ClientIDMode="Static" /></p>
        <p>
            <asp:Button ID="btnSaveInvoice" runat="server" Text="Save invoice" CssClass="button button-primary" ValidationGroup="SaveSale" />
            <asp:Button ID="btnClearInvoice" runat="server" Text="Clear draft" CssClass="button" CausesValidation="false" />
        </p>
    </section>
</asp:Content>
