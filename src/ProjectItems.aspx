<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.ProjectItems" %>
<html>
<head>
  <title>ProjectItems</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Button ID="Items" runat="server" Text="Items" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="LinkButton3" runat="server" Text="LinkButton3" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="My Open Projects" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:LinkButton ID="Knowledgebase" runat="server" Text="Knowledgebase" /></div>
    <div><asp:Panel ID="Panel9" runat="server"></asp:Panel></div>
    <div><asp:Button ID="Attachments" runat="server" Text="Attachments" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
    <div><asp:Button ID="Project" runat="server" Text="Project" /></div>
    <div><asp:Button ID="Resources" runat="server" Text="Resources" /></div>
    <div><asp:Button ID="Phases" runat="server" Text="Phases" /></div>
    <div><span class="cap">Phase</span> <asp:DropDownList ID="Phase" runat="server" AutoPostBack="True" /></div>
    <div><asp:Button ID="Tracking" runat="server" Text="Tracking" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="20" DataKeyField="C1" OnSortCommand="SortResults" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="Label2" runat="server" Text="Status" /> <asp:DropDownList ID="Status" runat="server" /></div>
    <div><asp:Label ID="ProjectItemsLabel" runat="server" Text="Project Items" /></div>
    <div><asp:Button ID="ClearProjectItem" runat="server" Text="Clear" /></div>
    <div><asp:Button ID="SaveProjectItem" runat="server" Text="Save" /></div>
    <div><asp:Button ID="Delete" runat="server" Text="Delete" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:Label ID="Label1" runat="server" Text="Location" /> <asp:TextBox ID="Location" runat="server" /></div>
    <div><asp:Label ID="Label7" runat="server" /></div>
    <div><asp:Label ID="ProjectNameLabel" runat="server" Text="Item Name" /> <asp:TextBox ID="Name" runat="server" /></div>
    <div><asp:Label ID="Tier1Label" runat="server" Text="Tier 1" /> <asp:TextBox ID="Tier1" runat="server" /></div>
    <div><asp:Label ID="AuditDateLabel" runat="server" Text="Audit Date" /> <asp:TextBox ID="AuditDate" runat="server" /></div>
    <div><asp:Button ID="ViewOrganization" runat="server" Text="ViewOrganization" /></div>
    <div><asp:Button ID="ViewSite" runat="server" Text="ViewSite" /></div>
    <div><asp:Button ID="ViewCompany" runat="server" Text="ViewCompany" /></div>
    <div><asp:Button ID="ViewBusinessUnit" runat="server" Text="ViewBusinessUnit" /></div>
    <div><asp:Label ID="DepartmentLabel" runat="server" Text="Department" /> <asp:DropDownList ID="Department" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="BusinessUnitLabel" runat="server" Text="Business Unit" /> <asp:DropDownList ID="BusinessUnit" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="CompanyLabel" runat="server" Text="Company" /> <asp:DropDownList ID="Company" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="IdentificationLabel" runat="server" Text="Identification" /></div>
    <div><asp:Label ID="AssetCategorizationLabel" runat="server" Text="Item Categorization" /></div>
    <div><asp:Label ID="DateInformationLabel" runat="server" Text="Item Dates" /></div>
    <div><asp:Label ID="DisposalDateLabel" runat="server" Text="Deadline" /> <asp:TextBox ID="Deadline" runat="server" /></div>
    <div><asp:Label ID="ReturnDateLabel" runat="server" Text="Actual End" /> <asp:TextBox ID="ActualEnd" runat="server" /></div>
    <div><asp:Label ID="DeployedDateLabel" runat="server" Text="Proposed End" /> <asp:TextBox ID="ProposedEnd" runat="server" /></div>
    <div><asp:Label ID="AvailabilityDateLabel" runat="server" Text="Actual Start" /> <asp:TextBox ID="ActualStart" runat="server" /></div>
    <div><asp:Label ID="ReceivedDateLabel" runat="server" Text="Proposed Start" /> <asp:TextBox ID="ProposedStart" runat="server" /></div>
    <div><asp:Button ID="ViewAssigneeProfile" runat="server" Text="ViewAssigneeProfile" /></div>
    <div><asp:Label ID="AssignedToLabel" runat="server" Text="Assigned To" /> <asp:DropDownList ID="AssignedTo" runat="server" /></div>
    <div><asp:Button ID="Button1" runat="server" Text="Button1" /></div>
    <div><asp:Label ID="OrganizationLabel" runat="server" Text="Organization" /> <asp:DropDownList ID="Organization" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="PriorityLabel" runat="server" Text="Priority" /> <asp:DropDownList ID="Priority" runat="server" /></div>
    <div><asp:Label ID="TypeLabel" runat="server" Text="Sub-Type" /></div>
    <div><span class="cap">Item Type</span> <asp:DropDownList ID="ItemType" runat="server" /></div>
    <div><asp:Label ID="CommentLabel" runat="server" Text="Description" /> <asp:TextBox ID="Description" runat="server" /></div>
    <div><asp:Label ID="DBIDLabel" runat="server" Text="DBID" /> <asp:TextBox ID="DBID" runat="server" /></div>
    <div><asp:Label ID="SiteLabel" runat="server" Text="Site" /> <asp:DropDownList ID="SiteDropDown" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="OwnershipTypeLabel" runat="server" Text="Sequence" /> <asp:TextBox ID="Sequence" runat="server" /></div>
    <div><span class="cap">Percentage Completed</span> <asp:TextBox ID="PercentageCompleted" runat="server" /></div>
    <div><asp:Label ID="Label12" runat="server" Text="Actual Cost" /> <asp:TextBox ID="ActualCost" runat="server" /></div>
    <div><asp:Label ID="Label11" runat="server" Text="Current Cost" /> <asp:TextBox ID="CurrentCost" runat="server" /></div>
    <div><asp:Label ID="Label10" runat="server" Text="Projected Cost" /> <asp:TextBox ID="ProjectedCost" runat="server" /></div>
    <div><asp:Label ID="Label13" runat="server" Text="Percentage Complete" /></div>
    <div><asp:Label ID="Tier2Label" runat="server" Text="Tier 2" /> <asp:TextBox ID="Tier2" runat="server" /></div>
    <div><asp:Label ID="Tier3Label" runat="server" Text="Tier 3" /> <asp:TextBox ID="Tier3" runat="server" /></div>
    <div><asp:Label ID="Tier4Label" runat="server" Text="Tier 4" /> <asp:TextBox ID="Tier4" runat="server" /></div>
    <div><asp:Label ID="Label3" runat="server" Text="Item Details" /></div>
    <div><asp:Label ID="Label4" runat="server" Text="Item Costs" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:Label ID="SelectResourceLabel" runat="server" Text="Select Resource" /> <asp:DropDownList ID="SelectResource" runat="server" /></div>
    <div><asp:Label ID="ItemResourceLabel" runat="server" Text="Item Resource(s)" /> <asp:DropDownList ID="ItemResources" runat="server" /></div>
    <div><asp:Label ID="Label8" runat="server" Text="Item Resources" /></div>
    <div><asp:Button ID="Worklog" runat="server" Text="Worklogs" /></div>
    <div><span class="cap">Project Item Categorization ID</span> <asp:TextBox ID="ProjectItemCategorizationID" runat="server" /></div>
    <div><asp:Label ID="Label9" runat="server" /></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Button ID="AddResource" runat="server" Text="Add Resource To Item" /></div>
    <div><asp:LinkButton ID="ProjectConsole" runat="server" Text="Project Console" /></div>
    <div><asp:Button ID="Dependencies" runat="server" Text="Dependencies" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
  </form>
</body>
</html>
