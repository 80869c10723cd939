<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.ProjectSearch" %>
<html>
<head>
  <title>ProjectSearch</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Button ID="Items" runat="server" Text="Items" OnClick="Items_Click" /></div>
    <div><asp:Button ID="QuickSearch" runat="server" Text="Search" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
    <div><span class="cap">Advanced Search Criteria</span> <asp:TextBox ID="AdvancedSearchCriteria" runat="server" /></div>
    <div><asp:Button ID="ClearButton" runat="server" Text="Clear" /></div>
    <div><asp:Label ID="SearchCriteriaLabel" runat="server" Text="Freeform SQL" /></div>
    <div><span class="cap">Save Srch</span> <asp:CheckBox ID="SaveSrchCheckBox" runat="server" Text="Save as default search parameters" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="20" DataKeyField="ProjectID" OnSortCommand="SortResults" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="My Open Projects" /></div>
    <div><asp:LinkButton ID="StartNewAsset" runat="server" Text="StartNewAsset" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:Label ID="DBIDLabel" runat="server" Text="DBID" /> <asp:TextBox ID="DBID" runat="server" /></div>
    <div><asp:LinkButton ID="GoBack" runat="server" Text="GoBack" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="StartNewIncident" /></div>
    <div><asp:Button ID="Attachments" runat="server" Text="Attachments" /></div>
    <div><asp:Label ID="ProjectSearchLabel" runat="server" Text="Project Search" /></div>
    <div><asp:Button ID="Project" runat="server" Text="Project" /></div>
    <div><asp:Button ID="Resources" runat="server" Text="Resources" /></div>
    <div><asp:Button ID="Phases" runat="server" Text="Phases" /></div>
    <div><asp:Button ID="Tracking" runat="server" Text="Tracking" /></div>
    <div><asp:Label ID="AvailabilityDateLabel" runat="server" Text="Actual Start" /> <asp:TextBox ID="ActualStart" runat="server" /></div>
    <div><asp:Label ID="Label2" runat="server" Text="Proposed Start" /> <asp:TextBox ID="ProposedStart" runat="server" /></div>
    <div><asp:Label ID="Label3" runat="server" Text="Proposed End" /> <asp:TextBox ID="ProposedEnd" runat="server" /></div>
    <div><asp:Label ID="ReturnDateLabel" runat="server" Text="Actual End" /> <asp:TextBox ID="ActualEnd" runat="server" /></div>
    <div><asp:Label ID="DisposalDateLabel" runat="server" Text="Deadline" /> <asp:TextBox ID="Deadline" runat="server" /></div>
    <div><asp:Label ID="AuditDateLabel" runat="server" Text="Audit Date" /> <asp:TextBox ID="AuditDate" runat="server" /></div>
    <div><span class="cap">Project ID</span> <asp:TextBox ID="ProjectID" runat="server" /></div>
    <div><asp:Label ID="Label4" runat="server" /></div>
    <div><asp:Label ID="Label6" runat="server" Text="Status" /></div>
    <div><asp:Label ID="ImpactLabel" runat="server" Text="Impact" /> <asp:DropDownList ID="Impact" runat="server" /></div>
    <div><asp:Label ID="MfgLabel" runat="server" Text="Steering Committee" /></div>
    <div><asp:Label ID="Label9" runat="server" /></div>
    <div><asp:Label ID="TagNumberLabel" runat="server" Text="Project Owner" /> <asp:DropDownList ID="Owner" runat="server" /></div>
    <div><asp:Label ID="ModelNumberLabel" runat="server" Text="Project Manager" /> <asp:DropDownList ID="Manager" runat="server" /></div>
    <div><asp:Label ID="StatusLabel" runat="server" Text="Status" /> <asp:DropDownList ID="Status" runat="server" /></div>
    <div><asp:Label ID="Label8" runat="server" Text="Priority" /> <asp:DropDownList ID="Priority" runat="server" /></div>
    <div><asp:Label ID="Label5" runat="server" Text="Location" /> <asp:TextBox ID="Location" runat="server" /></div>
    <div><asp:Label ID="ProjectNameLabel" runat="server" Text="Project Name" /> <asp:TextBox ID="ProjectName" runat="server" /></div>
    <div><span class="cap">Commitee</span> <asp:DropDownList ID="Commitee" runat="server" /></div>
    <div><span class="cap">Members</span> <asp:DropDownList ID="Members" runat="server" /></div>
    <div><asp:Button ID="Worklog" runat="server" Text="Worklogs" /></div>
    <div><asp:LinkButton ID="ProjectConsole" runat="server" Text="Project Console" /></div>
    <div><asp:Button ID="Dependencies" runat="server" Text="Dependencies" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
  </form>
</body>
</html>
