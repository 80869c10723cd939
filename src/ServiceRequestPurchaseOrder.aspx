<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.ServiceRequestPurchaseOrder" %>
<%@ Register TagPrefix="CR" Namespace="CrystalDecisions.Web" Assembly="Biz" %>
<html>
<head>
  <title>ServiceRequestPurchaseOrder</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="StatusLabel" runat="server" Text="Status" /> <asp:TextBox ID="Status" runat="server" /></div>
    <div><asp:Button ID="QuickSearch" runat="server" Text="Quick Search" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help..." /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="Frequently Asked" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="My Pending POs" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="My Purchase Orders" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="Start New Requisition" /></div>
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
    <div><asp:Label ID="POStatusLabel" runat="server" Text="Status" /> <asp:DropDownList ID="POStatus" runat="server" /></div>
    <div><asp:Label ID="CostCenterLabel" runat="server" Text="Cost Center" /> <asp:DropDownList ID="CostCenter" runat="server" /></div>
    <div><asp:Label ID="PurchaseInformationLabel" runat="server" Text="Purchase Order Information" /></div>
    <div><asp:Label ID="AccountingCodeLabel" runat="server" Text="Accounting Code" /> <asp:DropDownList ID="AccountingCode" runat="server" /></div>
    <div><asp:Label ID="NotesLabel" runat="server" Text="Shipping Notes" /> <asp:TextBox ID="Notes" runat="server" /></div>
    <div><asp:Label ID="BudgetCodeLabel" runat="server" Text="Budget Code" /> <asp:DropDownList ID="BudgetCode" runat="server" /></div>
    <div><asp:Label ID="OrdersQuantityLabel" runat="server" Text="Orders Quantity" /> <asp:TextBox ID="OrdersQuantity" runat="server" /></div>
    <div><asp:Label ID="PONumberLabel" runat="server" Text="PO Number" /></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
    <div><asp:Label ID="PurchaseOrderLabel" runat="server" Text="Purchase Order" /> <asp:TextBox ID="PurchaseOrderNumber" runat="server" /></div>
    <div><span class="cap">PO Summary</span> <asp:TextBox ID="POSummary" runat="server" /></div>
    <div><asp:Label ID="UnitPriceLabel" runat="server" Text="Unit Price" /> <asp:TextBox ID="UnitPrice" runat="server" /></div>
    <div><asp:Label ID="ReceivedQuantityLabel" runat="server" Text="Received Quantity" /> <asp:TextBox ID="ReceivedQuantity" runat="server" /></div>
    <div><asp:Label ID="InvoiceNumberLabel" runat="server" Text="Invoice #" /> <asp:TextBox ID="InvoiceNumber" runat="server" /></div>
    <div><asp:Label ID="OrderDateLabel" runat="server" Text="Order Date" /> <asp:TextBox ID="OrderDate" runat="server" /></div>
    <div><asp:Label ID="ReceivingDateLabel" runat="server" Text="Received Date" /> <asp:TextBox ID="ReceivingDate" runat="server" /></div>
    <div><asp:Label ID="CheckNumberLabel" runat="server" Text="Check #" /> <asp:TextBox ID="CheckNumber" runat="server" /></div>
    <div><asp:Label ID="SupplierIDLabel" runat="server" Text="Supplier ID" /> <asp:TextBox ID="SupplierID" runat="server" /></div>
    <div><asp:Label ID="SupplierNameLabel" runat="server" Text="Supplier Name" /> <asp:TextBox ID="SupplierName" runat="server" /></div>
    <div><asp:Label ID="OutstandingOrdersLabel" runat="server" Text="Outstanding Orders" /> <asp:TextBox ID="OutstandingOrders" runat="server" /></div>
    <div><asp:Label ID="CostInformationLabel" runat="server" Text="Cost Information" /></div>
    <div><asp:Button ID="ClearPO" runat="server" Text="Clear" /></div>
    <div><asp:Label ID="ProjectNumberLabel" runat="server" Text="Project Number" /> <asp:TextBox ID="ProjectNumber" runat="server" /></div>
    <div><asp:Button ID="Button1" runat="server" Text="Button1" /></div>
    <div><asp:Button ID="SavePurchaseOrder" runat="server" Text="Save" /></div>
    <div><asp:Button ID="DeletePurchaseOrder" runat="server" Text="Delete" /></div>
    <div><asp:Button ID="Button2" runat="server" Text="Button2" /></div>
    <div><span class="cap">DBID</span> <asp:TextBox ID="DBID" runat="server" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:Label ID="TaxRateLabel" runat="server" Text="Tax Rate" /> <asp:TextBox ID="TaxRate" runat="server" /></div>
    <div><asp:Label ID="EstimatedTotalPriceLabel" runat="server" Text="Estimated Total Price" /> <asp:TextBox ID="EstimatedPrice" runat="server" /></div>
    <div><asp:LinkButton ID="Linkbutton3" runat="server" Text="Requisition Console" /></div>
    <div><asp:Button ID="Costs" runat="server" Text="Costs" /></div>
    <div><asp:Button ID="RequisitionLookup" runat="server" Text="Requisition Lookup" /></div>
    <div><span class="cap">Requisition ID</span> <asp:TextBox ID="RequisitionID" runat="server" /></div>
    <div><asp:Label ID="Label3" runat="server" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" Enabled="False" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" Enabled="False" /></div>
    <div><asp:Label ID="SupplierInfoLabel" runat="server" Text="Supplier Information" /></div>
    <div><asp:Label ID="SupplierContactInfoLabel" runat="server" Text="Supplier Contact Info" /></div>
    <div><asp:Label ID="ShippingInformationLabel" runat="server" Text="Shipping Information" /></div>
    <div><asp:Label ID="SupplierContactLabel" runat="server" Text="Supplier Contact" /> <asp:DropDownList ID="SupplierContact" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="SupplierStateLabel" runat="server" Text="State" /> <asp:DropDownList ID="SupplierState" runat="server" /></div>
    <div><asp:Label ID="AttentionToLabel" runat="server" Text="Attention To" /> <asp:DropDownList ID="AttentionTo" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Supplier</span> <asp:DropDownList ID="Supplier" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="StateLabel" runat="server" Text="State" /> <asp:DropDownList ID="State" runat="server" /></div>
    <div><asp:Label ID="ContactPhoneLabel" runat="server" Text="Contact Phone" /> <asp:TextBox ID="ContactPhone" runat="server" /></div>
    <div><asp:Label ID="ContactEmailLabel" runat="server" Text="Contact Email" /> <asp:TextBox ID="ContactEmail" runat="server" /></div>
    <div><asp:Label ID="SupplierAddressLabel" runat="server" Text="Address" /> <asp:TextBox ID="SupplierAddress" runat="server" /></div>
    <div><asp:Label ID="SupplierCityLabel" runat="server" Text="City" /> <asp:TextBox ID="SupplierCity" runat="server" /></div>
    <div><asp:Label ID="SupplierZipLabel" runat="server" Text="Zip" /> <asp:TextBox ID="SupplierZip" runat="server" /></div>
    <div><asp:Label ID="AttentionToPhoneLabel" runat="server" Text="Phone" /> <asp:TextBox ID="AttentionToPhone" runat="server" /></div>
    <div><asp:Label ID="AttentionToEmailLabel" runat="server" Text="Email" /> <asp:TextBox ID="AttentionToEmail" runat="server" /></div>
    <div><asp:Label ID="AddressLabel" runat="server" Text="Address" /> <asp:TextBox ID="Address" runat="server" /></div>
    <div><asp:Label ID="CityLabel" runat="server" Text="City" /> <asp:TextBox ID="City" runat="server" /></div>
    <div><asp:Label ID="ZipLabel" runat="server" Text="Zip" /> <asp:TextBox ID="Zip" runat="server" /></div>
    <div><asp:Label ID="ShippingAccountLabel" runat="server" Text="Shipping Account" /> <asp:TextBox ID="ShippingAccount" runat="server" /></div>
    <div><asp:Label ID="CompanyLabel" runat="server" Text="Company" /> <asp:DropDownList ID="Company" runat="server" AutoPostBack="True" /></div>
    <div><CR:CrystalReportViewer ID="CrystalReportViewer1" runat="server" /></div>
    <div><asp:Button ID="PrintPurchaseOrder" runat="server" Text="Print Purchase Order" /></div>
    <div><asp:Button ID="EMailSupplierButton" runat="server" Text="EMail Supplier Button" /></div>
    <div><asp:Button ID="PreviewPurchaseOrderButton" runat="server" Text="Preview Purchase Order Button" /></div>
    <div><asp:Label ID="BillingCompanyLabel" runat="server" Text="Billing Company" /> <asp:DropDownList ID="BillingCompany" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="BillingAttentionToLabel" runat="server" Text="Billing Attention To" /> <asp:DropDownList ID="BillingAttentionTo" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="BillingPhoneLabel" runat="server" Text="Billing Phone" /> <asp:TextBox ID="BillingPhone" runat="server" /></div>
    <div><asp:Label ID="BillingEMailLabel" runat="server" Text="Billing E Mail" /> <asp:TextBox ID="BillingEMail" runat="server" /></div>
    <div><asp:Label ID="BillingAddressLabel" runat="server" Text="Billing Address" /> <asp:TextBox ID="BillingAddress" runat="server" /></div>
    <div><asp:Label ID="BillingCityLabel" runat="server" Text="Billing City" /> <asp:TextBox ID="BillingCity" runat="server" /></div>
    <div><asp:Label ID="BillingStateLabel" runat="server" Text="Billing State" /> <asp:DropDownList ID="BillingState" runat="server" /></div>
    <div><asp:Label ID="BillingZipLabel" runat="server" Text="Billing Zip" /> <asp:TextBox ID="BillingZip" runat="server" /></div>
    <div><asp:Label ID="BillingNotesLabel" runat="server" Text="Billing Notes" /> <asp:TextBox ID="BillingNotes" runat="server" /></div>
    <div><asp:Button ID="ShippingInformationButton" runat="server" Text="Shipping Information Button" /></div>
    <div><asp:Button ID="BillingInformationButton" runat="server" Text="Billing Information Button" /></div>
    <div><span class="cap">Billing Same</span> <asp:CheckBox ID="BillingSameCheckBox" runat="server" /></div>
    <div><asp:Label ID="ShippingCostLabel" runat="server" Text="Shipping Cost" /> <asp:TextBox ID="ShippingCost" runat="server" /></div>
    <div><asp:Label ID="SalesTaxRateLabel" runat="server" Text="Sales Tax Rate" /> <asp:TextBox ID="SalesTaxRate" runat="server" /></div>
    <div><asp:Label ID="AdditionalTaxRateLabel" runat="server" Text="Additional Tax Rate" /> <asp:TextBox ID="AdditionalTaxRate" runat="server" /></div>
    <div><asp:Label ID="PriceAdjustmentLabel" runat="server" Text="Price Adjustment" /> <asp:TextBox ID="PriceAdjustment" runat="server" /></div>
    <div><asp:Label ID="TermsLabel" runat="server" Text="Terms" /> <asp:TextBox ID="Terms" runat="server" /></div>
    <div><asp:Label ID="DiscountLabel" runat="server" Text="Discount" /> <asp:TextBox ID="Discount" runat="server" /></div>
    <div><asp:Panel ID="Panel2" runat="server"></asp:Panel></div>
    <div><asp:Button ID="SupplierLookup" runat="server" Text="Supplier Lookup" /></div>
  </form>
</body>
</html>
