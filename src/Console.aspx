<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.Console" %>
<html>
<head>
  <title>Biz - Main Console</title>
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
    <div><asp:Label ID="Label1" runat="server" Text="Main Console" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <h3>Modules</h3>
    <div><asp:ImageButton ID="ImageButton4" runat="server" AlternateText="Incident Management" />
      <asp:Button ID="HelpDesk" runat="server" Text="Incident Management" /></div>
    <div><asp:ImageButton ID="ImageButton5" runat="server" AlternateText="Change Management" />
      <asp:Button ID="Change" runat="server" Text="Change Management" /></div>
    <div><asp:ImageButton ID="ImageButton1" runat="server" AlternateText="Asset Management" />
      <asp:Button ID="Assets" runat="server" Text="Asset Management" /></div>
    <div><asp:ImageButton ID="ImageButton2" runat="server" AlternateText="Contact Management" />
      <asp:Button ID="Contact" runat="server" Text="Contact Management" /></div>
    <div><asp:ImageButton ID="ImageButton3" runat="server" AlternateText="Project Management" />
      <asp:Button ID="ProjectButton" runat="server" Text="Project Management" /></div>
    <div><asp:ImageButton ID="SLAManagementImageButton" runat="server" AlternateText="Service Level Management" />
      <asp:Button ID="SLAManagement" runat="server" Text="Service Level Management" /></div>
    <div><asp:ImageButton ID="ReleaseManagementImageButton" runat="server" AlternateText="Requisition Management" />
      <asp:Button ID="ReleaseManagement" runat="server" Text="Requisition Management" /></div>
    <div><asp:ImageButton ID="TimeTrackingImageButton" runat="server" AlternateText="Time Management" />
      <asp:Button ID="TimeTracking" runat="server" Text="Time Management" /></div>
    <div><asp:Button ID="ServiceRequestButton" runat="server" Text="Service Request" /></div>
    <div><asp:Button ID="Button16" runat="server" Text="Reporting" /></div>
    <div><asp:Button ID="Button14" runat="server" Text="Report Selection" /></div>
    <div><asp:Button ID="Button6" runat="server" Text="Survey" /></div>
    <div><asp:Button ID="Button8" runat="server" Text="Time Search" /></div>
    <div><asp:Button ID="SLA" runat="server" Text="Service Level Agreements" /></div>
    <div><asp:Button ID="Whiteboard" runat="server" Text="Whiteboard" /></div>
    <div><asp:Button ID="Button1" runat="server" Text="Administration" /></div>
    <div><asp:Panel ID="Panel21" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="panel101" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="panel102" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="panel103" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="panel109" runat="server"></asp:Panel></div>
    <div><asp:Label ID="Label9" runat="server" Text="Late Breaking News" /></div>
    <div><span class="cap">Language</span> <asp:RadioButtonList ID="Language" runat="server" AutoPostBack="True" RepeatDirection="Horizontal">
        <asp:ListItem>English</asp:ListItem>
        <asp:ListItem>Français</asp:ListItem>
      </asp:RadioButtonList></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
  </form>
</body>
</html>
