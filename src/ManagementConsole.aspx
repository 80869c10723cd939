<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.ManagementAdminConsole" %>
<html>
<head>
  <title>ManagementConsole</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:Button ID="HelpDesk" runat="server" Text="HelpDesk" /></div>
    <div><asp:Button ID="Contacts" runat="server" Text="Contacts" /></div>
    <div><asp:Button ID="SLA" runat="server" Text="SLA" /></div>
    <div><asp:Panel ID="Panel2" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="Panel3" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="Panel6" runat="server"></asp:Panel></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" DataKeyField="C1" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
    <div><asp:DataGrid ID="Datagrid2" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="True"></asp:DataGrid></div>
    <div><span class="cap">Incident</span> <asp:RadioButtonList ID="IncidentRadioButton" runat="server" AutoPostBack="True"><asp:ListItem Selected="True">Show All Open Incidents</asp:ListItem><asp:ListItem>Show Open Incidents for Group</asp:ListItem><asp:ListItem>Show Open Incidents for Agent</asp:ListItem></asp:RadioButtonList></div>
    <div><asp:Label ID="NumFoundLabel2" runat="server" /></div>
    <div><asp:Label ID="PageLabel2" runat="server" /></div>
    <div><span class="cap">Change</span> <asp:RadioButtonList ID="ChangeRadioButton" runat="server" /></div>
    <div><asp:Button ID="Refresh" runat="server" Text="Refresh" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:Button ID="Button11" runat="server" Text="Button11" /></div>
    <div><asp:Label ID="Label6" runat="server" /></div>
    <div><asp:Button ID="Button14" runat="server" Text="Button14" /></div>
    <div><asp:Button ID="Button16" runat="server" Text="Button16" /></div>
    <div><asp:AdRotator ID="AdRotator1" runat="server" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="StartNewIncident" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="ChangeSettings" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:Button ID="Whiteboard" runat="server" Text="Whiteboard" /></div>
    <div><span class="cap">Assigned To Group</span> <asp:DropDownList ID="AssignedToGroup" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Assigned To</span> <asp:DropDownList ID="AssignedTo" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">SLA Name</span> <asp:DropDownList ID="SLAName" runat="server" /></div>
    <div><asp:Label ID="TimeLabel" runat="server" /></div>
    <div><asp:Label ID="Label9" runat="server" /></div>
    <div><asp:Button ID="TimeTracking" runat="server" Text="TimeTracking" /></div>
    <div><asp:LinkButton ID="Monitoring" runat="server" Text="Monitoring" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:LinkButton ID="Linkbutton3" runat="server" Text="Linkbutton3" /></div>
    <div><asp:LinkButton ID="AlternateConsole" runat="server" Text="AlternateConsole" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
  </form>
</body>
</html>
