<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.ProjectResources" %>
<html>
<head>
  <title>ProjectResources</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Button ID="Items" runat="server" Text="Items" OnClick="Items_Click" /></div>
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
    <div><asp:Button ID="Attachments" runat="server" Text="Attachments" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
    <div><asp:Button ID="Phases" runat="server" Text="Phases" /></div>
    <div><asp:Button ID="Resources" runat="server" Text="Resources" /></div>
    <div><asp:Button ID="Project" runat="server" Text="Project" /></div>
    <div><asp:Label ID="Label1" runat="server" Text="AgentID" /></div>
    <div><asp:Label ID="Label2" runat="server" Text="Standard Rate" /></div>
    <div><asp:Label ID="Label3" runat="server" Text="Overtime Rate" /></div>
    <div><asp:Label ID="Label5" runat="server" Text="Booking Type" /></div>
    <div><asp:Label ID="Label4" runat="server" Text="Role" /> <asp:DropDownList ID="Role" runat="server" /></div>
    <div><asp:Label ID="Label6" runat="server" Text="Role" /></div>
    <div><asp:Button ID="AddIndividual" runat="server" Text="Add Player" /></div>
    <div><asp:Label ID="Label7" runat="server" Text="Project Players" /></div>
    <div><asp:Label ID="Label11" runat="server" Text="Projected Costs" /></div>
    <div><asp:Label ID="Label12" runat="server" Text="Overtime Rate" /></div>
    <div><asp:Label ID="Label13" runat="server" Text="Standard Rate" /></div>
    <div><asp:Button ID="AddAsset" runat="server" Text="Add Asset" /></div>
    <div><asp:Label ID="Label9" runat="server" Text="Assets" /></div>
    <div><asp:Button ID="Tracking" runat="server" Text="Tracking" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="5" DataKeyField="ProjectResourceID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:DataGrid ID="Datagrid2" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="5" DataKeyField="ProjectResourceID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:DataGrid ID="Datagrid3" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="5" DataKeyField="ProjectResourceID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="Label14" runat="server" Text="Status" /></div>
    <div><asp:Label ID="ResourceLabel" runat="server" Text="Project Resources" /></div>
    <div><span class="cap">pp Agent</span> <asp:DropDownList ID="ppAgentList" runat="server" /></div>
    <div><span class="cap">pp Overtime Rate</span> <asp:TextBox ID="ppOvertimeRate" runat="server" /></div>
    <div><span class="cap">pp Booking Type</span> <asp:DropDownList ID="ppBookingType" runat="server" /></div>
    <div><span class="cap">pp Status</span> <asp:DropDownList ID="ppStatus" runat="server" /></div>
    <div><span class="cap">pp Role</span> <asp:DropDownList ID="ppRole" runat="server" /></div>
    <div><asp:Label ID="Label15" runat="server" Text="Status" /></div>
    <div><asp:Label ID="Label16" runat="server" Text="AgentID" /></div>
    <div><asp:Label ID="Label17" runat="server" Text="Standard Rate" /></div>
    <div><asp:Label ID="Label18" runat="server" Text="Overtime Rate" /></div>
    <div><span class="cap">pp Standard Rate</span> <asp:TextBox ID="ppStandardRate" runat="server" /></div>
    <div><asp:Label ID="Label19" runat="server" Text="Booking Type" /></div>
    <div><asp:Label ID="Label20" runat="server" Text="Steering Committee" /></div>
    <div><span class="cap">sc Status</span> <asp:DropDownList ID="scStatus" runat="server" /></div>
    <div><span class="cap">sc Standard Rate</span> <asp:TextBox ID="scStandardRate" runat="server" /></div>
    <div><asp:Label ID="Label8" runat="server" Text="Asset" /> <asp:DropDownList ID="aAsset" runat="server" /></div>
    <div><span class="cap">a Standard Rate</span> <asp:TextBox ID="aStandardRate" runat="server" /></div>
    <div><span class="cap">a Overtime Rate</span> <asp:TextBox ID="aOvertimeRate" runat="server" /></div>
    <div><span class="cap">a Projected Cost</span> <asp:TextBox ID="aProjectedCost" runat="server" /></div>
    <div><asp:Label ID="Label10" runat="server" Text="Actual Cost" /> <asp:TextBox ID="aActualCost" runat="server" /></div>
    <div><span class="cap">sc Booking Type</span> <asp:DropDownList ID="scBookingType" runat="server" /></div>
    <div><span class="cap">sc Overtime Rate</span> <asp:TextBox ID="scOvertimeRate" runat="server" /></div>
    <div><span class="cap">sc Role</span> <asp:DropDownList ID="scRole" runat="server" /></div>
    <div><span class="cap">sc Agent</span> <asp:DropDownList ID="scAgentList" runat="server" /></div>
    <div><asp:Label ID="ProjectPlayerResourceIDLabel" runat="server" Text="Project Player Resource ID" /> <asp:TextBox ID="ProjectPlayerResourceID" runat="server" /></div>
    <div><span class="cap">Steering Committee Resource ID</span> <asp:TextBox ID="SteeringCommitteeResourceID" runat="server" /></div>
    <div><asp:Label ID="SteeeringCommitteeResourceIDLabel" runat="server" Text="Steeering Committee Resource ID" /></div>
    <div><asp:Label ID="AssetResourceIDLabel" runat="server" Text="Asset Resource ID" /> <asp:TextBox ID="AssetResourceID" runat="server" /></div>
    <div><asp:Button ID="AddSteeringCommitteeResource" runat="server" Text="Add Member" /></div>
    <div><span class="cap">Asset Status</span> <asp:DropDownList ID="AssetStatus" runat="server" /></div>
    <div><asp:Label ID="Label21" runat="server" /></div>
    <div><asp:Button ID="ProjectPlayerClear" runat="server" Text="Clear" /></div>
    <div><asp:Button ID="AssetClear" runat="server" Text="Clear" /></div>
    <div><asp:Button ID="SteeringCommitteeClear" runat="server" Text="Clear" /></div>
    <div><asp:Label ID="CurrentlyNoProjectPlayersLabel" runat="server" Text="Currently No Project Players" /></div>
    <div><asp:Label ID="CurrentlyNoProjectAssetsLabel" runat="server" Text="Currently No Project Assets" /></div>
    <div><asp:Label ID="CurrentlyNoSteeringCommitteeMembersLabel" runat="server" Text="Currently No Steering Committee Members" /></div>
    <div><asp:Button ID="RemoveProjectPlayerYes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="RemoveAssetYes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="RemoveProjectPlayerNo" runat="server" Text="No" /></div>
    <div><asp:Button ID="RemoveAssetNo" runat="server" Text="No" /></div>
    <div><asp:Button ID="RemoveSteeringCommitteeMemberNo" runat="server" Text="No" /></div>
    <div><asp:Button ID="RemoveProjectPlayer" runat="server" Text="Remove Player" /></div>
    <div><asp:Button ID="RemoveSteeringCommitteeMemberYes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="RemoveAsset" runat="server" Text="Remove Asset" /></div>
    <div><asp:Button ID="RemoveSteeringCommitteeMember" runat="server" Text="Remove Member" /></div>
    <div><asp:Button ID="Worklog" runat="server" Text="Worklogs" /></div>
    <div><asp:LinkButton ID="ProjectConsole" runat="server" Text="Project Console" /></div>
    <div><asp:Button ID="Dependencies" runat="server" Text="Dependencies" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
  </form>
</body>
</html>
