<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.Requisition" %>
<%@ Register TagPrefix="CR" Namespace="CrystalDecisions.Web" Assembly="Biz" %>
<html>
<head>
  <title>Requisition</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="IncidentIDLabel" runat="server" Text="Incident ID" /> <asp:TextBox ID="IncidentID" runat="server" /></div>
    <div><asp:Label ID="PriorityLabel" runat="server" Text="Priority" /> <asp:DropDownList ID="Priority" runat="server" /></div>
    <div><asp:Label ID="StatusLabel" runat="server" Text="Status" /> <asp:DropDownList ID="Status" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="StartDateLabel" runat="server" Text="Start Date" /></div>
    <div><asp:Label ID="SLALabel" runat="server" Text="SLA" /> <asp:DropDownList ID="SLA" runat="server" /></div>
    <div><asp:Label ID="ProductLabel" runat="server" Text="Tier 1" /> <asp:DropDownList ID="Product" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="VersionLabel" runat="server" Text="Tier 2" /> <asp:DropDownList ID="Version" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Platformlabel" runat="server" Text="Tier 3" /> <asp:DropDownList ID="Platform" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="DatabaseLabel" runat="server" Text="Tier 4" /> <asp:DropDownList ID="Database" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Duration</span> <asp:TextBox ID="Duration" runat="server" /></div>
    <div><asp:Label ID="ContactInformation" runat="server" Text="Contact Information" /></div>
    <div><asp:Label ID="IncidentDescriptionLabel" runat="server" Text="Requisition Description" /></div>
    <div><asp:Label ID="Categorizationlabel" runat="server" Text="Categorization" /></div>
    <div><asp:Label ID="SummaryLabel" runat="server" Text="Summary" /> <asp:TextBox ID="Summary" runat="server" /></div>
    <div><asp:Label ID="AssignedToLabel" runat="server" Text="Assigned To" /> <asp:DropDownList ID="AssignedTo" runat="server" /></div>
    <div><asp:Label ID="Assign" runat="server" Text="Group" /> <asp:DropDownList ID="AssignedToGroup" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="SubmitterLabel" runat="server" Text="Submitter" /> <asp:TextBox ID="Submitter" runat="server" /></div>
    <div><asp:Button ID="DeleteRequisition" runat="server" Text="Delete" /></div>
    <div><asp:Button ID="StartNewIncident" runat="server" Text="Clear" /></div>
    <div><asp:Button ID="SaveIncident" runat="server" Text="Save" /></div>
    <div><asp:Label ID="ContactIDLabel" runat="server" Text="Contact ID" /> <asp:DropDownList ID="ContactID" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="FirstNameLabel" runat="server" Text="First Name" /> <asp:TextBox ID="FirstName" runat="server" /></div>
    <div><asp:Label ID="CompanyLabel" runat="server" Text="Company" /> <asp:DropDownList ID="CompanyDropDownList" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="LastNameLabel" runat="server" Text="Last Name" /> <asp:TextBox ID="LastName" runat="server" /></div>
    <div><asp:Label ID="AddressLabel" runat="server" Text="Address" /> <asp:TextBox ID="Address" runat="server" /></div>
    <div><asp:Label ID="PhoneLabel" runat="server" Text="Phone" /> <asp:TextBox ID="Phone" runat="server" /></div>
    <div><asp:Label ID="CityLabel" runat="server" Text="City" /> <asp:TextBox ID="City" runat="server" /></div>
    <div><asp:Label ID="EMailLabel" runat="server" Text="E-mail" /> <asp:TextBox ID="EMail" runat="server" /></div>
    <div><asp:Label ID="StateLabel" runat="server" Text="State" /> <asp:DropDownList ID="State" runat="server" /></div>
    <div><asp:Label ID="ZipLabel" runat="server" Text="Zip" /> <asp:TextBox ID="Zip" runat="server" /></div>
    <div><asp:Button ID="YesDeleteRequisitionButton" runat="server" Text="YesDeleteRequisitionButton" /></div>
    <div><asp:Button ID="NoDeleteRequisitionButton" runat="server" Text="NoDeleteRequisitionButton" /></div>
    <div><asp:Button ID="YesButton" runat="server" Text="Yes" Enabled="False" /></div>
    <div><asp:Button ID="NoButton" runat="server" Text="No" Enabled="False" /></div>
    <div><asp:Label ID="Assignmentlabel" runat="server" Text="Assignment" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
    <div><span class="cap">Attachments</span> <asp:ListBox ID="Attachments" runat="server" /></div>
    <div><asp:Label ID="AssetsDropDownListLabel" runat="server" Text="Assets" /> <asp:DropDownList ID="AssetDropDownList" runat="server" /></div>
    <div><asp:Button ID="IncidentButton" runat="server" Text="Requisition" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="LinkButton3" runat="server" Text="Start New Requisition" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="My Requisitions" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="My Pending Requisitions" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:HyperLink ID="HelpLink" runat="server" Text="HelpLink" NavigateUrl="#" /></div>
    <div><asp:Label ID="IncidentLabel" runat="server" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="Worklogs" runat="server" Text="Worklogs" /></div>
    <div><asp:Button ID="Attach" runat="server" Text="Attachments" /></div>
    <div><asp:Button ID="Audit" runat="server" Text="Audit" /></div>
    <div><asp:Button ID="Button1" runat="server" Text="Button1" /></div>
    <div><asp:Button ID="FirstNameLookup" runat="server" Text="FirstNameLookup" /></div>
    <div><asp:Button ID="LastNameLookup" runat="server" Text="LastNameLookup" /></div>
    <div><asp:Button ID="EMailLookup" runat="server" Text="EMailLookup" /></div>
    <div><asp:Button ID="CompanyLookup" runat="server" Text="CompanyLookup" /></div>
    <div><asp:Button ID="PhoneLookup" runat="server" Text="PhoneLookup" /></div>
    <div><asp:Button ID="CityLookup" runat="server" Text="CityLookup" /></div>
    <div><asp:Button ID="AddressLookup" runat="server" Text="AddressLookup" /></div>
    <div><asp:Button ID="AssetLookup" runat="server" Text="AssetLookup" /></div>
    <div><asp:LinkButton ID="Knowledgebase" runat="server" Text="Knowledgebase" /></div>
    <div><asp:Button ID="StateZipLookup" runat="server" Text="StateZipLookup" /></div>
    <div><asp:LinkButton ID="EMailContact" runat="server" Text="EMailContact" /></div>
    <div><asp:Button ID="PrintRequisition" runat="server" Text="Print Incident" /></div>
    <div><CR:CrystalReportViewer ID="CrystalReportViewer1" runat="server" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:Button ID="CreateKB" runat="server" Text="Create Knowledge" /></div>
    <div><asp:Button ID="QuickTicket" runat="server" Text="QuickTicket" /></div>
    <div><asp:LinkButton ID="LinkButton4" runat="server" Text="LinkButton4" /></div>
    <div><asp:LinkButton ID="AgentLookup" runat="server" Text="AgentLookup" /></div>
    <div><asp:Button ID="IncidentAssociations" runat="server" Text="Associations" /></div>
    <div><asp:Label ID="SequenceLabel" runat="server" Text="Sequence" /> <asp:TextBox ID="Sequence" runat="server" /></div>
    <div><asp:LinkButton ID="IncidentConsole" runat="server" Text="Requisition Console" /></div>
    <div><asp:Button ID="CreateProblem" runat="server" Text="Create Problem" /></div>
    <div><asp:Label ID="Label2" runat="server" Text="Business Unit" /> <asp:DropDownList ID="BusinessUnit" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="SiteLabel" runat="server" Text="Site" /> <asp:DropDownList ID="SiteDropDownList" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="DepartmentLabel" runat="server" Text="Department" /> <asp:DropDownList ID="Department" runat="server" /></div>
    <div><asp:Label ID="OrganizationLabel" runat="server" Text="Organization" /> <asp:DropDownList ID="Organization" runat="server" AutoPostBack="True" /></div>
    <div><asp:Button ID="BusinessUnitLookup" runat="server" Text="BusinessUnitLookup" /></div>
    <div><asp:Button ID="SiteLookup" runat="server" Text="SiteLookup" /></div>
    <div><asp:Button ID="OrganizationLookup" runat="server" Text="OrganizationLookup" /></div>
    <div><asp:Button ID="DepartmentLookup" runat="server" Text="DepartmentLookup" /></div>
    <div><asp:Label ID="ClassificationLabel" runat="server" Text="Classification" /></div>
    <div><asp:Label ID="ImpactLabel" runat="server" Text="Impact" /> <asp:DropDownList ID="Impact" runat="server" /></div>
    <div><asp:Label ID="UrgencyLabel" runat="server" Text="Urgency" /> <asp:DropDownList ID="Urgency" runat="server" /></div>
    <div><asp:Label ID="ServiceTypeLabel" runat="server" Text="Service Type" /> <asp:DropDownList ID="ServiceType" runat="server" /></div>
    <div><asp:Label ID="VendorInformationLabel" runat="server" Text="Vendor Information" /></div>
    <div><asp:Label ID="AssignedDateLabel" runat="server" Text="Assigned Date" /> <asp:TextBox ID="AssignedDate" runat="server" /></div>
    <div><asp:Label ID="VendorSLALabel" runat="server" Text="Vendor SLA" /> <asp:DropDownList ID="VendorSLA" runat="server" /></div>
    <div><asp:Label ID="VendorName" runat="server" Text="Vendor Name" /></div>
    <div><asp:Label ID="VendorContactLabel" runat="server" Text="Vendor Contact" /> <asp:TextBox ID="VendorContact" runat="server" /></div>
    <div><asp:Button ID="DefaultGroup" runat="server" Text="DefaultGroup" /></div>
    <div><asp:Button ID="Button3" runat="server" Text="Button3" /></div>
    <div><asp:Label ID="VendorEmailLabel" runat="server" Text="Vendor E-mail" /> <asp:TextBox ID="VendorEmail" runat="server" /></div>
    <div><asp:Label ID="VendorPhoneLabel" runat="server" Text="Vendor Phone" /> <asp:TextBox ID="VendorPhone" runat="server" /></div>
    <div><asp:Label ID="TicketLabel" runat="server" Text="Ticket" /> <asp:TextBox ID="Ticket" runat="server" /></div>
    <div><asp:Label ID="SystemInformationLabel" runat="server" Text="System Information" /></div>
    <div><asp:Label ID="LastModifiedByLabel" runat="server" Text="Last Modified By" /> <asp:TextBox ID="LastModifiedBy" runat="server" /></div>
    <div><asp:Label ID="LastModifiedDateLabel" runat="server" Text="Last Modified Date" /> <asp:TextBox ID="LastModifiedDate" runat="server" /></div>
    <div><asp:Button ID="Resolution" runat="server" Text="Approvals" /></div>
    <div><asp:Label ID="ManagerLabel" runat="server" Text="Manager" /> <asp:DropDownList ID="Manager" runat="server" /></div>
    <div><asp:Label ID="StatusReasonLabel" runat="server" Text="Approval Status" /> <asp:DropDownList ID="StatusReason" runat="server" /></div>
    <div><asp:Label ID="ApprovalStatusLabel" runat="server" Text="Approval Status" /> <asp:DropDownList ID="ApprovalStatus" runat="server" /></div>
    <div><span class="cap">Create Date</span> <asp:TextBox ID="CreateDate" runat="server" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:Button ID="ImpactedAreas" runat="server" Text="Purchase Orders" /></div>
    <div><span class="cap">Completion Date</span> <asp:TextBox ID="CompletionDate" runat="server" /></div>
  </form>
</body>
</html>
