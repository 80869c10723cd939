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
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="ChangeSettings" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:LinkButton ID="Knowledgebase" runat="server" Text="Knowledgebase" /></div>
    <div><asp:Panel ID="Panel9" runat="server"></asp:Panel></div>
    <div><asp:Button ID="Attachments" runat="server" Text="Attachments" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="SearchButton" /></div>
    <div><asp:Button ID="Project" runat="server" Text="Project" /></div>
    <div><asp:Button ID="Resources" runat="server" Text="Resources" /></div>
    <div><asp:Button ID="Phases" runat="server" Text="Phases" /></div>
    <div><span class="cap">Phase</span> <asp:DropDownList ID="Phase" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
    <div><asp:Button ID="Tracking" runat="server" Text="Tracking" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="20" DataKeyField="C1" OnSortCommand="SortResults" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><span class="cap">Status</span> <asp:DropDownList ID="Status" runat="server" /></div>
    <div><asp:Label ID="ProjectItemsLabel" runat="server" /></div>
    <div><asp:Button ID="ClearProjectItem" runat="server" Text="ClearProjectItem" /></div>
    <div><asp:Button ID="SaveProjectItem" runat="server" Text="SaveProjectItem" /></div>
    <div><asp:Button ID="Delete" runat="server" Text="Delete" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><span class="cap">Location</span> <asp:TextBox ID="Location" runat="server" /></div>
    <div><asp:Label ID="CommentLabel" runat="server" /></div>
    <div><asp:Label ID="Label7" runat="server" /></div>
    <div><asp:Label ID="ProjectNameLabel" runat="server" /></div>
    <div><span class="cap">Name</span> <asp:TextBox ID="Name" runat="server" /></div>
    <div><asp:Label ID="PriorityLabel" runat="server" /></div>
    <div><asp:TextBox ID="Tier1" runat="server" /></div>
    <div><asp:TextBox ID="AuditDate" runat="server" /></div>
    <div><asp:Label ID="AuditDateLabel" runat="server" /></div>
    <div><asp:Button ID="ViewOrganization" runat="server" Text="ViewOrganization" /></div>
    <div><asp:Button ID="ViewSite" runat="server" Text="ViewSite" /></div>
    <div><asp:Button ID="ViewCompany" runat="server" Text="ViewCompany" /></div>
    <div><asp:Button ID="ViewBusinessUnit" runat="server" Text="ViewBusinessUnit" /></div>
    <div><asp:DropDownList ID="Department" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="DepartmentLabel" runat="server" /></div>
    <div><asp:Label ID="OrganizationLabel" runat="server" /></div>
    <div><asp:Label ID="SiteLabel" runat="server" /></div>
    <div><asp:DropDownList ID="BusinessUnit" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="BusinessUnitLabel" runat="server" /></div>
    <div><asp:DropDownList ID="Company" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="CompanyLabel" runat="server" /></div>
    <div><asp:Label ID="IdentificationLabel" runat="server" /></div>
    <div><asp:Label ID="AssetCategorizationLabel" runat="server" /></div>
    <div><asp:Label ID="Tier4Label" runat="server" /></div>
    <div><asp:Label ID="Tier3Label" runat="server" /></div>
    <div><asp:Label ID="Tier2Label" runat="server" /></div>
    <div><asp:Label ID="Tier1Label" runat="server" /></div>
    <div><asp:Label ID="DateInformationLabel" runat="server" /></div>
    <div><span class="cap">Deadline</span> <asp:TextBox ID="Deadline" runat="server" /></div>
    <div><span class="cap">ActualEnd</span> <asp:TextBox ID="ActualEnd" runat="server" /></div>
    <div><span class="cap">ProposedEnd</span> <asp:TextBox ID="ProposedEnd" runat="server" /></div>
    <div><span class="cap">ActualStart</span> <asp:TextBox ID="ActualStart" runat="server" /></div>
    <div><span class="cap">ProposedStart</span> <asp:TextBox ID="ProposedStart" runat="server" /></div>
    <div><asp:Button ID="ViewAssigneeProfile" runat="server" Text="ViewAssigneeProfile" /></div>
    <div><asp:Label ID="AvailabilityDateLabel" runat="server" /></div>
    <div><asp:Label ID="DisposalDateLabel" runat="server" /></div>
    <div><asp:Label ID="ReturnDateLabel" runat="server" /></div>
    <div><asp:Label ID="DeployedDateLabel" runat="server" /></div>
    <div><asp:Label ID="ReceivedDateLabel" runat="server" /></div>
    <div><asp:Label ID="AssignedToLabel" runat="server" /></div>
    <div><asp:DropDownList ID="AssignedTo" runat="server" /></div>
    <div><asp:Button ID="Button1" runat="server" Text="Button1" /></div>
    <div><asp:DropDownList ID="Organization" runat="server" AutoPostBack="True" /></div>
    <div><asp:DropDownList ID="Priority" runat="server" /></div>
    <div><asp:Label ID="OwnershipTypeLabel" runat="server" /></div>
    <div><asp:Label ID="TypeLabel" runat="server" /></div>
    <div><span class="cap">ItemType</span> <asp:DropDownList ID="ItemType" runat="server" /></div>
    <div><span class="cap">Description</span> <asp:TextBox ID="Description" runat="server" /></div>
    <div><asp:TextBox ID="DBID" runat="server" /></div>
    <div><asp:Label ID="DBIDLabel" runat="server" /></div>
    <div><span class="cap">SiteDropDown</span> <asp:DropDownList ID="SiteDropDown" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Sequence</span> <asp:TextBox ID="Sequence" runat="server" /></div>
    <div><span class="cap">PercentageCompleted</span> <asp:TextBox ID="PercentageCompleted" runat="server" /></div>
    <div><span class="cap">ActualCost</span> <asp:TextBox ID="ActualCost" runat="server" /></div>
    <div><span class="cap">CurrentCost</span> <asp:TextBox ID="CurrentCost" runat="server" /></div>
    <div><span class="cap">ProjectedCost</span> <asp:TextBox ID="ProjectedCost" runat="server" /></div>
    <div><asp:Label ID="Label10" runat="server" /></div>
    <div><asp:Label ID="Label11" runat="server" /></div>
    <div><asp:Label ID="Label12" runat="server" /></div>
    <div><asp:Label ID="Label13" runat="server" /></div>
    <div><asp:TextBox ID="Tier2" runat="server" /></div>
    <div><asp:TextBox ID="Tier3" runat="server" /></div>
    <div><asp:TextBox ID="Tier4" runat="server" /></div>
    <div><asp:Label ID="Label3" runat="server" /></div>
    <div><asp:Label ID="Label4" runat="server" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:DropDownList ID="SelectResource" runat="server" /></div>
    <div><span class="cap">ItemResources</span> <asp:DropDownList ID="ItemResources" runat="server" /></div>
    <div><asp:Label ID="Label8" runat="server" /></div>
    <div><asp:Button ID="Worklog" runat="server" Text="Worklog" /></div>
    <div><span class="cap">ProjectItemCategorizationID</span> <asp:TextBox ID="ProjectItemCategorizationID" runat="server" /></div>
    <div><asp:Label ID="Label9" runat="server" /></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Button ID="AddResource" runat="server" Text="AddResource" /></div>
    <div><asp:LinkButton ID="ProjectConsole" runat="server" Text="ProjectConsole" /></div>
    <div><asp:Button ID="Dependencies" runat="server" Text="Dependencies" /></div>
    <div><asp:Label ID="SelectResourceLabel" runat="server" /></div>
    <div><asp:Label ID="ItemResourceLabel" runat="server" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
  </form>
</body>
</html>
