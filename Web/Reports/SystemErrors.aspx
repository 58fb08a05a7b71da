<%@ Page Language="VB" MasterPageFile="~/MasterPages/Site.master"
    AutoEventWireup="false" CodeBehind="SystemErrors.aspx.vb" Inherits="Reports_SystemErrorsPage" %>

<asp:Content ID="cntTitle" ContentPlaceHolderID="TitleContent" runat="server">System Errors</asp:Content>

<asp:Content ID="cntMain" ContentPlaceHolderID="MainContent" runat="server">
    <section class="history-shell">
        <article class="panel-card history-card">
            <div class="history-header">
                <div>
                    <span class="eyebrow">Reports</span>
                    <h2>System errors</h2>
                    <p>Captured runtime errors with reference codes and request details.</p>
                </div>
            </div>

            <div class="history-filters compact-history-filters">
                <div class="inline-filter-row">
                    <div class="field-wrap">
                        <label for="txtFromDate">From</label>
                        <asp:TextBox ID="txtFromDate" runat="server" CssClass="text-input" TextMode="Date" />
                    </div>
                    <div class="field-wrap">
                        <label for="txtToDate">To</label>
                        <asp:TextBox ID="txtToDate" runat="server" CssClass="text-input" TextMode="Date" />
                    </div>
                    <div class="field-wrap field-wrap-wide">
                        <label for="txtKeyword">Search</label>
                        <asp:TextBox ID="txtKeyword" runat="server" CssClass="text-input" MaxLength="200" />
                    </div>
                    <div class="history-actions">
                        <asp:Button ID="btnSearch" runat="server" Text="Search" CssClass="button button-primary button-inline" />
                    </div>
                </div>
            </div>

            <asp:Label ID="lblMessage" runat="server" CssClass="status-message" />

            <div class="history-grid-wrap">
                <asp:GridView
                    ID="gvErrors"
                    runat="server"
                    AutoGenerateColumns="False"
                    CssClass="data-grid history-grid"
                    GridLines="None"
                    ShowFooter="False"
                    EmptyDataText="No system errors found for the selected criteria.">
                    <Columns>
                        <asp:BoundField DataField="CreatedOn" HeaderText="Date / Time" DataFormatString="{0:dd-MMM-yyyy hh:mm tt}" />
                        <asp:BoundField DataField="ReferenceCode" HeaderText="Reference" />
                        <asp:BoundField DataField="LoginName" HeaderText="Login" />
                        <asp:BoundField DataField="RequestUrl" HeaderText="Request" />
                        <asp:BoundField DataField="ErrorMessage" HeaderText="Error" />
                        <asp:BoundField DataField="InnerErrorMessage" HeaderText="Inner error" />
                        <asp:BoundField DataField="SourceIp" HeaderText="IP" />
                        <asp:TemplateField HeaderText="Details" HeaderStyle-CssClass="action-col" ItemStyle-CssClass="action-col action-col-tight">
                            <ItemTemplate>
                                <button type="button" class="icon-action-button" title="View details" onclick="openSystemErrorDetails(this); return false;">
                                    <span class="icon-action icon-action-open" aria-hidden="true"></span>
                                </button>
                                <asp:HiddenField ID="hfReferenceCode" runat="server" Value='<%# Convert.ToString(Eval("ReferenceCode")) %>' />
                                <asp:HiddenField ID="hfCreatedOn" runat="server" Value='<%# Convert.ToString(Eval("CreatedOn", "{0:dd-MMM-yyyy hh:mm tt}")) %>' />
                                <asp:HiddenField ID="hfLoginName" runat="server" Value='<%# Convert.ToString(Eval("LoginName")) %>' />
                                <asp:HiddenField ID="hfRequestUrl" runat="server" Value='<%# Convert.ToString(Eval("RequestUrl")) %>' />
                                <asp:HiddenField ID="hfHttpMethod" runat="server" Value='<%# Convert.ToString(Eval("HttpMethod")) %>' />
                                <asp:HiddenField ID="hfErrorMessage" runat="server" Value='<%# Convert.ToString(Eval("ErrorMessage")) %>' />
                                <asp:HiddenField ID="hfInnerErrorMessage" runat="server" Value='<%# Convert.ToString(Eval("InnerErrorMessage")) %>' />
                                <asp:HiddenField ID="hfSourcePage" runat="server" Value='<%# Convert.ToString(Eval("SourcePage")) %>' />
                                <asp:HiddenField ID="hfSourceIp" runat="server" Value='<%# Convert.ToString(Eval("SourceIp")) %>' />
                                <asp:HiddenField ID="hfUserAgent" runat="server" Value='<%# Convert.ToString(Eval("UserAgent")) %>' />
                                <asp:HiddenField ID="hfStackTrace" runat="server" Value='<%# Convert.ToString(Eval("StackTrace")) %>' />
                            </ItemTemplate>
                        </asp:TemplateField>
                    </Columns>
                </asp:GridView>
            </div>
        </article>
    </section>

    <div id="systemErrorDetailsModal" class="details-modal" style="display: none;" onclick="closeSystemErrorDetails(event);">
        <div class="details-modal-card panel-card" onclick="event.stopPropagation();">
            <div class="panel-card-header">
                <div>
                    <span class="eyebrow">System Error</span>
                    <h2 id="systemErrorDetailsTitle">Error details</h2>
                    <p>Captured request and technical trace.</p>
                </div>
                <button type="button" class="icon-action-button" title="Close" onclick="closeSystemErrorDetails(); return false;">
                    <span class="icon-action icon-action-remove-solid" aria-hidden="true">x</span>
                </button>
            </div>

            <div class="details-modal-grid">
                <div class="details-item">
                    <span class="details-label">Reference</span>
                    <div id="detailReferenceCode" class="details-value"></div>
                </div>
                <div class="details-item">
                    <span class="details-label">Date / Time</span>
                    <div id="detailCreatedOn" class="details-value"></div>
                </div>
                <div class="details-item">
                    <span class="details-label">Login</span>
                    <div id="detailLoginName" class="details-value"></div>
                </div>
                <div class="details-item">
                    <span class="details-label">IP</span>
                    <div id="detailSourceIp" class="details-value"></div>
                </div>
                <div class="details-item details-item-wide">
                    <span class="details-label">Request URL</span>
                    <div id="detailRequestUrl" class="details-value"></div>
                </div>
                <div class="details-item">
                    <span class="details-label">Method</span>
                    <div id="detailHttpMethod" class="details-value"></div>
                </div>
                <div class="details-item details-item-wide">
                    <span class="details-label">Source page</span>
                    <div id="detailSourcePage" class="details-value"></div>
                </div>
                <div class="details-item details-item-wide">
                    <span class="details-label">Error message</span>
                    <div id="detailErrorMessage" class="details-value details-value-block"></div>
                </div>
                <div class="details-item details-item-wide">
                    <span class="details-label">Inner error</span>
                    <div id="detailInnerErrorMessage" class="details-value details-value-block"></div>
                </div>
                <div class="details-item details-item-wide">
                    <span class="details-label">User agent</span>
                    <div id="detailUserAgent" class="details-value details-value-block"></div>
                </div>
                <div class="details-item details-item-wide">
                    <span class="details-label">Stack trace</span>
                    <pre id="detailStackTrace" class="details-stacktrace"></pre>
                </div>
            </div>
        </div>
    </div>

    <script type="text/javascript">
        function openSystemErrorDetails(button) {
            var row = button.closest('tr');
            if (!row) return;

            setDetailsValue('detailReferenceCode', getHiddenValue(row, 'hfReferenceCode'));
            setDetailsValue('detailCreatedOn', getHiddenValue(row, 'hfCreatedOn'));
            setDetailsValue('detailLoginName', getHiddenValue(row, 'hfLoginName'));
            setDetailsValue('detailRequestUrl', getHiddenValue(row, 'hfRequestUrl'));
            setDetailsValue('detailHttpMethod', getHiddenValue(row, 'hfHttpMethod'));
            setDetailsValue('detailErrorMessage', getHiddenValue(row, 'hfErrorMessage'));
            setDetailsValue('detailInnerErrorMessage', getHiddenValue(row, 'hfInnerErrorMessage'));
            setDetailsValue('detailSourcePage', getHiddenValue(row, 'hfSourcePage'));
            setDetailsValue('detailSourceIp', getHiddenValue(row, 'hfSourceIp'));
            setDetailsValue('detailUserAgent', getHiddenValue(row, 'hfUserAgent'));
            setDetailsValue('detailStackTrace', getHiddenValue(row, 'hfStackTrace'));

            var modal = document.getElementById('systemErrorDetailsModal');
            if (modal) {
                modal.style.display = 'flex';
            }
        }

        function closeSystemErrorDetails(event) {
            if (event && event.target && event.target !== event.currentTarget) {
                return;
            }

            var modal = document.getElementById('systemErrorDetailsModal');
            if (modal) {
                modal.style.display = 'none';
            }
        }

        function getHiddenValue(row, suffix) {
            var field = row.querySelector('[id$="' + suffix + '"]');
            return field ? field.value : '';
        }

        function setDetailsValue(id, value) {
            var target = document.getElementById(id);
            if (!target) return;
            target.textContent = value && value.length ? value : 'Not available';
        }
    </script>
</asp:Content>
