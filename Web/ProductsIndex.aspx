<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MasterPages/Site.master" CodeBehind="Index.aspx.vb" Inherits="Products_Index" %>

<asp:Content ID="Content1" ContentPlaceHolderID="TitleContent" runat="Server">
    Products
</asp:Content>
<asp:Content ID="Content2" ContentPlaceHolderID="MainContent" runat="Server">
    <asp:Panel ID="pnlMigrationNotice" runat="server" Visible="false" CssClass="panel-card migration-notice">
        <span class="eyebrow">Database step required</span>
        <h2>Variant foundation tables are not ready yet</h2>
        <p>Run <strong>C:\Code\evoshx-modern\Database\001_product_variants_foundation.sql</strong> against the <strong>cynoro</strong> database, then refresh this page.</p>
        <asp:Label ID="lblMigrationError" runat="server" CssClass="status-message status-error"></asp:Label>
    </asp:Panel>

    <asp:Panel ID="pnlProductsWorkspace" runat="server">
        <section class="module-shell products-shell products-shell-compact">
            <article class="panel-card module-list product-family-card">
                <div class="module-header">
                    <div>
                        <span class="eyebrow">Catalog</span>
                        <h2>Base products</h2>
                    </div>
                </div>

                <label for="txtFamilySearch">Search family</label>
                <small class="muted">Search by family, variant, barcode, or product code.</small>
                <div class="inline-search-action">
                    <asp:TextBox ID="txtFamilySearch" runat="server" CssClass="text-input" MaxLength="200"></asp:TextBox>
                    <asp:Button ID="btnSearchFamilies" runat="server" Text="Search" CssClass="button button-secondary button-inline" CausesValidation="False" />
                </div>

                <div class="grid-shell">
                    <asp:GridView ID="gvFamilies" runat="server" AutoGenerateColumns="false" CssClass="data-grid compact-grid product-family-grid data-grid-clickable" GridLines="None" DataKeyNames="FamilyId" EmptyDataText="No product families found.">
                        <Columns>
                            <asp:BoundField DataField="FamilyName" HeaderText="Family">
                                <HeaderStyle CssClass="product-family-name-col" />
                                <ItemStyle CssClass="master-name-cell product-family-name-col" />
                            </asp:BoundField>
                            <asp:BoundField DataField="VariantCount" HeaderText="Variants">
                                <HeaderStyle CssClass="product-variant-count-col" />
                                <ItemStyle CssClass="product-variant-count-col" />
                            </asp:BoundField>
                            <asp:TemplateField HeaderStyle-CssClass="hidden-grid-select" ItemStyle-CssClass="hidden-grid-select">
                                <ItemTemplate>
                                    <asp:LinkButton ID="btnRowSelect" runat="server" CommandName="Select" CausesValidation="False" CssClass="hidden-row-select" TabIndex="-1" aria-hidden="true"></asp:LinkButton>
                                </ItemTemplate>
                            </asp:TemplateField>
                        </Columns>
                    </asp:GridView>
                </div>
            </article>

            <div class="products-stack">
                <article class="panel-card module-form product-editor-card product-editor-card-compact">
                    <div class="module-header">
                        <div><h2>Base product editor</h2></div>
                    </div>

                    <asp:Label ID="lblFamilyMessage" runat="server" CssClass="status-message"></asp:Label>
                    <asp:HiddenField ID="hfFamilyId" runat="server" />

                    <div class="form-grid">
                        <div>
                            <label for="txtFamilyName">Family name</label>
                            <asp:TextBox ID="txtFamilyName" runat="server" CssClass="text-input" MaxLength="200"></asp:TextBox>
                        </div>
                        <div>
                            <label for="txtFamilyDescription">Description</label>
                            <asp:TextBox ID="txtFamilyDescription" runat="server" CssClass="text-input product-description-input" TextMode="MultiLine" Rows="2" MaxLength="1000"></asp:TextBox>
                        </div>
                        <div>
                            <label for="ddlProductCategory">Category</label>
                            <asp:DropDownList ID="ddlProductCategory" runat="server" CssClass="text-input dropdown-input">
                                <asp:ListItem Value="1" Text="Regular"></asp:ListItem>
                                <asp:ListItem Value="2" Text="Repacking"></asp:ListItem>
                            </asp:DropDownList>
                        </div>
                        <div>
                            <label for="ddlGroup">Group</label>
                            <asp:DropDownList ID="ddlGroup" runat="server" CssClass="text-input dropdown-input">
                            </asp:DropDownList>
                        </div>
                        <div>
                            <label for="ddlSubGroup">Sub group</label>
                            <asp:DropDownList ID="ddlSubGroup" runat="server" CssClass="text-input dropdown-input">
                            </asp:DropDownList>
                        </div>
                        <div>
                            <label for="ddlCompany">Company</label>
                            <asp:DropDownList ID="ddlCompany" runat="server" CssClass="text-input dropdown-input">
                            </asp:DropDownList>
                        </div>
                    </div>

                    <div class="action-row">
                        <asp:Button ID="btnSaveFamily" runat="server" Text="Save family" CssClass="button button-primary button-inline" />
                        <asp:Button ID="btnClearFamily" runat="server" Text="Clear family" CssClass="button button-secondary button-inline" CausesValidation="False" />
                    </div>
                </article>

                <article class="panel-card module-form product-variant-card">
                    <div class="module-header">
                        <div>
                            <span class="eyebrow">Variants</span>
                            <h2>Sellable SKUs and barcodes</h2>
                        </div>
                    </div>

                    <asp:Label ID="lblVariantMessage" runat="server" CssClass="status-message"></asp:Label>
                    <asp:HiddenField ID="hfVariantId" runat="server" />

                    <div class="grid-shell variants-grid-shell">
                        <asp:GridView ID="gvVariants" runat="server" AutoGenerateColumns="false" CssClass="data-grid data-grid-clickable" GridLines="None" DataKeyNames="ProductId" EmptyDataText="No variants added yet.">
                            <Columns>
                                <asp:BoundField DataField="VariantName" HeaderText="Variant"></asp:BoundField>
                                <asp:BoundField DataField="Barcode" HeaderText="Barcode"></asp:BoundField>
                                <asp:BoundField DataField="SalePrice" HeaderText="Sale Price" DataFormatString="{0:N2}"></asp:BoundField>
                                <asp:BoundField DataField="NetSalePrice" HeaderText="Net Price" DataFormatString="{0:N2}"></asp:BoundField>
                                <asp:TemplateField HeaderStyle-CssClass="hidden-grid-select" ItemStyle-CssClass="hidden-grid-select">
                                    <ItemTemplate>
                                        <asp:LinkButton ID="btnRowSelect" runat="server" CommandName="Select" CausesValidation="False" CssClass="hidden-row-select" TabIndex="-1" aria-hidden="true"></asp:LinkButton>
                                    </ItemTemplate>
                                </asp:TemplateField>
                            </Columns>
                        </asp:GridView>
                    </div>

                    <div class="product-variant-editor">
                        <section class="product-editor-section">
                            <div class="product-editor-section-title">
                                <span class="eyebrow">Basics</span>
                                <h3>Identity and barcode</h3>
                            </div>

                            <div class="form-grid product-variant-grid product-variant-grid-basic">
                                <div>
                                    <label for="txtVariantName">Variant name</label>
                                    <asp:TextBox ID="txtVariantName" runat="server" CssClass="text-input" MaxLength="200"></asp:TextBox>
                                </div>
                                <div>
                                    <label for="txtVariantCode">Variant code</label>
                                    <asp:TextBox ID="txtVariantCode" runat="server" CssClass="text-input" MaxLength="100"></asp:TextBox>
                                </div>
                                <div class="form-span-2 barcode-field-shell">
                                    <div class="barcode-label-row">
                                        <label for="txtVariantBarcode">Barcode</label>
                                        <label class="checkbox-row checkbox-row-inline">
                                            <asp:CheckBox ID="chkAutoBarcode" runat="server" AutoPostBack="true" />
                                            <span>Auto barcode</span>
                                        </label>
                                    </div>
                                    <asp:TextBox ID="txtVariantBarcode" runat="server" CssClass="text-input" MaxLength="50"></asp:TextBox>
                                    <small class="muted">Auto barcode picks the last numeric barcode and increments it by 1.</small>
                                </div>
                            </div>
                        </section>

                        <section class="product-editor-section">
                            <div class="product-editor-section-title">
                                <span class="eyebrow">Pricing</span>
                                <h3>Sale, discount, and tax</h3>
                            </div>

                            <div class="form-grid product-variant-grid product-variant-grid-pricing">
                                <div>
                                    <label for="txtPurchasePrice">Purchase price</label>
                                    <asp:TextBox ID="txtPurchasePrice" runat="server" CssClass="text-input" Text="0.00"></asp:TextBox>
                                </div>
                                <div>
                                    <label for="txtSalePrice">Sale price</label>
                                    <asp:TextBox ID="txtSalePrice" runat="server" CssClass="text-input" Text="0.00"></asp:TextBox>
                                </div>
                                <div>
                                    <label for="txtDiscountPercent">Discount %</label>
                                    <asp:TextBox ID="txtDiscountPercent" runat="server" CssClass="text-input" Text="0.00"></asp:TextBox>
                                </div>
                                <div>
                                    <label for="txtMarketSalePrice">Market sale price</label>
                                    <asp:TextBox ID="txtMarketSalePrice" runat="server" CssClass="text-input" Text="0.00"></asp:TextBox>
                                </div>
                                <div>
                                    <label for="txtTaxPercent">Tax %</label>
                                    <asp:TextBox ID="txtTaxPercent" runat="server" CssClass="text-input" Text="0.00"></asp:TextBox>
                                    <small class="muted">Defaults from the current branch tax setup for new products.</small>
                                </div>
                            </div>
                        </section>

                        <section class="product-editor-section">
                            <div class="product-editor-section-title">
                                <span class="eyebrow">Stock & Units</span>
                                <h3>Behavior, selling unit, and status</h3>
                            </div>

                            <div class="form-grid product-variant-grid product-variant-grid-stock">
                                <div>
                                    <label for="txtUnitOfMeasure">Unit of measure</label>
                                    <asp:TextBox ID="txtUnitOfMeasure" runat="server" CssClass="text-input" MaxLength="50"></asp:TextBox>
                                </div>
                                <div>
                                    <label for="ddlItemType">Item type</label>
                                    <asp:DropDownList ID="ddlItemType" runat="server" CssClass="text-input dropdown-input">
                                        <asp:ListItem Value="0" Text="Stock product"></asp:ListItem>
                                        <asp:ListItem Value="1" Text="Service"></asp:ListItem>
                                    </asp:DropDownList>
                                </div>
                                <div>
                                    <label for="txtMinimumStock">Minimum stock</label>
                                    <asp:TextBox ID="txtMinimumStock" runat="server" CssClass="text-input" Text="0.00"></asp:TextBox>
                                </div>
                                <div>
                                    <label for="txtAlternateSaleUnit">Alternate sale unit</label>
                                    <asp:TextBox ID="txtAlternateSaleUnit" runat="server" CssClass="text-input" MaxLength="50"></asp:TextBox>
                                </div>
                                <div>
                                    <label for="txtAlternateSaleQty">Units per alternate sale</label>
                                    <asp:TextBox ID="txtAlternateSaleQty" runat="server" CssClass="text-input" Text="0.00"></asp:TextBox>
                                </div>
                                <div>
                                    <label for="txtAlternateSalePrice">Alternate sale price</label>
                                    <asp:TextBox ID="txtAlternateSalePrice" runat="server" CssClass="text-input" Text="0.00"></asp:TextBox>
                                </div>
                                <div>
                                    <label for="ddlVariantStatus">Status</label>
                                    <asp:DropDownList ID="ddlVariantStatus" runat="server" CssClass="text-input dropdown-input">
                                        <asp:ListItem Value="1" Text="Active"></asp:ListItem>
                                        <asp:ListItem Value="2" Text="Inactive"></asp:ListItem>
                                    </asp:DropDownList>
                                </div>
                                <div>
                                    <label for="txtVariantSortOrder">Sort order</label>
                                    <asp:TextBox ID="txtVariantSortOrder" runat="server" CssClass="text-input" Text="1"></asp:TextBox>
                                </div>
                                <div class="form-span-2 variant-checks variant-checks-compact">
                                    <label class="checkbox-row">
                                        <asp:CheckBox ID="chkExpirable" runat="server" />
                                        <span>Expirable variant</span>
                                    </label>
                                    <label class="checkbox-row">
                                        <asp:CheckBox ID="chkPrimaryVariant" runat="server" />
                                        <span>Primary/default variant for the family</span>
                                    </label>
                                    <label class="checkbox-row">
                                        <asp:CheckBox ID="chkTrackInventory" runat="server" />
                                        <span>Track inventory for this item</span>
                                    </label>
                                </div>
                            </div>
                        </section>
                    </div>

                    <div class="action-row">
                        <asp:Button ID="btnSaveVariant" runat="server" Text="Save variant" CssClass="button button-primary button-inline" />
                        <asp:Button ID="btnClearVariant" runat="server" Text="Clear variant" CssClass="button button-secondary button-inline" CausesValidation="False" />
                        <asp:Button ID="btnDeleteVariant" runat="server" Text="Delete variant" CssClass="button button-danger button-inline" CausesValidation="False" />
                    </div>
                </article>
            </div>
        </section>
    </asp:Panel>
</asp:Content>
