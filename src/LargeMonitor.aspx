<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.LargeMonitor" %>
<%@ Register TagPrefix="CR" Namespace="CrystalDecisions.Web" Assembly="Biz" %>
<html>
<head>
  <title>LargeMonitor</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Panel ID="Panel1" runat="server"></asp:Panel></div>
    <div><CR:CrystalReportViewer ID="CrystalReportViewer1" runat="server" /></div>
    <div><asp:Panel ID="Panel2" runat="server"></asp:Panel></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="StartNewIncident" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="ChangeSettings" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:Panel ID="Panel12" runat="server"></asp:Panel></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:Button ID="PrintReport" runat="server" Text="PrintReport" /></div>
    <div><asp:Panel ID="Panel4" runat="server"></asp:Panel></div>
    <div><span class="cap">Export To Application</span> <asp:RadioButtonList ID="ExportToApplication" runat="server"><asp:ListItem Selected="True">Adobe Acrobat (v5+)</asp:ListItem><asp:ListItem>Microsoft Word</asp:ListItem></asp:RadioButtonList></div>
    <div><asp:Label ID="Label5" runat="server" /></div>
    <div><asp:Label ID="TotalNewIncidents" runat="server" /></div>
    <div><asp:Label ID="TotalClosedIncidents" runat="server" /></div>
    <div><asp:Panel ID="Panel3" runat="server"></asp:Panel></div>
    <div><asp:Button ID="Button2" runat="server" Text="Button2" /></div>
    <div><asp:Button ID="IncidentsbyGroup" runat="server" Text="IncidentsbyGroup" /></div>
    <div><asp:Button ID="IncidentsByAgent" runat="server" Text="IncidentsByAgent" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
  </form>
</body>
</html>
