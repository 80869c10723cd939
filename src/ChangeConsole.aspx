<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.ChangeConsole" %>
<html>
<head>
  <title>ChangeConsole</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="Label1" runat="server" Text="Change Management Console" /></div>
    <div><asp:DataGrid ID="Datagrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" DataKeyField="C2" OnSortCommand="SortResults" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" Text="Sorry, the Search Results were out of date and have been refreshed. Please re-select your entry." /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:Label ID="Label6" runat="server" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Label ID="Label9" runat="server" Text="Late Breaking News..." /></div>
    <div><asp:LinkButton ID="ManagementConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="Changes" runat="server" Text="Manage Change Requests" /></div>
    <div><asp:Button ID="Tasks" runat="server" Text="Manage Task Requests" /></div>
    <div><asp:Panel ID="Panel21" runat="server"></asp:Panel></div>
    <div><asp:ImageButton ID="ImageButton2" runat="server" AlternateText="ImageButton2" /></div>
    <div><asp:ImageButton ID="ImageButton1" runat="server" AlternateText="ImageButton1" /></div>
    <div><asp:ImageButton ID="PreDefinedTasksImageButton" runat="server" AlternateText="PreDefinedTasksImageButton" /></div>
    <div><asp:Button ID="PreDefinedTasks" runat="server" Text="PreDefinedTasks" /></div>
    <div><asp:DataGrid ID="Datagrid4" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="True"></asp:DataGrid></div>
    <div><asp:ImageButton ID="PreDefinedApprovalsImageButton" runat="server" AlternateText="PreDefinedApprovalsImageButton" /></div>
    <div><asp:Button ID="PreDefinedApprovals" runat="server" Text="PreDefinedApprovals" /></div>
    <div><asp:ImageButton ID="PendingApprovalsButton" runat="server" AlternateText="PendingApprovalsButton" /></div>
    <div><asp:Button ID="PendingApprovals" runat="server" Text="View Pending Approvals" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><asp:Button ID="ShowChangeScheduleButton" runat="server" Text="Show Change Schedule" /></div>
    <div><asp:ImageButton ID="ShowChangeScheduleImageButton" runat="server" AlternateText="ShowChangeScheduleImageButton" /></div>
  </form>
</body>
</html>
