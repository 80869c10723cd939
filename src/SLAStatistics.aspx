<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.SLAStatistics" %>
<html>
<head>
  <title>SLAStatistics</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="Label1" runat="server" Text="Service Level Agreement Statistics" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="StartNewIncident" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="Button1" runat="server" Text="Show current SLA Metrics" /></div>
    <div><asp:Label ID="Label2" runat="server" Text="EAModule" /> <asp:DropDownList ID="EAModule" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="StartDateLabel" runat="server" Text="Start Date" /> <asp:TextBox ID="StartDate" runat="server" /></div>
    <div><asp:Label ID="Label3" runat="server" Text="Status" /> <asp:DropDownList ID="Status" runat="server" /></div>
    <div><asp:Label ID="Label4" runat="server" Text="End Date" /> <asp:TextBox ID="EndDate" runat="server" /></div>
    <div><asp:Button ID="ShowSLAEntries" runat="server" Text="Show SLA Entries" /></div>
    <div><asp:Label ID="Label5" runat="server" Text="SLA" /> <asp:DropDownList ID="SLA" runat="server" /></div>
    <div><asp:Button ID="Clear" runat="server" Text="Clear" /></div>
    <div><asp:LinkButton ID="SLAConsole" runat="server" Text="Service Level Console" /></div>
    <div><asp:Button ID="ShowSLAViolations" runat="server" Text="Show Current Violations" /></div>
    <div><asp:Button ID="OutstandingSLAEntries" runat="server" Text="Show Outstanding SLA Entries" /></div>
    <div><asp:Button ID="ShowCompletedSLAEntries" runat="server" Text="Show Completed SLA Entries" /></div>
    <div><asp:Label ID="Label6" runat="server" /></div>
    <div><span class="cap">Export To Application</span> <asp:RadioButtonList ID="ExportToApplication" runat="server" RepeatDirection="Horizontal"><asp:ListItem Selected="True">Adobe Acrobat (v5+)</asp:ListItem><asp:ListItem>Microsoft Word</asp:ListItem><asp:ListItem>Microsoft Excel</asp:ListItem></asp:RadioButtonList></div>
    <div><asp:Button ID="PrintReport" runat="server" Text="Print Report" /></div>
    <div><asp:Panel ID="Panel21" runat="server"></asp:Panel></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
  </form>
</body>
</html>
