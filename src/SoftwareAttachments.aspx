<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.SoftwareAttachments" %>
<html>
<head>
  <title>SoftwareAttachments</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server" enctype="multipart/form-data">
    <div><span class="cap">AttachmentList</span> <asp:ListBox ID="AttachmentList" runat="server" /></div>
    <div><asp:Button ID="AddAttachment" runat="server" Text="AddAttachment" /></div>
    <div><asp:Button ID="ShowAttachment" runat="server" Text="ShowAttachment" /></div>
    <div><asp:Button ID="DeleteAttachment" runat="server" Text="DeleteAttachment" /></div>
    <div><asp:Button ID="DeleteYes" runat="server" Text="DeleteYes" /></div>
    <div><span class="cap">FileInput</span> <input type="file" id="FileInput" runat="server" /></div>
    <div><asp:Button ID="DeleteNo" runat="server" Text="DeleteNo" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="ChangeSettings" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:Label ID="AttachmentLabel" runat="server" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:Panel ID="Panel9" runat="server"></asp:Panel></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:Button ID="Components" runat="server" Text="Components" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="SearchButton" /></div>
    <div><asp:Button ID="Attributes" runat="server" Text="Attributes" /></div>
    <div><asp:LinkButton ID="CreateNewComponent" runat="server" Text="CreateNewComponent" /></div>
    <div><asp:Button ID="Finances" runat="server" Text="Finances" /></div>
    <div><asp:Button ID="Schedule" runat="server" Text="Schedule" /></div>
    <div><asp:Button ID="Audit" runat="server" Text="Audit" /></div>
    <div><asp:Button ID="Attachments" runat="server" Text="Attachments" /></div>
    <div><asp:LinkButton ID="SoftwareConsole" runat="server" Text="SoftwareConsole" /></div>
    <div><asp:LinkButton ID="CreateNewSoftware" runat="server" Text="CreateNewSoftware" /></div>
    <div><asp:Button ID="Softwares" runat="server" Text="Softwares" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:Button ID="SaveToDisk" runat="server" Text="SaveToDisk" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
  </form>
</body>
</html>
