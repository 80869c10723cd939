<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.ServiceRequestPurchaseOrderApprovals" %>
<html>
<head>
  <title>ServiceRequestPurchaseOrderApprovals</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Button ID="No" runat="server" Text="No" Enabled="False" /></div>
    <div><asp:LinkButton ID="Linkbutton4" runat="server" Text="Requisition Console" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" Enabled="False" /></div>
    <div><asp:Button ID="IncidentButton" runat="server" Text="PurchaseOrder" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="Site Feedback" /></div>
    <div><asp:LinkButton ID="LinkButton3" runat="server" Text="Start New Requisition" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="My Requisitions" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="My Pending Requisitions" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="Frequently Asked" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:HyperLink ID="EasyAccessAdmin" runat="server" Text="EasyAccessAdmin" NavigateUrl="#" /></div>
    <div><asp:Label ID="WorklogLabel" runat="server" Text="PurchaseOrder Approvals" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="WorklogButton" runat="server" Text="Purchase Orders" /></div>
    <div><asp:Button ID="Attachments" runat="server" Text="Worklog" /></div>
    <div><asp:Button ID="Knowledgebasebutton" runat="server" Text="Associations" /></div>
    <div><asp:Button ID="Whiteboard" runat="server" Text="Whiteboard" /></div>
    <div><asp:Button ID="Audit" runat="server" Text="Approvals" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Attachments" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" DataKeyField="ApprovalID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" Text="Num Found" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="Label3" runat="server" /></div>
    <div><span class="cap">Approved By</span> <asp:TextBox ID="ApprovedBy" runat="server" /></div>
    <div><asp:Label ID="Label2" runat="server" Text="Descision Date" /></div>
    <div><span class="cap">Decision Date</span> <asp:TextBox ID="DecisionDate" runat="server" /></div>
    <div><asp:Label ID="Label1" runat="server" Text="Deadline" /> <asp:TextBox ID="ApprovalDeadline" runat="server" /></div>
    <div><asp:Label ID="ApprovalStatusLabel" runat="server" Text="Approval Status" /> <asp:DropDownList ID="ApprovalStatus" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="ApprovalPhaseLabel" runat="server" Text="Decision Information" /> <asp:DropDownList ID="ApprovalPhase" runat="server" /></div>
    <div><asp:Label ID="SequenceLabel" runat="server" Text="Sequence" /> <asp:DropDownList ID="Sequence" runat="server" /></div>
    <div><asp:Label ID="RejectionReasonLabel" runat="server" Text="Rejection Reason" /> <asp:DropDownList ID="RejectionReason" runat="server" /></div>
    <div><asp:Button ID="Reject" runat="server" Text="Reject" /></div>
    <div><asp:Button ID="Approve" runat="server" Text="Approve" /></div>
    <div><asp:Label ID="ApproverNameLabel" runat="server" Text="Approver Name" /> <asp:DropDownList ID="ApproverName" runat="server" /></div>
    <div><asp:Label ID="ApprovalGroupLabel" runat="server" Text="Approval Group" /> <asp:DropDownList ID="ApprovalGroup" runat="server" /></div>
    <div><asp:Button ID="DeleteApproval" runat="server" Text="Delete" /></div>
    <div><asp:Button ID="SaveApproval" runat="server" Text="Save" /></div>
    <div><asp:Button ID="ClearApproval" runat="server" Text="Clear" /></div>
    <div><asp:Label ID="ActualApproverLabel" runat="server" Text="Decision Maker" /> <asp:TextBox ID="ActualApprover" runat="server" /></div>
    <div><asp:Label ID="ApprovalInformationLabel" runat="server" Text="Approval Information" /></div>
    <div><asp:Label ID="SLALabel" runat="server" Text="SLA" /> <asp:DropDownList ID="SLA" runat="server" /></div>
    <div><asp:Label ID="CommentsLabel" runat="server" Text="Description" /> <asp:TextBox ID="Comments" runat="server" /></div>
    <div><asp:CheckBox ID="IndividualApproverRadioButton" runat="server" Text="Individual Approver" /></div>
    <div><asp:CheckBox ID="GroupApprovalRadioButton" runat="server" Text="Group Approval" /></div>
    <div><span class="cap">DBID</span> <asp:TextBox ID="DBID" runat="server" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
  </form>
</body>
</html>
