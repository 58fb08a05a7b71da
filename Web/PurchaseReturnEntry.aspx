<%@ Page Language="VB" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" CodeBehind="PurchaseReturnEntry.aspx.vb" Inherits="PurchaseReturnEntry" EnableViewState="true" ViewStateMode="Enabled" MaintainScrollPositionOnPostBack="true" %>

<asp:Content ID="Content1" ContentPlaceHolderID="TitleContent" runat="server">Purchase Return</asp:Content>

<asp:Content ID="Content2" ContentPlaceHolderID="MainContent" runat="server">
    <section class="sales-pos-screen sales-pos-compact">
        <asp:HiddenField ID="hfDraftId" runat="server" ClientIDMode="Static" />
        <asp:HiddenField ID="hfDraftLinesSnapshot" runat="server" ClientIDMode="Static" />
        <asp:HiddenField ID="hfSourceInvoiceSnapshot" runat="server" ClientIDMode="Static" />
        <asp:Label ID="lblInvoiceMessage" runat="server" CssClass="status-message" />
        <asp:HiddenField ID="hidSourceInvoiceId" runat="server" />
        <asp:HiddenField ID="hidReturnInvoiceId" runat="server" />

        <div class="sales-workspace sales-workspace-compact sales-register-three-shell">
            <article class="panel-card sales-search-pane sales-search-pane-compact sales-register-search-pane">
                <div class="sales-pane-heading">
                    <h3>Purchased items</h3>
                    <span>Load a purchase invoice and add return lines</span>
                </div>
                <div class="sales-search-results sales-fixed-list">
                    <div class="grid-shell sales-search-grid">
                        <asp:GridView ID="gvSearchProducts" runat="server" AutoGenerateColumns="False" CssClass="data-grid data-grid-clickable sales-search-results-grid compact-entry-grid" GridLines="None" DataKeyNames="ProductId" EmptyDataText="Load a purchase invoice to see its items.">
                            <Columns>
                                <asp:TemplateField HeaderText="Purchased item">
                                    <ItemTemplate>
                                        <div class="entry-card entry-card-search">
                                            <div class="entry-card-title"><span class="entry-kind-prefix"><%# If(Convert.ToBoolean(Eval("IsServiceItem")), "Service", "Product") %></span><span class="entry-kind-separator"> - </span><%# Convert.ToString(Eval("ProductName")) %></div>
                                            <div class="entry-card-meta">
                                                <span>Barcode: <%# If(String.IsNullOrWhiteSpace(Convert.ToString(Eval("Barcode"))), "-", Eval("Barcode")) %></span>
                                                <span>Purchased qty: <%# String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:N2}", Eval("ReturnableQty")) %></span>
                                                <span>Rate: <%# String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:N2}", Eval("Rate")) %></span>
                                            </div>
                                        </div>
                                    </ItemTemplate>
                                    <ItemStyle CssClass="entry-card-cell" />
                                </asp:TemplateField>
                                <asp:TemplateField HeaderStyle-CssClass="grid-col-action" ItemStyle-CssClass="grid-col-action" HeaderText="">
                                    <ItemTemplate>
                                        <asp:LinkButton ID="btnAddProduct" runat="server" CommandName="AddProduct" CommandArgument='<%# CType(Container, GridViewRow).RowIndex %>' CssClass="icon-action icon-action-add" ToolTip="Add product" CausesValidation="False" OnClientClick="if(window.event){window.event.cancelBubble=true;} if(event&&event.stopPropagation){event.stopPropagation();}">
                                            <svg viewBox="0 0 24 24" focusable="false" aria-hidden="true"><path d="M19 11H13V5h-2v6H5v2h6v6h2v-6h6z"></path></svg>
                                        </asp:LinkButton>
                                    </ItemTemplate>
                                </asp:TemplateField>
                            </Columns>
                        </asp:GridView>
                    </div>
                </div>
            </article>

            <article class="panel-card sales-items-pane sales-items-pane-compact sales-register-cart-pane">
                <div class="sales-pane-heading">
                    <h3>Draft items</h3>
                    <span>Review quantities, discount, and amount</span>
                </div>
                <div class="sales-items-scroll sales-fixed-list">
                    <div class="grid-shell sales-lines-shell">
                        <asp:GridView ID="gvInvoiceLines" runat="server" AutoGenerateColumns="False" ShowHeader="False" CssClass="data-grid sales-lines-grid compact-entry-grid" GridLines="None" DataKeyNames="ProductId" EmptyDataText="Add purchased items to start the return.">
                            <Columns>
                                <asp:TemplateField HeaderText="Return item">
                                    <ItemTemplate>
                                        <div class="entry-card entry-card-line">
                                            <div class="entry-card-title"><span class="entry-kind-prefix"><%# If(Convert.ToBoolean(Eval("IsServiceItem")), "Service", "Product") %></span><span class="entry-kind-separator"> - </span><%#: Convert.ToString(Eval("ProductName")) %></div>
                                            <div class="entry-card-meta">
                                                <span>Barcode: <%# If(String.IsNullOrWhiteSpace(Convert.ToString(Eval("Barcode"))), "-", Eval("Barcode")) %></span>
                                                <span><%#: If(String.IsNullOrWhiteSpace(Convert.ToString(Eval("BatchNo"))), "Batch: -", "Batch: " & Convert.ToString(Eval("BatchNo"))) %></span>
                                                <span><%# If(Eval("ExpiryDate") Is Nothing OrElse Eval("ExpiryDate") Is DBNull.Value OrElse String.IsNullOrWhiteSpace(Convert.ToString(Eval("ExpiryDate"))), "Expiry: -", "Expiry: " & String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:MM/dd/yyyy}", Eval("ExpiryDate"))) %></span>
                                                <span>Max qty: <%# String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:N2}", Eval("ReturnableQty")) %></span>
                                            </div>
                                            <div class="entry-line-metrics">
                                                <div class="entry-line-metric"><span class="entry-line-label">Qty</span><asp:TextBox ID="txtLineQty" runat="server" CssClass="text-input line-input grid-qty-input entry-line-input" Text='<%# Eval("Qty", "{0:0.00}") %>' AutoPostBack="true" OnTextChanged="InvoiceLineChanged" /></div>
                                                <div class="entry-line-metric"><span class="entry-line-label">Rate</span><asp:TextBox ID="txtLineRate" runat="server" CssClass="text-input line-input grid-cost-input entry-line-input" Text='<%# Eval("Rate", "{0:0.00}") %>' AutoPostBack="true" OnTextChanged="InvoiceLineChanged" /></div>
                                                <div class="entry-line-metric"><span class="entry-line-label">Discount</span><asp:TextBox ID="txtLineDiscount" runat="server" CssClass="text-input line-input grid-cost-input entry-line-input" Text='<%# Eval("DiscountPerUnit", "{0:0.00}") %>' AutoPostBack="true" OnTextChanged="InvoiceLineChanged" /></div>
                                                <div class="entry-line-metric"><span class="entry-line-label">Amount</span><span class="entry-line-value"><%# String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:N2}", Eval("Amount")) %></span></div>
                                            </div>
                                        </div>
                                    </ItemTemplate>
                                    <ItemStyle CssClass="entry-card-cell" />
                                </asp:TemplateField>
                                <asp:TemplateField HeaderStyle-CssClass="grid-col-action" ItemStyle-CssClass="grid-col-action" HeaderText="">
                                    <ItemTemplate><asp:LinkButton ID="btnRemoveLine" runat="server" CommandName="Delete" CssClass="icon-action icon-action-remove" ToolTip="Remove item" CausesValidation="False"><svg viewBox="0 0 24 24" focusable="false" aria-hidden="true"><path d="M19 11H5v2h14z"></path></svg></asp:LinkButton></ItemTemplate>
                                </asp:TemplateField>
                            </Columns>
                        </asp:GridView>
                    </div>
                </div>
            </article>

            <article class="panel-card sales-detail-card">
                <div class="sales-pane-heading">
                    <h3><asp:Literal ID="litReturnHeading" runat="server" Text="New Purchase Return" /></h3>
                    <span><asp:Literal ID="litReturnSubheading" runat="server" Text="Load an original purchase invoice, pick the items to return, and save the supplier return." /></span>
                </div>
                <asp:Panel ID="pnlReturnAudit" runat="server" CssClass="voucher-audit-panel voucher-audit-panel-tight">
                    <div class="voucher-audit-grid">
                        <div><label>Created</label><asp:Label ID="lblCreatedAudit" runat="server" CssClass="voucher-audit-value" /></div>
                        <div><label>Last updated</label><asp:Label ID="lblModifiedAudit" runat="server" CssClass="voucher-audit-value" /></div>
                    </div>
                </asp:Panel>
                <div class="invoice-side-grid">
                    <div class="invoice-side-field">
                        <label for="txtSourceInvoiceNo">Purchase invoice no</label>
                        <div class="sales-source-invoice-row">
                            <asp:TextBox ID="txtSourceInvoiceNo" runat="server" CssClass="text-input" MaxLength="100" />
                            <asp:Button ID="btnLoadPurchaseInvoice" runat="server" Text="Load" CssClass="button button-secondary button-inline" />
                        </div>
                    </div>
                    <div class="invoice-side-field invoice-side-field-wide">
                        <label for="txtRemarks">Remarks</label>
                        <asp:TextBox ID="txtRemarks" runat="server" CssClass="text-input" MaxLength="1000" />
                    </div>
                    <div class="invoice-side-field invoice-side-field-wide">
                        <label>Loaded purchase</label>
                        <asp:Label ID="lblLoadedPurchaseInfo" runat="server" CssClass="status-message" />
                    </div>
                </div>
                <div class="invoice-summary-table">
                    <div class="invoice-summary-row">
                        <span>Gross</span>
                        <asp:Label ID="lblGrossAmount" runat="server" Text="0.00" />
                    </div>
                    <div class="invoice-summary-row">
                        <span>Discount</span>
                        <asp:Label ID="lblLineDiscount" runat="server" Text="0.00" />
                    </div>
                    <div class="invoice-summary-row invoice-summary-row-strong">
                        <span>Total return</span>
                        <asp:Label ID="lblGrandTotal" runat="server" Text="0.00" />
                    </div>
                </div>
                <div class="sales-summary-actions sales-summary-actions-inline sales-touch-actions">
                    <asp:Button ID="btnSaveInvoice" runat="server" Text="Save return" CssClass="button button-primary button-inline sales-touch-save-button" OnClientClick="if(this.disabled){return false;} var btn=this; window.setTimeout(function(){btn.disabled=true; btn.value='Saving...';}, 0);" />
                    <asp:Button ID="btnClearInvoice" runat="server" Text="Clear draft" CssClass="button button-secondary button-inline" CausesValidation="false" />
                </div>
            </article>
        </div>

        <asp:Panel ID="pnlDeleteReturn" runat="server" CssClass="panel-card voucher-delete-panel">
            <div class="section-heading-inline"><h3>Delete Return</h3><p>Admins can soft-delete this return with a mandatory reason.</p></div>
            <div class="security-form-grid">
                <div><label for="txtDeleteReason">Delete reason</label><asp:TextBox ID="txtDeleteReason" runat="server" CssClass="text-input" TextMode="MultiLine" Rows="3" MaxLength="500" /></div>
            </div>
            <div class="security-actions"><asp:Button ID="btnDeleteReturn" runat="server" Text="Delete Return" CssClass="button button-danger button-inline" CausesValidation="false" OnClientClick="return confirm('Delete this purchase return?');" /></div>
        </asp:Panel>
    </section>
</asp:Content>
