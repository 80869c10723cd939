<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.f" %>
<html>
<head>
  <title>Organizations</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server" enctype="multipart/form-data">
    <div><span class="cap">Name</span> <asp:TextBox ID="Name" runat="server" /></div>
    <div><asp:TextBox ID="Address" runat="server" /></div>
    <div><asp:Label ID="ErrorMessageLabel" runat="server" /></div>
    <div><asp:TextBox ID="City" runat="server" /></div>
    <div><span class="cap">Phone</span> <asp:TextBox ID="Phone" runat="server" /></div>
    <div><asp:DropDownList ID="Status" runat="server" /></div>
    <div><span class="cap">State</span> <asp:DropDownList ID="State" runat="server" /></div>
    <div><asp:TextBox ID="Fax" runat="server" /></div>
    <div><asp:DropDownList ID="Category" runat="server" /></div>
    <div><asp:TextBox ID="Country" runat="server" /></div>
    <div><asp:TextBox ID="Website" runat="server" /></div>
    <div><asp:DropDownList ID="Connectivity" runat="server" /></div>
    <div><asp:TextBox ID="Zip" runat="server" /></div>
    <div><asp:TextBox ID="Vendor" runat="server" /></div>
    <div><asp:DropDownList ID="SLA" runat="server" /></div>
    <div><span class="cap">Comment</span> <asp:TextBox ID="Comment" runat="server" /></div>
    <div><asp:Button ID="ClearCompanyInfo" runat="server" Text="ClearCompanyInfo" /></div>
    <div><asp:Button ID="SaveCompany" runat="server" Text="SaveCompany" /></div>
    <div><asp:Button ID="SearchCompany" runat="server" Text="SearchCompany" /></div>
    <div><asp:Button ID="DeleteCompany" runat="server" Text="DeleteCompany" /></div>
    <div><asp:TextBox ID="DBID" runat="server" /></div>
    <div><asp:Label ID="DBIDLabel" runat="server" /></div>
    <div><asp:Label ID="AddressLabel" runat="server" /></div>
    <div><asp:Label ID="CityLabel" runat="server" /></div>
    <div><asp:Label ID="StateProvLabel" runat="server" /></div>
    <div><asp:Label ID="CountryLabel" runat="server" /></div>
    <div><asp:Label ID="ZipLabel" runat="server" /></div>
    <div><asp:Label ID="NotesLabel" runat="server" /></div>
    <div><asp:Button ID="SaveAttribute" runat="server" Text="SaveAttribute" /></div>
    <div><asp:Button ID="AddAttachment" runat="server" Text="AddAttachment" /></div>
    <div><asp:Button ID="DeleteAttachment" runat="server" Text="DeleteAttachment" /></div>
    <div><asp:Button ID="DeleteYes" runat="server" Text="DeleteYes" /></div>
    <div><asp:Button ID="DeleteNo" runat="server" Text="DeleteNo" /></div>
    <div><span class="cap">FileInput</span> <input type="file" id="FileInput" runat="server" /></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
    <div><asp:Label ID="Label4" runat="server" /></div>
    <div><span class="cap">StartDate</span> <asp:TextBox ID="StartDate" runat="server" /></div>
    <div><asp:Label ID="Label16" runat="server" /></div>
    <div><asp:Label ID="Label18" runat="server" /></div>
    <div><asp:Label ID="Label19" runat="server" /></div>
    <div><asp:Label ID="Label8" runat="server" /></div>
    <div><span class="cap">EndDate</span> <asp:TextBox ID="EndDate" runat="server" /></div>
    <div><span class="cap">RenewalDate</span> <asp:TextBox ID="RenewalDate" runat="server" /></div>
    <div><span class="cap">ExpiryDate</span> <asp:TextBox ID="ExpiryDate" runat="server" /></div>
    <div><asp:Label ID="Label9" runat="server" /></div>
    <div><asp:Button ID="SaveJournal" runat="server" Text="SaveJournal" /></div>
    <div><span class="cap">JournalEntry</span> <asp:TextBox ID="JournalEntry" runat="server" /></div>
    <div><asp:Button ID="DeleteJournalEntryYes" runat="server" Text="DeleteJournalEntryYes" /></div>
    <div><asp:Button ID="DeleteJournalEntry" runat="server" Text="DeleteJournalEntry" /></div>
    <div><asp:LinkButton ID="ShowProjects" runat="server" Text="ShowProjects" /></div>
    <div><asp:LinkButton ID="ShowAttachments" runat="server" Text="ShowAttachments" /></div>
    <div><asp:LinkButton ID="ShowAssets" runat="server" Text="ShowAssets" /></div>
    <div><asp:LinkButton ID="ShowAttributes" runat="server" Text="ShowAttributes" /></div>
    <div><asp:LinkButton ID="ShowJournalEntries" runat="server" Text="ShowJournalEntries" /></div>
    <div><asp:LinkButton ID="ShowAudit" runat="server" Text="ShowAudit" /></div>
    <div><asp:LinkButton ID="ShowChangeRequests" runat="server" Text="ShowChangeRequests" /></div>
    <div><asp:LinkButton ID="ShowOpenIncidents" runat="server" Text="ShowOpenIncidents" /></div>
    <div><span class="cap">AttachmentComments</span> <asp:TextBox ID="AttachmentComments" runat="server" /></div>
    <div><asp:Label ID="AttachmentComment" runat="server" /></div>
    <div><asp:Button ID="ShowAttachment" runat="server" Text="ShowAttachment" /></div>
    <div><asp:Button ID="SaveToDisk" runat="server" Text="SaveToDisk" /></div>
    <div><asp:Button ID="DeleteAttributeYes" runat="server" Text="DeleteAttributeYes" /></div>
    <div><asp:Button ID="DeleteAttributeNo" runat="server" Text="DeleteAttributeNo" /></div>
    <div><asp:Button ID="DeleteJournalEntryNo" runat="server" Text="DeleteJournalEntryNo" /></div>
    <div><asp:LinkButton ID="ShowAssociations" runat="server" Text="ShowAssociations" /></div>
    <div><asp:Label ID="OrLabel" runat="server" /></div>
    <div><asp:Label ID="CreateNewAttributeLabel" runat="server" /></div>
    <div><asp:Label ID="ValueLabel1" runat="server" /></div>
    <div><asp:Label ID="ValueLabel2" runat="server" /></div>
    <div><asp:Button ID="JournalEntriesButton" runat="server" Text="JournalEntriesButton" /></div>
    <div><asp:Button ID="AttributesButton" runat="server" Text="AttributesButton" /></div>
    <div><asp:Button ID="Attachments" runat="server" Text="Attachments" /></div>
    <div><asp:LinkButton ID="ContactConsole" runat="server" Text="ContactConsole" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
    <div><asp:Button ID="ClearAttribute" runat="server" Text="ClearAttribute" /></div>
    <div><asp:Label ID="Label3" runat="server" /></div>
    <div><asp:Label ID="FaxLabel" runat="server" /></div>
    <div><asp:Label ID="WebsiteLabel" runat="server" /></div>
    <div><asp:Label ID="VendorLabel" runat="server" /></div>
    <div><asp:Label ID="StatusLabel" runat="server" /></div>
    <div><asp:Label ID="CategoryLabel" runat="server" /></div>
    <div><asp:Label ID="ConnectivityLabel" runat="server" /></div>
    <div><asp:Label ID="SLALabel" runat="server" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="20" DataKeyField="C1" OnItemCommand="DataGrid1_Click" OnSortCommand="SortResults"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:Panel ID="Panel2" runat="server"></asp:Panel></div>
    <div><asp:LinkButton ID="LinkButton3" runat="server" Text="LinkButton3" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="ChangeSettings" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:HyperLink ID="EasyAccessAdmin" runat="server" Text="EasyAccessAdmin" NavigateUrl="#" /></div>
    <div><asp:LinkButton ID="LinkButton4" runat="server" Text="LinkButton4" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:LinkButton ID="GoBackButton" runat="server" Text="GoBackButton" /></div>
    <div><asp:Button ID="Department" runat="server" Text="Department" /></div>
    <div><asp:Button ID="Button1" runat="server" Text="Button1" /></div>
    <div><asp:Button ID="Organization" runat="server" Text="Organization" /></div>
    <div><asp:Button ID="Sites" runat="server" Text="Sites" /></div>
    <div><asp:Button ID="BusinessUnit" runat="server" Text="BusinessUnit" /></div>
    <div><asp:Button ID="CompanyButton" runat="server" Text="CompanyButton" /></div>
    <div><asp:Button ID="OrganizationButton" runat="server" Text="OrganizationButton" /></div>
    <div><asp:Label ID="Label20" runat="server" /></div>
    <div><asp:Label ID="Label21" runat="server" /></div>
    <div><asp:Label ID="Label22" runat="server" /></div>
    <div><asp:Label ID="Label23" runat="server" /></div>
    <div><asp:Label ID="Label24" runat="server" /></div>
    <div><asp:Label ID="Label25" runat="server" /></div>
    <div><span class="cap">ContactDropDown</span> <asp:DropDownList ID="ContactDropDown" runat="server" /></div>
    <div><span class="cap">DepartmentDropDown</span> <asp:DropDownList ID="DepartmentDropDown" runat="server" /></div>
    <div><span class="cap">BusinessUnitDropDown</span> <asp:DropDownList ID="BusinessUnitDropDown" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">CompanyDropDown</span> <asp:DropDownList ID="CompanyDropDown" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">SiteDropDown</span> <asp:DropDownList ID="SiteDropDown" runat="server" /></div>
    <div><asp:Button ID="ContactLookUp" runat="server" Text="ContactLookUp" /></div>
    <div><asp:Button ID="DepartmentLookUp" runat="server" Text="DepartmentLookUp" /></div>
    <div><asp:Button ID="SiteLookUp" runat="server" Text="SiteLookUp" /></div>
    <div><asp:Button ID="BusinessUnitLookUp" runat="server" Text="BusinessUnitLookUp" /></div>
    <div><asp:Button ID="CompanyLookUp" runat="server" Text="CompanyLookUp" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:Button ID="SearchOrganization" runat="server" Text="SearchOrganization" /></div>
    <div><asp:Label ID="IdentificationLabel" runat="server" /></div>
    <div><span class="cap">ValuesList</span> <asp:DropDownList ID="ValuesList" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">AttributeValue</span> <asp:TextBox ID="AttributeValue" runat="server" /></div>
    <div><asp:Label ID="SelectPreDefinedAttributeLabel" runat="server" /></div>
    <div><span class="cap">AttributesList</span> <asp:DropDownList ID="AttributesList" runat="server" AutoPostBack="True" /></div>
    <div><asp:Button ID="Button6" runat="server" Text="Button6" /></div>
    <div><asp:Button ID="Button7" runat="server" Text="Button7" /></div>
    <div><asp:Button ID="DeleteAttribute" runat="server" Text="DeleteAttribute" /></div>
    <div><span class="cap">Attribute</span> <asp:TextBox ID="Attribute" runat="server" /></div>
  </form>
</body>
</html>
