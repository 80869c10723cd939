<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.SurveySearch" %>
<html>
<head>
  <title>SearchSurvey</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="ChangeSettings" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Button ID="Clear" runat="server" Text="Clear" /></div>
    <div><asp:Button ID="SurveySearch" runat="server" Text="SurveySearch" /></div>
    <div><asp:Button ID="Search" runat="server" Text="Search" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:Button ID="Button2" runat="server" Text="Button2" /></div>
    <div><asp:Button ID="Button1" runat="server" Text="Button1" /></div>
    <div><asp:LinkButton ID="Linkbutton1" runat="server" Text="Linkbutton1" /></div>
    <div><asp:Button ID="Button3" runat="server" Text="Button3" /></div>
    <div><asp:Button ID="Button4" runat="server" Text="Button4" /></div>
    <div><span class="cap">Status</span> <asp:DropDownList ID="Status" runat="server" /></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
    <div><asp:DropDownList ID="Submitter" runat="server" /></div>
    <div><asp:Label ID="SubmitterLabel" runat="server" /></div>
    <div><span class="cap">AssignedTo</span> <asp:DropDownList ID="AssignedTo" runat="server" /></div>
    <div><asp:Label ID="AssignedToGroupLabel" runat="server" /></div>
    <div><asp:DropDownList ID="AssignedToGroup" runat="server" /></div>
    <div><asp:Label ID="Label3" runat="server" /></div>
    <div><asp:Label ID="ResponseScoreLabel" runat="server" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
    <div><asp:DropDownList ID="ResponseScore" runat="server" /></div>
    <div><asp:Label ID="Label4" runat="server" /></div>
    <div><asp:Label ID="Label5" runat="server" /></div>
    <div><span class="cap">StartDate</span> <asp:TextBox ID="StartDate" runat="server" /></div>
    <div><span class="cap">EndDate</span> <asp:TextBox ID="EndDate" runat="server" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
  </form>
</body>
</html>
