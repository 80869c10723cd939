<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.PurchaseOrderSearch" %>
<html>
<head>
  <title>PurchaseOrderSearch</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Button ID="QuickSearch" runat="server" Text="Search" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
    <div><asp:Label ID="QuickSearchLabel" runat="server" Text="Purchase Order Search" /></div>
    <div><asp:Label ID="StartDateLabel" runat="server" Text="Start Date" /></div>
    <div><asp:Label ID="EndDateLabel" runat="server" Text="End Date" /></div>
    <div><asp:Label ID="SearchCriteriaLabel" runat="server" Text="Search Criteria" /> <asp:TextBox ID="AdvancedSearchCriteria" runat="server" /></div>
    <div><asp:Button ID="ClearButton" runat="server" Text="Clear" /></div>
    <div><asp:Label ID="SortByLabel" runat="server" Text="Sort By" /> <asp:DropDownList ID="SortBy" runat="server" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help..." /></div>
    <div><asp:Label ID="SortOrderLabel" runat="server" Text="Sort Order" /> <asp:DropDownList ID="SortOrder" runat="server" /></div>
    <div><span class="cap">Save Srch</span> <asp:CheckBox ID="SaveSrchCheckBox" runat="server" /></div>
    <div><asp:Label ID="ReceivingDateLabel" runat="server" Text="Received Date" /> <asp:TextBox ID="ReceivingDate" runat="server" /></div>
    <div><asp:Label ID="OrderDateLabel" runat="server" Text="Order Date" /> <asp:TextBox ID="OrderDate" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" DataKeyField="PurchaseOrderID" OnSortCommand="SortResults" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="Frequently Asked" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="My Pending POs" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="My Purchase Orders" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="New Purchase Order" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="Site Feedback" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change my Profile" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="Change" runat="server" Text="Purchase Order" /></div>
    <div><asp:Button ID="Schedule" runat="server" Text="Line Items" /></div>
    <div><asp:Button ID="Approvals" runat="server" Text="Approvals" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:Button ID="Whiteboard" runat="server" Text="Attachments" /></div>
    <div><asp:Button ID="Tasks" runat="server" Text="Tasks" /></div>
    <div><asp:Label ID="Categorizationlabel" runat="server" Text="Categorization" /></div>
    <div><asp:Label ID="DatabaseLabel" runat="server" Text="Tier 4" /> <asp:DropDownList ID="Database" runat="server" /></div>
    <div><asp:Label ID="Platformlabel" runat="server" Text="Tier 3" /> <asp:DropDownList ID="Platform" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="VersionLabel" runat="server" Text="Tier 2" /> <asp:DropDownList ID="Version" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="ProductLabel" runat="server" Text="Tier 1" /> <asp:DropDownList ID="Product" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="RequisitionIDLabel" runat="server" Text="Requisition" /> <asp:TextBox ID="RequisitionID" runat="server" /></div>
    <div><asp:Label ID="ClassificationLabel" runat="server" Text="Purchase Order Information" /></div>
    <div><asp:Label ID="PurchaseOrderLabel" runat="server" Text="Purchase Order" /> <asp:TextBox ID="PurchaseOrder" runat="server" /></div>
    <div><asp:Label ID="RiskLabel" runat="server" Text="Risk" /></div>
    <div><asp:Label ID="SupplierLabel" runat="server" Text="Supplier" /> <asp:DropDownList ID="Supplier" runat="server" AutoPostBack="True" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:Label ID="SupplierContactLabel" runat="server" Text="Supplier Contact" /> <asp:DropDownList ID="SupplierContact" runat="server" /></div>
    <div><asp:Label ID="AttentionToLabel" runat="server" Text="Attention To" /> <asp:DropDownList ID="AttentionTo" runat="server" /></div>
    <div><asp:Label ID="StatusLabel" runat="server" Text="Status" /> <asp:DropDownList ID="Status" runat="server" /></div>
    <div><asp:Label ID="Assign" runat="server" /></div>
    <div><asp:Label ID="Assignmentlabel" runat="server" /></div>
    <div><asp:LinkButton ID="Linkbutton3" runat="server" Text="Requisition Console" /></div>
    <div><asp:Button ID="Costs" runat="server" Text="Costs" /></div>
    <div><asp:Button ID="PreviewPurchaseOrderButton" runat="server" Text="Preview Purchase Order Button" /></div>
  </form>
</body>
</html>
