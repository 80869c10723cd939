<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.SurveyConsole" %>
<html>
<head>
  <title>SurveyConsole</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="Label1" runat="server" Text="Survey Console" /></div>
    <div><asp:Button ID="HelpDesk" runat="server" Text="Customize the Survey" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:Label ID="Label6" runat="server" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="StartNewIncident" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Label ID="Label9" runat="server" Text="Late Breaking News..." /></div>
    <div><asp:LinkButton ID="QuickTicket" runat="server" Text="QuickTicket" /></div>
    <div><asp:LinkButton ID="ManagementConsole" runat="server" Text="Main Console" /></div>
    <div><asp:LinkButton ID="Linkbutton6" runat="server" Text="Linkbutton6" /></div>
    <div><asp:Button ID="Problems" runat="server" Text="Manage Survey Responses" /></div>
    <div><asp:Button ID="KnownErrors" runat="server" Text="Current Low-Score Surveys" /></div>
    <div><asp:Panel ID="Panel21" runat="server"></asp:Panel></div>
    <div><asp:ImageButton ID="ImageButton4" runat="server" AlternateText="ImageButton4" /></div>
    <div><asp:ImageButton ID="ImageButton1" runat="server" AlternateText="ImageButton1" /></div>
    <div><asp:ImageButton ID="ImageButton2" runat="server" AlternateText="ImageButton2" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" /></div>
    <div><asp:ImageButton ID="SurveyImageButton" runat="server" AlternateText="SurveyImageButton" /></div>
    <div><asp:Button ID="Survey" runat="server" Text="Submit a Survey" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
  </form>
</body>
</html>
