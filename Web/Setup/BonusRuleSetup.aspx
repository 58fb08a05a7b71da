<%@ Page Title="Bonus Rule Setup" Language="vb" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" CodeBehind="BonusRuleSetupPage.aspx.vb" Inherits="Setup_BonusRuleSetupPage" MaintainScrollPositionOnPostBack="true" %>

<asp:Content ID="BonusRuleTitle" ContentPlaceHolderID="TitleContent" runat="server">Bonus Rule Setup</asp:Content>

<asp:Content ID="BonusRuleMain" ContentPlaceHolderID="MainContent" runat="server">
    <section class="panel-card history-shell">
        <div class="panel-card-header">
            <div>
                <span class="section-kicker">Setup</span>
                <h2>Bonus Rule Setup</h2>
                <p>Configure flat, threshold, retroactive, and target-based bonus rules per period.</p>
            </div>
        </div>
        <asp:Label ID="lblMessage" runat="server" CssClass="status-message" />
        <asp:HiddenField ID="hfRuleId" runat="server" />
        <div class="transactions-filter-grid">
            <div><label for="txtRuleName">Rule name</label><asp:TextBox ID="txtRuleName" runat="server" CssClass="text-input"></asp:TextBox></div>
            <div><label for="ddlRuleType">Rule type</label><asp:DropDownList ID="ddlRuleType" runat="server" CssClass="text-input"></asp:DropDownList></div>
            <div><label for="ddlPeriodType">Period type</label><asp:DropDownList ID="ddlPeriodType" runat="server" CssClass="text-input"></asp:DropDownList></div>
            <div><label for="txtBonusPercent">Bonus %</label><asp:TextBox ID="txtBonusPercent" runat="server" CssClass="text-input" Text="0"></asp:TextBox></div>
            <div><label for="txtFixedBonus">Fixed bonus</label><asp:TextBox ID="txtFixedBonus" runat="server" CssClass="text-input" Text="0"></asp:TextBox></div>
            <div><label for="txtThresholdAmount">Threshold amount</label><asp:TextBox ID="txtThresholdAmount" runat="server" CssClass="text-input" Text="0"></asp:TextBox></div>
            <div><label for="txtTargetAmount">Target amount</label><asp:TextBox ID="txtTargetAmount" runat="server" CssClass="text-input" Text="0"></asp:TextBox></div>
            <div><label for="ddlSalesPerson">Salesman</label><asp:DropDownList ID="ddlSalesPerson" runat="server" CssClass="text-input"></asp:DropDownList></div>
            <div><label for="txtStartDate">Start date</label><asp:TextBox ID="txtStartDate" runat="server" TextMode="Date" CssClass="text-input"></asp:TextBox></div>
            <div><label for="txtEndDate">End date</label><asp:TextBox ID="txtEndDate" runat="server" TextMode="Date" CssClass="text-input"></asp:TextBox></div>
            <div><label>Apply scope</label><asp:CheckBox ID="chkApplyToAll" runat="server" Text="Apply globally" /></div>
            <div><label>Status</label><asp:CheckBox ID="chkIsActive" runat="server" Checked="true" Text="Active" /></div>
            <div class="align-end filter-action-inline">
                <asp:Button ID="btnSave" runat="server" Text="Save" CssClass="button button-primary button-inline" />
                <asp:Button ID="btnClear" runat="server" Text="Clear" CssClass="button button-secondary button-inline" CausesValidation="false" />
            </div>
        </div>
        <div class="history-grid-shell">
            <asp:GridView ID="gvRules" runat="server" AutoGenerateColumns="false" CssClass="data-grid history-grid compact-grid" GridLines="None" EmptyDataText="No bonus rules found.">
                <Columns>
                    <asp:BoundField DataField="RuleName" HeaderText="Rule" />
                    <asp:BoundField DataField="RuleType" HeaderText="Type" />
                    <asp:BoundField DataField="PeriodType" HeaderText="Period" />
                    <asp:BoundField DataField="SalesPersonName" HeaderText="Salesman" />
                    <asp:BoundField DataField="BonusPercent" HeaderText="Bonus %" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="ThresholdAmount" HeaderText="Threshold" DataFormatString="{0:N2}" />
                    <asp:BoundField DataField="TargetAmount" HeaderText="Target" DataFormatString="{0:N2}" />
                    <asp:CheckBoxField DataField="IsActive" HeaderText="Active" />
                    <asp:TemplateField HeaderText="Edit">
                        <HeaderStyle CssClass="grid-col-action" />
                        <ItemStyle CssClass="grid-col-action" />
                        <ItemTemplate>
                            <asp:LinkButton ID="btnEditRule" runat="server" CssClass="icon-action icon-action-edit" CommandName="EditRule" CommandArgument='<%# Eval("RuleId") %>' ToolTip="Edit rule"><svg viewBox="0 0 24 24"><path d="M3 17.25V21h3.75L17.81 9.94l-3.75-3.75zm14.71-9.04a1.003 1.003 0 0 0 0-1.42l-2.5-2.5a1.003 1.003 0 0 0-1.42 0l-1.96 1.96 3.75 3.75z"></path></svg></asp:LinkButton>
                        </ItemTemplate>
                    </asp:TemplateField>
                </Columns>
            </asp:GridView>
        </div>
    </section>
</asp:Content>
