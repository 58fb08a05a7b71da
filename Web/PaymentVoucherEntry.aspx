<%@ Page Title="Payment Voucher" Language="VB" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" MaintainScrollPositionOnPostBack="true" CodeBehind="PaymentVoucherEntry.aspx.vb" Inherits="PaymentVoucherEntryPage" %>
<asp:Content ID="Content1" ContentPlaceHolderID="TitleContent" runat="server">Payment Voucher</asp:Content>
<asp:Content ID="Content2" ContentPlaceHolderID="MainContent" runat="server">
    <section class="security-page voucher-entry-screen">
        <article class="panel-card security-card voucher-entry-card">
            <asp:HiddenField ID="hidVoucherId" runat="server" />
            <div class="section-heading voucher-entry-heading">
                <div>
                    <h2><asp:Literal ID="litVoucherHeading" runat="server" Text="New Payment Voucher" /></h2>
                    <p><asp:Literal ID="litVoucherSubheading" runat="server" Text="Create payment vouchers with clean category mapping, account selection, and cheque tracking in one place." /></p>
                </div>
                <asp:HyperLink ID="lnkBackToVoucherList" runat="server" CssClass="button button-secondary button-inline" NavigateUrl="~/PaymentVouchers.aspx">Back to Vouchers</asp:HyperLink>
            </div>
            <asp:Label ID="lblVoucherMessage" runat="server" CssClass="status-message" />

            <asp:Panel ID="pnlVoucherAudit" runat="server" CssClass="voucher-audit-panel">
                <div class="voucher-audit-grid">
                    <div><label>Created</label><asp:Label ID="lblCreatedAudit" runat="server" CssClass="voucher-audit-value" /></div>
                    <div><label>Last updated</label><asp:Label ID="lblModifiedAudit" runat="server" CssClass="voucher-audit-value" /></div>
                </div>
            </asp:Panel>

            <div class="voucher-entry-grid">
                <section class="panel-card voucher-entry-section">
                    <div class="section-heading-inline">
                        <h3>Voucher basics</h3>
                        <p>Date, amount, and remarks.</p>
                    </div>
                    <div class="security-form-grid security-form-grid-two">
                        <div>
                            <label for="txtVoucherDate">Date of payment</label>
                            <asp:TextBox ID="txtVoucherDate" runat="server" CssClass="text-input" TextMode="Date" />
                        </div>
                        <div>
                            <label for="txtAmount">Amount</label>
                            <asp:TextBox ID="txtAmount" runat="server" CssClass="text-input" Text="0.00" />
                        </div>
                        <div class="form-span-2">
                            <label for="txtRemarks">Remarks</label>
                            <asp:TextBox ID="txtRemarks" runat="server" CssClass="text-input" TextMode="MultiLine" Rows="5" MaxLength="1000" />
                        </div>
                    </div>
                </section>

                <section class="panel-card voucher-entry-section">
                    <div class="section-heading-inline">
                        <h3>Payment routing</h3>
                        <p>Choose where the payment goes and where it comes from.</p>
                    </div>
                    <div class="security-form-grid security-form-grid-two">
                        <div>
                            <label for="ddlPaidToCategory">Paid to account category</label>
                            <asp:DropDownList ID="ddlPaidToCategory" runat="server" CssClass="text-input" AutoPostBack="true" />
                        </div>
                        <div>
                            <label for="ddlPaidTo">Paid to</label>
                            <asp:DropDownList ID="ddlPaidTo" runat="server" CssClass="text-input" />
                        </div>
                        <div>
                            <label for="ddlPaidFromCategory">Paid from</label>
                            <asp:DropDownList ID="ddlPaidFromCategory" runat="server" CssClass="text-input" AutoPostBack="true" />
                        </div>
                        <div>
                            <label for="ddlPaidFrom">Paid from account</label>
                            <asp:DropDownList ID="ddlPaidFrom" runat="server" CssClass="text-input" />
                        </div>
                    </div>
                </section>

                <section class="panel-card voucher-entry-section voucher-entry-section-wide">
                    <div class="section-heading-inline">
                        <h3>Bank instrument details</h3>
                        <p>Fill these only when the payment is issued through cheque or bank instrument.</p>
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
                <asp:Button ID="btnSaveVoucher" runat="server" Text="Save Payment Voucher" CssClass="button button-primary" />
                <asp:Button ID="btnClearVoucher" runat="server" Text="Clear" CssClass="button button-secondary" CausesValidation="false" />
            </div>

            <asp:Panel ID="pnlDeleteVoucher" runat="server" CssClass="voucher-delete-panel">
                <div class="security-divider"></div>
                <div class="section-heading-inline">
                    <h3>Delete Voucher</h3>
                    <p>Admins can soft-delete this voucher with a mandatory reason.</p>
                </div>
                <div class="security-form-grid">
                    <div>
                        <label for="txtDeleteReason">Delete reason</label>
                        <asp:TextBox ID="txtDeleteReason" runat="server" CssClass="text-input" TextMode="MultiLine" Rows="3" MaxLength="500" />
                    </div>
                </div>
                <div class="security-actions">
                    <asp:Button ID="btnDeleteVoucher" runat="server" Text="Delete Voucher" CssClass="button button-danger button-inline" CausesValidation="false" OnClientClick="return confirm('Delete this payment voucher?');" />
                </div>
            </asp:Panel>
        </article>
    </section>
</asp:Content>
