<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.ComponentAsset" %>
<html>
<head>
  <title>ComponentAsset</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Button ID="ClearButton" runat="server" Text="Clear" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="20" DataKeyField="C1" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:Panel ID="Panel2" runat="server"></asp:Panel></div>
    <div><asp:LinkButton ID="GoBack" runat="server" Text="Go Back" /></div>
    <div><span class="cap">Text Box 1</span> <asp:TextBox ID="TextBox1" runat="server" /></div>
    <div><asp:Button ID="Attachments" runat="server" Text="Attachments" /></div>
    <div><asp:Button ID="YesClick" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="NoClick" runat="server" Text="No" /></div>
    <div><asp:LinkButton ID="CreateNewAsset" runat="server" Text="Create New Asset" /></div>
    <div><asp:Button ID="Asset" runat="server" Text="Asset" /></div>
    <div><asp:Button ID="Attributes" runat="server" Text="Attributes" /></div>
    <div><asp:Button ID="Audit" runat="server" Text="Audit" /></div>
    <div><asp:LinkButton ID="CreateNewComponent" runat="server" Text="Create New Component" /></div>
    <div><asp:Button ID="Finances" runat="server" Text="Finances" /></div>
    <div><asp:Button ID="Component" runat="server" Text="Component" /></div>
    <div><asp:Label ID="ComponentsAssetLabel" runat="server" Text="Asset for Component" /></div>
    <div><asp:Button ID="AvailableAssets" runat="server" Text="Available Assets" /></div>
    <div><asp:Button ID="RemoveAsset" runat="server" Text="Remove Asset" /></div>
    <div><asp:Button ID="AddAsset" runat="server" Text="Add Asset" /></div>
    <div><asp:LinkButton ID="AssetConsole" runat="server" Text="Asset Console" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
  </form>
</body>
</html>
