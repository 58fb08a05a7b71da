<%@ Page Language="VB" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" CodeBehind="ProductSubGroups.aspx.vb" Inherits="MenuSetup_ProductSubGroups" Title="Product Sub Groups" %>
<%@ Register TagPrefix="uc1" TagName="MasterDataEditor" Src="~/Controls/MasterDataEditor.ascx" %>
<asp:Content ID="Content1" ContentPlaceHolderID="TitleContent" Runat="Server">Product Sub Groups</asp:Content>
<asp:Content ID="Content2" ContentPlaceHolderID="MainContent" Runat="Server">
    <uc1:MasterDataEditor ID="editor" DefinitionKey="ProductSubGroups" runat="server" />
</asp:Content>
