<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.settings" %>
<html>
<head>
  <title>Settings</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="VersionLabel" runat="server" Text="Version" /> <asp:TextBox ID="Version" runat="server" /></div>
    <div><asp:Label ID="MaximumRecordsReturnedLabel" runat="server" Text="Maximum Records Returned" /> <asp:TextBox ID="MaximumRecordsReturned" runat="server" /></div>
    <div><asp:Label ID="AuditingLabel" runat="server" Text="Auditing" /></div>
    <div><asp:Label ID="ForcedCategorizationsLabel" runat="server" Text="Forced Categorizations" /> <asp:DropDownList ID="ForcedCategorizations" runat="server" /></div>
    <div><asp:Label ID="GroupAssignmentsLabel" runat="server" Text="Group Assignments" /> <asp:DropDownList ID="GroupAssignment" runat="server" /></div>
    <div><asp:Label ID="AgentAssignmentsLabel" runat="server" Text="Agent Assignments" /> <asp:DropDownList ID="AgentAssignment" runat="server" /></div>
    <div><span class="cap">Audit</span> <asp:DropDownList ID="Audit" runat="server" /></div>
    <div><asp:Label ID="AttachmentUNCPathLabel" runat="server" Text="Attachment UNC Path" /> <asp:TextBox ID="AttachmentUNCPath" runat="server" /></div>
    <div><asp:Label ID="LDAPAuthenticationLabel" runat="server" Text="LDAP Authentication" /> <asp:DropDownList ID="LDAPAuthentication" runat="server" /></div>
    <div><asp:Label ID="LDAPLoginTypeLabel" runat="server" Text="LDAP Login Type" /> <asp:DropDownList ID="LDAPLoginType" runat="server" /></div>
    <div><asp:Button ID="ModifySettings" runat="server" Text="ModifySettings" /></div>
    <div><asp:Label ID="ServerTimeLabel" runat="server" Text="Server Time" /></div>
    <div><asp:Label ID="CategorizationHelpLabel" runat="server" Text="Categorization Help" /></div>
    <div><asp:Label ID="GroupAssignmentsHelpLabel" runat="server" Text="Group Assignments Help" /></div>
    <div><asp:Label ID="UNCPathHelpLabel" runat="server" Text="UNC Path Help" /></div>
    <div><asp:Label ID="AgentAssignmentsHelpLabel" runat="server" Text="Agent Assignments Help" /></div>
    <div><asp:Label ID="AuditingHelpLabel" runat="server" Text="Auditing Help" /></div>
    <div><asp:Label ID="LDAPHelpLabel" runat="server" Text="LDAP Help" /></div>
    <div><asp:Label ID="LDAPLoginTypeHelpLabel" runat="server" Text="LDAP Login Type Help" /></div>
    <div><asp:Label ID="UseServerTimeLabel" runat="server" Text="Use Server Time" /> <asp:DropDownList ID="UseServerTime" runat="server" /></div>
    <div><span class="cap">Attachment URL</span> <asp:TextBox ID="AttachmentURL" runat="server" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
    <div><asp:Label ID="Label3" runat="server" /></div>
    <div><asp:Label ID="SessionTimeoutLabel" runat="server" Text="Session Timeout" /> <asp:TextBox ID="SessionTimeout" runat="server" /></div>
    <div><asp:Label ID="Label4" runat="server" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="StartNewIncident" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="ChangeSettings" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:Label ID="Label5" runat="server" /></div>
    <div><asp:Label ID="ReportsURLLabel" runat="server" Text="Reports URL" /> <asp:TextBox ID="ReportsURL" runat="server" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:Button ID="AgentLogin" runat="server" Text="AgentLogin" /></div>
    <div><asp:Button ID="Email" runat="server" Text="Email" /></div>
    <div><asp:Button ID="Button1" runat="server" Text="Button1" /></div>
    <div><asp:Button ID="Licensing" runat="server" Text="Licensing" /></div>
    <div><asp:Button ID="RecordLocking" runat="server" Text="RecordLocking" /></div>
    <div><asp:Button ID="SystemMessages" runat="server" Text="SystemMessages" /></div>
    <div><span class="cap">Report Server Name</span> <asp:TextBox ID="ReportServerName" runat="server" /></div>
    <div><asp:Label ID="Label6" runat="server" /></div>
    <div><asp:Label ID="Label7" runat="server" /></div>
    <div><span class="cap">Report DB Login ID</span> <asp:TextBox ID="ReportDBLoginID" runat="server" /></div>
    <div><asp:Label ID="Label8" runat="server" /></div>
    <div><asp:Label ID="Label9" runat="server" /></div>
    <div><span class="cap">Report DB Login ID Password</span> <asp:TextBox ID="ReportDBLoginIDPassword" runat="server" /></div>
    <div><asp:Label ID="Label10" runat="server" /></div>
    <div><asp:Label ID="Label11" runat="server" /></div>
    <div><span class="cap">LDAP Naming Context</span> <asp:TextBox ID="LDAPNamingContext" runat="server" /></div>
    <div><asp:Label ID="Label12" runat="server" /></div>
    <div><asp:Label ID="Label13" runat="server" /></div>
    <div><asp:Label ID="Label14" runat="server" /></div>
    <div><span class="cap">Tracing</span> <asp:DropDownList ID="Tracing" runat="server"><asp:ListItem>True</asp:ListItem><asp:ListItem>False</asp:ListItem></asp:DropDownList></div>
    <div><asp:Label ID="Label15" runat="server" /></div>
    <div><span class="cap">LDAP Contact</span> <asp:DropDownList ID="LDAPContact" runat="server" /></div>
    <div><asp:Label ID="Label16" runat="server" /></div>
    <div><asp:Label ID="Label17" runat="server" /></div>
    <div><span class="cap">Web Submission</span> <asp:DropDownList ID="WebSubmission" runat="server" /></div>
    <div><asp:Label ID="Label18" runat="server" /></div>
    <div><asp:Label ID="Label19" runat="server" /></div>
    <div><asp:LinkButton ID="AdministratorConsole" runat="server" Text="AdministratorConsole" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:Label ID="HelpDocumentationURLLabel" runat="server" Text="Help Documentation URL" /> <asp:TextBox ID="HelpDocumenationURL" runat="server" /></div>
    <div><asp:Label ID="Label20" runat="server" /></div>
    <div><asp:Label ID="Label21" runat="server" /></div>
    <div><span class="cap">Help Documentation Path</span> <asp:TextBox ID="HelpDocumentationPath" runat="server" /></div>
    <div><asp:Label ID="Label22" runat="server" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
    <div><asp:Label ID="Label23" runat="server" /></div>
    <div><asp:Label ID="Label24" runat="server" /></div>
    <div><span class="cap">Web App Version</span> <asp:TextBox ID="WebAppVersion" runat="server" /></div>
    <div><span class="cap">COMDLL Version</span> <asp:TextBox ID="COMDLLVersion" runat="server" /></div>
    <div><span class="cap">Biz Class Version</span> <asp:TextBox ID="BizClassVersion" runat="server" /></div>
    <div><asp:Label ID="MaxRecordsHelpLabel" runat="server" Text="Max Records Help" /></div>
  </form>
</body>
</html>
