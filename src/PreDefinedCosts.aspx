<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.PreDefinedCosts" %>
<html>
<head>
  <title>PreDefinedCosts</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="Site Feedback" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="Start New Incident" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="Link Button2" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="Link Button1" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="Frequently Asked" /></div>
    <div><asp:LinkButton ID="LinkButton3" runat="server" Text="Link Button3" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="GoBack" runat="server" Text="Go Back" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:Label ID="DescriptionLabel" runat="server" Text="Description" /> <asp:TextBox ID="Description" runat="server" /></div>
    <div><asp:Label ID="EnabledLabel" runat="server" Text="Enabled" /> <asp:RadioButtonList ID="Enabled" runat="server" /></div>
    <div><asp:Button ID="PreDefinedApprovalsButton" runat="server" Text="Pre Defined Approvals Button" /></div>
    <div><asp:Button ID="Email" runat="server" Text="Email" /></div>
    <div><asp:Button ID="Licensing" runat="server" Text="Licensing" /></div>
    <div><asp:Button ID="Button1" runat="server" Text="Button1" /></div>
    <div><asp:Button ID="PreDefinedCostsButton" runat="server" Text="Pre Defined Costs Button" /></div>
    <div><asp:Label ID="PreDefinedCostsLabel" runat="server" Text="Pre Defined Costs" /></div>
    <div><asp:Label ID="CostCenterLabel" runat="server" Text="Cost Center" /> <asp:TextBox ID="CostCenter" runat="server" /></div>
    <div><asp:Label ID="BudgetCodeLabel" runat="server" Text="Budget Code" /> <asp:TextBox ID="BudgetCode" runat="server" /></div>
    <div><asp:Button ID="AddPreDefinedCost" runat="server" Text="Add Pre Defined Cost" /></div>
    <div><asp:Button ID="ClearPreDefinedCost" runat="server" Text="Clear Pre Defined Cost" /></div>
    <div><asp:Button ID="DeletePreDefinedCosts" runat="server" Text="Delete Pre Defined Costs" /></div>
    <div><asp:Label ID="AccountingCodeLabel" runat="server" Text="Accounting Code" /> <asp:TextBox ID="AccountingCode" runat="server" /></div>
    <div><asp:Label ID="CostInformationLabel" runat="server" Text="Cost Information" /></div>
    <div><asp:Label ID="CostTypeLabel" runat="server" Text="Cost Type" /> <asp:TextBox ID="CostType" runat="server" /></div>
    <div><asp:Label ID="UnitTypeLabel" runat="server" Text="Unit Type" /> <asp:TextBox ID="UnitType" runat="server" /></div>
    <div><asp:Label ID="RateLabel" runat="server" Text="Rate" /> <asp:TextBox ID="Rate" runat="server" /></div>
    <div><asp:Label ID="CostLabel" runat="server" Text="Cost" /> <asp:TextBox ID="Cost" runat="server" /></div>
    <div><asp:Label ID="CostCategoryLabel" runat="server" Text="Cost Category" /> <asp:TextBox ID="CostCategory" runat="server" /></div>
    <div><asp:Label ID="CostClassLabel" runat="server" Text="Cost Class" /> <asp:TextBox ID="CostClass" runat="server" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="20" DataKeyField="PreDefinedCostID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:LinkButton ID="AdministratorConsole" runat="server" Text="Administrator Console" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help Link" /></div>
  </form>
</body>
</html>
