<%@ Page Language="VB" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" Title="Something Went Wrong" %>

<script runat="server">
    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim referenceCode = Convert.ToString(Request.QueryString("ref"))
        litReferenceCode.Text = Server.HtmlEncode(If(String.IsNullOrWhiteSpace(referenceCode), "Not available", referenceCode))
    End Sub
</script>

<asp:Content ContentPlaceHolderID="TitleContent" runat="server">
    Something Went Wrong
</asp:Content>
<asp:Content ContentPlaceHolderID="MainContent" runat="server">
    <section class="panel-card">
        <article>
            <h2>Something went wrong</h2>
            <p>Reference code: <strong id="errorReference"><asp:Literal ID="litReferenceCode" runat="server" /></strong></p>
            <div>
                <a href="<%=ResolveUrl("~/Dashboard/Home.aspx")%>" class="button button-primary">Back to dashboard</a>
                <a href="<%=ResolveUrl("~/Reports/SystemErrors.aspx")%>" class="button button-secondary">View system errors</a>
                <a href="<%=ResolveUrl("~/Account/Login.aspx")%>" class="button button-secondary">Go to login</a>
            </div>
        </article>
    </section>
</asp:Content>
