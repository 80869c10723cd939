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
    <div><asp:LinkButton ID="LinkButton3" runat="server" Text="LinkButton3" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:Button ID="Approvals" runat="server" Text="Approvals" /></div>
    <div><asp:Label ID="ApprovalsLabel" runat="server" /></div>
    <div><asp:Button ID="ClearApproval" runat="server" Text="ClearApproval" /></div>
    <div><asp:Button ID="SaveApproval" runat="server" Text="SaveApproval" /></div>
    <div><asp:Button ID="DeleteApproval" runat="server" Text="DeleteApproval" /></div>
    <div><asp:DropDownList ID="ApprovalGroup" runat="server" /></div>
    <div><asp:Label ID="ApprovalGroupLabel" runat="server" /></div>
    <div><asp:Label ID="ApproverNameLabel" runat="server" /></div>
    <div><asp:DropDownList ID="ApproverName" runat="server" /></div>
    <div><asp:DropDownList ID="RejectionReason" runat="server" /></div>
    <div><asp:Label ID="RejectionReasonLabel" runat="server" /></div>
    <div><asp:Label ID="SequenceLabel" runat="server" /></div>
    <div><asp:Label ID="ApprovalStatusLabel" runat="server" /></div>
    <div><asp:Label ID="CommentsLabel" runat="server" /></div>
    <div><asp:TextBox ID="Comments" runat="server" /></div>
    <div><asp:LinkButton ID="ChangeProfile" runat="server" Text="ChangeProfile" /></div>
    <div><asp:DropDownList ID="ApprovalStatus" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">ApprovalDeadline</span> <asp:TextBox ID="ApprovalDeadline" runat="server" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><span class="cap">DecisionDate</span> <asp:TextBox ID="DecisionDate" runat="server" /></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:TextBox ID="ActualApprover" runat="server" /></div>
    <div><asp:Label ID="ActualApproverLabel" runat="server" /></div>
    <div><asp:Label ID="AprovalInformationLabel" runat="server" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:Label ID="SystemInformationLabel" runat="server" Text="System Information" /></div>
    <div><asp:Label ID="DBIDLabel" runat="server" Text="DBID" /></div>
    <div><asp:TextBox ID="DBID" runat="server" /></div>
    <div><asp:Label ID="CreateDateLabel" runat="server" Text="Create Date" /></div>
    <div><asp:TextBox ID="CreateDate" runat="server" /></div>
    <div><asp:Label ID="SubmitterLabel" runat="server" Text="Submitter" /></div>
    <div><asp:TextBox ID="Submitter" runat="server" /></div>
    <div><asp:Label ID="LastModifiedDateLabel" runat="server" Text="Last Modified Date" /></div>
    <div><asp:TextBox ID="LastModifiedDate" runat="server" /></div>
    <div><asp:Label ID="LastModifiedByLabel" runat="server" Text="Last Modified By" /></div>
    <div><asp:TextBox ID="LastModifiedBy" runat="server" /></div>
    <div><span class="cap">GroupApproval</span> <asp:CheckBox ID="GroupApproval" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">IndividualApprover</span> <asp:CheckBox ID="IndividualApprover" runat="server" AutoPostBack="True" /></div>
    <div><asp:DropDownList ID="ApprovalPhase" runat="server" /></div>
    <div><asp:Label ID="ApprovalPhaseLabel" runat="server" Text="Approval Phase" /></div>
    <div><asp:DropDownList ID="Sequence" runat="server" /></div>
    <div><asp:Label ID="Label3" runat="server" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="10" DataKeyField="ApprovalID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Button ID="Resolution" runat="server" Text="Resolution" /></div>
    <div><asp:Button ID="ImpactedAreas" runat="server" Text="ImpactedAreas" /></div>
    <div><asp:Button ID="Audit" runat="server" Text="Audit" /></div>
    <div><asp:Button ID="Attach" runat="server" Text="Attach" /></div>
    <div><asp:Button ID="Worklogs" runat="server" Text="Worklogs" /></div>
    <div><asp:Button ID="IncidentButton" runat="server" Text="IncidentButton" /></div>
    <div><asp:Button ID="IncidentAssociations" runat="server" Text="IncidentAssociations" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="SearchButton" /></div>
    <div><asp:LinkButton ID="IncidentConsole" runat="server" Text="IncidentConsole" /></div>
    <div><asp:Button ID="IncidentApprovalsButton" runat="server" Text="IncidentApprovalsButton" /></div>
    <div><asp:Button ID="Attributes" runat="server" Text="Attributes" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
  </form>
</body>
</html>
