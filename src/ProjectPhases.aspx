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
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="ChangeSettings" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:LinkButton ID="Knowledgebase" runat="server" Text="Knowledgebase" /></div>
    <div><asp:Panel ID="Panel9" runat="server"></asp:Panel></div>
    <div><asp:Button ID="Financing" runat="server" Text="Financing" /></div>
    <div><asp:Button ID="Attachments" runat="server" Text="Attachments" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:Button ID="Inventory" runat="server" Text="Inventory" /></div>
    <div><asp:Button ID="Components" runat="server" Text="Components" /></div>
    <div><asp:Button ID="Asset" runat="server" Text="Asset" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="SearchButton" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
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
    <div><asp:Label ID="Label14" runat="server" /></div>
    <div><asp:Label ID="Label16" runat="server" /></div>
    <div><asp:Label ID="Label17" runat="server" /></div>
    <div><asp:Label ID="Label18" runat="server" /></div>
    <div><asp:Label ID="Label19" runat="server" /></div>
    <div><asp:Label ID="Label20" runat="server" /></div>
    <div><asp:Label ID="Label21" runat="server" /></div>
    <div><asp:Label ID="Label22" runat="server" /></div>
    <div><asp:Button ID="Tracking" runat="server" Text="Tracking" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><span class="cap">Name</span> <asp:TextBox ID="Name" runat="server" /></div>
    <div><span class="cap">Description</span> <asp:TextBox ID="Description" runat="server" /></div>
    <div><span class="cap">Sequence</span> <asp:TextBox ID="Sequence" runat="server" /></div>
    <div><span class="cap">Duration</span> <asp:TextBox ID="Duration" runat="server" /></div>
    <div><span class="cap">ProposedStart</span> <asp:TextBox ID="ProposedStart" runat="server" /></div>
    <div><span class="cap">ActualStart</span> <asp:TextBox ID="ActualStart" runat="server" /></div>
    <div><span class="cap">ProposedEnd</span> <asp:TextBox ID="ProposedEnd" runat="server" /></div>
    <div><span class="cap">ActualEnd</span> <asp:TextBox ID="ActualEnd" runat="server" /></div>
    <div><span class="cap">Deadline</span> <asp:TextBox ID="Deadline" runat="server" /></div>
    <div><span class="cap">ProjectedCost</span> <asp:TextBox ID="ProjectedCost" runat="server" /></div>
    <div><span class="cap">CurrentCost</span> <asp:TextBox ID="CurrentCost" runat="server" /></div>
    <div><span class="cap">ActualCost</span> <asp:TextBox ID="ActualCost" runat="server" /></div>
    <div><span class="cap">PercentageCompleted</span> <asp:TextBox ID="PercentageCompleted" runat="server" /></div>
    <div><span class="cap">Tier4</span> <asp:TextBox ID="Tier4" runat="server" /></div>
    <div><span class="cap">Tier3</span> <asp:TextBox ID="Tier3" runat="server" /></div>
    <div><asp:Button ID="Save" runat="server" Text="Save" /></div>
    <div><asp:Button ID="Delete" runat="server" Text="Delete" /></div>
    <div><asp:Button ID="Clear" runat="server" Text="Clear" /></div>
    <div><asp:TextBox ID="DBID" runat="server" /></div>
    <div><span class="cap">Tier2</span> <asp:TextBox ID="Tier2" runat="server" /></div>
    <div><span class="cap">Tier1</span> <asp:TextBox ID="Tier1" runat="server" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" DataKeyField="ProjectPhaseID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="ProjectLabel" runat="server" /></div>
    <div><span class="cap">ProjectPhaseCategorizationID</span> <asp:TextBox ID="ProjectPhaseCategorizationID" runat="server" /></div>
    <div><asp:Label ID="Label15" runat="server" /></div>
    <div><asp:Button ID="Worklog" runat="server" Text="Worklog" /></div>
    <div><asp:Label ID="DBIDLabel" runat="server" /></div>
    <div><asp:LinkButton ID="ProjectConsole" runat="server" Text="ProjectConsole" /></div>
    <div><asp:Button ID="Dependencies" runat="server" Text="Dependencies" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
    <div><span class="cap">Status</span> <asp:DropDownList ID="Status" runat="server" /></div>
    <div><asp:Label ID="Label23" runat="server" /></div>
    <div><span class="cap">Comments</span> <asp:TextBox ID="Comments" runat="server" /></div>
    <div><asp:Label ID="Label24" runat="server" /></div>
  </form>
</body>
</html>
