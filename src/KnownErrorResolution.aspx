<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.KnownErrorResolution" %>
<html>
<head>
  <title>KnownErrorResolution</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Button ID="IncidentButton" runat="server" Text="IncidentButton" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
    <div><asp:Label ID="CommentLabel" runat="server" Text="Resolution" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:Label ID="WorklogLabel" runat="server" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="WorklogButton" runat="server" Text="WorklogButton" /></div>
    <div><asp:Button ID="Attachments" runat="server" Text="Attachments" /></div>
    <div><asp:Button ID="Audit" runat="server" Text="Audit" /></div>
    <div><asp:Button ID="DeleteWorklog" runat="server" Text="Delete" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:Button ID="ClearWorklog" runat="server" Text="Clear" /></div>
    <div><asp:Panel ID="Panel9" runat="server"></asp:Panel></div>
    <div><asp:Button ID="CurrentIncidentID" runat="server" Text="CurrentIncidentID" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:Button ID="Worklogs" runat="server" Text="Worklogs" /></div>
    <div><asp:Button ID="AuditButton" runat="server" Text="Audit" /></div>
    <div><asp:Button ID="AttachmentsButton" runat="server" Text="Attachments" /></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
    <div><asp:Label ID="SubmitterLabel" runat="server" Text="Submitter" /> <asp:TextBox ID="Submitter" runat="server" /></div>
    <div><asp:Label ID="LastModifiedDateLabel" runat="server" Text="Last Modified Date" /> <asp:TextBox ID="LastModifiedDate" runat="server" /></div>
    <div><asp:Label ID="LastModifiedByLabel" runat="server" Text="Last Modified By" /> <asp:TextBox ID="LastModifiedBy" runat="server" /></div>
    <div><asp:Label ID="CreateDateLabel" runat="server" Text="Create Date" /> <asp:TextBox ID="CreateDate" runat="server" /></div>
    <div><asp:Button ID="ResolutionButton" runat="server" Text="Resolution" /></div>
    <div><asp:LinkButton ID="IncidentConsole" runat="server" Text="Incident Console" /></div>
    <div><asp:LinkButton ID="MyOpenIncidents" runat="server" Text="My Open Incidents" /></div>
    <div><asp:Label ID="WorkAroundLabel" runat="server" Text="Workaround" /> <asp:TextBox ID="WorkAround" runat="server" /></div>
    <div><asp:Label ID="RootCauseLabel" runat="server" Text="Root Cause" /> <asp:DropDownList ID="RootCause" runat="server" /></div>
    <div><asp:Label ID="ClosureSourceLabel" runat="server" Text="Closure Source" /> <asp:DropDownList ID="ClosureSource" runat="server" /></div>
    <div><asp:Label ID="WorkaroundDeterminedLabel" runat="server" Text="Workaround Date" /> <asp:TextBox ID="WorkAroundDate" runat="server" /></div>
    <div><asp:Label ID="KnownErrorCreatedLabel" runat="server" Text="Known Error Created" /> <asp:TextBox ID="KnownErrorCreated" runat="server" /></div>
    <div><asp:Label ID="KnowledgebaseEntryLabel" runat="server" Text="Knowledgebase" /> <asp:TextBox ID="KnowledgebaseEntry" runat="server" /></div>
    <div><asp:Label ID="ResolutionDetailsLabel" runat="server" Text="Resolution Details" /></div>
    <div><span class="cap">Resolution Description</span> <asp:TextBox ID="ResolutionDescription" runat="server" /></div>
    <div><asp:Button ID="AddResolution" runat="server" Text="Save" /></div>
    <div><asp:Label ID="DBIDLabel" runat="server" Text="DBID" /> <asp:TextBox ID="DBID" runat="server" /></div>
    <div><asp:Button ID="KnownErrorButton" runat="server" Text="Known Error" /></div>
    <div><asp:LinkButton ID="MyKnownErrorRequests" runat="server" Text="My Known Errors" /></div>
    <div><asp:LinkButton ID="NewKnownErrorRequest" runat="server" Text="New Known Error" /></div>
    <div><asp:Label ID="DurationLabel1" runat="server" Text="Duration" /> <asp:TextBox ID="KnownErrorDuration" runat="server" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:Label ID="ResolutionDateLabel" runat="server" Text="Resolution Date" /> <asp:TextBox ID="ResolutionDate" runat="server" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
  </form>
</body>
</html>
