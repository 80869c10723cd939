<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.PreDefinedServiceRequestSearch" %>
<html>
<head>
  <title>PreDefinedServiceRequestSearch</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="PriorityLabel" runat="server" Text="Priority" /> <asp:DropDownList ID="Priority" runat="server" /></div>
    <div><asp:Label ID="StatusLabel" runat="server" Text="Status" /> <asp:TextBox ID="Status" runat="server" /></div>
    <div><asp:Label ID="AssignedToLabel1" runat="server" Text="Assigned Group" /> <asp:DropDownList ID="AssignToGroup" runat="server" /></div>
    <div><asp:Label ID="StatusLabel1" runat="server" Text="Status" /> <asp:DropDownList ID="Statusdropdownlist" runat="server" /></div>
    <div><asp:Label ID="IncidentIDLabel" runat="server" Text="Incident ID" /> <asp:TextBox ID="IncidentID" runat="server" /></div>
    <div><asp:Button ID="QuickSearch" runat="server" Text="Search" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
    <div><asp:Button ID="Incident" runat="server" Text="Incident" /></div>
    <div><asp:Label ID="QuickSearchLabel" runat="server" Text="Incident Search" /></div>
    <div><asp:Label ID="SearchCriteriaLabel" runat="server" Text="Search Criteria" /> <asp:TextBox ID="AdvancedSearchCriteria" runat="server" /></div>
    <div><asp:Button ID="ClearButton" runat="server" Text="Clear" /></div>
    <div><span class="cap">Save Srch</span> <asp:CheckBox ID="SaveSrchCheckBox" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="20" DataKeyField="C2" OnSortCommand="SortResults" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="Priority 1 Incidents" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="My Open Incidents" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="Start New Incident" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><span class="cap">Logical Operator</span> <asp:RadioButtonList ID="LogicalOperator" runat="server" /></div>
    <div><span class="cap">Not Operator</span> <asp:CheckBox ID="NotOperator" runat="server" /></div>
    <div><asp:LinkButton ID="Knowledgebase" runat="server" Text="Knowledgebase" /></div>
    <div><span class="cap">Pre Saved Criteria</span> <asp:DropDownList ID="PreSavedCriteria" runat="server" /></div>
    <div><asp:Label ID="SelectCriteriaLabel" runat="server" Text="Select Criteria" /></div>
    <div><asp:Button ID="SaveCriteria" runat="server" Text="SaveCriteria" /></div>
    <div><asp:Button ID="DeletePreSavedCriteria" runat="server" Text="DeletePreSavedCriteria" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:LinkButton ID="QuickTicket" runat="server" Text="QuickTicket" /></div>
    <div><asp:Button ID="IncidentAssociations" runat="server" Text="IncidentAssociations" /></div>
    <div><asp:LinkButton ID="IncidentConsole" runat="server" Text="Incident Console" /></div>
    <div><asp:Button ID="Resolution" runat="server" Text="Resolution" /></div>
    <div><asp:Button ID="ImpactedAreasButton" runat="server" Text="ImpactedAreasButton" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><span class="cap">Values</span> <asp:DropDownList ID="ValuesList" runat="server" /></div>
    <div><span class="cap">Attributes</span> <asp:DropDownList ID="AttributesList" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
    <div><asp:Label ID="Label3" runat="server" /></div>
    <div><asp:Label ID="DatabaseLabel" runat="server" Text="Database" /> <asp:DropDownList ID="Database" runat="server" /></div>
    <div><span class="cap">Platform</span> <asp:DropDownList ID="Platform" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Platformlabel" runat="server" /></div>
    <div><asp:Label ID="VersionLabel" runat="server" Text="Version" /> <asp:DropDownList ID="Version" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="ProductLabel" runat="server" Text="Product" /> <asp:DropDownList ID="Product" runat="server" AutoPostBack="True" /></div>
    <div><asp:Button ID="IncidentLookup" runat="server" Text="IncidentLookup" /></div>
    <div><asp:Button ID="Attributes" runat="server" Text="Attributes" /></div>
    <div><asp:Button ID="Approvals" runat="server" Text="Approvals" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><asp:Label ID="AssignedToLabel" runat="server" Text="Assigned To" /> <asp:DropDownList ID="AssignedTo" runat="server" /></div>
  </form>
</body>
</html>
