<%@ Page Title="Barcode Printing" Language="VB" MasterPageFile="~/MasterPages/Site.master" EnableSessionState="True" AutoEventWireup="false" CodeBehind="BarcodePrintingPage.aspx.vb" Inherits="Reports_BarcodePrintingPage" MaintainScrollPositionOnPostBack="true" %>

<asp:Content ID="BarcodeTitle" ContentPlaceHolderID="TitleContent" runat="server">Barcode Printing</asp:Content>
<asp:Content ID="BarcodeMain" ContentPlaceHolderID="MainContent" runat="server">
    <section class="panel-card history-shell">
        <div class="panel-card-header">
            <div>
                <span class="section-kicker">Reports</span>
                <h2>Barcode Printing</h2>
                <p>Select products, choose label quantity, and print scannable barcode sheets.</p>
            </div>
        </div>
        <div class="transactions-filter-grid">
            <div><label for="txtProductSearch">Product search</label><asp:TextBox runat="server" ID="txtProductSearch" CssClass="text-input" MaxLength="200" placeholder="Name, barcode, product code" /></div>
            <div class="align-end"><asp:Button runat="server" ID="btnSearchProducts" Text="Search" CssClass="button button-secondary button-inline" CausesValidation="false" /></div>
            <div><label for="ddlProduct">Product</label><asp:DropDownList runat="server" ID="ddlProduct" CssClass="text-input" /></div>
            <div><label for="txtQty">Print Qty</label><asp:TextBox runat="server" ID="txtQty" CssClass="text-input" Text="1" /></div>
            <div><label for="txtPerLine">Print per line</label><asp:TextBox runat="server" ID="txtPerLine" CssClass="text-input" Text="4" /></div>
            <div class="align-end"><asp:Button runat="server" ID="btnAdd" Text="Add Item" CssClass="button button-primary button-inline" /></div>
            <div class="align-end"><asp:Button runat="server" ID="btnPrint" Text="Print Labels" CssClass="button button-secondary button-inline" CausesValidation="false" OnClientClick="window.print(); return false;" /></div>
            <div class="align-end"><asp:Button runat="server" ID="btnExportPdf" Text="Export PDF" CssClass="button button-secondary button-inline" CausesValidation="false" OnClientClick="return openBarcodePdfExport();" /></div>
        </div>
        <asp:Label runat="server" ID="lblMessage" CssClass="status-message" />
        <div class="history-grid-shell">
            <asp:GridView runat="server" ID="gvBarcodeItems" AutoGenerateColumns="false" CssClass="data-grid history-grid" GridLines="None">
                <Columns>
                    <asp:BoundField DataField="ProductName" HeaderText="Product" />
                    <asp:BoundField DataField="Barcode" HeaderText="Barcode" HeaderStyle-CssClass="grid-col-barcode" ItemStyle-CssClass="grid-col-barcode" />
                    <asp:BoundField DataField="SalePrice" HeaderText="Price" DataFormatString="{0:N2}" HeaderStyle-CssClass="grid-col-cost" ItemStyle-CssClass="grid-col-cost" />
                    <asp:BoundField DataField="LabelCount" HeaderText="Print Qty" HeaderStyle-CssClass="grid-col-qty" ItemStyle-CssClass="grid-col-qty" />
                    <asp:TemplateField HeaderText="" HeaderStyle-CssClass="grid-col-action" ItemStyle-CssClass="grid-col-action">
                        <ItemTemplate>
                            <asp:LinkButton runat="server" ID="btnRemove" CommandName="RemoveRow" CommandArgument='<%# Eval("ProductId") %>' CssClass="icon-action icon-action-remove" ToolTip="Remove item" CausesValidation="false">
                                <svg viewBox="0 0 24 24" focusable="false" aria-hidden="true"><path d="M19 11H5v2h14z"></path></svg>
                            </asp:LinkButton>
                        </ItemTemplate>
                    </asp:TemplateField>
                </Columns>
            </asp:GridView>
        </div>
    </section>
    <section class="panel-card barcode-print-sheet">
        <div class="panel-card-header">
            <div>
                <span class="section-kicker">Print preview</span>
                <h2>Barcode Labels</h2>
            </div>
        </div>
        <asp:Panel runat="server" ID="pnlBarcodeGrid" CssClass="barcode-label-grid">
        <asp:Repeater runat="server" ID="rptLabels">
            <ItemTemplate>
                <article class="barcode-label-card">
                    <strong><%#: Eval("ProductName") %></strong>
                    <span class="barcode-label-price">Price: <%# String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:N2}", Eval("SalePrice")) %></span>
                    <asp:Literal runat="server" ID="litBarcodeSvg" Text='<%# Eval("BarcodeSvg") %>' />
                </article>
            </ItemTemplate>
        </asp:Repeater>
        </asp:Panel>
    </section>
    <script type="text/javascript">
        function openBarcodePdfExport() {
            var preview = document.querySelector(".barcode-print-sheet");
            if (!preview) {
                return false;
            }

            var printWindow = window.open("", "_blank", "width=1100,height=800");
            if (!printWindow) {
                if (window.evoShAlert) {
                    window.evoShAlert("Allow pop-ups to export barcode labels as PDF.", "Pop-up blocked");
                }
                return false;
            }

            var stylesheetLinks = Array.prototype.slice.call(document.querySelectorAll("link[rel='stylesheet']")).map(function (link) {
                return "<link rel=\"stylesheet\" href=\"" + link.href + "\">";
            }).join("");

            printWindow.document.open();
            printWindow.document.write("<!doctype html><html><head><title>Barcode Labels</title>" + stylesheetLinks + "</head><body class=\"barcode-pdf-export\"><div class=\"barcode-pdf-shell\">" + preview.outerHTML + "</div><script>window.onload=function(){window.print();};<\/script></body></html>");
            printWindow.document.close();
            return false;
        }
    </script>
</asp:Content>
