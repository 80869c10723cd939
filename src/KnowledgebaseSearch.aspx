<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.KnowledgebaseSearch" %>
<html>
<head>
  <title>KnowledgebaseSearch</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="StatusLabel" runat="server" Text="Status" /> <asp:TextBox ID="Status" runat="server" /></div>
    <div><asp:Label ID="StatusLabel1" runat="server" Text="Status" /> <asp:DropDownList ID="Statusdropdownlist" runat="server" /></div>
    <div><asp:Button ID="QuickSearch" runat="server" Text="Search" /></div>
    <div><asp:Label ID="QuickSearchLabel" runat="server" Text="Knowledgebase Search" /></div>
    <div><span class="cap">Advanced Search Criteria</span> <asp:TextBox ID="AdvancedSearchCriteria" runat="server" /></div>
    <div><asp:Button ID="ClearButton" runat="server" Text="Clear" /></div>
    <div><asp:Label ID="SearchCriteriaLabel" runat="server" Text="FreeForm SQL" /></div>
    <div><asp:Label ID="SortByLabel" runat="server" Text="Sort By" /> <asp:DropDownList ID="SortBy" runat="server" /></div>
    <div><asp:Label ID="SortOrderLabel" runat="server" Text="Sort Order" /> <asp:DropDownList ID="SortOrder" runat="server" /></div>
    <div><span class="cap">Save Srch</span> <asp:CheckBox ID="SaveSrchCheckBox" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="Priority 1 Incidents" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="My Open Incidents" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="Start New Incident" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="20" DataKeyField="KBID" OnSortCommand="SortResults" OnItemCommand="DataGrid1_Click"><PagerStyle Mode="NumericPages" /></asp:DataGrid></div>
    <div><asp:Button ID="KBSearchButton" runat="server" Text="Search" /></div>
    <div><asp:Button ID="KnowledgebaseButton" runat="server" Text="Knowledgebase" /></div>
    <div><asp:Button ID="Resolution" runat="server" Text="Resolution" /></div>
    <div><asp:Button ID="Keywords" runat="server" Text="Keywords" /></div>
    <div><asp:Label ID="Tier1Label" runat="server" Text="Tier 1" /> <asp:DropDownList ID="Tier1" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Tier4Label" runat="server" Text="Tier 4" /> <asp:DropDownList ID="Tier4" runat="server" /></div>
    <div><asp:Label ID="Tier3Label" runat="server" Text="Tier 3" /> <asp:DropDownList ID="Tier3" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Tier2Label" runat="server" Text="Tier 2" /> <asp:DropDownList ID="Tier2" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="KeywordsLabel" runat="server" Text="Keywords" /></div>
    <div><asp:Label ID="KBDateLabel" runat="server" Text="KB Date" /> <asp:TextBox ID="KBDate" runat="server" /></div>
    <div><asp:Label ID="SummaryLabel" runat="server" Text="Summary" /> <asp:TextBox ID="Summary" runat="server" /></div>
    <div><asp:Label ID="ResolutionLabel" runat="server" Text="Resolution" /> <asp:TextBox ID="ResolutionList" runat="server" /></div>
    <div><asp:Label ID="DetailsLabel" runat="server" Text="Details" /> <asp:TextBox ID="Details" runat="server" /></div>
    <div><asp:Label ID="KBIDLabel" runat="server" Text="KB ID" /> <asp:TextBox ID="KBID" runat="server" /></div>
    <div><span class="cap">Keyword Search</span> <asp:TextBox ID="KeywordSearchList" runat="server" /></div>
    <div><span class="cap">Logical Operator</span> <asp:RadioButtonList ID="LogicalOperator" runat="server" RepeatDirection="Horizontal"><asp:ListItem Selected="True">And</asp:ListItem><asp:ListItem>Or</asp:ListItem></asp:RadioButtonList></div>
    <div><span class="cap">Not Operator</span> <asp:CheckBox ID="NotOperator" runat="server" Text="Not" /></div>
    <div><asp:LinkButton ID="GoBack" runat="server" Text="GoBack" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:LinkButton ID="IncidentConsole" runat="server" Text="Incident Console" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><asp:Button ID="Attachments" runat="server" Text="Attachments" /></div>
    <div><span class="cap">Search Type</span> <asp:RadioButtonList ID="SearchType" runat="server" RepeatDirection="Horizontal"><asp:ListItem Selected="True">Exact Phrase</asp:ListItem><asp:ListItem>Any Word</asp:ListItem></asp:RadioButtonList></div>
  </form>
</body>
</html>
