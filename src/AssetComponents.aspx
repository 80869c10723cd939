<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.AssetComponents" %>
<html>
<head>
  <title>AssetComponents</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Button ID="ClearButton" runat="server" Text="Clear" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" DataKeyField="C4" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="Components" runat="server" Text="Components" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:Panel ID="Panel2" runat="server"></asp:Panel></div>
    <div><asp:Label ID="AssetComponentsLabel" runat="server" Text="Asset Components" /></div>
    <div><asp:Button ID="AvailableComponents" runat="server" Text="Show Available Components" /></div>
    <div><asp:LinkButton ID="GoBack" runat="server" Text="Go Back" /></div>
    <div><span class="cap">Text Box 1</span> <asp:TextBox ID="TextBox1" runat="server" /></div>
    <div><asp:Button ID="Attachments" runat="server" Text="Attachments" /></div>
    <div><asp:Button ID="RemoveComponent" runat="server" Text="Remove Component" /></div>
    <div><asp:Button ID="YesClick" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="NoClick" runat="server" Text="No" /></div>
    <div><asp:LinkButton ID="CreateNewAsset" runat="server" Text="Create New Asset" /></div>
    <div><asp:Button ID="AddComponent" runat="server" Text="Add Component" /></div>
    <div><asp:Button ID="Asset" runat="server" Text="Asset" /></div>
    <div><asp:Button ID="Attributes" runat="server" Text="Attributes" /></div>
    <div><asp:Button ID="Audit" runat="server" Text="Audit" /></div>
    <div><asp:LinkButton ID="CreateNewComponent" runat="server" Text="Create New Component" /></div>
    <div><asp:Button ID="Schedule" runat="server" Text="Schedule" /></div>
    <div><asp:Button ID="Finances" runat="server" Text="Finances" /></div>
    <div><asp:LinkButton ID="AssetConsole" runat="server" Text="Asset Console" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:Button ID="ShowSoftware" runat="server" Text="Show Installed Licenses" /></div>
    <div><asp:Button ID="ShowComponents" runat="server" Text="Show Assets Components" /></div>
    <div><asp:Button ID="ShowAvailableLicenses" runat="server" Text="Show Available Licenses" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
    <div><asp:Button ID="Licenses" runat="server" Text="Licenses" /></div>
  </form>
</body>
</html>
