<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.IncidentImpactedAreas" %>
<html>
<head>
  <title>IncidentImpactedAreas</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Button ID="YesDeleteIncidentButton" runat="server" Text="YesDeleteIncidentButton" /></div>
    <div><asp:Button ID="NoDeleteIncidentButton" runat="server" Text="NoDeleteIncidentButton" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
    <div><span class="cap">Attachments</span> <asp:ListBox ID="Attachments" runat="server" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" DataKeyField="C1" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:LinkButton ID="ProblemConsole" runat="server" Text="ProblemConsole" /></div>
    <div><asp:Button ID="ImpactedAreas" runat="server" Text="Impacted Areas" /></div>
    <div><asp:Button ID="Worklogs" runat="server" Text="Worklogs" /></div>
    <div><asp:Button ID="AttachmentsButton" runat="server" Text="Attachments" /></div>
    <div><asp:Button ID="Audit" runat="server" Text="Audit" /></div>
    <div><asp:Label ID="ImpactedAreasLabel" runat="server" /></div>
    <div><asp:Label ID="IdentificationLabel" runat="server" Text="Identification" /></div>
    <div><asp:Label ID="Label9" runat="server" /></div>
    <div><asp:Label ID="CompanyLabel" runat="server" Text="Company" /> <asp:DropDownList ID="Company" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="SiteLabel" runat="server" Text="Site" /> <asp:DropDownList ID="ImpactedAreaSite" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="StatusLabel" runat="server" Text="Status" /> <asp:DropDownList ID="Status" runat="server" /></div>
    <div><asp:Label ID="DescriptionLabel" runat="server" Text="Description" /> <asp:TextBox ID="Description" runat="server" /></div>
    <div><asp:Label ID="DBIDLabel" runat="server" Text="DBID" /> <asp:TextBox ID="DBID" runat="server" /></div>
    <div><asp:Label ID="SubmitterLabel" runat="server" Text="Submitter" /> <asp:TextBox ID="Submitter" runat="server" /></div>
    <div><asp:Label ID="LastModifiedDateLabel" runat="server" Text="Last Modified Date" /> <asp:TextBox ID="LastModifiedDate" runat="server" /></div>
    <div><asp:Button ID="SaveImpactedArea" runat="server" Text="Save Impacted Area" /></div>
    <div><asp:Button ID="ClearImpactedArea" runat="server" Text="Clear Impacted Area" /></div>
    <div><asp:Button ID="DeleteImpactedArea" runat="server" Text="Delete Impacted Area" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:Label ID="CreateDateLabel" runat="server" Text="Create Date" /> <asp:TextBox ID="CreateDate" runat="server" /></div>
    <div><asp:Label ID="LastModifiedByLabel" runat="server" Text="Last Modified By" /> <asp:TextBox ID="LastModifiedBy" runat="server" /></div>
    <div><asp:Label ID="BusinessUnitLabel" runat="server" Text="Business Unit" /> <asp:DropDownList ID="BusinessUnit" runat="server" /></div>
    <div><asp:Label ID="OrganizationLabel" runat="server" Text="Organization" /> <asp:DropDownList ID="Organization" runat="server" /></div>
    <div><asp:Label ID="DepartmentLabel" runat="server" Text="Department" /> <asp:DropDownList ID="Department" runat="server" /></div>
    <div><asp:LinkButton ID="NewProblemRequest" runat="server" Text="NewProblemRequest" /></div>
    <div><asp:LinkButton ID="MyProblemRequests" runat="server" Text="MyProblemRequests" /></div>
    <div><asp:Button ID="ResolutionButton" runat="server" Text="Resolution" /></div>
    <div><asp:LinkButton ID="IncidentConsole" runat="server" Text="Incident Console" /></div>
    <div><asp:Button ID="IncidentButton" runat="server" Text="Incident" /></div>
    <div><asp:LinkButton ID="MyOpenIncidents" runat="server" Text="My Open Incidents" /></div>
    <div><asp:LinkButton ID="NewIncidentRequests" runat="server" Text="Start New Incident" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:Button ID="Attributes" runat="server" Text="Request Fields" /></div>
    <div><asp:Button ID="Approvals" runat="server" Text="Approvals" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
  </form>
</body>
</html>
