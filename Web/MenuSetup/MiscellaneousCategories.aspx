<%@ Page Language="VB" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" CodeBehind="MiscellaneousCategories.aspx.vb" Inherits="MenuSetup_MiscellaneousCategories" Title="Miscellaneous Categories" %>
<%@ Register TagPrefix="uc1" TagName="MasterDataEditor" Src="~/Controls/MasterDataEditor.ascx" %>
<asp:Content ID="Content1" ContentPlaceHolderID="TitleContent" Runat="Server">Miscellaneous Categories</asp:Content>
<asp:Content ID="Content2" ContentPlaceHolderID="MainContent" Runat="Server">
    <uc1:MasterDataEditor ID="editor" DefinitionKey="MiscellaneousCategories" runat="server" />
</asp:Content>
