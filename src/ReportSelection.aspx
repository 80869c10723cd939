<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.ReportSelection" %>
<html>
<head>
  <title>ReportSelection</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="Label1" runat="server" /></div>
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
    <div><asp:Button ID="AgentReport" runat="server" Text="Preview Report" /></div>
    <div><asp:Label ID="ReportStartDateLabel" runat="server" Text="Report Start Date" /> <asp:TextBox ID="ReportStartDate" runat="server" /></div>
    <div><asp:Label ID="ReportEndDateLabel" runat="server" Text="Report End Date" /> <asp:TextBox ID="ReportEndDate" runat="server" /></div>
    <div><asp:Panel ID="Panel3" runat="server"></asp:Panel></div>
    <div><span class="cap">Report</span> <asp:DropDownList ID="ReportList" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Label4" runat="server" /></div>
    <div><asp:Button ID="ReportSelect" runat="server" Text="ReportSelect" /></div>
    <div><asp:Button ID="ReportPreview" runat="server" Text="ReportPreview" /></div>
    <div><span class="cap">EAModule</span> <asp:DropDownList ID="EAModule" runat="server" AutoPostBack="True">
      <asp:ListItem Value=" " Text=" " />
      <asp:ListItem>Administration</asp:ListItem>
      <asp:ListItem>Asset</asp:ListItem>
      <asp:ListItem>Change</asp:ListItem>
      <asp:ListItem>Company</asp:ListItem>
      <asp:ListItem>Contact</asp:ListItem>
      <asp:ListItem>Incident</asp:ListItem>
      <asp:ListItem>Knowledgebase</asp:ListItem>
      <asp:ListItem>KnownError</asp:ListItem>
      <asp:ListItem>Problem</asp:ListItem>
      <asp:ListItem>Project</asp:ListItem>
      <asp:ListItem>PurchaseOrder</asp:ListItem>
      <asp:ListItem>Reporting</asp:ListItem>
      <asp:ListItem>Requisition</asp:ListItem>
      <asp:ListItem>SLA</asp:ListItem>
      <asp:ListItem>Software</asp:ListItem>
      <asp:ListItem>Task</asp:ListItem>
      <asp:ListItem>Whiteboard</asp:ListItem>
    </asp:DropDownList></div>
    <div><asp:Label ID="Label5" runat="server" /></div>
    <div><asp:Button ID="ReportAdministration" runat="server" Text="ReportAdministration" /></div>
    <div><asp:Button ID="ReportConfiguration" runat="server" Text="ReportConfiguration" /></div>
    <div><asp:Label ID="Label6" runat="server" /></div>
    <div><asp:Button ID="Clear" runat="server" Text="Clear" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="20" DataKeyField="ReportID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="ReportCompanyIDLabel" runat="server" Text="Report Company ID" /> <asp:DropDownList ID="ReportCompanyID" runat="server" /></div>
    <div><asp:Label ID="ReportAssetIDLabel" runat="server" Text="Report Asset ID" /> <asp:DropDownList ID="ReportAssetID" runat="server" /></div>
    <div><asp:Label ID="ReportComponentIDLabel" runat="server" Text="Report Component ID" /> <asp:DropDownList ID="ReportComponentID" runat="server" /></div>
    <div><asp:Label ID="ReportContactIDLabel" runat="server" Text="Report Contact ID" /> <asp:DropDownList ID="ReportContactID" runat="server" /></div>
    <div><asp:Label ID="ReportAgentIDLabel" runat="server" Text="Report Agent ID" /> <asp:DropDownList ID="ReportAgentID" runat="server" /></div>
    <div><asp:Label ID="ReportGroupIDLabel" runat="server" Text="Report Group ID" /> <asp:DropDownList ID="ReportGroupID" runat="server" /></div>
    <div><asp:Label ID="ReportPriorityLabel" runat="server" Text="Report Priority" /> <asp:DropDownList ID="ReportPriority" runat="server" /></div>
    <div><asp:Label ID="ReportStatusLabel" runat="server" Text="Report Status" /> <asp:DropDownList ID="ReportStatus" runat="server" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:Label ID="ReportTier1Label" runat="server" Text="Report Tier1" /> <asp:DropDownList ID="ReportTier1" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="ReportTier2Label" runat="server" Text="Report Tier2" /> <asp:DropDownList ID="ReportTier2" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="ReportTier3Label" runat="server" Text="Report Tier3" /> <asp:DropDownList ID="ReportTier3" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="ReportTier4Label" runat="server" Text="Report Tier4" /> <asp:DropDownList ID="ReportTier4" runat="server" /></div>
    <div><asp:Label ID="ReportProjectNameLabel" runat="server" Text="Report Project Name" /> <asp:DropDownList ID="ReportProjectName" runat="server" /></div>
    <div><asp:Label ID="ReportChangeIDLabel" runat="server" Text="Report Change ID" /> <asp:TextBox ID="ReportChangeID" runat="server" /></div>
    <div><asp:Label ID="ReportTaskIDLabel" runat="server" Text="Report Task ID" /> <asp:TextBox ID="ReportTaskID" runat="server" /></div>
    <div><asp:Label ID="ReportImplementorGroupLabel" runat="server" Text="Report Implementor Group" /> <asp:DropDownList ID="ReportImplementorGroup" runat="server" /></div>
    <div><asp:Label ID="ReportImplementorLabel" runat="server" Text="Report Implementor" /> <asp:DropDownList ID="ReportImplementor" runat="server" /></div>
    <div><asp:Label ID="ReportKnownErrorIDLabel" runat="server" Text="Report Known Error ID" /> <asp:TextBox ID="ReportKnownErrorID" runat="server" /></div>
    <div><asp:Label ID="ReportProblemIDLabel" runat="server" Text="Report Problem ID" /> <asp:TextBox ID="ReportProblemID" runat="server" /></div>
    <div><asp:Label ID="ReportProjectItemLabel" runat="server" Text="Report Project Item" /> <asp:DropDownList ID="ReportProjectItem" runat="server" /></div>
    <div><asp:Label ID="ReportLocationLabel" runat="server" Text="Report Location" /> <asp:DropDownList ID="Location" runat="server" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
    <div><asp:Label ID="ReportProjectOwnerLabel" runat="server" Text="Report Project Owner" /> <asp:DropDownList ID="ReportProjectOwner" runat="server" /></div>
    <div><asp:Button ID="Button3" runat="server" Text="Button3" /></div>
  </form>
</body>
</html>
