<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.ServiceRequest" %>
<%@ Register TagPrefix="CR" Namespace="CrystalDecisions.Web" Assembly="Biz" %>
<html>
<head>
  <title>ServiceRequest</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="SummaryLabel" runat="server" /></div>
    <div><asp:TextBox ID="IncidentID" runat="server" /></div>
    <div><asp:Label ID="IncidentIDLabel" runat="server" Text="Incident ID" /></div>
    <div><asp:DropDownList ID="Priority" runat="server" /></div>
    <div><asp:Label ID="PriorityLabel" runat="server" /></div>
    <div><asp:DropDownList ID="Status" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="StatusLabel" runat="server" /></div>
    <div><asp:Label ID="StartDateLabel" runat="server" /></div>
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
    <div><asp:Label ID="ResolutionLabel" runat="server" /></div>
    <div><asp:TextBox ID="ResolutionDate" runat="server" /></div>
    <div><asp:DropDownList ID="CauseType" runat="server" /></div>
    <div><asp:Label ID="ResolutionDateLabel" runat="server" /></div>
    <div><asp:Label ID="CauseTypeLabel" runat="server" Text="Cause Type" /></div>
    <div><asp:TextBox ID="Duration" runat="server" /></div>
    <div><asp:Label ID="ContactInformation" runat="server" /></div>
    <div><asp:Label ID="IncidentDescriptionLabel" runat="server" /></div>
    <div><asp:Label ID="Categorizationlabel" runat="server" /></div>
    <div><asp:TextBox ID="Summary" runat="server" /></div>
    <div><asp:TextBox ID="Resolution" runat="server" /></div>
    <div><asp:DropDownList ID="AssignedTo" runat="server" /></div>
    <div><asp:Label ID="AssignedToLabel" runat="server" /></div>
    <div><span class="cap">AssignedToGroup</span> <asp:DropDownList ID="AssignedToGroup" runat="server" AutoPostBack="True" /></div>
    <div><asp:TextBox ID="Submitter" runat="server" /></div>
    <div><asp:Label ID="SubmitterLabel" runat="server" Text="Submitter" /></div>
    <div><asp:Button ID="DeleteIncident" runat="server" Text="DeleteIncident" /></div>
    <div><asp:Button ID="StartNewIncident" runat="server" Text="StartNewIncident" /></div>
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
    <div><asp:Label ID="ResolutionLabel1" runat="server" /></div>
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
    <div><asp:TextBox ID="StartDate" runat="server" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="LinkButton3" runat="server" Text="LinkButton3" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="ChangeSettings" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:LinkButton ID="StartPreDefined" runat="server" Text="StartPreDefined" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:Label ID="IncidentLabel" runat="server" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:Button ID="Worklogs" runat="server" Text="Worklogs" /></div>
    <div><asp:Button ID="Attach" runat="server" Text="Attach" /></div>
    <div><asp:Button ID="PrintIncident" runat="server" Text="PrintIncident" /></div>
    <div><CR:CrystalReportViewer ID="CrystalReportViewer1" runat="server" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:ImageButton ID="KnowledgeImage" runat="server" AlternateText="KnowledgeImage" /></div>
    <div><asp:Button ID="Button1" runat="server" Text="Button1" /></div>
    <div><asp:ImageButton ID="SearchSimilarImageButton1" runat="server" AlternateText="SearchSimilarImageButton1" /></div>
    <div><asp:Button ID="SearchSimilarProblems" runat="server" Text="SearchSimilarProblems" /></div>
    <div><asp:TextBox ID="StatusReason" runat="server" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" DataKeyField="AttributeID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Button ID="NextButton" runat="server" Text="NextButton" /></div>
    <div><asp:TextBox ID="RequestField" runat="server" /></div>
    <div><asp:TextBox ID="RequestFieldValue" runat="server" /></div>
    <div><asp:Label ID="RequestFieldLabel" runat="server" Text="Request Field" /></div>
    <div><asp:Label ID="RequestFieldValueLabel" runat="server" /></div>
    <div><asp:Button ID="PreviousButton" runat="server" Text="PreviousButton" /></div>
    <div><asp:Label ID="RequestFieldHeaderLabel" runat="server" /></div>
    <div><asp:Button ID="AddNewSetOfRequestFields" runat="server" Text="AddNewSetOfRequestFields" /></div>
    <div><asp:Button ID="CopyToNew" runat="server" Text="CopyToNew" /></div>
    <div><asp:Button ID="FinishRequest" runat="server" Text="FinishRequest" /></div>
    <div><asp:Button ID="SaveAttributeButton" runat="server" Text="SaveAttributeButton" /></div>
    <div><asp:Label ID="StatusReasonLabel" runat="server" Text="Status Reason" /></div>
    <div><asp:Label ID="RequestFieldDescriptionLabel" runat="server" /></div>
    <div><asp:LinkButton ID="SubmitSurvey" runat="server" Text="SubmitSurvey" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
    <div><asp:TextBox ID="LDAPSite" runat="server" /></div>
    <div><asp:Label ID="LDAPSiteLabel" runat="server" Text="LDAP Site" /></div>
    <div><asp:TextBox ID="LDAPDepartment" runat="server" /></div>
    <div><asp:Label ID="LDAPDepartmentLabel" runat="server" Text="LDAP Department" /></div>
    <div><asp:Label ID="DurationLabel" runat="server" Text="Duration" /></div>
    <div><asp:RadioButtonList ID="RequestType" runat="server" AutoPostBack="True" RepeatDirection="Horizontal"><asp:ListItem Value="Incident" Selected="True">Incident Request</asp:ListItem><asp:ListItem Value="Change">Change Request</asp:ListItem><asp:ListItem Value="Requisition">Requisition Request</asp:ListItem></asp:RadioButtonList></div>
    <div><asp:TextBox ID="BusinessUnit" runat="server" /></div>
    <div><asp:Label ID="BusinessUnitLabel" runat="server" Text="Business Unit" /></div>
    <div><asp:TextBox ID="Organization" runat="server" /></div>
    <div><asp:Label ID="OrganizationLabel" runat="server" Text="Organization" /></div>
    <div><asp:Label ID="RequestTypeLabel" runat="server" /></div>
  </form>
</body>
</html>
