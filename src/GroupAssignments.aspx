<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.groupassignments" %>
<html>
<head>
  <title>GroupAssignments</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="AssignmentIDLabel" runat="server" Text="Assignment ID" /> <asp:TextBox ID="AssignmentID" runat="server" /></div>
    <div><asp:Label ID="AssignToGroupLabel" runat="server" Text="Assign To Group" /> <asp:DropDownList ID="AssignToGroup" runat="server" /></div>
    <div><asp:Label ID="ProductLabel" runat="server" Text="Product" /> <asp:DropDownList ID="Product" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="VersionLabel" runat="server" Text="Version" /> <asp:DropDownList ID="Version" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="PlatformLabel" runat="server" Text="Platform" /> <asp:DropDownList ID="Platform" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="DatabaseLabel" runat="server" Text="Database" /> <asp:DropDownList ID="Database" runat="server" /></div>
    <div><asp:Label ID="GroupAssignmentHelp" runat="server" /></div>
    <div><asp:Button ID="ClearGroupAssignmentInfo" runat="server" Text="ClearGroupAssignmentInfo" /></div>
    <div><asp:Button ID="SaveGroupAssignment" runat="server" Text="SaveGroupAssignment" /></div>
    <div><asp:Button ID="DeleteGroupAssignment" runat="server" Text="DeleteGroupAssignment" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" DataKeyField="GroupAssignmentID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="StartNewIncident" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="ChangeSettings" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:Button ID="Auditing" runat="server" Text="Auditing" /></div>
    <div><asp:Button ID="Escalations" runat="server" Text="Escalations" /></div>
    <div><asp:Button ID="Notifications" runat="server" Text="Notifications" /></div>
    <div><asp:Button ID="AgentAssignments" runat="server" Text="AgentAssignments" /></div>
    <div><asp:Button ID="Button1" runat="server" Text="Button1" /></div>
    <div><asp:Button ID="Categorizations" runat="server" Text="Categorizations" /></div>
    <div><asp:Button ID="Groups" runat="server" Text="Groups" /></div>
    <div><asp:Button ID="Agent" runat="server" Text="Agent" /></div>
    <div><asp:LinkButton ID="AdministratorConsole" runat="server" Text="AdministratorConsole" /></div>
    <div><span class="cap">EA Module</span> <asp:DropDownList ID="EAModule" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Label8" runat="server" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
    <div><asp:Button ID="Search" runat="server" Text="Search" /></div>
    <div><span class="cap">dbid</span> <asp:TextBox ID="dbid" runat="server" /></div>
  </form>
</body>
</html>
