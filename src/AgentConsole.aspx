<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.AgentConsole" %>
<html>
<head>
  <title>Biz - Agent Console</title>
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
    <div><asp:Label ID="Label1" runat="server" Text="Agent Console for" /></div>
    <div><asp:Label ID="Timelabel" runat="server" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" />
      <asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" />
      <asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" />
      <asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <h3>Incidents</h3>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="Start New Incident" />
      <asp:LinkButton ID="QuickTicket" runat="server" Text="Start Quick Ticket" />
      <asp:LinkButton ID="Linkbutton4" runat="server" Text="Search Incidents" />
      <asp:LinkButton ID="LinkButton2" runat="server" Text="My Open Incidents" />
      <asp:LinkButton ID="LinkButton1" runat="server" Text="Priority 1 Incidents" /></div>
    <div><asp:Button ID="StartNewServiceRequest" runat="server" Text="Start new Service Request" />
      <asp:LinkButton ID="StartPreDefined" runat="server" Text="Start Common Request" /></div>
    <h3>Modules</h3>
    <div><asp:ImageButton ID="ImageButton4" runat="server" AlternateText="Incident Management" />
      <asp:Button ID="HelpDesk" runat="server" Text="Incident Management" /></div>
    <div><asp:ImageButton ID="ImageButton5" runat="server" AlternateText="Change Management" />
      <asp:Button ID="Button16" runat="server" Text="Change Management" /></div>
    <div><asp:ImageButton ID="ImageButton1" runat="server" AlternateText="Asset Management" />
      <asp:Button ID="Assets" runat="server" Text="Asset Management" /></div>
    <div><asp:ImageButton ID="ImageButton2" runat="server" AlternateText="Contact Management" />
      <asp:Button ID="Contacts" runat="server" Text="Contact Management" /></div>
    <div><asp:ImageButton ID="ImageButton3" runat="server" AlternateText="Project Management" />
      <asp:Button ID="ProjectButton" runat="server" Text="Project Management" /></div>
    <div><asp:ImageButton ID="ReleaseManagementImageButton" runat="server" AlternateText="Requisition Management" />
      <asp:Button ID="ReleaseManagement" runat="server" Text="Requisition Management" /></div>
    <div><asp:ImageButton ID="TimeTrackingImageButton" runat="server" AlternateText="Track My Time" />
      <asp:Button ID="TimeTracking" runat="server" Text="Track My Time" /></div>
    <div><asp:ImageButton ID="SurveyImageButton" runat="server" AlternateText="Survey" />
      <asp:Button ID="Survey" runat="server" Text="Survey" /></div>
    <div><asp:Button ID="Whiteboard" runat="server" Text="Check the Whiteboard" />
      <asp:Button ID="Inventory" runat="server" Text="Inventory" />
      <asp:Button ID="Button11" runat="server" Text="Button11" Visible="False" /></div>
    <div><asp:Panel ID="Panel5" runat="server"></asp:Panel></div>
    <h3>My Work</h3>
    <div><asp:RadioButtonList ID="IncidentRadioButton" runat="server" AutoPostBack="True" RepeatDirection="Horizontal">
        <asp:ListItem Selected="True">Show my Open Requests</asp:ListItem>
        <asp:ListItem>Show all my Requests</asp:ListItem>
        <asp:ListItem>Show Un-Assigned Requests</asp:ListItem>
      </asp:RadioButtonList></div>
    <div><asp:Button ID="Refresh" runat="server" Text="Refresh" /></div>
    <div><asp:Panel ID="Panel2" runat="server"></asp:Panel></div>
    <div class="bar">
      <asp:Label ID="NumFoundLabel" runat="server" />
      <asp:Label ID="PageLabel1" runat="server" />
    </div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="20" DataKeyField="C1" OnSortCommand="SortResults" OnItemCommand="DataGrid1_Click" CellPadding="3" Width="100%"></asp:DataGrid></div>
    <div><asp:Label ID="Label6" runat="server" /></div>
    <div><asp:Label ID="Label9" runat="server" Text="Late Breaking News..." /></div>
    <div><span class="cap">Language</span> <asp:RadioButtonList ID="Language" runat="server" AutoPostBack="True" RepeatDirection="Horizontal">
        <asp:ListItem>English</asp:ListItem>
        <asp:ListItem>Français</asp:ListItem>
      </asp:RadioButtonList></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
  </form>
</body>
</html>
