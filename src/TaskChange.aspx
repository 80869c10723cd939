<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.TaskChange" %>
<html>
<head>
  <title>TaskChange</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Button ID="YesDeleteIncidentButton" runat="server" Text="YesDeleteIncidentButton" /></div>
    <div><asp:Button ID="NoDeleteIncidentButton" runat="server" Text="NoDeleteIncidentButton" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
    <div><span class="cap">Attachments</span> <asp:ListBox ID="Attachments" runat="server" /></div>
    <div><asp:LinkButton ID="LinkButton3" runat="server" Text="LinkButton3" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="My Change Requests" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="ChangeButton" runat="server" Text="Change" /></div>
    <div><asp:Button ID="TasksButton" runat="server" Text="Task" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="20" DataKeyField="ChangeID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" Text="No Change Requests found that meet this criteria" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="ChangeTasksLabel" runat="server" Text="Task Changes" /></div>
    <div><asp:LinkButton ID="ChangeConsole" runat="server" Text="Change Console" /></div>
    <div><asp:Button ID="Worklogs" runat="server" Text="Worklogs" /></div>
    <div><asp:Button ID="AttachmentsButton" runat="server" Text="Attachments" /></div>
    <div><asp:Button ID="AuditButton" runat="server" Text="Audit" /></div>
    <div><asp:LinkButton ID="NewTask" runat="server" Text="NewTask" /></div>
    <div><asp:Button ID="RemoveTask" runat="server" Text="Remove Change" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:LinkButton ID="MyTaskRequests" runat="server" Text="My Task Requests" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
  </form>
</body>
</html>
