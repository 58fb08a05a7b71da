<%@ Page Language="VB" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" CodeFile="MiscellaneousCategories.aspx.vb" Inherits="MenuSetup_MiscellaneousCategories" Title="Miscellaneous Categories" %>
<asp:Content ID="Content1" ContentPlaceHolderID="TitleContent" Runat="Server">Miscellaneous Categories</asp:Content>
<asp:Content ID="Content2" ContentPlaceHolderID="MainContent" Runat="Server">
    <uc1:MasterDataEditor ID="editor" DefinitionKey="MiscellaneousCategories" runat="server" />
</asp:Content>
