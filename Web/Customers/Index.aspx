<%@ Page Language="vb" AutoEventWireup="false" MasterPageFile="~/MasterPages/Site.master" CodeBehind="Index.aspx.vb" Inherits="Customers_Index" %>
<asp:Content ID="Content1" ContentPlaceHolderID="TitleContent" runat="server">Customers</asp:Content>
<asp:Content ID="Content2" ContentPlaceHolderID="MainContent" runat="server">
    <h2>Customers</h2>
    <asp:Button ID="btnNew" runat="server" Text="New customer" CausesValidation="false" />
    <p><label>Search customer</label>
        <asp:TextBox ID="txtCustomerSearch" runat="server" AutoPostBack="true" /></p>
    <asp:GridView ID="gvCustomers" runat="server" AutoGenerateColumns="false" DataKeyNames="AccountId" EmptyDataText="No customers found yet.">
        <Columns>
            <asp:BoundField DataField="Name" HeaderText="Customer" />
            <asp:BoundField DataField="MobileNo" HeaderText="Mobile" />
            <asp:CheckBoxField DataField="IsInactive" HeaderText="Inactive" />
            <asp:TemplateField>
                <ItemTemplate><asp:LinkButton ID="btnRowSelect" runat="server" CommandName="Select" CausesValidation="false" Text="Edit" /></ItemTemplate>
            </asp:TemplateField>
        </Columns>
    </asp:GridView>

    <h2>Customer details</h2>
    <asp:ValidationSummary ID="ValidationSummary1" runat="server" />
    <asp:Label ID="lblMessage" runat="server" />
    <asp:HiddenField ID="hfCustomerId" runat="server" />
    <p><label>Customer name</label>
        <asp:TextBox ID="txtName" runat="server" MaxLength="200" />
        <asp:RequiredFieldValidator ID="rfvName" runat="server" ControlToValidate="txtName" ErrorMessage="Customer name is required." Display="Dynamic" /></p>
    <p><label>Urdu name</label>
        <asp:TextBox ID="txtUrduName" runat="server" MaxLength="200" /></p>
    <p><label>CNIC</label>
        <asp:TextBox ID="txtCnic" runat="server" MaxLength="100" /></p>
    <p><label>Category</label>
        <asp:DropDownList ID="ddlCustomerCategory" runat="server" />
        <asp:RequiredFieldValidator ID="rfvCustomerCategory" runat="server" ControlToValidate="ddlCustomerCategory" InitialValue="" ErrorMessage="Customer category is required." Display="Dynamic" /></p>
    <p><label>Phone no.</label>
        <asp:TextBox ID="txtPhone" runat="server" MaxLength="100" /></p>
    <p><label>Mobile no.</label>
        <asp:TextBox ID="txtMobile" runat="server" MaxLength="100" /></p>
    <p><label>Email address</label>
        <asp:TextBox ID="txtEmailAddress" runat="server" MaxLength="200" />
        <asp:RegularExpressionValidator ID="revEmailAddress" runat="server" ControlToValidate="txtEmailAddress" ValidationExpression="^$|^[^@\s]+@[^@\s]+\.[^@\s]+$" ErrorMessage="Enter a valid email address." Display="Dynamic" /></p>
    <p><label>Address</label>
        <asp:TextBox ID="txtAddress" runat="server" TextMode="MultiLine" Rows="3" /></p>
    <p><label>Opening balance</label>
        <asp:TextBox ID="txtOpeningBalance" runat="server" Text="0.00" /></p>
    <p>Balance side
        <asp:RadioButtonList ID="rblBalanceSide" runat="server" RepeatDirection="Horizontal" RepeatLayout="Flow">
            <asp:ListItem Value="Dr" Selected="True">Dr</asp:ListItem>
            <asp:ListItem Value="Cr">Cr</asp:ListItem>
        </asp:RadioButtonList></p>
    <p><asp:CheckBox ID="chkInactive" runat="server" Text="Inactive" /></p>
    <p><asp:Button ID="btnSave" runat="server" Text="Save customer" />
        <asp:Button ID="btnClear" runat="server" Text="Clear" CausesValidation="false" />
        <asp:Button ID="btnDelete" runat="server" Text="Delete" CausesValidation="false" /></p>
</asp:Content>
