<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.AgentLookup" %>
<%@ Register TagPrefix="CR" Namespace="CrystalDecisions.Web" Assembly="Biz" %>
<html>
<head>
  <title>AgentLookup</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="DBIDLabel" runat="server" Text="DBID" /> <asp:TextBox ID="dbid" runat="server" /></div>
    <div><asp:Label ID="SelectAgentLabel" runat="server" Text="Select Agent" /> <asp:DropDownList ID="SelectAgent" runat="server" /></div>
    <div><asp:Label ID="GroupNameLabel" runat="server" Text="Group Name" /> <asp:TextBox ID="GroupName" runat="server" /></div>
    <div><asp:Label ID="GroupStatusLabel" runat="server" Text="Group Status" /> <asp:DropDownList ID="GroupStatus" runat="server" /></div>
    <div><asp:Label ID="GroupPermissionsLabel" runat="server" Text="Group Permissions" /> <asp:DropDownList ID="GroupPermissions" runat="server" /></div>
    <div><asp:Label ID="GroupMembersLabel" runat="server" Text="Group Members" /> <asp:DropDownList ID="GroupMembers" runat="server" /></div>
    <div><asp:Button ID="AddAgenttoGroup" runat="server" Text="AddAgenttoGroup" /></div>
    <div><asp:Button ID="DeleteAgentFromGroup" runat="server" Text="DeleteAgentFromGroup" /></div>
    <div><asp:Label ID="SelectModuleLabel" runat="server" Text="Select Module" /> <asp:DropDownList ID="SelectModule" runat="server" /></div>
    <div><span class="cap">Select Permission</span> <asp:DropDownList ID="SelectPermission" runat="server" /></div>
    <div><asp:Button ID="AddPermissiontoGroup" runat="server" Text="AddPermissiontoGroup" /></div>
    <div><asp:Button ID="DeletePermissionfromGroup" runat="server" Text="DeletePermissionfromGroup" /></div>
    <div><asp:Button ID="ClearGroupInfo" runat="server" Text="ClearGroupInfo" /></div>
    <div><asp:Button ID="SaveGroup" runat="server" Text="SaveGroup" /></div>
    <div><asp:Button ID="DeleteGroup" runat="server" Text="DeleteGroup" /></div>
    <div><asp:Panel ID="Panel1" runat="server"></asp:Panel></div>
    <div><asp:Label ID="GroupCommentsLabel" runat="server" Text="Group Comments" /> <asp:TextBox ID="GroupComments" runat="server" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:Button ID="Yesdeleteagent" runat="server" Text="Yesdeleteagent" /></div>
    <div><asp:Button ID="Nodeleteagent" runat="server" Text="Nodeleteagent" /></div>
    <div><asp:Button ID="YesDeletePermission" runat="server" Text="YesDeletePermission" /></div>
    <div><asp:Button ID="NoDeletePermission" runat="server" Text="NoDeletePermission" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="40" DataKeyField="GroupName" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="HelpLabel" runat="server" Text="Help" /></div>
    <div><asp:Label ID="Label1" runat="server" Text="Agent Lookup" /></div>
    <div><asp:Panel ID="Panel3" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="Panel4" runat="server"></asp:Panel></div>
    <div><asp:Label ID="GroupMemberLabel" runat="server" Text="Group Member" /></div>
    <div><asp:Label ID="GroupPermLabel" runat="server" Text="Group Perm" /></div>
    <div><asp:Label ID="GroupInformationLabel" runat="server" Text="Group Information" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="Start New Incident" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="My Open Incidents" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="Priority 1 Incidents" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Panel ID="Panel6" runat="server"></asp:Panel></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:Button ID="Auditing" runat="server" Text="Auditing" /></div>
    <div><asp:Button ID="Escalations" runat="server" Text="Escalations" /></div>
    <div><asp:Button ID="Notifications" runat="server" Text="Notifications" /></div>
    <div><asp:Button ID="AgentAssignments" runat="server" Text="AgentAssignments" /></div>
    <div><asp:Button ID="GroupAssignments" runat="server" Text="GroupAssignments" /></div>
    <div><asp:Button ID="Categorizations" runat="server" Text="Categorizations" /></div>
    <div><asp:Button ID="Groups" runat="server" Text="Groups" /></div>
    <div><asp:Button ID="Agent" runat="server" Text="Agent" /></div>
    <div><asp:Button ID="PrintGroupInfo" runat="server" Text="PrintGroupInfo" /></div>
    <div><CR:CrystalReportViewer ID="CrystalReportViewer1" runat="server" /></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
    <div><asp:DataGrid ID="Datagrid2" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="40" DataKeyField="AgentID" OnItemCommand="Datagrid2_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumfoundLabel2" runat="server" /></div>
    <div><asp:Label ID="PageLabel2" runat="server" /></div>
    <div><asp:Button ID="AssignAnalyst" runat="server" Text="Assign Agent to Incident" /></div>
    <div><asp:LinkButton ID="Linkbutton3" runat="server" Text="Incident Console" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
  </form>
</body>
</html>
