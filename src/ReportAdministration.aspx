<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.ReportAdministration" %>
<html>
<head>
  <title>Report Administration</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server" enctype="multipart/form-data">
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="Start New Incident" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="Open Incidents" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="Priority 1 Incidents" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change Settings" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change Password" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="Frequently Asked" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="Site Feedback" /></div>
    <div><asp:Button ID="ReportSelect" runat="server" Text="Report Selection" /></div>
    <div><asp:Button ID="ReportPreview" runat="server" Text="Report Preview" /></div>
    <div><asp:Button ID="Button1" runat="server" Text="Administration" /></div>
    <div><asp:Button ID="Button2" runat="server" Text="Report Configuration" /></div>
    <div><span class="cap">Module</span> <asp:DropDownList ID="EAModule" runat="server" /></div>
    <div><asp:Label ID="Label5" runat="server" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="20" DataKeyField="ReportID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><span class="cap">Report Name</span> <asp:TextBox ID="ReportName" runat="server" /></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
    <div><span class="cap">Report File</span> <input type="file" id="FileInput" runat="server" /></div>
    <div><asp:Label ID="Label3" runat="server" /></div>
    <div><span class="cap">Comment</span> <asp:TextBox ID="ReportComment" runat="server" TextMode="MultiLine" /></div>
    <div><asp:Label ID="Label6" runat="server" /></div>
    <div><asp:Button ID="SaveReport" runat="server" Text="Save Report" /></div>
    <div><asp:Button ID="DeleteReport" runat="server" Text="Delete Report" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" Enabled="False" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" Enabled="False" /></div>
    <div><span class="cap">Report ID</span> <asp:TextBox ID="DBID" runat="server" ReadOnly="True" /></div>
    <div><asp:Label ID="Label4" runat="server" /></div>
    <div><asp:Label ID="Label7" runat="server" /></div>
    <div><asp:Button ID="Clear" runat="server" Text="Clear" /></div>
    <div><span class="cap">Parameters</span> <asp:CheckBoxList ID="ParameterCheckBox" runat="server" RepeatColumns="4">
      <asp:ListItem Value="ReportStartDate">StartDate</asp:ListItem>
      <asp:ListItem Value="ReportEndDate">EndDate</asp:ListItem>
      <asp:ListItem Value="ReportAssetID">AssetID</asp:ListItem>
      <asp:ListItem Value="ReportComponent">Component</asp:ListItem>
      <asp:ListItem Value="ReportContactID">ContactID</asp:ListItem>
      <asp:ListItem Value="ReportCompanyID">CompanyID</asp:ListItem>
      <asp:ListItem Value="ReportAgentID">AgentID</asp:ListItem>
      <asp:ListItem Value="ReportGroupID">GroupID</asp:ListItem>
      <asp:ListItem Value="ReportPriority">Priority</asp:ListItem>
      <asp:ListItem Value="ReportStatus">Status</asp:ListItem>
      <asp:ListItem Value="ReportTier1">Tier1</asp:ListItem>
      <asp:ListItem Value="ReportTier2">Tier2</asp:ListItem>
      <asp:ListItem Value="ReportTier3">Tier3</asp:ListItem>
      <asp:ListItem Value="ReportTier4">Tier4</asp:ListItem>
      <asp:ListItem Value="ReportProblemID">ProblemID</asp:ListItem>
      <asp:ListItem Value="ReportKnownErrorID">KnownErrorID</asp:ListItem>
      <asp:ListItem Value="ReportProjectName">ProjectName</asp:ListItem>
      <asp:ListItem Value="ReportProjectItem">ProjectItem</asp:ListItem>
      <asp:ListItem Value="ReportChangeID">ChangeID</asp:ListItem>
      <asp:ListItem Value="ReportTaskID">TaskID</asp:ListItem>
      <asp:ListItem Value="ReportImplementorGroup">ImplementorGroup</asp:ListItem>
      <asp:ListItem Value="ReportImplementor">Implementor</asp:ListItem>
      <asp:ListItem Value="ReportAssetLocation">AssetLocation</asp:ListItem>
      <asp:ListItem Value="ReportProjectOwner">ProjectOwner</asp:ListItem>
    </asp:CheckBoxList></div>
    <div><span class="cap">Report Filename</span> <asp:TextBox ID="ReportFileName" runat="server" /></div>
    <div><asp:Panel ID="Panel4" runat="server"></asp:Panel></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><asp:Button ID="Button3" runat="server" Text="Report Viewer" /></div>
  </form>
</body>
</html>
