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
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="Start New Incident" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="My Open Incidents" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="Priority 1 Incidents" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="LinkButton3" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:HyperLink ID="BeldaLiaAdmin" runat="server" Text="BeldaLiaAdmin" NavigateUrl="#" /></div>
    <div><asp:HyperLink ID="HelpLink" runat="server" Text="Help" NavigateUrl="#" /></div>
    <div><asp:LinkButton ID="GoBack" runat="server" Text="GoBack" /></div>
    <div><asp:Label ID="FeedbackLabel" runat="server" Text="Feedback" /></div>
    <div><span class="cap">Comments</span> <asp:TextBox ID="Comments" runat="server" /></div>
    <div><asp:Button ID="SendFeedback" runat="server" Text="Send Feedback" /></div>
    <div><asp:Label ID="YourNameLabel" runat="server" Text="Your Name" /> <asp:TextBox ID="Name" runat="server" /></div>
    <div><asp:Label ID="EMailAddressLabel" runat="server" Text="Your Email Address" /> <asp:TextBox ID="EMailAddress" runat="server" /></div>
    <div><asp:Label ID="YourPhoneNumberLabel" runat="server" Text="Your Phone Number" /> <asp:TextBox ID="PhoneNumber" runat="server" /></div>
    <div><asp:Label ID="FeedbackTextLabel" runat="server" Text="Feedback" /></div>
    <div><asp:Label ID="OptionalLabel" runat="server" Text="Optional" /></div>
    <div><asp:Label ID="PrivacyLabel" runat="server" Text="Privacy Statement: The information you provide will NOT be sold or used for any other purpose than to improve .Biz. We thank you for using .Biz." /></div>
    <div><asp:Label ID="ContactMe" runat="server" Text="Do you want to be contacted?" /></div>
    <div><span class="cap">Contact Me</span> <asp:CheckBox ID="ContactMeCheckBox" runat="server" /></div>
    <div><asp:LinkButton ID="ReportButton" runat="server" Text="ReportButton" /></div>
    <div><asp:Panel ID="Panel3" runat="server"></asp:Panel></div>
    <div><asp:Label ID="Label2" runat="server" Text="Attachments" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
  </form>
</body>
</html>
