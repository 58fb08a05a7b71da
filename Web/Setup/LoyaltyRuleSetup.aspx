<%@ Page Title="Loyalty Rule Setup" Language="vb" AutoEventWireup="false" MasterPageFile="~/MasterPages/Site.master" CodeBehind="LoyaltyRuleSetupPage.aspx.vb" Inherits="Setup_LoyaltyRuleSetupPage" MaintainScrollPositionOnPostBack="true" %>

<asp:Content ID="LoyaltyRuleTitle" ContentPlaceHolderID="TitleContent" runat="Server">Loyalty Rule Setup</asp:Content>
<asp:Content ID="LoyaltyRuleMain" ContentPlaceHolderID="MainContent" runat="Server">
    <section class="panel-card history-shell">
        <div class="panel-card-header">
            <div>
                <span class="section-kicker">Setup</span>
                <h2>Loyalty Rule Setup</h2>
                <p>Configure points earning, redemption rules, expiry, and customer loyalty tiers.</p>
            </div>
        </div>
        <asp:Label ID="lblMessage" runat="server" CssClass="status-message"></asp:Label>
        <div class="transactions-filter-grid">
            <div><label for="txtRuleName">Rule name</label><asp:TextBox ID="txtRuleName" CssClass="text-input" MaxLength="200" runat="server"></asp:TextBox></div>
            <div><label for="chkIsActive">Program active</label><asp:CheckBox ID="chkIsActive" CssClass="checkbox-input" runat="server" /></div>
            <div><label for="txtPointsPerAmount">Points per amount</label><asp:TextBox ID="txtPointsPerAmount" CssClass="text-input" runat="server" Text="1"></asp:TextBox></div>
            <div><label for="txtAmountPerPointStep">Sale amount step</label><asp:TextBox ID="txtAmountPerPointStep" CssClass="text-input" runat="server" Text="100"></asp:TextBox></div>
            <div><label for="txtFixedPointsPerInvoice">Fixed points / invoice</label><asp:TextBox ID="txtFixedPointsPerInvoice" CssClass="text-input" runat="server" Text="0"></asp:TextBox></div>
            <div><label for="txtMinimumInvoiceAmount">Minimum invoice amount</label><asp:TextBox ID="txtMinimumInvoiceAmount" CssClass="text-input" runat="server" Text="0"></asp:TextBox></div>
            <div><label for="txtPointsExpiryDays">Points expiry days</label><asp:TextBox ID="txtPointsExpiryDays" CssClass="text-input" runat="server" Text="365"></asp:TextBox></div>
            <div><label for="txtRedemptionValuePerPoint">Value per point</label><asp:TextBox ID="txtRedemptionValuePerPoint" CssClass="text-input" runat="server" Text="1"></asp:TextBox></div>
            <div><label for="txtMinimumRedemptionPoints">Minimum redeem points</label><asp:TextBox ID="txtMinimumRedemptionPoints" CssClass="text-input" runat="server" Text="100"></asp:TextBox></div>
            <div><label for="txtMaximumRedemptionAmountPerInvoice">Maximum redeem / invoice</label><asp:TextBox ID="txtMaximumRedemptionAmountPerInvoice" CssClass="text-input" runat="server" Text="0"></asp:TextBox></div>
            <div><label for="chkEnableTierBenefits">Enable tiers</label><asp:CheckBox ID="chkEnableTierBenefits" CssClass="checkbox-input" runat="server" /></div>
            <div><label for="txtSpecialBonusPoints">Special bonus points</label><asp:TextBox ID="txtSpecialBonusPoints" CssClass="text-input" runat="server" Text="0"></asp:TextBox></div>
            <div><label for="txtSpecialBonusCategory">Special category</label><asp:TextBox ID="txtSpecialBonusCategory" CssClass="text-input" MaxLength="100" runat="server"></asp:TextBox></div>
            <div><label for="txtSpecialBonusStartDate">Special from</label><asp:TextBox ID="txtSpecialBonusStartDate" TextMode="Date" CssClass="text-input" runat="server"></asp:TextBox></div>
            <div><label for="txtSpecialBonusEndDate">Special to</label><asp:TextBox ID="txtSpecialBonusEndDate" TextMode="Date" CssClass="text-input" runat="server"></asp:TextBox></div>
        </div>
        <div class="history-grid-shell">
            <asp:GridView ID="gvTiers" CssClass="data-grid history-grid compact-grid" runat="server" AutoGenerateColumns="False" GridLines="None">
                <Columns>
                    <asp:TemplateField HeaderText="Tier">
                        <ItemTemplate>
                            <asp:TextBox ID="txtTierName" CssClass="text-input" MaxLength="100" runat="server" Text='<%# Eval("TierName") %>'></asp:TextBox>
                        </ItemTemplate>
                    </asp:TemplateField>
                    <asp:TemplateField HeaderText="Min sales">
                        <ItemTemplate>
                            <asp:TextBox ID="txtMinSales" CssClass="text-input" runat="server" Text='<%# Eval("MinLifetimeSales", "{0:0.##}") %>'></asp:TextBox>
                        </ItemTemplate>
                    </asp:TemplateField>
                    <asp:TemplateField HeaderText="Min points">
                        <ItemTemplate>
                            <asp:TextBox ID="txtMinPoints" CssClass="text-input" runat="server" Text='<%# Eval("MinPointsBalance", "{0:0.##}") %>'></asp:TextBox>
                        </ItemTemplate>
                    </asp:TemplateField>
                    <asp:TemplateField HeaderText="Earn x">
                        <ItemTemplate>
                            <asp:TextBox ID="txtEarnMultiplier" CssClass="text-input" runat="server" Text='<%# Eval("EarnMultiplier", "{0:0.####}") %>'></asp:TextBox>
                        </ItemTemplate>
                    </asp:TemplateField>
                    <asp:TemplateField HeaderText="Redeem x">
                        <ItemTemplate>
                            <asp:TextBox ID="txtRedeemMultiplier" CssClass="text-input" runat="server" Text='<%# Eval("RedemptionMultiplier", "{0:0.####}") %>'></asp:TextBox>
                        </ItemTemplate>
                    </asp:TemplateField>
                    <asp:TemplateField HeaderText="Active">
                        <ItemTemplate>
                            <asp:CheckBox ID="chkTierActive" runat="server" Checked='<%# Eval("IsActive") %>' />
                        </ItemTemplate>
                    </asp:TemplateField>
                </Columns>
            </asp:GridView>
        </div>
        <div class="security-actions">
            <asp:Button ID="btnSave" CssClass="button button-primary button-inline" runat="server" Text="Save loyalty setup" />
        </div>
    </section>
</asp:Content>
