<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.HelpConsole" %>
<html>
<head>
  <title>HelpConsole</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:Button ID="HelpDesk" runat="server" Text="HelpDesk" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:Label ID="Label6" runat="server" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="ChangeSettings" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:Label ID="Label9" runat="server" /></div>
    <div><asp:LinkButton ID="ManagementConsole" runat="server" Text="ManagementConsole" /></div>
    <div><asp:Panel ID="Panel21" runat="server"></asp:Panel></div>
    <div><asp:ImageButton ID="ImageButton2" runat="server" AlternateText="ImageButton2" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" /></div>
    <div><asp:ImageButton ID="AdminGuideButton" runat="server" AlternateText="AdminGuideButton" /></div>
    <div><asp:Button ID="AdminGuide" runat="server" Text="AdminGuide" /></div>
    <div><asp:ImageButton ID="LibraryImage" runat="server" AlternateText="LibraryImage" /></div>
    <div><asp:Button ID="LibraryButton" runat="server" Text="LibraryButton" /></div>
    <div><asp:Button ID="AgentGuideButton" runat="server" Text="AgentGuideButton" /></div>
    <div><asp:ImageButton ID="AgentGuideImageButton" runat="server" AlternateText="AgentGuideImageButton" /></div>
  </form>
</body>
</html>
