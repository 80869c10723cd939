<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.ProjectSearch" %>
<html>
<head>
  <title>ProjectSearch</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Button ID="Items" runat="server" Text="Items" OnClick="Items_Click" /></div>
    <div><asp:Label ID="StatusLabel" runat="server" Text="Status" /></div>
    <div><asp:Button ID="QuickSearch" runat="server" Text="QuickSearch" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="SearchButton" /></div>
    <div><span class="cap">AdvancedSearchCriteria</span> <asp:TextBox ID="AdvancedSearchCriteria" runat="server" /></div>
    <div><asp:Button ID="ClearButton" runat="server" Text="ClearButton" /></div>
    <div><asp:Label ID="SearchCriteriaLabel" runat="server" /></div>
    <div><span class="cap">SaveSrchCheckBox</span> <asp:CheckBox ID="SaveSrchCheckBox" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="20" DataKeyField="ProjectID" OnSortCommand="SortResults" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="StartNewAsset" runat="server" Text="StartNewAsset" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:Label ID="DBIDLabel" runat="server" /></div>
    <div><asp:TextBox ID="DBID" runat="server" /></div>
    <div><asp:LinkButton ID="GoBack" runat="server" Text="GoBack" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="StartNewIncident" /></div>
    <div><asp:Button ID="Attachments" runat="server" Text="Attachments" /></div>
    <div><asp:Label ID="ProjectSearchLabel" runat="server" /></div>
    <div><asp:Button ID="Project" runat="server" Text="Project" /></div>
    <div><asp:Button ID="Resources" runat="server" Text="Resources" /></div>
    <div><asp:Button ID="Phases" runat="server" Text="Phases" /></div>
    <div><asp:Button ID="Tracking" runat="server" Text="Tracking" /></div>
    <div><span class="cap">ActualStart</span> <asp:TextBox ID="ActualStart" runat="server" /></div>
    <div><span class="cap">ProposedStart</span> <asp:TextBox ID="ProposedStart" runat="server" /></div>
    <div><asp:Label ID="AvailabilityDateLabel" runat="server" /></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
    <div><span class="cap">ProposedEnd</span> <asp:TextBox ID="ProposedEnd" runat="server" /></div>
    <div><span class="cap">ActualEnd</span> <asp:TextBox ID="ActualEnd" runat="server" /></div>
    <div><asp:Label ID="ReturnDateLabel" runat="server" /></div>
    <div><asp:Label ID="Label3" runat="server" /></div>
    <div><span class="cap">Deadline</span> <asp:TextBox ID="Deadline" runat="server" /></div>
    <div><asp:TextBox ID="AuditDate" runat="server" /></div>
    <div><asp:Label ID="AuditDateLabel" runat="server" /></div>
    <div><asp:Label ID="DisposalDateLabel" runat="server" /></div>
    <div><span class="cap">ProjectID</span> <asp:TextBox ID="ProjectID" runat="server" /></div>
    <div><asp:Label ID="ProjectNameLabel" runat="server" /></div>
    <div><asp:Label ID="Label4" runat="server" /></div>
    <div><asp:Label ID="Label5" runat="server" /></div>
    <div><asp:Label ID="Label6" runat="server" /></div>
    <div><asp:DropDownList ID="Impact" runat="server" /></div>
    <div><asp:Label ID="ImpactLabel" runat="server" /></div>
    <div><asp:Label ID="Label8" runat="server" /></div>
    <div><asp:Label ID="MfgLabel" runat="server" /></div>
    <div><asp:Label ID="ModelNumberLabel" runat="server" /></div>
    <div><asp:Label ID="TagNumberLabel" runat="server" /></div>
    <div><asp:Label ID="Label9" runat="server" /></div>
    <div><span class="cap">Owner</span> <asp:DropDownList ID="Owner" runat="server" /></div>
    <div><span class="cap">Manager</span> <asp:DropDownList ID="Manager" runat="server" /></div>
    <div><asp:DropDownList ID="Status" runat="server" /></div>
    <div><span class="cap">Priority</span> <asp:DropDownList ID="Priority" runat="server" /></div>
    <div><span class="cap">Location</span> <asp:TextBox ID="Location" runat="server" /></div>
    <div><asp:TextBox ID="ProjectName" runat="server" /></div>
    <div><span class="cap">Commitee</span> <asp:DropDownList ID="Commitee" runat="server" /></div>
    <div><span class="cap">Members</span> <asp:DropDownList ID="Members" runat="server" /></div>
    <div><asp:Button ID="Worklog" runat="server" Text="Worklog" /></div>
    <div><asp:LinkButton ID="ProjectConsole" runat="server" Text="ProjectConsole" /></div>
    <div><asp:Button ID="Dependencies" runat="server" Text="Dependencies" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="ChangeSettings" /></div>
  </form>
</body>
</html>
