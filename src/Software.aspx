<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.Software" %>
<html>
<head>
  <title>Software</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="SoftwareIDLabel" runat="server" /></div>
    <div><asp:DropDownList ID="Status" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="StatusLabel" runat="server" /></div>
    <div><asp:DropDownList ID="Priority" runat="server" /></div>
    <div><asp:Label ID="PriorityLabel" runat="server" /></div>
    <div><asp:TextBox ID="SoftwareName" runat="server" /></div>
    <div><asp:Label ID="SoftwareNameLabel" runat="server" /></div>
    <div><asp:Label ID="ReceivedDateLabel" runat="server" /></div>
    <div><asp:Label ID="DeployedDateLabel" runat="server" /></div>
    <div><asp:Button ID="ClearButton" runat="server" Text="ClearButton" /></div>
    <div><asp:Button ID="SaveSoftware" runat="server" Text="SaveSoftware" /></div>
    <div><asp:Button ID="DeleteSoftware" runat="server" Text="DeleteSoftware" /></div>
    <div><asp:TextBox ID="DBID" runat="server" /></div>
    <div><asp:Label ID="DBIDLabel" runat="server" Text="DBID" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:Label ID="SoftwareTrackingLabel" runat="server" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="ChangeSettings" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:Button ID="Components" runat="server" Text="Components" /></div>
    <div><asp:Button ID="Financing" runat="server" Text="Financing" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:DropDownList ID="AssignedTo" runat="server" /></div>
    <div><asp:Label ID="AssignedToLabel" runat="server" /></div>
    <div><asp:Label ID="GeneralInformationLabel" runat="server" /></div>
    <div><asp:Button ID="ViewAssigneeProfile" runat="server" Text="ViewAssigneeProfile" /></div>
    <div><asp:Label ID="TagNumberLabel" runat="server" /></div>
    <div><asp:TextBox ID="TagNumber" runat="server" /></div>
    <div><asp:Label ID="SerialNumberLabel" runat="server" /></div>
    <div><asp:TextBox ID="SerialNumber" runat="server" /></div>
    <div><asp:Label ID="PartNumberLabel" runat="server" /></div>
    <div><asp:Label ID="ModelNumberLabel" runat="server" /></div>
    <div><asp:TextBox ID="PartNumber" runat="server" /></div>
    <div><asp:TextBox ID="ModelNumber" runat="server" /></div>
    <div><asp:Label ID="DateInformationLabel" runat="server" /></div>
    <div><asp:Label ID="ReturnDateLabel" runat="server" /></div>
    <div><asp:Label ID="DisposalDateLabel" runat="server" /></div>
    <div><asp:Label ID="AvailabilityDateLabel" runat="server" /></div>
    <div><asp:Label ID="Tier1Label" runat="server" /></div>
    <div><asp:Label ID="Tier2Label" runat="server" /></div>
    <div><asp:Label ID="Tier3Label" runat="server" /></div>
    <div><asp:Label ID="Tier4Label" runat="server" /></div>
    <div><asp:DropDownList ID="Tier1" runat="server" AutoPostBack="True" /></div>
    <div><asp:DropDownList ID="Tier2" runat="server" AutoPostBack="True" /></div>
    <div><asp:DropDownList ID="Tier3" runat="server" AutoPostBack="True" /></div>
    <div><asp:DropDownList ID="Tier4" runat="server" /></div>
    <div><asp:Label ID="SoftwareCategorizationLabel" runat="server" /></div>
    <div><asp:Button ID="SoftwareAttachments" runat="server" Text="SoftwareAttachments" /></div>
    <div><span class="cap">TextBox1</span> <asp:TextBox ID="TextBox1" runat="server" /></div>
    <div><asp:Button ID="Softwares" runat="server" Text="Softwares" /></div>
    <div><asp:Label ID="CompanyLabel" runat="server" /></div>
    <div><asp:DropDownList ID="Company" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="BusinessUnitLabel" runat="server" /></div>
    <div><asp:DropDownList ID="BusinessUnit" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="SiteLabel" runat="server" /></div>
    <div><asp:Label ID="IdentificationLabel" runat="server" /></div>
    <div><asp:Label ID="OrganizationLabel" runat="server" /></div>
    <div><asp:Label ID="DepartmentLabel" runat="server" /></div>
    <div><asp:DropDownList ID="Organization" runat="server" AutoPostBack="True" /></div>
    <div><asp:DropDownList ID="Department" runat="server" AutoPostBack="True" /></div>
    <div><asp:Button ID="ViewBusinessUnit" runat="server" Text="ViewBusinessUnit" /></div>
    <div><asp:Button ID="ViewCompany" runat="server" Text="ViewCompany" /></div>
    <div><asp:Button ID="ViewSite" runat="server" Text="ViewSite" /></div>
    <div><asp:Button ID="ViewOrganization" runat="server" Text="ViewOrganization" /></div>
    <div><asp:Button ID="ViewDepartment" runat="server" Text="ViewDepartment" /></div>
    <div><asp:Label ID="AuditDateLabel" runat="server" /></div>
    <div><asp:TextBox ID="AuditDate" runat="server" /></div>
    <div><span class="cap">SoftwareSite</span> <asp:DropDownList ID="SoftwareSite" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">StatusReason</span> <asp:DropDownList ID="StatusReason" runat="server" /></div>
    <div><asp:Label ID="ReasonLabel" runat="server" /></div>
    <div><asp:Button ID="Audit" runat="server" Text="Audit" /></div>
    <div><asp:Label ID="SubmitLabel" runat="server" Text="Submit" /></div>
    <div><asp:Label ID="SubmitterLabel" runat="server" Text="Submitter" /></div>
    <div><asp:Label ID="LastModifiedDateLabel" runat="server" Text="Last Modified Date" /></div>
    <div><asp:Label ID="LastModifiedByLabel" runat="server" Text="Last Modified By" /></div>
    <div><span class="cap">SubmitDate</span> <asp:TextBox ID="SubmitDate" runat="server" /></div>
    <div><asp:TextBox ID="LastModifiedDate" runat="server" /></div>
    <div><asp:TextBox ID="LastModifiedBy" runat="server" /></div>
    <div><asp:TextBox ID="Submitter" runat="server" /></div>
    <div><asp:Label ID="SystemInformationLabel" runat="server" Text="System Information" /></div>
    <div><asp:LinkButton ID="CreateNewSoftware" runat="server" Text="CreateNewSoftware" /></div>
    <div><asp:Button ID="Attributes" runat="server" Text="Attributes" /></div>
    <div><asp:Button ID="Schedule" runat="server" Text="Schedule" /></div>
    <div><asp:LinkButton ID="SoftwareConsole" runat="server" Text="SoftwareConsole" /></div>
    <div><span class="cap">Publisher</span> <asp:DropDownList ID="Publisher" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
    <div><asp:Button ID="Button1" runat="server" Text="Button1" /></div>
    <div><asp:Label ID="Label3" runat="server" /></div>
    <div><asp:Button ID="Button2" runat="server" Text="Button2" /></div>
    <div><asp:Label ID="Label4" runat="server" /></div>
    <div><asp:Button ID="Button3" runat="server" Text="Button3" /></div>
    <div><asp:Label ID="Label5" runat="server" /></div>
    <div><asp:Label ID="Label6" runat="server" /></div>
    <div><asp:Label ID="Label7" runat="server" /></div>
    <div><asp:Label ID="Label8" runat="server" /></div>
    <div><asp:Label ID="Label9" runat="server" /></div>
    <div><asp:Label ID="Label10" runat="server" /></div>
    <div><asp:Label ID="Label11" runat="server" /></div>
    <div><asp:Label ID="Label12" runat="server" /></div>
    <div><asp:Label ID="Label14" runat="server" /></div>
    <div><asp:Button ID="Button5" runat="server" Text="Button5" /></div>
    <div><asp:Label ID="Label15" runat="server" /></div>
    <div><asp:Button ID="Button6" runat="server" Text="Button6" /></div>
    <div><asp:Label ID="Label16" runat="server" /></div>
    <div><asp:Label ID="Label17" runat="server" /></div>
    <div><asp:Label ID="Label18" runat="server" /></div>
    <div><asp:Label ID="Label19" runat="server" /></div>
    <div><asp:Label ID="Label20" runat="server" /></div>
    <div><asp:Button ID="Button7" runat="server" Text="Button7" /></div>
    <div><asp:Label ID="Label21" runat="server" /></div>
    <div><span class="cap">Quantity</span> <asp:TextBox ID="Quantity" runat="server" /></div>
    <div><span class="cap">Description</span> <asp:TextBox ID="Description" runat="server" /></div>
    <div><span class="cap">SupportContact</span> <asp:DropDownList ID="SupportContact" runat="server" /></div>
    <div><span class="cap">SupportRenewalDate</span> <asp:TextBox ID="SupportRenewalDate" runat="server" /></div>
    <div><span class="cap">PublisherContact</span> <asp:DropDownList ID="PublisherContact" runat="server" /></div>
    <div><span class="cap">ResellerContact</span> <asp:DropDownList ID="ResellerContact" runat="server" /></div>
    <div><span class="cap">DownloadURL</span> <asp:TextBox ID="DownloadURL" runat="server" /></div>
    <div><span class="cap">SupportType</span> <asp:DropDownList ID="SupportType" runat="server" /></div>
    <div><span class="cap">SupportPassword</span> <asp:TextBox ID="SupportPassword" runat="server" /></div>
    <div><span class="cap">SupportID</span> <asp:TextBox ID="SupportID" runat="server" /></div>
    <div><span class="cap">SupportPhone</span> <asp:TextBox ID="SupportPhone" runat="server" /></div>
    <div><span class="cap">SupportEMail</span> <asp:TextBox ID="SupportEMail" runat="server" /></div>
    <div><span class="cap">WebSite</span> <asp:TextBox ID="WebSite" runat="server" /></div>
    <div><span class="cap">Reseller</span> <asp:DropDownList ID="Reseller" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Support</span> <asp:DropDownList ID="Support" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">SoftwareNumber</span> <asp:TextBox ID="SoftwareNumber" runat="server" /></div>
    <div><span class="cap">ReceiveDate</span> <asp:TextBox ID="ReceiveDate" runat="server" /></div>
    <div><span class="cap">UpgradeDate</span> <asp:TextBox ID="UpgradeDate" runat="server" /></div>
    <div><span class="cap">PurchaseDate</span> <asp:TextBox ID="PurchaseDate" runat="server" /></div>
    <div><span class="cap">InstallDate</span> <asp:TextBox ID="InstallDate" runat="server" /></div>
    <div><span class="cap">ExpiryDate</span> <asp:TextBox ID="ExpiryDate" runat="server" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="SearchButton" /></div>
  </form>
</body>
</html>
