<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.PurchaseOrderPreview" %>
<%@ Register TagPrefix="CR" Namespace="CrystalDecisions.Web" Assembly="Biz" %>
<html>
<head>
  <title>PurchaseOrderPreview</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><CR:CrystalReportViewer ID="CrystalReportViewer1" runat="server" /></div>
    <div><asp:Panel ID="Panel2" runat="server"></asp:Panel></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="Start New Incident" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change Settings" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change Password" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="Frequently Asked" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="Site Feedback" /></div>
    <div><asp:Button ID="AgentReport" runat="server" Text="Agent Report" /></div>
    <div><asp:Button ID="PrintReport" runat="server" Text="Print Report" /></div>
    <div><span class="cap">Export To Application</span> <asp:RadioButtonList ID="ExportToApplication" runat="server"><asp:ListItem Selected="True">Adobe Acrobat (v5+)</asp:ListItem><asp:ListItem>Microsoft Word</asp:ListItem><asp:ListItem>Microsoft Excel</asp:ListItem></asp:RadioButtonList></div>
    <div><asp:Label ID="Label5" runat="server" /></div>
    <div><asp:Button ID="ReportConfiguration" runat="server" Text="Report Configuration" /></div>
    <div><asp:Button ID="ReportAdministration" runat="server" Text="Report Administration" /></div>
    <div><asp:Button ID="Button1" runat="server" Text="Line Item" /></div>
    <div><asp:Button ID="ReportSelect" runat="server" Text="PurchaseOrder" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:Button ID="ShowNextPage" runat="server" Text="Show Next Page" /></div>
    <div><asp:Button ID="ShowPreviousPage" runat="server" Text="Show Previous Page" /></div>
    <div><asp:Label ID="PageLabel" runat="server" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help Link" /></div>
    <div><asp:Button ID="Button3" runat="server" Text="Search" /></div>
    <div><asp:Button ID="EMailSupplierButton" runat="server" Text="EMail Supplier Button" /></div>
    <div><asp:LinkButton ID="RequisitionConsole" runat="server" Text="Requisition Console" /></div>
    <div><asp:Button ID="Approvals" runat="server" Text="Approvals" /></div>
  </form>
</body>
</html>
