<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.ChangeImpactedAreas" %>
<html>
<head>
  <title>ChangeImpactedAreas</title>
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
    <div><asp:Button ID="ChangeButton" runat="server" Text="Change" /></div>
    <div><asp:Button ID="ApprovalsButton" runat="server" Text="Approvals" /></div>
    <div><asp:Button ID="TasksButton" runat="server" Text="Tasks" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="10" DataKeyField="C1" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:LinkButton ID="ChangeConsole" runat="server" Text="Change Console" /></div>
    <div><asp:Button ID="ImpactedAreas" runat="server" Text="Impacted Areas" /></div>
    <div><asp:Button ID="Worklogs" runat="server" Text="Worklogs" /></div>
    <div><asp:Button ID="AttachmentsButton" runat="server" Text="Attachments" /></div>
    <div><asp:Button ID="Audit" runat="server" Text="Audit" /></div>
    <div><asp:Label ID="ImpactedAreasLabel" runat="server" Text="Impacted Areas" /></div>
    <div><asp:Label ID="IdentificationLabel" runat="server" Text="Identification" /></div>
    <div><asp:Label ID="Label9" runat="server" /></div>
    <div><asp:Label ID="CompanyLabel" runat="server" Text="Company" /> <asp:DropDownList ID="Company" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="SiteLabel" runat="server" Text="Site" /> <asp:DropDownList ID="ImpactedAreaSite" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="StatusLabel" runat="server" Text="Status" /> <asp:DropDownList ID="Status" runat="server" /></div>
    <div><asp:Label ID="DescriptionLabel" runat="server" Text="Description" /> <asp:TextBox ID="Description" runat="server" /></div>
    <div><asp:Label ID="DBIDLabel" runat="server" Text="DBID" /> <asp:TextBox ID="DBID" runat="server" /></div>
    <div><asp:Label ID="SubmitterLabel" runat="server" Text="Submitter" /> <asp:TextBox ID="Submitter" runat="server" /></div>
    <div><asp:Label ID="LastModifiedDateLabel" runat="server" Text="Last Modified Date" /> <asp:TextBox ID="LastModifiedDate" runat="server" /></div>
    <div><asp:Button ID="SaveImpactedArea" runat="server" Text="Save" /></div>
    <div><asp:Button ID="ClearImpactedArea" runat="server" Text="Clear" /></div>
    <div><asp:Button ID="DeleteImpactedArea" runat="server" Text="Delete" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:Label ID="CreateDateLabel" runat="server" Text="Create Date" /> <asp:TextBox ID="CreateDate" runat="server" /></div>
    <div><asp:Label ID="LastModifiedByLabel" runat="server" Text="Last Modified By" /> <asp:TextBox ID="LastModifiedBy" runat="server" /></div>
    <div><asp:Label ID="BusinessUnitLabel" runat="server" Text="Business Unit" /> <asp:DropDownList ID="BusinessUnit" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="OrganizationLabel" runat="server" Text="Organization" /> <asp:DropDownList ID="Organization" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="DepartmentLabel" runat="server" Text="Department" /> <asp:DropDownList ID="Department" runat="server" /></div>
    <div><asp:LinkButton ID="NewChangeRequest" runat="server" Text="New Change Request" /></div>
    <div><asp:LinkButton ID="MyChangeRequests" runat="server" Text="My Change Requests" /></div>
    <div><asp:Button ID="Finances" runat="server" Text="Finances" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><asp:Button ID="Attributes" runat="server" Text="Request Fields" /></div>
  </form>
</body>
</html>
