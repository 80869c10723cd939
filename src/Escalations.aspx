<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.escalations" %>
<%@ Register TagPrefix="FTB" Namespace="FreeTextBoxControls" Assembly="Biz" %>
<html>
<head>
  <title>Escalations</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="DBIDLabel" runat="server" Text="DBID" /> <asp:TextBox ID="dbid" runat="server" /></div>
    <div><asp:Label ID="EscalationStartCriteriaLabel" runat="server" Text="Escalation Start Criteria" /> <asp:TextBox ID="EscalationStartCriteria" runat="server" /></div>
    <div><asp:Label ID="EscalationStopCriteriaLabel" runat="server" Text="Escalation Stop Criteria" /> <asp:TextBox ID="EscalationStopCriteria" runat="server" /></div>
    <div><asp:Label ID="EscalateAfterLabel" runat="server" Text="Escalate After" /> <asp:TextBox ID="EscalateAfter" runat="server" /></div>
    <div><asp:Label ID="TypeLabel" runat="server" Text="Type" /> <asp:DropDownList ID="EscalateAfterType" runat="server" /></div>
    <div><asp:Label ID="ModuleLabel" runat="server" Text="Module" /> <asp:DropDownList ID="Modules" runat="server" /></div>
    <div><asp:Label ID="ActionLabel" runat="server" Text="Action" /></div>
    <div><asp:Label ID="CommentLabel" runat="server" Text="Comment" /> <asp:TextBox ID="Comment" runat="server" /></div>
    <div><asp:Label ID="EnabledLabel" runat="server" Text="Enabled" /> <asp:RadioButtonList ID="Enabled" runat="server" RepeatDirection="Horizontal"><asp:ListItem>TRUE</asp:ListItem><asp:ListItem>FALSE</asp:ListItem></asp:RadioButtonList></div>
    <div><asp:Label ID="EscalationIDLabel" runat="server" Text="Escalation ID" /> <asp:TextBox ID="EscalationID" runat="server" /></div>
    <div><asp:Label ID="EmailInformationLabel" runat="server" Text="Email Information" /></div>
    <div><asp:Label ID="SetFieldInformationLabel" runat="server" Text="Set Field Information" /></div>
    <div><asp:Label ID="NotifyWhomLabel" runat="server" Text="Notify Whom" /> <asp:TextBox ID="NotifyWhom" runat="server" /></div>
    <div><asp:Label ID="EmailSubjectLabel" runat="server" Text="Email Subject" /> <asp:TextBox ID="EmailSubject" runat="server" /></div>
    <div><asp:Label ID="EmailBodyLabel" runat="server" Text="Email Body" /> <asp:TextBox ID="EmailBody" runat="server" /></div>
    <div><asp:Label ID="SetFieldLabel" runat="server" Text="Set Field" /> <asp:TextBox ID="SetField" runat="server" /></div>
    <div><asp:Label ID="SetFieldIfLabel" runat="server" Text="Set Field If" /> <asp:TextBox ID="SetFieldIf" runat="server" /></div>
    <div><asp:Button ID="ClearEscalationInfo" runat="server" Text="ClearEscalationInfo" /></div>
    <div><asp:Button ID="SaveEscalation" runat="server" Text="SaveEscalation" /></div>
    <div><asp:Button ID="DeleteEscalation" runat="server" Text="DeleteEscalation" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="20" DataKeyField="EscalationID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><span class="cap">Send E Mail Action</span> <asp:CheckBox ID="SendEMailAction" runat="server" /></div>
    <div><span class="cap">Set Field Action</span> <asp:CheckBox ID="SetFieldAction" runat="server" /></div>
    <div><span class="cap">Continuous</span> <asp:CheckBox ID="Continuous" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">One Time</span> <asp:CheckBox ID="OneTime" runat="server" AutoPostBack="True" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="StartNewIncident" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="ChangeSettings" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:Button ID="Auditing" runat="server" Text="Auditing" /></div>
    <div><asp:Button ID="Button1" runat="server" Text="Button1" /></div>
    <div><asp:Button ID="Notifications" runat="server" Text="Notifications" /></div>
    <div><asp:Button ID="AgentAssignments" runat="server" Text="AgentAssignments" /></div>
    <div><asp:Button ID="GroupAssignments" runat="server" Text="GroupAssignments" /></div>
    <div><asp:Button ID="Categorizations" runat="server" Text="Categorizations" /></div>
    <div><asp:Button ID="Groups" runat="server" Text="Groups" /></div>
    <div><asp:Button ID="Agent" runat="server" Text="Agent" /></div>
    <div><span class="cap">Keywords</span> <asp:DropDownList ID="Keywords" runat="server" /></div>
    <div><asp:Button ID="AddKeyword" runat="server" Text="AddKeyword" /></div>
    <div><asp:LinkButton ID="AdministratorConsole" runat="server" Text="AdministratorConsole" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><span class="cap">Free Text Box 2</span> <FTB:FreeTextBox ID="FreeTextBox2" runat="server" /></div>
  </form>
</body>
</html>
