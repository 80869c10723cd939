<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.PurchaseOrderCatalogue" %>
<%@ Register TagPrefix="CR" Namespace="CrystalDecisions.Web" Assembly="Biz" %>
<html>
<head>
  <title>PurchaseOrderCatalogue</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Button ID="IncidentButton" runat="server" Text="Purchase Order" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
    <div><asp:Table ID="WorklogTable" runat="server"></asp:Table></div>
    <div><span class="cap">Worklog Duration</span> <asp:TextBox ID="WorklogDuration" runat="server" /></div>
    <div><asp:Label ID="DurationLabel1" runat="server" /></div>
    <div><asp:Label ID="WorkLogDateLabel" runat="server" Text="Work Log Date" /> <asp:TextBox ID="WorklogDate" runat="server" /></div>
    <div><asp:Label ID="CommentLabel" runat="server" Text="Comment" /></div>
    <div><span class="cap">Worklog Entry</span> <asp:TextBox ID="WorklogEntry" runat="server" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="Site Feedback" /></div>
    <div><asp:LinkButton ID="LinkButton3" runat="server" Text="LinkButton3" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="My Purchase Orders" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="My Pending POs" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="Frequently Asked" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:HyperLink ID="EasyAccessAdmin" runat="server" Text="EasyAccessAdmin" NavigateUrl="#" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help..." /></div>
    <div><asp:Label ID="WorklogLabel" runat="server" Text="Purchase Order Line Items" /></div>
    <div><asp:Button ID="GoBack" runat="server" Text="Go Back" /></div>
    <div><asp:LinkButton ID="ReportButton" runat="server" Text="Requisition Console" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="WorklogButton" runat="server" Text="Line Items" /></div>
    <div><asp:Button ID="Attachments" runat="server" Text="Attachments" /></div>
    <div><asp:Button ID="Knowledgebasebutton" runat="server" Text="Associations" /></div>
    <div><asp:Button ID="Whiteboard" runat="server" Text="Attachments" /></div>
    <div><asp:Button ID="Audit" runat="server" Text="Audit" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" DataKeyField="LineItemID" OnSortCommand="SortResults" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="PartNumberLabel" runat="server" Text="Part Number" /> <asp:TextBox ID="PartNumber" runat="server" /></div>
    <div><asp:Label ID="ItemNumberLabel" runat="server" Text="Item Number" /> <asp:TextBox ID="ItemNumber" runat="server" /></div>
    <div><asp:Button ID="Button1" runat="server" Text="Print Purchase Order" /></div>
    <div><asp:Button ID="AddLineItem" runat="server" Text="Add Line Item" /></div>
    <div><asp:Label ID="DescriptionLabel" runat="server" Text="Description" /> <asp:TextBox ID="Description" runat="server" /></div>
    <div><asp:Button ID="RemoveLineItem" runat="server" Text="Remove Line Item" /></div>
    <div><asp:Label ID="Label1" runat="server" Text="Amount" /> <asp:TextBox ID="LineItemAmount" runat="server" /></div>
    <div><asp:Label ID="StatusLabel" runat="server" Text="Status" /> <asp:DropDownList ID="Status" runat="server" /></div>
    <div><asp:Label ID="ItemInformationLabel" runat="server" Text="Item Information" /></div>
    <div><asp:Label ID="ReceivedInformationLabel" runat="server" Text="Received Information" /></div>
    <div><asp:Label ID="DateReceivedLabel" runat="server" Text="Date Received" /> <asp:TextBox ID="DateReceived" runat="server" /></div>
    <div><asp:Label ID="ReceivedByLabel" runat="server" Text="Received By" /> <asp:TextBox ID="ReceivedBy" runat="server" /></div>
    <div><asp:Label ID="QuantityReceivedLabel" runat="server" Text="Quantity Received" /> <asp:TextBox ID="QuantityReceived" runat="server" /></div>
    <div><asp:Label ID="ReceivedCostLabel" runat="server" Text="Received Cost" /> <asp:TextBox ID="ReceivedCost" runat="server" /></div>
    <div><asp:Label ID="QuantityRequestedLabel" runat="server" Text="Quantity Requested" /> <asp:TextBox ID="QuantityRequested" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="ItemCostLabel" runat="server" Text="Item Cost" /> <asp:TextBox ID="ItemCost" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="DBIDLabel" runat="server" Text="DBID" /> <asp:TextBox ID="DBID" runat="server" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" Enabled="False" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" Enabled="False" /></div>
    <div><asp:Button ID="Clear" runat="server" Text="Clear" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:Button ID="AddasAsset" runat="server" Text="Addas Asset" /></div>
    <div><asp:Button ID="AddToCatalogue" runat="server" Text="Add to Item Catalogue" /></div>
    <div><asp:Button ID="ShowItemCatalogue" runat="server" Text="Show Item Catalogue" /></div>
    <div><asp:Button ID="ShowPOLineItems" runat="server" Text="Show PO Line Items" /></div>
    <div><asp:Button ID="AddItemToCatalogue" runat="server" Text="Add Item To Catalogue" /></div>
    <div><asp:Button ID="PrintPurchaseOrder" runat="server" Text="Print Purchase Order" /></div>
    <div><CR:CrystalReportViewer ID="CrystalReportViewer1" runat="server" /></div>
    <div><span class="cap">Company</span> <asp:DropDownList ID="CompanyDropDownList" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="ProductLabel" runat="server" Text="Product" /> <asp:TextBox ID="Product" runat="server" /></div>
    <div><asp:Label ID="VersionLabel" runat="server" Text="Version" /> <asp:TextBox ID="Version" runat="server" /></div>
    <div><asp:Label ID="PlatformLabel" runat="server" Text="Platform" /> <asp:TextBox ID="Platform" runat="server" /></div>
    <div><asp:Label ID="DatabaseLabel" runat="server" Text="Database" /> <asp:TextBox ID="Database" runat="server" /></div>
    <div><span class="cap">Product</span> <asp:DropDownList ID="ProductDropDown" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Version</span> <asp:DropDownList ID="VersionDropDown" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Platform</span> <asp:DropDownList ID="PlatformDropDown" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Database</span> <asp:DropDownList ID="DatabaseDropDown" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Label2" runat="server" Text="Select Supplier" /></div>
    <div><asp:Label ID="Label7" runat="server" Text="Categorization" /></div>
  </form>
</body>
</html>
