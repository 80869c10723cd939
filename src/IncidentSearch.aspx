<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.Search" %>
<html>
<head>
  <title>IncidentSearch</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="PriorityLabel" runat="server" Text="Priority" /> <asp:DropDownList ID="Priority" runat="server" /></div>
    <div><asp:Label ID="StatusLabel" runat="server" Text="Status" /> <asp:TextBox ID="Status" runat="server" /></div>
    <div><asp:Label ID="CompanyLabel" runat="server" Text="Company" /> <asp:DropDownList ID="CompanyDropDown" runat="server" /></div>
    <div><asp:Label ID="ContactLabel" runat="server" Text="Contact" /> <asp:DropDownList ID="ContactName" runat="server" /></div>
    <div><asp:Label ID="AssignedToLabel1" runat="server" Text="Assigned Group" /> <asp:DropDownList ID="AssignToGroup" runat="server" /></div>
    <div><asp:Label ID="StatusLabel1" runat="server" Text="Status" /> <asp:DropDownList ID="Statusdropdownlist" runat="server" /></div>
    <div><asp:Label ID="IncidentIDLabel" runat="server" Text="Incident ID" /> <asp:TextBox ID="IncidentID" runat="server" /></div>
    <div><asp:Button ID="QuickSearch" runat="server" Text="Search" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
    <div><asp:Button ID="Incident" runat="server" Text="Incident" /></div>
    <div><asp:Label ID="QuickSearchLabel" runat="server" Text="Incident Search" /></div>
    <div><asp:Label ID="SearchCriteriaLabel" runat="server" Text="Search Criteria" /> <asp:TextBox ID="AdvancedSearchCriteria" runat="server" /></div>
    <div><asp:Button ID="ClearButton" runat="server" Text="Clear" /></div>
    <div><asp:Label ID="SortByLabel" runat="server" Text="Sort By" /> <asp:DropDownList ID="SortBy" runat="server" /></div>
    <div><asp:Label ID="SortOrderLabel" runat="server" Text="Sort Order" /> <asp:DropDownList ID="SortOrder" runat="server" /></div>
    <div><span class="cap">Save Srch</span> <asp:CheckBox ID="SaveSrchCheckBox" runat="server" /></div>
    <div><asp:Label ID="EndDateLabel" runat="server" Text="End Date" /> <asp:TextBox ID="EDate" runat="server" /></div>
    <div><asp:Label ID="StartDateLabel" runat="server" Text="Start Date" /> <asp:TextBox ID="SDate" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="20" DataKeyField="IncidentID" OnSortCommand="SortResults" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="Priority 1 Incidents" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="My Open Incidents" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="Start New Incident" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:Label ID="LastNameLabel" runat="server" Text="Last Name" /> <asp:TextBox ID="LastName" runat="server" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="Worklog" runat="server" Text="Worklog" /></div>
    <div><asp:Button ID="Attachments" runat="server" Text="Attachments" /></div>
    <div><asp:Button ID="Audit" runat="server" Text="Audit" /></div>
    <div><asp:Label ID="Label1" runat="server" Text="Date Range" /></div>
    <div><span class="cap">Logical Operator</span> <asp:RadioButtonList ID="LogicalOperator" runat="server" RepeatDirection="Horizontal"><asp:ListItem Selected="True">And</asp:ListItem><asp:ListItem>Or</asp:ListItem></asp:RadioButtonList></div>
    <div><span class="cap">Not Operator</span> <asp:CheckBox ID="NotOperator" runat="server" Text="Not" /></div>
    <div><asp:LinkButton ID="Knowledgebase" runat="server" Text="Search Knowledgebase" /></div>
    <div><span class="cap">Pre Saved Criteria</span> <asp:DropDownList ID="PreSavedCriteria" runat="server" /></div>
    <div><asp:Label ID="SelectCriteriaLabel" runat="server" Text="Select Criteria" /></div>
    <div><asp:Button ID="SaveCriteria" runat="server" Text="Save Criteria" /></div>
    <div><asp:Button ID="DeletePreSavedCriteria" runat="server" Text="Delete Criteria" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:LinkButton ID="QuickTicket" runat="server" Text="Start Quick Ticket" /></div>
    <div><asp:Button ID="IncidentAssociations" runat="server" Text="Associations" /></div>
    <div><asp:LinkButton ID="IncidentConsole" runat="server" Text="Incident Console" /></div>
    <div><asp:Button ID="Resolution" runat="server" Text="Resolution" /></div>
    <div><asp:Button ID="ImpactedAreasButton" runat="server" Text="Impacted Areas" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:Label ID="Label3" runat="server" Text="Field Value" /> <asp:DropDownList ID="ValuesList" runat="server" /></div>
    <div><span class="cap">Attributes</span> <asp:DropDownList ID="AttributesList" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Label2" runat="server" Text="Request Fields" /></div>
    <div><asp:Label ID="DatabaseLabel" runat="server" Text="Tier 4" /> <asp:DropDownList ID="Database" runat="server" /></div>
    <div><asp:Label ID="Platformlabel" runat="server" Text="Tier 3" /> <asp:DropDownList ID="Platform" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="VersionLabel" runat="server" Text="Tier 2" /> <asp:DropDownList ID="Version" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="ProductLabel" runat="server" Text="Tier 1" /> <asp:DropDownList ID="Product" runat="server" AutoPostBack="True" /></div>
    <div><asp:Button ID="IncidentLookup" runat="server" Text="IncidentLookup" /></div>
    <div><asp:Button ID="Attributes" runat="server" Text="Request Fields" /></div>
    <div><asp:Button ID="Approvals" runat="server" Text="Approvals" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><asp:Label ID="AssignedToLabel" runat="server" Text="Assigned To" /> <asp:DropDownList ID="AssignedTo" runat="server" /></div>
    <div><span class="cap">Keyword Search Type</span> <asp:CheckBoxList ID="KeywordSearchType" runat="server" RepeatDirection="Horizontal"><asp:ListItem Selected="True">Summary</asp:ListItem><asp:ListItem>Resolution</asp:ListItem><asp:ListItem>Worklogs</asp:ListItem></asp:CheckBoxList></div>
    <div><asp:Button ID="ExportToExcel" runat="server" Text="Export to Excel" /></div>
  </form>
</body>
</html>
