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
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="My Open Projects" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="LinkButton3" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="GoBack" runat="server" Text="GoBack" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Button ID="SaveAssociationType" runat="server" Text="Save" /></div>
    <div><asp:Button ID="DeleteAssociationType" runat="server" Text="Delete" /></div>
    <div><asp:Button ID="Clear" runat="server" Text="Clear" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Label ID="DBIDLabel" runat="server" Text="DBID" /> <asp:TextBox ID="DBID" runat="server" /></div>
    <div><asp:Label ID="StatusTransistionsLabel" runat="server" Text="Status Transistions" /></div>
    <div><asp:LinkButton ID="AdministratorConsole" runat="server" Text="Project Console" /></div>
    <div><asp:Button ID="Tracking" runat="server" Text="Tracking" /></div>
    <div><asp:Button ID="Attachments" runat="server" Text="Attachments" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:Button ID="Phases" runat="server" Text="Phases" /></div>
    <div><asp:Button ID="Resources" runat="server" Text="Resources" /></div>
    <div><asp:Button ID="ProjectButton" runat="server" Text="Project" /></div>
    <div><asp:Button ID="Worklog" runat="server" Text="Worklogs" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
    <div><asp:Button ID="Button1" runat="server" Text="Select as Predecessor" /></div>
    <div><span class="cap">Predecessor EA Module</span> <asp:TextBox ID="PredecessorEAModule" runat="server" /></div>
    <div><span class="cap">Predecessor EA Module ID</span> <asp:TextBox ID="PredecessorEAModuleID" runat="server" /></div>
    <div><span class="cap">Successor EA Module</span> <asp:TextBox ID="SuccessorEAModule" runat="server" /></div>
    <div><span class="cap">Successor EA Module ID</span> <asp:TextBox ID="SuccessorEAModuleID" runat="server" /></div>
    <div><asp:Button ID="Button2" runat="server" Text="Select as Successor" /></div>
    <div><span class="cap">Criteria</span> <asp:TextBox ID="Criteria" runat="server" /></div>
    <div><asp:Button ID="Button3" runat="server" Text="Show Dependencies" /></div>
    <div><asp:Button ID="Button4" runat="server" Text="Show All Project Items" /></div>
    <div><asp:Panel ID="Panel2" runat="server"></asp:Panel></div>
    <div><asp:Button ID="Dependencies" runat="server" Text="Dependencies" /></div>
    <div><span class="cap">Lock Down Criteria</span> <asp:TextBox ID="LockDownCriteria" runat="server" /></div>
    <div><span class="cap">Message</span> <asp:TextBox ID="Message" runat="server" /></div>
    <div><asp:Label ID="Label3" runat="server" Text="Step 1: Show all the Project Items - Click Here -&gt;" /></div>
    <div><asp:Label ID="Label4" runat="server" Text="Step 2: Select the Predecessor, then Click Here -&gt;" /></div>
    <div><asp:Label ID="Label5" runat="server" Text="Highlight the Project Item in the below datagrid that must be 'completed' first, then click on 'Select as Predecessor'" /></div>
    <div><asp:Label ID="Label6" runat="server" Text="This lists all available Project Items in the below datagrid." /></div>
    <div><asp:Label ID="Label7" runat="server" Text="Step 3: Select the Successor, then Click Here -&gt;" /></div>
    <div><asp:Label ID="Label8" runat="server" Text="Highlight the Project Item in the below datagrid that cannot 'start' until the Predecessor is 'completed', then click on 'Select as Successor'" /></div>
    <div><asp:Label ID="Label9" runat="server" Text="Step 4: Specify the Predecessor 'Completion' Criteria, so the Successor can 'start'" /></div>
    <div><asp:Label ID="Label10" runat="server" Text="Use standard SQL 'Where' clause syntax, example: (Status = 'Closed' or Status = 'Resolved')" /></div>
    <div><asp:Label ID="Label11" runat="server" Text="Step 5: Specify which Successor fields are to be 'Locked Down'" /></div>
    <div><asp:Label ID="Label12" runat="server" Text="Use standard SQL 'Set' clause syntax, example: Status = 'Pending'. This is to stop the Successor from 'starting'." /></div>
    <div><asp:Label ID="Label13" runat="server" Text="Step 6: Display a message if the Successor 'starts' too 'early'." /></div>
    <div><asp:Panel ID="Panel1" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="Panel3" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="Panel4" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="Panel5" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="Panel6" runat="server"></asp:Panel></div>
    <div><asp:Label ID="Label14" runat="server" Text="Provide a meaningful message, such as 'You cannot start installing Software until the Hardware is installed. See Project Item 123.'" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:Label ID="DependencyLabel" runat="server" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
  </form>
</body>
</html>
