<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.TimeReportedHours" %>
<html>
<head>
  <title>Reported Hours</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Button ID="TimeScheduling" runat="server" Text="Calendar" />
      <asp:Button ID="DayTimer" runat="server" Text="Day Timer" />
      <asp:Button ID="SearchButton" runat="server" Text="Search" />
      <asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" />
      <asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:Label ID="TitleLabel" runat="server" Text="Reported Hours" /></div>
    <div><asp:Label ID="TotalHoursLabel" runat="server" /></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AutoGenerateColumns="False" PageSize="20">
      <Columns>
        <asp:BoundColumn DataField="EntryDate" HeaderText="Date" DataFormatString="{0:d}" />
        <asp:BoundColumn DataField="EAModule" HeaderText="Module" />
        <asp:BoundColumn DataField="RecordID" HeaderText="ID" />
        <asp:BoundColumn DataField="Hours" HeaderText="Hours" />
        <asp:BoundColumn DataField="Description" HeaderText="Description" />
      </Columns>
    </asp:DataGrid></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" /></div>
  </form>
</body>
</html>
