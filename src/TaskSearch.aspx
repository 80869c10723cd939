<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.TaskSearch" %>
<html>
<head>
  <title>TaskSearch</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Button ID="QuickSearch" runat="server" Text="Search" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
    <div><asp:Label ID="QuickSearchLabel" runat="server" Text="Task Search" /></div>
    <div><asp:Label ID="EndDateLabel" runat="server" Text="Completion Date" /></div>
    <div><span class="cap">Advanced Search Criteria</span> <asp:TextBox ID="AdvancedSearchCriteria" runat="server" /></div>
    <div><asp:Button ID="ClearButton" runat="server" Text="Clear" /></div>
    <div><asp:Label ID="SearchCriteriaLabel" runat="server" Text="Freeform SQL" /></div>
    <div><asp:Label ID="SortByLabel" runat="server" Text="Sort By" /> <asp:DropDownList ID="SortBy" runat="server" /></div>
    <div><asp:Label ID="SortOrderLabel" runat="server" Text="Sort Order" /> <asp:DropDownList ID="SortOrder" runat="server" /></div>
    <div><span class="cap">Save Srch</span> <asp:CheckBox ID="SaveSrchCheckBox" runat="server" /></div>
    <div><span class="cap">E Date</span> <asp:TextBox ID="EDate" runat="server" /></div>
    <div><asp:Label ID="StartDateLabel" runat="server" Text="Start Date" /> <asp:TextBox ID="SDate" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" Text="Sorry, the Search Results were out of date and have been refreshed. Please re-select your entry." /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" DataKeyField="TaskID" OnSortCommand="SortResults" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="My Change Requests" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:Label ID="Categorizationlabel" runat="server" Text="Categorization" /></div>
    <div><asp:Label ID="DatabaseLabel" runat="server" Text="Tier 4" /> <asp:DropDownList ID="Database" runat="server" /></div>
    <div><asp:Label ID="Platformlabel" runat="server" Text="Tier 3" /> <asp:DropDownList ID="Platform" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="VersionLabel" runat="server" Text="Tier 2" /> <asp:DropDownList ID="Version" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="ProductLabel" runat="server" Text="Tier 1" /> <asp:DropDownList ID="Product" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="ClassificationLabel" runat="server" Text="Classification" /></div>
    <div><asp:Label ID="ImpactLabel" runat="server" Text="Impact" /> <asp:DropDownList ID="Impact" runat="server" /></div>
    <div><asp:Label ID="RiskLabel" runat="server" Text="Risk" /> <asp:DropDownList ID="Risk" runat="server" /></div>
    <div><asp:Label ID="PriorityLabel" runat="server" Text="Priority" /> <asp:DropDownList ID="Priority" runat="server" /></div>
    <div><asp:Label ID="Assignmentlabel" runat="server" Text="Assignment" /></div>
    <div><asp:Button ID="Task" runat="server" Text="Task" /></div>
    <div><asp:LinkButton ID="ChangeConsole" runat="server" Text="Change Console" /></div>
    <div><asp:Button ID="Change" runat="server" Text="Change" /></div>
    <div><asp:Button ID="Audit" runat="server" Text="Audit" /></div>
    <div><asp:Button ID="Attachments" runat="server" Text="Attachments" /></div>
    <div><asp:LinkButton ID="StartNewChange" runat="server" Text="New Change Request" /></div>
    <div><asp:Label ID="StatustaskLabel" runat="server" Text="Status" /></div>
    <div><asp:Label ID="ImplemenoGroupLabel" runat="server" Text="Implementor Group" /> <asp:DropDownList ID="ImplementorGroup" runat="server" /></div>
    <div><asp:Label ID="ImplementorLabel" runat="server" Text="Implementor" /> <asp:DropDownList ID="Implementor" runat="server" /></div>
    <div><asp:Label ID="ImplementorManagerLabel" runat="server" Text="Implementor Manager" /> <asp:DropDownList ID="ImplementorManager" runat="server" /></div>
    <div><asp:Label ID="StatusLabel" runat="server" Text="Status" /> <asp:DropDownList ID="Status" runat="server" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><asp:Button ID="Worklogs" runat="server" Text="Worklogs" /></div>
  </form>
</body>
</html>
