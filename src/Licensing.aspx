<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.licensing" %>
<html>
<head>
  <title>Licensing</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="InstallTimeLabel" runat="server" Text="Install Time" /> <asp:TextBox ID="InstallTime" runat="server" ReadOnly="true" /></div>
    <div><asp:Label ID="ComputerNameLabel" runat="server" Text="Computer Name" /> <asp:TextBox ID="ComputerName" runat="server" ReadOnly="true" /></div>
    <div><asp:Label ID="EAKeyLabel" runat="server" Text="EA Key" /> <asp:TextBox ID="EAKey" runat="server" ReadOnly="true" /></div>
    <div><asp:Label ID="LicenseLabel" runat="server" Text="License" /> <asp:TextBox ID="License" runat="server" /></div>
    <div><asp:Button ID="SaveLicense" runat="server" Text="SaveLicense" /></div>
    <div><asp:Label ID="LicenseHelpLabel" runat="server" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="StartNewIncident" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="ChangeSettings" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:Button ID="AgentLogin" runat="server" Text="AgentLogin" /></div>
    <div><asp:Button ID="Email" runat="server" Text="Email" /></div>
    <div><asp:Button ID="Settings" runat="server" Text="Settings" /></div>
    <div><asp:Button ID="Button1" runat="server" Text="Button1" /></div>
    <div><asp:Button ID="RecordLocking" runat="server" Text="RecordLocking" /></div>
    <div><asp:Button ID="SystemMessages" runat="server" Text="SystemMessages" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" DataKeyField="C1" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><span class="cap">EA Module</span> <asp:TextBox ID="EAModule" runat="server" ReadOnly="true" /></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
    <div><span class="cap">License Count</span> <asp:TextBox ID="LicenseCount" runat="server" /></div>
    <div><asp:Label ID="Label3" runat="server" /></div>
    <div><asp:LinkButton ID="AdministratorConsole" runat="server" Text="AdministratorConsole" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
    <div><span class="cap">dbid</span> <asp:TextBox ID="dbid" runat="server" /></div>
  </form>
</body>
</html>
