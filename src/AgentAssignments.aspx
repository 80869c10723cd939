<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.AgentAssignment" %>
<html>
<head>
  <title>AgentAssignments</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><span class="cap">dbid</span> <asp:TextBox ID="dbid" runat="server" /></div>
    <div><asp:Label ID="AssignmentCriteriaLabel" runat="server" Text="Assignment Criteria" /> <asp:TextBox ID="AssignmentCriteria" runat="server" /></div>
    <div><asp:Label ID="UnAssignmentCriteriaLabel" runat="server" Text="Un Assignment Criteria" /> <asp:TextBox ID="UnAssignmentCriteria" runat="server" /></div>
    <div><asp:Label ID="AssignmentTypeLabel" runat="server" Text="Assignment Type" /> <asp:DropDownList ID="AssignmentType" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="AssignIfNotLoggedInLabel" runat="server" Text="Assign If Not Logged In" /> <asp:DropDownList ID="AssignIfNotLoggedIn" runat="server" /></div>
    <div><asp:Label ID="AssignToGroupLabel" runat="server" /></div>
    <div><span class="cap">Assign To Group</span> <asp:DropDownList ID="AssignToGroup" runat="server" /></div>
    <div><asp:Label ID="AssignmentIDLabel" runat="server" Text="Assignment ID" /> <asp:TextBox ID="AssignmentID" runat="server" /></div>
    <div><asp:Label ID="EnabledLabel" runat="server" Text="Enabled" /> <asp:RadioButtonList ID="Enabled" runat="server" RepeatDirection="Horizontal"><asp:ListItem>TRUE</asp:ListItem><asp:ListItem>FALSE</asp:ListItem></asp:RadioButtonList></div>
    <div><asp:Button ID="ClearAgentAssignmentInfo" runat="server" Text="ClearAgentAssignmentInfo" /></div>
    <div><asp:Button ID="SaveAgentAssignment" runat="server" Text="SaveAgentAssignment" /></div>
    <div><asp:Button ID="DeleteAgentAssignment" runat="server" Text="DeleteAgentAssignment" /></div>
    <div><asp:Label ID="AgentAssignmentsHelp" runat="server" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" DataKeyField="AssignmentID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="StartNewIncident" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="ChangeSettings" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:Button ID="Auditing" runat="server" Text="Auditing" /></div>
    <div><asp:Button ID="Escalations" runat="server" Text="Escalations" /></div>
    <div><asp:Button ID="Notifications" runat="server" Text="Notifications" /></div>
    <div><asp:Button ID="AgentAssignments" runat="server" Text="AgentAssignments" /></div>
    <div><asp:Button ID="GroupAssignments" runat="server" Text="GroupAssignments" /></div>
    <div><asp:Button ID="Categorizations" runat="server" Text="Categorizations" /></div>
    <div><asp:Button ID="Groups" runat="server" Text="Groups" /></div>
    <div><asp:Button ID="Agent" runat="server" Text="Agent" /></div>
    <div><asp:LinkButton ID="AdministratorConsole" runat="server" Text="AdministratorConsole" /></div>
    <div><span class="cap">EA Module</span> <asp:DropDownList ID="EAModule" runat="server" /></div>
    <div><asp:Label ID="Label8" runat="server" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
  </form>
</body>
</html>
