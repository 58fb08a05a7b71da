<%@ Page Title="Damage Item Entry" Language="vb" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" CodeBehind="DamageItemEntry.aspx.vb" Inherits="DamageItemEntryPage" MaintainScrollPositionOnPostBack="true" %>

<asp:Content ID="DamageEntryTitleContent" ContentPlaceHolderID="TitleContent" runat="server">Damage Item Entry</asp:Content>
<asp:Content ID="DamageEntryMainContent" ContentPlaceHolderID="MainContent" runat="server">
    <section class="security-page">
        <article class="panel-card security-card">
            <asp:HiddenField ID="hidDamageId" runat="server" />
            <div class="section-heading">
                <div>
                    <h2><asp:Literal ID="litHeading" runat="server" Text="New Damage Entry" /></h2>
                    <p>Capture damaged stock items and keep an auditable write-off record per branch.</p>
                </div>
                <asp:HyperLink ID="lnkBackToHistory" runat="server" CssClass="button button-secondary button-inline" NavigateUrl="~/DamageItems.aspx">Back to Damage History</asp:HyperLink>
            </div>

            <asp:Label ID="lblMessage" runat="server" CssClass="status-message" />

            <asp:Panel ID="pnlAudit" runat="server" CssClass="voucher-audit-panel">
                <div class="voucher-audit-grid">
                    <div>
                        <label>Created</label>
                        <asp:Label ID="lblCreatedAudit" runat="server" CssClass="voucher-audit-value" />
                    </div>
                    <div>
                        <label>Last updated</label>
                        <asp:Label ID="lblModifiedAudit" runat="server" CssClass="voucher-audit-value" />
                    </div>
                </div>
            </asp:Panel>

            <div class="security-form-grid security-form-grid-three">
                <div>
                    <label for="txtEntryDate">Damage date</label>
                    <asp:TextBox ID="txtEntryDate" runat="server" CssClass="text-input" TextMode="Date" />
                </div>
                <div>
                    <label for="txtProductSearch">Search item</label>
                    <div class="inline-search-group">
                        <asp:TextBox ID="txtProductSearch" runat="server" CssClass="text-input" placeholder="Name, barcode, code" MaxLength="200" />
                        <asp:Button ID="btnSearchProducts" runat="server" Text="Search" CssClass="button button-secondary button-inline" />
                    </div>
                </div>
                <div>
                    <label for="txtRemarks">Remarks</label>
                    <asp:TextBox ID="txtRemarks" runat="server" CssClass="text-input" MaxLength="500" />
                </div>
            </div>

            <div class="security-form-grid security-form-grid-two damage-entry-grid">
                <div>
                    <label>Matching products</label>
                    <div class="history-grid-shell">
                        <asp:GridView ID="gvSearchProducts" runat="server" AutoGenerateColumns="false" CssClass="data-grid data-grid-clickable damage-search-grid compact-entry-grid" GridLines="None" EmptyDataText="Search for a product to add it into the damage draft." DataKeyNames="ProductId" OnRowCommand="gvSearchProducts_RowCommand">
                            <Columns>
                                <asp:TemplateField HeaderText="Product">
                                    <ItemStyle CssClass="entry-card-cell" />
                                    <ItemTemplate>
                                        <div class="entry-card entry-card-search">
                                            <div class="entry-card-title"><span class="entry-kind-prefix">Product</span><span class="entry-kind-separator"> - </span><%#: Eval("ProductName") %></div>
                                            <div class="entry-card-meta">
                                                <span>Barcode: <%#: If(String.IsNullOrWhiteSpace(Convert.ToString(Eval("Barcode"))), "-", Eval("Barcode")) %></span>
                                                <span>Cost: <%# String.Format(Globalization.CultureInfo.InvariantCulture, "{0:N2}", Eval("PurchasePrice")) %></span>
                                            </div>
                                        </div>
                                    </ItemTemplate>
                                </asp:TemplateField>
                                <asp:TemplateField HeaderText="">
                                    <HeaderStyle CssClass="grid-col-action" />
                                    <ItemStyle CssClass="grid-col-action" />
                                    <ItemTemplate>
                                        <asp:LinkButton ID="btnAddProduct" runat="server" CommandName="AddProduct" CommandArgument='<%# CType(Container, GridViewRow).RowIndex %>' CssClass="icon-action icon-action-add" ToolTip="Add product" CausesValidation="false" OnClientClick="if(window.event){window.event.cancelBubble=true;} if(event&&event.stopPropagation){event.stopPropagation();}">
                                            <svg viewBox="0 0 24 24" focusable="false" aria-hidden="true"><path d="M19 11H13V5h-2v6H5v2h6v6h2v-6h6z"></path></svg>
                                        </asp:LinkButton>
                                    </ItemTemplate>
                                </asp:TemplateField>
                            </Columns>
                        </asp:GridView>
                    </div>
                </div>
                <div>
                    <label>Damage draft</label>
                    <div class="history-grid-shell">
                        <asp:GridView ID="gvDamageLines" runat="server" AutoGenerateColumns="false" ShowHeader="false" CssClass="data-grid damage-lines-grid compact-entry-grid" GridLines="None" EmptyDataText="No damage items added yet." ShowFooter="true" OnRowCommand="gvDamageLines_RowCommand" OnRowDataBound="gvDamageLines_RowDataBound">
                            <Columns>
                                <asp:TemplateField HeaderText="Draft item">
                                    <ItemStyle CssClass="entry-card-cell" />
                                    <ItemTemplate>
                                        <div class="entry-card entry-card-line">
                                            <div class="entry-card-title"><span class="entry-kind-prefix">Product</span><span class="entry-kind-separator"> - </span><%#: Eval("ProductName") %></div>
                                            <div class="entry-card-meta">
                                                <span>Barcode: <%#: If(String.IsNullOrWhiteSpace(Convert.ToString(Eval("Barcode"))), "-", Eval("Barcode")) %></span>
                                            </div>
                                            <div class="entry-line-metrics">
                                                <div class="entry-line-metric"><span class="entry-line-label">Qty</span><asp:TextBox ID="txtQty" runat="server" CssClass="text-input grid-qty-input entry-line-input" Text='<%# Eval("Qty", "{0:0.##}") %>' AutoPostBack="true" OnTextChanged="txtQty_TextChanged"></asp:TextBox></div>
                                                <div class="entry-line-metric"><span class="entry-line-label">Rate</span><span class="entry-line-value"><%# String.Format(Globalization.CultureInfo.InvariantCulture, "{0:N2}", Eval("Rate")) %></span></div>
                                                <div class="entry-line-metric"><span class="entry-line-label">Amount</span><span class="entry-line-value"><%# String.Format(Globalization.CultureInfo.InvariantCulture, "{0:N2}", Eval("Amount")) %></span></div>
                                            </div>
                                        </div>
                                    </ItemTemplate>
                                </asp:TemplateField>
                                <asp:TemplateField HeaderText="">
                                    <HeaderStyle CssClass="grid-col-action" />
                                    <ItemStyle CssClass="grid-col-action" />
                                    <ItemTemplate>
                                        <asp:LinkButton ID="btnRemoveLine" runat="server" CommandName="RemoveLine" CommandArgument='<%# CType(Container, GridViewRow).RowIndex %>' CssClass="icon-action icon-action-remove" ToolTip="Remove item" CausesValidation="false">
                                            <svg viewBox="0 0 24 24" focusable="false" aria-hidden="true"><path d="M19 11H5v2h14z"></path></svg>
                                        </asp:LinkButton>
                                    </ItemTemplate>
                                </asp:TemplateField>
                            </Columns>
                        </asp:GridView>
                    </div>
                    <div class="security-actions damage-draft-actions">
                        <asp:Button ID="btnSave" runat="server" Text="Save Damage Entry" CssClass="button button-primary button-inline" />
                        <asp:Button ID="btnClear" runat="server" Text="Clear" CssClass="button button-secondary button-inline" CausesValidation="false" />
                    </div>
                </div>
            </div>

            <asp:Panel ID="pnlDelete" runat="server" CssClass="voucher-delete-panel">
                <div class="security-divider"></div>
                <div class="section-heading-inline">
                    <h3>Delete Damage Entry</h3>
                    <p>Admins can soft-delete this damage entry with a mandatory reason.</p>
                </div>
                <div class="security-form-grid">
                    <div>
                        <label for="txtDeleteReason">Delete reason</label>
                        <asp:TextBox ID="txtDeleteReason" runat="server" CssClass="text-input" TextMode="MultiLine" Rows="3" MaxLength="500"></asp:TextBox>
                    </div>
                </div>
                <div class="security-actions">
                    <asp:Button ID="btnDelete" runat="server" Text="Delete Damage Entry" CssClass="button button-danger button-inline" CausesValidation="false" OnClientClick="return confirm('Delete this damage entry?');" />
                </div>
            </asp:Panel>
        </article>
    </section>
</asp:Content>
