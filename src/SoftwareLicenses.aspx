<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.SoftwareLicense" %>
<html>
<head>
  <title>SoftwareLicenses</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Button ID="ClearButton" runat="server" Text="Clear" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" DataKeyField="C1" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:Panel ID="Panel2" runat="server"></asp:Panel></div>
    <div><asp:LinkButton ID="GoBack" runat="server" Text="GoBack" /></div>
    <div><span class="cap">Text Box 1</span> <asp:TextBox ID="TextBox1" runat="server" /></div>
    <div><asp:Button ID="Attachments" runat="server" Text="Attachments" /></div>
    <div><asp:Button ID="RemoveComponent" runat="server" Text="Delete" /></div>
    <div><asp:Button ID="YesClick" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="NoClick" runat="server" Text="No" /></div>
    <div><asp:Button ID="Attributes" runat="server" Text="Attributes" /></div>
    <div><asp:Button ID="Audit" runat="server" Text="Audit" /></div>
    <div><asp:LinkButton ID="CreateNewComponent" runat="server" Text="CreateNewComponent" /></div>
    <div><asp:Button ID="Schedule" runat="server" Text="Schedule" /></div>
    <div><asp:Button ID="Finances" runat="server" Text="Finances" /></div>
    <div><asp:LinkButton ID="SoftwareConsole" runat="server" Text="Asset Console" /></div>
    <div><asp:Button ID="Software" runat="server" Text="Software" /></div>
    <div><asp:LinkButton ID="CreateNewSoftware" runat="server" Text="Create New Software" /></div>
    <div><asp:Label ID="Label3" runat="server" /></div>
    <div><asp:Label ID="AuditDateLabel" runat="server" Text="Audit Date" /> <asp:TextBox ID="AuditDate" runat="server" /></div>
    <div><asp:Label ID="Label18" runat="server" /></div>
    <div><asp:Label ID="DateInformationLabel" runat="server" Text="Date Information" /></div>
    <div><asp:Label ID="Label8" runat="server" Text="License Details" /></div>
    <div><asp:Label ID="Label9" runat="server" Text="Asset Information" /></div>
    <div><asp:Label ID="SystemInformationLabel" runat="server" Text="System Information" /></div>
    <div><asp:Label ID="LastModifiedDateLabel" runat="server" Text="Last Modified Date" /> <asp:TextBox ID="LastModifiedDate" runat="server" /></div>
    <div><asp:Label ID="LastModifiedByLabel" runat="server" Text="Last Modified By" /> <asp:TextBox ID="LastModifiedBy" runat="server" /></div>
    <div><asp:Label ID="SubmitDateLabel" runat="server" Text="Submit Date" /> <asp:TextBox ID="SubmitDate" runat="server" /></div>
    <div><asp:Label ID="SubmitterLabel" runat="server" Text="Submitter" /> <asp:TextBox ID="Submitter" runat="server" /></div>
    <div><asp:Label ID="DBIDLabel" runat="server" Text="DBID" /> <asp:TextBox ID="DBID" runat="server" /></div>
    <div><asp:Label ID="Label6" runat="server" Text="Description" /> <asp:TextBox ID="Description" runat="server" /></div>
    <div><asp:Label ID="Label5" runat="server" Text="Quantity" /> <asp:TextBox ID="Quantity" runat="server" /></div>
    <div><asp:Label ID="Label4" runat="server" Text="License Key" /> <asp:TextBox ID="LicenseKey" runat="server" /></div>
    <div><asp:Label ID="Label1" runat="server" Text="License Type" /> <asp:DropDownList ID="LicenseType" runat="server" /></div>
    <div><asp:Label ID="Label11" runat="server" Text="Name" /> <asp:TextBox ID="LicenseName" runat="server" /></div>
    <div><asp:Label ID="Label12" runat="server" Text="Component" /> <asp:DropDownList ID="Component" runat="server" /></div>
    <div><asp:Label ID="Label10" runat="server" Text="Asset" /> <asp:DropDownList ID="Asset" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="AvailabilityDateLabel" runat="server" Text="Received Date" /> <asp:TextBox ID="ReceiveDate" runat="server" /></div>
    <div><asp:Label ID="ReceivedDateLabel" runat="server" Text="Purchase Date" /> <asp:TextBox ID="PurchaseDate" runat="server" /></div>
    <div><asp:Label ID="DeployedDateLabel" runat="server" Text="Install Date" /> <asp:TextBox ID="InstallDate" runat="server" /></div>
    <div><asp:Label ID="Label7" runat="server" Text="Cost" /> <asp:TextBox ID="Cost" runat="server" /></div>
    <div><span class="cap">Last Update</span> <asp:TextBox ID="LastUpdate" runat="server" /></div>
    <div><asp:Label ID="DisposalDateLabel" runat="server" Text="Upgrade Date" /> <asp:TextBox ID="UpgradeDate" runat="server" /></div>
    <div><asp:Label ID="ReturnDateLabel" runat="server" Text="Expiry Date" /> <asp:TextBox ID="ExpiryDate" runat="server" /></div>
    <div><asp:Label ID="LicenseLabel" runat="server" Text="License" /></div>
    <div><span class="cap">Software ID</span> <asp:TextBox ID="SoftwareID" runat="server" /></div>
    <div><asp:Button ID="SaveLicense" runat="server" Text="Save" /></div>
    <div><asp:Button ID="Licenses" runat="server" Text="Licenses" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
  </form>
</body>
</html>
