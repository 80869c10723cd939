<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.IncidentConsole" %>
<%@ Register TagPrefix="CR" Namespace="CrystalDecisions.Web" Assembly="Biz" %>
<html>
<head>
  <title>IncidentConsole</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="Label1" runat="server" Text="Incident Management Console" /></div>
    <div><asp:Button ID="HelpDesk" runat="server" Text="Manage Incidents" /></div>
    <div><asp:Button ID="SLA" runat="server" Text="SLA" /></div>
    <div><asp:Panel ID="Panel2" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="Panel3" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="Panel6" runat="server"></asp:Panel></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="True"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" Text="Num Found" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
    <div><asp:DataGrid ID="Datagrid2" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="True"></asp:DataGrid></div>
    <div><span class="cap">Incident</span> <asp:RadioButtonList ID="IncidentRadioButton" runat="server" /></div>
    <div><asp:Label ID="NumFoundLabel2" runat="server" /></div>
    <div><asp:Label ID="PageLabel2" runat="server" /></div>
    <div><span class="cap">Change</span> <asp:RadioButtonList ID="ChangeRadioButton" runat="server" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:Label ID="Label6" runat="server" /></div>
    <div><asp:Button ID="Button14" runat="server" Text="Button14" /></div>
    <div><asp:Button ID="Button16" runat="server" Text="Button16" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="Start New Incident" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="My Open Incidents" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="Priority 1 Incidents" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Button ID="Whiteboard" runat="server" Text="Whiteboard" /></div>
    <div><span class="cap">Assigned To Group</span> <asp:DropDownList ID="AssignedToGroup" runat="server" /></div>
    <div><span class="cap">Assigned To</span> <asp:DropDownList ID="AssignedTo" runat="server" /></div>
    <div><asp:LinkButton ID="Asset" runat="server" Text="Asset" /></div>
    <div><asp:LinkButton ID="Inventory" runat="server" Text="Inventory" /></div>
    <div><asp:Label ID="Label9" runat="server" Text="Late Breaking News" /></div>
    <div><asp:Button ID="TimeTracking" runat="server" Text="TimeTracking" /></div>
    <div><asp:LinkButton ID="Monitoring" runat="server" Text="Monitoring" /></div>
    <div><CR:CrystalReportViewer ID="CrystalReportViewer1" runat="server" /></div>
    <div><asp:Panel ID="Panel5" runat="server"></asp:Panel></div>
    <div><asp:DataGrid ID="Datagrid3" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="True"></asp:DataGrid></div>
    <div><asp:Label ID="Label3" runat="server" /></div>
    <div><asp:LinkButton ID="AnalystLookup" runat="server" Text="AnalystLookup" /></div>
    <div><asp:LinkButton ID="LinkButton3" runat="server" Text="LinkButton3" /></div>
    <div><asp:Label ID="TotalNewIncidents" runat="server" /></div>
    <div><asp:Label ID="TotalClosedIncidents" runat="server" /></div>
    <div><asp:Button ID="ChangAvailability" runat="server" Text="ChangAvailability" /></div>
    <div><asp:LinkButton ID="LinkButton4" runat="server" Text="LinkButton4" /></div>
    <div><asp:LinkButton ID="QuickTicket" runat="server" Text="Start Quick Ticket" /></div>
    <div><asp:LinkButton ID="LinkButton5" runat="server" Text="LinkButton5" /></div>
    <div><asp:LinkButton ID="ManagementConsole" runat="server" Text="Main Console" /></div>
    <div><asp:LinkButton ID="AlternateConsole" runat="server" Text="AlternateConsole" /></div>
    <div><asp:LinkButton ID="Linkbutton6" runat="server" Text="Search Incidents" /></div>
    <div><asp:Button ID="Problems" runat="server" Text="Manage Problems" /></div>
    <div><asp:Button ID="KnownErrors" runat="server" Text="KnownErrors" /></div>
    <div><asp:Panel ID="Panel21" runat="server"></asp:Panel></div>
    <div><asp:ImageButton ID="ImageButton4" runat="server" AlternateText="ImageButton4" /></div>
    <div><asp:ImageButton ID="ImageButton1" runat="server" AlternateText="ImageButton1" /></div>
    <div><asp:ImageButton ID="ImageButton2" runat="server" AlternateText="ImageButton2" /></div>
    <div><asp:Button ID="Button1" runat="server" Text="Start New Incident" /></div>
    <div><asp:Button ID="Button3" runat="server" Text="Start Quick Ticket" /></div>
    <div><asp:Button ID="Button8" runat="server" Text="Search Incidents" /></div>
    <div><asp:Button ID="Button6" runat="server" Text="Incident Monitoring" /></div>
    <div><asp:Button ID="Button2" runat="server" Text="Manage Known Errors" /></div>
    <div><asp:ImageButton ID="KnowledgeImage" runat="server" AlternateText="KnowledgeImage" /></div>
    <div><asp:Button ID="Knowledge" runat="server" Text="Manage Knowledge" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
  </form>
</body>
</html>
