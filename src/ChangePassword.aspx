<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.ChangePassword" %>
<html>
<head>
  <title>ChangePassword</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:Label ID="Label1" runat="server" Text="Change Password" /></div>
    <div><asp:Label ID="OldPasswordLabel" runat="server" Text="Old Password" /> <asp:TextBox ID="OldPassword" runat="server" /></div>
    <div><asp:Label ID="NewPasswordLabel" runat="server" Text="New Password" /> <asp:TextBox ID="NewPassword" runat="server" /></div>
    <div><asp:Label ID="ConfigPasswordLabel" runat="server" Text="Confirm Password" /> <asp:TextBox ID="ConfirmPassword" runat="server" /></div>
    <div><asp:Button ID="ChangePasswordButton" runat="server" Text="Change Password" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="StartNewIncident" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change Profile" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="GoBack" runat="server" Text="Go Back" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
  </form>
</body>
</html>
