<%@ Page Title="Menu Configuration" Language="VB" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" CodeBehind="MenuConfiguration.aspx.vb" Inherits="Security_MenuConfiguration" MaintainScrollPositionOnPostBack="true" %>

<asp:Content ID="Content1" ContentPlaceHolderID="TitleContent" runat="server">Menu Configuration</asp:Content>
<asp:Content ID="Content2" ContentPlaceHolderID="MainContent" runat="server">
    <section class="security-page">
        <article class="panel-card security-card">
            <div class="section-heading">
                <div>
                    <h2>Menu Configuration</h2>
                    <p>Control menu access in grouped sections so sidebar behavior is easier to review and maintain.</p>
                </div>
            </div>
            <asp:Label ID="lblMenuMessage" runat="server" CssClass="status-message" />
            <div class="menu-config-groups">
                <asp:Repeater ID="rptMenuGroups" runat="server">
                    <ItemTemplate>
                        <section class="security-segment-card menu-config-section">
                            <div class="security-segment-heading">
                                <div>
                                    <h3><%# Eval("Title") %></h3>
                                    <p><%# Eval("Description") %></p>
                                </div>
                            </div>
                            <asp:Repeater ID="rptMenus" runat="server" DataSource='<%# Eval("Menus") %>' OnItemDataBound="rptMenus_ItemDataBound">
                                <HeaderTemplate><div class="menu-config-list"></HeaderTemplate>
                                <ItemTemplate>
                                    <div class="menu-config-row">
                                        <div class="menu-config-copy">
                                            <asp:HiddenField ID="hidMenuKey" runat="server" Value='<%# Eval("MenuKey") %>' />
                                            <strong><%# Eval("MenuTitle") %></strong>
                                            <small><%# Eval("MenuKey") %> Â· <%# Eval("MenuUrl") %></small>
                                        </div>
                                        <div class="menu-config-control">
                                            <label>Permission</label>
                                            <asp:DropDownList ID="ddlPermissionKey" runat="server" CssClass="text-input menu-permission-dropdown" />
                                        </div>
                                        <div class="menu-config-toggle">
                                            <label>Visible</label>
                                            <label class="checkbox-row"><asp:CheckBox ID="chkIsEnabled" runat="server" Checked='<%# Eval("IsEnabled") %>' /><span>Enabled</span></label>
                                        </div>
                                    </div>
                                </ItemTemplate>
                                <FooterTemplate></div></FooterTemplate>
                            </asp:Repeater>
                        </section>
                    </ItemTemplate>
                </asp:Repeater>
            </div>
            <div class="security-actions">
                <asp:Button ID="btnSaveMenus" runat="server" Text="Save Menu Setup" CssClass="button button-primary" OnClick="btnSaveMenus_Click" />
            </div>
        </article>
    </section>
</asp:Content>
