<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.KnowledgebaseKeywords" %>
<html>
<head>
  <title>KnowledgebaseKeywords</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form2" method="post" runat="server" enctype="multipart/form-data">
    <div><asp:Label ID="ProductLabel" runat="server" Text="Product" /> <asp:DropDownList ID="Product" runat="server" /></div>
    <div><asp:Label ID="VersionLabel" runat="server" Text="Version" /> <asp:DropDownList ID="Version" runat="server" /></div>
    <div><asp:Label ID="PlatformLabel" runat="server" Text="Platform" /> <asp:DropDownList ID="Platform" runat="server" /></div>
    <div><asp:Label ID="DatabaseLabel" runat="server" Text="Database" /> <asp:DropDownList ID="Database" runat="server" /></div>
    <div><asp:Label ID="KeywordSearchListLabel" runat="server" Text="Keyword Search List" /> <asp:TextBox ID="KeywordSearchList" runat="server" /></div>
    <div><asp:Button ID="AddKeyword" runat="server" Text="Add Keyword" /></div>
    <div><asp:Button ID="DeleteKeyword" runat="server" Text="Delete Keyword" /></div>
    <div><asp:Label ID="SummaryLabel" runat="server" Text="Summary" /> <asp:TextBox ID="Summary" runat="server" /></div>
    <div><asp:Label ID="ResolutionLabel" runat="server" Text="Resolution" /> <asp:TextBox ID="Resolution" runat="server" /></div>
    <div><asp:Label ID="DetailsLabel" runat="server" Text="Details" /> <asp:TextBox ID="Details" runat="server" /></div>
    <div><span class="cap">Match Any Fields</span> <asp:CheckBox ID="MatchAnyFields" runat="server" /></div>
    <div><asp:Label ID="KBIDLabel" runat="server" Text="KBID" /> <asp:TextBox ID="KBID" runat="server" /></div>
    <div><asp:Label ID="StatusLabel" runat="server" Text="Status" /> <asp:DropDownList ID="Status" runat="server" /></div>
    <div><asp:Label ID="KBOwnerLabel" runat="server" Text="KB Owner" /> <asp:TextBox ID="KBOwner" runat="server" /></div>
    <div><asp:Label ID="KBDateLabel" runat="server" Text="KB Date" /> <asp:TextBox ID="KBDate" runat="server" /></div>
    <div><asp:Label ID="IncidentIDLabel" runat="server" Text="Incident ID" /> <asp:TextBox ID="IncidentID" runat="server" /></div>
    <div><asp:Label ID="CategorizationLabel" runat="server" Text="Categorization" /></div>
    <div><asp:Label ID="KnowledgebaseKeywords" runat="server" /></div>
    <div><asp:Label ID="URLLabel" runat="server" Text="URL" /></div>
    <div><asp:Label ID="SearchOptionsLabel" runat="server" Text="Search Options" /></div>
    <div><span class="cap">Match All Label</span> <asp:CheckBox ID="MatchAllLabel" runat="server" /></div>
    <div><asp:Label ID="KnowledgebaseInformationLabel" runat="server" Text="Knowledgebase Information" /></div>
    <div><asp:Button ID="YesButton" runat="server" Text="YesButton" /></div>
    <div><asp:Button ID="NoButton" runat="server" Text="NoButton" /></div>
    <div><asp:Button ID="SearchKB" runat="server" Text="SearchKB" /></div>
    <div><asp:Button ID="NewKnowledgebase" runat="server" Text="NewKnowledgebase" /></div>
    <div><asp:Button ID="SaveKnowledgebase" runat="server" Text="SaveKnowledgebase" /></div>
    <div><asp:Button ID="DeleteKnowledgebase" runat="server" Text="DeleteKnowledgebase" /></div>
    <div><asp:Button ID="KBYesButton" runat="server" Text="Yes" Enabled="False" /></div>
    <div><asp:Button ID="KBNoButton" runat="server" Text="No" Enabled="False" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
    <div><span class="cap">File Input</span> <input type="file" id="FileInput" runat="server" /></div>
    <div><asp:Button ID="AddAttachment" runat="server" Text="AddAttachment" /></div>
    <div><asp:Button ID="ShowAttachment" runat="server" Text="ShowAttachment" /></div>
    <div><asp:Button ID="DeleteAttachment" runat="server" Text="DeleteAttachment" /></div>
    <div><asp:Button ID="DeleteYes" runat="server" Text="DeleteYes" /></div>
    <div><asp:Button ID="DeleteNo" runat="server" Text="DeleteNo" /></div>
    <div><asp:Label ID="AttachmentLabel" runat="server" Text="Attachment" /></div>
    <div><asp:Panel ID="Panel2" runat="server"></asp:Panel></div>
    <div><span class="cap">KB Attachments</span> <asp:ListBox ID="KBAttachments" runat="server" /></div>
    <div><asp:Panel ID="Panel3" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="Panel5" runat="server"></asp:Panel></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" DataKeyField="KBKeywordID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><span class="cap">KBURL</span> <asp:TextBox ID="KBURLTextBox" runat="server" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="StartNewIncident" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="Knowledgebase" runat="server" Text="Knowledgebase" /></div>
    <div><asp:Button ID="ResolutionButton" runat="server" Text="Resolution" /></div>
    <div><asp:Button ID="KeywordsButton" runat="server" Text="Keyword" /></div>
    <div><asp:Button ID="AttachmentsButton" runat="server" Text="Attachments" /></div>
    <div><asp:Button ID="ClearKeywords" runat="server" Text="Clear" /></div>
    <div><asp:Label ID="AddKeywordListLabel" runat="server" Text="Add Keyword" /></div>
    <div><asp:Label ID="KnowledgebaseKeywordsLabel" runat="server" /></div>
    <div><asp:LinkButton ID="GoBack" runat="server" Text="GoBack" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:LinkButton ID="IncidentConsole" runat="server" Text="Incident Console" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><asp:Button ID="GoURL" runat="server" Text="GoURL" /></div>
  </form>
</body>
</html>
