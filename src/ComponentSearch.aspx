<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.ComponentSearch" %>
<html>
<head>
  <title>ComponentSearch</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="StatusLabel" runat="server" Text="Status" /> <asp:TextBox ID="Status" runat="server" /></div>
    <div><asp:Button ID="QuickSearch" runat="server" Text="Search" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
    <div><asp:Label ID="QuickSearchLabel" runat="server" Text="Component Search" /></div>
    <div><span class="cap">Advanced Search Criteria</span> <asp:TextBox ID="AdvancedSearchCriteria" runat="server" /></div>
    <div><asp:Button ID="ClearButton" runat="server" Text="Clear" /></div>
    <div><asp:Label ID="SearchCriteriaLabel" runat="server" Text="FreeForm SQL" /></div>
    <div><asp:Label ID="SortByLabel" runat="server" Text="Sort By" /> <asp:DropDownList ID="SortBy" runat="server" /></div>
    <div><asp:Label ID="SortOrderLabel" runat="server" Text="Sort Order" /> <asp:DropDownList ID="SortOrder" runat="server" /></div>
    <div><span class="cap">Save Srch</span> <asp:CheckBox ID="SaveSrchCheckBox" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="20" DataKeyField="ComponentID" OnSortCommand="SortResults" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:Label ID="DeployedDateLabel" runat="server" Text="Deployed Date" /> <asp:TextBox ID="DeployedDate" runat="server" /></div>
    <div><asp:Label ID="ReceivedDateLabel" runat="server" Text="Received Date" /> <asp:TextBox ID="ReceivedDate" runat="server" /></div>
    <div><asp:Label ID="Label1" runat="server" Text="Location" /> <asp:TextBox ID="Location" runat="server" /></div>
    <div><asp:Label ID="DBIDLabel" runat="server" Text="DBID" /> <asp:TextBox ID="DBID" runat="server" /></div>
    <div><asp:Label ID="PurchaseOrderLabel" runat="server" Text="Purchase Order" /> <asp:TextBox ID="PurchaseOrder" runat="server" /></div>
    <div><asp:Label ID="CommentLabel" runat="server" Text="Comment" /> <asp:TextBox ID="Comment" runat="server" /></div>
    <div><asp:Label ID="PriorityLabel" runat="server" Text="Priority" /> <asp:DropDownList ID="Priority" runat="server" /></div>
    <div><asp:Label ID="StatusLabel2" runat="server" Text="Status" /> <asp:DropDownList ID="StatusDropDownList" runat="server" /></div>
    <div><asp:Button ID="Component" runat="server" Text="Component" /></div>
    <div><asp:Button ID="Asset" runat="server" Text="Asset" /></div>
    <div><asp:Button ID="Attributes" runat="server" Text="Attributes" /></div>
    <div><asp:Button ID="Audit" runat="server" Text="Audit" /></div>
    <div><asp:Button ID="Finances" runat="server" Text="Finances" /></div>
    <div><asp:Button ID="Attachments" runat="server" Text="Attachments" /></div>
    <div><asp:LinkButton ID="CreateNewAsset" runat="server" Text="Create New Asset" /></div>
    <div><asp:LinkButton ID="CreateNewComponent" runat="server" Text="Create New Component" /></div>
    <div><asp:Label ID="ImpactLabel" runat="server" Text="Impact" /> <asp:DropDownList ID="Impact" runat="server" /></div>
    <div><asp:Label ID="OwnerLabel" runat="server" Text="Component Name" /> <asp:TextBox ID="ComponentName" runat="server" /></div>
    <div><asp:Label ID="ComponentLabel" runat="server" Text="Component" /> <asp:TextBox ID="ComponentID" runat="server" /></div>
    <div><asp:Label ID="AssetIDLabel" runat="server" Text="AssetID" /> <asp:DropDownList ID="AssetID" runat="server" /></div>
    <div><asp:Label ID="AvailabilityDateLabel" runat="server" Text="Availability Date" /> <asp:TextBox ID="AvailabilityDate" runat="server" /></div>
    <div><asp:LinkButton ID="AssetConsole" runat="server" Text="Asset Console" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:Label ID="SupplierLabel" runat="server" Text="Supplier" /> <asp:DropDownList ID="Supplier" runat="server" /></div>
    <div><span class="cap">Pre Saved Criteria</span> <asp:DropDownList ID="PreSavedCriteria" runat="server" /></div>
    <div><asp:Label ID="SelectCriteriaLabel" runat="server" Text="Select Criteria" /></div>
    <div><asp:Button ID="SaveCriteria" runat="server" Text="Save Criteria" /></div>
    <div><asp:Button ID="DeletePreSavedCriteria" runat="server" Text="Delete" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:Label ID="ManufacturerLabel" runat="server" Text="Manufacturer" /> <asp:DropDownList ID="Manufacturer" runat="server" /></div>
    <div><asp:LinkButton ID="PreDefinedComponents" runat="server" Text="Pre Defined Components" /></div>
    <div><asp:Label ID="Label3" runat="server" Text="Attribute Value" /> <asp:DropDownList ID="ValuesList" runat="server" /></div>
    <div><asp:Label ID="Label5" runat="server" Text="Attribute" /> <asp:DropDownList ID="AttributesList" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="SerialNumberLabel" runat="server" Text="Serial Number" /> <asp:TextBox ID="SerialNumber" runat="server" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
  </form>
</body>
</html>
