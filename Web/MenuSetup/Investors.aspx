<%@ Page Language="vb" AutoEventWireup="false" MasterPageFile="~/MasterPages/Site.master" CodeBehind="MenuSetup_Investors.aspx.vb" Inherits="MenuSetup_Investors" Trace="false" %>

<%@ MasterType TypeName="SiteMaster" %>

<asp:Content ID="InvestorsTitle" ContentPlaceHolderID="TitleContent" runat="server">
    Investors
</asp:Content>

<asp:Content ID="InvestorsMain" ContentPlaceHolderID="MainContent" runat="server">
    <section class="module-shell master-module-shell">
        <article class="panel-card module-list master-module-list">
            <div class="module-header">
                <div><h2>Existing investors</h2></div>
                <asp:Button ID="btnNew" runat="server" Text="New investor" CssClass="button button-primary button-inline" CausesValidation="false" />
            </div>
            <div class="master-search-row">
                <div class="master-search-field">
                    <label for="txtInvestorSearch">Search investor</label>
                    <asp:TextBox ID="txtInvestorSearch" runat="server" CssClass="text-input" AutoPostBack="True" />
                </div>
            </div>

            <div class="grid-shell">
                <asp:GridView ID="gvInvestors" runat="server" AutoGenerateColumns="false" CssClass="data-grid compact-grid customer-master-grid data-grid-clickable setup-master-grid" GridLines="None" DataKeyNames="AccountId" EmptyDataText="No investors found yet.">
                    <Columns>
                        <asp:BoundField DataField="Name" HeaderText="Investor">
                            <HeaderStyle CssClass="setup-name-col" />
                            <ItemStyle CssClass="master-name-cell setup-name-col" />
                        </asp:BoundField>
                        <asp:BoundField DataField="InvestmentAmount" HeaderText="Investment" DataFormatString="{0:N2}">
                            <HeaderStyle CssClass="setup-amount-col" />
                            <ItemStyle CssClass="setup-amount-col" />
                        </asp:BoundField>
                        <asp:BoundField DataField="SharePercent" HeaderText="Share %" DataFormatString="{0:N2}">
                            <HeaderStyle CssClass="setup-amount-col" />
                            <ItemStyle CssClass="setup-amount-col" />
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
                </asp:GridView>
            </div>
        </article>

        <article class="panel-card module-form customer-editor-card master-editor-card">
            <div class="module-header">
                <div><h2>Investor details</h2></div>
            </div>

            <asp:ValidationSummary ID="ValidationSummary1" runat="server" CssClass="validation-summary" />
            <asp:Label ID="lblMessage" runat="server" CssClass="status-message" />
            <asp:HiddenField ID="hfInvestorId" runat="server" />

            <div class="master-editor-sections">
                <section class="master-editor-section">
                    <div class="master-editor-section-title">
                        <span class="eyebrow">Identity</span>
                        <h3>Investor profile</h3>
                    </div>
                    <div class="form-grid master-editor-grid master-editor-grid-wide">
                        <div class="form-span-2">
                            <label for="txtName">Investor name</label>
                            <asp:TextBox ID="txtName" runat="server" CssClass="text-input" MaxLength="200" />
                            <asp:RequiredFieldValidator ID="rfvName" runat="server" ControlToValidate="txtName" ErrorMessage="Investor name is required." Display="Dynamic" CssClass="field-error" />
                        </div>
                        <div>
                            <label for="txtPhone">Phone no.</label>
                            <asp:TextBox ID="txtPhone" runat="server" CssClass="text-input" MaxLength="100" />
                        </div>
                        <div>
                            <label for="txtMobile">Mobile no.</label>
                            <asp:TextBox ID="txtMobile" runat="server" CssClass="text-input" MaxLength="100" />
                        </div>
                        <div class="form-span-2">
                            <label for="txtAddress">Address</label>
                            <asp:TextBox ID="txtAddress" runat="server" CssClass="text-input" TextMode="MultiLine" Rows="3" MaxLength="500" />
                        </div>
                    </div>
                </section>
                <section class="master-editor-section">
                    <div class="master-editor-section-title">
                        <span class="eyebrow">Investment</span>
                        <h3>Opening and status</h3>
                    </div>
                    <div class="form-grid master-editor-grid">
                        <div>
                            <label for="txtInvestmentAmount">Investment amount</label>
                            <asp:TextBox ID="txtInvestmentAmount" runat="server" CssClass="text-input" Text="0.00" />
                        </div>
                        <div>
                            <label>Balance side</label>
                            <asp:RadioButtonList ID="rblBalanceSide" runat="server" RepeatDirection="Horizontal" CssClass="radio-list">
                                <asp:ListItem Value="Dr" Selected="True">Dr</asp:ListItem>
                                <asp:ListItem Value="Cr">Cr</asp:ListItem>
                            </asp:RadioButtonList>
                        </div>
                        <div class="form-span-2">
                            <label class="checkbox-row">
                                <asp:CheckBox ID="chkInactive" runat="server" />
                                <span>Mark this investor as inactive</span>
                            </label>
                        </div>
                    </div>
                </section>
            </div>

            <div class="action-row">
                <asp:Button ID="btnSave" runat="server" Text="Save investor" CssClass="button button-primary button-inline" />
                <asp:Button ID="btnClear" runat="server" Text="Clear" CssClass="button button-secondary button-inline" CausesValidation="false" />
                <asp:Button ID="btnDelete" runat="server" Text="Delete" CssClass="button button-danger button-inline" CausesValidation="false" />
            </div>
        </article>
    </section>
</asp:Content>
