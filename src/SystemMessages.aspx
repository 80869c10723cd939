<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.Sys" %>
<html>
<head>
  <title>SystemMessages</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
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
    <div><asp:LinkButton ID="AdministratorConsole" runat="server" Text="AdministratorConsole" /></div>
    <div><span class="cap">Top Flash Message</span> <asp:TextBox ID="TopFlashMessage" runat="server" /></div>
    <div><span class="cap">Bottom Flash Message</span> <asp:TextBox ID="BottomFlashMessage" runat="server" /></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
    <div><asp:Label ID="Label3" runat="server" /></div>
    <div><asp:Button ID="SaveFlashMessage" runat="server" Text="SaveFlashMessage" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:Label ID="Label4" runat="server" /></div>
    <div><asp:Label ID="Label5" runat="server" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
    <div><asp:Button ID="Button2" runat="server" Text="Button2" /></div>
  </form>
</body>
</html>
