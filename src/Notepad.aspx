<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.Notepad" %>
<html>
<head>
  <title>Notepad</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="EnabledLabel" runat="server" Text="Enabled" /> <asp:RadioButtonList ID="Enabled" runat="server"><asp:ListItem Value="Y">Yes</asp:ListItem><asp:ListItem Value="N">No</asp:ListItem></asp:RadioButtonList></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="20" DataKeyField="NotepadID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Button ID="No" runat="server" Enabled="false" Text="No" /></div>
    <div><asp:Button ID="Yes" runat="server" Enabled="false" Text="Yes" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="StartNewIncident" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="ChangeSettings" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:Label ID="ReminderDateLabel" runat="server" Text="Reminder Date" /></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
    <div><asp:Label ID="Label3" runat="server" /></div>
    <div><span class="cap">Note Value</span> <asp:TextBox ID="NoteValue" runat="server" /></div>
    <div><asp:Label ID="Label4" runat="server" /></div>
    <div><asp:Button ID="Search" runat="server" Text="Search" /></div>
    <div><span class="cap">Description</span> <asp:TextBox ID="Description" runat="server" /></div>
    <div><span class="cap">Note Date</span> <asp:TextBox ID="NoteDate" runat="server" /></div>
    <div><span class="cap">Note Agent</span> <asp:DropDownList ID="NoteAgent" runat="server" /></div>
    <div><asp:Button ID="SaveNotepad" runat="server" Text="SaveNotepad" /></div>
    <div><span class="cap">DBID</span> <asp:TextBox ID="DBID" runat="server" /></div>
    <div><asp:Button ID="DeleteNote" runat="server" Text="DeleteNote" /></div>
    <div><asp:Button ID="ClearNote" runat="server" Text="ClearNote" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
  </form>
</body>
</html>
