<%@ Page Language="vb" AutoEventWireup="false" MasterPageFile="~/MasterPages/Site.master" CodeBehind="Index.aspx.vb" Inherits="Suppliers_Index" %>
<asp:Content ID="Content1" ContentPlaceHolderID="TitleContent" runat="server">
    Suppliers
</asp:Content>

<asp:Content ID="Content2" ContentPlaceHolderID="MainContent" runat="server">
    <section class="module-shell master-module-shell">
        <article class="panel-card module-list master-module-list">
            <div class="module-header">
                <div><h2>Existing suppliers</h2></div>
                <asp:Button ID="btnNew" runat="server" Text="New supplier" CssClass="button button-primary button-inline" CausesValidation="false" />
            </div>
            <div class="master-search-row">
                <div class="master-search-field">
                    <label for="txtSupplierSearch">Search supplier</label>
                    <asp:TextBox ID="txtSupplierSearch" runat="server" CssClass="text-input" AutoPostBack="true" />
                </div>
            </div>
            <div class="grid-shell">
                <asp:GridView ID="gvSuppliers" runat="server" AutoGenerateColumns="false" CssClass="data-grid compact-grid supplier-master-grid data-grid-clickable" GridLines="None" DataKeyNames="AccountId" EmptyDataText="No suppliers found yet.">
                    <Columns>
                        <asp:BoundField DataField="Name" HeaderText="Supplier" HeaderStyle-CssClass="master-name-col" ItemStyle-CssClass="master-name-cell master-name-col" />
                        <asp:BoundField DataField="MobileNo" HeaderText="Mobile" HeaderStyle-CssClass="master-mobile-col" ItemStyle-CssClass="master-mobile-col" />
                        <asp:CheckBoxField DataField="IsInactive" HeaderText="Inactive" HeaderStyle-CssClass="inactive-col" ItemStyle-CssClass="inactive-col" />
                        <asp:TemplateField HeaderStyle-CssClass="hidden-grid-select" ItemStyle-CssClass="hidden-grid-select">
                            <ItemTemplate>
                                <asp:LinkButton ID="btnRowSelect" runat="server" CommandName="Select" CausesValidation="false" CssClass="hidden-row-select" TabIndex="-1" aria-hidden="true" />
                            </ItemTemplate>
                        </asp:TemplateField>
                    </Columns>
                </asp:GridView>
            </div>
        </article>

        <article class="panel-card module-form customer-editor-card master-editor-card">
            <div class="module-header"><div><h2>Supplier details</h2></div></div>
            <asp:ValidationSummary ID="ValidationSummary1" runat="server" CssClass="validation-summary" />
            <asp:Label ID="lblMessage" runat="server" CssClass="status-message" />
            <asp:HiddenField ID="hfSupplierId" runat="server" />
            <div class="master-editor-sections">
                <section class="master-editor-section">
                    <div class="master-editor-section-title">
                        <span class="eyebrow">Identity</span>
                        <h3>Core supplier profile</h3>
                    </div>
                    <div class="form-grid master-editor-grid master-editor-grid-wide">
                        <div class="form-span-2"><label for="txtName">Supplier name</label><asp:TextBox ID="txtName" runat="server" CssClass="text-input" MaxLength="200" /><asp:RequiredFieldValidator ID="rfvName" runat="server" ControlToValidate="txtName" ErrorMessage="Supplier name is required." Display="Dynamic" CssClass="field-error" /></div>
                        <div class="form-span-2"><label for="txtUrduName">Urdu name</label><asp:TextBox ID="txtUrduName" runat="server" CssClass="text-input" MaxLength="200" /></div>
                        <div><label for="txtCnic">SSN</label><asp:TextBox ID="txtCnic" runat="server" CssClass="text-input" MaxLength="100" /></div>
                        <div><label for="ddlSupplierCategory">Category</label><asp:DropDownList ID="ddlSupplierCategory" runat="server" CssClass="text-input dropdown-input" /><asp:RequiredFieldValidator ID="rfvSupplierCategory" runat="server" ControlToValidate="ddlSupplierCategory" InitialValue="" ErrorMessage="Supplier category is required." Display="Dynamic" CssClass="field-error" /></div>
                    </div>
                </section>
                <section class="master-editor-section">
                    <div class="master-editor-section-title">
                        <span class="eyebrow">Contact</span>
                        <h3>Phone, email, and address</h3>
                    </div>
                    <div class="form-grid master-editor-grid master-editor-grid-wide">
                        <div><label for="txtPhone">Phone no.</label><asp:TextBox ID="txtPhone" runat="server" CssClass="text-input" MaxLength="100" /></div>
                        <div><label for="txtMobile">Mobile no.</label><asp:TextBox ID="txtMobile" runat="server" CssClass="text-input" MaxLength="100" /></div>
                        <div><label for="txtEmailAddress">Email address</label><asp:TextBox ID="txtEmailAddress" runat="server" CssClass="text-input" MaxLength="200" /><asp:RegularExpressionValidator ID="revEmailAddress" runat="server" ControlToValidate="txtEmailAddress" ValidationExpression="^$|^[^@\s]+@[^@\s]+\.[^@\s]+$" ErrorMessage="Enter a valid email address." Display="Dynamic" CssClass="field-validation-error" /></div>
                        <div class="form-span-2"><label for="txtAddress">Address</label><asp:TextBox ID="txtAddress" runat="server" CssClass="text-input" TextMode="MultiLine" Rows="3" MaxLength="500" /></div>
                    </div>
                </section>
                <section class="master-editor-section">
                    <div class="master-editor-section-title">
                        <span class="eyebrow">Balances</span>
                        <h3>Opening and status</h3>
                    </div>
                    <div class="form-grid master-editor-grid">
                        <div><label for="txtOpeningBalance">Opening balance</label><asp:TextBox ID="txtOpeningBalance" runat="server" CssClass="text-input" Text="0.00" /></div>
                        <div><label>Balance side</label><asp:RadioButtonList ID="rblBalanceSide" runat="server" RepeatDirection="Horizontal" CssClass="radio-list"><asp:ListItem Value="Dr" Selected="True">Dr</asp:ListItem><asp:ListItem Value="Cr">Cr</asp:ListItem></asp:RadioButtonList></div>
                        <div class="form-span-2"><label class="checkbox-row"><asp:CheckBox ID="chkInactive" runat="server" /><span>Mark this supplier as inactive</span></label></div>
                    </div>
                </section>
            </div>
            <div class="action-row"><asp:Button ID="btnSave" runat="server" Text="Save supplier" CssClass="button button-primary button-inline" /><asp:Button ID="btnClear" runat="server" Text="Clear" CssClass="button button-secondary button-inline" CausesValidation="false" /><asp:Button ID="btnDelete" runat="server" Text="Delete" CssClass="button button-danger button-inline" CausesValidation="false" /></div>
        </article>
    </section>
</asp:Content>
