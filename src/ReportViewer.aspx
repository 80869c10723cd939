<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz._ReportViewer" %>
<%@ Register TagPrefix="rsweb" Namespace="Microsoft.Reporting.WebForms" Assembly="Biz" %>
<html>
<head>
  <title>ReportViewer</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><span class="cap">Order By Order</span> <asp:DropDownList ID="OrderByOrder" runat="server" /></div>
    <div><span class="cap">Order By</span> <asp:DropDownList ID="OrderBy" runat="server" /></div>
    <div><span class="cap">EA Module</span> <asp:DropDownList ID="EAModule" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Column 1</span> <asp:DropDownList ID="Column1" runat="server" /></div>
    <div><span class="cap">Column 2</span> <asp:DropDownList ID="Column2" runat="server" /></div>
    <div><span class="cap">Column 3</span> <asp:DropDownList ID="Column3" runat="server" /></div>
    <div><span class="cap">Column 4</span> <asp:DropDownList ID="Column4" runat="server" /></div>
    <div><span class="cap">Column 5</span> <asp:DropDownList ID="Column5" runat="server" /></div>
    <div><span class="cap">Column 6</span> <asp:DropDownList ID="Column6" runat="server" /></div>
    <div><span class="cap">Column 7</span> <asp:DropDownList ID="Column7" runat="server" /></div>
    <div><span class="cap">Column 8</span> <asp:DropDownList ID="Column8" runat="server" /></div>
    <div><span class="cap">Column 9</span> <asp:DropDownList ID="Column9" runat="server" /></div>
    <div><span class="cap">Column 10</span> <asp:DropDownList ID="Column10" runat="server" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><span class="cap">Report Criteria</span> <asp:DropDownList ID="ReportCriteria" runat="server" /></div>
    <div><span class="cap">Report Name</span> <asp:DropDownList ID="ReportName" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Group By</span> <asp:DropDownList ID="GroupBy" runat="server" /></div>
    <div><asp:Label ID="StartDateLabel" runat="server" Text="Start Date" Enabled="False" /> <asp:TextBox ID="SDate" runat="server" Enabled="False" /></div>
    <div><asp:Label ID="EndDateLabel" runat="server" Text="End Date" Enabled="False" /> <asp:TextBox ID="EDate" runat="server" Enabled="False" /></div>
    <div><rsweb:ReportViewer ID="ReportViewer1" runat="server" /></div>
    <div><asp:Button ID="ShowReportButton" runat="server" Text="Show Report" /></div>
    <div><span class="cap">Max Records</span> <asp:DropDownList ID="MaxRecords" runat="server" /></div>
    <div><asp:Button ID="ClearButton" runat="server" Text="Clear" /></div>
    <div><asp:Button ID="ReportAdministration" runat="server" Text="ReportAdministration" /></div>
    <div><asp:Button ID="ReportPreview" runat="server" Text="ReportPreview" /></div>
    <div><asp:Button ID="ReportSelect" runat="server" Text="ReportSelect" /></div>
    <div><asp:Button ID="ReportConfiguration" runat="server" Text="ReportConfiguration" /></div>
    <div><asp:Button ID="Button3" runat="server" Text="Button3" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="ChangeSettings" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:Button ID="ShowIncidentSummary" runat="server" Text="Incident Summary" /></div>
    <div><asp:Button ID="ShowChart" runat="server" Text="Show Chart" /></div>
    <div><asp:Button ID="ChangeChartType" runat="server" Text="ChangeChartType" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
  </form>
</body>
</html>
