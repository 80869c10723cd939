<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.categorization" %>
<html>
<head>
  <title>Categorization</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="DBIDLabel" runat="server" Text="DBID" /> <asp:TextBox ID="dbid" runat="server" /></div>
    <div><asp:Label ID="CategoryHelpInfo" runat="server" /></div>
    <div><asp:Button ID="ClearCategorizationInfo" runat="server" Text="ClearCategorizationInfo" /></div>
    <div><asp:Button ID="SaveCategorization" runat="server" Text="SaveCategorization" /></div>
    <div><asp:Button ID="DeleteCategorization" runat="server" Text="DeleteCategorization" /></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><span class="cap">Product</span> <asp:DropDownList ID="ProductDropDown" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Version</span> <asp:DropDownList ID="VersionDropDown" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Platform</span> <asp:DropDownList ID="PlatformDropDown" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Database</span> <asp:DropDownList ID="DatabaseDropDown" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Company</span> <asp:DropDownList ID="CompanyDropDown" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
    <div><asp:Label ID="ProductLabel" runat="server" Text="Product" /> <asp:TextBox ID="Product" runat="server" /></div>
    <div><asp:Label ID="VersionLabel" runat="server" Text="Version" /> <asp:TextBox ID="Version" runat="server" /></div>
    <div><asp:Label ID="Label3" runat="server" /></div>
    <div><asp:Label ID="PlatformLabel" runat="server" Text="Platform" /> <asp:TextBox ID="Platform" runat="server" /></div>
    <div><asp:Label ID="DatabaseLabel" runat="server" Text="Database" /> <asp:TextBox ID="Database" runat="server" /></div>
    <div><asp:Label ID="CompanyLabel" runat="server" Text="Company" /> <asp:TextBox ID="Company" runat="server" /></div>
    <div><asp:Label ID="Label4" runat="server" /></div>
    <div><asp:Label ID="Label5" runat="server" /></div>
    <div><asp:Label ID="Label6" runat="server" /></div>
    <div><asp:Label ID="Label7" runat="server" /></div>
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
    <div><asp:Button ID="Auditing" runat="server" Text="Auditing" /></div>
    <div><asp:Button ID="Escalations" runat="server" Text="Escalations" /></div>
    <div><asp:Button ID="Notifications" runat="server" Text="Notifications" /></div>
    <div><asp:Button ID="AgentAssignments" runat="server" Text="AgentAssignments" /></div>
    <div><asp:Button ID="GroupAssignments" runat="server" Text="GroupAssignments" /></div>
    <div><asp:Button ID="Categorizations" runat="server" Text="Categorizations" /></div>
    <div><asp:Button ID="Groups" runat="server" Text="Groups" /></div>
    <div><asp:Button ID="Agent" runat="server" Text="Agent" /></div>
    <div><asp:Button ID="ShowGroups" runat="server" Text="ShowGroups" /></div>
    <div><asp:Button ID="ShowCompany" runat="server" Text="ShowCompany" /></div>
    <div><span class="cap">EA Module</span> <asp:DropDownList ID="EAModule" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Label8" runat="server" /></div>
    <div><asp:LinkButton ID="AdministratorConsole" runat="server" Text="AdministratorConsole" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:Button ID="SaveCopyToNew" runat="server" Text="SaveCopyToNew" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
    <div><asp:Button ID="Search" runat="server" Text="Search" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="20" DataKeyField="CategorizationID" OnSortCommand="SortResults" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
  </form>
</body>
</html>
