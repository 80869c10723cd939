<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.IncidentApprovals" %>
<html>
<head>
  <title>IncidentApprovals</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="LinkButton3" runat="server" Text="New Incident Request" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="My Incident Requests" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="Approvals" runat="server" Text="Approvals" /></div>
    <div><asp:Label ID="ApprovalsLabel" runat="server" Text="Incident Approvals" /></div>
    <div><asp:Button ID="ClearApproval" runat="server" Text="Clear" /></div>
    <div><asp:Button ID="SaveApproval" runat="server" Text="Save" /></div>
    <div><asp:Button ID="DeleteApproval" runat="server" Text="Delete" /></div>
    <div><asp:Label ID="ApprovalGroupLabel" runat="server" Text="Approval Group" /> <asp:DropDownList ID="ApprovalGroup" runat="server" /></div>
    <div><asp:Label ID="ApproverNameLabel" runat="server" Text="Approver Name" /> <asp:DropDownList ID="ApproverName" runat="server" /></div>
    <div><asp:Label ID="RejectionReasonLabel" runat="server" Text="Rejection Reason" /> <asp:DropDownList ID="RejectionReason" runat="server" /></div>
    <div><asp:Label ID="CommentsLabel" runat="server" Text="Description" /> <asp:TextBox ID="Comments" runat="server" /></div>
    <div><asp:LinkButton ID="ChangeProfile" runat="server" Text="Change My Profile" /></div>
    <div><asp:Label ID="ApprovalStatusLabel" runat="server" Text="Approval Status" /> <asp:DropDownList ID="ApprovalStatus" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Label1" runat="server" Text="Deadline" /> <asp:TextBox ID="ApprovalDeadline" runat="server" /></div>
    <div><span class="cap">Decision Date</span> <asp:TextBox ID="DecisionDate" runat="server" /></div>
    <div><asp:Label ID="Label2" runat="server" Text="Descision Date" /></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="ActualApproverLabel" runat="server" Text="Decision Maker" /> <asp:TextBox ID="ActualApprover" runat="server" /></div>
    <div><asp:Label ID="AprovalInformationLabel" runat="server" Text="Approval Information" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:Label ID="SystemInformationLabel" runat="server" Text="System Information" /></div>
    <div><asp:Label ID="DBIDLabel" runat="server" Text="DBID" /> <asp:TextBox ID="DBID" runat="server" /></div>
    <div><asp:Label ID="CreateDateLabel" runat="server" Text="Create Date" /> <asp:TextBox ID="CreateDate" runat="server" /></div>
    <div><asp:Label ID="SubmitterLabel" runat="server" Text="Submitter" /> <asp:TextBox ID="Submitter" runat="server" /></div>
    <div><asp:Label ID="LastModifiedDateLabel" runat="server" Text="Last Modified Date" /> <asp:TextBox ID="LastModifiedDate" runat="server" /></div>
    <div><asp:Label ID="LastModifiedByLabel" runat="server" Text="Last Modified By" /> <asp:TextBox ID="LastModifiedBy" runat="server" /></div>
    <div><asp:CheckBox ID="GroupApproval" runat="server" AutoPostBack="True" Text="Group Approval" /></div>
    <div><span class="cap">Individual Approver</span> <asp:CheckBox ID="IndividualApprover" runat="server" AutoPostBack="True" Text="Individual Approval" /></div>
    <div><asp:Label ID="ApprovalPhaseLabel" runat="server" Text="Approval Phase" /> <asp:DropDownList ID="ApprovalPhase" runat="server" /></div>
    <div><asp:Label ID="SequenceLabel" runat="server" Text="Sequence" /> <asp:DropDownList ID="Sequence" runat="server" /></div>
    <div><asp:Label ID="Label3" runat="server" Text="Decision Information" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="10" DataKeyField="ApprovalID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Button ID="Resolution" runat="server" Text="Resolution" /></div>
    <div><asp:Button ID="ImpactedAreas" runat="server" Text="Impacted Areas" /></div>
    <div><asp:Button ID="Audit" runat="server" Text="Audit" /></div>
    <div><asp:Button ID="Attach" runat="server" Text="Attachments" /></div>
    <div><asp:Button ID="Worklogs" runat="server" Text="Worklogs" /></div>
    <div><asp:Button ID="IncidentButton" runat="server" Text="Incident" /></div>
    <div><asp:Button ID="IncidentAssociations" runat="server" Text="Associations" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
    <div><asp:LinkButton ID="IncidentConsole" runat="server" Text="IncidentConsole" /></div>
    <div><asp:Button ID="IncidentApprovalsButton" runat="server" Text="Approvals" /></div>
    <div><asp:Button ID="Attributes" runat="server" Text="Request Fields" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
  </form>
</body>
</html>
