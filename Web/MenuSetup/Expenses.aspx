<%@ Page Title="Expenses" Language="vb" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" CodeBehind="Expenses.aspx.vb" Inherits="MenuSetup_Expenses" %>

<asp:Content ID="TitleContent" ContentPlaceHolderID="TitleContent" runat="server">Expenses</asp:Content>

<asp:Content ID="MainContent" ContentPlaceHolderID="MainContent" runat="server">
    <section class="module-shell">
        <article class="panel-card module-list">
            <div class="module-header">
                <div>
                    <span class="eyebrow">Menu setup</span>
                    <h2>Existing expenses</h2>
                </div>
                <asp:Button ID="btnNew" runat="server" Text="New expense" CssClass="button button-primary button-inline" CausesValidation="false" />
            </div>

            <div class="grid-shell">
                <asp:GridView ID="gvExpenses" runat="server" AutoGenerateColumns="False" CssClass="data-grid compact-grid data-grid-clickable setup-master-grid" GridLines="None" DataKeyNames="Id" EmptyDataText="No expenses found yet.">
                    <Columns>
                        <asp:BoundField DataField="Name" HeaderText="Expense" HeaderStyle-CssClass="setup-name-col" ItemStyle-CssClass="master-name-cell setup-name-col" />
                        <asp:BoundField DataField="ExpenseCategoryName" HeaderText="Primary Category" HeaderStyle-CssClass="setup-category-col" ItemStyle-CssClass="setup-category-col" />
                        <asp:TemplateField HeaderStyle-CssClass="hidden-grid-select" ItemStyle-CssClass="hidden-grid-select">
                            <ItemTemplate>
                                <asp:LinkButton ID="btnRowSelect" runat="server" CommandName="Select" CausesValidation="false" CssClass="hidden-row-select" TabIndex="-1" aria-hidden="true" />
                            </ItemTemplate>
                        </asp:TemplateField>
                    </Columns>
                </asp:GridView>
            </div>
        </article>

        <article class="panel-card module-form">
            <div class="module-header">
                <div>
                    <span class="eyebrow">Details</span>
                    <h2>Expense editor</h2>
                </div>
            </div>

            <asp:ValidationSummary ID="ValidationSummary1" runat="server" CssClass="validation-summary" />
            <asp:Label ID="lblMessage" runat="server" CssClass="status-message" />
            <asp:HiddenField ID="hfExpenseId" runat="server" />

            <div class="master-editor-sections">
                <section class="master-editor-section">
                    <div class="master-editor-section-title">
                        <span class="eyebrow">Identity</span>
                        <h3>Expense details</h3>
                    </div>
                    <div class="form-grid master-editor-grid">
                        <div class="form-span-2">
                            <label for="txtName">Expense name</label>
                            <asp:TextBox ID="txtName" runat="server" CssClass="text-input" />
                            <asp:RequiredFieldValidator ID="rfvName" runat="server" ControlToValidate="txtName" CssClass="field-error" Display="Dynamic" ErrorMessage="Expense name is required." />
                        </div>

                        <div class="form-span-2">
                            <label for="ddlExpenseCategory">Primary category</label>
                            <asp:DropDownList ID="ddlExpenseCategory" runat="server" CssClass="text-input" />
                        </div>
                    </div>
                </section>
            </div>

            <div class="action-row">
                <asp:Button ID="btnSave" runat="server" Text="Save expense" CssClass="button button-primary button-inline" />
                <asp:Button ID="btnClear" runat="server" Text="Clear" CssClass="button button-secondary button-inline" CausesValidation="false" />
                <asp:Button ID="btnDelete" runat="server" Text="Delete" CssClass="button button-danger button-inline" CausesValidation="false" />
            </div>
        </article>
    </section>
</asp:Content>
