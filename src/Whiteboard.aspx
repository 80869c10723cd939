<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.Whiteboard" %>
<html>
<head>
  <title>Whiteboard</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:TextBox ID="AddMessage" runat="server" /></div>
    <div><span class="cap">Status</span> <asp:DropDownList ID="Status" runat="server" /></div>
    <div><asp:Label ID="AddMessageLabel" runat="server" /></div>
    <div><asp:Button ID="SaveWhiteboard" runat="server" Text="SaveWhiteboard" /></div>
    <div><asp:Button ID="RefreshWhiteBoard" runat="server" Text="RefreshWhiteBoard" /></div>
    <div><asp:Button ID="DeleteWhiteBoard" runat="server" Text="DeleteWhiteBoard" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:TextBox ID="WhiteboardID" runat="server" /></div>
    <div><asp:Label ID="WhiteboardIDLabel" runat="server" /></div>
    <div><asp:Button ID="Yes" runat="server" Enabled="false" Text="Yes" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="20" DataKeyField="WhiteBoardID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="StartNewIncident" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="ChangeSettings" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
    <div><asp:Button ID="ClearMessageBoard" runat="server" Text="ClearMessageBoard" /></div>
    <div><asp:Button ID="ClearYes" runat="server" Enabled="false" Text="ClearYes" /></div>
    <div><asp:Button ID="ClearNo" runat="server" Enabled="false" Text="ClearNo" /></div>
    <div><asp:Button ID="ShowAgents" runat="server" Text="ShowAgents" /></div>
    <div><asp:Button ID="ShowContacts" runat="server" Text="ShowContacts" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
    <div><asp:Literal ID="Literal1" runat="server" /></div>
    <div><asp:Button ID="DeleteNo" runat="server" Enabled="false" Text="DeleteNo" /></div>
  </form>
</body>
</html>
