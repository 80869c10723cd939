<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.KnownError" %>
<%@ Register TagPrefix="CR" Namespace="CrystalDecisions.Web" Assembly="Biz" %>
<html>
<head>
  <title>KnownError</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="SummaryLabel" runat="server" Text="Summary" /></div>
    <div><asp:DropDownList ID="Priority" runat="server" /></div>
    <div><asp:Label ID="PriorityLabel" runat="server" /></div>
    <div><asp:DropDownList ID="Status" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="StatusLabel" runat="server" /></div>
    <div><asp:Label ID="StartDateLabel" runat="server" Text="Start Date" /></div>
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
    <div><asp:Label ID="Categorizationlabel" runat="server" /></div>
    <div><asp:TextBox ID="Summary" runat="server" /></div>
    <div><asp:DropDownList ID="AssignedTo" runat="server" /></div>
    <div><asp:Label ID="AssignedToLabel" runat="server" /></div>
    <div><span class="cap">AssignedToGroup</span> <asp:DropDownList ID="AssignedToGroup" runat="server" AutoPostBack="True" /></div>
    <div><asp:TextBox ID="Submitter" runat="server" /></div>
    <div><asp:Label ID="SubmitterLabel" runat="server" Text="Submitter" /></div>
    <div><asp:Button ID="DeleteIncident" runat="server" Text="DeleteIncident" /></div>
    <div><asp:Button ID="StartNewIncident" runat="server" Text="StartNewIncident" /></div>
    <div><asp:Button ID="SaveIncident" runat="server" Text="SaveIncident" /></div>
    <div><asp:Label ID="Assign" runat="server" /></div>
    <div><asp:Label ID="CompanyLabel" runat="server" /></div>
    <div><span class="cap">CompanyDropDownList</span> <asp:DropDownList ID="CompanyDropDownList" runat="server" AutoPostBack="True" /></div>
    <div><asp:Button ID="YesDeleteIncidentButton" runat="server" Text="YesDeleteIncidentButton" /></div>
    <div><asp:Button ID="NoDeleteIncidentButton" runat="server" Text="NoDeleteIncidentButton" /></div>
    <div><asp:Button ID="YesButton" runat="server" Text="YesButton" /></div>
    <div><asp:Button ID="NoButton" runat="server" Text="NoButton" /></div>
    <div><asp:Label ID="Assignmentlabel" runat="server" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="SearchButton" /></div>
    <div><span class="cap">Attachments</span> <asp:ListBox ID="Attachments" runat="server" /></div>
    <div><asp:TextBox ID="StartDate" runat="server" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="LinkButton3" runat="server" Text="LinkButton3" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="ChangeSettings" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:Button ID="Worklogs" runat="server" Text="Worklogs" /></div>
    <div><asp:Button ID="Attach" runat="server" Text="Attach" /></div>
    <div><asp:Button ID="Audit" runat="server" Text="Audit" /></div>
    <div><asp:Button ID="CompanyLookup" runat="server" Text="CompanyLookup" /></div>
    <div><asp:LinkButton ID="Knowledgebase" runat="server" Text="Knowledgebase" /></div>
    <div><asp:Button ID="PrintIncident" runat="server" Text="PrintIncident" /></div>
    <div><CR:CrystalReportViewer ID="CrystalReportViewer1" runat="server" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:Button ID="CreateKB" runat="server" Text="CreateKB" /></div>
    <div><asp:TextBox ID="KnownErrorID" runat="server" /></div>
    <div><asp:Label ID="KnownErrorIDLabel" runat="server" Text="Known Error ID" /></div>
    <div><asp:Label ID="KnownErrorLabel" runat="server" Text="Known Error" /></div>
    <div><asp:TextBox ID="KnownErrorDBID" runat="server" /></div>
    <div><asp:Label ID="KnownErrorDBIDLabel" runat="server" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:LinkButton ID="IncidentConsole" runat="server" Text="IncidentConsole" /></div>
    <div><asp:Button ID="KnownErrorButton" runat="server" Text="KnownErrorButton" /></div>
    <div><asp:Button ID="ResolutionButton" runat="server" Text="ResolutionButton" /></div>
    <div><asp:Label ID="GeneralInformation" runat="server" /></div>
    <div><asp:Label ID="StatusReasonLabel" runat="server" /></div>
    <div><asp:DropDownList ID="StatusReason" runat="server" /></div>
    <div><asp:Label ID="ImpactLabel" runat="server" /></div>
    <div><asp:DropDownList ID="Impact" runat="server" /></div>
    <div><asp:Label ID="UrgencyLabel" runat="server" /></div>
    <div><asp:DropDownList ID="Urgency" runat="server" /></div>
    <div><asp:Label ID="CategoryLabel" runat="server" /></div>
    <div><asp:DropDownList ID="Category" runat="server" /></div>
    <div><asp:Label ID="ViewAccessLabel" runat="server" /></div>
    <div><asp:Label ID="VendorInformationLabel1" runat="server" /></div>
    <div><asp:TextBox ID="AssignedDate" runat="server" /></div>
    <div><asp:Label ID="VendorNameLabel" runat="server" /></div>
    <div><asp:TextBox ID="VendorName" runat="server" /></div>
    <div><asp:Label ID="SystemInformationLabel" runat="server" Text="System Information" /></div>
    <div><asp:Label ID="TicketLabel" runat="server" /></div>
    <div><asp:TextBox ID="Ticket" runat="server" /></div>
    <div><asp:Label ID="VendorContactLabel" runat="server" /></div>
    <div><asp:TextBox ID="VendorContact" runat="server" /></div>
    <div><asp:Label ID="VendorEmailLabel" runat="server" /></div>
    <div><asp:TextBox ID="VendorEmail" runat="server" /></div>
    <div><asp:Label ID="VendorPhoneLabel" runat="server" /></div>
    <div><asp:TextBox ID="VendorPhone" runat="server" /></div>
    <div><asp:Label ID="LastModifiedDateLabel" runat="server" Text="Last Modified Date" /></div>
    <div><asp:TextBox ID="LastModifiedDate" runat="server" /></div>
    <div><asp:Label ID="LastModifiedByLabel" runat="server" Text="Last Modified By" /></div>
    <div><asp:TextBox ID="LastModifiedBy" runat="server" /></div>
    <div><asp:Label ID="VendorSLALabel" runat="server" /></div>
    <div><asp:DropDownList ID="VendorSLA" runat="server" /></div>
    <div><asp:Label ID="DBIDLabel" runat="server" Text="DBID" /></div>
    <div><asp:Label ID="ManagerLabel" runat="server" /></div>
    <div><asp:DropDownList ID="Manager" runat="server" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:Literal ID="Literal1" runat="server" /></div>
    <div><asp:Label ID="ClassificationLabel" runat="server" /></div>
    <div><asp:Label ID="AssignedDateLabel" runat="server" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
    <div><asp:DropDownList ID="ViewAccess" runat="server" /></div>
  </form>
</body>
</html>
