<%@ Page Title="Customer Investment Benchmark" Language="VB" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" MaintainScrollPositionOnPostBack="true"
    CodeBehind="CustomerInvestmentBenchmarkPage.aspx.vb" Inherits="Setup_CustomerInvestmentBenchmarkPage" %>

<asp:Content ID="CustomerInvestmentBenchmarkTitle" ContentPlaceHolderID="TitleContent" runat="server">Customer Investment Benchmark</asp:Content>

<asp:Content ID="CustomerInvestmentBenchmarkMain" ContentPlaceHolderID="MainContent" runat="server">
    <section class="panel-card history-shell">
        <div class="panel-card-header">
            <div>
                <span class="section-kicker">Setup</span>
                <h2>Customer Investment Benchmark</h2>
                <p>Define expected sales multiple targets such as 1:2, 1:3, or 1:4 for invested customers.</p>
            </div>
        </div>
        <asp:Label ID="lblMessage" runat="server" CssClass="status-message" />
        <asp:HiddenField ID="hfBenchmarkId" runat="server" />
        <div class="transactions-filter-grid">
            <div><label for="txtBenchmarkName">Benchmark name</label><asp:TextBox ID="txtBenchmarkName" runat="server" CssClass="text-input" MaxLength="200" /></div>
            <div><label for="txtExpectedMultiple">Expected sales multiple</label><asp:TextBox ID="txtExpectedMultiple" runat="server" CssClass="text-input" Text="2.00" /></div>
            <div><label>Status</label><asp:CheckBox ID="chkIsActive" runat="server" Text="Active" Checked="true" /></div>
            <div><label>Default</label><asp:CheckBox ID="chkIsDefault" runat="server" Text="Use as default benchmark" /></div>
            <div class="align-end filter-action-inline">
                <asp:Button ID="btnSave" runat="server" Text="Save" CssClass="button button-primary button-inline" />
                <asp:Button ID="btnClear" runat="server" Text="Clear" CssClass="button button-secondary button-inline" CausesValidation="false" />
            </div>
        </div>
        <div class="history-grid-shell">
            <asp:GridView ID="gvBenchmarks" runat="server" AutoGenerateColumns="false" CssClass="data-grid history-grid compact-grid" GridLines="None" EmptyDataText="No benchmarks defined yet.">
                <Columns>
                    <asp:BoundField DataField="BenchmarkName" HeaderText="Benchmark" />
                    <asp:BoundField DataField="ExpectedSalesMultiple" HeaderText="Expected Multiple" DataFormatString="{0:N2}x" />
                    <asp:CheckBoxField DataField="IsDefault" HeaderText="Default" />
                    <asp:CheckBoxField DataField="IsActive" HeaderText="Active" />
                    <asp:BoundField DataField="CreatedByName" HeaderText="Created By" />
                    <asp:TemplateField HeaderText="Edit">
                        <HeaderStyle CssClass="grid-col-action" />
                        <ItemStyle CssClass="grid-col-action" />
                        <ItemTemplate>
                            <asp:LinkButton ID="btnEditBenchmark" runat="server" CssClass="icon-action icon-action-edit" CommandName="EditBenchmark" CommandArgument='<%# Convert.ToString(Eval("BenchmarkId"), System.Globalization.CultureInfo.CurrentCulture) %>' ToolTip="Edit benchmark">
                                <svg viewBox="0 0 24 24"><path d="M3 17.25V21h3.75L17.81 9.94l-3.75-3.75zm14.71-9.04a1.003 1.003 0 0 0 0-1.42l-2.5-2.5a1.003 1.003 0 0 0-1.42 0l-1.96 1.96 3.75 3.75z"></path></svg>
                            </asp:LinkButton>
                        </ItemTemplate>
                    </asp:TemplateField>
                </Columns>
            </asp:GridView>
        </div>
    </section>
</asp:Content>
