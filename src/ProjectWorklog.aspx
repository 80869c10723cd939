<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.ProjectWorklog" %>
<html>
<head>
  <title>ProjectWorklog</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Button ID="Items" runat="server" Text="Items" OnClick="Items_Click" /></div>
    <div><asp:Button ID="AddWorklog" runat="server" Text="Save" /></div>
    <div><span class="cap">Worklog Duration</span> <asp:TextBox ID="WorklogDuration" runat="server" /></div>
    <div><asp:Label ID="DurationLabel1" runat="server" Text="Hours" /></div>
    <div><asp:Label ID="WorkLogDateLabel" runat="server" Text="Date" /> <asp:TextBox ID="WorklogDate" runat="server" /></div>
    <div><asp:Label ID="CommentLabel" runat="server" Text="Comment" /></div>
    <div><span class="cap">Worklog Entry</span> <asp:TextBox ID="WorklogEntry" runat="server" /></div>
    <div><asp:LinkButton ID="LinkButton3" runat="server" Text="LinkButton3" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="My Open Projects" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:Label ID="WorklogLabel" runat="server" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="10" DataKeyField="ProjectWorkLogID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Button ID="DeleteWorklog" runat="server" Text="Delete" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:Label ID="Label1" runat="server" Text="WorkLog ID" /> <asp:TextBox ID="WorklogID" runat="server" /></div>
    <div><asp:Button ID="ClearWorklog" runat="server" Text="Clear" /></div>
    <div><asp:LinkButton ID="Linkbutton4" runat="server" Text="Linkbutton4" /></div>
    <div><asp:LinkButton ID="Linkbutton5" runat="server" Text="Linkbutton5" /></div>
    <div><asp:LinkButton ID="Knowledgebase" runat="server" Text="Knowledgebase" /></div>
    <div><asp:Panel ID="Panel9" runat="server"></asp:Panel></div>
    <div><asp:Button ID="CurrentIncidentID" runat="server" Text="CurrentIncidentID" /></div>
    <div><asp:LinkButton ID="QuickTicket" runat="server" Text="QuickTicket" /></div>
    <div><asp:Button ID="ReverseWorklogOrder" runat="server" Text="Reverse Worklog Order" /></div>
    <div><asp:LinkButton ID="Linkbutton6" runat="server" Text="Linkbutton6" /></div>
    <div><span class="cap">Worklog Type</span> <asp:RadioButtonList ID="WorklogType" runat="server" /></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
    <div><asp:Button ID="Tracking" runat="server" Text="Tracking" /></div>
    <div><asp:Button ID="Attachments" runat="server" Text="Attachments" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:Button ID="Phases" runat="server" Text="Phases" /></div>
    <div><asp:Button ID="Resources" runat="server" Text="Resources" /></div>
    <div><asp:Button ID="Project" runat="server" Text="Project" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
    <div><asp:Button ID="Worklog" runat="server" Text="Worklogs" /></div>
    <div><asp:Label ID="Tier1Label" runat="server" Text="Project" /> <asp:TextBox ID="Tier1" runat="server" /></div>
    <div><asp:Label ID="AssetCategorizationLabel" runat="server" Text="Project Categorization" /></div>
    <div><asp:Label ID="Tier4Label" runat="server" Text="Tier 4" /> <asp:DropDownList ID="Tier4" runat="server" /></div>
    <div><asp:Label ID="Tier3Label" runat="server" Text="Item" /> <asp:DropDownList ID="Tier3" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Tier2Label" runat="server" Text="Phase" /> <asp:DropDownList ID="Tier2" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Label3" runat="server" Text="Resource" /> <asp:DropDownList ID="Resource" runat="server" /></div>
    <div><asp:Label ID="Label5" runat="server" Text="WorkLog Details" /></div>
    <div><asp:Label ID="Label4" runat="server" Text="Rate" /> <asp:DropDownList ID="Rate" runat="server" /></div>
    <div><asp:LinkButton ID="ProjectConsole" runat="server" Text="Project Console" /></div>
    <div><asp:Button ID="Dependencies" runat="server" Text="Dependencies" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
  </form>
</body>
</html>
