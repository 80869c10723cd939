<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.TimeSearch" %>
<%@ Register TagPrefix="CR" Namespace="CrystalDecisions.Web" Assembly="Biz" %>
<html>
<head>
  <title>TimeSearch</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="StatusLabel" runat="server" Text="Status" /> <asp:TextBox ID="Status" runat="server" /></div>
    <div><asp:Button ID="QuickSearch" runat="server" Text="Search" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
    <div><asp:Label ID="QuickSearchLabel" runat="server" Text="Time Entry Search" /></div>
    <div><asp:Label ID="EndDateLabel" runat="server" Text="End Date" /> <asp:TextBox ID="EDate" runat="server" /></div>
    <div><asp:Label ID="StartDateLabel" runat="server" Text="Start Date" /> <asp:TextBox ID="SDate" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="20" DataKeyField="C2" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="Change" runat="server" Text="Reported Hours" /></div>
    <div><asp:Label ID="Label1" runat="server" Text="Select Agent" /> <asp:DropDownList ID="Agents" runat="server" /></div>
    <div><asp:Button ID="Button1" runat="server" Text="Time Codes" /></div>
    <div><asp:Button ID="ShowToday" runat="server" Text="Show My Hours For Today" /></div>
    <div><asp:Button ID="ShowWeek" runat="server" Text="ShowWeek" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:Button ID="PrintTimesheet" runat="server" Text="Print Monthly Timesheet" /></div>
    <div><asp:Button ID="PrintDetailReport" runat="server" Text="Print Detailed Activity Report" /></div>
    <div><CR:CrystalReportViewer ID="CrystalReportViewer1" runat="server" /></div>
    <div><asp:Button ID="TimeScheduling" runat="server" Text="Calendar" /></div>
    <div><asp:Button ID="DayTimer" runat="server" Text="Day Timer" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><asp:Label ID="WarningLabel" runat="server" Text="Warning" /></div>
  </form>
</body>
</html>
