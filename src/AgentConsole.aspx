<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.AgentConsole" %>
<html>
<head>
  <title>AgentConsole</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:Button ID="HelpDesk" runat="server" Text="HelpDesk" /></div>
    <div><asp:Button ID="Contacts" runat="server" Text="Contacts" /></div>
    <div><asp:Panel ID="Panel2" runat="server"></asp:Panel></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="20" DataKeyField="C1" OnSortCommand="SortResults" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><span class="cap">IncidentRadioButton</span> <asp:RadioButtonList ID="IncidentRadioButton" runat="server" AutoPostBack="True" /></div>
    <div><asp:Button ID="Refresh" runat="server" Text="Refresh" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:Button ID="Button11" runat="server" Text="Button11" /></div>
    <div><asp:Label ID="Label6" runat="server" /></div>
    <div><asp:Button ID="Button16" runat="server" Text="Button16" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="StartNewIncident" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="ChangeSettings" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:Button ID="Whiteboard" runat="server" Text="Whiteboard" /></div>
    <div><asp:Button ID="Assets" runat="server" Text="Assets" /></div>
    <div><asp:Button ID="Inventory" runat="server" Text="Inventory" /></div>
    <div><asp:Label ID="Timelabel" runat="server" /></div>
    <div><asp:Label ID="Label9" runat="server" /></div>
    <div><asp:LinkButton ID="QuickTicket" runat="server" Text="QuickTicket" /></div>
    <div><asp:LinkButton ID="Linkbutton4" runat="server" Text="Linkbutton4" /></div>
    <div><asp:Button ID="TimeTracking" runat="server" Text="TimeTracking" /></div>
    <div><asp:ImageButton ID="ImageButton4" runat="server" AlternateText="ImageButton4" /></div>
    <div><asp:ImageButton ID="ImageButton5" runat="server" AlternateText="ImageButton5" /></div>
    <div><asp:ImageButton ID="ImageButton2" runat="server" AlternateText="ImageButton2" /></div>
    <div><asp:ImageButton ID="ImageButton1" runat="server" AlternateText="ImageButton1" /></div>
    <div><asp:ImageButton ID="TimeTrackingImageButton" runat="server" AlternateText="TimeTrackingImageButton" /></div>
    <div><asp:Panel ID="Panel5" runat="server"></asp:Panel></div>
    <div><asp:ImageButton ID="ImageButton3" runat="server" AlternateText="ImageButton3" /></div>
    <div><asp:Button ID="ProjectButton" runat="server" Text="ProjectButton" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><span class="cap">Language</span> <asp:RadioButtonList ID="Language" runat="server" AutoPostBack="True" /></div>
    <div><asp:Button ID="StartNewServiceRequest" runat="server" Text="StartNewServiceRequest" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
    <div><asp:Button ID="Survey" runat="server" Text="Survey" /></div>
    <div><asp:ImageButton ID="SurveyImageButton" runat="server" AlternateText="SurveyImageButton" /></div>
    <div><asp:Button ID="ReleaseManagement" runat="server" Text="ReleaseManagement" /></div>
    <div><asp:ImageButton ID="ReleaseManagementImageButton" runat="server" AlternateText="ReleaseManagementImageButton" /></div>
    <div><asp:LinkButton ID="StartPreDefined" runat="server" Text="StartPreDefined" /></div>
  </form>
</body>
</html>
