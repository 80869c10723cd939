<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.ServiceRequest" %>
<%@ Register TagPrefix="CR" Namespace="CrystalDecisions.Web" Assembly="Biz" %>
<html>
<head>
  <title>ServiceRequest</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="IncidentIDLabel" runat="server" Text="Incident ID" /> <asp:TextBox ID="IncidentID" runat="server" /></div>
    <div><asp:Label ID="PriorityLabel" runat="server" Text="Priority" /> <asp:DropDownList ID="Priority" runat="server" /></div>
    <div><asp:Label ID="StatusLabel" runat="server" Text="Status" /> <asp:DropDownList ID="Status" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="StartDateLabel" runat="server" /></div>
    <div><asp:Label ID="SLALabel" runat="server" Text="SLA" /> <asp:DropDownList ID="SLA" runat="server" /></div>
    <div><asp:Label ID="ProductLabel" runat="server" Text="Tier 1" /> <asp:DropDownList ID="Product" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="VersionLabel" runat="server" Text="Tier 2" /> <asp:DropDownList ID="Version" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Platformlabel" runat="server" Text="Tier 3" /> <asp:DropDownList ID="Platform" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="DatabaseLabel" runat="server" Text="Tier 4" /> <asp:DropDownList ID="Database" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="ResolutionDateLabel" runat="server" Text="Resolution Date" /> <asp:TextBox ID="ResolutionDate" runat="server" /></div>
    <div><asp:Label ID="CauseTypeLabel" runat="server" Text="Cause Type" /> <asp:DropDownList ID="CauseType" runat="server" /></div>
    <div><asp:Label ID="DurationLabel" runat="server" Text="Duration" /> <asp:TextBox ID="Duration" runat="server" /></div>
    <div><asp:Label ID="ContactInformation" runat="server" Text="Contact Information" /></div>
    <div><asp:Label ID="IncidentDescriptionLabel" runat="server" Text="Incident Description" /></div>
    <div><asp:Label ID="Categorizationlabel" runat="server" Text="Categorization" /></div>
    <div><asp:Label ID="SummaryLabel" runat="server" Text="Summary" /> <asp:TextBox ID="Summary" runat="server" /></div>
    <div><asp:Label ID="ResolutionLabel" runat="server" Text="Resolution" /> <asp:TextBox ID="Resolution" runat="server" /></div>
    <div><asp:Label ID="AssignedToLabel" runat="server" Text="Assigned To" /> <asp:DropDownList ID="AssignedTo" runat="server" /></div>
    <div><asp:Label ID="Assign" runat="server" Text="Group" /> <asp:DropDownList ID="AssignedToGroup" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="SubmitterLabel" runat="server" Text="Submitter" /> <asp:TextBox ID="Submitter" runat="server" /></div>
    <div><asp:Button ID="DeleteIncident" runat="server" Text="DeleteIncident" /></div>
    <div><asp:Button ID="StartNewIncident" runat="server" Text="Clear Incident" /></div>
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
    <div><asp:Label ID="ResolutionLabel1" runat="server" /></div>
    <div><asp:Button ID="YesDeleteIncidentButton" runat="server" Text="YesDeleteIncidentButton" /></div>
    <div><asp:Button ID="NoDeleteIncidentButton" runat="server" Text="NoDeleteIncidentButton" /></div>
    <div><asp:Button ID="YesButton" runat="server" Text="YesButton" /></div>
    <div><asp:Button ID="NoButton" runat="server" Text="NoButton" /></div>
    <div><asp:Label ID="Assignmentlabel" runat="server" Text="Assignment" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
    <div><span class="cap">Attachments</span> <asp:ListBox ID="Attachments" runat="server" /></div>
    <div><asp:Label ID="AssetsDropDownListLabel" runat="server" Text="Assets" /> <asp:DropDownList ID="AssetDropDownList" runat="server" /></div>
    <div><asp:Button ID="IncidentButton" runat="server" Text="Incident" /></div>
    <div><span class="cap">Start Date</span> <asp:TextBox ID="StartDate" runat="server" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="LinkButton3" runat="server" Text="Start New Request" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:LinkButton ID="StartPreDefined" runat="server" Text="Start a Common Request" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:Label ID="IncidentLabel" runat="server" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="Worklogs" runat="server" Text="Worklogs" /></div>
    <div><asp:Button ID="Attach" runat="server" Text="Attachments" /></div>
    <div><asp:Button ID="PrintIncident" runat="server" Text="Print Incident" /></div>
    <div><CR:CrystalReportViewer ID="CrystalReportViewer1" runat="server" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:ImageButton ID="KnowledgeImage" runat="server" AlternateText="KnowledgeImage" /></div>
    <div><asp:Button ID="Button1" runat="server" Text="Try the Knowledgebase" /></div>
    <div><asp:ImageButton ID="SearchSimilarImageButton1" runat="server" AlternateText="SearchSimilarImageButton1" /></div>
    <div><asp:Button ID="SearchSimilarProblems" runat="server" Text="SearchSimilarProblems" /></div>
    <div><asp:Label ID="StatusReasonLabel" runat="server" Text="Status Reason" /> <asp:TextBox ID="StatusReason" runat="server" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" DataKeyField="AttributeID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Button ID="NextButton" runat="server" Text="Save and Next &gt;&gt;" /></div>
    <div><asp:Label ID="RequestFieldLabel" runat="server" Text="Request Field" /> <asp:TextBox ID="RequestField" runat="server" /></div>
    <div><asp:Label ID="RequestFieldValueLabel" runat="server" Text="Please enter the value..." /> <asp:TextBox ID="RequestFieldValue" runat="server" /></div>
    <div><asp:Button ID="PreviousButton" runat="server" Text="&lt;&lt; Save &amp; Previous" /></div>
    <div><asp:Label ID="RequestFieldHeaderLabel" runat="server" Text="Request Field" /></div>
    <div><asp:Button ID="AddNewSetOfRequestFields" runat="server" Text="Add Request Field Set" /></div>
    <div><asp:Button ID="CopyToNew" runat="server" Text="Copy to New" /></div>
    <div><asp:Button ID="FinishRequest" runat="server" Text="Finish" /></div>
    <div><asp:Button ID="SaveAttributeButton" runat="server" Text="Save" /></div>
    <div><asp:Label ID="RequestFieldDescriptionLabel" runat="server" Text="Request Field" /></div>
    <div><asp:LinkButton ID="SubmitSurvey" runat="server" Text="Submit a Survey" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><asp:Label ID="LDAPSiteLabel" runat="server" Text="LDAP Site" /> <asp:TextBox ID="LDAPSite" runat="server" /></div>
    <div><asp:Label ID="LDAPDepartmentLabel" runat="server" Text="LDAP Department" /> <asp:TextBox ID="LDAPDepartment" runat="server" /></div>
    <div><asp:Label ID="RequestTypeLabel" runat="server" Text="Request Type" /> <asp:RadioButtonList ID="RequestType" runat="server" AutoPostBack="True" RepeatDirection="Horizontal"><asp:ListItem Value="Incident" Selected="True">Incident Request</asp:ListItem><asp:ListItem Value="Change">Change Request</asp:ListItem><asp:ListItem Value="Requisition">Requisition Request</asp:ListItem></asp:RadioButtonList></div>
    <div><asp:Label ID="BusinessUnitLabel" runat="server" Text="Business Unit" /> <asp:TextBox ID="BusinessUnit" runat="server" /></div>
    <div><asp:Label ID="OrganizationLabel" runat="server" Text="Organization" /> <asp:TextBox ID="Organization" runat="server" /></div>
  </form>
</body>
</html>
