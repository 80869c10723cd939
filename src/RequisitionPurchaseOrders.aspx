<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.RequisitionPurchaseOrders" %>
<html>
<head>
  <title>RequisitionPurchaseOrders</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Button ID="IncidentButton" runat="server" Text="IncidentButton" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
    <div><asp:Label ID="DurationLabel1" runat="server" /></div>
    <div><span class="cap">Worklog Date</span> <asp:TextBox ID="WorklogDate" runat="server" /></div>
    <div><asp:Label ID="CommentLabel" runat="server" Text="Comment" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="20" DataKeyField="PurchaseOrderID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:HyperLink ID="HelpLink" runat="server" Text="HelpLink" NavigateUrl="#" /></div>
    <div><asp:Label ID="WorklogLabel" runat="server" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="WorklogButton" runat="server" Text="WorklogButton" /></div>
    <div><asp:Button ID="Attachments" runat="server" Text="Attachments" /></div>
    <div><asp:Button ID="Audit" runat="server" Text="Audit" /></div>
    <div><asp:Button ID="DeleteWorklog" runat="server" Text="Show Detailed POs" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:Button ID="ClearWorklog" runat="server" Text="Clear" /></div>
    <div><asp:Panel ID="Panel9" runat="server"></asp:Panel></div>
    <div><asp:Button ID="CurrentIncidentID" runat="server" Text="CurrentIncidentID" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:Button ID="ImpactedAreas" runat="server" Text="Purchase Orders" /></div>
    <div><asp:Button ID="Worklogs" runat="server" Text="Worklogs" /></div>
    <div><asp:Button ID="AuditButton" runat="server" Text="AuditButton" /></div>
    <div><asp:Button ID="AttachmentsButton" runat="server" Text="Attachments" /></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
    <div><asp:Label ID="SubmitterLabel" runat="server" Text="Submitter" /> <asp:TextBox ID="Submitter" runat="server" /></div>
    <div><asp:Label ID="LastModifiedDateLabel" runat="server" Text="Last Modified Date" /> <asp:TextBox ID="LastModifiedDate" runat="server" /></div>
    <div><asp:Label ID="LastModifiedByLabel" runat="server" Text="Last Modified By" /> <asp:TextBox ID="LastModifiedBy" runat="server" /></div>
    <div><asp:Label ID="CreateDateLabel" runat="server" Text="Create Date" /> <asp:TextBox ID="CreateDate" runat="server" /></div>
    <div><asp:Button ID="ResolutionButton" runat="server" Text="Approvals" /></div>
    <div><asp:LinkButton ID="IncidentConsole" runat="server" Text="Requisition Console" /></div>
    <div><asp:LinkButton ID="MyProblemRequests" runat="server" Text="MyProblemRequests" /></div>
    <div><asp:Label ID="ResolutionDateLabel" runat="server" Text="Resolution Date" /></div>
    <div><span class="cap">Problem Duration</span> <asp:TextBox ID="ProblemDuration" runat="server" /></div>
    <div><asp:Label ID="WorkAroundLabel" runat="server" Text="Work Around" /> <asp:TextBox ID="WorkAround" runat="server" /></div>
    <div><asp:Label ID="RootCauseLabel" runat="server" Text="Root Cause" /> <asp:DropDownList ID="RootCause" runat="server" /></div>
    <div><asp:Label ID="ClosureSourceLabel" runat="server" Text="Closure Source" /> <asp:DropDownList ID="ClosureSource" runat="server" /></div>
    <div><asp:Label ID="WorkaroundDeterminedLabel" runat="server" Text="Workaround Determined" /></div>
    <div><span class="cap">Work Around Date</span> <asp:TextBox ID="WorkAroundDate" runat="server" /></div>
    <div><asp:Label ID="KnownErrorCreatedLabel" runat="server" Text="Known Error Created" /> <asp:TextBox ID="KnownErrorCreated" runat="server" /></div>
    <div><asp:Label ID="KnowledgebaseEntryLabel" runat="server" Text="Knowledgebase Entry" /> <asp:TextBox ID="KnowledgebaseEntry" runat="server" /></div>
    <div><asp:Label ID="ResolutionDetailsLabel" runat="server" Text="Resolution Details" /></div>
    <div><span class="cap">Resolution Description</span> <asp:TextBox ID="ResolutionDescription" runat="server" /></div>
    <div><asp:Button ID="AddResolution" runat="server" Text="Create PO" /></div>
    <div><asp:Label ID="DBIDLabel" runat="server" Text="DBID" /> <asp:TextBox ID="DBID" runat="server" /></div>
    <div><asp:Button ID="Incident" runat="server" Text="Requisition" /></div>
    <div><asp:LinkButton ID="Priority1Incidents" runat="server" Text="My Pending Requisitions" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="Start New Requisition" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
  </form>
</body>
</html>
