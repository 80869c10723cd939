<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.Task" %>
<html>
<head>
  <title>Task</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="PriorityLabel" runat="server" Text="Priority" /> <asp:DropDownList ID="Priority" runat="server" /></div>
    <div><asp:Label ID="TaskStatusLabel" runat="server" Text="Status" /> <asp:DropDownList ID="Status" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="ProductLabel" runat="server" Text="Tier 1" /> <asp:DropDownList ID="Product" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="VersionLabel" runat="server" Text="Tier 2" /> <asp:DropDownList ID="Version" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Platformlabel" runat="server" Text="Tier 3" /> <asp:DropDownList ID="Platform" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="DatabaseLabel" runat="server" Text="Tier 4" /> <asp:DropDownList ID="Database" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="DurationLabel" runat="server" Text="Duration" /> <asp:TextBox ID="Duration" runat="server" /></div>
    <div><asp:Label ID="ContactInformation" runat="server" Text="Contact Information" /></div>
    <div><asp:Label ID="Categorizationlabel" runat="server" Text="Categorization" /></div>
    <div><asp:Label ID="SummaryLabel" runat="server" Text="Summary" /> <asp:TextBox ID="Summary" runat="server" /></div>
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
    <div><asp:Button ID="YesDeleteIncidentButton" runat="server" Text="YesDeleteIncidentButton" /></div>
    <div><asp:Button ID="NoDeleteIncidentButton" runat="server" Text="NoDeleteIncidentButton" /></div>
    <div><asp:Label ID="Assignmentlabel" runat="server" Text="Assignment" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
    <div><span class="cap">Attachments</span> <asp:ListBox ID="Attachments" runat="server" /></div>
    <div><asp:Label ID="AssetsDropDownListLabel" runat="server" Text="Asset" /> <asp:DropDownList ID="AssetDropDownList" runat="server" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="LinkButton3" runat="server" Text="New Change Request" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Label ID="ChangeDescriptionLabel" runat="server" Text="Change Request Description" /></div>
    <div><asp:Label ID="RiskLabel" runat="server" Text="Risk" /> <asp:DropDownList ID="Risk" runat="server" /></div>
    <div><asp:Label ID="ImpactLabel" runat="server" Text="Impact" /> <asp:DropDownList ID="Impact" runat="server" /></div>
    <div><asp:Label ID="CompletionDateLabel" runat="server" Text="Completion Date" /> <asp:TextBox ID="CompletionDate" runat="server" /></div>
    <div><asp:Label ID="CompletionTypeLabel" runat="server" Text="Completion Type" /> <asp:DropDownList ID="CompletionType" runat="server" /></div>
    <div><asp:Label ID="ClassificationLabel" runat="server" Text="Classification" /></div>
    <div><asp:Label ID="CompletionLabel" runat="server" Text="Completion Information" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><span class="cap">DBID</span> <asp:TextBox ID="DBID" runat="server" /></div>
    <div><asp:Label ID="TaskIDLabel" runat="server" Text="Task ID" /></div>
    <div><asp:Button ID="StartNewTask" runat="server" Text="Clear" /></div>
    <div><asp:Label ID="TaskLabel" runat="server" Text="Task" /></div>
    <div><asp:Label ID="ImplementorGroupLabel" runat="server" Text="Implementor Group" /> <asp:DropDownList ID="ImplementorGroup" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="ImplementorLabel" runat="server" Text="Implementor" /> <asp:DropDownList ID="Implementor" runat="server" /></div>
    <div><asp:Label ID="ImplementorManagerLabel" runat="server" Text="Implementor Manager" /> <asp:DropDownList ID="ImplementorManager" runat="server" /></div>
    <div><asp:Button ID="SaveTask" runat="server" Text="Save" /></div>
    <div><asp:Label ID="CurrentTasklabel" runat="server" Text="Task ID" /></div>
    <div><asp:Button ID="YesDeleteTaskButton" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="NoDeleteTaskButton" runat="server" Text="No" /></div>
    <div><asp:Button ID="DeleteTask" runat="server" Text="Delete" /></div>
    <div><asp:LinkButton ID="ChangeConsole" runat="server" Text="Change Console" /></div>
    <div><asp:Button ID="TaskButton" runat="server" Text="Task" /></div>
    <div><asp:Button ID="Audit" runat="server" Text="Audit" /></div>
    <div><asp:Button ID="ChangeButton" runat="server" Text="Change" /></div>
    <div><asp:Button ID="Worklog" runat="server" Text="Worklogs" /></div>
    <div><asp:Button ID="AttachmentsButton" runat="server" Text="Attachments" /></div>
    <div><asp:Label ID="SystemInformationLabel" runat="server" Text="System Information" /></div>
    <div><asp:Label ID="CreateDateLabel" runat="server" Text="Create Date" /> <asp:TextBox ID="CreateDate" runat="server" /></div>
    <div><asp:Label ID="SubmitterLabel" runat="server" Text="Submitter" /> <asp:TextBox ID="Submitter" runat="server" /></div>
    <div><asp:Label ID="LastModifiedDateLabel" runat="server" Text="Last Modified Date" /> <asp:TextBox ID="LastModifiedDate" runat="server" /></div>
    <div><asp:Label ID="LastModifiedByLabel" runat="server" Text="Last Modified By" /> <asp:TextBox ID="LastModifiedBy" runat="server" /></div>
    <div><asp:Label ID="BusinessUnitLabel" runat="server" Text="Business Unit" /> <asp:DropDownList ID="BusinessUnit" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="SiteLabel" runat="server" Text="Site" /> <asp:DropDownList ID="TaskSite" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="DepartmentLabel" runat="server" Text="Department" /> <asp:DropDownList ID="Department" runat="server" /></div>
    <div><asp:Label ID="OrganizationLabel" runat="server" Text="Organization" /> <asp:DropDownList ID="Organization" runat="server" AutoPostBack="True" /></div>
    <div><asp:Button ID="Button2" runat="server" Text="Button2" /></div>
    <div><asp:Button ID="Button3" runat="server" Text="Button3" /></div>
    <div><asp:Button ID="Button4" runat="server" Text="Button4" /></div>
    <div><asp:Button ID="Button5" runat="server" Text="Button5" /></div>
    <div><asp:Button ID="Button6" runat="server" Text="Button6" /></div>
    <div><asp:Button ID="Button7" runat="server" Text="Button7" /></div>
    <div><asp:Button ID="Button8" runat="server" Text="Button8" /></div>
    <div><asp:Button ID="Button9" runat="server" Text="Button9" /></div>
    <div><asp:Button ID="Button10" runat="server" Text="Button10" /></div>
    <div><asp:Button ID="Button11" runat="server" Text="Button11" /></div>
    <div><asp:Button ID="Button12" runat="server" Text="Button12" /></div>
    <div><asp:Button ID="Button13" runat="server" Text="Button13" /></div>
    <div><asp:Button ID="Button14" runat="server" Text="Button14" /></div>
    <div><asp:LinkButton ID="TaskRequests" runat="server" Text="My Task Requests" /></div>
    <div><asp:Label ID="SequenceLabel" runat="server" Text="Sequence" /> <asp:TextBox ID="Sequence" runat="server" /></div>
    <div><asp:Label ID="StartDateLabel" runat="server" Text="Start Date" /> <asp:TextBox ID="StartDate" runat="server" /></div>
    <div><asp:Label ID="ChangeRequestIDLabel" runat="server" Text="Change Request ID" /> <asp:DropDownList ID="ChangeRequestID" runat="server" /></div>
    <div><asp:Label ID="StatusReasonLabel" runat="server" Text="Status Reason" /> <asp:DropDownList ID="StatusReason" runat="server" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:Label ID="SLALabel" runat="server" Text="SLA" /> <asp:DropDownList ID="SLA" runat="server" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
  </form>
</body>
</html>
