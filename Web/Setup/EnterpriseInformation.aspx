<%@ Page Title="Enterprise Information" Language="VB" MasterPageFile="~/MasterPages/Site.master" AutoEventWireup="false" CodeBehind="EnterpriseInformationPage.aspx.vb" Inherits="Setup_EnterpriseInformationPage" %>

<asp:Content ID="EnterpriseInfoTitleContent" ContentPlaceHolderID="TitleContent" runat="server">Enterprise Information</asp:Content>
<asp:Content ID="EnterpriseInfoMainContent" ContentPlaceHolderID="MainContent" runat="server">
    <section class="security-page">
        <article class="panel-card security-card">
            <div class="module-header">
                <div>
                    <span class="eyebrow">Setup</span>
                    <h2>Enterprise information</h2>
                </div>
            </div>
            <asp:Label ID="lblMessage" runat="server" CssClass="status-message" />
            <div class="security-form-grid security-form-grid-three">
                <div>
                    <label for="txtName">Enterprise name</label>
                    <asp:TextBox ID="txtName" runat="server" CssClass="text-input" MaxLength="200" />
                </div>
                <div>
                    <label for="txtCity">City</label>
                    <asp:TextBox ID="txtCity" runat="server" CssClass="text-input" MaxLength="200" />
                </div>
                <div>
                    <label for="txtPhoneNo">Phone number</label>
                    <asp:TextBox ID="txtPhoneNo" runat="server" CssClass="text-input" MaxLength="100" />
                </div>
                <div>
                    <label for="txtEmailAddress">Email address</label>
                    <asp:TextBox ID="txtEmailAddress" runat="server" CssClass="text-input" MaxLength="200" />
                    <asp:RegularExpressionValidator ID="revEmailAddress" runat="server" ControlToValidate="txtEmailAddress" ValidationExpression="^$|^[^@\s]+@[^@\s]+\.[^@\s]+$" ErrorMessage="Enter a valid email address." Display="Dynamic" CssClass="field-validation-error" />
                </div>
                <div>
                    <label for="txtOwnerName">Owner name</label>
                    <asp:TextBox ID="txtOwnerName" runat="server" CssClass="text-input" MaxLength="200" />
                </div>
                <div>
                    <label for="txtOwnerContactNo">Owner contact no</label>
                    <asp:TextBox ID="txtOwnerContactNo" runat="server" CssClass="text-input" MaxLength="100" />
                </div>
            </div>
            <div class="security-form-grid">
                <div>
                    <label for="txtAddress">Address</label>
                    <asp:TextBox ID="txtAddress" runat="server" CssClass="text-input" TextMode="MultiLine" Rows="3" MaxLength="500" />
                </div>
            </div>
            <div class="module-header">
                <div>
                    <span class="eyebrow">WhatsApp</span>
                    <h3>Enterprise WhatsApp API</h3>
                </div>
            </div>
            <div class="security-form-grid security-form-grid-three">
                <div>
                    <label for="chkWhatsAppApiEnabled">Enable WhatsApp sending</label>
                    <asp:CheckBox ID="chkWhatsAppApiEnabled" runat="server" CssClass="checkbox-input" />
                </div>
                <div>
                    <label for="txtWhatsAppApiVersion">API version</label>
                    <asp:TextBox ID="txtWhatsAppApiVersion" runat="server" CssClass="text-input" MaxLength="50" />
                </div>
                <div>
                    <label for="txtWhatsAppDefaultCountryCode">Default country code</label>
                    <asp:TextBox ID="txtWhatsAppDefaultCountryCode" runat="server" CssClass="text-input" MaxLength="10" />
                </div>
                <div>
                    <label for="txtWhatsAppPhoneNumberId">Phone number ID</label>
                    <asp:TextBox ID="txtWhatsAppPhoneNumberId" runat="server" CssClass="text-input" MaxLength="100" />
                </div>
                <div class="span-2">
                    <label for="txtWhatsAppAccessToken">Access token</label>
                    <asp:TextBox ID="txtWhatsAppAccessToken" runat="server" CssClass="text-input" TextMode="MultiLine" Rows="3" MaxLength="1000" />
                </div>
            </div>
            <div class="module-header">
                <div>
                    <span class="eyebrow">Email</span>
                    <h3>Enterprise Email Settings</h3>
                </div>
            </div>
            <div class="security-form-grid security-form-grid-three">
                <div>
                    <label for="chkEmailApiEnabled">Enable email notifications</label>
                    <asp:CheckBox ID="chkEmailApiEnabled" runat="server" CssClass="checkbox-input" />
                </div>
                <div>
                    <label for="txtEmailSmtpHost">SMTP host</label>
                    <asp:TextBox ID="txtEmailSmtpHost" runat="server" CssClass="text-input" MaxLength="200" />
                </div>
                <div>
                    <label for="txtEmailSmtpPort">SMTP port</label>
                    <asp:TextBox ID="txtEmailSmtpPort" runat="server" CssClass="text-input" TextMode="Number" MaxLength="10" />
                </div>
                <div>
                    <label for="chkEmailUseSsl">Use SSL</label>
                    <asp:CheckBox ID="chkEmailUseSsl" runat="server" CssClass="checkbox-input" />
                </div>
                <div>
                    <label for="txtEmailSenderName">Sender name</label>
                    <asp:TextBox ID="txtEmailSenderName" runat="server" CssClass="text-input" MaxLength="200" />
                </div>
                <div>
                    <label for="txtEmailSenderAddress">Sender email</label>
                    <asp:TextBox ID="txtEmailSenderAddress" runat="server" CssClass="text-input" MaxLength="200" />
                    <asp:RegularExpressionValidator ID="revEmailSenderAddress" runat="server" ControlToValidate="txtEmailSenderAddress" ValidationExpression="^$|^[^@\s]+@[^@\s]+\.[^@\s]+$" ErrorMessage="Enter a valid sender email address." Display="Dynamic" CssClass="field-validation-error" />
                </div>
                <div>
                    <label for="txtEmailUserName">SMTP username</label>
                    <asp:TextBox ID="txtEmailUserName" runat="server" CssClass="text-input" MaxLength="200" />
                </div>
                <div class="span-2">
                    <label for="txtEmailPassword">SMTP password</label>
                    <asp:TextBox ID="txtEmailPassword" runat="server" CssClass="text-input" TextMode="Password" MaxLength="500" />
                </div>
            </div>
            <div class="module-header">
                <div>
                    <span class="eyebrow">SMS</span>
                    <h3>Enterprise SMS API</h3>
                </div>
            </div>
            <div class="security-form-grid security-form-grid-three">
                <div>
                    <label for="chkSmsApiEnabled">Enable SMS sending</label>
                    <asp:CheckBox ID="chkSmsApiEnabled" runat="server" CssClass="checkbox-input" />
                </div>
                <div>
                    <label for="txtSmsApiUrl">SMS API URL</label>
                    <asp:TextBox ID="txtSmsApiUrl" runat="server" CssClass="text-input" MaxLength="500" />
                </div>
                <div>
                    <label for="txtSmsDefaultCountryCode">Default country code</label>
                    <asp:TextBox ID="txtSmsDefaultCountryCode" runat="server" CssClass="text-input" MaxLength="10" />
                </div>
                <div>
                    <label for="txtSmsSenderId">Sender ID</label>
                    <asp:TextBox ID="txtSmsSenderId" runat="server" CssClass="text-input" MaxLength="100" />
                </div>
                <div class="span-2">
                    <label for="txtSmsApiToken">SMS API token</label>
                    <asp:TextBox ID="txtSmsApiToken" runat="server" CssClass="text-input" TextMode="MultiLine" Rows="3" MaxLength="500" />
                </div>
            </div>
            <div class="module-header">
                <div>
                    <span class="eyebrow">AI Help</span>
                    <h3>In-app AI assistance</h3>
                </div>
            </div>
            <div class="security-form-grid security-form-grid-three">
                <div>
                    <label for="chkAiHelpVisible">Show AI Help icon in application</label>
                    <asp:CheckBox ID="chkAiHelpVisible" runat="server" CssClass="checkbox-input" />
                </div>
                <div>
                    <label for="chkAiHelpEnabled">Enable AI answers</label>
                    <asp:CheckBox ID="chkAiHelpEnabled" runat="server" CssClass="checkbox-input" />
                </div>
                <div>
                    <label for="txtAiHelpModel">AI model</label>
                    <asp:TextBox ID="txtAiHelpModel" runat="server" CssClass="text-input" MaxLength="100" />
                </div>
                <div class="span-2">
                    <label for="txtAiHelpApiKey">OpenAI API key</label>
                    <asp:TextBox ID="txtAiHelpApiKey" runat="server" CssClass="text-input" TextMode="Password" MaxLength="500" />
                </div>
                <div class="span-2">
                    <label for="txtAiHelpInstructions">Additional assistant instructions</label>
                    <asp:TextBox ID="txtAiHelpInstructions" runat="server" CssClass="text-input" TextMode="MultiLine" Rows="3" MaxLength="2000" />
                </div>
            </div>
            <div class="security-actions">
                <asp:Button ID="btnSave" runat="server" Text="Save enterprise information" CssClass="button button-primary" />
            </div>
        </article>
    </section>
</asp:Content>
