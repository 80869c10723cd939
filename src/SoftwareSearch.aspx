<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.SoftwareSearch" %>
<html>
<head>
  <title>SoftwareSearch</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="StatusLabel" runat="server" Text="Status" /> <asp:TextBox ID="Status" runat="server" /></div>
    <div><asp:Button ID="QuickSearch" runat="server" Text="Search" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
    <div><asp:Label ID="QuickSearchLabel" runat="server" Text="Software Search" /></div>
    <div><asp:Label ID="SearchCriteriaLabel" runat="server" Text="Search Criteria" /> <asp:TextBox ID="AdvancedSearchCriteria" runat="server" /></div>
    <div><asp:Button ID="ClearButton" runat="server" Text="Clear" /></div>
    <div><asp:Label ID="SortByLabel" runat="server" Text="Sort By" /> <asp:DropDownList ID="SortBy" runat="server" /></div>
    <div><asp:Label ID="SortOrderLabel" runat="server" Text="Sort Order" /> <asp:DropDownList ID="SortOrder" runat="server" /></div>
    <div><span class="cap">Save Srch</span> <asp:CheckBox ID="SaveSrchCheckBox" runat="server" /></div>
    <div><asp:Label ID="EndDateLabel" runat="server" Text="End Date" /> <asp:TextBox ID="EDate" runat="server" /></div>
    <div><asp:Label ID="StartDateLabel" runat="server" Text="Start Date" /> <asp:TextBox ID="SDate" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" DataKeyField="SoftwareID" OnSortCommand="SortResults" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="StartNewAsset" runat="server" Text="StartNewAsset" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="Asset" runat="server" Text="Software" /></div>
    <div><asp:Button ID="Components" runat="server" Text="Licenses" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:Label ID="SupportDateLabel" runat="server" Text="Support Date" /> <asp:TextBox ID="SupportDate" runat="server" /></div>
    <div><asp:Label ID="DeployedDateLabel" runat="server" Text="Deployed Date" /> <asp:TextBox ID="DeployedDate" runat="server" /></div>
    <div><asp:Label ID="Label1" runat="server" Text="Location" /> <asp:TextBox ID="Location" runat="server" /></div>
    <div><asp:Label ID="DBIDLabel" runat="server" Text="DBID" /> <asp:TextBox ID="DBID" runat="server" /></div>
    <div><asp:Label ID="PurchaseOrderLabel" runat="server" Text="Purchase Order" /> <asp:TextBox ID="PurchaseOrder" runat="server" /></div>
    <div><asp:Label ID="BackupAssetIDLabel" runat="server" Text="Backup Asset ID" /> <asp:TextBox ID="BackupAssetID" runat="server" /></div>
    <div><asp:Label ID="CommentLabel" runat="server" Text="Comment" /> <asp:TextBox ID="Comment" runat="server" /></div>
    <div><asp:Label ID="AssetNameLabel" runat="server" Text="Asset Name" /> <asp:TextBox ID="AssetName" runat="server" /></div>
    <div><asp:Label ID="PriorityLabel" runat="server" Text="Priority" /> <asp:DropDownList ID="Priority" runat="server" /></div>
    <div><asp:Label ID="OwnerLabel" runat="server" Text="Assigned To" /> <asp:DropDownList ID="Owner" runat="server" /></div>
    <div><asp:Label ID="AssetIDLabel" runat="server" Text="Software" /> <asp:TextBox ID="AssetID" runat="server" /></div>
    <div><asp:Label ID="StatusLabel2" runat="server" Text="Status" /> <asp:DropDownList ID="StatusDropDownList" runat="server" /></div>
    <div><asp:Button ID="Attachments" runat="server" Text="Attachments" /></div>
    <div><asp:Label ID="ReceivedDateLabel" runat="server" Text="Received Date" /> <asp:TextBox ID="ReceivedDate" runat="server" /></div>
    <div><span class="cap">Back Up</span> <asp:DropDownList ID="BackUpDropDown" runat="server" /></div>
    <div><asp:Button ID="Schedule" runat="server" Text="Schedule" /></div>
    <div><asp:Button ID="Attributes" runat="server" Text="Attributes" /></div>
    <div><asp:Button ID="Finances" runat="server" Text="Finances" /></div>
    <div><asp:Button ID="Audit" runat="server" Text="Audit" /></div>
    <div><asp:LinkButton ID="CreateNewAsset" runat="server" Text="Create New Software" /></div>
    <div><asp:LinkButton ID="AssetConsole" runat="server" Text="Asset Console" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:Label ID="SupplierLabel" runat="server" Text="Publisher" /> <asp:DropDownList ID="Supplier" runat="server" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
  </form>
</body>
</html>
