<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.ProjectPhases" %>
<html>
<head>
  <title>ProjectPhases</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="LinkButton3" runat="server" Text="LinkButton3" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="My Open Projects" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:LinkButton ID="Knowledgebase" runat="server" Text="Knowledgebase" /></div>
    <div><asp:Panel ID="Panel9" runat="server"></asp:Panel></div>
    <div><asp:Button ID="Financing" runat="server" Text="Items" /></div>
    <div><asp:Button ID="Attachments" runat="server" Text="Attachments" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:Button ID="Inventory" runat="server" Text="Phases" /></div>
    <div><asp:Button ID="Components" runat="server" Text="Resources" /></div>
    <div><asp:Button ID="Asset" runat="server" Text="Project" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
    <div><asp:Label ID="Label3" runat="server" Text="Actual End Date" /></div>
    <div><asp:Label ID="Label4" runat="server" Text="Proposed End Date" /></div>
    <div><asp:Label ID="Label5" runat="server" Text="Actual Start Date" /></div>
    <div><asp:Label ID="Label6" runat="server" Text="Proposed Start Date" /></div>
    <div><asp:Label ID="Label7" runat="server" Text="Duration in Hours" /></div>
    <div><asp:Label ID="Label13" runat="server" Text="Percentage Complete" /></div>
    <div><asp:Label ID="Label19" runat="server" Text="Categorization" /></div>
    <div><asp:Label ID="Label20" runat="server" Text="Phase Costs" /></div>
    <div><asp:Label ID="Label21" runat="server" Text="Phase Dates" /></div>
    <div><asp:Label ID="Label22" runat="server" Text="Description" /></div>
    <div><asp:Button ID="Tracking" runat="server" Text="Tracking" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:Label ID="Label9" runat="server" Text="Phase Name" /> <asp:TextBox ID="Name" runat="server" /></div>
    <div><asp:Label ID="Label1" runat="server" Text="Description" /> <asp:TextBox ID="Description" runat="server" /></div>
    <div><asp:Label ID="Label8" runat="server" Text="Sequence" /> <asp:TextBox ID="Sequence" runat="server" /></div>
    <div><span class="cap">Duration</span> <asp:TextBox ID="Duration" runat="server" /></div>
    <div><span class="cap">Proposed Start</span> <asp:TextBox ID="ProposedStart" runat="server" /></div>
    <div><span class="cap">Actual Start</span> <asp:TextBox ID="ActualStart" runat="server" /></div>
    <div><span class="cap">Proposed End</span> <asp:TextBox ID="ProposedEnd" runat="server" /></div>
    <div><span class="cap">Actual End</span> <asp:TextBox ID="ActualEnd" runat="server" /></div>
    <div><asp:Label ID="Label2" runat="server" Text="Deadline" /> <asp:TextBox ID="Deadline" runat="server" /></div>
    <div><asp:Label ID="Label10" runat="server" Text="Projected Costs" /> <asp:TextBox ID="ProjectedCost" runat="server" /></div>
    <div><asp:Label ID="Label11" runat="server" Text="Current Cost" /> <asp:TextBox ID="CurrentCost" runat="server" /></div>
    <div><asp:Label ID="Label12" runat="server" Text="Actual Cost" /> <asp:TextBox ID="ActualCost" runat="server" /></div>
    <div><span class="cap">Percentage Completed</span> <asp:TextBox ID="PercentageCompleted" runat="server" /></div>
    <div><asp:Label ID="Label18" runat="server" Text="Tier 4" /> <asp:TextBox ID="Tier4" runat="server" /></div>
    <div><asp:Label ID="Label17" runat="server" Text="Tier 3" /> <asp:TextBox ID="Tier3" runat="server" /></div>
    <div><asp:Button ID="Save" runat="server" Text="Save" /></div>
    <div><asp:Button ID="Delete" runat="server" Text="Delete" /></div>
    <div><asp:Button ID="Clear" runat="server" Text="Clear" /></div>
    <div><asp:Label ID="DBIDLabel" runat="server" Text="DBID" /> <asp:TextBox ID="DBID" runat="server" /></div>
    <div><asp:Label ID="Label16" runat="server" Text="Tier 2" /> <asp:TextBox ID="Tier2" runat="server" /></div>
    <div><asp:Label ID="Label14" runat="server" Text="Tier 1" /> <asp:TextBox ID="Tier1" runat="server" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" DataKeyField="ProjectPhaseID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="ProjectLabel" runat="server" Text="Project Phases" /></div>
    <div><span class="cap">Project Phase Categorization ID</span> <asp:TextBox ID="ProjectPhaseCategorizationID" runat="server" /></div>
    <div><asp:Label ID="Label15" runat="server" Text="Project CategorizationID" /></div>
    <div><asp:Button ID="Worklog" runat="server" Text="Worklogs" /></div>
    <div><asp:LinkButton ID="ProjectConsole" runat="server" Text="Project Console" /></div>
    <div><asp:Button ID="Dependencies" runat="server" Text="Dependencies" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><span class="cap">Status</span> <asp:DropDownList ID="Status" runat="server" /></div>
    <div><asp:Label ID="Label23" runat="server" /></div>
    <div><span class="cap">Comments</span> <asp:TextBox ID="Comments" runat="server" /></div>
    <div><asp:Label ID="Label24" runat="server" /></div>
  </form>
</body>
</html>
