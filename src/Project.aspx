<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.Project" %>
<html>
<head>
  <title>Project</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Button ID="Items" runat="server" Text="Items" OnClick="Items_Click" /></div>
    <div><asp:Label ID="PriorityLabel" runat="server" Text="Priority" /> <asp:DropDownList ID="Priority" runat="server" /></div>
    <div><asp:Label ID="Label4" runat="server" Text="Comments" /> <asp:TextBox ID="Comment" runat="server" /></div>
    <div><asp:Label ID="BackupProjectIDLabel" runat="server" Text="Backup Project ID" /></div>
    <div><asp:Label ID="DBIDLabel" runat="server" Text="DBID" /> <asp:TextBox ID="DBID" runat="server" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="StartNewIncident" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="Priority 1 Incidents" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Label ID="AssignedToLabel" runat="server" Text="Assigned To" /> <asp:DropDownList ID="AssignedTo" runat="server" /></div>
    <div><asp:Label ID="GeneralInformationLabel" runat="server" Text="General Information" /></div>
    <div><asp:Button ID="ViewAssigneeProfile" runat="server" Text="ViewAssigneeProfile" /></div>
    <div><asp:Label ID="DateInformationLabel" runat="server" Text="Project Dates" /></div>
    <div><asp:Button ID="Dependencies" runat="server" Text="Dependencies" /></div>
    <div><asp:Label ID="Label3" runat="server" Text="Project Type" /> <asp:DropDownList ID="ProjectType" runat="server" /></div>
    <div><asp:Button ID="ViewDepartment" runat="server" Text="ViewDepartment" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><asp:Label ID="Tier1Label" runat="server" Text="Tier 1" /> <asp:TextBox ID="Tier1" runat="server" /></div>
    <div><asp:Label ID="Tier2Label" runat="server" Text="Tier 2" /> <asp:DropDownList ID="Tier2" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Tier3Label" runat="server" Text="Tier 3" /> <asp:DropDownList ID="Tier3" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Tier4Label" runat="server" Text="Tier 4" /> <asp:DropDownList ID="Tier4" runat="server" /></div>
    <div><asp:Label ID="AssetCategorizationLabel" runat="server" Text="Project Categorization" /></div>
    <div><span class="cap">Text Box 1</span> <asp:TextBox ID="TextBox1" runat="server" /></div>
    <div><asp:Label ID="CompanyLabel" runat="server" Text="Company" /> <asp:DropDownList ID="Company" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="BusinessUnitLabel" runat="server" Text="Business Unit" /> <asp:DropDownList ID="BusinessUnit" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="IdentificationLabel" runat="server" Text="Identification" /></div>
    <div><asp:Label ID="DepartmentLabel" runat="server" Text="Department" /> <asp:DropDownList ID="Department" runat="server" AutoPostBack="True" /></div>
    <div><asp:Button ID="ViewBusinessUnit" runat="server" Text="ViewBusinessUnit" /></div>
    <div><asp:Button ID="ViewCompany" runat="server" Text="ViewCompany" /></div>
    <div><asp:Button ID="ViewSite" runat="server" Text="ViewSite" /></div>
    <div><asp:Button ID="ViewOrganization" runat="server" Text="ViewOrganization" /></div>
    <div><asp:Label ID="AuditDateLabel" runat="server" Text="Audit Date" /> <asp:TextBox ID="AuditDate" runat="server" /></div>
    <div><asp:Label ID="ImpactLabel" runat="server" Text="Impact" /> <asp:DropDownList ID="Impact" runat="server" /></div>
    <div><asp:Button ID="Attachments" runat="server" Text="Attachments" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
    <div><asp:Button ID="Phases" runat="server" Text="Phases" /></div>
    <div><asp:Button ID="Resources" runat="server" Text="Resources" /></div>
    <div><asp:Button ID="ProjectButton" runat="server" Text="Project" /></div>
    <div><asp:Button ID="Tracking" runat="server" Text="Tracking" /></div>
    <div><asp:Label ID="ReceivedDateLabel" runat="server" Text="Proposed Start" /> <asp:TextBox ID="ProposedStart" runat="server" /></div>
    <div><asp:Label ID="BackupAssetIDLabel" runat="server" Text="Status" /> <asp:DropDownList ID="Status" runat="server" /></div>
    <div><asp:Label ID="OwnershipTypeLabel" runat="server" Text="SLA" /> <asp:DropDownList ID="SLA" runat="server" /></div>
    <div><asp:Label ID="AvailabilityDateLabel" runat="server" Text="Actual Start" /> <asp:TextBox ID="ActualStart" runat="server" /></div>
    <div><asp:Label ID="DisposalDateLabel" runat="server" Text="Deadline" /> <asp:TextBox ID="Deadline" runat="server" /></div>
    <div><asp:Label ID="DeployedDateLabel" runat="server" Text="Proposed End" /> <asp:TextBox ID="ProposedEnd" runat="server" /></div>
    <div><asp:Label ID="ReturnDateLabel" runat="server" Text="Actual End" /> <asp:TextBox ID="ActualEnd" runat="server" /></div>
    <div><asp:Label ID="TagNumberLabel" runat="server" Text="Project Owner" /> <asp:DropDownList ID="Owner" runat="server" /></div>
    <div><asp:Label ID="ModelNumberLabel" runat="server" Text="Project Manager" /> <asp:DropDownList ID="Manager" runat="server" /></div>
    <div><asp:Button ID="Clear" runat="server" Text="Clear" /></div>
    <div><asp:Button ID="Save" runat="server" Text="Save" /></div>
    <div><asp:Button ID="Delete" runat="server" Text="Delete" /></div>
    <div><asp:Label ID="Label1" runat="server" Text="Location" /> <asp:TextBox ID="Location" runat="server" /></div>
    <div><asp:Label ID="ProjectLabel" runat="server" Text="Project" /></div>
    <div><asp:Label ID="Label2" runat="server" Text="Project Players" /></div>
    <div><asp:Button ID="AddSteeringCommittee" runat="server" Text="AddSteeringCommittee" /></div>
    <div><span class="cap">Steering Commitee</span> <asp:DropDownList ID="SteeringCommiteeList" runat="server" /></div>
    <div><span class="cap">Project Player</span> <asp:DropDownList ID="ProjectPlayerList" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Project Player</span> <asp:TextBox ID="ProjectPlayer" runat="server" /></div>
    <div><asp:Label ID="ProjectNameLabel" runat="server" Text="Project Name" /> <asp:TextBox ID="Name" runat="server" /></div>
    <div><asp:Label ID="OrganizationLabel" runat="server" Text="Organization" /> <asp:DropDownList ID="Organization" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="SiteLabel" runat="server" Text="Site" /> <asp:DropDownList ID="SiteDropDown" runat="server" AutoPostBack="True" /></div>
    <div><asp:Button ID="Worklog" runat="server" Text="Worklogs" /></div>
    <div><span class="cap">Committee</span> <asp:TextBox ID="Committee" runat="server" /></div>
    <div><asp:Label ID="MfgLabel" runat="server" Text="Steering Committee" /> <asp:DropDownList ID="SteeringCommitteeList" runat="server" AutoPostBack="True" /></div>
    <div><asp:LinkButton ID="ProjectConsole" runat="server" Text="Project Console" /></div>
  </form>
</body>
</html>
