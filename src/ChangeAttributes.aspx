<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.ChangeAttributes" %>
<html>
<head>
  <title>ChangeAttributes</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Label ID="AssetAttributeLabel" runat="server" Text="Change Attributes" /></div>
    <div><asp:LinkButton ID="GoBack" runat="server" Text="GoBack" /></div>
    <div><asp:Label ID="Label4" runat="server" Text="Create New Attribute" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" DataKeyField="AttributeID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="Label6" runat="server" Text="Attribute" /> <asp:DropDownList ID="AttributesList" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Label3" runat="server" Text="Attribute Value" /> <asp:DropDownList ID="ValuesList" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Label5" runat="server" Text="Attribute" /> <asp:TextBox ID="Attribute" runat="server" /></div>
    <div><asp:Label ID="Label2" runat="server" Text="Attribute Value" /> <asp:TextBox ID="AttributeValueTextBox" runat="server" /></div>
    <div><asp:Button ID="SaveAttribute" runat="server" Text="Save" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="DeleteAttribute" runat="server" Text="Delete Attribute" /></div>
    <div><asp:Button ID="Search" runat="server" Text="Search" /></div>
    <div><span class="cap">DBID</span> <asp:TextBox ID="DBID" runat="server" /></div>
    <div><asp:LinkButton ID="CreateNewAsset" runat="server" Text="CreateNewAsset" /></div>
    <div><asp:Label ID="Label7" runat="server" /></div>
    <div><asp:Label ID="SubmitterLabel" runat="server" Text="Submitter" /> <asp:TextBox ID="Submitter" runat="server" /></div>
    <div><asp:Label ID="SubmitDateLabel" runat="server" Text="Submit Date" /> <asp:TextBox ID="SubmitDate" runat="server" /></div>
    <div><asp:Label ID="LastModifiedByLabel" runat="server" Text="Last Modified By" /> <asp:TextBox ID="LastModifiedBy" runat="server" /></div>
    <div><asp:Label ID="LastModifiedDateLabel" runat="server" Text="Last Modified Date" /> <asp:TextBox ID="LastModifiedDate" runat="server" /></div>
    <div><asp:Label ID="Label8" runat="server" /></div>
    <div><asp:Label ID="SelectPreDefinedAttributeLabel" runat="server" Text="Select PreDefined Attribute" /></div>
    <div><asp:LinkButton ID="CreateNewComponent" runat="server" Text="CreateNewComponent" /></div>
    <div><asp:LinkButton ID="AssetConsole" runat="server" Text="Asset Console" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
    <div><asp:Button ID="Incident" runat="server" Text="Change" /></div>
    <div><asp:Button ID="Worklogs" runat="server" Text="Worklogs" /></div>
    <div><asp:Button ID="ImpactedAreas" runat="server" Text="Impacted Areas" /></div>
    <div><asp:Button ID="Finances" runat="server" Text="Finances" /></div>
    <div><asp:Button ID="Resolution" runat="server" Text="Resolution" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:Button ID="Attachments" runat="server" Text="Attachments" /></div>
    <div><asp:Button ID="Audit" runat="server" Text="Audit" /></div>
    <div><asp:Button ID="AddNewSetOfRequestFields" runat="server" Text="AddNewSetOfRequestFields" /></div>
    <div><asp:Button ID="Attributes" runat="server" Text="Request Fields" /></div>
    <div><asp:Button ID="Approvals" runat="server" Text="Approvals" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><asp:Button ID="ClearAttributes" runat="server" Text="Clear" /></div>
    <div><asp:Button ID="TasksButton" runat="server" Text="TasksButton" /></div>
  </form>
</body>
</html>
