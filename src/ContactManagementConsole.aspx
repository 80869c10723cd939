<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.ContactManagementConsole" %>
<html>
<head>
  <title>ContactManagementConsole</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="Label1" runat="server" Text="Contact Management Console" /></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" Text="Num Found" /></div>
    <div><asp:Label ID="NumFoundLabel2" runat="server" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:Label ID="Label6" runat="server" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Label ID="Label9" runat="server" Text="Late Breaking News" /></div>
    <div><asp:Button ID="ChangAvailability" runat="server" Text="ChangAvailability" /></div>
    <div><asp:LinkButton ID="ManagementConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="Company" runat="server" Text="Company" /></div>
    <div><asp:Button ID="BusinessUnit" runat="server" Text="Business Unit" /></div>
    <div><asp:Button ID="Organizations" runat="server" Text="Organization" /></div>
    <div><asp:Button ID="Sites" runat="server" Text="Sites" /></div>
    <div><asp:Button ID="Departments" runat="server" Text="Departments" /></div>
    <div><asp:Button ID="Contact" runat="server" Text="Contact" /></div>
    <div><asp:Panel ID="Panel21" runat="server"></asp:Panel></div>
    <div><asp:ImageButton ID="ImageButton2" runat="server" AlternateText="ImageButton2" /></div>
    <div><asp:ImageButton ID="Imagebutton1" runat="server" AlternateText="Imagebutton1" /></div>
    <div><asp:ImageButton ID="Imagebutton3" runat="server" AlternateText="Imagebutton3" /></div>
    <div><asp:ImageButton ID="Imagebutton4" runat="server" AlternateText="Imagebutton4" /></div>
    <div><asp:ImageButton ID="Imagebutton5" runat="server" AlternateText="Imagebutton5" /></div>
    <div><asp:ImageButton ID="Imagebutton6" runat="server" AlternateText="Imagebutton6" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
  </form>
</body>
</html>
