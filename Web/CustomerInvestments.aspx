<%@ Page Title="Customer Investments" Language="vb" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" CodeBehind="customer_investments.aspx.vb" Inherits="CustomerInvestmentsPage" MaintainScrollPositionOnPostBack="true" %>

<asp:Content ID="CustomerInvestmentsTitle" ContentPlaceHolderID="TitleContent" runat="server">Customer Investments</asp:Content>

<asp:Content ID="CustomerInvestmentsMain" ContentPlaceHolderID="MainContent" runat="server">
    <section class="panel-card history-shell">
        <div class="panel-card-header">
            <div>
                <span class="section-kicker">Customers</span>
                <h2>Customer Investments</h2>
                <p>Record customer investment support and keep a full customer-wise investment ledger.</p>
            </div>
        </div>
        <asp:Label ID="lblMessage" runat="server" CssClass="status-message"></asp:Label>
        <asp:HiddenField ID="hfInvestmentId" runat="server" />
        <div class="transactions-filter-grid">
            <div><label for="ddlCustomer">Customer</label><asp:DropDownList ID="ddlCustomer" runat="server" CssClass="text-input"></asp:DropDownList></div>
            <div><label for="txtInvestmentDate">Transaction Date</label><asp:TextBox ID="txtInvestmentDate" runat="server" TextMode="Date" CssClass="text-input"></asp:TextBox></div>
            <div><label for="txtPeriodStartDate">Investment period start</label><asp:TextBox ID="txtPeriodStartDate" runat="server" TextMode="Date" CssClass="text-input"></asp:TextBox></div>
            <div><label for="txtPeriodEndDate">Investment period end</label><asp:TextBox ID="txtPeriodEndDate" runat="server" TextMode="Date" CssClass="text-input"></asp:TextBox></div>
            <div><label for="ddlInvestmentType">Type</label><asp:DropDownList ID="ddlInvestmentType" runat="server" CssClass="text-input" AutoPostBack="true"></asp:DropDownList></div>
            <div><label for="txtCustomType">Custom type</label><asp:TextBox ID="txtCustomType" runat="server" CssClass="text-input" MaxLength="100"></asp:TextBox></div>
            <div><label for="ddlBenchmark">Benchmark</label><asp:DropDownList ID="ddlBenchmark" runat="server" CssClass="text-input"></asp:DropDownList></div>
            <div><label for="txtAmount">Invested amount</label><asp:TextBox ID="txtAmount" runat="server" CssClass="text-input" Text="0.00"></asp:TextBox></div>
            <div><label for="txtReferenceNo">Reference / remarks</label><asp:TextBox ID="txtReferenceNo" runat="server" CssClass="text-input" MaxLength="200"></asp:TextBox></div>
            <div class="form-span-2"><label for="txtRemarks">Notes</label><asp:TextBox ID="txtRemarks" runat="server" CssClass="text-input" TextMode="MultiLine" Rows="2" MaxLength="500"></asp:TextBox></div>
            <div class="align-end filter-action-inline">
                <asp:Button ID="btnSave" runat="server" Text="Save" CssClass="button button-primary button-inline" />
                <asp:Button ID="btnClear" runat="server" Text="Clear" CssClass="button button-secondary button-inline" CausesValidation="False" />
                <asp:Button ID="btnDelete" runat="server" Text="Delete" CssClass="button button-danger button-inline" CausesValidation="False" />
            </div>
        </div>

        <div class="transactions-filter-grid">
            <div><label for="txtFromDate">From date</label><asp:TextBox ID="txtFromDate" runat="server" TextMode="Date" CssClass="text-input"></asp:TextBox></div>
            <div><label for="txtToDate">To date</label><asp:TextBox ID="txtToDate" runat="server" TextMode="Date" CssClass="text-input"></asp:TextBox></div>
            <div><label for="ddlFilterCustomer">Customer</label><asp:DropDownList ID="ddlFilterCustomer" runat="server" CssClass="text-input"></asp:DropDownList></div>
            <div><label for="ddlFilterType">Type</label><asp:DropDownList ID="ddlFilterType" runat="server" CssClass="text-input"></asp:DropDownList></div>
            <div><label for="txtDeleteReason">Delete reason</label><asp:TextBox ID="txtDeleteReason" runat="server" CssClass="text-input" MaxLength="300"></asp:TextBox></div>
            <div class="align-end filter-action-inline">
                <asp:Button ID="btnLoad" runat="server" Text="Load" CssClass="button button-primary button-inline" />
            </div>
        </div>

        <div class="history-grid-shell">
            <asp:GridView ID="gvInvestments" runat="server" AutoGenerateColumns="False" CssClass="data-grid history-grid compact-grid" GridLines="None" EmptyDataText="No customer investments found.">
                <Columns>
                    <asp:BoundField DataField="InvestmentDate" HeaderText="Transaction Date" DataFormatString="{0:MM/dd/yyyy}" />
                    <asp:BoundField DataField="PeriodStartDate" HeaderText="Period Start" DataFormatString="{0:MM/dd/yyyy}" />
                    <asp:BoundField DataField="PeriodEndDate" HeaderText="Period End" DataFormatString="{0:MM/dd/yyyy}" />
                    <asp:BoundField DataField="CustomerName" HeaderText="Customer" />
                    <asp:BoundField DataField="InvestmentTypeName" HeaderText="Type" />
                    <asp:BoundField DataField="InvestedAmount" HeaderText="Amount" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="BenchmarkName" HeaderText="Benchmark" />
                    <asp:BoundField DataField="ReferenceNo" HeaderText="Reference" />
                    <asp:BoundField DataField="CreatedByName" HeaderText="Created By" />
                    <asp:TemplateField HeaderText="Edit">
                        <HeaderStyle CssClass="grid-col-action" />
                        <ItemStyle CssClass="grid-col-action" />
                        <ItemTemplate>
                            <asp:LinkButton runat="server" CssClass="icon-action icon-action-edit" CommandName="EditInvestment" CommandArgument='<%# Eval("InvestmentId") %>' ID="btnEditInvestment" ToolTip="Edit investment">
                                <svg viewBox="0 0 24 24"><path d="M3 17.25V21h3.75L17.81 9.94l-3.75-3.75zm14.71-9.04a1.003 1.003 0 0 0 0-1.42l-2.5-2.5a1.003 1.003 0 0 0-1.42 0l-1.96 1.96 3.75 3.75z"></path></svg>
                            </asp:LinkButton>
                        </ItemTemplate>
                    </asp:TemplateField>
                </Columns>
            </asp:GridView>
        </div>
    </section>
</asp:Content>
