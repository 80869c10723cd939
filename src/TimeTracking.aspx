<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.TimeCalendar" %>
<%@ Register TagPrefix="CR" Namespace="CrystalDecisions.Web" Assembly="Biz" %>
<html>
<head>
  <title>TimeTracking</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="StatusLabel" runat="server" Text="Status" /> <asp:TextBox ID="Status" runat="server" /></div>
    <div><asp:Button ID="ShowChangeSchedule" runat="server" Text="Show Change Schedule" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="Change" runat="server" Text="Reported Hours" /></div>
    <div><asp:Label ID="Label1" runat="server" Text="Select Agent" /> <asp:DropDownList ID="Agents" runat="server" /></div>
    <div><asp:Button ID="ShowToday" runat="server" Text="Show my Hours Today" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:Button ID="PrintTimesheet" runat="server" Text="Print Monthly Timesheet" /></div>
    <div><asp:Button ID="PrintDetailReport" runat="server" Text="Print My Schedule" /></div>
    <div><CR:CrystalReportViewer ID="CrystalReportViewer1" runat="server" /></div>
    <div><asp:Button ID="NextMonth" runat="server" Text="Next Month -&gt;" /></div>
    <div><asp:Button ID="PreviousMonth" runat="server" Text="&lt;- Previous Month" /></div>
    <div><asp:Button ID="DayTimer" runat="server" Text="Day Timer" /></div>
    <div><asp:Button ID="Button2" runat="server" Text="Calendar" /></div>
    <div><asp:Button ID="ShowBillableHours" runat="server" Text="Show All Reported Hours" /></div>
    <div><asp:Button ID="ShowDayTimerCount" runat="server" Text="Show Day Timer Count" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><asp:LinkButton ID="BackToChange" runat="server" Text="BackToChange" /></div>
    <div><asp:Button ID="ShowMySchedule" runat="server" Text="Show My Schedule" /></div>
    <div><asp:Label ID="MonthLabel" runat="server" /></div>
    <table border="1" cellspacing="0" style="border-collapse:collapse">
      <tr><th><asp:Label ID="Sunday" runat="server" Text="Sunday" /></th><th><asp:Label ID="Monday" runat="server" Text="Monday" /></th><th><asp:Label ID="Tuesday" runat="server" Text="Tuesday" /></th><th><asp:Label ID="Wednesday" runat="server" Text="Wednesday" /></th><th><asp:Label ID="Thursday" runat="server" Text="Thursday" /></th><th><asp:Label ID="Friday" runat="server" Text="Friday" /></th><th><asp:Label ID="Saturday" runat="server" Text="Saturday" /></th></tr>
      <tr>
        <td valign="top"><asp:Panel ID="C11Panel" runat="server" Width="110px" Height="70px"><asp:LinkButton ID="C11" runat="server" /><br /><asp:LinkButton ID="C11TotalEntries" runat="server" /><br /><asp:LinkButton ID="C11TotalHours" runat="server" /></asp:Panel></td>
        <td valign="top"><asp:Panel ID="C12Panel" runat="server" Width="110px" Height="70px"><asp:LinkButton ID="C12" runat="server" /><br /><asp:LinkButton ID="C12TotalEntries" runat="server" /><br /><asp:LinkButton ID="C12TotalHours" runat="server" /></asp:Panel></td>
        <td valign="top"><asp:Panel ID="C13Panel" runat="server" Width="110px" Height="70px"><asp:LinkButton ID="C13" runat="server" /><br /><asp:LinkButton ID="C13TotalEntries" runat="server" /><br /><asp:LinkButton ID="C13TotalHours" runat="server" /></asp:Panel></td>
        <td valign="top"><asp:Panel ID="C14Panel" runat="server" Width="110px" Height="70px"><asp:LinkButton ID="C14" runat="server" /><br /><asp:LinkButton ID="C14TotalEntries" runat="server" /><br /><asp:LinkButton ID="C14TotalHours" runat="server" /></asp:Panel></td>
        <td valign="top"><asp:Panel ID="C15Panel" runat="server" Width="110px" Height="70px"><asp:LinkButton ID="C15" runat="server" /><br /><asp:LinkButton ID="C15TotalEntries" runat="server" /><br /><asp:LinkButton ID="C15TotalHours" runat="server" /></asp:Panel></td>
        <td valign="top"><asp:Panel ID="C16Panel" runat="server" Width="110px" Height="70px"><asp:LinkButton ID="c16" runat="server" /><br /><asp:LinkButton ID="C16TotalEntries" runat="server" /><br /><asp:LinkButton ID="C16TotalHours" runat="server" /></asp:Panel></td>
        <td valign="top"><asp:Panel ID="C17Panel" runat="server" Width="110px" Height="70px"><asp:LinkButton ID="C17" runat="server" /><br /><asp:LinkButton ID="C17TotalEntries" runat="server" /><br /><asp:LinkButton ID="C17TotalHours" runat="server" /></asp:Panel></td>
      </tr>
      <tr>
        <td valign="top"><asp:Panel ID="C21Panel" runat="server" Width="110px" Height="70px"><asp:LinkButton ID="C21" runat="server" /><br /><asp:LinkButton ID="C21TotalEntries" runat="server" /><br /><asp:LinkButton ID="C21TotalHours" runat="server" /></asp:Panel></td>
        <td valign="top"><asp:Panel ID="C22Panel" runat="server" Width="110px" Height="70px"><asp:LinkButton ID="C22" runat="server" /><br /><asp:LinkButton ID="C22TotalEntries" runat="server" /><br /><asp:LinkButton ID="C22TotalHours" runat="server" /></asp:Panel></td>
        <td valign="top"><asp:Panel ID="C23Panel" runat="server" Width="110px" Height="70px"><asp:LinkButton ID="C23" runat="server" /><br /><asp:LinkButton ID="C23TotalEntries" runat="server" /><br /><asp:LinkButton ID="C23TotalHours" runat="server" /></asp:Panel></td>
        <td valign="top"><asp:Panel ID="C24Panel" runat="server" Width="110px" Height="70px"><asp:LinkButton ID="C24" runat="server" /><br /><asp:LinkButton ID="C24TotalEntries" runat="server" /><br /><asp:LinkButton ID="C24TotalHours" runat="server" /></asp:Panel></td>
        <td valign="top"><asp:Panel ID="C25Panel" runat="server" Width="110px" Height="70px"><asp:LinkButton ID="C25" runat="server" /><br /><asp:LinkButton ID="C25TotalEntries" runat="server" /><br /><asp:LinkButton ID="C25TotalHours" runat="server" /></asp:Panel></td>
        <td valign="top"><asp:Panel ID="C26Panel" runat="server" Width="110px" Height="70px"><asp:LinkButton ID="C26" runat="server" /><br /><asp:LinkButton ID="C26TotalEntries" runat="server" /><br /><asp:LinkButton ID="C26TotalHours" runat="server" /></asp:Panel></td>
        <td valign="top"><asp:Panel ID="C27Panel" runat="server" Width="110px" Height="70px"><asp:LinkButton ID="C27" runat="server" /><br /><asp:LinkButton ID="C27TotalEntries" runat="server" /><br /><asp:LinkButton ID="C27TotalHours" runat="server" /></asp:Panel></td>
      </tr>
      <tr>
        <td valign="top"><asp:Panel ID="C31Panel" runat="server" Width="110px" Height="70px"><asp:LinkButton ID="C31" runat="server" /><br /><asp:LinkButton ID="C31TotalEntries" runat="server" /><br /><asp:LinkButton ID="C31TotalHours" runat="server" /></asp:Panel></td>
        <td valign="top"><asp:Panel ID="C32Panel" runat="server" Width="110px" Height="70px"><asp:LinkButton ID="C32" runat="server" /><br /><asp:LinkButton ID="C32TotalEntries" runat="server" /><br /><asp:LinkButton ID="C32TotalHours" runat="server" /></asp:Panel></td>
        <td valign="top"><asp:Panel ID="C33Panel" runat="server" Width="110px" Height="70px"><asp:LinkButton ID="C33" runat="server" /><br /><asp:LinkButton ID="C33TotalEntries" runat="server" /><br /><asp:LinkButton ID="C33TotalHours" runat="server" /></asp:Panel></td>
        <td valign="top"><asp:Panel ID="C34Panel" runat="server" Width="110px" Height="70px"><asp:LinkButton ID="C34" runat="server" /><br /><asp:LinkButton ID="C34TotalEntries" runat="server" /><br /><asp:LinkButton ID="C34TotalHours" runat="server" /></asp:Panel></td>
        <td valign="top"><asp:Panel ID="C35Panel" runat="server" Width="110px" Height="70px"><asp:LinkButton ID="C35" runat="server" /><br /><asp:LinkButton ID="C35TotalEntries" runat="server" /><br /><asp:LinkButton ID="C35TotalHours" runat="server" /></asp:Panel></td>
        <td valign="top"><asp:Panel ID="C36Panel" runat="server" Width="110px" Height="70px"><asp:LinkButton ID="C36" runat="server" /><br /><asp:LinkButton ID="C36TotalEntries" runat="server" /><br /><asp:LinkButton ID="C36TotalHours" runat="server" /></asp:Panel></td>
        <td valign="top"><asp:Panel ID="C37Panel" runat="server" Width="110px" Height="70px"><asp:LinkButton ID="C37" runat="server" /><br /><asp:LinkButton ID="C37TotalEntries" runat="server" /><br /><asp:LinkButton ID="C37TotalHours" runat="server" /></asp:Panel></td>
      </tr>
      <tr>
        <td valign="top"><asp:Panel ID="C41Panel" runat="server" Width="110px" Height="70px"><asp:LinkButton ID="C41" runat="server" /><br /><asp:LinkButton ID="C41TotalEntries" runat="server" /><br /><asp:LinkButton ID="C41TotalHours" runat="server" /></asp:Panel></td>
        <td valign="top"><asp:Panel ID="C42Panel" runat="server" Width="110px" Height="70px"><asp:LinkButton ID="C42" runat="server" /><br /><asp:LinkButton ID="C42TotalEntries" runat="server" /><br /><asp:LinkButton ID="C42TotalHours" runat="server" /></asp:Panel></td>
        <td valign="top"><asp:Panel ID="C43Panel" runat="server" Width="110px" Height="70px"><asp:LinkButton ID="C43" runat="server" /><br /><asp:LinkButton ID="C43TotalEntries" runat="server" /><br /><asp:LinkButton ID="C43TotalHours" runat="server" /></asp:Panel></td>
        <td valign="top"><asp:Panel ID="C44Panel" runat="server" Width="110px" Height="70px"><asp:LinkButton ID="C44" runat="server" /><br /><asp:LinkButton ID="C44TotalEntries" runat="server" /><br /><asp:LinkButton ID="C44TotalHours" runat="server" /></asp:Panel></td>
        <td valign="top"><asp:Panel ID="C45Panel" runat="server" Width="110px" Height="70px"><asp:LinkButton ID="C45" runat="server" /><br /><asp:LinkButton ID="C45TotalEntries" runat="server" /><br /><asp:LinkButton ID="C45TotalHours" runat="server" /></asp:Panel></td>
        <td valign="top"><asp:Panel ID="C46Panel" runat="server" Width="110px" Height="70px"><asp:LinkButton ID="C46" runat="server" /><br /><asp:LinkButton ID="C46TotalEntries" runat="server" /><br /><asp:LinkButton ID="C46TotalHours" runat="server" /></asp:Panel></td>
        <td valign="top"><asp:Panel ID="C47Panel" runat="server" Width="110px" Height="70px"><asp:LinkButton ID="C47" runat="server" /><br /><asp:LinkButton ID="C47TotalEntries" runat="server" /><br /><asp:LinkButton ID="C47TotalHours" runat="server" /></asp:Panel></td>
      </tr>
      <tr>
        <td valign="top"><asp:Panel ID="C51Panel" runat="server" Width="110px" Height="70px"><asp:LinkButton ID="C51" runat="server" /><br /><asp:LinkButton ID="C51TotalEntries" runat="server" /><br /><asp:LinkButton ID="C51TotalHours" runat="server" /></asp:Panel></td>
        <td valign="top"><asp:Panel ID="C52Panel" runat="server" Width="110px" Height="70px"><asp:LinkButton ID="C52" runat="server" /><br /><asp:LinkButton ID="C52TotalEntries" runat="server" /><br /><asp:LinkButton ID="C52TotalHours" runat="server" /></asp:Panel></td>
        <td valign="top"><asp:Panel ID="C53Panel" runat="server" Width="110px" Height="70px"><asp:LinkButton ID="C53" runat="server" /><br /><asp:LinkButton ID="C53TotalEntries" runat="server" /><br /><asp:LinkButton ID="C53TotalHours" runat="server" /></asp:Panel></td>
        <td valign="top"><asp:Panel ID="C54Panel" runat="server" Width="110px" Height="70px"><asp:LinkButton ID="C54" runat="server" /><br /><asp:LinkButton ID="C54TotalEntries" runat="server" /><br /><asp:LinkButton ID="C54TotalHours" runat="server" /></asp:Panel></td>
        <td valign="top"><asp:Panel ID="C55Panel" runat="server" Width="110px" Height="70px"><asp:LinkButton ID="C55" runat="server" /><br /><asp:LinkButton ID="C55TotalEntries" runat="server" /><br /><asp:LinkButton ID="C55TotalHours" runat="server" /></asp:Panel></td>
        <td valign="top"><asp:Panel ID="C56Panel" runat="server" Width="110px" Height="70px"><asp:LinkButton ID="C56" runat="server" /><br /><asp:LinkButton ID="C56TotalEntries" runat="server" /><br /><asp:LinkButton ID="C56TotalHours" runat="server" /></asp:Panel></td>
        <td valign="top"><asp:Panel ID="C57Panel" runat="server" Width="110px" Height="70px"><asp:LinkButton ID="C57" runat="server" /><br /><asp:LinkButton ID="C57TotalEntries" runat="server" /><br /><asp:LinkButton ID="C57TotalHours" runat="server" /></asp:Panel></td>
      </tr>
      <tr>
        <td valign="top"><asp:Panel ID="C61Panel" runat="server" Width="110px" Height="70px"><asp:LinkButton ID="C61" runat="server" /><br /><asp:LinkButton ID="C61TotalEntries" runat="server" /><br /><asp:LinkButton ID="C61TotalHours" runat="server" /></asp:Panel></td>
        <td valign="top"><asp:Panel ID="C62Panel" runat="server" Width="110px" Height="70px"><asp:LinkButton ID="C62" runat="server" /><br /><asp:LinkButton ID="C62TotalEntries" runat="server" /><br /><asp:LinkButton ID="C62TotalHours" runat="server" /></asp:Panel></td>
        <td valign="top"><asp:Panel ID="C63Panel" runat="server" Width="110px" Height="70px"><asp:LinkButton ID="C63" runat="server" /><br /><asp:LinkButton ID="C63TotalEntries" runat="server" /><br /><asp:LinkButton ID="C63TotalHours" runat="server" /></asp:Panel></td>
        <td valign="top"><asp:Panel ID="C64Panel" runat="server" Width="110px" Height="70px"><asp:LinkButton ID="C64" runat="server" /><br /><asp:LinkButton ID="C64TotalEntries" runat="server" /><br /><asp:LinkButton ID="C64TotalHours" runat="server" /></asp:Panel></td>
        <td valign="top"><asp:Panel ID="C65Panel" runat="server" Width="110px" Height="70px"><asp:LinkButton ID="C65" runat="server" /><br /><asp:LinkButton ID="C65TotalEntries" runat="server" /><br /><asp:LinkButton ID="C65TotalHours" runat="server" /></asp:Panel></td>
        <td valign="top"><asp:Panel ID="C66Panel" runat="server" Width="110px" Height="70px"><asp:LinkButton ID="C66" runat="server" /><br /><asp:LinkButton ID="C66TotalEntries" runat="server" /><br /><asp:LinkButton ID="C66TotalHours" runat="server" /></asp:Panel></td>
        <td valign="top"><asp:Panel ID="C67Panel" runat="server" Width="110px" Height="70px"><asp:LinkButton ID="C67" runat="server" /><br /><asp:LinkButton ID="C67TotalEntries" runat="server" /><br /><asp:LinkButton ID="C67TotalHours" runat="server" /></asp:Panel></td>
      </tr>
    </table>
  </form>
</body>
</html>
