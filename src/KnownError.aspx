<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.KnownError" %>
<%@ Register TagPrefix="CR" Namespace="CrystalDecisions.Web" Assembly="Biz" %>
<html>
<head>
  <title>KnownError</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="PriorityLabel" runat="server" Text="Priority" /> <asp:DropDownList ID="Priority" runat="server" /></div>
    <div><asp:Label ID="StatusLabel" runat="server" Text="Status" /> <asp:DropDownList ID="Status" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="SLALabel" runat="server" Text="SLA" /> <asp:DropDownList ID="SLA" runat="server" /></div>
    <div><asp:Label ID="ProductLabel" runat="server" Text="Tier 1" /> <asp:DropDownList ID="Product" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="VersionLabel" runat="server" Text="Tier 2" /> <asp:DropDownList ID="Version" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Platformlabel" runat="server" Text="Tier 3" /> <asp:DropDownList ID="Platform" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="DatabaseLabel" runat="server" Text="Tier 4" /> <asp:DropDownList ID="Database" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Categorizationlabel" runat="server" Text="Categorization" /></div>
    <div><asp:Label ID="SummaryLabel" runat="server" Text="Summary" /> <asp:TextBox ID="Summary" runat="server" /></div>
    <div><asp:Label ID="AssignedToLabel" runat="server" Text="Assigned To" /> <asp:DropDownList ID="AssignedTo" runat="server" /></div>
    <div><asp:Label ID="Assign" runat="server" Text="Group" /> <asp:DropDownList ID="AssignedToGroup" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="SubmitterLabel" runat="server" Text="Submitter" /> <asp:TextBox ID="Submitter" runat="server" /></div>
    <div><asp:Button ID="DeleteIncident" runat="server" Text="Delete" /></div>
    <div><asp:Button ID="StartNewIncident" runat="server" Text="Clear" /></div>
    <div><asp:Button ID="SaveIncident" runat="server" Text="Save" /></div>
    <div><asp:Label ID="CompanyLabel" runat="server" Text="Company" /> <asp:DropDownList ID="CompanyDropDownList" runat="server" AutoPostBack="True" /></div>
    <div><asp:Button ID="YesDeleteIncidentButton" runat="server" Text="YesDeleteIncidentButton" /></div>
    <div><asp:Button ID="NoDeleteIncidentButton" runat="server" Text="NoDeleteIncidentButton" /></div>
    <div><asp:Button ID="YesButton" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="NoButton" runat="server" Text="No" /></div>
    <div><asp:Label ID="Assignmentlabel" runat="server" Text="Assignment" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
    <div><span class="cap">Attachments</span> <asp:ListBox ID="Attachments" runat="server" /></div>
    <div><asp:Label ID="StartDateLabel" runat="server" Text="Start Date" /> <asp:TextBox ID="StartDate" runat="server" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="LinkButton3" runat="server" Text="Create Known Error" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="My Open Incidents" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="Worklogs" runat="server" Text="Worklogs" /></div>
    <div><asp:Button ID="Attach" runat="server" Text="Attachments" /></div>
    <div><asp:Button ID="Audit" runat="server" Text="Audit" /></div>
    <div><asp:Button ID="CompanyLookup" runat="server" Text="CompanyLookup" /></div>
    <div><asp:LinkButton ID="Knowledgebase" runat="server" Text="Search Knowledgebase" /></div>
    <div><asp:Button ID="PrintIncident" runat="server" Text="Print Known Error" /></div>
    <div><CR:CrystalReportViewer ID="CrystalReportViewer1" runat="server" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:Button ID="CreateKB" runat="server" Text="Create Knowledge" /></div>
    <div><asp:Label ID="KnownErrorIDLabel" runat="server" Text="Known Error ID" /> <asp:TextBox ID="KnownErrorID" runat="server" /></div>
    <div><asp:Label ID="KnownErrorLabel" runat="server" Text="Known Error" /></div>
    <div><asp:Label ID="DBIDLabel" runat="server" Text="DBID" /> <asp:TextBox ID="KnownErrorDBID" runat="server" /></div>
    <div><asp:Label ID="KnownErrorDBIDLabel" runat="server" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:LinkButton ID="IncidentConsole" runat="server" Text="Incident Console" /></div>
    <div><asp:Button ID="KnownErrorButton" runat="server" Text="Known Error" /></div>
    <div><asp:Button ID="ResolutionButton" runat="server" Text="Resolution" /></div>
    <div><asp:Label ID="GeneralInformation" runat="server" Text="General Information" /></div>
    <div><asp:Label ID="StatusReasonLabel" runat="server" Text="Status Reason" /> <asp:DropDownList ID="StatusReason" runat="server" /></div>
    <div><asp:Label ID="ImpactLabel" runat="server" Text="Impact" /> <asp:DropDownList ID="Impact" runat="server" /></div>
    <div><asp:Label ID="UrgencyLabel" runat="server" Text="Urgency" /> <asp:DropDownList ID="Urgency" runat="server" /></div>
    <div><asp:Label ID="CategoryLabel" runat="server" Text="Category" /> <asp:DropDownList ID="Category" runat="server" /></div>
    <div><asp:Label ID="VendorInformationLabel1" runat="server" Text="Vendor Information" /></div>
    <div><asp:Label ID="AssignedDateLabel" runat="server" Text="Assigned Date" /> <asp:TextBox ID="AssignedDate" runat="server" /></div>
    <div><asp:Label ID="VendorNameLabel" runat="server" Text="Vendor Name" /> <asp:TextBox ID="VendorName" runat="server" /></div>
    <div><asp:Label ID="SystemInformationLabel" runat="server" Text="System Information" /></div>
    <div><asp:Label ID="TicketLabel" runat="server" Text="Ticket" /> <asp:TextBox ID="Ticket" runat="server" /></div>
    <div><asp:Label ID="VendorContactLabel" runat="server" Text="Vendor Contact" /> <asp:TextBox ID="VendorContact" runat="server" /></div>
    <div><asp:Label ID="VendorEmailLabel" runat="server" Text="Vendor E-mail" /> <asp:TextBox ID="VendorEmail" runat="server" /></div>
    <div><asp:Label ID="VendorPhoneLabel" runat="server" Text="Vendor Phone" /> <asp:TextBox ID="VendorPhone" runat="server" /></div>
    <div><asp:Label ID="LastModifiedDateLabel" runat="server" Text="Last Modified Date" /> <asp:TextBox ID="LastModifiedDate" runat="server" /></div>
    <div><asp:Label ID="LastModifiedByLabel" runat="server" Text="Last Modified By" /> <asp:TextBox ID="LastModifiedBy" runat="server" /></div>
    <div><asp:Label ID="VendorSLALabel" runat="server" Text="Vendor SLA" /> <asp:DropDownList ID="VendorSLA" runat="server" /></div>
    <div><asp:Label ID="ManagerLabel" runat="server" Text="Manager" /> <asp:DropDownList ID="Manager" runat="server" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:Literal ID="Literal1" runat="server" /></div>
    <div><asp:Label ID="ClassificationLabel" runat="server" Text="Classification" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><asp:Label ID="ViewAccessLabel" runat="server" Text="View Access" /> <asp:DropDownList ID="ViewAccess" runat="server" /></div>
  </form>
</body>
</html>
