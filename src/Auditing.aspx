<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.auditing" %>
<html>
<head>
  <title>Auditing</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Button ID="DeleteAuditField" runat="server" Text="DeleteAuditField" /></div>
    <div><asp:Button ID="SelectFieldToAuditButton" runat="server" Text="SelectFieldToAuditButton" /></div>
    <div><asp:Label ID="AuditHelpLabel" runat="server" Text="Audit Help" /></div>
    <div><asp:Label ID="SelectFieldToAuditLabel" runat="server" Text="Select Field To Audit" /> <asp:DropDownList ID="SelectFieldtoAudit" runat="server" /></div>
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
    <div><asp:Button ID="GroupAssignments" runat="server" Text="GroupAssignments" /></div>
    <div><asp:Button ID="Categorizations" runat="server" Text="Categorizations" /></div>
    <div><asp:Button ID="Groups" runat="server" Text="Groups" /></div>
    <div><asp:Button ID="Agent" runat="server" Text="Agent" /></div>
    <div><span class="cap">EA Module</span> <asp:DropDownList ID="EAModule" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="20" DataKeyField="FieldAuditID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Button ID="Button1" runat="server" Text="Button1" /></div>
    <div><asp:LinkButton ID="AdministratorConsole" runat="server" Text="AdministratorConsole" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
  </form>
</body>
</html>
