<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.Incident" %>
<%@ Register TagPrefix="CR" Namespace="CrystalDecisions.Web" Assembly="Biz" %>
<html>
<head>
  <title>Incident</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="VersionLabel" runat="server" /></div>
    <div><asp:Label ID="Platformlabel" runat="server" /></div>
    <div><asp:Label ID="DatabaseLabel" runat="server" /></div>
    <div><span class="cap">Duration</span> <asp:TextBox ID="Duration" runat="server" /></div>
    <div><asp:Label ID="ContactInformation" runat="server" /></div>
    <div><asp:Label ID="IncidentDescriptionLabel" runat="server" /></div>
    <div><asp:Label ID="Categorizationlabel" runat="server" /></div>
    <div><asp:TextBox ID="Summary" runat="server" /></div>
    <div><asp:Label ID="AssignedToLabel" runat="server" /></div>
    <div><asp:TextBox ID="Submitter" runat="server" /></div>
    <div><asp:Label ID="SubmitterLabel" runat="server" /></div>
    <div><asp:Button ID="DeleteIncident" runat="server" Text="DeleteIncident" /></div>
    <div><asp:Button ID="StartNewIncident" runat="server" Text="StartNewIncident" /></div>
    <div><asp:Button ID="SaveIncident" runat="server" Text="SaveIncident" /></div>
    <div><asp:Label ID="Assign" runat="server" /></div>
    <div><asp:DropDownList ID="ContactID" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="FirstNameLabel" runat="server" /></div>
    <div><asp:TextBox ID="FirstName" runat="server" /></div>
    <div><asp:Label ID="CompanyLabel" runat="server" /></div>
    <div><asp:Label ID="LastNameLabel" runat="server" /></div>
    <div><asp:TextBox ID="LastName" runat="server" /></div>
    <div><asp:Label ID="AddressLabel" runat="server" /></div>
    <div><asp:TextBox ID="Address" runat="server" /></div>
    <div><asp:Label ID="PhoneLabel" runat="server" /></div>
    <div><asp:TextBox ID="Phone" runat="server" /></div>
    <div><asp:Label ID="CityLabel" runat="server" /></div>
    <div><asp:TextBox ID="City" runat="server" /></div>
    <div><asp:Label ID="EMailLabel" runat="server" /></div>
    <div><asp:TextBox ID="EMail" runat="server" /></div>
    <div><asp:DropDownList ID="State" runat="server" /></div>
    <div><asp:Label ID="ZipLabel" runat="server" /></div>
    <div><asp:TextBox ID="Zip" runat="server" /></div>
    <div><asp:Label ID="StateLabel" runat="server" /></div>
    <div><asp:Button ID="YesDeleteIncidentButton" runat="server" Text="YesDeleteIncidentButton" /></div>
    <div><asp:Button ID="NoDeleteIncidentButton" runat="server" Text="NoDeleteIncidentButton" /></div>
    <div><asp:Button ID="YesButton" runat="server" Text="YesButton" /></div>
    <div><asp:Button ID="NoButton" runat="server" Text="NoButton" /></div>
    <div><asp:Label ID="ContactIDLabel" runat="server" /></div>
    <div><asp:Label ID="Assignmentlabel" runat="server" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="SearchButton" /></div>
    <div><span class="cap">Attachments</span> <asp:ListBox ID="Attachments" runat="server" /></div>
    <div><span class="cap">AssetDropDownList</span> <asp:DropDownList ID="AssetDropDownList" runat="server" /></div>
    <div><asp:Label ID="AssetsDropDownListLabel" runat="server" /></div>
    <div><asp:Button ID="IncidentButton" runat="server" Text="IncidentButton" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="LinkButton3" runat="server" Text="LinkButton3" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="ChangeSettings" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:Label ID="IncidentLabel" runat="server" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:Button ID="Worklogs" runat="server" Text="Worklogs" /></div>
    <div><asp:Button ID="Attach" runat="server" Text="Attach" /></div>
    <div><asp:DropDownList ID="Product" runat="server" AutoPostBack="True" /></div>
    <div><asp:DropDownList ID="Version" runat="server" AutoPostBack="True" /></div>
    <div><asp:DropDownList ID="Platform" runat="server" AutoPostBack="True" /></div>
    <div><asp:DropDownList ID="Database" runat="server" AutoPostBack="True" /></div>
    <div><asp:DropDownList ID="AssignedTo" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">AssignedToGroup</span> <asp:DropDownList ID="AssignedToGroup" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">CompanyDropDownList</span> <asp:DropDownList ID="CompanyDropDownList" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="SummaryLabel" runat="server" /></div>
    <div><asp:TextBox ID="IncidentID" runat="server" /></div>
    <div><asp:Label ID="IncidentIDLabel" runat="server" /></div>
    <div><asp:DropDownList ID="Priority" runat="server" /></div>
    <div><asp:Label ID="PriorityLabel" runat="server" /></div>
    <div><asp:DropDownList ID="Status" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="StatusLabel" runat="server" /></div>
    <div><asp:Label ID="StartDateLabel" runat="server" /></div>
    <div><asp:DropDownList ID="SLA" runat="server" /></div>
    <div><asp:Label ID="SLALabel" runat="server" /></div>
    <div><asp:Label ID="ProductLabel" runat="server" /></div>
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
    <div><asp:Button ID="PrintIncident" runat="server" Text="PrintIncident" /></div>
    <div><CR:CrystalReportViewer ID="CrystalReportViewer1" runat="server" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:Button ID="CreateKB" runat="server" Text="CreateKB" /></div>
    <div><asp:Button ID="QuickTicket" runat="server" Text="QuickTicket" /></div>
    <div><asp:LinkButton ID="LinkButton4" runat="server" Text="LinkButton4" /></div>
    <div><asp:LinkButton ID="AgentLookup" runat="server" Text="AgentLookup" /></div>
    <div><asp:Button ID="IncidentAssociations" runat="server" Text="IncidentAssociations" /></div>
    <div><asp:TextBox ID="Sequence" runat="server" /></div>
    <div><asp:Label ID="SequenceLabel" runat="server" /></div>
    <div><asp:LinkButton ID="IncidentConsole" runat="server" Text="IncidentConsole" /></div>
    <div><asp:Button ID="CreateProblem" runat="server" Text="Create Problem" /></div>
    <div><asp:Label ID="SiteLabel" runat="server" /></div>
    <div><asp:DropDownList ID="BusinessUnit" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">SiteDropDownList</span> <asp:DropDownList ID="SiteDropDownList" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="OrganizationLabel" runat="server" /></div>
    <div><asp:DropDownList ID="Department" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="DepartmentLabel" runat="server" /></div>
    <div><asp:DropDownList ID="Organization" runat="server" AutoPostBack="True" /></div>
    <div><asp:Button ID="BusinessUnitLookup" runat="server" Text="BusinessUnitLookup" /></div>
    <div><asp:Button ID="SiteLookup" runat="server" Text="SiteLookup" /></div>
    <div><asp:Button ID="OrganizationLookup" runat="server" Text="OrganizationLookup" /></div>
    <div><asp:Button ID="DepartmentLookup" runat="server" Text="DepartmentLookup" /></div>
    <div><asp:Label ID="StatusReasonLabel" runat="server" /></div>
    <div><asp:Label ID="ClassificationLabel" runat="server" /></div>
    <div><asp:Label ID="ImpactLabel" runat="server" /></div>
    <div><asp:DropDownList ID="Impact" runat="server" /></div>
    <div><asp:Label ID="UrgencyLabel" runat="server" /></div>
    <div><asp:DropDownList ID="Urgency" runat="server" /></div>
    <div><asp:Label ID="ServiceTypeLabel" runat="server" /></div>
    <div><asp:DropDownList ID="ServiceType" runat="server" /></div>
    <div><asp:Label ID="ManagerLabel" runat="server" /></div>
    <div><asp:Label ID="VendorInformationLabel" runat="server" /></div>
    <div><asp:Label ID="AssignedDateLabel" runat="server" /></div>
    <div><asp:TextBox ID="AssignedDate" runat="server" /></div>
    <div><asp:Label ID="VendorSLALabel" runat="server" /></div>
    <div><asp:DropDownList ID="VendorSLA" runat="server" /></div>
    <div><asp:Label ID="VendorName" runat="server" /></div>
    <div><asp:Label ID="VendorContactLabel" runat="server" /></div>
    <div><asp:Button ID="DefaultGroup" runat="server" Text="DefaultGroup" /></div>
    <div><asp:Button ID="Button3" runat="server" Text="Button3" /></div>
    <div><asp:Label ID="VendorEmailLabel" runat="server" /></div>
    <div><asp:TextBox ID="VendorEmail" runat="server" /></div>
    <div><asp:Label ID="VendorPhoneLabel" runat="server" /></div>
    <div><asp:TextBox ID="VendorPhone" runat="server" /></div>
    <div><asp:Label ID="TicketLabel" runat="server" /></div>
    <div><asp:TextBox ID="Ticket" runat="server" /></div>
    <div><asp:Label ID="SystemInformationLabel" runat="server" /></div>
    <div><asp:Label ID="LastModifiedByLabel" runat="server" /></div>
    <div><asp:TextBox ID="LastModifiedBy" runat="server" /></div>
    <div><asp:Label ID="LastModifiedDateLabel" runat="server" /></div>
    <div><asp:TextBox ID="LastModifiedDate" runat="server" /></div>
    <div><asp:Button ID="Resolution" runat="server" Text="Resolution" /></div>
    <div><asp:DropDownList ID="Manager" runat="server" /></div>
    <div><asp:DropDownList ID="StatusReason" runat="server" /></div>
    <div><span class="cap">CreateDate</span> <asp:TextBox ID="CreateDate" runat="server" /></div>
    <div><asp:TextBox ID="StartDate" runat="server" /></div>
    <div><asp:Label ID="StartDateLabel2" runat="server" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:Label ID="ResolutionDateLabel" runat="server" /></div>
    <div><asp:TextBox ID="ResolutionDate" runat="server" /></div>
    <div><asp:LinkButton ID="ContactInfoViaLDAP" runat="server" Text="ContactInfoViaLDAP" /></div>
    <div><asp:Label ID="BusinessUnitLabel" runat="server" /></div>
    <div><span class="cap">Vendor</span> <asp:DropDownList ID="Vendor" runat="server" AutoPostBack="True" /></div>
    <div><asp:DropDownList ID="VendorContact" runat="server" AutoPostBack="True" /></div>
    <div><asp:Button ID="VendorLookup" runat="server" Text="VendorLookup" /></div>
    <div><asp:Button ID="VendorContactLookup" runat="server" Text="VendorContactLookup" /></div>
    <div><asp:Button ID="Button2" runat="server" Text="Button2" /></div>
    <div><asp:Button ID="SearchSimilarProblems" runat="server" Text="SearchSimilarProblems" /></div>
    <div><asp:Button ID="Attributes" runat="server" Text="Attributes" /></div>
    <div><asp:Button ID="Approvals" runat="server" Text="Approvals" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
    <div><asp:Button ID="RelateToProblem" runat="server" Text="RelateToProblem" /></div>
    <div><asp:Button ID="ContactIDLookup" runat="server" Text="ContactIDLookup" /></div>
    <div><asp:Button ID="ImpactedAreas" runat="server" Text="ImpactedAreas" /></div>
    <div><span class="cap">ClientDate</span> <asp:TextBox ID="ClientDate" runat="server" /></div>
    <div><span class="cap">ServerTime</span> <asp:TextBox ID="ServerTime" runat="server" /></div>
    <div><asp:Button ID="CreateChange" runat="server" Text="Create Change" /></div>
  </form>
</body>
</html>
