<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.ProjectConsole" %>
<html>
<head>
  <title>ProjectConsole</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="Label1" runat="server" Text="Project Management Console" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:Label ID="Label6" runat="server" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="StartNewIncident" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Label ID="Label9" runat="server" Text="Late Breaking News" /></div>
    <div><asp:LinkButton ID="QuickTicket" runat="server" Text="QuickTicket" /></div>
    <div><asp:LinkButton ID="ManagementConsole" runat="server" Text="Main Console" /></div>
    <div><asp:LinkButton ID="Linkbutton6" runat="server" Text="Linkbutton6" /></div>
    <div><asp:Button ID="Project" runat="server" Text="Search for Projects" /></div>
    <div><asp:Panel ID="Panel21" runat="server"></asp:Panel></div>
    <div><asp:ImageButton ID="ImageButton2" runat="server" AlternateText="ImageButton2" /></div>
    <div><asp:ImageButton ID="Imagebutton1" runat="server" AlternateText="Imagebutton1" /></div>
    <div><asp:ImageButton ID="Imagebutton3" runat="server" AlternateText="Imagebutton3" /></div>
    <div><asp:ImageButton ID="Imagebutton4" runat="server" AlternateText="Imagebutton4" /></div>
    <div><asp:Button ID="Button1" runat="server" Text="Late Projects" /></div>
    <div><asp:Button ID="Button2" runat="server" Text="Button2" /></div>
    <div><asp:Button ID="Button3" runat="server" Text="Projects Awaiting Approval" /></div>
    <div><asp:ImageButton ID="Imagebutton5" runat="server" AlternateText="Imagebutton5" /></div>
    <div><asp:Button ID="Button4" runat="server" Text="Create a New Project" /></div>
    <div><asp:DataGrid ID="Datagrid4" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="10" DataKeyField="C1" OnItemCommand="Datagrid4_Click"></asp:DataGrid></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="NumLabel" runat="server" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
  </form>
</body>
</html>
