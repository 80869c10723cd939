<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.email" %>
<html>
<head>
  <title>email</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><span class="cap">dbid</span> <asp:TextBox ID="dbid" runat="server" /></div>
    <div><asp:Label ID="EmailServerSetttingsLabel" runat="server" Text="Email Server Setttings" /></div>
    <div><asp:Label ID="OperatingSystemLabel" runat="server" Text="Operating System" /> <asp:DropDownList ID="OperatingSystem" runat="server" /></div>
    <div><asp:Label ID="DeliveryMethodLabel" runat="server" Text="Delivery Method" /> <asp:DropDownList ID="DeliveryMethod" runat="server" /></div>
    <div><asp:Label ID="OperatingSystemHelpLabel" runat="server" Text="Operating System Help" /></div>
    <div><asp:Label ID="DeliveryMethodHelpLabel" runat="server" Text="Delivery Method Help" /></div>
    <div><asp:Label ID="SMTPServerLabel" runat="server" Text="SMTP Server" /> <asp:TextBox ID="SMTPServer" runat="server" /></div>
    <div><asp:Label ID="SMTPServerHelpLabel" runat="server" Text="SMTP Server Help" /></div>
    <div><asp:Label ID="PickupDirectoryLabel" runat="server" Text="Pickup Directory" /> <asp:TextBox ID="PickupDirectory" runat="server" /></div>
    <div><asp:Label ID="PickupDirectoryHelpLabel" runat="server" Text="Pickup Directory Help" /></div>
    <div><asp:Label ID="FromEmailAddressLabel" runat="server" Text="From Email Address" /> <asp:TextBox ID="FromEmailAddress" runat="server" /></div>
    <div><asp:Label ID="EMailAddressHelpLabel" runat="server" Text="E Mail Address Help" /></div>
    <div><asp:Label ID="PollingIntervalLabel" runat="server" Text="Polling Interval" /> <asp:TextBox ID="PollingInterval" runat="server" /></div>
    <div><asp:Label ID="PollingIntervalHelpLabel" runat="server" Text="Polling Interval Help" /></div>
    <div><asp:Label ID="EmailSubmissionLabel" runat="server" Text="Email Submission" /> <asp:DropDownList ID="EmailSubmission" runat="server" /></div>
    <div><asp:Label ID="EmailSubmissionHelpLabel" runat="server" Text="Email Submission Help" /></div>
    <div><asp:Label ID="AdminEMailLabel" runat="server" Text="Admin E Mail" /> <asp:TextBox ID="AdminEMail" runat="server" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="StartNewIncident" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="ChangeSettings" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:Button ID="AgentLogin" runat="server" Text="AgentLogin" /></div>
    <div><asp:Button ID="Button1" runat="server" Text="Button1" /></div>
    <div><asp:Button ID="Settings" runat="server" Text="Settings" /></div>
    <div><asp:Button ID="Licensing" runat="server" Text="Licensing" /></div>
    <div><asp:Button ID="RecordLocking" runat="server" Text="RecordLocking" /></div>
    <div><asp:Button ID="SystemMessages" runat="server" Text="SystemMessages" /></div>
    <div><asp:LinkButton ID="AdministratorConsole" runat="server" Text="AdministratorConsole" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" DataKeyField="EMailSettingsID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Button ID="SaveSettings" runat="server" Text="SaveSettings" /></div>
    <div><asp:Button ID="No" runat="server" Enabled="false" Text="No" /></div>
    <div><asp:Button ID="Yes" runat="server" Enabled="false" Text="Yes" /></div>
    <div><asp:Button ID="Clear" runat="server" Text="Clear" /></div>
    <div><asp:Button ID="DeleteEMailSetting" runat="server" Text="DeleteEMailSetting" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
    <div><asp:Button ID="ModifyEmailSettings" runat="server" Text="ModifyEmailSettings" /></div>
  </form>
</body>
</html>
