<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.LDAPSettings" %>
<html>
<head>
  <title>LDAPSettings</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Panel ID="Panel1" runat="server"></asp:Panel></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="StartNewIncident" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="ChangeSettings" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:Panel ID="Panel12" runat="server"></asp:Panel></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:Panel ID="Panel3" runat="server"></asp:Panel></div>
    <div><asp:Label ID="ReportsURLLabel" runat="server" Text="Reports URL" /></div>
    <div><asp:Label ID="Label5" runat="server" /></div>
    <div><asp:Button ID="SaveSettings" runat="server" Text="SaveSettings" /></div>
    <div><asp:Label ID="ReportServerLabel" runat="server" Text="Report Server" /></div>
    <div><asp:Label ID="ReportServerHelpLabel" runat="server" Text="Report Server Help" /></div>
    <div><asp:Label ID="ReportLoginIDPasswordLabel" runat="server" Text="Report Login ID Password" /></div>
    <div><asp:Label ID="ReportLoginIDPasswordHelpLabel" runat="server" Text="Report Login ID Password Help" /></div>
    <div><span class="cap">LDAP Server</span> <asp:TextBox ID="LDAPServer" runat="server" /></div>
    <div><span class="cap">LDAP User</span> <asp:TextBox ID="LDAPUser" runat="server" /></div>
    <div><span class="cap">LDAP User Password</span> <asp:TextBox ID="LDAPUserPassword" runat="server" TextMode="Password" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" DataKeyField="LDAPTarget" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Button ID="Clear" runat="server" Text="Clear" /></div>
    <div><span class="cap">Confirmation Password</span> <asp:TextBox ID="ConfirmationPassword" runat="server" TextMode="Password" /></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
    <div><span class="cap">Description</span> <asp:TextBox ID="Description" runat="server" /></div>
    <div><asp:Label ID="Label3" runat="server" /></div>
    <div><asp:Label ID="Label4" runat="server" /></div>
    <div><asp:Button ID="No" runat="server" Enabled="false" Text="No" /></div>
    <div><asp:Button ID="Yes" runat="server" Enabled="false" Text="Yes" /></div>
    <div><asp:Button ID="DeleteLDAPSetting" runat="server" Text="DeleteLDAPSetting" /></div>
    <div><asp:Label ID="Label6" runat="server" /></div>
    <div><asp:LinkButton ID="AdministratorConsole" runat="server" Text="AdministratorConsole" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
    <div><asp:CheckBox ID="GlobalCatalogue" runat="server" /></div>
    <div><asp:Label ID="GlobalCatalogueLabel" runat="server" Text="Global Catalogue" /></div>
  </form>
</body>
</html>
