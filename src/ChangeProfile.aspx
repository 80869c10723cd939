<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.ChangeProfile" %>
<html>
<head>
  <title>ChangeProfile</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="ChangeSettingsLabel" runat="server" Text="Change Settings" /></div>
    <div><asp:Button ID="SaveSettings" runat="server" Text="SaveSettings" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="StartNewIncident" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="LinkButton3" runat="server" Text="LinkButton3" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="GoBack" runat="server" Text="GoBack" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:TextBox ID="AssignmentCount" runat="server" /></div>
    <div><asp:Label ID="AssignmentCountLabel" runat="server" /></div>
    <div><asp:DropDownList ID="AgentPermissions" runat="server" /></div>
    <div><asp:Label ID="AgentPermissionsLabel" runat="server" /></div>
    <div><asp:DropDownList ID="AgentGroupList" runat="server" /></div>
    <div><asp:Label ID="AgentGroupListLabel" runat="server" /></div>
    <div><asp:DropDownList ID="NotificationMethod" runat="server" /></div>
    <div><asp:Label ID="NotificationMethodLabel" runat="server" /></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
    <div><asp:TextBox ID="Password" runat="server" /></div>
    <div><asp:Label ID="PasswordLabel" runat="server" /></div>
    <div><asp:TextBox ID="Location" runat="server" /></div>
    <div><asp:Label ID="LocationLabel" runat="server" /></div>
    <div><asp:TextBox ID="Manager" runat="server" /></div>
    <div><asp:Label ID="ManagerLabel" runat="server" /></div>
    <div><asp:TextBox ID="Phone" runat="server" /></div>
    <div><asp:Label ID="PhoneLabel" runat="server" /></div>
    <div><span class="cap">AgentEmail</span> <asp:TextBox ID="AgentEmail" runat="server" /></div>
    <div><asp:Label ID="EmailLabel" runat="server" /></div>
    <div><asp:TextBox ID="EmployeeNumber" runat="server" /></div>
    <div><asp:Label ID="EmployeeNumberLabel" runat="server" /></div>
    <div><asp:TextBox ID="AgentName" runat="server" /></div>
    <div><asp:Label ID="AgentNameLabel" runat="server" /></div>
    <div><asp:TextBox ID="LoginID" runat="server" /></div>
    <div><asp:Label ID="LoginIDLabel" runat="server" /></div>
    <div><span class="cap">PreferencePage</span> <asp:DropDownList ID="PreferencePage" runat="server" /></div>
    <div><asp:Label ID="Label3" runat="server" /></div>
    <div><span class="cap">PanelImage</span> <asp:TextBox ID="PanelImage" runat="server" /></div>
    <div><asp:Label ID="Label4" runat="server" /></div>
    <div><span class="cap">Language</span> <asp:DropDownList ID="Language" runat="server" /></div>
    <div><asp:Label ID="Label5" runat="server" /></div>
    <div><span class="cap">Availability</span> <asp:DropDownList ID="Availability" runat="server" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
  </form>
</body>
</html>
