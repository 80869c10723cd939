<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.ChangeProfile" %>
<html>
<head>
  <title>ChangeProfile</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="ChangeSettingsLabel" runat="server" Text="Change Settings" /></div>
    <div><asp:Button ID="SaveSettings" runat="server" Text="Save Profile" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="StartNewIncident" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="LinkButton3" runat="server" Text="LinkButton3" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="GoBack" runat="server" Text="GoBack" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:Label ID="AssignmentCountLabel" runat="server" Text="Assignment Count" /> <asp:TextBox ID="AssignmentCount" runat="server" /></div>
    <div><asp:Label ID="AgentPermissionsLabel" runat="server" Text="Agent Permissions" /> <asp:DropDownList ID="AgentPermissions" runat="server" /></div>
    <div><asp:Label ID="AgentGroupListLabel" runat="server" Text="Agent Group List" /> <asp:DropDownList ID="AgentGroupList" runat="server" /></div>
    <div><asp:Label ID="NotificationMethodLabel" runat="server" Text="Notification Method" /> <asp:DropDownList ID="NotificationMethod" runat="server" /></div>
    <div><asp:Label ID="PasswordLabel" runat="server" Text="Password" /> <asp:TextBox ID="Password" runat="server" /></div>
    <div><asp:Label ID="LocationLabel" runat="server" Text="Location" /> <asp:TextBox ID="Location" runat="server" /></div>
    <div><asp:Label ID="ManagerLabel" runat="server" Text="Manager" /> <asp:TextBox ID="Manager" runat="server" /></div>
    <div><asp:Label ID="PhoneLabel" runat="server" Text="Phone" /> <asp:TextBox ID="Phone" runat="server" /></div>
    <div><asp:Label ID="EmailLabel" runat="server" Text="Email" /> <asp:TextBox ID="AgentEmail" runat="server" /></div>
    <div><asp:Label ID="EmployeeNumberLabel" runat="server" Text="Employee Number" /> <asp:TextBox ID="EmployeeNumber" runat="server" /></div>
    <div><asp:Label ID="AgentNameLabel" runat="server" Text="Agent Name" /> <asp:TextBox ID="AgentName" runat="server" /></div>
    <div><asp:Label ID="LoginIDLabel" runat="server" Text="Login ID" /> <asp:TextBox ID="LoginID" runat="server" /></div>
    <div><asp:Label ID="Label3" runat="server" Text="Preference Page" /> <asp:DropDownList ID="PreferencePage" runat="server" /></div>
    <div><asp:Label ID="Label4" runat="server" Text="Panel Image" /> <asp:TextBox ID="PanelImage" runat="server" /></div>
    <div><asp:Label ID="Label5" runat="server" Text="Language" /> <asp:DropDownList ID="Language" runat="server" /></div>
    <div><asp:Label ID="Label2" runat="server" Text="Availability" /> <asp:DropDownList ID="Availability" runat="server" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
  </form>
</body>
</html>
