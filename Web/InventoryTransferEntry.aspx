<%@ Page Language="VB" MasterPageFile="~/MasterPages/Site.master" MaintainScrollPositionOnPostBack="true" AutoEventWireup="false" EnableViewState="true" ViewStateMode="Enabled" CodeBehind="InventoryTransferEntry.aspx.vb" Inherits="InventoryTransferEntry" %>

<asp:Content ID="TitleContent" ContentPlaceHolderID="TitleContent" runat="server">Inventory Transfer</asp:Content>

<asp:Content ID="MainContent" ContentPlaceHolderID="MainContent" runat="server">
    <section class="sales-pos-screen sales-pos-compact purchase-pos-screen">
        <asp:HiddenField ID="hfDraftId" runat="server" ClientIDMode="Static" />
        <script type="text/javascript">
            (function () {
                function getElement(id) {
                    return document.getElementById(id);
                }

                window.syncTransferBranchSelection = function () {
                    var source = getElement("<%= ddlToBranch.ClientID %>");
                    var hidden = getElement("<%= hidSelectedToBranch.ClientID %>");
                    if (source && hidden && source.value) {
                        hidden.value = source.value;
                    }
                };

                document.addEventListener("DOMContentLoaded", function () {
                    var source = getElement("<%= ddlToBranch.ClientID %>");
                    var hidden = getElement("<%= hidSelectedToBranch.ClientID %>");
                    if (source && hidden && source.value) {
                        hidden.value = source.value;
                    }
                });
            })();
        </script>
        <asp:Label ID="lblMessage" runat="server" CssClass="status-message"></asp:Label>
        <asp:HiddenField ID="hidTransferId" runat="server" />
        <asp:HiddenField ID="hidSelectedToBranch" runat="server" />

        <div class="sales-pos-layout">
            <article class="panel-card sales-list-card section-spacing">
                <div class="sales-pane-heading">
                    <div class="sales-pane-heading-main">
                        <span>Dark entry workspace aligned with the Sales voucher flow</span>
                    </div>
                </div>
                <table class="form-table sales-entry-table">
                    <tr>
                        <td class="field-label">Scan Barcode</td>
                        <td class="field-input scan-cell"><asp:TextBox ID="txtBarcodeEntry" runat="server" CssClass="text-input sales-scan-input" AutoPostBack="true" MaxLength="50"></asp:TextBox></td>
                        <td class="sales-search-button-cell" rowspan="2"><asp:Button ID="btnSearchProducts" runat="server" Text="Search" CssClass="button button-secondary button-inline sales-search-button" /></td>
                    </tr>
                    <tr>
                        <td class="field-label scan-product-label sales-search-label">Search Item Name</td>
                        <td class="field-input sales-search-cell"><asp:TextBox ID="txtProductSearch" runat="server" CssClass="text-input sales-product-search-input purchase-product-name-input" MaxLength="200"></asp:TextBox></td>
                    </tr>
                </table>
                <div class="sales-search-results sales-fixed-list">
                    <div class="grid-shell sales-search-grid">
                        <asp:GridView ID="gvSearchProducts" runat="server" AutoGenerateColumns="False" CssClass="data-grid data-grid-clickable sales-search-results-grid purchase-search-grid compact-entry-grid" GridLines="None" DataKeyNames="ProductId" EmptyDataText="No products found.">
                            <Columns>
                                <asp:TemplateField HeaderText="Item">
                                    <ItemStyle CssClass="entry-card-cell" />
                                    <ItemTemplate>
                                        <div class="entry-card entry-card-search">
                                            <div class="entry-card-title"><span class="entry-kind-prefix">Product</span><span class="entry-kind-separator"> - </span><%#: Eval("ProductName") %></div>
                                            <div class="entry-card-meta">
                                                <span>Barcode: <%#: If(String.IsNullOrWhiteSpace(Convert.ToString(Eval("Barcode"))), "-", Eval("Barcode")) %></span>
                                                <span><%#: If(String.IsNullOrWhiteSpace(Convert.ToString(Eval("BatchNo"))), "Batch: -", "Batch: " & Convert.ToString(Eval("BatchNo"))) %></span>
                                                <span><%# If(Eval("ExpiryDate") Is Nothing OrElse Eval("ExpiryDate") Is DBNull.Value, "Expiry: -", If(String.IsNullOrWhiteSpace(Convert.ToString(Eval("ExpiryDate"))), "Expiry: -", "Expiry: " & String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:MM/dd/yyyy}", Eval("ExpiryDate")))) %></span>
                                                <span>On hand: <%# String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:N2}", Eval("QtyOnHand")) %></span>
                                                <span>Rate: <%# String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:N2}", Eval("PurchasePrice")) %></span>
                                            </div>
                                        </div>
                                    </ItemTemplate>
                                </asp:TemplateField>
                                <asp:TemplateField HeaderStyle-CssClass="grid-col-action" ItemStyle-CssClass="grid-col-action" HeaderText="">
                                    <ItemTemplate>
                                        <asp:LinkButton ID="btnAddProduct" runat="server" OnClientClick='<%# String.Concat("document.getElementById(""", hidSelectedToBranch.ClientID, """).value=document.getElementById(""", ddlToBranch.ClientID, """).value; if(window.event){window.event.cancelBubble=true;} if(event&&event.stopPropagation){event.stopPropagation();}") %>' CommandName="AddProduct" CommandArgument="<%# CType(Container, GridViewRow).RowIndex %>" CssClass="icon-action icon-action-add" ToolTip="Add product" CausesValidation="false">
                                            <svg viewBox="0 0 24 24" focusable="false" aria-hidden="true"><path d="M19 11H13V5h-2v6H5v2h6v6h2v-6h6z"></path></svg>
                                        </asp:LinkButton>
                                    </ItemTemplate>
                                </asp:TemplateField>
                            </Columns>
                        </asp:GridView>
                    </div>
                </div>
                <div class="sales-list-panel">
                    <div class="grid-shell sales-lines-grid-shell">
                        <asp:GridView ID="gvTransferLines" runat="server" AutoGenerateColumns="False" CssClass="data-grid sales-lines-grid purchase-lines-grid compact-entry-grid" GridLines="None" ShowHeader="False" DataKeyNames="ProductId" EmptyDataText="Add products by barcode or search to start the transfer.">
                            <Columns>
                                <asp:TemplateField HeaderText="Draft item">
                                    <ItemStyle CssClass="entry-card-cell" />
                                    <ItemTemplate>
                                        <div class="entry-card entry-card-line">
                                            <div class="entry-card-title"><span class="entry-kind-prefix"><%# If(Convert.ToBoolean(Eval("IsServiceItem")), "Service", "Product") %></span><span class="entry-kind-separator"> - </span><%#: Eval("ProductName") %></div>
                                            <div class="entry-card-meta">
                                                <span>Barcode: <%#: If(String.IsNullOrWhiteSpace(Convert.ToString(Eval("Barcode"))), "-", Eval("Barcode")) %></span>
                                                <span><%#: If(String.IsNullOrWhiteSpace(Convert.ToString(Eval("BatchNo"))), "Batch: -", "Batch: " & Convert.ToString(Eval("BatchNo"))) %></span>
                                                <span><%# If(Eval("ExpiryDate") Is Nothing OrElse Eval("ExpiryDate") Is DBNull.Value, "Expiry: -", If(String.IsNullOrWhiteSpace(Convert.ToString(Eval("ExpiryDate"))), "Expiry: -", "Expiry: " & String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:MM/dd/yyyy}", Eval("ExpiryDate")))) %></span>
                                                <span>On hand: <%# String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:N2}", Eval("QtyOnHand")) %></span>
                                            </div>
                                            <div class="entry-line-metrics">
                                                <div class="entry-line-metric"><span class="entry-line-label">Qty</span><asp:TextBox ID="txtLineQty" runat="server" Text='<%# Eval("Qty", "{0:0.00}") %>' CssClass="text-input line-input grid-qty-input entry-line-input" AutoPostBack="true" OnTextChanged="LineChanged" /></div>
                                                <div class="entry-line-metric"><span class="entry-line-label">Rate</span><span class="entry-line-value"><%# String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:N2}", Eval("Rate")) %></span></div>
                                                <div class="entry-line-metric"><span class="entry-line-label">Amount</span><span class="entry-line-value"><%# String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:N2}", Eval("Amount")) %></span></div>
                                            </div>
                                        </div>
                                    </ItemTemplate>
                                </asp:TemplateField>
                                <asp:TemplateField HeaderStyle-CssClass="grid-col-action" ItemStyle-CssClass="grid-col-action" HeaderText="">
                                    <ItemTemplate>
                                        <asp:LinkButton ID="btnRemoveLine" runat="server" CommandName="Delete" CssClass="icon-action icon-action-remove" ToolTip="Remove item" CausesValidation="false">
                                            <svg viewBox="0 0 24 24" focusable="false" aria-hidden="true"><path d="M19 11H5v2h14z"></path></svg>
                                        </asp:LinkButton>
                                    </ItemTemplate>
                                </asp:TemplateField>
                            </Columns>
                        </asp:GridView>
                    </div>
                </div>
            </article>

            <article class="panel-card sales-detail-card">
                <div class="sales-pane-heading">
                    <h3><asp:Literal ID="litHeading" runat="server" Text="Inventory transfer"></asp:Literal></h3>
                    <span>Branches, transfer date, remarks, and totals</span>
                </div>
                <asp:Panel ID="pnlAudit" runat="server" CssClass="voucher-audit-panel voucher-audit-panel-tight">
                    <div class="voucher-audit-grid">
                        <div><label>Created</label><asp:Label ID="lblCreatedAudit" runat="server" CssClass="voucher-audit-value" /></div>
                        <div><label>Last updated</label><asp:Label ID="lblModifiedAudit" runat="server" CssClass="voucher-audit-value" /></div>
                    </div>
                </asp:Panel>
                <div class="invoice-side-grid">
                    <div class="invoice-side-field">
                        <label>From branch</label>
                        <div class="invoice-side-stat"><asp:Label ID="lblFromBranch" runat="server" CssClass="invoice-side-stat-value invoice-side-stat-value-small"></asp:Label></div>
                    </div>
                    <div class="invoice-side-field">
                        <label for="ddlToBranch">To branch</label>
                        <asp:DropDownList ID="ddlToBranch" runat="server" CssClass="text-input dropdown-input" onchange="syncTransferBranchSelection();"></asp:DropDownList>
                    </div>
                    <div class="invoice-side-field">
                        <label for="txtTransferDate">Transfer date</label>
                        <asp:TextBox ID="txtTransferDate" runat="server" CssClass="text-input" TextMode="Date"></asp:TextBox>
                    </div>
                    <div class="invoice-side-field invoice-side-field-wide">
                        <label for="txtRemarks">Remarks</label>
                        <asp:TextBox ID="txtRemarks" runat="server" CssClass="text-input" MaxLength="1000"></asp:TextBox>
                    </div>
                </div>
                <div class="invoice-summary-table">
                    <div class="invoice-summary-row">
                        <span>Qty total</span>
                        <asp:Label ID="lblQtyTotal" runat="server" Text="0.00"></asp:Label>
                    </div>
                    <div class="invoice-summary-row invoice-summary-row-strong">
                        <span>Total</span>
                        <asp:Label ID="lblGrandTotal" runat="server" Text="0.00"></asp:Label>
                    </div>
                </div>
                <div class="sales-summary-actions sales-summary-actions-inline sales-touch-actions">
                    <asp:Button ID="btnSaveTransfer" runat="server" Text="Save transfer" CssClass="button button-primary button-inline sales-touch-save-button" OnClientClick="if(this.disabled){return false;} this.disabled=true; this.value='Saving...';" />
                    <asp:Button ID="btnClearTransfer" runat="server" Text="Clear draft" CssClass="button button-secondary button-inline" CausesValidation="false" />
                </div>
            </article>
        </div>

        <asp:Panel ID="pnlDeleteTransfer" runat="server" CssClass="panel-card voucher-delete-panel inventory-transfer-delete-panel">
            <div class="section-heading-inline"><h3>Delete Transfer</h3><p>Admins can soft-delete this transfer with a mandatory reason.</p></div>
            <div class="security-form-grid"><div><label for="txtDeleteReason">Delete reason</label><asp:TextBox ID="txtDeleteReason" runat="server" CssClass="text-input" TextMode="MultiLine" Rows="3" MaxLength="500"></asp:TextBox></div></div>
            <div class="security-actions"><asp:Button ID="btnDeleteTransfer" runat="server" Text="Delete Transfer" CssClass="button button-danger button-inline" CausesValidation="false" OnClientClick="return confirm('Delete this inventory transfer?');" /></div>
        </asp:Panel>
    </section>
</asp:Content>
