<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.ContactSearch" %>
<html>
<head>
  <title>My Incidents</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="Label1" runat="server" Text="My Open Incidents" Font-Bold="True" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /> <asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AutoGenerateColumns="False" PageSize="20" DataKeyField="IncidentID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /> <asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
  </form>
</body>
</html>
