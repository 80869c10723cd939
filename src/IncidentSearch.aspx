<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.Search" %>
<html>
<head>
  <title>IncidentSearch</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:DropDownList ID="Priority" runat="server" /></div>
    <div><asp:Label ID="PriorityLabel" runat="server" /></div>
    <div><asp:TextBox ID="Status" runat="server" /></div>
    <div><asp:Label ID="StatusLabel" runat="server" Text="Status" /></div>
    <div><span class="cap">CompanyDropDown</span> <asp:DropDownList ID="CompanyDropDown" runat="server" /></div>
    <div><asp:Label ID="CompanyLabel" runat="server" /></div>
    <div><span class="cap">ContactName</span> <asp:DropDownList ID="ContactName" runat="server" /></div>
    <div><span class="cap">AssignToGroup</span> <asp:DropDownList ID="AssignToGroup" runat="server" /></div>
    <div><span class="cap">Statusdropdownlist</span> <asp:DropDownList ID="Statusdropdownlist" runat="server" /></div>
    <div><asp:TextBox ID="IncidentID" runat="server" /></div>
    <div><asp:Label ID="AssignedToLabel" runat="server" /></div>
    <div><asp:Button ID="QuickSearch" runat="server" Text="QuickSearch" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="SearchButton" /></div>
    <div><asp:Button ID="Incident" runat="server" Text="Incident" /></div>
    <div><asp:Label ID="QuickSearchLabel" runat="server" /></div>
    <div><asp:Label ID="IncidentIDLabel" runat="server" /></div>
    <div><asp:Label ID="ContactLabel" runat="server" /></div>
    <div><asp:Label ID="AssignedToLabel1" runat="server" /></div>
    <div><asp:Label ID="StatusLabel1" runat="server" /></div>
    <div><asp:Label ID="StartDateLabel" runat="server" /></div>
    <div><asp:Label ID="EndDateLabel" runat="server" /></div>
    <div><span class="cap">AdvancedSearchCriteria</span> <asp:TextBox ID="AdvancedSearchCriteria" runat="server" /></div>
    <div><asp:Button ID="ClearButton" runat="server" Text="ClearButton" /></div>
    <div><asp:Label ID="SearchCriteriaLabel" runat="server" /></div>
    <div><asp:DropDownList ID="SortBy" runat="server" /></div>
    <div><asp:Label ID="SortByLabel" runat="server" Text="Sort By" /></div>
    <div><asp:DropDownList ID="SortOrder" runat="server" /></div>
    <div><asp:Label ID="SortOrderLabel" runat="server" Text="Sort Order" /></div>
    <div><span class="cap">SaveSrchCheckBox</span> <asp:CheckBox ID="SaveSrchCheckBox" runat="server" /></div>
    <div><span class="cap">EDate</span> <asp:TextBox ID="EDate" runat="server" /></div>
    <div><span class="cap">SDate</span> <asp:TextBox ID="SDate" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="20" DataKeyField="IncidentID" OnSortCommand="SortResults" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="StartNewIncident" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="ChangeSettings" /></div>
    <div><asp:Label ID="LastNameLabel" runat="server" /></div>
    <div><asp:TextBox ID="LastName" runat="server" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:Button ID="Worklog" runat="server" Text="Worklog" /></div>
    <div><asp:Button ID="Attachments" runat="server" Text="Attachments" /></div>
    <div><asp:Button ID="Audit" runat="server" Text="Audit" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><span class="cap">LogicalOperator</span> <asp:RadioButtonList ID="LogicalOperator" runat="server" RepeatDirection="Horizontal"><asp:ListItem Selected="True">And</asp:ListItem><asp:ListItem>Or</asp:ListItem></asp:RadioButtonList></div>
    <div><span class="cap">NotOperator</span> <asp:CheckBox ID="NotOperator" runat="server" /></div>
    <div><asp:LinkButton ID="Knowledgebase" runat="server" Text="Knowledgebase" /></div>
    <div><span class="cap">PreSavedCriteria</span> <asp:DropDownList ID="PreSavedCriteria" runat="server" /></div>
    <div><asp:Label ID="SelectCriteriaLabel" runat="server" /></div>
    <div><asp:Button ID="SaveCriteria" runat="server" Text="SaveCriteria" /></div>
    <div><asp:Button ID="DeletePreSavedCriteria" runat="server" Text="DeletePreSavedCriteria" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:LinkButton ID="QuickTicket" runat="server" Text="QuickTicket" /></div>
    <div><asp:Button ID="IncidentAssociations" runat="server" Text="IncidentAssociations" /></div>
    <div><asp:LinkButton ID="IncidentConsole" runat="server" Text="IncidentConsole" /></div>
    <div><asp:Button ID="Resolution" runat="server" Text="Resolution" /></div>
    <div><asp:Button ID="ImpactedAreasButton" runat="server" Text="ImpactedAreasButton" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><span class="cap">ValuesList</span> <asp:DropDownList ID="ValuesList" runat="server" /></div>
    <div><span class="cap">AttributesList</span> <asp:DropDownList ID="AttributesList" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
    <div><asp:Label ID="Label3" runat="server" /></div>
    <div><asp:DropDownList ID="Database" runat="server" /></div>
    <div><asp:Label ID="DatabaseLabel" runat="server" /></div>
    <div><asp:DropDownList ID="Platform" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Platformlabel" runat="server" /></div>
    <div><asp:DropDownList ID="Version" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="VersionLabel" runat="server" /></div>
    <div><asp:DropDownList ID="Product" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="ProductLabel" runat="server" /></div>
    <div><asp:Button ID="IncidentLookup" runat="server" Text="IncidentLookup" /></div>
    <div><asp:Button ID="Attributes" runat="server" Text="Attributes" /></div>
    <div><asp:Button ID="Approvals" runat="server" Text="Approvals" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
    <div><asp:DropDownList ID="AssignedTo" runat="server" /></div>
    <div><span class="cap">KeywordSearchType</span> <asp:CheckBoxList ID="KeywordSearchType" runat="server" RepeatDirection="Horizontal"><asp:ListItem Selected="True">Summary</asp:ListItem><asp:ListItem>Resolution</asp:ListItem><asp:ListItem>Worklogs</asp:ListItem></asp:CheckBoxList></div>
    <div><asp:Button ID="ExportToExcel" runat="server" Text="ExportToExcel" /></div>
  </form>
</body>
</html>
