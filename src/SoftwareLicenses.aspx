<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.SoftwareLicense" %>
<html>
<head>
  <title>SoftwareLicenses</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Button ID="ClearButton" runat="server" Text="ClearButton" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" DataKeyField="C1" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="ChangeSettings" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:Panel ID="Panel2" runat="server"></asp:Panel></div>
    <div><asp:LinkButton ID="GoBack" runat="server" Text="GoBack" /></div>
    <div><span class="cap">TextBox1</span> <asp:TextBox ID="TextBox1" runat="server" /></div>
    <div><asp:Button ID="Attachments" runat="server" Text="Attachments" /></div>
    <div><asp:Button ID="RemoveComponent" runat="server" Text="RemoveComponent" /></div>
    <div><asp:Button ID="YesClick" runat="server" Text="YesClick" /></div>
    <div><asp:Button ID="NoClick" runat="server" Text="NoClick" /></div>
    <div><asp:Button ID="Attributes" runat="server" Text="Attributes" /></div>
    <div><asp:Button ID="Audit" runat="server" Text="Audit" /></div>
    <div><asp:LinkButton ID="CreateNewComponent" runat="server" Text="CreateNewComponent" /></div>
    <div><asp:Button ID="Schedule" runat="server" Text="Schedule" /></div>
    <div><asp:Button ID="Finances" runat="server" Text="Finances" /></div>
    <div><asp:LinkButton ID="SoftwareConsole" runat="server" Text="SoftwareConsole" /></div>
    <div><asp:Button ID="Software" runat="server" Text="Software" /></div>
    <div><asp:LinkButton ID="CreateNewSoftware" runat="server" Text="CreateNewSoftware" /></div>
    <div><asp:Label ID="Label11" runat="server" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:Label ID="Label3" runat="server" /></div>
    <div><asp:Label ID="Label4" runat="server" /></div>
    <div><asp:Label ID="Label5" runat="server" /></div>
    <div><asp:Label ID="Label6" runat="server" /></div>
    <div><asp:Label ID="Label7" runat="server" /></div>
    <div><asp:TextBox ID="AuditDate" runat="server" /></div>
    <div><asp:Label ID="AuditDateLabel" runat="server" /></div>
    <div><asp:Label ID="AvailabilityDateLabel" runat="server" /></div>
    <div><asp:Label ID="DisposalDateLabel" runat="server" /></div>
    <div><asp:Label ID="ReturnDateLabel" runat="server" /></div>
    <div><asp:Label ID="DeployedDateLabel" runat="server" /></div>
    <div><asp:Label ID="ReceivedDateLabel" runat="server" /></div>
    <div><asp:Label ID="Label18" runat="server" /></div>
    <div><asp:Label ID="DateInformationLabel" runat="server" /></div>
    <div><asp:Label ID="Label8" runat="server" /></div>
    <div><asp:Label ID="Label9" runat="server" /></div>
    <div><asp:Label ID="Label10" runat="server" /></div>
    <div><asp:Label ID="Label12" runat="server" /></div>
    <div><asp:Label ID="SystemInformationLabel" runat="server" Text="System Information" /></div>
    <div><asp:TextBox ID="LastModifiedDate" runat="server" /></div>
    <div><asp:Label ID="LastModifiedDateLabel" runat="server" Text="Last Modified Date" /></div>
    <div><asp:TextBox ID="LastModifiedBy" runat="server" /></div>
    <div><asp:Label ID="LastModifiedByLabel" runat="server" Text="Last Modified By" /></div>
    <div><asp:TextBox ID="SubmitDate" runat="server" /></div>
    <div><asp:Label ID="SubmitDateLabel" runat="server" Text="Submit Date" /></div>
    <div><asp:TextBox ID="Submitter" runat="server" /></div>
    <div><asp:Label ID="SubmitterLabel" runat="server" Text="Submitter" /></div>
    <div><asp:Label ID="DBIDLabel" runat="server" Text="DBID" /></div>
    <div><asp:TextBox ID="DBID" runat="server" /></div>
    <div><span class="cap">Description</span> <asp:TextBox ID="Description" runat="server" /></div>
    <div><span class="cap">Quantity</span> <asp:TextBox ID="Quantity" runat="server" /></div>
    <div><span class="cap">LicenseKey</span> <asp:TextBox ID="LicenseKey" runat="server" /></div>
    <div><span class="cap">LicenseType</span> <asp:DropDownList ID="LicenseType" runat="server" /></div>
    <div><span class="cap">LicenseName</span> <asp:TextBox ID="LicenseName" runat="server" /></div>
    <div><span class="cap">Component</span> <asp:DropDownList ID="Component" runat="server" /></div>
    <div><span class="cap">Asset</span> <asp:DropDownList ID="Asset" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">ReceiveDate</span> <asp:TextBox ID="ReceiveDate" runat="server" /></div>
    <div><span class="cap">PurchaseDate</span> <asp:TextBox ID="PurchaseDate" runat="server" /></div>
    <div><span class="cap">InstallDate</span> <asp:TextBox ID="InstallDate" runat="server" /></div>
    <div><span class="cap">Cost</span> <asp:TextBox ID="Cost" runat="server" /></div>
    <div><span class="cap">LastUpdate</span> <asp:TextBox ID="LastUpdate" runat="server" /></div>
    <div><span class="cap">UpgradeDate</span> <asp:TextBox ID="UpgradeDate" runat="server" /></div>
    <div><span class="cap">ExpiryDate</span> <asp:TextBox ID="ExpiryDate" runat="server" /></div>
    <div><asp:Label ID="LicenseLabel" runat="server" /></div>
    <div><span class="cap">SoftwareID</span> <asp:TextBox ID="SoftwareID" runat="server" /></div>
    <div><asp:Button ID="SaveLicense" runat="server" Text="SaveLicense" /></div>
    <div><asp:Button ID="Licenses" runat="server" Text="Licenses" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="SearchButton" /></div>
  </form>
</body>
</html>
