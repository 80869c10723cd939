<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.KnowledgebaseAttachments" %>
<html>
<head>
  <title>KnowledgebaseAttachments</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form2" method="post" runat="server" enctype="multipart/form-data">
    <div><asp:Button ID="YesButton" runat="server" Text="YesButton" /></div>
    <div><asp:Button ID="NoButton" runat="server" Text="NoButton" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
    <div><span class="cap">File Input</span> <input type="file" id="FileInput" runat="server" /></div>
    <div><asp:Button ID="AddAttachment" runat="server" Text="Add Attachment" /></div>
    <div><asp:Button ID="ShowAttachment" runat="server" Text="Show Attachment" /></div>
    <div><asp:Button ID="DeleteAttachment" runat="server" Text="Delete Attachment" /></div>
    <div><asp:Button ID="DeleteYes" runat="server" Text="Yes" Enabled="False" /></div>
    <div><asp:Button ID="DeleteNo" runat="server" Text="No" Enabled="False" /></div>
    <div><span class="cap">KB Attachments</span> <asp:ListBox ID="KBAttachments" runat="server" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="Start New Incident" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="My Open Incidents" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="Priority 1 Incidents" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="Knowledgebase" runat="server" Text="Knowledgebase" /></div>
    <div><asp:Button ID="ResolutionButton" runat="server" Text="Resolution" /></div>
    <div><asp:Button ID="KeywordsButton" runat="server" Text="Keywords" /></div>
    <div><asp:Label ID="AttachmentLabel" runat="server" /></div>
    <div><asp:LinkButton ID="GoBack" runat="server" Text="GoBack" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:LinkButton ID="IncidentConsole" runat="server" Text="Incident Console" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><asp:Button ID="SaveToDisk" runat="server" Text="Save To Disk" /></div>
    <div><asp:Button ID="Attachments" runat="server" Text="Attachments" /></div>
  </form>
</body>
</html>
