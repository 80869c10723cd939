<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.Feedback" %>
<html>
<head>
  <title>Feedback</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="StartNewIncident" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="LinkButton3" runat="server" Text="LinkButton3" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:HyperLink ID="BeldaLiaAdmin" runat="server" Text="BeldaLiaAdmin" NavigateUrl="#" /></div>
    <div><asp:HyperLink ID="HelpLink" runat="server" Text="HelpLink" NavigateUrl="#" /></div>
    <div><asp:LinkButton ID="GoBack" runat="server" Text="GoBack" /></div>
    <div><asp:Label ID="FeedbackLabel" runat="server" Text="Feedback" /></div>
    <div><span class="cap">Comments</span> <asp:TextBox ID="Comments" runat="server" /></div>
    <div><asp:Button ID="SendFeedback" runat="server" Text="SendFeedback" /></div>
    <div><span class="cap">Name</span> <asp:TextBox ID="Name" runat="server" /></div>
    <div><asp:Label ID="YourNameLabel" runat="server" /></div>
    <div><asp:Label ID="EMailAddressLabel" runat="server" /></div>
    <div><asp:TextBox ID="EMailAddress" runat="server" /></div>
    <div><asp:Label ID="YourPhoneNumberLabel" runat="server" /></div>
    <div><span class="cap">PhoneNumber</span> <asp:TextBox ID="PhoneNumber" runat="server" /></div>
    <div><asp:Label ID="FeedbackTextLabel" runat="server" /></div>
    <div><asp:Label ID="OptionalLabel" runat="server" Text="Optional" /></div>
    <div><asp:Label ID="PrivacyLabel" runat="server" /></div>
    <div><asp:Label ID="ContactMe" runat="server" /></div>
    <div><span class="cap">ContactMeCheckBox</span> <asp:CheckBox ID="ContactMeCheckBox" runat="server" /></div>
    <div><asp:LinkButton ID="ReportButton" runat="server" Text="ReportButton" /></div>
    <div><asp:Panel ID="Panel3" runat="server"></asp:Panel></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
  </form>
</body>
</html>
