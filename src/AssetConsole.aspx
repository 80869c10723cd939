<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.AssetConsole" %>
<html>
<head>
  <title>AssetConsole</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="Label1" runat="server" Text="Asset Management Console" /></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" Text="Num Found" /></div>
    <div><asp:Label ID="NumFoundLabel2" runat="server" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:Label ID="Label6" runat="server" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Label ID="Label9" runat="server" Text="Late Breaking News..." /></div>
    <div><asp:Button ID="ChangAvailability" runat="server" Text="Change Availability" /></div>
    <div><asp:LinkButton ID="ManagementConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="Assets" runat="server" Text="Manage your Assets" /></div>
    <div><asp:Button ID="Components" runat="server" Text="Manage your Components" /></div>
    <div><asp:Panel ID="Panel21" runat="server"></asp:Panel></div>
    <div><asp:ImageButton ID="ImageButton2" runat="server" AlternateText="ImageButton2" /></div>
    <div><asp:ImageButton ID="ImageButton1" runat="server" AlternateText="ImageButton1" /></div>
    <div><asp:Button ID="ManageSoftware" runat="server" Text="Manage Software &amp; Licenses" /></div>
    <div><asp:ImageButton ID="ManageSoftwareImageButton" runat="server" AlternateText="ManageSoftwareImageButton" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
  </form>
</body>
</html>
