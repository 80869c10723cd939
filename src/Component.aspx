<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.c" %>
<html>
<head>
  <title>Component</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="SystemInformationLabel" runat="server" Text="System Information" /></div>
    <div><asp:Label ID="SubmitterLabel" runat="server" Text="Submitter" /> <asp:TextBox ID="Submitter" runat="server" /></div>
    <div><asp:Label ID="SubmitDateLabel" runat="server" Text="Submit Date" /> <asp:TextBox ID="SubmitDate" runat="server" /></div>
    <div><asp:Label ID="LastModifiedByLabel" runat="server" Text="Last Modified By" /> <asp:TextBox ID="LastModifiedBy" runat="server" /></div>
    <div><asp:Label ID="LastModifiedDateLabel" runat="server" Text="Last Modified Date" /> <asp:TextBox ID="LastModifiedDate" runat="server" /></div>
    <div><asp:Label ID="DisposalDateLabel" runat="server" Text="Disposal Date" /> <asp:TextBox ID="DisposalDate" runat="server" /></div>
    <div><asp:Label ID="TagNumberLabel" runat="server" Text="Tag Number" /> <asp:TextBox ID="TagNumber" runat="server" /></div>
    <div><asp:Button ID="ViewAssignedTo" runat="server" Text="View Assigned To" /></div>
    <div><asp:Button ID="ViewDepartment" runat="server" Text="View Department" /></div>
    <div><asp:Button ID="ViewOrganization" runat="server" Text="View Organization" /></div>
    <div><asp:Button ID="ViewSite" runat="server" Text="View Site" /></div>
    <div><asp:Button ID="ViewBusinessUnit" runat="server" Text="View Business Unit" /></div>
    <div><asp:Button ID="ViewCompany" runat="server" Text="View Company" /></div>
    <div><asp:Label ID="MfgNameLabel" runat="server" Text="Mfg Name" /> <asp:DropDownList ID="MfgName" runat="server" /></div>
    <div><asp:Label ID="SupplierNameLabel" runat="server" Text="Supplier Name" /> <asp:DropDownList ID="SupplierName" runat="server" /></div>
    <div><asp:Button ID="Asset" runat="server" Text="Asset" /></div>
    <div><asp:Button ID="Component" runat="server" Text="Component" /></div>
    <div><asp:Button ID="Attributes" runat="server" Text="Attributes" /></div>
    <div><asp:Button ID="Finances" runat="server" Text="Finances" /></div>
    <div><asp:Button ID="Audit" runat="server" Text="Audit" /></div>
    <div><asp:LinkButton ID="CreateNewAsset" runat="server" Text="Create New Asset" /></div>
    <div><asp:LinkButton ID="CreateNewComponent" runat="server" Text="Create New Component" /></div>
    <div><asp:Label ID="ComponentsLabel" runat="server" Text="Component" /></div>
    <div><asp:Button ID="ComponentButton" runat="server" Text="Component Button" /></div>
    <div><asp:LinkButton ID="AssetConsole" runat="server" Text="Asset Console" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:Button ID="SavePreDefined" runat="server" Text="Save as Pre-Defined" /></div>
    <div><asp:LinkButton ID="SelectPreDefined" runat="server" Text="Select Predefined Component" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="Site Feedback" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="Frequently Asked" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:Panel ID="Panel2" runat="server"></asp:Panel></div>
    <div><asp:Label ID="ComponentNameLabel" runat="server" Text="Component Name" /> <asp:TextBox ID="ComponentName" runat="server" /></div>
    <div><asp:Label ID="LocationLabel" runat="server" Text="Location" /> <asp:TextBox ID="Location" runat="server" /></div>
    <div><asp:Label ID="GeneralInformationLabel" runat="server" Text="General Information" /></div>
    <div><asp:Label ID="SupportedLabel" runat="server" Text="Supported" /> <asp:DropDownList ID="Supported" runat="server" /></div>
    <div><asp:Label ID="ReturnDateLabel" runat="server" Text="Return Date" /> <asp:TextBox ID="ReturnDate" runat="server" /></div>
    <div><asp:Label ID="OwnershipLabel" runat="server" Text="Ownership Type" /> <asp:DropDownList ID="OwnershipType" runat="server" /></div>
    <div><asp:Label ID="AvailabilityDateLabel" runat="server" Text="Availability Date" /> <asp:TextBox ID="AvailabilityDate" runat="server" /></div>
    <div><asp:Label ID="DateInformationLabel" runat="server" Text="Date Information" /></div>
    <div><asp:Button ID="MfgProfile" runat="server" Text="Mfg Profile" /></div>
    <div><asp:Button ID="SupplierProfile" runat="server" Text="Supplier Profile" /></div>
    <div><asp:Label ID="Tier1Label" runat="server" Text="Tier 1" /> <asp:DropDownList ID="Tier1" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Tier2Label" runat="server" Text="Tier 2" /> <asp:DropDownList ID="Tier2" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Tier3Label" runat="server" Text="Tier 3" /> <asp:DropDownList ID="Tier3" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Tier4Label" runat="server" Text="Tier 4" /> <asp:DropDownList ID="Tier4" runat="server" /></div>
    <div><asp:Label ID="ComponentCategorizationLabel" runat="server" Text="Component Categorization" /></div>
    <div><span class="cap">Text Box 1</span> <asp:TextBox ID="TextBox1" runat="server" /></div>
    <div><asp:Button ID="Attachments" runat="server" Text="Attachments" /></div>
    <div><asp:Label ID="StatusReasonLabel" runat="server" Text="Status Reason" /> <asp:DropDownList ID="StatusReason" runat="server" /></div>
    <div><asp:Label ID="PriorityLabel" runat="server" Text="Priority" /> <asp:DropDownList ID="Priority" runat="server" /></div>
    <div><asp:Label ID="AssetIDLabel" runat="server" Text="AssetID" /> <asp:DropDownList ID="AssetID" runat="server" /></div>
    <div><asp:Label ID="ImpactLabel" runat="server" Text="Impact" /> <asp:DropDownList ID="Impact" runat="server" /></div>
    <div><asp:Label ID="ClassLabel" runat="server" Text="Class" /> <asp:DropDownList ID="ComponentClass" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="TypeLabel" runat="server" Text="Type" /> <asp:DropDownList ID="Type" runat="server" /></div>
    <div><asp:Label ID="AuditDateLabel" runat="server" Text="Audit Date" /> <asp:TextBox ID="AuditDate" runat="server" /></div>
    <div><asp:Label ID="IdentificationLabel" runat="server" Text="Identification" /></div>
    <div><asp:Label ID="Companylabel" runat="server" Text="Company" /> <asp:DropDownList ID="Company" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="BusinessUnitLabel" runat="server" Text="Business Unit" /> <asp:DropDownList ID="BusinessUnit" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="SiteLabel" runat="server" Text="Site" /> <asp:DropDownList ID="ComponentSite" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="OrganizationLabel" runat="server" Text="Organization" /> <asp:DropDownList ID="Organization" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="DepartmentLabel" runat="server" Text="Department" /> <asp:DropDownList ID="Department" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="AssignedToLabel" runat="server" Text="Assigned To" /> <asp:DropDownList ID="AssignedTo" runat="server" /></div>
    <div><asp:Label ID="ComponentIDLabel" runat="server" Text="Component ID" /> <asp:TextBox ID="ComponentID" runat="server" /></div>
    <div><asp:Label ID="StatusLabel" runat="server" Text="Status" /> <asp:DropDownList ID="Status" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="PartNumberLabel" runat="server" Text="Part Number" /> <asp:TextBox ID="PartNumber" runat="server" /></div>
    <div><asp:Label ID="SerialNumberLabel" runat="server" Text="Serial Number" /> <asp:TextBox ID="SerialNumber" runat="server" /></div>
    <div><asp:Label ID="ModelLabel" runat="server" Text="Model" /> <asp:TextBox ID="Model" runat="server" /></div>
    <div><asp:Label ID="VersionLabel" runat="server" Text="Version" /> <asp:TextBox ID="Version" runat="server" /></div>
    <div><asp:Label ID="CommentLabel" runat="server" Text="Comment" /> <asp:TextBox ID="Comment" runat="server" /></div>
    <div><asp:Button ID="ClearButton" runat="server" Text="Clear" /></div>
    <div><asp:Button ID="SaveComponent" runat="server" Text="Save" /></div>
    <div><asp:Button ID="DeleteComponent" runat="server" Text="Delete" /></div>
    <div><asp:Label ID="DBIDLabel" runat="server" Text="DBID" /> <asp:TextBox ID="DBID" runat="server" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:Label ID="ReceivedDateLabel" runat="server" Text="Received Date" /> <asp:TextBox ID="ReceivedDate" runat="server" /></div>
    <div><asp:Label ID="DeployedDateLabel" runat="server" Text="Deployed Date" /> <asp:TextBox ID="DeployedDate" runat="server" /></div>
  </form>
</body>
</html>
