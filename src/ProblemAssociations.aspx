<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.ProblemAssociations" %>
<html>
<head>
  <title>ProblemAssociations</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="StatusLabel" runat="server" Text="Status" /> <asp:DropDownList ID="Status" runat="server" /></div>
    <div><span class="cap">Associated ID</span> <asp:TextBox ID="AssociatedID" runat="server" /></div>
    <div><span class="cap">Association DBID</span> <asp:TextBox ID="AssociationDBID" runat="server" /></div>
    <div><asp:Label ID="Label5" runat="server" /></div>
    <div><asp:Button ID="DeleteCriteriaNo" runat="server" Text="No" /></div>
    <div><asp:Button ID="DeleteCriteriaYes" runat="server" Text="Yes" /></div>
    <div><span class="cap">Global Criteria</span> <asp:CheckBox ID="GlobalCriteria" runat="server" /></div>
    <div><asp:Label ID="Label4" runat="server" /></div>
    <div><span class="cap">Primary Description</span> <asp:TextBox ID="PrimaryDescription" runat="server" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="SearchButton" /></div>
    <div><asp:Button ID="WorkLog" runat="server" Text="Worklogs" /></div>
    <div><asp:Button ID="Finances" runat="server" Text="Finances" /></div>
    <div><asp:Button ID="Attachments" runat="server" Text="Attachments" /></div>
    <div><asp:Button ID="Audit" runat="server" Text="Audit" /></div>
    <div><asp:Button ID="ImpactedAreasButton" runat="server" Text="Impacted Areas" /></div>
    <div><asp:LinkButton ID="MyPendingApprovals" runat="server" Text="My Open Incidents" /></div>
    <div><asp:LinkButton ID="MyChangeRequests" runat="server" Text="My Problem Requests" /></div>
    <div><asp:Button ID="ProblemButton" runat="server" Text="Problem" /></div>
    <div><asp:Button ID="Resolution" runat="server" Text="Resolution" /></div>
    <div><asp:LinkButton ID="IncidentConsole" runat="server" Text="Incident Console" /></div>
    <div><asp:LinkButton ID="NewProblemRequest" runat="server" Text="New Problem Request" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Label ID="AssociationLabel" runat="server" /></div>
    <div><asp:Button ID="DeleteAssociation" runat="server" Text="Delete Association" /></div>
    <div><asp:Label ID="ModuleLabel" runat="server" Text="Module" /></div>
    <div><span class="cap">EA Module</span> <asp:DropDownList ID="EAModule" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="CurrentAssocationsLabel" runat="server" Text="Current Associations" /></div>
    <div><asp:Label ID="SearchCriteriatitleLabel" runat="server" Text="Search Criteria" /></div>
    <div><asp:Button ID="Search" runat="server" Text="Search" /></div>
    <div><asp:Button ID="AddAssociation" runat="server" Text="Add Association" /></div>
    <div><asp:Button ID="ClearAssociation" runat="server" Text="Clear" /></div>
    <div><asp:Label ID="AssociationTypeLabel" runat="server" Text="Association Type" /> <asp:DropDownList ID="AssociationType" runat="server" /></div>
    <div><asp:Label ID="IsAssociatedToLabel" runat="server" Text="Associated To" /></div>
    <div><span class="cap">EA Module ID</span> <asp:TextBox ID="EAModuleID" runat="server" /></div>
    <div><asp:Label ID="AssetIDLabel" runat="server" Text="Asset ID" /></div>
    <div><asp:Label ID="AssociationSummaryLabel" runat="server" Text="Details" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="5" DataKeyField="C3" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:DataGrid ID="Datagrid2" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="20" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="PageLabel2" runat="server" /></div>
    <div><asp:Label ID="NumFoundLabel2" runat="server" /></div>
    <div><asp:Label ID="SearchCriteriaLabel" runat="server" Text="Search Criteria" /> <asp:TextBox ID="SearchCriteria" runat="server" /></div>
    <div><span class="cap">Associated EA Module</span> <asp:DropDownList ID="AssociatedEAModule" runat="server" /></div>
    <div><span class="cap">Associated Description</span> <asp:TextBox ID="AssociatedDescription" runat="server" /></div>
    <div><asp:Label ID="Label1" runat="server" Text="Item Description" /></div>
    <div><asp:Label ID="PrimaryDescriptionLabel" runat="server" Text="Description" /> <asp:TextBox ID="Description" runat="server" /></div>
    <div><asp:Label ID="Label2" runat="server" Text="Association Summary" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><span class="cap">Pre Saved Criteria</span> <asp:DropDownList ID="PreSavedCriteria" runat="server" /></div>
    <div><asp:Label ID="Label3" runat="server" Text="Select Criteria" /></div>
    <div><asp:Button ID="SaveCriteria" runat="server" Text="Save Criteria" /></div>
    <div><asp:Button ID="DeletePreSavedCriteria" runat="server" Text="Delete Criteria" /></div>
  </form>
</body>
</html>
