<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.PreDefinedTimeCodes" %>
<html>
<head>
  <title>PreDefinedTimeCodes</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="DBIDLabel" runat="server" Text="DBID" /> <asp:TextBox ID="dbid" runat="server" /></div>
    <div><asp:Button ID="ClearCategorizationInfo" runat="server" Text="Clear" /></div>
    <div><asp:Button ID="SaveCategorization" runat="server" Text="Save" /></div>
    <div><asp:Button ID="DeleteCategorization" runat="server" Text="Delete" /></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="Label1" runat="server" Text="Pre-Defined Time Codes" /></div>
    <div><span class="cap">Product</span> <asp:DropDownList ID="ProductDropDown" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Version</span> <asp:DropDownList ID="VersionDropDown" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Platform</span> <asp:DropDownList ID="PlatformDropDown" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Database</span> <asp:DropDownList ID="DatabaseDropDown" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Label2" runat="server" Text="Select Existing..." /></div>
    <div><asp:Label ID="ProductLabel" runat="server" Text="Tier 1" /> <asp:TextBox ID="Product" runat="server" /></div>
    <div><asp:Label ID="VersionLabel" runat="server" Text="Tier 2" /> <asp:TextBox ID="Version" runat="server" /></div>
    <div><asp:Label ID="PlatformLabel" runat="server" Text="Tier 3" /> <asp:TextBox ID="Platform" runat="server" /></div>
    <div><asp:Label ID="DatabaseLabel" runat="server" Text="Tier 4" /> <asp:TextBox ID="Database" runat="server" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="StartNewIncident" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="My Open Incidents" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="Priority 1 Incidents" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Label ID="DescriptionLabel" runat="server" Text="Description" /> <asp:TextBox ID="Description" runat="server" /></div>
    <div><asp:Label ID="EnabledLabel" runat="server" Text="Enabled" /> <asp:RadioButtonList ID="Enabled" runat="server" /></div>
    <div><asp:Button ID="Button1" runat="server" Text="Time Codes" /></div>
    <div><asp:Button ID="Change" runat="server" Text="Time Entries" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
    <div><asp:Button ID="Tier1Button" runat="server" Text="Tier1Button" /></div>
    <div><asp:Button ID="Tier2Button" runat="server" Text="Tier2Button" /></div>
    <div><asp:Button ID="Tier3Button" runat="server" Text="Tier3Button" /></div>
    <div><asp:Button ID="Tier4Button" runat="server" Text="Tier4Button" /></div>
    <div><asp:LinkButton ID="AdministratorConsole" runat="server" Text="AdministratorConsole" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="20" DataKeyField="TimeCodeID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
  </form>
</body>
</html>
