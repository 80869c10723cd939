<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.TimeCalendar" %>
<%@ Register TagPrefix="CR" Namespace="CrystalDecisions.Web" Assembly="Biz" %>
<html>
<head>
  <title>TimeCalendar</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:TextBox ID="Status" runat="server" /></div>
    <div><asp:Label ID="StatusLabel" runat="server" Text="Status" /></div>
    <div><asp:Button ID="ShowChangeSchedule" runat="server" Text="ShowChangeSchedule" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="SearchButton" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="ChangeSettings" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:Button ID="Change" runat="server" Text="Change" /></div>
    <div><span class="cap">Agents</span> <asp:DropDownList ID="Agents" runat="server" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:Button ID="ShowToday" runat="server" Text="ShowToday" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" /></div>
    <div><asp:Button ID="PrintTimesheet" runat="server" Text="PrintTimesheet" /></div>
    <div><asp:Button ID="PrintDetailReport" runat="server" Text="PrintDetailReport" /></div>
    <div><CR:CrystalReportViewer ID="CrystalReportViewer1" runat="server" /></div>
    <div><asp:Button ID="NextMonth" runat="server" Text="NextMonth" /></div>
    <div><asp:Button ID="PreviousMonth" runat="server" Text="PreviousMonth" /></div>
    <div><asp:LinkButton ID="C12" runat="server" Text="C12" /></div>
    <div><asp:LinkButton ID="C15" runat="server" Text="C15" /></div>
    <div><asp:LinkButton ID="c16" runat="server" Text="c16" /></div>
    <div><asp:LinkButton ID="C17" runat="server" Text="C17" /></div>
    <div><asp:LinkButton ID="C21" runat="server" Text="C21" /></div>
    <div><asp:LinkButton ID="C22" runat="server" Text="C22" /></div>
    <div><asp:LinkButton ID="C23" runat="server" Text="C23" /></div>
    <div><asp:LinkButton ID="C24" runat="server" Text="C24" /></div>
    <div><asp:LinkButton ID="C25" runat="server" Text="C25" /></div>
    <div><asp:LinkButton ID="C26" runat="server" Text="C26" /></div>
    <div><asp:LinkButton ID="C27" runat="server" Text="C27" /></div>
    <div><asp:LinkButton ID="C31" runat="server" Text="C31" /></div>
    <div><asp:LinkButton ID="C32" runat="server" Text="C32" /></div>
    <div><asp:LinkButton ID="C33" runat="server" Text="C33" /></div>
    <div><asp:LinkButton ID="C34" runat="server" Text="C34" /></div>
    <div><asp:LinkButton ID="C35" runat="server" Text="C35" /></div>
    <div><asp:LinkButton ID="C36" runat="server" Text="C36" /></div>
    <div><asp:LinkButton ID="C37" runat="server" Text="C37" /></div>
    <div><asp:LinkButton ID="C41" runat="server" Text="C41" /></div>
    <div><asp:LinkButton ID="C42" runat="server" Text="C42" /></div>
    <div><asp:LinkButton ID="C43" runat="server" Text="C43" /></div>
    <div><asp:LinkButton ID="C44" runat="server" Text="C44" /></div>
    <div><asp:LinkButton ID="C45" runat="server" Text="C45" /></div>
    <div><asp:LinkButton ID="C46" runat="server" Text="C46" /></div>
    <div><asp:LinkButton ID="C47" runat="server" Text="C47" /></div>
    <div><asp:LinkButton ID="C51" runat="server" Text="C51" /></div>
    <div><asp:LinkButton ID="C54" runat="server" Text="C54" /></div>
    <div><asp:LinkButton ID="C53" runat="server" Text="C53" /></div>
    <div><asp:LinkButton ID="C52" runat="server" Text="C52" /></div>
    <div><asp:LinkButton ID="C55" runat="server" Text="C55" /></div>
    <div><asp:LinkButton ID="C56" runat="server" Text="C56" /></div>
    <div><asp:LinkButton ID="C57" runat="server" Text="C57" /></div>
    <div><asp:Button ID="DayTimer" runat="server" Text="DayTimer" /></div>
    <div><asp:Button ID="Button2" runat="server" Text="Button2" /></div>
    <div><asp:LinkButton ID="C11TotalEntries" runat="server" Text="C11TotalEntries" /></div>
    <div><asp:LinkButton ID="C13TotalEntries" runat="server" Text="C13TotalEntries" /></div>
    <div><asp:LinkButton ID="C13TotalHours" runat="server" Text="C13TotalHours" /></div>
    <div><asp:LinkButton ID="C12TotalHours" runat="server" Text="C12TotalHours" /></div>
    <div><asp:LinkButton ID="C12TotalEntries" runat="server" Text="C12TotalEntries" /></div>
    <div><asp:LinkButton ID="C34TotalHours" runat="server" Text="C34TotalHours" /></div>
    <div><asp:LinkButton ID="C33TotalHours" runat="server" Text="C33TotalHours" /></div>
    <div><asp:LinkButton ID="C32TotalHours" runat="server" Text="C32TotalHours" /></div>
    <div><asp:LinkButton ID="C31TotalHours" runat="server" Text="C31TotalHours" /></div>
    <div><asp:LinkButton ID="C17TotalHours" runat="server" Text="C17TotalHours" /></div>
    <div><asp:LinkButton ID="C16TotalHours" runat="server" Text="C16TotalHours" /></div>
    <div><asp:Panel ID="C63Panel" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="C62Panel" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="C46Panel" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="C64Panel" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="C45Panel" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="C67Panel" runat="server"></asp:Panel></div>
    <div><asp:LinkButton ID="C11TotalHours" runat="server" Text="C11TotalHours" /></div>
    <div><asp:LinkButton ID="C26TotalEntries" runat="server" Text="C26TotalEntries" /></div>
    <div><asp:LinkButton ID="C25TotalEntries" runat="server" Text="C25TotalEntries" /></div>
    <div><asp:LinkButton ID="C24TotalEntries" runat="server" Text="C24TotalEntries" /></div>
    <div><asp:LinkButton ID="C23TotalEntries" runat="server" Text="C23TotalEntries" /></div>
    <div><asp:LinkButton ID="C22TotalEntries" runat="server" Text="C22TotalEntries" /></div>
    <div><asp:LinkButton ID="C27TotalEntries" runat="server" Text="C27TotalEntries" /></div>
    <div><asp:LinkButton ID="C31TotalEntries" runat="server" Text="C31TotalEntries" /></div>
    <div><asp:Button ID="ShowBillableHours" runat="server" Text="ShowBillableHours" /></div>
    <div><asp:Panel ID="C51Panel" runat="server"></asp:Panel></div>
    <div><asp:Button ID="ShowDayTimerCount" runat="server" Text="ShowDayTimerCount" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
    <div><asp:Label ID="Sunday" runat="server" /></div>
    <div><asp:Label ID="Monday" runat="server" /></div>
    <div><asp:Label ID="Tuesday" runat="server" /></div>
    <div><asp:Label ID="Wednesday" runat="server" /></div>
    <div><asp:Label ID="Thursday" runat="server" /></div>
    <div><asp:Label ID="Friday" runat="server" /></div>
    <div><asp:Label ID="Saturday" runat="server" /></div>
    <div><asp:LinkButton ID="BackToChange" runat="server" Text="BackToChange" /></div>
    <div><asp:Button ID="ShowMySchedule" runat="server" Text="ShowMySchedule" /></div>
    <div><asp:LinkButton ID="C15TotalHours" runat="server" Text="C15TotalHours" /></div>
    <div><asp:LinkButton ID="C14TotalHours" runat="server" Text="C14TotalHours" /></div>
    <div><asp:LinkButton ID="C27TotalHours" runat="server" Text="C27TotalHours" /></div>
    <div><asp:LinkButton ID="C26TotalHours" runat="server" Text="C26TotalHours" /></div>
    <div><asp:LinkButton ID="C25TotalHours" runat="server" Text="C25TotalHours" /></div>
    <div><asp:LinkButton ID="C24TotalHours" runat="server" Text="C24TotalHours" /></div>
    <div><asp:LinkButton ID="C23TotalHours" runat="server" Text="C23TotalHours" /></div>
    <div><asp:LinkButton ID="C22TotalHours" runat="server" Text="C22TotalHours" /></div>
    <div><asp:LinkButton ID="C21TotalHours" runat="server" Text="C21TotalHours" /></div>
    <div><asp:LinkButton ID="C44TotalHours" runat="server" Text="C44TotalHours" /></div>
    <div><asp:LinkButton ID="C43TotalHours" runat="server" Text="C43TotalHours" /></div>
    <div><asp:LinkButton ID="C42TotalHours" runat="server" Text="C42TotalHours" /></div>
    <div><asp:LinkButton ID="C41TotalHours" runat="server" Text="C41TotalHours" /></div>
    <div><asp:LinkButton ID="C37TotalHours" runat="server" Text="C37TotalHours" /></div>
    <div><asp:LinkButton ID="C36TotalHours" runat="server" Text="C36TotalHours" /></div>
    <div><asp:LinkButton ID="C35TotalHours" runat="server" Text="C35TotalHours" /></div>
    <div><asp:LinkButton ID="C53TotalHours" runat="server" Text="C53TotalHours" /></div>
    <div><asp:LinkButton ID="C52TotalHours" runat="server" Text="C52TotalHours" /></div>
    <div><asp:LinkButton ID="C51TotalHours" runat="server" Text="C51TotalHours" /></div>
    <div><asp:LinkButton ID="C47TotalHours" runat="server" Text="C47TotalHours" /></div>
    <div><asp:LinkButton ID="C46TotalHours" runat="server" Text="C46TotalHours" /></div>
    <div><asp:LinkButton ID="C45TotalHours" runat="server" Text="C45TotalHours" /></div>
    <div><asp:LinkButton ID="C57TotalHours" runat="server" Text="C57TotalHours" /></div>
    <div><asp:LinkButton ID="C56TotalHours" runat="server" Text="C56TotalHours" /></div>
    <div><asp:LinkButton ID="C55TotalHours" runat="server" Text="C55TotalHours" /></div>
    <div><asp:LinkButton ID="C54TotalHours" runat="server" Text="C54TotalHours" /></div>
    <div><asp:LinkButton ID="C55TotalEntries" runat="server" Text="C55TotalEntries" /></div>
    <div><asp:LinkButton ID="C54TotalEntries" runat="server" Text="C54TotalEntries" /></div>
    <div><asp:LinkButton ID="C53TotalEntries" runat="server" Text="C53TotalEntries" /></div>
    <div><asp:LinkButton ID="C52TotalEntries" runat="server" Text="C52TotalEntries" /></div>
    <div><asp:LinkButton ID="C51TotalEntries" runat="server" Text="C51TotalEntries" /></div>
    <div><asp:LinkButton ID="C47TotalEntries" runat="server" Text="C47TotalEntries" /></div>
    <div><asp:LinkButton ID="C46TotalEntries" runat="server" Text="C46TotalEntries" /></div>
    <div><asp:LinkButton ID="C45TotalEntries" runat="server" Text="C45TotalEntries" /></div>
    <div><asp:LinkButton ID="C44TotalEntries" runat="server" Text="C44TotalEntries" /></div>
    <div><asp:LinkButton ID="C43TotalEntries" runat="server" Text="C43TotalEntries" /></div>
    <div><asp:LinkButton ID="C42TotalEntries" runat="server" Text="C42TotalEntries" /></div>
    <div><asp:LinkButton ID="C41TotalEntries" runat="server" Text="C41TotalEntries" /></div>
    <div><asp:LinkButton ID="C37TotalEntries" runat="server" Text="C37TotalEntries" /></div>
    <div><asp:LinkButton ID="C36TotalEntries" runat="server" Text="C36TotalEntries" /></div>
    <div><asp:LinkButton ID="C35TotalEntries" runat="server" Text="C35TotalEntries" /></div>
    <div><asp:LinkButton ID="C34TotalEntries" runat="server" Text="C34TotalEntries" /></div>
    <div><asp:LinkButton ID="C33TotalEntries" runat="server" Text="C33TotalEntries" /></div>
    <div><asp:LinkButton ID="C32TotalEntries" runat="server" Text="C32TotalEntries" /></div>
    <div><asp:LinkButton ID="C21TotalEntries" runat="server" Text="C21TotalEntries" /></div>
    <div><asp:LinkButton ID="C17TotalEntries" runat="server" Text="C17TotalEntries" /></div>
    <div><asp:LinkButton ID="C16TotalEntries" runat="server" Text="C16TotalEntries" /></div>
    <div><asp:LinkButton ID="C15TotalEntries" runat="server" Text="C15TotalEntries" /></div>
    <div><asp:LinkButton ID="C14TotalEntries" runat="server" Text="C14TotalEntries" /></div>
    <div><asp:LinkButton ID="C56TotalEntries" runat="server" Text="C56TotalEntries" /></div>
    <div><asp:LinkButton ID="C57TotalEntries" runat="server" Text="C57TotalEntries" /></div>
    <div><asp:Label ID="MonthLabel" runat="server" /></div>
    <div><asp:LinkButton ID="C11" runat="server" Text="C11" /></div>
    <div><asp:LinkButton ID="C62" runat="server" Text="C62" /></div>
    <div><asp:LinkButton ID="C61" runat="server" Text="C61" /></div>
    <div><asp:LinkButton ID="C61TotalEntries" runat="server" Text="C61TotalEntries" /></div>
    <div><asp:LinkButton ID="C61TotalHours" runat="server" Text="C61TotalHours" /></div>
    <div><asp:LinkButton ID="C62TotalHours" runat="server" Text="C62TotalHours" /></div>
    <div><asp:LinkButton ID="C62TotalEntries" runat="server" Text="C62TotalEntries" /></div>
    <div><asp:LinkButton ID="C63" runat="server" Text="C63" /></div>
    <div><asp:LinkButton ID="C64" runat="server" Text="C64" /></div>
    <div><asp:LinkButton ID="C65" runat="server" Text="C65" /></div>
    <div><asp:LinkButton ID="C66" runat="server" Text="C66" /></div>
    <div><asp:LinkButton ID="C67" runat="server" Text="C67" /></div>
    <div><asp:LinkButton ID="C67TotalHours" runat="server" Text="C67TotalHours" /></div>
    <div><asp:LinkButton ID="C66TotalHours" runat="server" Text="C66TotalHours" /></div>
    <div><asp:LinkButton ID="C65TotalHours" runat="server" Text="C65TotalHours" /></div>
    <div><asp:LinkButton ID="C64TotalHours" runat="server" Text="C64TotalHours" /></div>
    <div><asp:LinkButton ID="C63TotalHours" runat="server" Text="C63TotalHours" /></div>
    <div><asp:LinkButton ID="C67TotalEntries" runat="server" Text="C67TotalEntries" /></div>
    <div><asp:LinkButton ID="C66TotalEntries" runat="server" Text="C66TotalEntries" /></div>
    <div><asp:LinkButton ID="C65TotalEntries" runat="server" Text="C65TotalEntries" /></div>
    <div><asp:LinkButton ID="C64TotalEntries" runat="server" Text="C64TotalEntries" /></div>
    <div><asp:LinkButton ID="C63TotalEntries" runat="server" Text="C63TotalEntries" /></div>
    <div><asp:Panel ID="C12Panel" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="C15Panel" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="C13Panel" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="C11Panel" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="C14Panel" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="C21Panel" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="C22Panel" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="C17Panel" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="C16Panel" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="C24Panel" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="C25Panel" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="C27Panel" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="C23Panel" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="C26Panel" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="C41Panel" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="C36Panel" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="C34Panel" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="C35Panel" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="C37Panel" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="C33Panel" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="C32Panel" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="C31Panel" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="C43Panel" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="C42Panel" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="C56Panel" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="C65Panel" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="C53Panel" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="C52Panel" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="C54Panel" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="C57Panel" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="C61Panel" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="C66Panel" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="C44Panel" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="C55Panel" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="C47Panel" runat="server"></asp:Panel></div>
    <div><asp:LinkButton ID="C13" runat="server" Text="C13" /></div>
    <div><asp:LinkButton ID="C14" runat="server" Text="C14" /></div>
  </form>
</body>
</html>
