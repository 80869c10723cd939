<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.SoftwareCompliance" %>
<html>
<head>
  <title>SoftwareCompliance</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="10" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="StartNewIncident" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="ChangeSettings" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><span class="cap">EA Module</span> <asp:DropDownList ID="EAModule" runat="server" /></div>
    <div><asp:Label ID="StartDateLabel" runat="server" Text="Start Date" /> <asp:TextBox ID="StartDate" runat="server" /></div>
    <div><span class="cap">Status</span> <asp:DropDownList ID="Status" runat="server" /></div>
    <div><asp:Label ID="Label3" runat="server" /></div>
    <div><span class="cap">End Date</span> <asp:TextBox ID="EndDate" runat="server" /></div>
    <div><asp:Label ID="Label4" runat="server" /></div>
    <div><span class="cap">SLA</span> <asp:DropDownList ID="SLA" runat="server" /></div>
    <div><asp:Label ID="Label5" runat="server" /></div>
    <div><asp:Label ID="Label6" runat="server" /></div>
    <div><span class="cap">Export To Application</span> <asp:RadioButtonList ID="ExportToApplication" runat="server" RepeatDirection="Horizontal"><asp:ListItem Selected="True">Adobe Acrobat (v5+)</asp:ListItem><asp:ListItem>Microsoft Word</asp:ListItem><asp:ListItem>Microsoft Excel</asp:ListItem></asp:RadioButtonList></div>
    <div><asp:Button ID="PrintReport" runat="server" Text="PrintReport" /></div>
    <div><asp:LinkButton ID="AssetConsole" runat="server" Text="AssetConsole" /></div>
    <div><asp:Label ID="GeneralInformationLabel" runat="server" Text="General Information" /></div>
    <div><asp:Label ID="Label7" runat="server" /></div>
    <div><asp:Button ID="ShowAllSoftware" runat="server" Text="ShowAllSoftware" /></div>
    <div><asp:Button ID="ShowCurrentSoftwareKnownErrors" runat="server" Text="ShowCurrentSoftwareKnownErrors" /></div>
    <div><asp:Button ID="ShowCurrentSoftwareProblems" runat="server" Text="ShowCurrentSoftwareProblems" /></div>
    <div><asp:Button ID="ShowCurrentSoftwareIncidents" runat="server" Text="ShowCurrentSoftwareIncidents" /></div>
    <div><asp:Button ID="ShowLicenseViolations" runat="server" Text="ShowLicenseViolations" /></div>
    <div><asp:Button ID="ShowAllLicenses" runat="server" Text="ShowAllLicenses" /></div>
    <div><asp:Button ID="ShowUnderUtilizedSoftware" runat="server" Text="ShowUnderUtilizedSoftware" /></div>
    <div><asp:Button ID="ShowComplianceReport" runat="server" Text="ShowComplianceReport" /></div>
    <div><asp:Button ID="ShowSoftwareChangeRequests" runat="server" Text="ShowSoftwareChangeRequests" /></div>
    <div><asp:Button ID="ShowSoftwareCosts" runat="server" Text="ShowSoftwareCosts" /></div>
    <div><asp:Label ID="Label8" runat="server" /></div>
    <div><asp:Button ID="Button1" runat="server" Text="Button1" /></div>
    <div><asp:Button ID="Button2" runat="server" Text="Button2" /></div>
    <div><asp:Button ID="ShowCostsByCostCenter" runat="server" Text="ShowCostsByCostCenter" /></div>
    <div><asp:Panel ID="Panel21" runat="server"></asp:Panel></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
  </form>
</body>
</html>
