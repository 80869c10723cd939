<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.PreDefinedTimeCodes" %>
<html>
<head>
  <title>PreDefinedTimeCodes</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:TextBox ID="dbid" runat="server" /></div>
    <div><asp:Label ID="ProductLabel" runat="server" /></div>
    <div><asp:Label ID="DatabaseLabel" runat="server" /></div>
    <div><asp:Button ID="ClearCategorizationInfo" runat="server" Text="Clear" /></div>
    <div><asp:Button ID="SaveCategorization" runat="server" Text="Save" /></div>
    <div><asp:Button ID="DeleteCategorization" runat="server" Text="Delete" /></div>
    <div><asp:Label ID="VersionLabel" runat="server" /></div>
    <div><asp:Label ID="PlatformLabel" runat="server" /></div>
    <div><asp:Label ID="DBIDLabel" runat="server" Text="DBID" /></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><span class="cap">ProductDropDown</span> <asp:DropDownList ID="ProductDropDown" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">VersionDropDown</span> <asp:DropDownList ID="VersionDropDown" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">PlatformDropDown</span> <asp:DropDownList ID="PlatformDropDown" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">DatabaseDropDown</span> <asp:DropDownList ID="DatabaseDropDown" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
    <div><asp:TextBox ID="Product" runat="server" /></div>
    <div><asp:TextBox ID="Version" runat="server" /></div>
    <div><asp:TextBox ID="Platform" runat="server" /></div>
    <div><asp:TextBox ID="Database" runat="server" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="StartNewIncident" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="ChangeSettings" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:TextBox ID="Description" runat="server" /></div>
    <div><asp:Label ID="DescriptionLabel" runat="server" /></div>
    <div><asp:RadioButtonList ID="Enabled" runat="server" /></div>
    <div><asp:Label ID="EnabledLabel" runat="server" /></div>
    <div><asp:Button ID="Button1" runat="server" Text="Button1" /></div>
    <div><asp:Button ID="Change" runat="server" Text="Change" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="SearchButton" /></div>
    <div><asp:Button ID="Tier1Button" runat="server" Text="Tier1Button" /></div>
    <div><asp:Button ID="Tier2Button" runat="server" Text="Tier2Button" /></div>
    <div><asp:Button ID="Tier3Button" runat="server" Text="Tier3Button" /></div>
    <div><asp:Button ID="Tier4Button" runat="server" Text="Tier4Button" /></div>
    <div><asp:LinkButton ID="AdministratorConsole" runat="server" Text="AdministratorConsole" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="20" DataKeyField="TimeCodeID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
  </form>
</body>
</html>
