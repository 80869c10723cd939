<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.Console" %>
<html>
<head>
  <title>Console</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:Button ID="HelpDesk" runat="server" Text="HelpDesk" /></div>
    <div><asp:Button ID="Assets" runat="server" Text="Assets" /></div>
    <div><asp:Button ID="Change" runat="server" Text="Change" /></div>
    <div><asp:Button ID="SLA" runat="server" Text="SLA" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:Button ID="Button6" runat="server" Text="Button6" /></div>
    <div><asp:Button ID="Button8" runat="server" Text="Button8" /></div>
    <div><asp:Button ID="Button14" runat="server" Text="Button14" /></div>
    <div><asp:Button ID="Button16" runat="server" Text="Button16" /></div>
    <div><asp:Label ID="Label9" runat="server" /></div>
    <div><asp:Button ID="ProjectButton" runat="server" Text="ProjectButton" /></div>
    <div><asp:Panel ID="Panel21" runat="server"></asp:Panel></div>
    <div><asp:Button ID="Contact" runat="server" Text="Contact" /></div>
    <div><asp:Button ID="Button1" runat="server" Text="Button1" /></div>
    <div><asp:ImageButton ID="ImageButton1" runat="server" AlternateText="ImageButton1" /></div>
    <div><asp:ImageButton ID="ImageButton2" runat="server" AlternateText="ImageButton2" /></div>
    <div><asp:ImageButton ID="ImageButton3" runat="server" AlternateText="ImageButton3" /></div>
    <div><asp:ImageButton ID="ImageButton4" runat="server" AlternateText="ImageButton4" /></div>
    <div><asp:ImageButton ID="ImageButton5" runat="server" AlternateText="ImageButton5" /></div>
    <div><asp:Button ID="Whiteboard" runat="server" Text="Whiteboard" /></div>
    <div><asp:Button ID="TimeTracking" runat="server" Text="TimeTracking" /></div>
    <div><asp:Button ID="ServiceRequestButton" runat="server" Text="ServiceRequestButton" /></div>
    <div><asp:ImageButton ID="TimeTrackingImageButton" runat="server" AlternateText="TimeTrackingImageButton" /></div>
    <div><asp:Button ID="SLAManagement" runat="server" Text="SLAManagement" /></div>
    <div><asp:ImageButton ID="SLAManagementImageButton" runat="server" AlternateText="SLAManagementImageButton" /></div>
    <div><asp:Button ID="ReleaseManagement" runat="server" Text="ReleaseManagement" /></div>
    <div><asp:ImageButton ID="ReleaseManagementImageButton" runat="server" AlternateText="ReleaseManagementImageButton" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" /></div>
    <div><span class="cap">Language</span> <asp:RadioButtonList ID="Language" runat="server" AutoPostBack="True" /></div>
    <div><asp:Panel ID="panel109" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="panel103" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="panel102" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="panel101" runat="server"></asp:Panel></div>
  </form>
</body>
</html>
