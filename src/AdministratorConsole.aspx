<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.AdministratorConsole" %>
<html>
<head>
  <title>AdministratorConsole</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:Label ID="Label9" runat="server" /></div>
    <div><asp:LinkButton ID="LDAPSettings" runat="server" Text="LDAPSettings" /></div>
    <div><asp:LinkButton ID="ReportConfiguration" runat="server" Text="ReportConfiguration" /></div>
    <div><asp:Button ID="Configuration" runat="server" Text="Configuration" /></div>
    <div><asp:Button ID="Button12" runat="server" Text="Button12" /></div>
    <div><asp:LinkButton ID="ReportAdministration" runat="server" Text="ReportAdministration" /></div>
    <div><asp:LinkButton ID="Notepad" runat="server" Text="Notepad" /></div>
    <div><asp:LinkButton ID="Whiteboard" runat="server" Text="Whiteboard" /></div>
    <div><asp:LinkButton ID="Monitoring" runat="server" Text="Monitoring" /></div>
    <div><asp:LinkButton ID="EasyAccessSettings" runat="server" Text="EasyAccessSettings" /></div>
    <div><asp:LinkButton ID="AgentLogins" runat="server" Text="AgentLogins" /></div>
    <div><asp:LinkButton ID="Auditing" runat="server" Text="Auditing" /></div>
    <div><asp:LinkButton ID="Escalations" runat="server" Text="Escalations" /></div>
    <div><asp:LinkButton ID="Notifications" runat="server" Text="Notifications" /></div>
    <div><asp:LinkButton ID="AgentAssignments" runat="server" Text="AgentAssignments" /></div>
    <div><asp:LinkButton ID="GroupAssignments" runat="server" Text="GroupAssignments" /></div>
    <div><asp:LinkButton ID="Categorizations" runat="server" Text="Categorizations" /></div>
    <div><asp:LinkButton ID="Groups" runat="server" Text="Groups" /></div>
    <div><asp:LinkButton ID="Agents" runat="server" Text="Agents" /></div>
    <div><asp:LinkButton ID="SystemMessages" runat="server" Text="SystemMessages" /></div>
    <div><asp:LinkButton ID="EMailSettings" runat="server" Text="EMailSettings" /></div>
    <div><asp:LinkButton ID="Licensing" runat="server" Text="Licensing" /></div>
    <div><asp:LinkButton ID="RecordLocking" runat="server" Text="RecordLocking" /></div>
    <div><asp:LinkButton ID="AssociationTypes" runat="server" Text="AssociationTypes" /></div>
    <div><asp:LinkButton ID="Linkbutton4" runat="server" Text="Linkbutton4" /></div>
    <div><asp:LinkButton ID="Linkbutton5" runat="server" Text="Linkbutton5" /></div>
    <div><asp:LinkButton ID="Linkbutton6" runat="server" Text="Linkbutton6" /></div>
    <div><asp:Label ID="Label24" runat="server" /></div>
    <div><asp:Panel ID="Panel21" runat="server"></asp:Panel></div>
    <div><asp:LinkButton ID="ComingSoon" runat="server" Text="ComingSoon" /></div>
    <div><asp:LinkButton ID="StatusTransitions" runat="server" Text="StatusTransitions" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:LinkButton ID="PreDefinedTimeCodes" runat="server" Text="PreDefinedTimeCodes" /></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" /></div>
    <div><asp:LinkButton ID="DefaultValues" runat="server" Text="DefaultValues" /></div>
    <div><asp:LinkButton ID="ContactConsole" runat="server" Text="ContactConsole" /></div>
    <div><asp:LinkButton ID="AgentConsole" runat="server" Text="AgentConsole" /></div>
    <div><asp:LinkButton ID="ManagementConsole" runat="server" Text="ManagementConsole" /></div>
    <div><asp:LinkButton ID="AlternateConsole" runat="server" Text="AlternateConsole" /></div>
    <div><asp:LinkButton ID="ServiceRequest" runat="server" Text="ServiceRequest" /></div>
    <div><asp:LinkButton ID="PreDefinedServiceRequests" runat="server" Text="PreDefinedServiceRequests" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
    <div><asp:LinkButton ID="PreDefinedAttributes" runat="server" Text="PreDefinedAttributes" /></div>
    <div><asp:Label ID="Label3" runat="server" /></div>
    <div><asp:LinkButton ID="BizModules" runat="server" Text="BizModules" /></div>
    <div><asp:Panel ID="Panel6" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="Panel1" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="Panel2" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="Panel3" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="Panel4" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="Panel5" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="Panel7" runat="server"></asp:Panel></div>
  </form>
</body>
</html>
