<%@ Control Language="VB" ClassName="MasterDataEditor" AutoEventWireup="false" CodeBehind="MasterDataEditor.ascx.vb" Inherits="Controls_MasterDataEditor" %>
<section class="module-shell master-module-shell">
    <article class="panel-card module-list master-module-list">
        <div class="module-header">
            <div>
                <span class="eyebrow"><asp:Literal ID="litListEyebrow" runat="server" /></span>
                <h2><asp:Literal ID="litListTitle" runat="server" /></h2>
            </div>
            <asp:Button ID="btnNew" runat="server" CssClass="button button-primary button-inline" CausesValidation="false" />
        </div>
        <div class="grid-shell">
            <asp:GridView ID="gvRecords" runat="server" AutoGenerateColumns="false" CssClass="data-grid compact-grid data-grid-clickable setup-master-grid" GridLines="None" DataKeyNames="Id" EmptyDataText="No records found yet.">
                <Columns>
                    <asp:BoundField DataField="Name" HeaderText="Name" />
                    <asp:BoundField DataField="Abbreviation" HeaderText="Abbreviation" />
                    <asp:TemplateField>
                        <ItemTemplate>
                            <asp:LinkButton ID="btnRowSelect" runat="server" CommandName="Select" CausesValidation="false" CssClass="hidden-row-select" />
                        </ItemTemplate>
                    </asp:TemplateField>
                </Columns>
            </asp:GridView>
        </div>
    </article>
    <article class="panel-card module-form master-editor-card">
        <h2><asp:Literal ID="litEditorTitle" runat="server" /></h2>
        <asp:ValidationSummary ID="ValidationSummary1" runat="server" CssClass="validation-summary" />
        <asp:Label ID="lblMessage" runat="server" CssClass="status-message" />
        <asp:HiddenField ID="hfRecordId" runat="server" />
        <div class="form-grid">
            <div>
                <label>Name</label>
                <asp:TextBox ID="txtName" runat="server" CssClass="text-input" MaxLength="200" />
                <asp:RequiredFieldValidator ID="rfvName" runat="server" ControlToValidate="txtName" ErrorMessage="Name is required." Display="Dynamic" CssClass="field-error" />
            </div>
            <div id="pnlAbbreviation" runat="server">
                <label>Abbreviation</label>
                <asp:TextBox ID="txtAbbreviation" runat="server" CssClass="text-input" MaxLength="50" />
            </div>
        </div>
        <div class="action-row">
            <asp:Button ID="btnSave" runat="server" CssClass="button button-primary button-inline" />
            <asp:Button ID="btnClear" runat="server" Text="Clear" CssClass="button button-secondary button-inline" CausesValidation="false" />
            <asp:Button ID="btnDelete" runat="server" Text="Delete" CssClass="button button-danger button-inline" CausesValidation="false" />
        </div>
    </article>
</section>
