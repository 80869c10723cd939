<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.TimeSearch" %>
<%@ Register TagPrefix="CR" Namespace="CrystalDecisions.Web" Assembly="Biz" %>
<html>
<head>
  <title>TimeSearch</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:TextBox ID="Status" runat="server" /></div>
    <div><asp:Label ID="StatusLabel" runat="server" Text="Status" /></div>
    <div><asp:Button ID="QuickSearch" runat="server" Text="Search" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="SearchButton" /></div>
    <div><asp:Label ID="QuickSearchLabel" runat="server" /></div>
    <div><asp:Label ID="StartDateLabel" runat="server" /></div>
    <div><asp:Label ID="EndDateLabel" runat="server" /></div>
    <div><span class="cap">EDate</span> <asp:TextBox ID="EDate" runat="server" /></div>
    <div><span class="cap">SDate</span> <asp:TextBox ID="SDate" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="20" DataKeyField="C2" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="ChangeSettings" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:Button ID="Change" runat="server" Text="Change" /></div>
    <div><span class="cap">Agents</span> <asp:DropDownList ID="Agents" runat="server" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:Button ID="Button1" runat="server" Text="Button1" /></div>
    <div><asp:Button ID="ShowToday" runat="server" Text="Today" /></div>
    <div><asp:Button ID="ShowWeek" runat="server" Text="ShowWeek" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:Button ID="PrintTimesheet" runat="server" Text="Print Timesheet" /></div>
    <div><asp:Button ID="PrintDetailReport" runat="server" Text="Print Detail Report" /></div>
    <div><CR:CrystalReportViewer ID="CrystalReportViewer1" runat="server" /></div>
    <div><asp:Button ID="TimeScheduling" runat="server" Text="Calendar" /></div>
    <div><asp:Button ID="DayTimer" runat="server" Text="Day Timer" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
    <div><asp:Label ID="WarningLabel" runat="server" Text="Warning" /></div>
  </form>
</body>
</html>
