<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.Problem" %>
<%@ Register TagPrefix="CR" Namespace="CrystalDecisions.Web" Assembly="Biz" %>
<html>
<head>
  <title>Problem</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="SummaryLabel" runat="server" /></div>
    <div><asp:DropDownList ID="Priority" runat="server" /></div>
    <div><asp:Label ID="PriorityLabel" runat="server" /></div>
    <div><asp:DropDownList ID="Status" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="StatusLabel" runat="server" /></div>
    <div><asp:DropDownList ID="SLA" runat="server" /></div>
    <div><asp:Label ID="SLALabel" runat="server" /></div>
    <div><asp:DropDownList ID="Product" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="ProductLabel" runat="server" /></div>
    <div><asp:DropDownList ID="Version" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="VersionLabel" runat="server" /></div>
    <div><asp:DropDownList ID="Platform" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Platformlabel" runat="server" /></div>
    <div><asp:DropDownList ID="Database" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="DatabaseLabel" runat="server" /></div>
    <div><asp:Label ID="ContactInformation" runat="server" /></div>
    <div><asp:Label ID="Categorizationlabel" runat="server" /></div>
    <div><asp:TextBox ID="Summary" runat="server" /></div>
    <div><asp:DropDownList ID="AssignedTo" runat="server" /></div>
    <div><asp:Label ID="AssignedToLabel" runat="server" /></div>
    <div><span class="cap">AssignedToGroup</span> <asp:DropDownList ID="AssignedToGroup" runat="server" AutoPostBack="True" /></div>
    <div><asp:TextBox ID="Submitter" runat="server" /></div>
    <div><asp:Label ID="SubmitterLabel" runat="server" Text="Submitter" /></div>
    <div><asp:Button ID="DeleteIncident" runat="server" Text="DeleteIncident" /></div>
    <div><asp:Button ID="SaveIncident" runat="server" Text="SaveIncident" /></div>
    <div><asp:Label ID="Assign" runat="server" /></div>
    <div><asp:DropDownList ID="ContactID" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="FirstNameLabel" runat="server" /></div>
    <div><asp:TextBox ID="FirstName" runat="server" /></div>
    <div><asp:Label ID="CompanyLabel" runat="server" /></div>
    <div><span class="cap">CompanyDropDownList</span> <asp:DropDownList ID="CompanyDropDownList" runat="server" AutoPostBack="True" /></div>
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
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="LinkButton3" runat="server" Text="LinkButton3" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="ChangeSettings" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:Button ID="Worklogs" runat="server" Text="Worklogs" /></div>
    <div><asp:Button ID="Audit" runat="server" Text="Audit" /></div>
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
    <div><asp:TextBox ID="ProblemID" runat="server" /></div>
    <div><asp:Label ID="ProblemIDLabel" runat="server" Text="Problem ID" /></div>
    <div><asp:Label ID="ProblemLabel" runat="server" /></div>
    <div><asp:Button ID="CreateKnownError" runat="server" Text="CreateKnownError" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:TextBox ID="Sequence" runat="server" /></div>
    <div><asp:Label ID="SequenceLabel" runat="server" /></div>
    <div><asp:LinkButton ID="IncidentConsole" runat="server" Text="IncidentConsole" /></div>
    <div><asp:Button ID="ProblemButton" runat="server" Text="ProblemButton" /></div>
    <div><asp:Button ID="AttachmentsButton" runat="server" Text="AttachmentsButton" /></div>
    <div><asp:Button ID="ImpactedAreasButton" runat="server" Text="ImpactedAreasButton" /></div>
    <div><asp:Button ID="ResolutionButton" runat="server" Text="ResolutionButton" /></div>
    <div><asp:Button ID="FinancesButton" runat="server" Text="FinancesButton" /></div>
    <div><asp:Label ID="BusinessUnitLabel" runat="server" /></div>
    <div><asp:DropDownList ID="BusinessUnit" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="SiteLabel" runat="server" /></div>
    <div><span class="cap">SiteDropDown</span> <asp:DropDownList ID="SiteDropDown" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="OrganizationLabel" runat="server" /></div>
    <div><asp:Label ID="DepartmentLabel" runat="server" /></div>
    <div><asp:DropDownList ID="Organization" runat="server" AutoPostBack="True" /></div>
    <div><asp:DropDownList ID="Department" runat="server" /></div>
    <div><asp:Button ID="ViewBusinessUnit" runat="server" Text="ViewBusinessUnit" /></div>
    <div><asp:Button ID="ViewSite" runat="server" Text="ViewSite" /></div>
    <div><asp:Button ID="ViewOrganization" runat="server" Text="ViewOrganization" /></div>
    <div><asp:Button ID="ViewDepartment" runat="server" Text="ViewDepartment" /></div>
    <div><asp:Button ID="ContactIDLookup" runat="server" Text="ContactIDLookup" /></div>
    <div><asp:Label ID="ProblemDescriptionLabel" runat="server" /></div>
    <div><asp:Label ID="StatusReasonLabel" runat="server" /></div>
    <div><asp:DropDownList ID="StatusReason" runat="server" /></div>
    <div><asp:Label ID="ClassificationLabel" runat="server" /></div>
    <div><asp:Label ID="ImpactLabel" runat="server" /></div>
    <div><asp:DropDownList ID="Impact" runat="server" /></div>
    <div><asp:Label ID="UrgencyLabel" runat="server" /></div>
    <div><asp:DropDownList ID="Urgency" runat="server" /></div>
    <div><asp:Label ID="TargetResolutionDateLabel" runat="server" /></div>
    <div><asp:TextBox ID="TargetResolutionDate" runat="server" /></div>
    <div><asp:Label ID="ProblemDriverLabel" runat="server" Text="Problem Driver" /></div>
    <div><asp:DropDownList ID="ProblemDriver" runat="server" /></div>
    <div><asp:Label ID="ProblemMangerLabel" runat="server" /></div>
    <div><span class="cap">ProblemManager</span> <asp:DropDownList ID="ProblemManager" runat="server" /></div>
    <div><asp:Label ID="ReproducibleLabel" runat="server" /></div>
    <div><span class="cap">NoReproduce</span> <asp:CheckBox ID="NoReproduce" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="TicketLabel" runat="server" /></div>
    <div><asp:TextBox ID="VendorName" runat="server" /></div>
    <div><asp:Label ID="VendorNameLabel" runat="server" /></div>
    <div><asp:TextBox ID="Ticket" runat="server" /></div>
    <div><asp:Label ID="VendorPhoneLabel" runat="server" /></div>
    <div><asp:Label ID="VendorSLALabel" runat="server" /></div>
    <div><asp:Label ID="VendorEmailLabel" runat="server" /></div>
    <div><span class="cap">VendorContact</span> <asp:TextBox ID="VendorContact" runat="server" /></div>
    <div><asp:TextBox ID="VendorPhone" runat="server" /></div>
    <div><asp:DropDownList ID="VendorSLA" runat="server" /></div>
    <div><asp:Label ID="SystemInformationLabel" runat="server" Text="System Information" /></div>
    <div><asp:TextBox ID="VendorEmail" runat="server" /></div>
    <div><asp:Label ID="LastModifiedByLabel" runat="server" Text="Last Modified By" /></div>
    <div><asp:Label ID="CreateDateLabel" runat="server" Text="Create Date" /></div>
    <div><asp:TextBox ID="CreateDate" runat="server" /></div>
    <div><asp:Label ID="AssignedDateLabel" runat="server" /></div>
    <div><asp:TextBox ID="LastModifiedDate" runat="server" /></div>
    <div><asp:TextBox ID="LastModifiedBy" runat="server" /></div>
    <div><asp:Label ID="LastModifiedDateLabel" runat="server" Text="Last Modified Date" /></div>
    <div><asp:TextBox ID="AssignedDate" runat="server" /></div>
    <div><asp:Button ID="StartNewProblem" runat="server" Text="StartNewProblem" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:Label ID="VendorInformationLabel1" runat="server" /></div>
    <div><asp:Label ID="ContactVendorLabel" runat="server" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
    <div><asp:Button ID="RelateIncident" runat="server" Text="RelateIncident" /></div>
    <div><asp:Button ID="ResolveRelatedIncidents" runat="server" Text="ResolveRelatedIncidents" /></div>
    <div><span class="cap">YesReproduce</span> <asp:CheckBox ID="YesReproduce" runat="server" AutoPostBack="True" /></div>
    <div><asp:Button ID="SearchKnownErrors" runat="server" Text="SearchKnownErrors" /></div>
  </form>
</body>
</html>
