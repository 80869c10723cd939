<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.Monitor" %>
<%@ Register TagPrefix="CR" Namespace="CrystalDecisions.Web" Assembly="Biz" %>
<html>
<head>
  <title>Monitor</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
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
    <div><asp:Button ID="PrintReport" runat="server" Text="PrintReport" /></div>
    <div><asp:Panel ID="Panel4" runat="server"></asp:Panel></div>
    <div><span class="cap">Export To Application</span> <asp:RadioButtonList ID="ExportToApplication" runat="server"><asp:ListItem Selected="True">Adobe Acrobat (v5+)</asp:ListItem><asp:ListItem>Microsoft Word</asp:ListItem></asp:RadioButtonList></div>
    <div><asp:Label ID="Label5" runat="server" /></div>
    <div><asp:Button ID="ReportConfiguration" runat="server" Text="ReportConfiguration" /></div>
    <div><asp:Button ID="ReportAdministration" runat="server" Text="ReportAdministration" /></div>
    <div><asp:Button ID="Button1" runat="server" Text="Button1" /></div>
    <div><asp:Button ID="ReportSelect" runat="server" Text="ReportSelect" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:Button ID="ShowNextPage" runat="server" Text="ShowNextPage" /></div>
    <div><asp:Button ID="ShowPreviousPage" runat="server" Text="ShowPreviousPage" /></div>
    <div><asp:Label ID="PageLabel" runat="server" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" DataKeyField="AgentID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:DataGrid ID="Datagrid2" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" DataKeyField="IncidentID" OnItemCommand="datagrid2_Click"></asp:DataGrid></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
    <div><asp:Label ID="Label3" runat="server" /></div>
    <div><asp:Label ID="TotalNewIncidents" runat="server" /></div>
    <div><asp:Label ID="TotalClosedIncidents" runat="server" /></div>
    <div><asp:DataGrid ID="Datagrid3" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" DataKeyField="IncidentID" OnItemCommand="datagrid3_Click"></asp:DataGrid></div>
    <div><asp:Label ID="Label4" runat="server" /></div>
    <div><asp:LinkButton ID="Linkbutton3" runat="server" Text="Linkbutton3" /></div>
    <div><CR:CrystalReportViewer ID="CrystalReportViewer1" runat="server" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
  </form>
</body>
</html>
