<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.Software" %>
<html>
<head>
  <title>Software</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="StatusLabel" runat="server" Text="Status" /> <asp:DropDownList ID="Status" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="PriorityLabel" runat="server" Text="Priority" /> <asp:DropDownList ID="Priority" runat="server" /></div>
    <div><asp:Label ID="SoftwareNameLabel" runat="server" Text="Software Name" /> <asp:TextBox ID="SoftwareName" runat="server" /></div>
    <div><asp:Button ID="ClearButton" runat="server" Text="Clear" /></div>
    <div><asp:Button ID="SaveSoftware" runat="server" Text="Save" /></div>
    <div><asp:Button ID="DeleteSoftware" runat="server" Text="Delete" /></div>
    <div><asp:Label ID="DBIDLabel" runat="server" Text="DBID" /> <asp:TextBox ID="DBID" runat="server" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:Label ID="SoftwareTrackingLabel" runat="server" Text="Software" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="Components" runat="server" Text="Licenses" /></div>
    <div><asp:Button ID="Financing" runat="server" Text="Finances" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:Label ID="AssignedToLabel" runat="server" Text="Assigned To" /> <asp:DropDownList ID="AssignedTo" runat="server" /></div>
    <div><asp:Label ID="GeneralInformationLabel" runat="server" Text="General Information" /></div>
    <div><asp:Button ID="ViewAssigneeProfile" runat="server" Text="ViewAssigneeProfile" /></div>
    <div><asp:Label ID="TagNumberLabel" runat="server" Text="Tag Number" /> <asp:TextBox ID="TagNumber" runat="server" /></div>
    <div><asp:Label ID="SerialNumberLabel" runat="server" Text="Serial Number" /> <asp:TextBox ID="SerialNumber" runat="server" /></div>
    <div><asp:Label ID="PartNumberLabel" runat="server" Text="Part Number" /> <asp:TextBox ID="PartNumber" runat="server" /></div>
    <div><asp:Label ID="ModelNumberLabel" runat="server" Text="Model Number" /> <asp:TextBox ID="ModelNumber" runat="server" /></div>
    <div><asp:Label ID="DateInformationLabel" runat="server" Text="Date Information" /></div>
    <div><asp:Label ID="Tier1Label" runat="server" Text="Tier 1" /> <asp:DropDownList ID="Tier1" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Tier2Label" runat="server" Text="Tier 2" /> <asp:DropDownList ID="Tier2" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Tier3Label" runat="server" Text="Tier 3" /> <asp:DropDownList ID="Tier3" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Tier4Label" runat="server" Text="Tier 4" /> <asp:DropDownList ID="Tier4" runat="server" /></div>
    <div><asp:Label ID="SoftwareCategorizationLabel" runat="server" Text="Software Categorization" /></div>
    <div><asp:Button ID="SoftwareAttachments" runat="server" Text="Attachments" /></div>
    <div><span class="cap">Text Box 1</span> <asp:TextBox ID="TextBox1" runat="server" /></div>
    <div><asp:Button ID="Softwares" runat="server" Text="Software" /></div>
    <div><asp:Label ID="CompanyLabel" runat="server" Text="Company" /> <asp:DropDownList ID="Company" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="BusinessUnitLabel" runat="server" Text="Business Unit" /> <asp:DropDownList ID="BusinessUnit" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="IdentificationLabel" runat="server" Text="Owner Identification" /></div>
    <div><asp:Label ID="OrganizationLabel" runat="server" Text="Organization" /> <asp:DropDownList ID="Organization" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="DepartmentLabel" runat="server" Text="Department" /> <asp:DropDownList ID="Department" runat="server" AutoPostBack="True" /></div>
    <div><asp:Button ID="ViewBusinessUnit" runat="server" Text="ViewBusinessUnit" /></div>
    <div><asp:Button ID="ViewCompany" runat="server" Text="ViewCompany" /></div>
    <div><asp:Button ID="ViewSite" runat="server" Text="ViewSite" /></div>
    <div><asp:Button ID="ViewOrganization" runat="server" Text="ViewOrganization" /></div>
    <div><asp:Button ID="ViewDepartment" runat="server" Text="ViewDepartment" /></div>
    <div><asp:Label ID="AuditDateLabel" runat="server" Text="Audit Date" /> <asp:TextBox ID="AuditDate" runat="server" /></div>
    <div><asp:Label ID="SiteLabel" runat="server" Text="Site" /> <asp:DropDownList ID="SoftwareSite" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="ReasonLabel" runat="server" Text="Status Reason" /> <asp:DropDownList ID="StatusReason" runat="server" /></div>
    <div><asp:Button ID="Audit" runat="server" Text="Audit" /></div>
    <div><asp:Label ID="SubmitLabel" runat="server" Text="Submit" /></div>
    <div><span class="cap">Submit Date</span> <asp:TextBox ID="SubmitDate" runat="server" /></div>
    <div><asp:Label ID="LastModifiedDateLabel" runat="server" Text="Last Modified Date" /> <asp:TextBox ID="LastModifiedDate" runat="server" /></div>
    <div><asp:Label ID="LastModifiedByLabel" runat="server" Text="Last Modified By" /> <asp:TextBox ID="LastModifiedBy" runat="server" /></div>
    <div><asp:Label ID="SubmitterLabel" runat="server" Text="Submitter" /> <asp:TextBox ID="Submitter" runat="server" /></div>
    <div><asp:Label ID="SystemInformationLabel" runat="server" Text="System Information" /></div>
    <div><asp:LinkButton ID="CreateNewSoftware" runat="server" Text="Create New Software" /></div>
    <div><asp:Button ID="Attributes" runat="server" Text="Attributes" /></div>
    <div><asp:Button ID="Schedule" runat="server" Text="Schedule" /></div>
    <div><asp:LinkButton ID="SoftwareConsole" runat="server" Text="Asset Console" /></div>
    <div><asp:Label ID="Label2" runat="server" Text="Publisher" /> <asp:DropDownList ID="Publisher" runat="server" AutoPostBack="True" /></div>
    <div><asp:Button ID="Button1" runat="server" Text="Button1" /></div>
    <div><asp:Button ID="Button2" runat="server" Text="Button2" /></div>
    <div><asp:Button ID="Button3" runat="server" Text="Button3" /></div>
    <div><asp:Button ID="Button5" runat="server" Text="Button5" /></div>
    <div><asp:Button ID="Button6" runat="server" Text="Button6" /></div>
    <div><asp:Label ID="Label16" runat="server" Text="Contact Information" /></div>
    <div><asp:Label ID="Label17" runat="server" Text="Support Information" /></div>
    <div><asp:Label ID="Label18" runat="server" Text="Support Expiry" /></div>
    <div><asp:Label ID="Label19" runat="server" Text="Asset Information" /></div>
    <div><asp:Button ID="Button7" runat="server" Text="Button7" /></div>
    <div><asp:Label ID="Label20" runat="server" Text="License Quantity" /> <asp:TextBox ID="Quantity" runat="server" /></div>
    <div><asp:Label ID="Label11" runat="server" Text="Description" /> <asp:TextBox ID="Description" runat="server" /></div>
    <div><asp:Label ID="Label21" runat="server" Text="Contact" /> <asp:DropDownList ID="SupportContact" runat="server" /></div>
    <div><span class="cap">Support Renewal Date</span> <asp:TextBox ID="SupportRenewalDate" runat="server" /></div>
    <div><asp:Label ID="Label15" runat="server" Text="Publisher Contact" /> <asp:DropDownList ID="PublisherContact" runat="server" /></div>
    <div><asp:Label ID="Label14" runat="server" Text="Reseller Contact" /> <asp:DropDownList ID="ResellerContact" runat="server" /></div>
    <div><asp:Label ID="Label12" runat="server" Text="Download URL" /> <asp:TextBox ID="DownloadURL" runat="server" /></div>
    <div><asp:Label ID="Label10" runat="server" Text="Type" /> <asp:DropDownList ID="SupportType" runat="server" /></div>
    <div><asp:Label ID="Label9" runat="server" Text="Password" /> <asp:TextBox ID="SupportPassword" runat="server" /></div>
    <div><asp:Label ID="Label8" runat="server" Text="Support ID" /> <asp:TextBox ID="SupportID" runat="server" /></div>
    <div><asp:Label ID="Label7" runat="server" Text="Phone" /> <asp:TextBox ID="SupportPhone" runat="server" /></div>
    <div><asp:Label ID="Label6" runat="server" Text="E-mail" /> <asp:TextBox ID="SupportEMail" runat="server" /></div>
    <div><asp:Label ID="Label5" runat="server" Text="Website" /> <asp:TextBox ID="WebSite" runat="server" /></div>
    <div><asp:Label ID="Label4" runat="server" Text="Reseller" /> <asp:DropDownList ID="Reseller" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Label3" runat="server" Text="Support" /> <asp:DropDownList ID="Support" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="SoftwareIDLabel" runat="server" Text="Software #" /> <asp:TextBox ID="SoftwareNumber" runat="server" /></div>
    <div><asp:Label ID="AvailabilityDateLabel" runat="server" Text="Received Date" /> <asp:TextBox ID="ReceiveDate" runat="server" /></div>
    <div><asp:Label ID="DisposalDateLabel" runat="server" Text="Upgrade Date" /> <asp:TextBox ID="UpgradeDate" runat="server" /></div>
    <div><asp:Label ID="ReceivedDateLabel" runat="server" Text="Purchase Date" /> <asp:TextBox ID="PurchaseDate" runat="server" /></div>
    <div><asp:Label ID="DeployedDateLabel" runat="server" Text="Install Date" /> <asp:TextBox ID="InstallDate" runat="server" /></div>
    <div><asp:Label ID="ReturnDateLabel" runat="server" Text="Expiry Date" /> <asp:TextBox ID="ExpiryDate" runat="server" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
  </form>
</body>
</html>
