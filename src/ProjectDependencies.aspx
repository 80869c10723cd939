<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.ProjectDependencies" %>
<html>
<head>
  <title>ProjectDependencies</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Button ID="Items" runat="server" Text="Items" OnClick="Items_Click" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="StartNewIncident" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="LinkButton3" runat="server" Text="LinkButton3" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="GoBack" runat="server" Text="GoBack" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Button ID="SaveAssociationType" runat="server" Text="SaveAssociationType" /></div>
    <div><asp:Button ID="DeleteAssociationType" runat="server" Text="DeleteAssociationType" /></div>
    <div><asp:Button ID="Clear" runat="server" Text="Clear" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:TextBox ID="DBID" runat="server" /></div>
    <div><asp:Label ID="DBIDLabel" runat="server" Text="DBID" /></div>
    <div><asp:Label ID="StatusTransistionsLabel" runat="server" Text="Status Transistions" /></div>
    <div><asp:LinkButton ID="AdministratorConsole" runat="server" Text="AdministratorConsole" /></div>
    <div><asp:Button ID="Tracking" runat="server" Text="Tracking" /></div>
    <div><asp:Button ID="Attachments" runat="server" Text="Attachments" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:Button ID="Phases" runat="server" Text="Phases" /></div>
    <div><asp:Button ID="Resources" runat="server" Text="Resources" /></div>
    <div><asp:Button ID="ProjectButton" runat="server" Text="ProjectButton" /></div>
    <div><asp:Button ID="Worklog" runat="server" Text="Worklog" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="SearchButton" /></div>
    <div><asp:Button ID="Button1" runat="server" Text="Button1" /></div>
    <div><span class="cap">PredecessorEAModule</span> <asp:TextBox ID="PredecessorEAModule" runat="server" /></div>
    <div><span class="cap">PredecessorEAModuleID</span> <asp:TextBox ID="PredecessorEAModuleID" runat="server" /></div>
    <div><span class="cap">SuccessorEAModule</span> <asp:TextBox ID="SuccessorEAModule" runat="server" /></div>
    <div><span class="cap">SuccessorEAModuleID</span> <asp:TextBox ID="SuccessorEAModuleID" runat="server" /></div>
    <div><asp:Button ID="Button2" runat="server" Text="Button2" /></div>
    <div><span class="cap">Criteria</span> <asp:TextBox ID="Criteria" runat="server" /></div>
    <div><asp:Button ID="Button3" runat="server" Text="Button3" /></div>
    <div><asp:Button ID="Button4" runat="server" Text="Button4" /></div>
    <div><asp:Panel ID="Panel2" runat="server"></asp:Panel></div>
    <div><asp:Button ID="Dependencies" runat="server" Text="Dependencies" /></div>
    <div><span class="cap">LockDownCriteria</span> <asp:TextBox ID="LockDownCriteria" runat="server" /></div>
    <div><span class="cap">Message</span> <asp:TextBox ID="Message" runat="server" /></div>
    <div><asp:Label ID="Label3" runat="server" /></div>
    <div><asp:Label ID="Label4" runat="server" /></div>
    <div><asp:Label ID="Label5" runat="server" /></div>
    <div><asp:Label ID="Label6" runat="server" /></div>
    <div><asp:Label ID="Label7" runat="server" /></div>
    <div><asp:Label ID="Label8" runat="server" /></div>
    <div><asp:Label ID="Label9" runat="server" /></div>
    <div><asp:Label ID="Label10" runat="server" /></div>
    <div><asp:Label ID="Label11" runat="server" /></div>
    <div><asp:Label ID="Label12" runat="server" /></div>
    <div><asp:Label ID="Label13" runat="server" /></div>
    <div><asp:Panel ID="Panel1" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="Panel3" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="Panel4" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="Panel5" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="Panel6" runat="server"></asp:Panel></div>
    <div><asp:Label ID="Label14" runat="server" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:Label ID="DependencyLabel" runat="server" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
  </form>
</body>
</html>
