<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.PurchaseOrderAttachments" %>
<html>
<head>
  <title>PurchaseOrderAttachments</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server" enctype="multipart/form-data">
    <div><span class="cap">AttachmentList</span> <asp:ListBox ID="AttachmentList" runat="server" /></div>
    <div><asp:Button ID="AddAttachment" runat="server" Text="Add Attachment" /></div>
    <div><asp:Button ID="ShowAttachment" runat="server" Text="Show Attachment" /></div>
    <div><asp:Button ID="DeleteAttachment" runat="server" Text="Delete Attachment" /></div>
    <div><asp:Button ID="DeleteYes" runat="server" Text="Delete Yes" /></div>
    <div><span class="cap">FileInput</span> <input type="file" id="FileInput" runat="server" /></div>
    <div><asp:Button ID="DeleteNo" runat="server" Text="Delete No" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="Site Feedback" /></div>
    <div><asp:LinkButton ID="LinkButton3" runat="server" Text="LinkButton3" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="Frequently Asked" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change Settings" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:HyperLink ID="BeldaLiaAdmin" runat="server" Text="BeldaLiaAdmin" NavigateUrl="#" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help Link" /></div>
    <div><asp:Label ID="AttachmentLabel" runat="server" /></div>
    <div><asp:Button ID="GoBack" runat="server" Text="Go Back" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="Costs" runat="server" Text="Costs" /></div>
    <div><asp:Button ID="Tasks" runat="server" Text="Tasks" /></div>
    <div><asp:Button ID="Whiteboard" runat="server" Text="Whiteboard" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:Button ID="Approvals" runat="server" Text="Approvals" /></div>
    <div><asp:Button ID="Schedule" runat="server" Text="Schedule" /></div>
    <div><asp:Button ID="Change" runat="server" Text="Change" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search Button" /></div>
    <div><asp:LinkButton ID="Linkbutton4" runat="server" Text="Linkbutton4" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:Button ID="SaveToDisk" runat="server" Text="Save To Disk" /></div>
    <div><asp:Button ID="PreviewPurchaseOrderButton" runat="server" Text="Preview Purchase Order Button" /></div>
  </form>
</body>
</html>
