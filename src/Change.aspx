<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.Change" %>
<%@ Register TagPrefix="CR" Namespace="CrystalDecisions.Web" Assembly="Biz" %>
<html>
<head>
  <title>Change</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="PriorityLabel" runat="server" Text="Priority" /> <asp:DropDownList ID="Priority" runat="server" /></div>
    <div><asp:Label ID="StatusLabel" runat="server" Text="Status" /> <asp:DropDownList ID="Status" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="ProductLabel" runat="server" Text="Tier 1" /> <asp:DropDownList ID="Product" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="VersionLabel" runat="server" Text="Tier 2" /> <asp:DropDownList ID="Version" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Platformlabel" runat="server" Text="Tier 3" /> <asp:DropDownList ID="Platform" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="DatabaseLabel" runat="server" Text="Tier 4" /> <asp:DropDownList ID="Database" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="DurationLabel" runat="server" Text="Duration" /> <asp:TextBox ID="Duration" runat="server" /></div>
    <div><asp:Label ID="ContactInformation" runat="server" Text="Contact Information" /></div>
    <div><asp:Label ID="SLALabel" runat="server" Text="SLA" /> <asp:DropDownList ID="SLA" runat="server" /></div>
    <div><asp:Label ID="ChangeIDLabel" runat="server" Text="Change Request ID" /> <asp:TextBox ID="ChangeID" runat="server" /></div>
    <div><asp:Label ID="ChangeRequestLabel" runat="server" Text="Change Request" /></div>
    <div><asp:LinkButton ID="LinkButton4" runat="server" Text="LinkButton4" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:Label ID="PlannedDurationLabel" runat="server" Text="Duration" /> <asp:TextBox ID="PlannedDuration" runat="server" /></div>
    <div><asp:Label ID="ActualEndDateLabel" runat="server" Text="End Date" /> <asp:TextBox ID="ActualEndDate" runat="server" /></div>
    <div><asp:Label ID="ActualStartDateLabel" runat="server" Text="Start Date" /> <asp:TextBox ID="ActualStartDate" runat="server" /></div>
    <div><asp:Label ID="AcutalDatesLabel" runat="server" Text="Actual Dates" /></div>
    <div><asp:Label ID="PlannedEndDateLabel" runat="server" Text="End Date" /> <asp:TextBox ID="PlannedEndDate" runat="server" /></div>
    <div><asp:Label ID="PlannedDatesLabel" runat="server" Text="Planned Dates" /></div>
    <div><asp:Label ID="ActualDurationLabel" runat="server" Text="Duration" /> <asp:TextBox ID="ActualDuration" runat="server" /></div>
    <div><asp:Label ID="PlannedStartDateLabel" runat="server" Text="Start Date" /> <asp:TextBox ID="PlannedStartDate" runat="server" /></div>
    <div><span class="cap">Textbox 1</span> <asp:TextBox ID="Textbox1" runat="server" /></div>
    <div><asp:Label ID="Label4" runat="server" /></div>
    <div><asp:Label ID="LastModifiedByLabel" runat="server" Text="Last Modified By" /> <asp:TextBox ID="LastModifiedBy" runat="server" /></div>
    <div><asp:Label ID="LastModifiedDateLabel" runat="server" Text="Last Modified Date" /> <asp:TextBox ID="LastModifiedDate" runat="server" /></div>
    <div><asp:Label ID="ImplementorLabel" runat="server" Text="Implementor" /> <asp:DropDownList ID="Implementor" runat="server" /></div>
    <div><asp:Label ID="ImplementorGroupLabel" runat="server" Text="Implementor Group" /> <asp:DropDownList ID="ImplementorGroup" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="UrgencyLabel" runat="server" Text="Urgency" /> <asp:DropDownList ID="Urgency" runat="server" /></div>
    <div><asp:Label ID="SequenceLabel" runat="server" Text="Sequence" /> <asp:TextBox ID="Sequence" runat="server" /></div>
    <div><asp:LinkButton ID="ChangeConsole" runat="server" Text="Change Console" /></div>
    <div><asp:Button ID="Worklogs" runat="server" Text="Worklogs" /></div>
    <div><asp:Button ID="Audit" runat="server" Text="Audit" /></div>
    <div><asp:Button ID="AttachmentsButton" runat="server" Text="Attachments" /></div>
    <div><asp:Button ID="ImpactedAreas" runat="server" Text="Impacted Areas" /></div>
    <div><asp:Label ID="StatusReasonLabel" runat="server" Text="Status Reason" /> <asp:DropDownList ID="StatusReason" runat="server" /></div>
    <div><asp:Label ID="ApprovalPhaseLabel" runat="server" Text="Approval Phase" /> <asp:DropDownList ID="ApprovalPhase" runat="server" /></div>
    <div><asp:Label ID="ApprovalStatusLabel" runat="server" Text="Approval Status" /> <asp:DropDownList ID="ApprovalStatus" runat="server" /></div>
    <div><asp:Label ID="CreateDateLabel" runat="server" Text="Create Date" /> <asp:TextBox ID="CreateDate" runat="server" /></div>
    <div><asp:Button ID="Finances" runat="server" Text="Finances" /></div>
    <div><asp:Button ID="ViewLN" runat="server" Text="ViewLN" /></div>
    <div><asp:Button ID="ViewFN" runat="server" Text="ViewFN" /></div>
    <div><asp:Button ID="ViewContactid" runat="server" Text="ViewContactid" /></div>
    <div><asp:Button ID="ViewCity" runat="server" Text="ViewCity" /></div>
    <div><asp:Button ID="ViewAdd" runat="server" Text="ViewAdd" /></div>
    <div><asp:Button ID="ViewDept" runat="server" Text="ViewDept" /></div>
    <div><asp:Button ID="ViewOrg" runat="server" Text="ViewOrg" /></div>
    <div><asp:Button ID="ViewSite" runat="server" Text="ViewSite" /></div>
    <div><asp:Button ID="ViewBU" runat="server" Text="ViewBU" /></div>
    <div><asp:Button ID="ViewCompany" runat="server" Text="ViewCompany" /></div>
    <div><asp:Button ID="ViewAssets" runat="server" Text="ViewAssets" /></div>
    <div><asp:Button ID="ViewEmail" runat="server" Text="ViewEmail" /></div>
    <div><asp:Button ID="ViewPhone" runat="server" Text="ViewPhone" /></div>
    <div><asp:LinkButton ID="CreateTask" runat="server" Text="Create Task" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><asp:Label ID="Label2" runat="server" Text="Resolution" /></div>
    <div><span class="cap">Completion Type</span> <asp:TextBox ID="CompletionType" runat="server" /></div>
    <div><asp:LinkButton ID="ShowChangeSchedule" runat="server" Text="Show Change Schedule" /></div>
    <div><asp:Button ID="PrintChange" runat="server" Text="Print Change" /></div>
    <div><CR:CrystalReportViewer ID="CrystalReportViewer1" runat="server" /></div>
    <div><asp:Button ID="Attributes" runat="server" Text="Request Fields" /></div>
    <div><asp:Label ID="Categorizationlabel" runat="server" Text="Categorization" /></div>
    <div><span class="cap">Summary</span> <asp:TextBox ID="Summary" runat="server" /></div>
    <div><asp:Label ID="AssignedToLabel" runat="server" Text="Assigned To" /> <asp:DropDownList ID="AssignedTo" runat="server" /></div>
    <div><asp:Label ID="Assign" runat="server" Text="Assigned To Group" /> <asp:DropDownList ID="AssignedToGroup" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="ContactIDLabel" runat="server" Text="Contact ID" /> <asp:DropDownList ID="ContactID" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="FirstNameLabel" runat="server" Text="First Name" /> <asp:TextBox ID="FirstName" runat="server" /></div>
    <div><asp:Label ID="CompanyLabel" runat="server" Text="Company" /> <asp:DropDownList ID="CompanyDropDownList" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="LastNameLabel" runat="server" Text="Last Name" /> <asp:TextBox ID="LastName" runat="server" /></div>
    <div><asp:Label ID="AddressLabel" runat="server" Text="Address" /> <asp:TextBox ID="Address" runat="server" /></div>
    <div><asp:Label ID="PhoneLabel" runat="server" Text="Phone" /> <asp:TextBox ID="Phone" runat="server" /></div>
    <div><asp:Label ID="CityLabel" runat="server" Text="City" /> <asp:TextBox ID="City" runat="server" /></div>
    <div><asp:Label ID="EMailLabel" runat="server" Text="E-Mail" /> <asp:TextBox ID="EMail" runat="server" /></div>
    <div><asp:Label ID="StateLabel" runat="server" Text="State" /> <asp:DropDownList ID="State" runat="server" /></div>
    <div><asp:Label ID="ZipLabel" runat="server" Text="Zip" /> <asp:TextBox ID="Zip" runat="server" /></div>
    <div><asp:Button ID="YesDeleteChangeButton" runat="server" Text="YesDeleteChangeButton" /></div>
    <div><asp:Button ID="NoDeleteChangeButton" runat="server" Text="NoDeleteChangeButton" /></div>
    <div><asp:Button ID="YesButton" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="NoButton" runat="server" Text="No" /></div>
    <div><asp:Label ID="Assignmentlabel" runat="server" Text="Assignment" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
    <div><span class="cap">Attachments</span> <asp:ListBox ID="Attachments" runat="server" /></div>
    <div><asp:Label ID="AssetsDropDownListLabel" runat="server" Text="Asset" /> <asp:DropDownList ID="AssetDropDownList" runat="server" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="LinkButton3" runat="server" Text="New Change Request" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="My Change Requests" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Label ID="ChangeDescriptionLabel" runat="server" Text="Change Request Description" /></div>
    <div><asp:Label ID="RiskLabel" runat="server" Text="Risk" /> <asp:DropDownList ID="Risk" runat="server" /></div>
    <div><asp:Label ID="ImpactLabel" runat="server" Text="Impact" /> <asp:DropDownList ID="Impact" runat="server" /></div>
    <div><asp:Label ID="ChangeManagerLabel" runat="server" Text="Change Manager" /> <asp:DropDownList ID="ChangeManager" runat="server" /></div>
    <div><asp:Button ID="StartNewChange" runat="server" Text="Clear" /></div>
    <div><asp:Button ID="DeleteChange" runat="server" Text="Delete" /></div>
    <div><asp:Button ID="SaveChange" runat="server" Text="Save" /></div>
    <div><asp:Label ID="CompletionDateLabel" runat="server" Text="Completion Date" /> <asp:TextBox ID="CompletionDate" runat="server" /></div>
    <div><asp:Label ID="ClassificationLabel" runat="server" Text="Classification" /></div>
    <div><asp:Label ID="CompletionLabel" runat="server" Text="Completion Information" /></div>
    <div><asp:Button ID="ChangeButton" runat="server" Text="Change" /></div>
    <div><asp:Button ID="ApprovalsButton" runat="server" Text="Approvals" /></div>
    <div><asp:Button ID="TasksButton" runat="server" Text="Tasks" /></div>
    <div><asp:Label ID="SubmitterLabel" runat="server" Text="Submitter" /> <asp:TextBox ID="Submitter" runat="server" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:Label ID="BusinessUnitLabel" runat="server" Text="Business Unit" /> <asp:DropDownList ID="BusinessUnit" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="SiteLabel" runat="server" Text="Site" /> <asp:DropDownList ID="SiteDropDown" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="OrganizationLabel" runat="server" Text="Organization" /> <asp:DropDownList ID="Organization" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="DepartmentLabel" runat="server" Text="Department" /> <asp:DropDownList ID="Department" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="TypeLabel" runat="server" Text="Type" /> <asp:DropDownList ID="Type" runat="server" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
  </form>
</body>
</html>
