<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.EMailContact" %>
<%@ Register TagPrefix="FTB" Namespace="FreeTextBoxControls" Assembly="Biz" %>
<html>
<head>
  <title>EMailContact</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server" enctype="multipart/form-data">
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="Start New Incident" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="My Open Incidents" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="Priority 1 Incidents" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="LinkButton3" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="GoBack" runat="server" Text="Go Back" /></div>
    <div><span class="cap">Comments</span> <asp:TextBox ID="Comments" runat="server" /></div>
    <div><asp:Button ID="SendFeedback" runat="server" Text="Send E-mail" /></div>
    <div><asp:Label ID="YourNameLabel" runat="server" Text="From" /></div>
    <div><asp:Label ID="EMailAddressLabel" runat="server" Text="To" /> <asp:TextBox ID="EMailAddress" runat="server" /></div>
    <div><asp:Label ID="FeedbackTextLabel" runat="server" Text="Body" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><span class="cap">Name</span> <asp:TextBox ID="Name" runat="server" /></div>
    <div><asp:Label ID="YourPhoneNumberLabel" runat="server" Text="Subject" /> <asp:TextBox ID="Subject" runat="server" /></div>
    <div><asp:Label ID="Label2" runat="server" Text="BCC" /> <asp:TextBox ID="BCC" runat="server" /></div>
    <div><asp:Label ID="Label1" runat="server" Text="CC" /> <asp:TextBox ID="CC" runat="server" /></div>
    <div><asp:Label ID="EMailContactLabel" runat="server" Text="E-Mail Contact" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><asp:DataGrid ID="Datagrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="20" DataKeyField="AttachmentID" OnSortCommand="SortResults" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><span class="cap">File Input</span> <input type="file" id="FileInput" runat="server" /></div>
    <div><asp:Button ID="AddAttachment" runat="server" Text="AddAttachment" /></div>
    <div><span class="cap">Free Text Box 1</span> <FTB:FreeTextBox ID="FreeTextBox1" runat="server" /></div>
  </form>
</body>
</html>
