<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.ServiceRequestWorklog" %>
<%@ Register TagPrefix="FTB" Namespace="FreeTextBoxControls" Assembly="Biz" %>
<html>
<head>
  <title>ServiceRequestWorklog</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Button ID="IncidentButton" runat="server" Text="Incident" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
    <div><asp:Button ID="AddWorklog" runat="server" Text="Save" /></div>
    <div><asp:Label ID="DurationLabel1" runat="server" Text="Duration" /> <asp:TextBox ID="WorklogDuration" runat="server" /></div>
    <div><asp:Label ID="WorkLogDateLabel" runat="server" Text="WorkLog Date" /> <asp:TextBox ID="WorklogDate" runat="server" /></div>
    <div><asp:Label ID="CommentLabel" runat="server" Text="Comments" /></div>
    <div><span class="cap">Worklog Entry</span> <asp:TextBox ID="WorklogEntry" runat="server" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="LinkButton3" runat="server" Text="Start New Incident" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:Label ID="WorklogLabel" runat="server" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="WorklogButton" runat="server" Text="Worklogs" /></div>
    <div><asp:Button ID="Attachments" runat="server" Text="Attachments" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="10" DataKeyField="C2" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Button ID="ModifyWorklog" runat="server" Text="ModifyWorklog" /></div>
    <div><asp:Button ID="DeleteWorklog" runat="server" Text="DeleteWorklog" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:Button ID="ClearWorklog" runat="server" Text="Clear" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><span class="cap">Free Text Box 1</span> <FTB:FreeTextBox ID="FreeTextBox1" runat="server" /></div>
  </form>
</body>
</html>
