<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.ChangeFinance" %>
<html>
<head>
  <title>ChangeFinance</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="LinkButton3" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
    <div><asp:Label ID="ChangeFinanceLabel" runat="server" Text="Change Finance" /></div>
    <div><asp:Label ID="PONumberLabel" runat="server" Text="PO#" /> <asp:TextBox ID="PONumber" runat="server" /></div>
    <div><asp:Label ID="PurchaseDateLabel" runat="server" Text="Purchase Date" /> <asp:TextBox ID="PurchaseDate" runat="server" /></div>
    <div><asp:Label ID="InvoiceNumberLabel" runat="server" Text="Invoice#" /> <asp:TextBox ID="InvoiceNumber" runat="server" /></div>
    <div><asp:Label ID="UnitPriceLabel" runat="server" Text="Unit Price" /> <asp:TextBox ID="UnitPrice" runat="server" /></div>
    <div><asp:Label ID="SalesTaxLabel" runat="server" Text="Sales Tax" /> <asp:TextBox ID="SalesTax" runat="server" /></div>
    <div><asp:Label ID="CurrencyLabel" runat="server" Text="Currency" /> <asp:TextBox ID="Currency" runat="server" /></div>
    <div><asp:Label ID="BudgetCodeLabel" runat="server" Text="Budget Code" /> <asp:DropDownList ID="BudgetCode" runat="server" /></div>
    <div><asp:Label ID="AccountingCodeLabel" runat="server" Text="Accounting Code" /> <asp:DropDownList ID="AccountingCode" runat="server" /></div>
    <div><asp:Label ID="DescriptionLabel" runat="server" Text="Description" /> <asp:TextBox ID="Description" runat="server" /></div>
    <div><asp:Label ID="CostCategoryLabel" runat="server" Text="Cost Category" /> <asp:DropDownList ID="CostCategory" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="CostTypeLabel" runat="server" Text="Cost Type" /> <asp:DropDownList ID="CostType" runat="server" /></div>
    <div><asp:Label ID="GeneralFinancialInformationLabel" runat="server" Text="General Financial Information" /></div>
    <div><asp:Label ID="CostInformationLabel" runat="server" Text="Cost Information" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="Attachments" runat="server" Text="Attachments" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" PageSize="20" AllowSorting="True" AutoGenerateColumns="False" DataKeyField="FinanceID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Button ID="Search" runat="server" Text="Search" /></div>
    <div><asp:Label ID="DBIDLabel" runat="server" Text="DBID" /> <asp:TextBox ID="DBID" runat="server" /></div>
    <div><asp:Button ID="SaveFinance" runat="server" Text="Save" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:LinkButton ID="CreatetNewChange" runat="server" Text="CreatetNewChange" /></div>
    <div><asp:Button ID="Audit" runat="server" Text="Audit" /></div>
    <div><asp:Label ID="SubmitterLabel" runat="server" Text="Submitter" /> <asp:TextBox ID="Submitter" runat="server" /></div>
    <div><asp:Label ID="SubmitDateLabel" runat="server" Text="Submit Date" /> <asp:TextBox ID="SubmitDate" runat="server" /></div>
    <div><asp:Label ID="LastModifiedByLabel" runat="server" Text="Last Modified By" /> <asp:TextBox ID="LastModifiedBy" runat="server" /></div>
    <div><asp:Label ID="LastModifiedDateLabel" runat="server" Text="Last Modified Date" /> <asp:TextBox ID="LastModifiedDate" runat="server" /></div>
    <div><asp:Label ID="ProjectNumberLabel" runat="server" Text="Project#" /> <asp:TextBox ID="ProjectNumber" runat="server" /></div>
    <div><asp:Label ID="CostLabel" runat="server" Text="Cost Amount" /> <asp:TextBox ID="CostAmount" runat="server" /></div>
    <div><asp:Label ID="CostDateLabel" runat="server" Text="Cost Date" /> <asp:TextBox ID="CostDate" runat="server" /></div>
    <div><asp:Label ID="CostTermLabel" runat="server" Text="Cost Term" /> <asp:DropDownList ID="CostTerm" runat="server" /></div>
    <div><asp:Label ID="SystemInformationLabel" runat="server" Text="System Information" /></div>
    <div><asp:Label ID="CostCenterNameLabel" runat="server" Text="Cost Center Name" /> <asp:DropDownList ID="CostCenterName" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="CostCenterLabel" runat="server" Text="Cost Center Code" /> <asp:DropDownList ID="CostCenterCode" runat="server" AutoPostBack="True" /></div>
    <div><asp:Button ID="ClearFinance" runat="server" Text="Clear" /></div>
    <div><asp:Button ID="Finance" runat="server" Text="Finances" /></div>
    <div><asp:Button ID="RemoveFinance" runat="server" Text="Delete" /></div>
    <div><asp:Label ID="SumLabel" runat="server" /></div>
    <div><asp:Button ID="ChangeButton" runat="server" Text="Change" /></div>
    <div><asp:Button ID="ImpactedAreas" runat="server" Text="Impacted Areas" /></div>
    <div><asp:Button ID="Task" runat="server" Text="Tasks" /></div>
    <div><asp:Button ID="Approvals" runat="server" Text="Approvals" /></div>
    <div><asp:Button ID="Worklogs" runat="server" Text="Worklogs" /></div>
    <div><asp:Label ID="ChangeFinancesLabel" runat="server" Text="Change Finances" /></div>
    <div><asp:LinkButton ID="ChangeConsole" runat="server" Text="Change Console" /></div>
    <div><asp:LinkButton ID="CreateNewTask" runat="server" Text="Create Task" /></div>
    <div><asp:LinkButton ID="CreatetNewChangeRequest" runat="server" Text="New Change Request" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Button ID="Attributes" runat="server" Text="Request Fields" /></div>
  </form>
</body>
</html>
