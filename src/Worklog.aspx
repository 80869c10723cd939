<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.Worklog" %>
<%@ Register TagPrefix="FTB" Namespace="FreeTextBoxControls" Assembly="Biz" %>
<html>
<head>
  <title>Worklog</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Button ID="IncidentButton" runat="server" Text="IncidentButton" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
    <div><asp:Button ID="AddWorklog" runat="server" Text="Save Worklog" /></div>
    <div><asp:Label ID="DurationLabel1" runat="server" Text="Duration" /> <asp:TextBox ID="WorklogDuration" runat="server" /></div>
    <div><asp:Label ID="WorkLogDateLabel" runat="server" Text="Date" /> <asp:TextBox ID="WorklogDate" runat="server" /></div>
    <div><asp:Label ID="CommentLabel" runat="server" Text="Comment" /></div>
    <div><span class="cap">Worklog Entry</span> <asp:TextBox ID="WorklogEntry" runat="server" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:Label ID="WorklogLabel" runat="server" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="WorklogButton" runat="server" Text="WorklogButton" /></div>
    <div><asp:Button ID="Attachments" runat="server" Text="Attachments" /></div>
    <div><asp:Button ID="Audit" runat="server" Text="Audit" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" DataKeyField="WorkLogID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Button ID="DeleteWorklog" runat="server" Text="Delete Worklog" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><span class="cap">Worklog ID</span> <asp:TextBox ID="WorklogID" runat="server" /></div>
    <div><asp:Button ID="ClearWorklog" runat="server" Text="Clear Worklog" /></div>
    <div><asp:Panel ID="Panel9" runat="server"></asp:Panel></div>
    <div><asp:Button ID="CurrentIncidentID" runat="server" Text="CurrentIncidentID" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:Button ID="ImpactedAreas" runat="server" Text="Impacted Areas" /></div>
    <div><asp:Button ID="Worklogs" runat="server" Text="Worklogs" /></div>
    <div><asp:Button ID="AuditButton" runat="server" Text="Audit" /></div>
    <div><asp:Button ID="AttachmentsButton" runat="server" Text="Attachments" /></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
    <div><asp:Label ID="SubmitterLabel" runat="server" Text="Submitter" /> <asp:TextBox ID="Submitter" runat="server" /></div>
    <div><asp:Label ID="LastModifiedDateLabel" runat="server" Text="Last Modified Date" /> <asp:TextBox ID="LastModifiedDate" runat="server" /></div>
    <div><asp:Label ID="LastModifiedByLabel" runat="server" Text="Last Modified By" /> <asp:TextBox ID="LastModifiedBy" runat="server" /></div>
    <div><asp:Label ID="DBIDLabel" runat="server" Text="DBID" /></div>
    <div><asp:Label ID="CreateDateLabel" runat="server" Text="Create Date" /> <asp:TextBox ID="CreateDate" runat="server" /></div>
    <div><asp:Button ID="ResolutionButton" runat="server" Text="Resolution" /></div>
    <div><asp:LinkButton ID="IncidentConsole" runat="server" Text="Incident Console" /></div>
    <div><asp:Button ID="Incident" runat="server" Text="Incident" /></div>
    <div><asp:LinkButton ID="Priority1Incidents" runat="server" Text="Priority 1 Incidents" /></div>
    <div><asp:LinkButton ID="MyOpenIncidents" runat="server" Text="My Open Incidents" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="Start New Incident" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:Button ID="IncidentApprovals" runat="server" Text="Approvals" /></div>
    <div><asp:Button ID="Attributes" runat="server" Text="Request Fields" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><asp:Label ID="Label1" runat="server" Text="Make Worklog Available to..." /></div>
    <div><span class="cap">Worklog Type</span> <asp:RadioButtonList ID="WorklogType" runat="server" RepeatDirection="Horizontal"><asp:ListItem>Contact and Agents</asp:ListItem><asp:ListItem Selected="True">Agents Only</asp:ListItem></asp:RadioButtonList></div>
    <div><span class="cap">Free Text Box 1</span> <FTB:FreeTextBox ID="FreeTextBox1" runat="server" /></div>
  </form>
</body>
</html>
