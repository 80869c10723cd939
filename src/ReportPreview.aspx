<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.ReportPreview" %>
<%@ Register TagPrefix="CR" Namespace="CrystalDecisions.Web" Assembly="Biz" %>
<html>
<head>
  <title>ReportPreview</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><CR:CrystalReportViewer ID="CrystalReportViewer1" runat="server" /></div>
    <div><asp:Panel ID="Panel2" runat="server"></asp:Panel></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="StartNewIncident" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="ChangeSettings" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:Button ID="AgentReport" runat="server" Text="AgentReport" /></div>
    <div><asp:Button ID="PrintReport" runat="server" Text="Export" /></div>
    <div><span class="cap">Export to</span> <asp:RadioButtonList ID="ExportToApplication" runat="server">
      <asp:ListItem Selected="True">Adobe Acrobat (v5+)</asp:ListItem>
      <asp:ListItem>Microsoft Word</asp:ListItem>
      <asp:ListItem>Microsoft Excel</asp:ListItem>
    </asp:RadioButtonList></div>
    <div><asp:Label ID="Label5" runat="server" /></div>
    <div><asp:Button ID="ReportConfiguration" runat="server" Text="ReportConfiguration" /></div>
    <div><asp:Button ID="ReportAdministration" runat="server" Text="ReportAdministration" /></div>
    <div><asp:Button ID="Button1" runat="server" Text="Button1" /></div>
    <div><asp:Button ID="ReportSelect" runat="server" Text="ReportSelect" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:Button ID="ShowNextPage" runat="server" Text="Next Page" /></div>
    <div><asp:Button ID="ShowPreviousPage" runat="server" Text="Previous Page" /></div>
    <div><asp:Label ID="PageLabel" runat="server" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
    <div><asp:Button ID="Button3" runat="server" Text="Button3" /></div>
  </form>
</body>
</html>
