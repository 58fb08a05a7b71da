<%@ Page Title="Branches" Language="VB" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" CodeBehind="Branches.aspx.vb" Inherits="Setup_BranchesPage" %>
<asp:Content ID="BranchesTitleContent" ContentPlaceHolderID="TitleContent" runat="server">Branches</asp:Content>
<asp:Content ID="BranchesMainContent" ContentPlaceHolderID="MainContent" runat="server">
    <section class="module-shell">
        <article class="panel-card module-list-pane">
            <div class="module-header">
                <div>
                    <span class="eyebrow">Setup</span>
                    <h2>Existing branches</h2>
                </div>
            </div>
            <div class="history-grid-shell">
                <asp:GridView ID="gvBranches" runat="server" AutoGenerateColumns="False" CssClass="data-grid history-grid" GridLines="None" EmptyDataText="No branches found.">
                    <Columns>
                        <asp:BoundField DataField="BranchId" HeaderText="Branch #" />
                        <asp:BoundField DataField="BranchName" HeaderText="Branch name" />
                        <asp:BoundField DataField="GSTPercentage" HeaderText="GST %" DataFormatString="{0:N2}" />
                        <asp:BoundField DataField="ContactNumber" HeaderText="Contact" />
                        <asp:HyperLinkField HeaderText="Edit" DataNavigateUrlFields="BranchId" DataNavigateUrlFormatString="~/Setup/Branches.aspx?Id={0}" Text="Edit" />
                    </Columns>
                </asp:GridView>
            </div>
        </article>

        <article class="panel-card module-form-pane">
            <asp:HiddenField ID="hidBranchId" runat="server" />
            <div class="module-header">
                <div>
                    <span class="eyebrow">Setup</span>
                    <h2><asp:Literal ID="litEditorHeading" runat="server" Text="Branch Editor" /></h2>
                </div>
            </div>
            <asp:Label ID="lblMessage" runat="server" CssClass="status-message" />

            <div class="security-form-grid security-form-grid-three">
                <div>
                    <label for="txtBranchName">Branch name</label>
                    <asp:TextBox ID="txtBranchName" runat="server" CssClass="text-input" MaxLength="200" />
                </div>
                <div>
                    <label for="txtGstPercentage">GST percentage</label>
                    <asp:TextBox ID="txtGstPercentage" runat="server" CssClass="text-input" Text="0.00" />
                </div>
                <div>
                    <label for="txtContactNumber">Contact number</label>
                    <asp:TextBox ID="txtContactNumber" runat="server" CssClass="text-input" MaxLength="100" />
                </div>
                <div>
                    <label for="txtEmailAddress">Email address</label>
                    <asp:TextBox ID="txtEmailAddress" runat="server" CssClass="text-input" MaxLength="200" />
                    <asp:RegularExpressionValidator ID="revEmailAddress" runat="server" ControlToValidate="txtEmailAddress" ValidationExpression="^$|^[^@\s]+@[^@\s]+\.[^@\s]+$" ErrorMessage="Enter a valid email address." Display="Dynamic" CssClass="field-validation-error" />
                </div>
                <div>
                    <label for="txtLogoUrl">Logo URL</label>
                    <asp:TextBox ID="txtLogoUrl" runat="server" CssClass="text-input" MaxLength="500" />
                </div>
            </div>

            <div class="security-form-grid security-form-grid-three">
                <div>
                    <label for="fuBranchLogo">Upload logo</label>
                    <asp:FileUpload ID="fuBranchLogo" runat="server" CssClass="text-input" />
                </div>
                <div class="align-end">
                    <asp:Button ID="btnUploadLogo" runat="server" Text="Upload logo" CssClass="button button-secondary" CausesValidation="false" />
                </div>
            </div>

            <asp:Panel ID="pnlLogoPreview" runat="server" CssClass="branch-logo-preview">
                <div class="section-heading section-heading-inline">
                    <div>
                        <h3>Current Logo</h3>
                        <p>Delete the branch logo if you want to replace it.</p>
                    </div>
                </div>
                <div class="branch-logo-preview-card">
                    <asp:Image ID="imgBranchLogo" runat="server" CssClass="branch-logo-preview-image" />
                    <div class="branch-logo-preview-actions">
                        <asp:HyperLink ID="lnkBranchLogo" runat="server" Target="_blank" CssClass="button button-secondary button-small">Open logo</asp:HyperLink>
                        <asp:Button ID="btnDeleteLogo" runat="server" Text="Delete logo" CssClass="button button-secondary button-small" CausesValidation="false" />
                    </div>
                </div>
            </asp:Panel>

            <div class="security-form-grid">
                <div>
                    <label for="txtAddress">Address</label>
                    <asp:TextBox ID="txtAddress" runat="server" CssClass="text-input" TextMode="MultiLine" Rows="3" />
                </div>
            </div>

            <div class="security-form-grid">
                <div>
                    <label for="txtSalesInvoiceTerms1">Sales invoice terms 1</label>
                    <asp:TextBox ID="txtSalesInvoiceTerms1" runat="server" CssClass="text-input" MaxLength="500" />
                </div>
                <div>
                    <label for="txtSalesInvoiceTerms2">Sales invoice terms 2</label>
                    <asp:TextBox ID="txtSalesInvoiceTerms2" runat="server" CssClass="text-input" MaxLength="500" />
                </div>
            </div>

            <div class="security-form-grid security-form-grid-three">
                <div>
                    <label for="txtSalesReturnDaysLimit">Sales return days limit</label>
                    <asp:TextBox ID="txtSalesReturnDaysLimit" runat="server" CssClass="text-input" Text="0" />
                </div>
                <div>
                    <label for="txtInvoiceDeleteDaysLimit">Invoice delete days limit</label>
                    <asp:TextBox ID="txtInvoiceDeleteDaysLimit" runat="server" CssClass="text-input" Text="0" />
                </div>
                <div>
                    <label for="txtBackEntryDaysLimit">Back entry days limit</label>
                    <asp:TextBox ID="txtBackEntryDaysLimit" runat="server" CssClass="text-input" Text="0" />
                </div>
            </div>

            <div class="security-form-grid">
                <div class="form-span-2">
                    <label class="checkbox-row">
                        <asp:CheckBox ID="chkIncludeGstOnSalesReturnAmount" runat="server" />
                        <span>Include branch GST in sales return amount</span>
                    </label>
                    <label class="checkbox-row">
                        <asp:CheckBox ID="chkShowBatchOnSalesInvoice" runat="server" />
                        <span>Show batch number on sales invoice print</span>
                    </label>
                    <label class="checkbox-row">
                        <asp:CheckBox ID="chkShowExpiryOnSalesInvoice" runat="server" />
                        <span>Show expiry date on sales invoice print</span>
                    </label>
                    <label class="checkbox-row">
                        <asp:CheckBox ID="chkRestrictSalesToAvailableQty" runat="server" />
                        <span>Link sales with available quantity</span>
                    </label>
                </div>
            </div>

            <div class="security-actions">
                <asp:Button ID="btnSave" runat="server" Text="Save branch" CssClass="button button-primary" />
                <asp:Button ID="btnClear" runat="server" Text="New branch" CssClass="button button-secondary" CausesValidation="false" />
            </div>
        </article>
    </section>
</asp:Content>
