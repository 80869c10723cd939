<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.PurchaseOrderAttachments" %>
<html>
<head>
  <title>PurchaseOrderAttachments</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server" enctype="multipart/form-data">
    <div><asp:Label ID="AttachmentLabel" runat="server" Text="Purchase Order Attachments" /> <asp:ListBox ID="AttachmentList" runat="server" /></div>
    <div><asp:Button ID="AddAttachment" runat="server" Text="Add Attachment" /></div>
    <div><asp:Button ID="ShowAttachment" runat="server" Text="Show Attachment" /></div>
    <div><asp:Button ID="DeleteAttachment" runat="server" Text="Delete Attachment" /></div>
    <div><asp:Button ID="DeleteYes" runat="server" Text="Yes" /></div>
    <div><span class="cap">File Input</span> <input type="file" id="FileInput" runat="server" /></div>
    <div><asp:Button ID="DeleteNo" runat="server" Text="No" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="Site Feedback" /></div>
    <div><asp:LinkButton ID="LinkButton3" runat="server" Text="LinkButton3" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="My Purchase Orders" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="My Pending POs" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="Frequently Asked" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:HyperLink ID="BeldaLiaAdmin" runat="server" Text="BeldaLiaAdmin" NavigateUrl="#" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help..." /></div>
    <div><asp:Button ID="GoBack" runat="server" Text="Go Back" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="Costs" runat="server" Text="Costs" /></div>
    <div><asp:Button ID="Tasks" runat="server" Text="Tasks" /></div>
    <div><asp:Button ID="Whiteboard" runat="server" Text="Attachments" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:Button ID="Approvals" runat="server" Text="Approvals" /></div>
    <div><asp:Button ID="Schedule" runat="server" Text="Line Items" /></div>
    <div><asp:Button ID="Change" runat="server" Text="Purchase Order" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
    <div><asp:LinkButton ID="Linkbutton4" runat="server" Text="Requisition Console" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:Button ID="SaveToDisk" runat="server" Text="Save To Disk" /></div>
    <div><asp:Button ID="PreviewPurchaseOrderButton" runat="server" Text="Preview Purchase Order Button" /></div>
  </form>
</body>
</html>
