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
    <div><asp:Button ID="Tracking" runat="server" Text="Tracking" /></div>
    <div><asp:Label ID="Label5" runat="server" Text="Project Costs" /></div>
    <div><asp:Label ID="Label9" runat="server" Text="Number of Late Items" /></div>
    <div><asp:Label ID="TotalProjectedItemCostLabel" runat="server" Text="Total Projected Costs:" /> <asp:TextBox ID="TotalProjectedItemCost" runat="server" /></div>
    <div><asp:Label ID="TotalActualItemCostsLabel" runat="server" Text="Total Actual Item Costs" /> <asp:TextBox ID="TotalActualItemCost" runat="server" /></div>
    <div><asp:Label ID="TotalCurrentItemCosts" runat="server" Text="Total Current Costs:" /> <asp:TextBox ID="TotalCurrentCost" runat="server" /></div>
    <div><asp:Label ID="ItemsCompletedLabel" runat="server" Text="Project Items Completed" /></div>
    <div><asp:Label ID="NumberOfProjectItemsLabel" runat="server" Text="Number of Project Items" /> <asp:TextBox ID="NumberOfProjectItems" runat="server" /></div>
    <div><span class="cap">Number Of Completed Project Items</span> <asp:TextBox ID="NumberOfCompletedProjectItems" runat="server" /></div>
    <div><span class="cap">Number Of Late Project Items</span> <asp:TextBox ID="NumberOfLateProjectItems" runat="server" /></div>
    <div><asp:Label ID="TotalNumberOfRejectedItemsLable" runat="server" Text="Number of Rejected Items" /> <asp:TextBox ID="NumberOfRejectedItems" runat="server" /></div>
    <div><asp:Label ID="Label12" runat="server" Text="Tasks Completed" /> <asp:TextBox ID="TasksCompleted" runat="server" /></div>
    <div><asp:Label ID="Label14" runat="server" Text="Number of Rejected Tasks" /> <asp:TextBox ID="NumberOfRejectedTasks" runat="server" /></div>
    <div><asp:Label ID="Label4" runat="server" Text="Number of Late Change Requests" /> <asp:TextBox ID="NumberOfLateChangeRequests" runat="server" /></div>
    <div><asp:Label ID="Label6" runat="server" Text="Number of Rejected Change Requests" /> <asp:TextBox ID="NumberOfRejectedChangeRequests" runat="server" /></div>
    <div><asp:Label ID="Label1" runat="server" Text="Number of Project Change Requests" /> <asp:TextBox ID="NumberOfChangeRequests" runat="server" /></div>
    <div><asp:Label ID="Label2" runat="server" Text="Change Requests Completed" /> <asp:TextBox ID="ChangeRequestsCompleted" runat="server" /></div>
    <div><asp:Label ID="Label8" runat="server" Text="Tasks Completed On Time" /> <asp:TextBox ID="TasksCompletedOnTime" runat="server" /></div>
    <div><asp:Label ID="Label13" runat="server" Text="Number of Late Tasks" /> <asp:TextBox ID="NumberOfLateTasks" runat="server" /></div>
    <div><asp:Label ID="Label11" runat="server" Text="Number of Project Tasks" /> <asp:TextBox ID="NumberOfProjectTasks" runat="server" /></div>
    <div><asp:Label ID="Label15" runat="server" Text="Project Items" /></div>
    <div><asp:Label ID="Label16" runat="server" Text="Project Change Requests" /></div>
    <div><asp:Label ID="Label17" runat="server" Text="Project Tasks" /></div>
    <div><asp:Label ID="ProjectTrackingLabel" runat="server" Text="Project Tracking" /></div>
    <div><asp:Label ID="Label10" runat="server" Text="Number of Project Incidents" /> <asp:TextBox ID="NumberOfProjectIncidents" runat="server" /></div>
    <div><asp:Label ID="Label18" runat="server" Text="Number of Project Problems" /> <asp:TextBox ID="NumberOfProjectProblems" runat="server" /></div>
    <div><asp:Label ID="Label19" runat="server" Text="Number of Project Known Errors" /> <asp:TextBox ID="NumberOfProjectKnownErrors" runat="server" /></div>
    <div><asp:Label ID="Label20" runat="server" Text="Project Incidents, Problems and Known Errors" /></div>
    <div><asp:Button ID="Worklog" runat="server" Text="Worklogs" /></div>
    <div><asp:Label ID="Label21" runat="server" Text="Total Project Item Hours:" /></div>
    <div><span class="cap">Total Project Hours</span> <asp:TextBox ID="TotalProjectHours" runat="server" /></div>
    <div><asp:Label ID="Label22" runat="server" Text="Total Project Change Request Hours:" /></div>
    <div><span class="cap">Total Change Hours</span> <asp:TextBox ID="TotalChangeHours" runat="server" /></div>
    <div><asp:Label ID="Label23" runat="server" Text="Total Project Task Hours:" /></div>
    <div><span class="cap">Total Task Hours</span> <asp:TextBox ID="TotalTaskHours" runat="server" /></div>
    <div><asp:Label ID="Label24" runat="server" /></div>
    <div><asp:Label ID="Label25" runat="server" /></div>
    <div><asp:Label ID="Label26" runat="server" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" DataKeyField="WorkLogDate" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="Label27" runat="server" /></div>
    <div><asp:Label ID="Label28" runat="server" /></div>
    <div><asp:Label ID="Label29" runat="server" /></div>
    <div><asp:LinkButton ID="ProjectConsole" runat="server" Text="Project Console" /></div>
    <div><asp:Button ID="Dependencies" runat="server" Text="Dependencies" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><asp:Label ID="Label3" runat="server" /></div>
    <div><asp:Label ID="Label7" runat="server" /></div>
    <div><asp:Label ID="Label30" runat="server" /></div>
    <div><span class="cap">Task Resources Costs</span> <asp:TextBox ID="TaskResourcesCosts" runat="server" /></div>
    <div><span class="cap">Change Resources Costs</span> <asp:TextBox ID="ChangeResourcesCosts" runat="server" /></div>
    <div><span class="cap">Item Resources Cost</span> <asp:TextBox ID="ItemResourcesCost" runat="server" /></div>
    <div><asp:Label ID="Label31" runat="server" /></div>
    <div><asp:Label ID="Label32" runat="server" /></div>
    <div><asp:Label ID="Label33" runat="server" /></div>
    <div><asp:Label ID="Label34" runat="server" /></div>
    <div><asp:Label ID="Label35" runat="server" /></div>
    <div><asp:Label ID="Label36" runat="server" /></div>
    <div><asp:Label ID="Label37" runat="server" /></div>
    <div><span class="cap">Total Current Phase Costs</span> <asp:TextBox ID="TotalCurrentPhaseCosts" runat="server" /></div>
    <div><span class="cap">Total Maximum Phase Costs</span> <asp:TextBox ID="TotalMaximumPhaseCosts" runat="server" /></div>
    <div><span class="cap">Total Projected Phase Costs</span> <asp:TextBox ID="TotalProjectedPhaseCosts" runat="server" /></div>
  </form>
</body>
</html>
