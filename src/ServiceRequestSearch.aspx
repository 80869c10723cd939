<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.ServiceRequestSearch" %>
<html>
<head>
  <title>ServiceRequestSearch</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="PriorityLabel" runat="server" Text="Priority" /> <asp:DropDownList ID="Priority" runat="server" /></div>
    <div><asp:Label ID="StatusLabel" runat="server" Text="Status" /> <asp:TextBox ID="Status" runat="server" /></div>
    <div><asp:Label ID="CompanyLabel" runat="server" Text="Company" /> <asp:DropDownList ID="CompanyDropDown" runat="server" /></div>
    <div><asp:Label ID="ContactLabel" runat="server" Text="Contact" /> <asp:DropDownList ID="ContactName" runat="server" /></div>
    <div><span class="cap">Assign To Group</span> <asp:DropDownList ID="AssignToGroup" runat="server" /></div>
    <div><asp:Label ID="StatusLabel1" runat="server" Text="Status" /> <asp:DropDownList ID="Statusdropdownlist" runat="server" /></div>
    <div><asp:Label ID="IncidentIDLabel" runat="server" Text="ID" /> <asp:TextBox ID="IncidentID" runat="server" /></div>
    <div><asp:Button ID="QuickSearch" runat="server" Text="Search" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
    <div><asp:Button ID="Incident" runat="server" Text="Incident" /></div>
    <div><asp:Label ID="QuickSearchLabel" runat="server" Text="Incident Search" /></div>
    <div><asp:Label ID="AssignedToLabel1" runat="server" /></div>
    <div><asp:Label ID="SearchCriteriaLabel" runat="server" Text="Search Criteria" /> <asp:TextBox ID="AdvancedSearchCriteria" runat="server" /></div>
    <div><asp:Button ID="ClearButton" runat="server" Text="Clear" /></div>
    <div><asp:Label ID="SortByLabel" runat="server" Text="Sort By" /> <asp:DropDownList ID="SortBy" runat="server" /></div>
    <div><asp:Label ID="SortOrderLabel" runat="server" Text="Sort Order" /> <asp:DropDownList ID="SortOrder" runat="server" /></div>
    <div><span class="cap">Save Srch</span> <asp:CheckBox ID="SaveSrchCheckBox" runat="server" /></div>
    <div><asp:Label ID="EndDateLabel" runat="server" Text="End Date" /> <asp:TextBox ID="EDate" runat="server" /></div>
    <div><asp:Label ID="StartDateLabel" runat="server" Text="Start Date" /> <asp:TextBox ID="SDate" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" DataKeyField="C1" OnSortCommand="SortResults" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="Clear Incident" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:Label ID="LastNameLabel" runat="server" Text="Last Name" /> <asp:TextBox ID="LastName" runat="server" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="Worklog" runat="server" Text="Worklogs" /></div>
    <div><asp:Button ID="Attachments" runat="server" Text="Attachments" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><asp:Label ID="AssignedToLabel" runat="server" Text="Assigned To" /> <asp:DropDownList ID="AssignedTo" runat="server" /></div>
  </form>
</body>
</html>
