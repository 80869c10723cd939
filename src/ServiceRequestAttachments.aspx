<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.ServiceRequestAttachments" %>
<html>
<head>
  <title>ServiceRequestAttachments</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server" enctype="multipart/form-data">
    <div><asp:Button ID="SearchButton" runat="server" Text="SearchButton" /></div>
    <div><asp:Button ID="IncidentButton" runat="server" Text="IncidentButton" /></div>
    <div><span class="cap">AttachmentList</span> <asp:ListBox ID="AttachmentList" runat="server" /></div>
    <div><asp:Button ID="AddAttachment" runat="server" Text="AddAttachment" /></div>
    <div><asp:Button ID="ShowAttachment" runat="server" Text="ShowAttachment" /></div>
    <div><asp:Button ID="DeleteAttachment" runat="server" Text="Delete Attachment" /></div>
    <div><asp:Button ID="DeleteYes" runat="server" Text="Yes" Visible="False" /></div>
    <div><span class="cap">FileInput</span> <input type="file" id="FileInput" runat="server" /></div>
    <div><asp:Button ID="DeleteNo" runat="server" Text="No" Visible="False" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="LinkButton3" runat="server" Text="LinkButton3" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="ChangeSettings" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:Panel ID="Panel8" runat="server"></asp:Panel></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:Label ID="AttachmentLabel" runat="server" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:Button ID="Worklog" runat="server" Text="Worklog" /></div>
    <div><asp:Button ID="AttachmentsButton" runat="server" Text="AttachmentsButton" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:Button ID="SaveAttachmentToDisk" runat="server" Text="SaveAttachmentToDisk" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
  </form>
</body>
</html>
