<%@ Page Title="Sales Discount Setup" Language="vb" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" CodeBehind="SalesDiscountPolicy.aspx.vb" Inherits="Setup_SalesDiscountPolicy" %>
<asp:Content ID="DiscountPolicyTitle" ContentPlaceHolderID="TitleContent" runat="server">Sales Discount Setup</asp:Content>
<asp:Content ID="DiscountPolicyMain" ContentPlaceHolderID="MainContent" runat="server">
    <section class="security-page">
        <article class="panel-card security-card security-form-card">
            <div class="section-heading">
                <div>
                    <h2>Sales Discount Setup</h2>
                    <p>Set the minimum margin that discounted sales must keep above cost price.</p>
                </div>
            </div>
            <asp:Label ID="lblMessage" runat="server" CssClass="status-message" />
            <div class="security-form-grid security-form-grid-three">
                <div>
                    <label for="txtMinimumMarginPercent">Minimum margin % above cost</label>
                    <asp:TextBox ID="txtMinimumMarginPercent" runat="server" CssClass="text-input" />
                </div>
                <div>
                    <label for="txtAutoBarcodeStartingNumber">Auto barcode starting number</label>
                    <asp:TextBox ID="txtAutoBarcodeStartingNumber" runat="server" CssClass="text-input" />
                </div>
            </div>
            <div class="security-actions">
                <asp:Button ID="btnSave" runat="server" Text="Save policy" CssClass="button button-primary" OnClick="btnSave_Click" />
            </div>
        </article>
    </section>
</asp:Content>
