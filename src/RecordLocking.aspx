<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.recordlocking" %>
<html>
<head>
  <title>RecordLocking</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Button ID="DeleteAllRecordLocks" runat="server" Text="DeleteAllRecordLocks" /></div>
    <div><asp:Button ID="DeleteRecordLock" runat="server" Text="DeleteRecordLock" /></div>
    <div><asp:Label ID="MinutesLabel" runat="server" Text="Minutes" /></div>
    <div><asp:Button ID="SaveRecordLockConfig" runat="server" Text="SaveRecordLockConfig" /></div>
    <div><asp:Label ID="RecordlockTimeoutLabel" runat="server" Text="Recordlock Timeout" /></div>
    <div><span class="cap">Record Lock Timeout Interval</span> <asp:TextBox ID="RecordLockTimeoutInterval" runat="server" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="20" DataKeyField="EAModuleID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Button ID="No" runat="server" Enabled="false" Text="No" /></div>
    <div><asp:Button ID="Yes" runat="server" Enabled="false" Text="Yes" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="StartNewIncident" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="ChangeSettings" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:HyperLink ID="HelpLink" runat="server" Text="HelpLink" NavigateUrl="#" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:Button ID="AgentLogin" runat="server" Text="AgentLogin" /></div>
    <div><asp:Button ID="Email" runat="server" Text="Email" /></div>
    <div><asp:Button ID="Settings" runat="server" Text="Settings" /></div>
    <div><asp:Button ID="Licensing" runat="server" Text="Licensing" /></div>
    <div><asp:Button ID="Button1" runat="server" Text="Button1" /></div>
    <div><asp:Button ID="SystemMessages" runat="server" Text="SystemMessages" /></div>
    <div><asp:Label ID="RecordLockingEnabledLabel" runat="server" Text="Record Locking Enabled" /> <asp:RadioButtonList ID="RecordLockingEnabled" runat="server"><asp:ListItem>Yes</asp:ListItem><asp:ListItem>No</asp:ListItem></asp:RadioButtonList></div>
    <div><asp:Button ID="AllYes" runat="server" Enabled="false" Text="AllYes" /></div>
    <div><asp:Button ID="AllNo" runat="server" Enabled="false" Text="AllNo" /></div>
    <div><asp:LinkButton ID="AdministratorConsole" runat="server" Text="AdministratorConsole" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><span class="cap">dbid</span> <asp:TextBox ID="dbid" runat="server" /></div>
  </form>
</body>
</html>
