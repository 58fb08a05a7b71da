<%@ Page Language="vb" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" Inherits="Employees_Index" CodeBehind="Index.aspx.vb" %>

<asp:Content ID="TitleContent" ContentPlaceHolderID="TitleContent" runat="server">
    Employees
</asp:Content>
<asp:Content ID="MainContent" ContentPlaceHolderID="MainContent" runat="server">
    <section class="module-shell master-module-shell">
        <article class="panel-card module-list master-module-list">
            <div class="module-header"><div><h2>Existing employees</h2></div><asp:Button ID="btnNew" runat="server" Text="New employee" CssClass="button button-primary button-inline" CausesValidation="false" /></div>
            <div class="master-search-row">
                <div class="master-search-field">
                    <label for="txtEmployeeSearch">Search employee</label>
                    <asp:TextBox ID="txtEmployeeSearch" runat="server" CssClass="text-input" AutoPostBack="true" />
                </div>
            </div>
            <div class="grid-shell"><asp:GridView ID="gvEmployees" runat="server" AutoGenerateColumns="false" CssClass="data-grid compact-grid employee-master-grid data-grid-clickable" GridLines="None" DataKeyNames="AccountId" EmptyDataText="No employees found yet.">
                    <Columns>
                        <asp:BoundField DataField="Name" HeaderText="Employee">
                            <HeaderStyle CssClass="master-name-col" />
                            <ItemStyle CssClass="master-name-cell master-name-col" />
                        </asp:BoundField>
                        <asp:BoundField DataField="EmployeeCategory" HeaderText="Category">
                            <HeaderStyle CssClass="employee-category-col" />
                            <ItemStyle CssClass="employee-category-col" />
                        </asp:BoundField>
                        <asp:BoundField DataField="MobileNo" HeaderText="Mobile">
                            <HeaderStyle CssClass="master-mobile-col" />
                            <ItemStyle CssClass="master-mobile-col" />
                        </asp:BoundField>
                        <asp:CheckBoxField DataField="IsInactive" HeaderText="Inactive">
                            <HeaderStyle CssClass="inactive-col" />
                            <ItemStyle CssClass="inactive-col" />
                        </asp:CheckBoxField>
                        <asp:TemplateField>
                            <ItemTemplate>
                                <asp:LinkButton ID="btnRowSelect" runat="server" CommandName="Select" CausesValidation="false" CssClass="hidden-row-select" TabIndex="-1" aria-hidden="true"></asp:LinkButton>
                            </ItemTemplate>
                            <HeaderStyle CssClass="hidden-grid-select" />
                            <ItemStyle CssClass="hidden-grid-select" />
                        </asp:TemplateField>
                    </Columns>
                </asp:GridView></div>
        </article>
        <article class="panel-card module-form customer-editor-card master-editor-card">
            <div class="module-header"><div><h2>Employee details</h2></div></div>
            <asp:ValidationSummary ID="ValidationSummary1" runat="server" CssClass="validation-summary" />
            <asp:Label ID="lblMessage" runat="server" CssClass="status-message" />
            <asp:HiddenField ID="hfEmployeeId" runat="server" />
            <div class="master-editor-sections">
                <section class="master-editor-section">
                    <div class="master-editor-section-title">
                        <span class="eyebrow">Identity</span>
                        <h3>Employee profile</h3>
                    </div>
                    <div class="form-grid master-editor-grid master-editor-grid-wide">
                        <div class="form-span-2"><label for="txtName">Employee name</label><asp:TextBox ID="txtName" runat="server" CssClass="text-input" MaxLength="200" /><asp:RequiredFieldValidator ID="rfvName" runat="server" ControlToValidate="txtName" ErrorMessage="Employee name is required." Display="Dynamic" CssClass="field-error" /></div>
                        <div><label for="txtContactPerson">Contact person</label><asp:TextBox ID="txtContactPerson" runat="server" CssClass="text-input" MaxLength="200" /></div>
                        <div><label for="txtContactNo">Contact no.</label><asp:TextBox ID="txtContactNo" runat="server" CssClass="text-input" MaxLength="100" /></div>
                        <div><label for="txtCnic">SSN</label><asp:TextBox ID="txtCnic" runat="server" CssClass="text-input" MaxLength="100" /></div>
                        <div><label for="ddlEmployeeCategory">Category</label><asp:DropDownList ID="ddlEmployeeCategory" runat="server" CssClass="text-input dropdown-input" /><asp:RequiredFieldValidator ID="rfvEmployeeCategory" runat="server" ControlToValidate="ddlEmployeeCategory" InitialValue="" ErrorMessage="Employee category is required." Display="Dynamic" CssClass="field-error" /></div>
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
                        <span class="eyebrow">Pay & Status</span>
                        <h3>Opening balance and allowances</h3>
                    </div>
                    <div class="form-grid master-editor-grid master-editor-grid-wide">
                        <div><label for="txtOpeningBalance">Opening balance</label><asp:TextBox ID="txtOpeningBalance" runat="server" CssClass="text-input" Text="0.00" /></div>
                        <div><label>Balance side</label><asp:RadioButtonList ID="rblBalanceSide" runat="server" RepeatDirection="Horizontal" CssClass="radio-list"><asp:ListItem Value="Dr" Selected="True">Dr</asp:ListItem><asp:ListItem Value="Cr">Cr</asp:ListItem></asp:RadioButtonList></div>
                        <div><label for="txtBasicSalary">Basic salary</label><asp:TextBox ID="txtBasicSalary" runat="server" CssClass="text-input" Text="0.00" /></div>
                        <div><label for="txtFuelAllowance">Fuel allowance</label><asp:TextBox ID="txtFuelAllowance" runat="server" CssClass="text-input" Text="0.00" /></div>
                        <div><label for="txtMobileAllowance">Mobile allowance</label><asp:TextBox ID="txtMobileAllowance" runat="server" CssClass="text-input" Text="0.00" /></div>
                        <div class="form-span-2"><label class="checkbox-row"><asp:CheckBox ID="chkInactive" runat="server" /><span>Mark this employee as inactive</span></label></div>
                    </div>
                </section>
            </div>
            <div class="action-row"><asp:Button ID="btnSave" runat="server" Text="Save employee" CssClass="button button-primary button-inline" /><asp:Button ID="btnClear" runat="server" Text="Clear" CssClass="button button-secondary button-inline" CausesValidation="false" /><asp:Button ID="btnDelete" runat="server" Text="Delete" CssClass="button button-danger button-inline" CausesValidation="false" /></div>
        </article>
    </section>
</asp:Content>
