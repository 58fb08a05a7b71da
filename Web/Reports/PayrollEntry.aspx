<%@ Page Title="Payroll Entry" Language="vb" AutoEventWireup="false" MasterPageFile="~/MasterPages/Site.master" CodeBehind="PayrollEntry.aspx.vb" Inherits="Reports_PayrollEntryPage" MaintainScrollPositionOnPostBack="true" %>
<asp:Content ID="PayrollEntryTitle" ContentPlaceHolderID="TitleContent" runat="server">Payroll Entry</asp:Content>
<asp:Content ID="PayrollEntryMain" ContentPlaceHolderID="MainContent" runat="server">
    <section class="panel-card module-form">
        <h2>Payroll Entry</h2>
        <asp:HiddenField ID="hidPayrollId" runat="server" />
        <asp:Label ID="lblMessage" runat="server" CssClass="status-message" />
        <div class="form-grid">
            <div><label for="txtPayrollDate">Payroll date</label><asp:TextBox ID="txtPayrollDate" runat="server" TextMode="Date" /></div>
            <div><label for="txtPayrollMonth">Payroll month</label><asp:TextBox ID="txtPayrollMonth" runat="server" TextMode="Month" /></div>
            <div><label for="ddlEmployee">Employee</label><asp:DropDownList ID="ddlEmployee" runat="server" AutoPostBack="true" /></div>
            <div><label for="ddlPaidFromCategory">Paid from</label><asp:DropDownList ID="ddlPaidFromCategory" runat="server" AutoPostBack="true">
                <asp:ListItem Text="Cash" Value="CashAccounts" />
                <asp:ListItem Text="Bank" Value="BankAccounts" />
            </asp:DropDownList></div>
            <div><label for="ddlPaidFrom">Paid from account</label><asp:DropDownList ID="ddlPaidFrom" runat="server" /></div>
            <div><label for="txtInstrumentNo">Instrument no</label><asp:TextBox ID="txtInstrumentNo" runat="server" MaxLength="100" /></div>
            <div><label for="txtChequeDate">Cheque date</label><asp:TextBox ID="txtChequeDate" runat="server" TextMode="Date" /></div>
            <div><label for="ddlChequeStatus">Cheque status</label><asp:DropDownList ID="ddlChequeStatus" runat="server">
                <asp:ListItem Text="Waiting" Value="1" />
                <asp:ListItem Text="Honored" Value="2" />
                <asp:ListItem Text="Bounced" Value="3" />
                <asp:ListItem Text="Return" Value="4" />
            </asp:DropDownList></div>
            <div><label for="txtChequeStatusDate">Cheque status date</label><asp:TextBox ID="txtChequeStatusDate" runat="server" TextMode="Date" /></div>
            <div><label for="txtBasicSalary">Basic salary</label><asp:TextBox ID="txtBasicSalary" runat="server" /></div>
            <div><label for="txtFuelAllowance">Fuel allowance</label><asp:TextBox ID="txtFuelAllowance" runat="server" /></div>
            <div><label for="txtMobileAllowance">Mobile allowance</label><asp:TextBox ID="txtMobileAllowance" runat="server" /></div>
            <div><label for="txtBonus">Bonus</label><asp:TextBox ID="txtBonus" runat="server" Text="0" /></div>
            <div><label for="txtDeductions">Deductions</label><asp:TextBox ID="txtDeductions" runat="server" Text="0" /></div>
            <div><label for="txtNetAmount">Net amount</label><asp:TextBox ID="txtNetAmount" runat="server" ReadOnly="true" /></div>
            <div><label for="txtRemarks">Remarks</label><asp:TextBox ID="txtRemarks" runat="server" TextMode="MultiLine" Rows="3" MaxLength="1000" /></div>
        </div>
        <div class="action-row">
            <asp:Button ID="btnSave" runat="server" Text="Save Payroll" />
            <asp:Button ID="btnClear" runat="server" Text="Clear" CausesValidation="false" />
        </div>
        <asp:Panel ID="pnlAudit" runat="server" Visible="false">
            Created by <asp:Label ID="lblCreatedBy" runat="server" />
            Created on <asp:Label ID="lblCreatedOn" runat="server" />
            Modified by <asp:Label ID="lblModifiedBy" runat="server" />
            Modified on <asp:Label ID="lblModifiedOn" runat="server" />
        </asp:Panel>
        <asp:Panel ID="pnlDelete" runat="server" Visible="false">
            <label for="txtDeleteReason">Delete reason</label>
            <asp:TextBox ID="txtDeleteReason" runat="server" TextMode="MultiLine" Rows="2" MaxLength="500" />
            <asp:Button ID="btnDelete" runat="server" Text="Delete Payroll" CausesValidation="false" />
        </asp:Panel>
    </section>
</asp:Content>
