<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.RequisitionApprovals" %>
<html>
<head>
  <title>RequisitionApprovals</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:LinkButton ID="Linkbutton4" runat="server" Text="Linkbutton4" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="IncidentButton" runat="server" Text="IncidentButton" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="SearchButton" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="LinkButton3" runat="server" Text="LinkButton3" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="ChangeSettings" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:HyperLink ID="EasyAccessAdmin" runat="server" Text="EasyAccessAdmin" NavigateUrl="#" /></div>
    <div><asp:Label ID="WorklogLabel" runat="server" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:Button ID="WorklogButton" runat="server" Text="WorklogButton" /></div>
    <div><asp:Button ID="Attachments" runat="server" Text="Attachments" /></div>
    <div><asp:Button ID="Knowledgebasebutton" runat="server" Text="Knowledgebasebutton" /></div>
    <div><asp:Button ID="Whiteboard" runat="server" Text="Whiteboard" /></div>
    <div><asp:Button ID="Audit" runat="server" Text="Audit" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="10" DataKeyField="ApprovalID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="Label3" runat="server" /></div>
    <div><span class="cap">ApprovedBy</span> <asp:TextBox ID="ApprovedBy" runat="server" /></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
    <div><span class="cap">DecisionDate</span> <asp:TextBox ID="DecisionDate" runat="server" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><span class="cap">ApprovalDeadline</span> <asp:TextBox ID="ApprovalDeadline" runat="server" /></div>
    <div><asp:DropDownList ID="ApprovalStatus" runat="server" AutoPostBack="True" /></div>
    <div><asp:DropDownList ID="ApprovalPhase" runat="server" /></div>
    <div><asp:Label ID="ApprovalPhaseLabel" runat="server" /></div>
    <div><asp:Label ID="ApprovalStatusLabel" runat="server" /></div>
    <div><asp:DropDownList ID="Sequence" runat="server" /></div>
    <div><asp:Label ID="SequenceLabel" runat="server" /></div>
    <div><asp:Label ID="RejectionReasonLabel" runat="server" /></div>
    <div><asp:DropDownList ID="RejectionReason" runat="server" /></div>
    <div><asp:Button ID="Reject" runat="server" Text="Reject" /></div>
    <div><asp:Button ID="Approve" runat="server" Text="Approve" /></div>
    <div><asp:DropDownList ID="ApproverName" runat="server" /></div>
    <div><asp:Label ID="ApproverNameLabel" runat="server" /></div>
    <div><asp:Label ID="ApprovalGroupLabel" runat="server" /></div>
    <div><asp:DropDownList ID="ApprovalGroup" runat="server" /></div>
    <div><asp:Button ID="DeleteApproval" runat="server" Text="Delete" /></div>
    <div><asp:Button ID="SaveApproval" runat="server" Text="Save" /></div>
    <div><asp:Button ID="ClearApproval" runat="server" Text="Clear" /></div>
    <div><asp:TextBox ID="ActualApprover" runat="server" /></div>
    <div><asp:Label ID="ActualApproverLabel" runat="server" /></div>
    <div><asp:Label ID="ApprovalInformationLabel" runat="server" /></div>
    <div><asp:DropDownList ID="SLA" runat="server" /></div>
    <div><asp:Label ID="SLALabel" runat="server" Text="SLA" /></div>
    <div><asp:TextBox ID="Comments" runat="server" /></div>
    <div><asp:Label ID="CommentsLabel" runat="server" /></div>
    <div><span class="cap">IndividualApproverRadioButton</span> <asp:CheckBox ID="IndividualApproverRadioButton" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">GroupApprovalRadioButton</span> <asp:CheckBox ID="GroupApprovalRadioButton" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">DBID</span> <asp:TextBox ID="DBID" runat="server" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
  </form>
</body>
</html>
