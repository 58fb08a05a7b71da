<%@ Page Language="VB" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" CodeBehind="AccountCategories.aspx.vb" Inherits="Setup_AccountCategories" %>

<asp:Content ID="Content1" ContentPlaceHolderID="TitleContent" runat="server">
    Account Categories
</asp:Content>
<asp:Content ID="Content2" ContentPlaceHolderID="MainContent" runat="server">
    <section class="module-shell master-module-shell">
        <article class="panel-card module-list master-module-list">
            <div class="module-header">
                <div><h2>Existing account categories</h2></div>
                <asp:Button ID="btnNew" runat="server" Text="New category" CssClass="button button-primary button-inline" CausesValidation="false" />
            </div>
            <div class="master-search-row">
                <div class="master-search-field">
                    <label for="txtCategorySearch">Search category</label>
                    <asp:TextBox ID="txtCategorySearch" runat="server" CssClass="text-input" AutoPostBack="true" />
                </div>
            </div>
            <div class="grid-shell">
                <asp:GridView
                    ID="gvCategories"
                    runat="server"
                    AutoGenerateColumns="False"
                    CssClass="data-grid compact-grid master-data-grid data-grid-clickable"
                    GridLines="None"
                    DataKeyNames="CategoryId"
                    EmptyDataText="No account categories found.">
                    <Columns>
                        <asp:BoundField DataField="CategoryName" HeaderText="Category" HeaderStyle-CssClass="master-name-col" ItemStyle-CssClass="master-name-cell master-name-col" />
                        <asp:CheckBoxField DataField="AppliesToCustomer" HeaderText="Customer" HeaderStyle-CssClass="inactive-col" ItemStyle-CssClass="inactive-col" />
                        <asp:CheckBoxField DataField="AppliesToSupplier" HeaderText="Supplier" HeaderStyle-CssClass="inactive-col" ItemStyle-CssClass="inactive-col" />
                        <asp:CheckBoxField DataField="AppliesToEmployee" HeaderText="Employee" HeaderStyle-CssClass="inactive-col" ItemStyle-CssClass="inactive-col" />
                        <asp:CheckBoxField DataField="IsSalesPerson" HeaderText="Salesman" HeaderStyle-CssClass="inactive-col" ItemStyle-CssClass="inactive-col" />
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
            <div class="module-header"><div><h2>Category details</h2></div></div>
            <asp:ValidationSummary ID="ValidationSummary1" runat="server" CssClass="validation-summary" />
            <asp:Label ID="lblMessage" runat="server" CssClass="status-message" />
            <asp:HiddenField ID="hfCategoryId" runat="server" />
            <div class="master-editor-sections">
                <section class="master-editor-section">
                    <div class="master-editor-section-title">
                        <span class="eyebrow">Identity</span>
                        <h3>Shared account category</h3>
                    </div>
                    <div class="form-grid master-editor-grid master-editor-grid-wide">
                        <div class="form-span-2"><label for="txtCategoryName">Category name</label><asp:TextBox ID="txtCategoryName" runat="server" CssClass="text-input" MaxLength="100" /><asp:RequiredFieldValidator ID="rfvCategoryName" runat="server" ControlToValidate="txtCategoryName" ErrorMessage="Category name is required." Display="Dynamic" CssClass="field-error" /></div>
                    </div>
                </section>
                <section class="master-editor-section">
                    <div class="master-editor-section-title">
                        <span class="eyebrow">Applies To</span>
                        <h3>Area selection</h3>
                    </div>
                    <div class="form-grid master-editor-grid">
                        <div><label class="checkbox-row"><asp:CheckBox ID="chkCustomer" runat="server" /><span>Customer</span></label></div>
                        <div><label class="checkbox-row"><asp:CheckBox ID="chkSupplier" runat="server" /><span>Supplier</span></label></div>
                        <div><label class="checkbox-row"><asp:CheckBox ID="chkEmployee" runat="server" /><span>Employee</span></label></div>
                        <div><label class="checkbox-row"><asp:CheckBox ID="chkSalesPerson" runat="server" /><span>Sales person category</span></label></div>
                        <div><label class="checkbox-row"><asp:CheckBox ID="chkInactive" runat="server" /><span>Mark this category inactive</span></label></div>
                    </div>
                </section>
            </div>
            <div class="action-row">
                <asp:Button ID="btnSave" runat="server" Text="Save category" CssClass="button button-primary button-inline" />
                <asp:Button ID="btnClear" runat="server" Text="Clear" CssClass="button button-secondary button-inline" CausesValidation="false" />
                <asp:Button ID="btnDelete" runat="server" Text="Delete" CssClass="button button-danger button-inline" CausesValidation="false" />
            </div>
        </article>
    </section>
</asp:Content>
