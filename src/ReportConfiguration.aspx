<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.ReportConfiguration" %>
<html>
<head>
  <title>ReportConfiguration</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="StartNewIncident" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="ChangeSettings" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:Button ID="ReportSelect" runat="server" Text="ReportSelect" /></div>
    <div><asp:Button ID="ReportPreview" runat="server" Text="ReportPreview" /></div>
    <div><asp:Button ID="ReportConfig" runat="server" Text="ReportConfig" /></div>
    <div><asp:Button ID="ReportAdministration" runat="server" Text="ReportAdministration" /></div>
    <div><asp:Label ID="ReportLoginIDPasswordLabel" runat="server" Text="Report Login ID Password" /> <asp:TextBox ID="ReportDBLoginIDPassword" runat="server" TextMode="Password" /></div>
    <div><asp:Label ID="ReportLoginIDLabel" runat="server" Text="Report Login ID" /> <asp:TextBox ID="ReportDBLoginID" runat="server" /></div>
    <div><asp:Label ID="ReportServerLabel" runat="server" Text="Report Server" /> <asp:TextBox ID="ReportServerName" runat="server" /></div>
    <div><asp:Label ID="ReportsURLLabel" runat="server" Text="Reports URL" /> <asp:TextBox ID="ReportsURL" runat="server" /></div>
    <div><asp:Label ID="Label5" runat="server" /></div>
    <div><asp:Button ID="SaveSettings" runat="server" Text="Save Settings" /></div>
    <div><asp:Label ID="ReportServerHelpLabel" runat="server" Text="Report Server Help" /></div>
    <div><asp:Label ID="ReportLoginIDHelpLabel" runat="server" Text="Report Login ID Help" /></div>
    <div><asp:Label ID="ReportLoginIDPasswordHelpLabel" runat="server" Text="Report Login ID Password Help" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
    <div><span class="cap">Password Confirmation</span> <asp:TextBox ID="PasswordConfirmation" runat="server" TextMode="Password" /></div>
    <div><asp:Button ID="Button3" runat="server" Text="Button3" /></div>
  </form>
</body>
</html>
