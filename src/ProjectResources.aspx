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
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="ChangeSettings" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:LinkButton ID="Knowledgebase" runat="server" Text="Knowledgebase" /></div>
    <div><asp:Panel ID="Panel9" runat="server"></asp:Panel></div>
    <div><asp:Button ID="Attachments" runat="server" Text="Attachments" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="SearchButton" /></div>
    <div><asp:Button ID="Phases" runat="server" Text="Phases" /></div>
    <div><asp:Button ID="Resources" runat="server" Text="Resources" /></div>
    <div><asp:Button ID="Project" runat="server" Text="Project" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
    <div><asp:Label ID="Label3" runat="server" /></div>
    <div><asp:Label ID="Label5" runat="server" /></div>
    <div><span class="cap">Role</span> <asp:DropDownList ID="Role" runat="server" /></div>
    <div><asp:Label ID="Label6" runat="server" /></div>
    <div><asp:Button ID="AddIndividual" runat="server" Text="AddIndividual" /></div>
    <div><asp:Label ID="Label7" runat="server" /></div>
    <div><asp:Label ID="Label8" runat="server" /></div>
    <div><asp:Label ID="Label11" runat="server" /></div>
    <div><asp:Label ID="Label10" runat="server" /></div>
    <div><asp:Label ID="Label12" runat="server" /></div>
    <div><asp:Label ID="Label13" runat="server" /></div>
    <div><asp:Button ID="AddAsset" runat="server" Text="AddAsset" /></div>
    <div><asp:Label ID="Label9" runat="server" /></div>
    <div><asp:Button ID="Tracking" runat="server" Text="Tracking" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="5" DataKeyField="ProjectResourceID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:DataGrid ID="Datagrid2" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="5" DataKeyField="ProjectResourceID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:DataGrid ID="Datagrid3" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="5" DataKeyField="ProjectResourceID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="Label14" runat="server" /></div>
    <div><asp:Label ID="ResourceLabel" runat="server" /></div>
    <div><span class="cap">ppAgentList</span> <asp:DropDownList ID="ppAgentList" runat="server" /></div>
    <div><span class="cap">ppOvertimeRate</span> <asp:TextBox ID="ppOvertimeRate" runat="server" /></div>
    <div><span class="cap">ppBookingType</span> <asp:DropDownList ID="ppBookingType" runat="server" /></div>
    <div><span class="cap">ppStatus</span> <asp:DropDownList ID="ppStatus" runat="server" /></div>
    <div><span class="cap">ppRole</span> <asp:DropDownList ID="ppRole" runat="server" /></div>
    <div><asp:Label ID="Label4" runat="server" /></div>
    <div><asp:Label ID="Label15" runat="server" /></div>
    <div><asp:Label ID="Label16" runat="server" /></div>
    <div><asp:Label ID="Label17" runat="server" /></div>
    <div><asp:Label ID="Label18" runat="server" /></div>
    <div><span class="cap">ppStandardRate</span> <asp:TextBox ID="ppStandardRate" runat="server" /></div>
    <div><asp:Label ID="Label19" runat="server" /></div>
    <div><asp:Label ID="Label20" runat="server" /></div>
    <div><span class="cap">scStatus</span> <asp:DropDownList ID="scStatus" runat="server" /></div>
    <div><span class="cap">scStandardRate</span> <asp:TextBox ID="scStandardRate" runat="server" /></div>
    <div><span class="cap">aAsset</span> <asp:DropDownList ID="aAsset" runat="server" /></div>
    <div><span class="cap">aStandardRate</span> <asp:TextBox ID="aStandardRate" runat="server" /></div>
    <div><span class="cap">aOvertimeRate</span> <asp:TextBox ID="aOvertimeRate" runat="server" /></div>
    <div><span class="cap">aProjectedCost</span> <asp:TextBox ID="aProjectedCost" runat="server" /></div>
    <div><span class="cap">aActualCost</span> <asp:TextBox ID="aActualCost" runat="server" /></div>
    <div><span class="cap">scBookingType</span> <asp:DropDownList ID="scBookingType" runat="server" /></div>
    <div><span class="cap">scOvertimeRate</span> <asp:TextBox ID="scOvertimeRate" runat="server" /></div>
    <div><span class="cap">scRole</span> <asp:DropDownList ID="scRole" runat="server" /></div>
    <div><span class="cap">scAgentList</span> <asp:DropDownList ID="scAgentList" runat="server" /></div>
    <div><asp:TextBox ID="ProjectPlayerResourceID" runat="server" /></div>
    <div><asp:Label ID="ProjectPlayerResourceIDLabel" runat="server" /></div>
    <div><span class="cap">SteeringCommitteeResourceID</span> <asp:TextBox ID="SteeringCommitteeResourceID" runat="server" /></div>
    <div><asp:Label ID="SteeeringCommitteeResourceIDLabel" runat="server" Text="Steeering Committee Resource ID" /></div>
    <div><asp:TextBox ID="AssetResourceID" runat="server" /></div>
    <div><asp:Label ID="AssetResourceIDLabel" runat="server" /></div>
    <div><asp:Button ID="AddSteeringCommitteeResource" runat="server" Text="AddSteeringCommitteeResource" /></div>
    <div><span class="cap">AssetStatus</span> <asp:DropDownList ID="AssetStatus" runat="server" /></div>
    <div><asp:Label ID="Label21" runat="server" /></div>
    <div><asp:Button ID="ProjectPlayerClear" runat="server" Text="ProjectPlayerClear" /></div>
    <div><asp:Button ID="AssetClear" runat="server" Text="AssetClear" /></div>
    <div><asp:Button ID="SteeringCommitteeClear" runat="server" Text="SteeringCommitteeClear" /></div>
    <div><asp:Label ID="CurrentlyNoProjectPlayersLabel" runat="server" /></div>
    <div><asp:Label ID="CurrentlyNoProjectAssetsLabel" runat="server" /></div>
    <div><asp:Label ID="CurrentlyNoSteeringCommitteeMembersLabel" runat="server" /></div>
    <div><asp:Button ID="RemoveProjectPlayerYes" runat="server" Text="RemoveProjectPlayerYes" /></div>
    <div><asp:Button ID="RemoveAssetYes" runat="server" Text="RemoveAssetYes" /></div>
    <div><asp:Button ID="RemoveProjectPlayerNo" runat="server" Text="RemoveProjectPlayerNo" /></div>
    <div><asp:Button ID="RemoveAssetNo" runat="server" Text="RemoveAssetNo" /></div>
    <div><asp:Button ID="RemoveSteeringCommitteeMemberNo" runat="server" Text="RemoveSteeringCommitteeMemberNo" /></div>
    <div><asp:Button ID="RemoveProjectPlayer" runat="server" Text="RemoveProjectPlayer" /></div>
    <div><asp:Button ID="RemoveSteeringCommitteeMemberYes" runat="server" Text="RemoveSteeringCommitteeMemberYes" /></div>
    <div><asp:Button ID="RemoveAsset" runat="server" Text="RemoveAsset" /></div>
    <div><asp:Button ID="RemoveSteeringCommitteeMember" runat="server" Text="RemoveSteeringCommitteeMember" /></div>
    <div><asp:Button ID="Worklog" runat="server" Text="Worklog" /></div>
    <div><asp:LinkButton ID="ProjectConsole" runat="server" Text="ProjectConsole" /></div>
    <div><asp:Button ID="Dependencies" runat="server" Text="Dependencies" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
  </form>
</body>
</html>
