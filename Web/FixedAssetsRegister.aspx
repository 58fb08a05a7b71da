<%@ Page Title="Fixed Assets" Language="VB" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" CodeBehind="FixedAssetsRegister.aspx.vb" Inherits="FixedAssetsRegisterPage" MaintainScrollPositionOnPostBack="true" %>

<asp:Content ID="FixedAssetsTitle" ContentPlaceHolderID="TitleContent" runat="server">Fixed Assets</asp:Content>
<asp:Content ID="FixedAssetsMain" ContentPlaceHolderID="MainContent" runat="server">
    <section class="module-shell">
        <article class="panel-card module-list">
            <div class="module-header">
                <div><span class="eyebrow">Setup</span><h2>Fixed Assets</h2></div>
            </div>
            <asp:Label ID="lblListMessage" runat="server" CssClass="status-message" />
            <div class="grid-shell">
                <asp:GridView ID="gvAssets" runat="server" AutoGenerateColumns="False" CssClass="data-grid compact-grid" GridLines="None">
                    <Columns>
                        <asp:BoundField DataField="AssetCode" HeaderText="Code" />
                        <asp:BoundField DataField="Name" HeaderText="Asset" />
                        <asp:BoundField DataField="PurchaseDate" HeaderText="Purchase Date" DataFormatString="{0:dd-MMM-yyyy}" />
                        <asp:BoundField DataField="Cost" HeaderText="Cost" DataFormatString="{0:N2}" />
                        <asp:TemplateField HeaderText="Edit">
                            <ItemTemplate>
                                <asp:LinkButton ID="btnEdit" runat="server" CommandName="EditRow" CommandArgument='<%# Eval("Id") %>' CausesValidation="false" CssClass="icon-action icon-action-edit" ToolTip="Edit asset"><svg viewBox="0 0 24 24" focusable="false" aria-hidden="true"><path d="M3 17.25V21h3.75L17.81 9.94l-3.75-3.75zm14.71-9.04a1.003 1.003 0 0 0 0-1.42l-2.5-2.5a1.003 1.003 0 0 0-1.42 0l-1.96 1.96 3.75 3.75z"></path></svg></asp:LinkButton>
                            </ItemTemplate>
                            <HeaderStyle CssClass="grid-col-action" />
                            <ItemStyle CssClass="grid-col-action" />
                        </asp:TemplateField>
                    </Columns>
                </asp:GridView>
            </div>
        </article>
        <article class="panel-card module-form">
            <div class="module-header">
                <div><span class="eyebrow">Asset Form</span><h2>Asset Details</h2></div>
            </div>
            <asp:HiddenField ID="hidAssetId" runat="server" />
            <asp:Label ID="lblFormMessage" runat="server" CssClass="status-message" />
            <div class="form-grid">
                <div><label for="txtAssetCode">Asset code</label><asp:TextBox ID="txtAssetCode" runat="server" CssClass="text-input" MaxLength="50" /></div>
                <div><label for="txtAssetName">Asset name</label><asp:TextBox ID="txtAssetName" runat="server" CssClass="text-input" MaxLength="200" /></div>
                <div><label for="txtPurchaseDate">Purchase date</label><asp:TextBox ID="txtPurchaseDate" runat="server" TextMode="Date" CssClass="text-input" /></div>
                <div><label for="txtCost">Cost</label><asp:TextBox ID="txtCost" runat="server" CssClass="text-input" Text="0" /></div>
                <div class="form-span-2"><label for="txtRemarks">Remarks</label><asp:TextBox ID="txtRemarks" runat="server" CssClass="text-input" TextMode="MultiLine" Rows="4" MaxLength="500" /></div>
            </div>
            <div class="action-row">
                <asp:Button ID="btnSave" runat="server" Text="Save Asset" CssClass="button button-primary button-inline" />
                <asp:Button ID="btnClear" runat="server" Text="Clear" CssClass="button button-secondary button-inline" CausesValidation="false" />
                <asp:Button ID="btnDelete" runat="server" Text="Delete" CssClass="button button-danger button-inline" CausesValidation="false" />
            </div>
        </article>
    </section>
</asp:Content>
