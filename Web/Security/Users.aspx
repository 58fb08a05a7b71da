<%@ Page Title="User Security" Language="VB" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" Inherits="Security_Users" MaintainScrollPositionOnPostBack="true" CodeBehind="Users.aspx.vb" %>

<asp:Content ID="Content1" ContentPlaceHolderID="TitleContent" runat="server">User Security</asp:Content>
<asp:Content ID="Content2" ContentPlaceHolderID="MainContent" runat="server">
    <section class="security-page">
        <div class="security-layout security-layout-stacked">
            <article class="panel-card security-card security-list-card">
                <div class="section-heading">
                    <div>
                        <h2>Login Users</h2>
                        <p>Create, edit, and reset access for application users.</p>
                    </div>
                </div>
                <asp:Label ID="lblUsersMessage" runat="server" CssClass="status-message" />
                <div class="security-grid-wrap grid-shell security-grid-shell">
                    <asp:GridView
                        ID="gvUsers"
                        runat="server"
                        AutoGenerateColumns="False"
                        CssClass="data-grid compact-grid security-users-grid"
                        DataKeyNames="LoginId"
                        OnRowCommand="gvUsers_RowCommand">
                        <Columns>
                            <asp:BoundField DataField="LoginId" HeaderText="Id" />
                            <asp:BoundField DataField="LoginName" HeaderText="Username" />
                            <asp:BoundField DataField="DisplayName" HeaderText="Display" />
                            <asp:BoundField DataField="StatusName" HeaderText="Status" />
                            <asp:BoundField DataField="MaxSalesDiscountPercent" HeaderText="Discount %" DataFormatString="{0:N2}" />
                            <asp:TemplateField HeaderText="Roles">
                                <ItemTemplate><%# String.Join(", ", CType(Eval("RoleNames"), System.Collections.Generic.List(Of String)).ToArray()) %></ItemTemplate>
                            </asp:TemplateField>
                            <asp:TemplateField HeaderText="Edit">
                                <ItemTemplate>
                                    <asp:LinkButton ID="btnEditUser" runat="server" CssClass="grid-icon-button" CommandName="EditUser" CommandArgument='<%# Eval("LoginId") %>' CausesValidation="False">
                                        <span class="grid-icon-button-glyph" aria-hidden="true">[]</span>
                                        <span class="grid-icon-button-text">Edit</span>
                                    </asp:LinkButton>
                                </ItemTemplate>
                            </asp:TemplateField>
                        </Columns>
                    </asp:GridView>
                </div>
            </article>

            <article class="panel-card security-card security-form-card">
                <div class="section-heading">
                    <div>
                        <h2>Login Setup</h2>
                        <p>Use linked account, app roles, and status in one place.</p>
                    </div>
                </div>
                <asp:HiddenField ID="hfLoginId" runat="server" />
                <div class="security-form-grid security-form-grid-three">
                    <div>
                        <label for="txtLoginName">Username</label>
                        <asp:TextBox ID="txtLoginName" runat="server" CssClass="text-input" MaxLength="100" />
                    </div>
                    <div>
                        <label for="txtPassword">Password</label>
                        <asp:TextBox ID="txtPassword" runat="server" CssClass="text-input" TextMode="Password" MaxLength="200" />
                    </div>
                    <div>
                        <label for="ddlAccount">Linked account</label>
                        <asp:DropDownList ID="ddlAccount" runat="server" CssClass="text-input" />
                        <asp:RequiredFieldValidator
                            ID="rfvAccount"
                            runat="server"
                            ControlToValidate="ddlAccount"
                            InitialValue=""
                            ErrorMessage="Linked account is required."
                            CssClass="field-validation"
                            Display="Dynamic" />
                    </div>
                    <div>
                        <label for="ddlStatus">Status</label>
                        <asp:DropDownList ID="ddlStatus" runat="server" CssClass="text-input" />
                    </div>
                    <div>
                        <label for="txtMaxSalesDiscountPercent">Max sales discount %</label>
                        <asp:TextBox ID="txtMaxSalesDiscountPercent" runat="server" CssClass="text-input" Text="0.00" />
                    </div>
                    <div class="checkbox-stack security-checkbox-field">
                        <label class="checkbox-row"><asp:CheckBox ID="chkOtp" runat="server" /><span>Require OTP verification</span></label>
                        <label class="checkbox-row"><asp:CheckBox ID="chkAllowBonusItems" runat="server" /><span>Allow bonus items in sales invoice</span></label>
                    </div>
                </div>

                <div class="security-checklist">
                    <h3>Branch access and roles</h3>
                    <p>Assign each branch separately. Users only see the branches configured here.</p>
                    <asp:Repeater ID="rptBranchRoles" runat="server">
                        <HeaderTemplate>
                            <div class="branch-role-grid branch-role-grid-header">
                                <span>Branch</span>
                                <span>Access</span>
                                <span>Role</span>
                            </div>
                        </HeaderTemplate>
                        <ItemTemplate>
                            <div class="branch-role-grid">
                                <span class="branch-role-name"><%# Eval("Name") %></span>
                                <span>
                                    <asp:CheckBox ID="chkBranchEnabled" runat="server" />
                                </span>
                                <span>
                                    <asp:HiddenField ID="hidBranchId" runat="server" Value='<%# Eval("Id") %>' />
                                    <asp:DropDownList ID="ddlBranchRole" runat="server" CssClass="text-input branch-role-select" />
                                </span>
                            </div>
                        </ItemTemplate>
                    </asp:Repeater>
                </div>

                <div class="security-actions">
                    <asp:Button ID="btnSaveUser" runat="server" Text="Save Login" CssClass="button button-primary" OnClick="btnSaveUser_Click" />
                    <asp:Button ID="btnNewUser" runat="server" Text="New Login" CssClass="button button-secondary" CausesValidation="false" OnClick="btnNewUser_Click" />
                </div>
                <asp:Label ID="lblUsersFormMessage" runat="server" CssClass="status-message security-inline-status" />

                <div class="security-divider"></div>

                <div class="section-heading section-heading-inline">
                    <div>
                        <h3>Admin Password Reset</h3>
                        <p>Reset the selected user password without deleting the login.</p>
                    </div>
                </div>
                <div class="security-reset-row">
                    <div>
                        <label for="txtResetPassword">New password</label>
                        <asp:TextBox ID="txtResetPassword" runat="server" CssClass="text-input" TextMode="Password" MaxLength="200" />
                    </div>
                    <div class="align-end">
                        <asp:Button ID="btnResetPassword" runat="server" Text="Reset Password" CssClass="button button-secondary" OnClick="btnResetPassword_Click" />
                    </div>
                </div>
            </article>
        </div>
    </section>
</asp:Content>
