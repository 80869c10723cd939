<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.Whiteboard" %>
<html>
<head>
  <title>Whiteboard</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="AddMessageLabel" runat="server" Text="Add Message" /> <asp:TextBox ID="AddMessage" runat="server" /></div>
    <div><span class="cap">Status</span> <asp:DropDownList ID="Status" runat="server" /></div>
    <div><asp:Button ID="SaveWhiteboard" runat="server" Text="Save Message to WhiteBoard" /></div>
    <div><asp:Button ID="RefreshWhiteBoard" runat="server" Text="Refresh White Board" /></div>
    <div><asp:Button ID="DeleteWhiteBoard" runat="server" Text="Delete Message" /></div>
    <div><asp:Label ID="Label1" runat="server" Text="Select Status / Agent / Contact" /></div>
    <div><asp:Label ID="WhiteboardIDLabel" runat="server" Text="Whiteboard ID" /> <asp:TextBox ID="WhiteboardID" runat="server" /></div>
    <div><asp:Button ID="Yes" runat="server" Enabled="false" Text="Yes" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="20" DataKeyField="WhiteBoardID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="StartNewIncident" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Label ID="Label2" runat="server" Text="Whiteboard" /></div>
    <div><asp:Button ID="ClearMessageBoard" runat="server" Text="Clear My Message Board" /></div>
    <div><asp:Button ID="ClearYes" runat="server" Enabled="false" Text="Yes" /></div>
    <div><asp:Button ID="ClearNo" runat="server" Enabled="false" Text="No" /></div>
    <div><asp:Button ID="ShowAgents" runat="server" Text="Show Agents" /></div>
    <div><asp:Button ID="ShowContacts" runat="server" Text="Show Contacts" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><asp:Literal ID="Literal1" runat="server" /></div>
    <div><asp:Button ID="DeleteNo" runat="server" Enabled="false" Text="No" /></div>
  </form>
</body>
</html>
