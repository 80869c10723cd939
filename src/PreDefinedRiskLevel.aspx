<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.PreDefinedRiskLevel" %>
<html>
<head>
  <title>PreDefinedRiskLevel</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="ChangeSettingsLabel" runat="server" Text="Pre-Defined Risk Level" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="StartNewIncident" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="My Open Incidents" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="Priority 1 Incidents" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="LinkButton3" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="GoBack" runat="server" Text="GoBack" /></div>
    <div><asp:Label ID="RiskLevelCriteriaLabel" runat="server" Text="Risk Level Criteria" /> <asp:TextBox ID="RiskLevelCriteria" runat="server" /></div>
    <div><asp:Label ID="LeadTimeLabel" runat="server" Text="Lead Time" /> <asp:TextBox ID="LeadTime" runat="server" /></div>
    <div><asp:Label ID="MinutesLabel" runat="server" Text="Minutes" /></div>
    <div><asp:Label ID="LeadTimeHelpLabel" runat="server" Text="Lead Time is used to determine the Planned Start Date based on the Business Hours indicated by the Change Request SLA" /></div>
    <div><asp:Button ID="SaveRisk" runat="server" Text="Save" /></div>
    <div><asp:Button ID="DeleteRisk" runat="server" Text="Delete" /></div>
    <div><asp:Button ID="ClearRisk" runat="server" Text="Clear" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:Button ID="PreDefinedApprovalsButton" runat="server" Text="Pre-Defined Approvals" /></div>
    <div><asp:Button ID="Email" runat="server" Text="Pre-Defined Time Codes" /></div>
    <div><asp:Button ID="Settings" runat="server" Text="Settings" /></div>
    <div><asp:Button ID="PreDefinedTasks" runat="server" Text="Pre-Defined Tasks" /></div>
    <div><asp:Button ID="RiskLevelButton" runat="server" Text="Pre-Defined Risk Levels" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="10" DataKeyField="PreDefinedRiskID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" Text="No Pre-Defined Risks found." /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:LinkButton ID="AdministratorConsole" runat="server" Text="Administrator Console" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:Label ID="Label1" runat="server" Text="DBID" /> <asp:TextBox ID="DBID" runat="server" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
  </form>
</body>
</html>
