<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.ProblemImpactedAreas" %>
<html>
<head>
  <title>ProblemImpactedAreas</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:LinkButton ID="NewProblemRequest" runat="server" Text="NewProblemRequest" /></div>
    <div><asp:LinkButton ID="MyProblemRequests" runat="server" Text="MyProblemRequests" /></div>
    <div><asp:Button ID="YesDeleteIncidentButton" runat="server" Text="YesDeleteIncidentButton" /></div>
    <div><asp:Button ID="NoDeleteIncidentButton" runat="server" Text="NoDeleteIncidentButton" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="SearchButton" /></div>
    <div><span class="cap">Attachments</span> <asp:ListBox ID="Attachments" runat="server" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="ChangeSettings" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="5" DataKeyField="C1" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:LinkButton ID="ProblemConsole" runat="server" Text="ProblemConsole" /></div>
    <div><asp:Button ID="ImpactedAreas" runat="server" Text="ImpactedAreas" /></div>
    <div><asp:Button ID="Worklogs" runat="server" Text="Worklogs" /></div>
    <div><asp:Button ID="AttachmentsButton" runat="server" Text="AttachmentsButton" /></div>
    <div><asp:Button ID="Audit" runat="server" Text="Audit" /></div>
    <div><asp:Label ID="ImpactedAreasLabel" runat="server" /></div>
    <div><asp:Label ID="IdentificationLabel" runat="server" /></div>
    <div><asp:Label ID="Label9" runat="server" /></div>
    <div><asp:Label ID="CompanyLabel" runat="server" /></div>
    <div><asp:Label ID="BusinessUnitLabel" runat="server" /></div>
    <div><asp:Label ID="OrganizationLabel" runat="server" /></div>
    <div><asp:Label ID="SiteLabel" runat="server" /></div>
    <div><asp:Label ID="DepartmentLabel" runat="server" /></div>
    <div><asp:Label ID="StatusLabel" runat="server" /></div>
    <div><asp:DropDownList ID="Status" runat="server" /></div>
    <div><asp:Label ID="DescriptionLabel" runat="server" /></div>
    <div><asp:TextBox ID="Description" runat="server" /></div>
    <div><asp:Label ID="DBIDLabel" runat="server" Text="DBID" /></div>
    <div><asp:TextBox ID="DBID" runat="server" /></div>
    <div><asp:Label ID="CreateDateLabel" runat="server" Text="Create Date" /></div>
    <div><asp:Label ID="SubmitterLabel" runat="server" Text="Submitter" /></div>
    <div><asp:TextBox ID="Submitter" runat="server" /></div>
    <div><asp:Label ID="LastModifiedByLabel" runat="server" Text="Last Modified By" /></div>
    <div><asp:Label ID="LastModifiedDateLabel" runat="server" Text="Last Modified Date" /></div>
    <div><asp:TextBox ID="LastModifiedDate" runat="server" /></div>
    <div><asp:Button ID="SaveImpactedArea" runat="server" Text="SaveImpactedArea" /></div>
    <div><asp:Button ID="ClearImpactedArea" runat="server" Text="ClearImpactedArea" /></div>
    <div><asp:Button ID="DeleteImpactedArea" runat="server" Text="DeleteImpactedArea" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:TextBox ID="CreateDate" runat="server" /></div>
    <div><asp:TextBox ID="LastModifiedBy" runat="server" /></div>
    <div><asp:Button ID="Finances" runat="server" Text="Finances" /></div>
    <div><asp:Button ID="ProblemButton" runat="server" Text="ProblemButton" /></div>
    <div><asp:Button ID="ResolutionButton" runat="server" Text="ResolutionButton" /></div>
    <div><asp:LinkButton ID="MyProblemsRequests" runat="server" Text="MyProblemsRequests" /></div>
    <div><asp:LinkButton ID="NewProblemRequests" runat="server" Text="NewProblemRequests" /></div>
    <div><asp:LinkButton ID="IncidentConsole" runat="server" Text="IncidentConsole" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:DropDownList ID="Company" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">ImpactedAreaSite</span> <asp:DropDownList ID="ImpactedAreaSite" runat="server" AutoPostBack="True" /></div>
    <div><asp:DropDownList ID="BusinessUnit" runat="server" AutoPostBack="True" /></div>
    <div><asp:DropDownList ID="Organization" runat="server" AutoPostBack="True" /></div>
    <div><asp:DropDownList ID="Department" runat="server" /></div>
  </form>
</body>
</html>
