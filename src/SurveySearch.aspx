<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.SurveySearch" %>
<html>
<head>
  <title>SurveySearch</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:Label ID="Label1" runat="server" Text="Survey Search" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Button ID="Clear" runat="server" Text="Clear" /></div>
    <div><asp:Button ID="SurveySearch" runat="server" Text="SurveySearch" /></div>
    <div><asp:Button ID="Search" runat="server" Text="Search Survey" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="Button2" runat="server" Text="Survey Response" /></div>
    <div><asp:Button ID="Button1" runat="server" Text="Survey Response Search" /></div>
    <div><asp:LinkButton ID="Linkbutton1" runat="server" Text="Survey Console" /></div>
    <div><asp:Button ID="Button3" runat="server" Text="Show Low Score Surveys (&lt;50%)" /></div>
    <div><asp:Button ID="Button4" runat="server" Text="Show Active Surveys" /></div>
    <div><asp:Label ID="Label2" runat="server" Text="Survey Status" /> <asp:DropDownList ID="Status" runat="server" /></div>
    <div><asp:Label ID="SubmitterLabel" runat="server" Text="Submitter" /> <asp:DropDownList ID="Submitter" runat="server" /></div>
    <div><asp:Label ID="Label3" runat="server" Text="Assigned To" /> <asp:DropDownList ID="AssignedTo" runat="server" /></div>
    <div><asp:Label ID="AssignedToGroupLabel" runat="server" Text="Assigned To Group" /> <asp:DropDownList ID="AssignedToGroup" runat="server" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><asp:Label ID="ResponseScoreLabel" runat="server" Text="Response %&lt;" /> <asp:DropDownList ID="ResponseScore" runat="server" /></div>
    <div><asp:Label ID="Label4" runat="server" Text="Start" /></div>
    <div><asp:Label ID="Label5" runat="server" Text="End" /></div>
    <div><span class="cap">Start Date</span> <asp:TextBox ID="StartDate" runat="server" /></div>
    <div><span class="cap">End Date</span> <asp:TextBox ID="EndDate" runat="server" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
  </form>
</body>
</html>
