<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MasterPages/Site.master" CodeBehind="Index.aspx.vb" Inherits="Help_IndexPage" Title="Help & Guide" %>

<asp:Content ContentPlaceHolderID="TitleContent" runat="server">Help &amp; Guide</asp:Content>

<asp:Content ContentPlaceHolderID="MainContent" runat="server">
    <section class="panel-card help-guide-panel">
        <div class="panel-card-header help-guide-hero">
            <div>
                <span class="section-kicker">Help Center</span>
                <h2>Vendro features and how to use them</h2>
                <p>Open this guide whenever you need a clear walkthrough of modules, workflows, controls, and reporting areas.</p>
            </div>
            <div class="help-guide-note">
                <strong>Maintenance note</strong>
                <span>This guide is driven from one shared help catalog so feature updates can be kept in sync from a single place.</span>
            </div>
        </div>

        <asp:Repeater ID="rptSections" runat="server">
            <ItemTemplate>
                <section class="help-guide-section">
                    <div class="help-guide-section-header">
                        <h3><%# Eval("Title") %></h3>
                        <p><%# Eval("Description") %></p>
                    </div>

                    <asp:Repeater ID="rptTopics" runat="server" DataSource='<%# Eval("Topics") %>'>
                        <HeaderTemplate><div class="help-guide-topic-grid"></HeaderTemplate>
                        <ItemTemplate>
                            <article class="help-guide-topic-card">
                                <header class="help-guide-topic-header">
                                    <h4><%# Eval("Title") %></h4>
                                    <p><%# Eval("Summary") %></p>
                                </header>

                                <div class="help-guide-topic-block">
                                    <span class="help-guide-topic-label">Features</span>
                                    <asp:Repeater ID="rptFeatures" runat="server" DataSource='<%# Eval("Features") %>'>
                                        <HeaderTemplate><ul class="help-guide-list"></HeaderTemplate>
                                        <ItemTemplate><li><%# Container.DataItem %></li></ItemTemplate>
                                        <FooterTemplate></ul></FooterTemplate>
                                    </asp:Repeater>
                                </div>

                                <div class="help-guide-topic-block">
                                    <span class="help-guide-topic-label">How to use</span>
                                    <asp:Repeater ID="rptHowToUse" runat="server" DataSource='<%# Eval("HowToUse") %>'>
                                        <HeaderTemplate><ol class="help-guide-list help-guide-list-ordered"></HeaderTemplate>
                                        <ItemTemplate><li><%# Container.DataItem %></li></ItemTemplate>
                                        <FooterTemplate></ol></FooterTemplate>
                                    </asp:Repeater>
                                </div>

                                <div class="help-guide-topic-block">
                                    <span class="help-guide-topic-label">Related pages</span>
                                    <asp:Repeater ID="rptRelatedPages" runat="server" DataSource='<%# Eval("RelatedPages") %>'>
                                        <HeaderTemplate><div class="help-guide-related-links"></HeaderTemplate>
                                        <ItemTemplate><span class="help-guide-related-chip"><%# Container.DataItem %></span></ItemTemplate>
                                        <FooterTemplate></div></FooterTemplate>
                                    </asp:Repeater>
                                </div>
                            </article>
                        </ItemTemplate>
                        <FooterTemplate></div></FooterTemplate>
                    </asp:Repeater>
                </section>
            </ItemTemplate>
        </asp:Repeater>
    </section>
</asp:Content>
