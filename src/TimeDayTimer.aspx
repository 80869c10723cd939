<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.TimeDayTimer" %>
<html>
<head>
  <title>TimeDayTimer</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="SaveSchedule" runat="server" Text="Save" /></div>
    <div><asp:Button ID="ClearSchedule" runat="server" Text="ClearSchedule" /></div>
    <div><asp:Button ID="RemoveSchedule" runat="server" Text="RemoveSchedule" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" /></div>
    <div><asp:Button ID="Change" runat="server" Text="Reported Hours" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
    <div><asp:Label ID="Label3" runat="server" Text="Time" /></div>
    <div><asp:Label ID="Label15" runat="server" /></div>
    <div><asp:Button ID="DayTimer" runat="server" Text="Day Timer" /></div>
    <div><asp:Button ID="Button2" runat="server" Text="Calendar" /></div>
    <div><span class="cap">Calendar 1</span> <asp:Calendar ID="Calendar1" runat="server" /></div>
    <div><asp:Button ID="NextDay" runat="server" Text="Next" /></div>
    <div><asp:Button ID="PreviousDay" runat="server" Text="Previous" /></div>
    <div><asp:Label ID="DayTimerLabel" runat="server" /></div>
    <table>
      <tr><th></th><th><asp:Label ID="DescriptionLabel" runat="server" Text="Description" /></th><th><asp:Label ID="ScheduledDurationLabel" runat="server" Text="Duration" /></th><th><asp:Label ID="ScheduleTypeLabel" runat="server" Text="Schedule Type" /></th></tr>
      <tr><td><asp:Label ID="T1" runat="server" /></td><td><asp:TextBox ID="D1" runat="server" Columns="50" /></td><td><asp:TextBox ID="Duration1" runat="server" Columns="6" /></td><td><asp:DropDownList ID="EntryType1" runat="server" /></td></tr>
      <tr><td><asp:Label ID="T2" runat="server" /></td><td><asp:TextBox ID="D2" runat="server" Columns="50" /></td><td><asp:TextBox ID="Duration2" runat="server" Columns="6" /></td><td><asp:DropDownList ID="EntryType2" runat="server" /></td></tr>
      <tr><td><asp:Label ID="T3" runat="server" /></td><td><asp:TextBox ID="D3" runat="server" Columns="50" /></td><td><asp:TextBox ID="Duration3" runat="server" Columns="6" /></td><td><asp:DropDownList ID="EntryType3" runat="server" /></td></tr>
      <tr><td><asp:Label ID="T4" runat="server" /></td><td><asp:TextBox ID="D4" runat="server" Columns="50" /></td><td><asp:TextBox ID="Duration4" runat="server" Columns="6" /></td><td><asp:DropDownList ID="EntryType4" runat="server" /></td></tr>
      <tr><td><asp:Label ID="T5" runat="server" /></td><td><asp:TextBox ID="D5" runat="server" Columns="50" /></td><td><asp:TextBox ID="Duration5" runat="server" Columns="6" /></td><td><asp:DropDownList ID="EntryType5" runat="server" /></td></tr>
      <tr><td><asp:Label ID="T6" runat="server" /></td><td><asp:TextBox ID="D6" runat="server" Columns="50" /></td><td><asp:TextBox ID="Duration6" runat="server" Columns="6" /></td><td><asp:DropDownList ID="EntryType6" runat="server" /></td></tr>
      <tr><td><asp:Label ID="T7" runat="server" /></td><td><asp:TextBox ID="D7" runat="server" Columns="50" /></td><td><asp:TextBox ID="Duration7" runat="server" Columns="6" /></td><td><asp:DropDownList ID="EntryType7" runat="server" /></td></tr>
      <tr><td><asp:Label ID="T8" runat="server" /></td><td><asp:TextBox ID="D8" runat="server" Columns="50" /></td><td><asp:TextBox ID="Duration8" runat="server" Columns="6" /></td><td><asp:DropDownList ID="EntryType8" runat="server" /></td></tr>
      <tr><td><asp:Label ID="T9" runat="server" /></td><td><asp:TextBox ID="D9" runat="server" Columns="50" /></td><td><asp:TextBox ID="Duration9" runat="server" Columns="6" /></td><td><asp:DropDownList ID="EntryType9" runat="server" /></td></tr>
      <tr><td><asp:Label ID="T10" runat="server" /></td><td><asp:TextBox ID="D10" runat="server" Columns="50" /></td><td><asp:TextBox ID="Duration10" runat="server" Columns="6" /></td><td><asp:DropDownList ID="EntryType10" runat="server" /></td></tr>
      <tr><td><asp:Label ID="T11" runat="server" /></td><td><asp:TextBox ID="D11" runat="server" Columns="50" /></td><td><asp:TextBox ID="Duration11" runat="server" Columns="6" /></td><td><asp:DropDownList ID="EntryType11" runat="server" /></td></tr>
      <tr><td><asp:Label ID="T12" runat="server" /></td><td><asp:TextBox ID="D12" runat="server" Columns="50" /></td><td><asp:TextBox ID="Duration12" runat="server" Columns="6" /></td><td><asp:DropDownList ID="EntryType12" runat="server" /></td></tr>
      <tr><td><asp:Label ID="T13" runat="server" /></td><td><asp:TextBox ID="D13" runat="server" Columns="50" /></td><td><asp:TextBox ID="Duration13" runat="server" Columns="6" /></td><td><asp:DropDownList ID="EntryType13" runat="server" /></td></tr>
      <tr><td><asp:Label ID="T14" runat="server" /></td><td><asp:TextBox ID="D14" runat="server" Columns="50" /></td><td><asp:TextBox ID="Duration14" runat="server" Columns="6" /></td><td><asp:DropDownList ID="EntryType14" runat="server" /></td></tr>
      <tr><td><asp:Label ID="T15" runat="server" /></td><td><asp:TextBox ID="D15" runat="server" Columns="50" /></td><td><asp:TextBox ID="Duration15" runat="server" Columns="6" /></td><td><asp:DropDownList ID="EntryType15" runat="server" /></td></tr>
      <tr><td><asp:Label ID="T16" runat="server" /></td><td><asp:TextBox ID="D16" runat="server" Columns="50" /></td><td><asp:TextBox ID="Duration16" runat="server" Columns="6" /></td><td><asp:DropDownList ID="EntryType16" runat="server" /></td></tr>
      <tr><td><asp:Label ID="T17" runat="server" /></td><td><asp:TextBox ID="D17" runat="server" Columns="50" /></td><td><asp:TextBox ID="Duration17" runat="server" Columns="6" /></td><td><asp:DropDownList ID="EntryType17" runat="server" /></td></tr>
      <tr><td><asp:Label ID="T18" runat="server" /></td><td><asp:TextBox ID="D18" runat="server" Columns="50" /></td><td><asp:TextBox ID="Duration18" runat="server" Columns="6" /></td><td><asp:DropDownList ID="EntryType18" runat="server" /></td></tr>
      <tr><td><asp:Label ID="T19" runat="server" /></td><td><asp:TextBox ID="D19" runat="server" Columns="50" /></td><td><asp:TextBox ID="Duration19" runat="server" Columns="6" /></td><td><asp:DropDownList ID="EntryType19" runat="server" /></td></tr>
      <tr><td><asp:Label ID="T20" runat="server" /></td><td><asp:TextBox ID="D20" runat="server" Columns="50" /></td><td><asp:TextBox ID="Duration20" runat="server" Columns="6" /></td><td><asp:DropDownList ID="EntryType20" runat="server" /></td></tr>
      <tr><td><asp:Label ID="T21" runat="server" /></td><td><asp:TextBox ID="D21" runat="server" Columns="50" /></td><td><asp:TextBox ID="Duration21" runat="server" Columns="6" /></td><td><asp:DropDownList ID="EntryType21" runat="server" /></td></tr>
      <tr><td><asp:Label ID="T22" runat="server" /></td><td><asp:TextBox ID="D22" runat="server" Columns="50" /></td><td><asp:TextBox ID="Duration22" runat="server" Columns="6" /></td><td><asp:DropDownList ID="EntryType22" runat="server" /></td></tr>
      <tr><td><asp:Label ID="T23" runat="server" /></td><td><asp:TextBox ID="D23" runat="server" Columns="50" /></td><td><asp:TextBox ID="Duration23" runat="server" Columns="6" /></td><td><asp:DropDownList ID="EntryType23" runat="server" /></td></tr>
      <tr><td><asp:Label ID="T24" runat="server" /></td><td><asp:TextBox ID="D24" runat="server" Columns="50" /></td><td><asp:TextBox ID="Duration24" runat="server" Columns="6" /></td><td><asp:DropDownList ID="EntryType24" runat="server" /></td></tr>
      <tr><td><asp:Label ID="T25" runat="server" /></td><td><asp:TextBox ID="D25" runat="server" Columns="50" /></td><td><asp:TextBox ID="Duration25" runat="server" Columns="6" /></td><td><asp:DropDownList ID="EntryType25" runat="server" /></td></tr>
    </table>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
  </form>
</body>
</html>
