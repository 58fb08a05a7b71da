<%@ Page Language="VB" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" CodeBehind="CustomerFollowUpEntry.aspx.vb" Inherits="CustomerFollowUpEntryPage" Title="Customer Follow Up Entry" MaintainScrollPositionOnPostBack="True" %>

<asp:Content ID="FollowUpEntryTitleContent" ContentPlaceHolderID="TitleContent" runat="server">Customer Follow Up Entry</asp:Content>
<asp:Content ID="FollowUpEntryMainContent" ContentPlaceHolderID="MainContent" runat="server">
    <section class="security-page">
        <article class="panel-card security-card">
            <asp:HiddenField ID="hidInvoiceId" runat="server" />
            <div class="section-heading">
                <div>
                    <h2>Customer Follow Up Entry</h2>
                    <p>Capture customer feedback and schedule the next contact against a sales invoice.</p>
                </div>
                <asp:HyperLink ID="lnkBackToList" runat="server" NavigateUrl="~/CustomerFollowUps.aspx" CssClass="button button-secondary button-inline">Back to Follow Up List</asp:HyperLink>
            </div>

            <asp:Label ID="lblMessage" runat="server" CssClass="status-message"></asp:Label>

            <asp:Panel ID="pnlInvoiceSummary" runat="server" CssClass="voucher-audit-panel">
                <div class="voucher-audit-grid">
                    <div>
                        <label>Invoice #</label>
                        <asp:Label ID="lblInvoiceSerial" runat="server" CssClass="voucher-audit-value"></asp:Label>
                    </div>
                    <div>
                        <label>Invoice date</label>
                        <asp:Label ID="lblInvoiceDate" runat="server" CssClass="voucher-audit-value"></asp:Label>
                    </div>
                    <div>
                        <label>Customer</label>
                        <asp:Label ID="lblCustomerName" runat="server" CssClass="voucher-audit-value"></asp:Label>
                    </div>
                    <div>
                        <label>Mobile</label>
                        <asp:Label ID="lblMobileNo" runat="server" CssClass="voucher-audit-value"></asp:Label>
                    </div>
                    <div>
                        <label>Invoice total</label>
                        <asp:Label ID="lblInvoiceTotal" runat="server" CssClass="voucher-audit-value"></asp:Label>
                    </div>
                </div>
            </asp:Panel>

            <div class="security-form-grid security-form-grid-three">
                <div>
                    <label for="txtFollowUpDate">Follow up date</label>
                    <asp:TextBox ID="txtFollowUpDate" runat="server" CssClass="text-input" TextMode="Date"></asp:TextBox>
                </div>
                <div>
                    <label for="ddlStatus">Status</label>
                    <asp:DropDownList ID="ddlStatus" runat="server" CssClass="text-input"></asp:DropDownList>
                </div>
                <div>
                    <label for="txtNextFollowUpDate">Next follow up date</label>
                    <asp:TextBox ID="txtNextFollowUpDate" runat="server" CssClass="text-input" TextMode="Date"></asp:TextBox>
                </div>
            </div>

            <div class="security-form-grid">
                <div>
                    <label for="txtFeedback">Customer feedback</label>
                    <asp:TextBox ID="txtFeedback" runat="server" CssClass="text-input" TextMode="MultiLine" Rows="5"></asp:TextBox>
                </div>
            </div>

            <div class="security-actions">
                <asp:Button ID="btnSave" runat="server" Text="Save Follow Up" CssClass="button button-primary" />
            </div>

            <div class="security-divider"></div>
            <div class="section-heading-inline">
                <h3>Follow Up History</h3>
                <p>View all previous customer feedback and next-action dates for this invoice.</p>
            </div>

            <div class="history-grid-shell">
                <asp:GridView ID="gvHistory" runat="server" AutoGenerateColumns="False" CssClass="data-grid history-grid" GridLines="None" EmptyDataText="No follow-up history captured yet.">
                    <Columns>
                        <asp:BoundField DataField="FollowUpDate" HeaderText="Date" DataFormatString="{0:MM/dd/yyyy}" />
                        <asp:BoundField DataField="Status" HeaderText="Status" />
                        <asp:BoundField DataField="Feedback" HeaderText="Feedback" />
                        <asp:BoundField DataField="NextFollowUpDate" HeaderText="Next Follow Up" DataFormatString="{0:MM/dd/yyyy}" />
                        <asp:BoundField DataField="LoginName" HeaderText="Created By" />
                    </Columns>
                </asp:GridView>
            </div>
        </article>
    </section>
</asp:Content>
