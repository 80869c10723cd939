<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.BizUpgrade" %>
<html>
<head>
  <title>BizUpgrade</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:Panel ID="Panel6" runat="server"></asp:Panel></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:Panel ID="Panel1" runat="server"></asp:Panel></div>
    <div><asp:Label ID="AboutLabel" runat="server" Text="About" /> <asp:TextBox ID="AboutBox" runat="server" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:Label ID="HeaderLabel" runat="server" /></div>
    <div><asp:Button ID="UpgradeDatabase" runat="server" Text="UpgradeDatabase" /></div>
    <div><asp:Button ID="Yes" runat="server" Enabled="false" Text="Yes" /></div>
    <div><asp:Button ID="No" runat="server" Enabled="false" Text="No" /></div>
  </form>
</body>
</html>
