<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.AlternateManagementConsole" %>
<%@ Register TagPrefix="CR" Namespace="CrystalDecisions.Web" Assembly="Biz" %>
<%@ Register TagPrefix="rsweb" Namespace="Microsoft.Reporting.WebForms" Assembly="Biz" %>
<html>
<head>
  <title>AlternateManagementConsole</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:Button ID="HelpDesk" runat="server" Text="HelpDesk" /></div>
    <div><asp:Button ID="Contacts" runat="server" Text="Contacts" /></div>
    <div><asp:Button ID="SLA" runat="server" Text="SLA" /></div>
    <div><asp:Panel ID="Panel2" runat="server"></asp:Panel></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="20" DataKeyField="C1" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
    <div><asp:DataGrid ID="Datagrid2" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" DataKeyField="IncidentID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><span class="cap">Incident</span> <asp:RadioButtonList ID="IncidentRadioButton" runat="server" AutoPostBack="True"><asp:ListItem Selected="True">Show All Open Incidents</asp:ListItem><asp:ListItem>Show Open Incidents for Group</asp:ListItem><asp:ListItem>Show Open Incidents for Agent</asp:ListItem></asp:RadioButtonList></div>
    <div><asp:Label ID="NumFoundLabel2" runat="server" /></div>
    <div><span class="cap">Change</span> <asp:RadioButtonList ID="ChangeRadioButton" runat="server" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:Button ID="Button11" runat="server" Text="Button11" /></div>
    <div><asp:Label ID="Label6" runat="server" /></div>
    <div><asp:Button ID="Button14" runat="server" Text="Button14" /></div>
    <div><asp:Button ID="Button16" runat="server" Text="Button16" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="StartNewIncident" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="ChangeSettings" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:Button ID="Whiteboard" runat="server" Text="Whiteboard" /></div>
    <div><span class="cap">Assigned To Group</span> <asp:DropDownList ID="AssignedToGroup" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Assigned To</span> <asp:DropDownList ID="AssignedTo" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="TimeLabel" runat="server" /></div>
    <div><asp:Label ID="Label9" runat="server" /></div>
    <div><asp:Button ID="TimeTracking" runat="server" Text="TimeTracking" /></div>
    <div><asp:LinkButton ID="Monitoring" runat="server" Text="Monitoring" /></div>
    <div><CR:CrystalReportViewer ID="CrystalReportViewer1" runat="server" /></div>
    <div><asp:DataGrid ID="Datagrid3" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="20" DataKeyField="AgentID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:LinkButton ID="AnalystLookup" runat="server" Text="AnalystLookup" /></div>
    <div><asp:LinkButton ID="LinkButton3" runat="server" Text="LinkButton3" /></div>
    <div><asp:Label ID="TotalNewIncidents" runat="server" /></div>
    <div><asp:Label ID="TotalClosedIncidents" runat="server" /></div>
    <div><asp:Button ID="ChangAvailability" runat="server" Enabled="false" Text="Change Availability" /></div>
    <div><asp:LinkButton ID="LinkButton4" runat="server" Text="LinkButton4" /></div>
    <div><asp:LinkButton ID="QuickTicket" runat="server" Text="QuickTicket" /></div>
    <div><asp:LinkButton ID="LinkButton5" runat="server" Text="LinkButton5" /></div>
    <div><asp:LinkButton ID="ManagementConsole" runat="server" Text="ManagementConsole" /></div>
    <div><asp:LinkButton ID="AlternateConsole" runat="server" Text="AlternateConsole" /></div>
    <div><asp:LinkButton ID="Linkbutton6" runat="server" Text="Linkbutton6" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="Linkbutton7" runat="server" Text="Linkbutton7" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
    <div><rsweb:ReportViewer ID="ReportViewer1" runat="server" /></div>
  </form>
</body>
</html>
