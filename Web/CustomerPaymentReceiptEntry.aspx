<%@ Page Title="Customer Payment Receipt" Language="VB" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" CodeBehind="CustomerPaymentReceiptEntry.aspx.vb" Inherits="CustomerPaymentReceiptEntryPage" MaintainScrollPositionOnPostBack="true" %>
<asp:Content ID="ReceiptEntryTitleContent" ContentPlaceHolderID="TitleContent" runat="server">Customer Payment Receipt</asp:Content>
<asp:Content ID="ReceiptEntryMainContent" ContentPlaceHolderID="MainContent" runat="server">
    <section class="security-page voucher-entry-screen">
        <article class="panel-card security-card voucher-entry-card">
            <asp:HiddenField ID="hidReceiptId" runat="server" />
            <div class="section-heading voucher-entry-heading">
                <div>
                    <h2><asp:Literal ID="litReceiptHeading" runat="server" Text="New Customer Payment Receipt" /></h2>
                    <p><asp:Literal ID="litReceiptSubheading" runat="server" Text="Capture customer receipts beautifully with account routing, instrument tracking, and clear audit visibility." /></p>
                </div>
                <asp:HyperLink ID="lnkBackToReceiptList" runat="server" NavigateUrl="~/CustomerPaymentReceipts.aspx" CssClass="button button-secondary button-inline">Back to Receipts</asp:HyperLink>
            </div>
            <asp:Label ID="lblReceiptMessage" runat="server" CssClass="status-message" />

            <asp:Panel ID="pnlReceiptAudit" runat="server" CssClass="voucher-audit-panel">
                <div class="voucher-audit-grid">
                    <div><label>Created</label><asp:Label ID="lblCreatedAudit" runat="server" CssClass="voucher-audit-value" /></div>
                    <div><label>Last updated</label><asp:Label ID="lblModifiedAudit" runat="server" CssClass="voucher-audit-value" /></div>
                </div>
            </asp:Panel>

            <div class="voucher-entry-grid">
                <section class="panel-card voucher-entry-section">
                    <div class="section-heading-inline">
                        <h3>Receipt basics</h3>
                        <p>Date, customer, amount, and remarks.</p>
                    </div>
                    <div class="security-form-grid security-form-grid-two">
                        <div>
                            <label for="txtReceiptDate">Date of receipt</label>
                            <asp:TextBox ID="txtReceiptDate" runat="server" CssClass="text-input" TextMode="Date" />
                        </div>
                        <div>
                            <label for="txtAmount">Amount</label>
                            <asp:TextBox ID="txtAmount" runat="server" CssClass="text-input" Text="0.00" />
                        </div>
                        <div class="form-span-2">
                            <label for="ddlCustomer">Customer</label>
                            <asp:DropDownList ID="ddlCustomer" runat="server" CssClass="text-input" />
                        </div>
                        <div class="form-span-2">
                            <label for="txtRemarks">Remarks</label>
                            <asp:TextBox ID="txtRemarks" runat="server" CssClass="text-input" TextMode="MultiLine" Rows="5" MaxLength="1000" />
                        </div>
                    </div>
                </section>

                <section class="panel-card voucher-entry-section">
                    <div class="section-heading-inline">
                        <h3>Receipt routing</h3>
                        <p>Select where this payment was received.</p>
                    </div>
                    <div class="security-form-grid security-form-grid-two">
                        <div>
                            <label for="ddlReceiptFromCategory">Received in</label>
                            <asp:DropDownList ID="ddlReceiptFromCategory" runat="server" CssClass="text-input" AutoPostBack="true" />
                        </div>
                        <div>
                            <label for="ddlReceiptFrom">Received in account</label>
                            <asp:DropDownList ID="ddlReceiptFrom" runat="server" CssClass="text-input" />
                        </div>
                    </div>
                </section>

                <section class="panel-card voucher-entry-section voucher-entry-section-wide">
                    <div class="section-heading-inline">
                        <h3>Bank instrument details</h3>
                        <p>Fill these only when the receipt arrives through cheque or bank instrument.</p>
                    </div>
                    <asp:Panel ID="pnlBankFields" runat="server" CssClass="security-form-grid security-form-grid-three">
                        <div>
                            <label for="txtChequeDate">Cheque date</label>
                            <asp:TextBox ID="txtChequeDate" runat="server" CssClass="text-input" TextMode="Date" />
                        </div>
                        <div>
                            <label for="txtInstrumentNo">Instrument no</label>
                            <asp:TextBox ID="txtInstrumentNo" runat="server" CssClass="text-input" MaxLength="100" />
                        </div>
                        <div>
                            <label for="ddlChequeStatus">Cheque status</label>
                            <asp:DropDownList ID="ddlChequeStatus" runat="server" CssClass="text-input" />
                        </div>
                        <div>
                            <label for="txtChequeStatusDate">Cheque status date</label>
                            <asp:TextBox ID="txtChequeStatusDate" runat="server" CssClass="text-input" TextMode="Date" />
                        </div>
                    </asp:Panel>
                </section>
            </div>

            <div class="security-actions voucher-entry-actions">
                <asp:Button ID="btnSaveReceipt" runat="server" Text="Save Payment Receipt" CssClass="button button-primary" />
                <asp:Button ID="btnClearReceipt" runat="server" Text="Clear" CssClass="button button-secondary" CausesValidation="false" />
            </div>

            <asp:Panel ID="pnlDeleteReceipt" runat="server" CssClass="voucher-delete-panel">
                <div class="security-divider"></div>
                <div class="section-heading-inline">
                    <h3>Delete Receipt</h3>
                    <p>Admins can soft-delete this receipt with a mandatory reason.</p>
                </div>
                <div class="security-form-grid">
                    <div>
                        <label for="txtDeleteReason">Delete reason</label>
                        <asp:TextBox ID="txtDeleteReason" runat="server" CssClass="text-input" TextMode="MultiLine" Rows="3" MaxLength="500" />
                    </div>
                </div>
                <div class="security-actions">
                    <asp:Button ID="btnDeleteReceipt" runat="server" Text="Delete Receipt" CssClass="button button-danger button-inline" CausesValidation="false" OnClientClick="return confirm('Delete this payment receipt?');" />
                </div>
            </asp:Panel>
        </article>
    </section>
</asp:Content>
