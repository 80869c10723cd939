<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.PreDefinedAttribute" %>
<html>
<head>
  <title>PreDefinedAttribute</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="ChangeSettingsLabel" runat="server" Text="Pre-Defined Attribute" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:Button ID="SaveRisk" runat="server" Text="Save" /></div>
    <div><asp:Button ID="DeleteRisk" runat="server" Text="Delete" /></div>
    <div><asp:Button ID="ClearRisk" runat="server" Text="Clear" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:Button ID="PreDefinedApprovalsButton" runat="server" Text="Pre-Defined Approvals" /></div>
    <div><asp:Button ID="Email" runat="server" Text="Pre-Defined Time Codes" /></div>
    <div><asp:Button ID="PreDefinedTasks" runat="server" Text="Pre-Defined Tasks" /></div>
    <div><asp:Button ID="RiskLevelButton" runat="server" Text="Pre-Defined Risk Levels" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="10" DataKeyField="PreDefinedAttributeID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:LinkButton ID="AdministratorConsole" runat="server" Text="Administrator Console" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:Label ID="Label1" runat="server" Text="DBID" /> <asp:TextBox ID="DBID" runat="server" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><asp:Label ID="Attribute" runat="server" /></div>
    <div><asp:Button ID="PreDefinedAttributebutton" runat="server" Text="Pre-Defined Attribute" /></div>
    <div><asp:Label ID="ModuleLabel" runat="server" Text="Module" /> <asp:DropDownList ID="Modules" runat="server"><asp:ListItem>Asset</asp:ListItem><asp:ListItem>Component</asp:ListItem><asp:ListItem>Software</asp:ListItem><asp:ListItem> </asp:ListItem></asp:DropDownList></div>
    <div><asp:Label ID="AttributeValueLabel" runat="server" Text="Attribute Value" /> <asp:TextBox ID="AttributeValue" runat="server" /></div>
    <div><asp:Button ID="Button1" runat="server" Text="Button1" /></div>
    <div><span class="cap">Attribute Name</span> <asp:TextBox ID="AttributeName" runat="server" /></div>
  </form>
</body>
</html>
