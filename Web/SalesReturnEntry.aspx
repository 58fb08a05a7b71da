<%@ Page Language="VB" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" CodeBehind="SalesReturnEntry.aspx.vb" Inherits="SalesReturnEntry" MaintainScrollPositionOnPostBack="true" EnableViewState="true" ViewStateMode="Enabled" %>

<asp:Content ID="Content3" ContentPlaceHolderID="TitleContent" runat="server">
    Sales Return
</asp:Content>
<asp:Content ID="Content2" ContentPlaceHolderID="MainContent" runat="server">
    <section class="sales-pos-screen sales-pos-compact">
        <asp:HiddenField ID="hfReturnGstPercent" runat="server" ClientIDMode="Static" />
        <asp:HiddenField ID="hfDraftId" runat="server" ClientIDMode="Static" />
        <asp:HiddenField ID="hfReplacementDraftId" runat="server" ClientIDMode="Static" />
        <asp:HiddenField ID="hfDraftLinesSnapshot" runat="server" ClientIDMode="Static" />
        <asp:HiddenField ID="hfSourceInvoiceSnapshot" runat="server" ClientIDMode="Static" />
        <asp:HiddenField ID="hfReplacementDraftLinesSnapshot" runat="server" ClientIDMode="Static" />
        <article class="panel-card sales-top-card sales-top-card-compact">
            <asp:Label ID="lblInvoiceMessage" runat="server" CssClass="status-message" />
            <asp:HiddenField ID="hidSourceInvoiceId" runat="server" />
            <asp:HiddenField ID="hidReturnInvoiceId" runat="server" />

            <div class="section-heading">
                <div>
                    <h2><asp:Literal ID="litReturnHeading" runat="server" Text="New Sales Return"></asp:Literal></h2>
                    <p><asp:Literal ID="litReturnSubheading" runat="server" Text="Load an original sales invoice, pick the returned items, and save the return document."></asp:Literal></p>
                </div>
                <asp:HyperLink ID="lnkBackToReturns" runat="server" NavigateUrl="~/SalesReturns.aspx" CssClass="button button-secondary button-inline">Back to Returns</asp:HyperLink>
            </div>

            <asp:Panel ID="pnlReturnAudit" runat="server" CssClass="voucher-audit-panel">
                <div class="voucher-audit-grid">
                    <div>
                        <label>Created</label>
                        <asp:Label ID="lblCreatedAudit" runat="server" CssClass="voucher-audit-value"></asp:Label>
                    </div>
                    <div>
                        <label>Last updated</label>
                        <asp:Label ID="lblModifiedAudit" runat="server" CssClass="voucher-audit-value"></asp:Label>
                    </div>
                </div>
            </asp:Panel>

            <table class="sales-entry-table">
                <tr>
                    <td class="sales-entry-label-cell"><label for="txtSourceInvoiceNo">Sales invoice no</label></td>
                    <td class="sales-entry-field-cell">
                        <div class="sales-source-invoice-row">
                            <asp:TextBox ID="txtSourceInvoiceNo" runat="server" CssClass="text-input" MaxLength="100"></asp:TextBox>
                            <asp:Button ID="btnLoadSaleInvoice" runat="server" Text="Load" CssClass="button button-secondary button-inline" />
                        </div>
                    </td>
                    <td class="sales-entry-label-cell"><label for="txtRemarks">Remarks</label></td>
                    <td class="sales-entry-field-cell"><asp:TextBox ID="txtRemarks" runat="server" CssClass="text-input" MaxLength="1000"></asp:TextBox></td>
                </tr>
                <tr>
                    <td class="sales-entry-label-cell"><label>Loaded sale</label></td>
                    <td colspan="3" class="sales-entry-field-cell"><asp:Label ID="lblLoadedSaleInfo" runat="server" CssClass="status-message"></asp:Label></td>
                </tr>
            </table>

            <div class="sales-top-summary-block">
                <table class="sales-totals-table sales-totals-table-compact">
                    <thead>
                        <tr>
                            <th>Gross</th>
                            <th>Discount</th>
                            <th id="thReturnGstHeader" runat="server"><asp:Literal ID="litReturnGstHeader" runat="server" Text="GST"></asp:Literal></th>
                            <th>Total Return</th>
                        </tr>
                    </thead>
                    <tbody>
                        <tr>
                            <td><asp:Label ID="lblGrossAmount" runat="server" ClientIDMode="Static">0.00</asp:Label></td>
                            <td><asp:Label ID="lblLineDiscount" runat="server" ClientIDMode="Static">0.00</asp:Label></td>
                            <td id="tdReturnGstAmount" runat="server"><asp:Label ID="lblReturnGstAmount" runat="server" ClientIDMode="Static">0.00</asp:Label></td>
                            <td><asp:Label ID="lblGrandTotal" runat="server" ClientIDMode="Static">0.00</asp:Label></td>
                        </tr>
                    </tbody>
                </table>
            </div>
        </article>

        <div class="sales-register-main-shell sales-return-main-shell">
            <article class="panel-card sales-search-pane sales-search-pane-compact sales-register-search-pane">
                <div class="section-heading-inline">
                    <h3>Sold Items</h3>
                    <p>Load a sales invoice and pick the items you want to return.</p>
                </div>

                <div class="sales-search-results sales-fixed-list">
                    <div class="grid-shell sales-search-grid">
                        <asp:GridView ID="gvSearchProducts" runat="server" AutoGenerateColumns="false"
                            CssClass="data-grid data-grid-clickable sales-search-results-grid compact-entry-grid"
                            GridLines="None" DataKeyNames="ProductId"
                            EmptyDataText="Load a sales invoice to see its sold items.">
                            <Columns>
                                <asp:TemplateField HeaderText="Sold item">
                                    <ItemTemplate>
                                        <div class="entry-card entry-card-search">
                                            <div class="entry-card-title"><span class="entry-kind-prefix"><%# If(Convert.ToBoolean(Eval("IsServiceItem")), "Service", "Product") %></span><span class="entry-kind-separator"> - </span><%# Eval("ProductName") %></div>
                                            <div class="entry-card-meta">
                                                <span>Barcode: <%# If(String.IsNullOrWhiteSpace(Convert.ToString(Eval("Barcode"))), "-", Eval("Barcode")) %></span>
                                                <span>Sold qty: <%# String.Format(Globalization.CultureInfo.InvariantCulture, "{0:N2}", Eval("ReturnableQty")) %></span>
                                                <span>Rate: <%# String.Format(Globalization.CultureInfo.InvariantCulture, "{0:N2}", Eval("Rate")) %></span>
                                            </div>
                                        </div>
                                    </ItemTemplate>
                                    <ItemStyle CssClass="entry-card-cell" />
                                </asp:TemplateField>
                                <asp:TemplateField>
                                    <ItemTemplate>
                                        <asp:LinkButton ID="btnAddProduct" runat="server" CommandName="AddProduct" CssClass="icon-action icon-action-add" ToolTip="Add product"
                                            CommandArgument='<%# CType(Container, GridViewRow).RowIndex %>' CausesValidation="false" OnClientClick="if(window.event){window.event.cancelBubble=true;} if(event&&event.stopPropagation){event.stopPropagation();}">
                                            <svg viewBox="0 0 24 24" focusable="false" aria-hidden="true"><path d="M19 11H13V5h-2v6H5v2h6v6h2v-6h6z"></path></svg>
                                        </asp:LinkButton>
                                    </ItemTemplate>
                                    <HeaderStyle CssClass="grid-col-action" />
                                    <ItemStyle CssClass="grid-col-action" />
                                </asp:TemplateField>
                            </Columns>
                        </asp:GridView>
                    </div>
                </div>
            </article>

            <article class="panel-card sales-items-pane sales-items-pane-compact sales-register-cart-pane">
                <div class="sales-items-scroll sales-fixed-list">
                    <div class="grid-shell sales-lines-shell">
                        <asp:GridView ID="gvInvoiceLines" runat="server" AutoGenerateColumns="false" ShowHeader="false"
                            CssClass="data-grid sales-lines-grid compact-entry-grid"
                            GridLines="None" DataKeyNames="ProductId"
                            EmptyDataText="Add products by barcode or search to start the return.">
                            <Columns>
                                <asp:TemplateField HeaderText="Return item">
                                    <ItemTemplate>
                                        <div class="entry-card entry-card-line">
                                            <div class="entry-card-title"><span class="entry-kind-prefix"><%# If(Convert.ToBoolean(Eval("IsServiceItem")), "Service", "Product") %></span><span class="entry-kind-separator"> - </span><%# Eval("ProductName") %></div>
                                            <div class="entry-card-meta">
                                                <span>Barcode: <%# If(String.IsNullOrWhiteSpace(Convert.ToString(Eval("Barcode"))), "-", Eval("Barcode")) %></span>
                                                <span>Max qty: <%# String.Format(Globalization.CultureInfo.InvariantCulture, "{0:N2}", Eval("ReturnableQty")) %></span>
                                            </div>
                                            <div class="entry-line-metrics">
                                                <div class="entry-line-metric"><span class="entry-line-label">Qty</span><asp:TextBox ID="txtLineQty" runat="server" CssClass="text-input line-input js-sales-line grid-qty-input entry-line-input" Text='<%# Eval("Qty", "{0:0.00}") %>' AutoPostBack="true" oninput="window.evoShUpdateSalesTotals&&window.evoShUpdateSalesTotals();" OnTextChanged="InvoiceLineChanged"></asp:TextBox></div>
                                                <div class="entry-line-metric"><span class="entry-line-label">Rate</span><asp:TextBox ID="txtLineRate" runat="server" CssClass="text-input line-input js-sales-line grid-cost-input entry-line-input" Text='<%# Eval("Rate", "{0:0.00}") %>' ReadOnly="true" ToolTip="Loaded from original sales invoice"></asp:TextBox></div>
                                                <div class="entry-line-metric"><span class="entry-line-label">Discount</span><asp:TextBox ID="txtLineDiscount" runat="server" CssClass="text-input line-input js-sales-line grid-cost-input entry-line-input" Text='<%# Eval("DiscountPerUnit", "{0:0.00}") %>' ReadOnly="true" ToolTip="Loaded from original sales invoice"></asp:TextBox></div>
                                                <div class="entry-line-metric"><span class="entry-line-label">Amount</span><span class="entry-line-value js-line-amount"><%# String.Format(Globalization.CultureInfo.InvariantCulture, "{0:N2}", Eval("Amount")) %></span></div>
                                            </div>
                                        </div>
                                    </ItemTemplate>
                                    <ItemStyle CssClass="entry-card-cell" />
                                </asp:TemplateField>
                                <asp:TemplateField>
                                    <ItemTemplate>
                                        <asp:LinkButton ID="btnRemoveLine" runat="server" CommandName="Delete" CssClass="icon-action icon-action-remove" ToolTip="Remove item"
                                            CausesValidation="false"><svg viewBox="0 0 24 24" focusable="false" aria-hidden="true"><path d="M19 11H5v2h14z"></path></svg></asp:LinkButton>
                                    </ItemTemplate>
                                    <HeaderStyle CssClass="grid-col-action" />
                                    <ItemStyle CssClass="grid-col-action" />
                                </asp:TemplateField>
                            </Columns>
                        </asp:GridView>
                    </div>
                </div>
            </article>

        </div>

            <asp:Panel ID="pnlReplacementWorkflow" runat="server" CssClass="panel-card sales-search-pane sales-search-pane-compact sales-replacement-panel">
                <div class="section-heading-inline">
                    <h3>Replacement Sale</h3>
                    <p>Add new sale items against the return and settle the net amount on one screen.</p>
                </div>

                <table class="sales-entry-table sales-product-entry-table">
                    <tr>
                        <td class="sales-entry-label-cell"><label for="txtReplacementBarcodeEntry">Barcode</label></td>
                        <td class="sales-entry-field-cell sales-barcode-cell">
                            <asp:TextBox ID="txtReplacementBarcodeEntry" runat="server" CssClass="text-input sales-scan-input" AutoPostBack="true" MaxLength="50"></asp:TextBox>
                        </td>
                        <td class="sales-entry-label-cell"><label for="txtReplacementProductSearch">Product name</label></td>
                        <td class="sales-entry-field-cell sales-product-search-cell">
                            <asp:TextBox ID="txtReplacementProductSearch" runat="server" CssClass="text-input sales-product-search-input" MaxLength="200"></asp:TextBox>
                        </td>
                        <td class="sales-search-button-cell">
                            <asp:Button ID="btnSearchReplacementProducts" runat="server" Text="Search" CssClass="button button-secondary button-inline sales-search-button" />
                        </td>
                    </tr>
                </table>

                <div class="sales-workspace sales-workspace-compact sales-register-three-shell sales-register-main-shell-nested">
                    <article class="panel-card sales-search-pane sales-search-pane-compact sales-register-search-pane">
                        <div class="sales-pane-heading">
                            <h3>Replacement items</h3>
                            <span>Search and add the new sale items</span>
                        </div>
                        <div class="sales-search-results sales-fixed-list">
                            <div class="grid-shell sales-search-grid">
                                <asp:GridView ID="gvReplacementSearchProducts" runat="server" AutoGenerateColumns="false"
                                    CssClass="data-grid data-grid-clickable sales-search-results-grid compact-entry-grid"
                                    GridLines="None" DataKeyNames="ProductId"
                                    EmptyDataText="Search products to add replacement items.">
                                    <Columns>
                                        <asp:TemplateField HeaderText="Replacement item">
                                            <ItemTemplate>
                                                <div class="entry-card entry-card-search">
                                                    <div class="entry-card-title"><span class="entry-kind-prefix"><%# If(Convert.ToBoolean(Eval("IsServiceItem")), "Service", "Product") %></span><span class="entry-kind-separator"> - </span><%# Eval("ProductName") %></div>
                                                    <div class="entry-card-meta">
                                                        <span>Barcode: <%# If(String.IsNullOrWhiteSpace(Convert.ToString(Eval("Barcode"))), "-", Eval("Barcode")) %></span>
                                                        <span>On hand: <%# String.Format(Globalization.CultureInfo.InvariantCulture, "{0:N2}", Eval("QtyOnHand")) %></span>
                                                        <span>Rate: <%# String.Format(Globalization.CultureInfo.InvariantCulture, "{0:N2}", Eval("SalePrice")) %></span>
                                                    </div>
                                                </div>
                                            </ItemTemplate>
                                            <ItemStyle CssClass="entry-card-cell" />
                                        </asp:TemplateField>
                                        <asp:TemplateField>
                                            <ItemTemplate>
                                                <asp:LinkButton ID="btnAddReplacementProduct" runat="server" CommandName="AddProduct" CssClass="icon-action icon-action-add" ToolTip="Add product"
                                                    CommandArgument='<%# CType(Container, GridViewRow).RowIndex %>' CausesValidation="false" OnClientClick="if(window.event){window.event.cancelBubble=true;} if(event&&event.stopPropagation){event.stopPropagation();}">
                                                    <svg viewBox="0 0 24 24" focusable="false" aria-hidden="true"><path d="M19 11H13V5h-2v6H5v2h6v6h2v-6h6z"></path></svg>
                                                </asp:LinkButton>
                                            </ItemTemplate>
                                            <HeaderStyle CssClass="grid-col-action" />
                                            <ItemStyle CssClass="grid-col-action" />
                                        </asp:TemplateField>
                                    </Columns>
                                </asp:GridView>
                            </div>
                        </div>
                    </article>

                    <article class="panel-card sales-items-pane sales-items-pane-compact sales-register-cart-pane">
                        <div class="sales-pane-heading">
                            <h3>Replacement cart</h3>
                            <span>Adjust quantities and discount before saving</span>
                        </div>
                        <div class="sales-items-scroll sales-fixed-list">
                            <div class="grid-shell sales-lines-shell">
                                <asp:GridView ID="gvReplacementLines" runat="server" AutoGenerateColumns="false" ShowHeader="false"
                                    CssClass="data-grid sales-lines-grid compact-entry-grid"
                                    GridLines="None" DataKeyNames="ProductId"
                                    EmptyDataText="Add replacement sale items to continue.">
                                    <Columns>
                                        <asp:TemplateField HeaderText="Replacement draft item">
                                            <ItemTemplate>
                                                <div class="entry-card entry-card-line">
                                                    <div class="entry-card-title"><span class="entry-kind-prefix"><%# If(Convert.ToBoolean(Eval("IsServiceItem")), "Service", "Product") %></span><span class="entry-kind-separator"> - </span><%# Eval("ProductName") %></div>
                                                    <div class="entry-card-meta">
                                                        <span>Barcode: <%# If(String.IsNullOrWhiteSpace(Convert.ToString(Eval("Barcode"))), "-", Eval("Barcode")) %></span>
                                                    </div>
                                                    <div class="entry-line-metrics">
                                                        <div class="entry-line-metric"><span class="entry-line-label">Qty</span><asp:TextBox ID="txtLineQty" runat="server" CssClass="text-input line-input grid-qty-input entry-line-input" Text='<%# Eval("InvoiceQty", "{0:0.00}") %>' AutoPostBack="true" OnTextChanged="ReplacementLineChanged"></asp:TextBox></div>
                                                        <div class="entry-line-metric"><span class="entry-line-label">Bonus</span><asp:TextBox ID="txtLineBonusQty" runat="server" CssClass="text-input line-input grid-qty-input entry-line-input" Text='<%# Eval("BonusDisplayQty", "{0:0.00}") %>' AutoPostBack="true" OnTextChanged="ReplacementLineChanged"></asp:TextBox></div>
                                                        <div class="entry-line-metric"><span class="entry-line-label">Rate</span><span class="entry-line-value"><%# String.Format(Globalization.CultureInfo.InvariantCulture, "{0:N2}", Eval("Rate")) %></span></div>
                                                        <div class="entry-line-metric"><span class="entry-line-label">Discount %</span><asp:TextBox ID="txtLineDiscountPercent" runat="server" CssClass="text-input line-input grid-cost-input entry-line-input" Text='<%# Eval("DiscountPercent", "{0:0.00}") %>' AutoPostBack="true" OnTextChanged="ReplacementLineChanged"></asp:TextBox></div>
                                                        <div class="entry-line-metric"><span class="entry-line-label">Amount</span><span class="entry-line-value"><%# String.Format(Globalization.CultureInfo.InvariantCulture, "{0:N2}", Eval("Amount")) %></span></div>
                                                    </div>
                                                </div>
                                            </ItemTemplate>
                                            <ItemStyle CssClass="entry-card-cell" />
                                        </asp:TemplateField>
                                        <asp:TemplateField>
                                            <ItemTemplate>
                                                <asp:LinkButton ID="btnRemoveReplacementLine" runat="server" CommandName="Delete" CssClass="icon-action icon-action-remove" ToolTip="Remove item"
                                                    CausesValidation="false"><svg viewBox="0 0 24 24" focusable="false" aria-hidden="true"><path d="M19 11H5v2h14z"></path></svg></asp:LinkButton>
                                            </ItemTemplate>
                                            <HeaderStyle CssClass="grid-col-action" />
                                            <ItemStyle CssClass="grid-col-action" />
                                        </asp:TemplateField>
                                    </Columns>
                                </asp:GridView>
                            </div>
                        </div>
                    </article>

                    <article class="panel-card sales-detail-card sales-replacement-detail-card">
                        <div class="sales-pane-heading">
                            <h3>Settlement details</h3>
                            <span>Sales person, payment, settlement, and save action</span>
                        </div>
                        <div class="invoice-side-grid">
                            <div class="invoice-side-field">
                                <label for="ddlReplacementSalesPerson">Sales person</label>
                                <asp:DropDownList ID="ddlReplacementSalesPerson" runat="server" CssClass="text-input dropdown-input"></asp:DropDownList>
                            </div>
                            <div class="invoice-side-field">
                                <label for="ddlReplacementPaymentMethod">Payment method</label>
                                <asp:DropDownList ID="ddlReplacementPaymentMethod" runat="server" CssClass="text-input dropdown-input"></asp:DropDownList>
                            </div>
                            <div class="invoice-side-field">
                                <label for="txtReplacementCashReceived">Amount received</label>
                                <asp:TextBox ID="txtReplacementCashReceived" runat="server" CssClass="text-input" Text="0.00" AutoPostBack="true" OnTextChanged="ReplacementLineChanged"></asp:TextBox>
                            </div>
                            <div class="invoice-side-field invoice-side-field-wide">
                                <label for="txtReplacementRemarks">Sale remarks</label>
                                <asp:TextBox ID="txtReplacementRemarks" runat="server" CssClass="text-input" MaxLength="500"></asp:TextBox>
                            </div>
                        </div>
                        <div class="invoice-summary-table">
                            <div class="invoice-summary-row">
                                <span>Replacement sale</span>
                                <asp:Label ID="lblReplacementSaleTotal" runat="server" Text="0.00"></asp:Label>
                            </div>
                            <div class="invoice-summary-row">
                                <span><asp:Literal ID="litNetSettlementHeader" runat="server" Text="Net Refundable"></asp:Literal></span>
                                <asp:Label ID="lblNetSettlement" runat="server" Text="0.00"></asp:Label>
                            </div>
                            <div class="invoice-summary-row">
                                <span>Amount received</span>
                                <asp:Label ID="lblReplacementCashReceived" runat="server" Text="0.00"></asp:Label>
                            </div>
                            <div class="invoice-summary-row invoice-summary-row-strong">
                                <span><asp:Literal ID="litSettlementResultHeader" runat="server" Text="Change Return"></asp:Literal></span>
                                <asp:Label ID="lblSettlementResult" runat="server" Text="0.00"></asp:Label>
                            </div>
                        </div>
                        <div class="sales-summary-actions sales-summary-actions-inline sales-touch-actions">
                            <asp:Button ID="btnSaveInvoice" runat="server" Text="Save return" CssClass="button button-primary button-inline sales-touch-save-button" OnClientClick="if(this.disabled){return false;} var btn=this; window.setTimeout(function(){btn.disabled=true; btn.value='Saving...';}, 0);" />
                            <asp:Button ID="btnClearInvoice" runat="server" Text="Clear draft" CssClass="button button-secondary button-inline" CausesValidation="false" />
                        </div>
                    </article>
                </div>
            </asp:Panel>
        <article class="panel-card sales-summary-bar sales-summary-bar-compact">
            <asp:Panel ID="pnlDeleteReturn" runat="server" CssClass="voucher-delete-panel">
                <div class="security-divider"></div>
                <div class="section-heading-inline">
                    <h3>Delete Return</h3>
                    <p>Admins can soft-delete this return with a mandatory reason.</p>
                </div>
                <div class="security-form-grid">
                    <div>
                        <label for="txtDeleteReason">Delete reason</label>
                        <asp:TextBox ID="txtDeleteReason" runat="server" CssClass="text-input" TextMode="MultiLine" Rows="3" MaxLength="500"></asp:TextBox>
                    </div>
                </div>
                <div class="security-actions">
                    <asp:Button ID="btnDeleteReturn" runat="server" Text="Delete Return" CssClass="button button-danger button-inline"
                        OnClientClick="return confirm('Delete this sales return?');" CausesValidation="false" />
                </div>
            </asp:Panel>
        </article>
    </section>

    <script type="text/javascript">
        window.evoShSalesPage = true;
    </script>
</asp:Content>
