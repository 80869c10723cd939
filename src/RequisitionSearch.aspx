<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.RequisitionSearch" %>
<html>
<head>
  <title>RequisitionSearch</title>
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
    <div><asp:Label ID="IncidentIDLabel" runat="server" Text="Requisition ID" /> <asp:TextBox ID="IncidentID" runat="server" /></div>
    <div><asp:Button ID="QuickSearch" runat="server" Text="Search" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
    <div><asp:Button ID="Incident" runat="server" Text="Requisition" /></div>
    <div><asp:Label ID="QuickSearchLabel" runat="server" Text="Requisition Search" /></div>
    <div><asp:Label ID="SearchCriteriaLabel" runat="server" Text="Search Criteria" /> <asp:TextBox ID="AdvancedSearchCriteria" runat="server" /></div>
    <div><asp:Button ID="ClearButton" runat="server" Text="Clear" /></div>
    <div><asp:Label ID="SortByLabel" runat="server" Text="Sort By" /> <asp:DropDownList ID="SortBy" runat="server" /></div>
    <div><asp:Label ID="SortOrderLabel" runat="server" Text="Sort Order" /> <asp:DropDownList ID="SortOrder" runat="server" /></div>
    <div><span class="cap">Save Srch</span> <asp:CheckBox ID="SaveSrchCheckBox" runat="server" /></div>
    <div><asp:Label ID="EndDateLabel" runat="server" Text="End Date" /> <asp:TextBox ID="EDate" runat="server" /></div>
    <div><asp:Label ID="StartDateLabel" runat="server" Text="Start Date" /> <asp:TextBox ID="SDate" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="20" DataKeyField="RequisitionID" OnSortCommand="SortResults" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:HyperLink ID="HelpLink" runat="server" Text="HelpLink" NavigateUrl="#" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="My Pending Requisitions" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="My Requisitions" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="Start New Requisition" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:Label ID="LastNameLabel" runat="server" Text="Last Name" /> <asp:TextBox ID="LastName" runat="server" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="Worklog" runat="server" Text="Worklogs" /></div>
    <div><asp:Button ID="Attachments" runat="server" Text="Attachments" /></div>
    <div><asp:Button ID="Audit" runat="server" Text="Audit" /></div>
    <div><asp:Label ID="Label1" runat="server" Text="Date Range" /></div>
    <div><span class="cap">Logical Operator</span> <asp:RadioButtonList ID="LogicalOperator" runat="server" RepeatDirection="Horizontal"><asp:ListItem Value="And" Selected="True">And</asp:ListItem><asp:ListItem Value="Or">Or</asp:ListItem></asp:RadioButtonList></div>
    <div><span class="cap">Not Operator</span> <asp:CheckBox ID="NotOperator" runat="server" Text="Not" /></div>
    <div><asp:LinkButton ID="Knowledgebase" runat="server" Text="Knowledgebase" /></div>
    <div><span class="cap">Pre Saved Criteria</span> <asp:DropDownList ID="PreSavedCriteria" runat="server" /></div>
    <div><asp:Label ID="SelectCriteriaLabel" runat="server" Text="Select Criteria" /></div>
    <div><asp:Button ID="SaveCriteria" runat="server" Text="SaveCriteria" /></div>
    <div><asp:Button ID="DeletePreSavedCriteria" runat="server" Text="DeletePreSavedCriteria" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:LinkButton ID="QuickTicket" runat="server" Text="QuickTicket" /></div>
    <div><asp:Button ID="IncidentAssociations" runat="server" Text="Associations" /></div>
    <div><asp:LinkButton ID="IncidentConsole" runat="server" Text="Requisition Console" /></div>
    <div><asp:Button ID="Resolution" runat="server" Text="Approvals" /></div>
    <div><asp:Button ID="ImpactedAreasButton" runat="server" Text="Purchase Orders" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:Label ID="AssignedToLabel" runat="server" Text="Assigned To" /> <asp:DropDownList ID="AssignedTo" runat="server" /></div>
  </form>
</body>
</html>
