<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.AdministratorConsole" %>
<html>
<head>
  <title>Biz - Administrator Console</title>
  <style type="text/css">
    body { font-family: Verdana, Arial, sans-serif; font-size: 10pt; }
    h3 { font-size: 11pt; margin: 12px 0 4px 0; }
    div { margin: 2px 0; }
    .cap { display: inline-block; min-width: 12em; font-size: smaller; color: #555; }
    div > span:first-child { display: inline-block; min-width: 14em; }
    .bar { background: #4a6b8a; color: #fff; padding: 3px 6px; }
  </style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="Label1" runat="server" Text="Administrator Console" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" />
      <asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
    <h3>Administration</h3>
    <div><asp:Panel ID="Panel1" runat="server"></asp:Panel></div>
    <div><asp:LinkButton ID="Agents" runat="server" Text="Agents" /></div>
    <div><asp:LinkButton ID="Groups" runat="server" Text="Groups" /></div>
    <div><asp:LinkButton ID="GroupAssignments" runat="server" Text="Group Assignments" /></div>
    <div><asp:LinkButton ID="AgentAssignments" runat="server" Text="Agent Assignments" /></div>
    <div><asp:LinkButton ID="Notifications" runat="server" Text="Notifications" /></div>
    <div><asp:LinkButton ID="Escalations" runat="server" Text="Escalations" /></div>
    <div><asp:LinkButton ID="Auditing" runat="server" Text="Auditing" /></div>
    <div><asp:LinkButton ID="Categorizations" runat="server" Text="Categorizations" /></div>
    <div><asp:LinkButton ID="AssociationTypes" runat="server" Text="Association Types" /></div>
    <div><asp:LinkButton ID="StatusTransitions" runat="server" Text="Status Transitions" /></div>
    <div><asp:LinkButton ID="DefaultValues" runat="server" Text="Default Values" /></div>
    <div><asp:Button ID="Configuration" runat="server" Text="Configuration" /></div>
    <h3>System</h3>
    <div><asp:Panel ID="Panel2" runat="server"></asp:Panel></div>
    <div><asp:LinkButton ID="AgentLogins" runat="server" Text="Agent Logins" /></div>
    <div><asp:Button ID="Button12" runat="server" Text="Agent Logins" /></div>
    <div><asp:LinkButton ID="RecordLocking" runat="server" Text="Record Locking" /></div>
    <div><asp:LinkButton ID="Licensing" runat="server" Text="Licensing" /></div>
    <div><asp:LinkButton ID="EasyAccessSettings" runat="server" Text="Settings" /></div>
    <div><asp:LinkButton ID="EMailSettings" runat="server" Text="E-Mail Settings" /></div>
    <div><asp:LinkButton ID="SystemMessages" runat="server" Text="System Messages" /></div>
    <div><asp:LinkButton ID="LDAPSettings" runat="server" Text="LDAP Settings" /></div>
    <div><asp:LinkButton ID="BizModules" runat="server" Text="Biz Modules" /></div>
    <h3>Predefined values</h3>
    <div><asp:Panel ID="Panel3" runat="server"></asp:Panel></div>
    <div><asp:LinkButton ID="Linkbutton4" runat="server" Text="Predefined Tasks" /></div>
    <div><asp:LinkButton ID="Linkbutton5" runat="server" Text="Predefined Approvals" /></div>
    <div><asp:LinkButton ID="Linkbutton6" runat="server" Text="Predefined Risk Levels" /></div>
    <div><asp:LinkButton ID="PreDefinedTimeCodes" runat="server" Text="Predefined Time Codes" /></div>
    <div><asp:LinkButton ID="PreDefinedServiceRequests" runat="server" Text="Predefined Service Requests" /></div>
    <div><asp:LinkButton ID="PreDefinedAttributes" runat="server" Text="Predefined Attributes" /></div>
    <h3>Reports and monitoring</h3>
    <div><asp:Panel ID="Panel4" runat="server"></asp:Panel></div>
    <div><asp:LinkButton ID="ReportConfiguration" runat="server" Text="Report Configuration" /></div>
    <div><asp:LinkButton ID="ReportAdministration" runat="server" Text="Report Administration" /></div>
    <div><asp:LinkButton ID="Monitoring" runat="server" Text="Monitoring" /></div>
    <div><asp:LinkButton ID="Notepad" runat="server" Text="Notepad" /></div>
    <div><asp:LinkButton ID="Whiteboard" runat="server" Text="Whiteboard" /></div>
    <div><asp:LinkButton ID="ComingSoon" runat="server" Text="Coming Soon" /></div>
    <h3>Consoles</h3>
    <div><asp:Panel ID="Panel5" runat="server"></asp:Panel></div>
    <div><asp:LinkButton ID="AgentConsole" runat="server" Text="Agent Console" /></div>
    <div><asp:LinkButton ID="ManagementConsole" runat="server" Text="Management Console" /></div>
    <div><asp:LinkButton ID="AlternateConsole" runat="server" Text="Alternate Management Console" /></div>
    <div><asp:LinkButton ID="ContactConsole" runat="server" Text="Contact Console" /></div>
    <div><asp:LinkButton ID="ServiceRequest" runat="server" Text="Service Request Console" /></div>
    <div><asp:Panel ID="Panel6" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="Panel7" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="Panel21" runat="server"></asp:Panel></div>
    <div><asp:Label ID="Label3" runat="server" /></div>
    <div><asp:Label ID="Label24" runat="server" /></div>
    <div><asp:Label ID="Label9" runat="server" Text="Late Breaking News" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
  </form>
</body>
</html>
