<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.ProjectTracking" %>
<html>
<head>
  <title>ProjectTracking</title>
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
    <div><asp:Button ID="Tracking" runat="server" Text="Tracking" /></div>
    <div><asp:Label ID="Label5" runat="server" /></div>
    <div><asp:Label ID="Label8" runat="server" /></div>
    <div><asp:Label ID="Label9" runat="server" /></div>
    <div><asp:Label ID="TotalProjectedItemCostLabel" runat="server" /></div>
    <div><asp:TextBox ID="TotalProjectedItemCost" runat="server" /></div>
    <div><asp:Label ID="TotalActualItemCostsLabel" runat="server" Text="Total Actual Item Costs" /></div>
    <div><span class="cap">TotalActualItemCost</span> <asp:TextBox ID="TotalActualItemCost" runat="server" /></div>
    <div><asp:Label ID="TotalCurrentItemCosts" runat="server" /></div>
    <div><span class="cap">TotalCurrentCost</span> <asp:TextBox ID="TotalCurrentCost" runat="server" /></div>
    <div><asp:Label ID="ItemsCompletedLabel" runat="server" /></div>
    <div><asp:Label ID="NumberOfProjectItemsLabel" runat="server" /></div>
    <div><asp:TextBox ID="NumberOfProjectItems" runat="server" /></div>
    <div><span class="cap">NumberOfCompletedProjectItems</span> <asp:TextBox ID="NumberOfCompletedProjectItems" runat="server" /></div>
    <div><span class="cap">NumberOfLateProjectItems</span> <asp:TextBox ID="NumberOfLateProjectItems" runat="server" /></div>
    <div><asp:Label ID="TotalNumberOfRejectedItemsLable" runat="server" /></div>
    <div><span class="cap">NumberOfRejectedItems</span> <asp:TextBox ID="NumberOfRejectedItems" runat="server" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
    <div><asp:Label ID="Label4" runat="server" /></div>
    <div><asp:Label ID="Label6" runat="server" /></div>
    <div><asp:Label ID="Label11" runat="server" /></div>
    <div><asp:Label ID="Label12" runat="server" /></div>
    <div><asp:Label ID="Label13" runat="server" /></div>
    <div><asp:Label ID="Label14" runat="server" /></div>
    <div><span class="cap">TasksCompleted</span> <asp:TextBox ID="TasksCompleted" runat="server" /></div>
    <div><span class="cap">NumberOfRejectedTasks</span> <asp:TextBox ID="NumberOfRejectedTasks" runat="server" /></div>
    <div><span class="cap">NumberOfLateChangeRequests</span> <asp:TextBox ID="NumberOfLateChangeRequests" runat="server" /></div>
    <div><span class="cap">NumberOfRejectedChangeRequests</span> <asp:TextBox ID="NumberOfRejectedChangeRequests" runat="server" /></div>
    <div><span class="cap">NumberOfChangeRequests</span> <asp:TextBox ID="NumberOfChangeRequests" runat="server" /></div>
    <div><span class="cap">ChangeRequestsCompleted</span> <asp:TextBox ID="ChangeRequestsCompleted" runat="server" /></div>
    <div><span class="cap">TasksCompletedOnTime</span> <asp:TextBox ID="TasksCompletedOnTime" runat="server" /></div>
    <div><span class="cap">NumberOfLateTasks</span> <asp:TextBox ID="NumberOfLateTasks" runat="server" /></div>
    <div><span class="cap">NumberOfProjectTasks</span> <asp:TextBox ID="NumberOfProjectTasks" runat="server" /></div>
    <div><asp:Label ID="Label15" runat="server" /></div>
    <div><asp:Label ID="Label16" runat="server" /></div>
    <div><asp:Label ID="Label17" runat="server" /></div>
    <div><asp:Label ID="ProjectTrackingLabel" runat="server" /></div>
    <div><asp:Label ID="Label10" runat="server" /></div>
    <div><asp:Label ID="Label18" runat="server" /></div>
    <div><asp:Label ID="Label19" runat="server" /></div>
    <div><span class="cap">NumberOfProjectIncidents</span> <asp:TextBox ID="NumberOfProjectIncidents" runat="server" /></div>
    <div><span class="cap">NumberOfProjectProblems</span> <asp:TextBox ID="NumberOfProjectProblems" runat="server" /></div>
    <div><span class="cap">NumberOfProjectKnownErrors</span> <asp:TextBox ID="NumberOfProjectKnownErrors" runat="server" /></div>
    <div><asp:Label ID="Label20" runat="server" /></div>
    <div><asp:Button ID="Worklog" runat="server" Text="Worklog" /></div>
    <div><asp:Label ID="Label21" runat="server" /></div>
    <div><span class="cap">TotalProjectHours</span> <asp:TextBox ID="TotalProjectHours" runat="server" /></div>
    <div><asp:Label ID="Label22" runat="server" /></div>
    <div><span class="cap">TotalChangeHours</span> <asp:TextBox ID="TotalChangeHours" runat="server" /></div>
    <div><asp:Label ID="Label23" runat="server" /></div>
    <div><span class="cap">TotalTaskHours</span> <asp:TextBox ID="TotalTaskHours" runat="server" /></div>
    <div><asp:Label ID="Label24" runat="server" /></div>
    <div><asp:Label ID="Label25" runat="server" /></div>
    <div><asp:Label ID="Label26" runat="server" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" DataKeyField="WorkLogDate" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="Label27" runat="server" /></div>
    <div><asp:Label ID="Label28" runat="server" /></div>
    <div><asp:Label ID="Label29" runat="server" /></div>
    <div><asp:LinkButton ID="ProjectConsole" runat="server" Text="ProjectConsole" /></div>
    <div><asp:Button ID="Dependencies" runat="server" Text="Dependencies" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
    <div><asp:Label ID="Label3" runat="server" /></div>
    <div><asp:Label ID="Label7" runat="server" /></div>
    <div><asp:Label ID="Label30" runat="server" /></div>
    <div><span class="cap">TaskResourcesCosts</span> <asp:TextBox ID="TaskResourcesCosts" runat="server" /></div>
    <div><span class="cap">ChangeResourcesCosts</span> <asp:TextBox ID="ChangeResourcesCosts" runat="server" /></div>
    <div><span class="cap">ItemResourcesCost</span> <asp:TextBox ID="ItemResourcesCost" runat="server" /></div>
    <div><asp:Label ID="Label31" runat="server" /></div>
    <div><asp:Label ID="Label32" runat="server" /></div>
    <div><asp:Label ID="Label33" runat="server" /></div>
    <div><asp:Label ID="Label34" runat="server" /></div>
    <div><asp:Label ID="Label35" runat="server" /></div>
    <div><asp:Label ID="Label36" runat="server" /></div>
    <div><asp:Label ID="Label37" runat="server" /></div>
    <div><span class="cap">TotalCurrentPhaseCosts</span> <asp:TextBox ID="TotalCurrentPhaseCosts" runat="server" /></div>
    <div><span class="cap">TotalMaximumPhaseCosts</span> <asp:TextBox ID="TotalMaximumPhaseCosts" runat="server" /></div>
    <div><span class="cap">TotalProjectedPhaseCosts</span> <asp:TextBox ID="TotalProjectedPhaseCosts" runat="server" /></div>
  </form>
</body>
</html>
