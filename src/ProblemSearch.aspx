<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.ProblemSearch" %>
<html>
<head>
  <title>ProblemSearch</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:TextBox ID="Status" runat="server" /></div>
    <div><asp:Label ID="StatusLabel" runat="server" Text="Status" /></div>
    <div><asp:Button ID="QuickSearch" runat="server" Text="QuickSearch" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="SearchButton" /></div>
    <div><asp:Label ID="QuickSearchLabel" runat="server" /></div>
    <div><asp:Label ID="StartDateLabel" runat="server" /></div>
    <div><asp:Label ID="EndDateLabel" runat="server" /></div>
    <div><span class="cap">AdvancedSearchCriteria</span> <asp:TextBox ID="AdvancedSearchCriteria" runat="server" /></div>
    <div><asp:Button ID="ClearButton" runat="server" Text="ClearButton" /></div>
    <div><asp:Label ID="SearchCriteriaLabel" runat="server" Text="Search Criteria" /></div>
    <div><asp:DropDownList ID="SortBy" runat="server" /></div>
    <div><asp:Label ID="SortByLabel" runat="server" /></div>
    <div><asp:DropDownList ID="SortOrder" runat="server" /></div>
    <div><asp:Label ID="SortOrderLabel" runat="server" /></div>
    <div><span class="cap">SaveSrchCheckBox</span> <asp:CheckBox ID="SaveSrchCheckBox" runat="server" /></div>
    <div><span class="cap">EDate</span> <asp:TextBox ID="EDate" runat="server" /></div>
    <div><span class="cap">SDate</span> <asp:TextBox ID="SDate" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="20" DataKeyField="ProblemID" OnSortCommand="SortResults" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="ChangeSettings" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:Label ID="Categorizationlabel" runat="server" /></div>
    <div><asp:DropDownList ID="Database" runat="server" /></div>
    <div><asp:Label ID="DatabaseLabel" runat="server" /></div>
    <div><asp:DropDownList ID="Platform" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Platformlabel" runat="server" /></div>
    <div><asp:DropDownList ID="Version" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="VersionLabel" runat="server" /></div>
    <div><asp:DropDownList ID="Product" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="ProductLabel" runat="server" /></div>
    <div><asp:DropDownList ID="SLA" runat="server" /></div>
    <div><asp:Label ID="SLALabel" runat="server" Text="SLA" /></div>
    <div><asp:Label ID="ClassificationLabel" runat="server" /></div>
    <div><asp:DropDownList ID="Impact" runat="server" /></div>
    <div><asp:Label ID="ImpactLabel" runat="server" /></div>
    <div><asp:DropDownList ID="Priority" runat="server" /></div>
    <div><asp:Label ID="PriorityLabel" runat="server" /></div>
    <div><asp:DropDownList ID="AssignedTo" runat="server" /></div>
    <div><asp:Label ID="AssignedToLabel" runat="server" /></div>
    <div><span class="cap">AssignedToGroup</span> <asp:DropDownList ID="AssignedToGroup" runat="server" /></div>
    <div><asp:Label ID="Assign" runat="server" /></div>
    <div><asp:Label ID="Assignmentlabel" runat="server" /></div>
    <div><asp:Button ID="Attachments" runat="server" Text="Attachments" /></div>
    <div><asp:Button ID="Finances" runat="server" Text="Finances" /></div>
    <div><asp:Button ID="Worklogs" runat="server" Text="Worklogs" /></div>
    <div><asp:Button ID="ImpactedAreas" runat="server" Text="ImpactedAreas" /></div>
    <div><asp:Button ID="Problem" runat="server" Text="Problem" /></div>
    <div><asp:Button ID="Resolution" runat="server" Text="Resolution" /></div>
    <div><asp:Label ID="ProblemManagerLabel" runat="server" /></div>
    <div><asp:DropDownList ID="ProblemManager" runat="server" /></div>
    <div><asp:Label ID="UrgencyLabel" runat="server" /></div>
    <div><asp:DropDownList ID="Urgency" runat="server" /></div>
    <div><asp:LinkButton ID="StartNewProblem" runat="server" Text="StartNewProblem" /></div>
    <div><asp:LinkButton ID="IncidentConsole" runat="server" Text="IncidentConsole" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
    <div><asp:Button ID="Audit" runat="server" Text="Audit" /></div>
  </form>
</body>
</html>
