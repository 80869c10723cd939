<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.Department" %>
<html>
<head>
  <title>Department</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server" enctype="multipart/form-data">
    <div><asp:Label ID="AddressLabel" runat="server" Text="Address" /> <asp:TextBox ID="Address" runat="server" /></div>
    <div><asp:Label ID="CityLabel" runat="server" Text="City" /> <asp:TextBox ID="City" runat="server" /></div>
    <div><asp:Label ID="Label3" runat="server" Text="Phone" /> <asp:TextBox ID="Phone" runat="server" /></div>
    <div><asp:Label ID="StatusLabel" runat="server" Text="Status" /> <asp:DropDownList ID="Status" runat="server" /></div>
    <div><asp:Label ID="StateProvLabel" runat="server" Text="State" /> <asp:DropDownList ID="State" runat="server" /></div>
    <div><asp:Label ID="FaxLabel" runat="server" Text="Fax" /> <asp:TextBox ID="Fax" runat="server" /></div>
    <div><asp:Label ID="CategoryLabel" runat="server" Text="Category" /> <asp:DropDownList ID="Category" runat="server" /></div>
    <div><asp:Label ID="CountryLabel" runat="server" Text="Country" /> <asp:TextBox ID="Country" runat="server" /></div>
    <div><asp:Label ID="WebsiteLabel" runat="server" Text="Website" /> <asp:TextBox ID="Website" runat="server" /></div>
    <div><asp:Label ID="ConnectivityLabel" runat="server" Text="Connectivity" /> <asp:DropDownList ID="Connectivity" runat="server" /></div>
    <div><asp:Label ID="ZipLabel" runat="server" Text="Zip" /> <asp:TextBox ID="Zip" runat="server" /></div>
    <div><asp:Label ID="VendorLabel" runat="server" Text="Vendor" /> <asp:TextBox ID="Vendor" runat="server" /></div>
    <div><asp:Label ID="SLALabel" runat="server" Text="SLA" /> <asp:DropDownList ID="SLA" runat="server" /></div>
    <div><asp:Label ID="AttachmentComment" runat="server" Text="Comments" /> <asp:TextBox ID="Comment" runat="server" /></div>
    <div><asp:Button ID="ClearCompanyInfo" runat="server" Text="Clear" /></div>
    <div><asp:Button ID="SearchCompany" runat="server" Text="Search" /></div>
    <div><asp:Label ID="DBIDLabel" runat="server" Text="DBID" /> <asp:TextBox ID="DBID" runat="server" /></div>
    <div><asp:Label ID="NotesLabel" runat="server" Text="Notes" /></div>
    <div><asp:Button ID="DeleteYes" runat="server" Text="DeleteYes" /></div>
    <div><asp:Button ID="DeleteNo" runat="server" Text="DeleteNo" /></div>
    <div><span class="cap">File Input</span> <input type="file" id="FileInput" runat="server" /></div>
    <div><asp:Label ID="Label16" runat="server" Text="StartDate" /> <asp:TextBox ID="StartDate" runat="server" /></div>
    <div><asp:Label ID="Label19" runat="server" Text="EndDate" /> <asp:TextBox ID="EndDate" runat="server" /></div>
    <div><asp:Label ID="Label20" runat="server" Text="Renewal Date" /> <asp:TextBox ID="RenewalDate" runat="server" /></div>
    <div><asp:Label ID="Label18" runat="server" Text="Expiry Date" /> <asp:TextBox ID="ExpiryDate" runat="server" /></div>
    <div><asp:Label ID="Label21" runat="server" Text="Department Dates" /></div>
    <div><asp:Button ID="DeleteJournalEntryNo" runat="server" Text="No" /></div>
    <div><asp:Button ID="DeleteJournalEntryYes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="DeleteJournalEntry" runat="server" Text="Delete Entry" /></div>
    <div><asp:Button ID="SaveJournal" runat="server" Text="Save Journal Entry" /></div>
    <div><span class="cap">Journal Entry</span> <asp:TextBox ID="JournalEntry" runat="server" /></div>
    <div><asp:LinkButton ID="ShowProjects" runat="server" Text="Show Projects" /></div>
    <div><asp:LinkButton ID="ShowAttributes" runat="server" Text="Show Attributes" /></div>
    <div><asp:LinkButton ID="ShowJournalEntries" runat="server" Text="Show Journal Entries" /></div>
    <div><asp:LinkButton ID="ShowAudit" runat="server" Text="Show Audit" /></div>
    <div><asp:LinkButton ID="ShowChangeRequests" runat="server" Text="Show Change Requests" /></div>
    <div><asp:LinkButton ID="ShowOpenIncidents" runat="server" Text="Show Open Incidents" /></div>
    <div><asp:LinkButton ID="ShowAttachments" runat="server" Text="Show Attachments" /></div>
    <div><asp:LinkButton ID="ShowAssets" runat="server" Text="Show Assets" /></div>
    <div><span class="cap">Attachment Comments</span> <asp:TextBox ID="AttachmentComments" runat="server" /></div>
    <div><asp:Button ID="ShowAttachment" runat="server" Text="Show Attachment" /></div>
    <div><asp:Button ID="SaveToDisk" runat="server" Text="Save To Disk" /></div>
    <div><asp:Button ID="DeleteAttributeYes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="DeleteAttributeNo" runat="server" Text="No" /></div>
    <div><asp:LinkButton ID="ShowAssociations" runat="server" Text="Show Associations" /></div>
    <div><asp:Label ID="OrLabel" runat="server" Text="Or" /></div>
    <div><asp:Label ID="CreateNewAttributeLabel" runat="server" Text="Create New Attribute" /></div>
    <div><asp:Label ID="ValueLabel2" runat="server" /></div>
    <div><asp:Button ID="JournalEntriesButton" runat="server" Text="Journal Entries" /></div>
    <div><asp:Button ID="AttributesButton" runat="server" Text="Attributes" /></div>
    <div><asp:Button ID="Attachments" runat="server" Text="Attachments" /></div>
    <div><asp:Button ID="ClearAttribute" runat="server" Text="Clear" /></div>
    <div><asp:Label ID="ValueLabel1" runat="server" /></div>
    <div><asp:LinkButton ID="ContactConsole" runat="server" Text="Contact Console" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><asp:Panel ID="Panel1" runat="server"></asp:Panel></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="20" DataKeyField="C1" OnSortCommand="SortResults" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="Label1" runat="server" Text="Department Information" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="Start New Incident" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="My Open Incidents" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="Priority 1 Incidents" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="Button2" runat="server" Text="Button2" /></div>
    <div><asp:Button ID="Button1" runat="server" Text="Contacts" /></div>
    <div><asp:Button ID="Organization" runat="server" Text="Organizations" /></div>
    <div><asp:Button ID="Sites" runat="server" Text="Sites" /></div>
    <div><asp:Button ID="BusinessUnit" runat="server" Text="Business Unit" /></div>
    <div><asp:Button ID="CompanyButton" runat="server" Text="Company" /></div>
    <div><asp:Button ID="DeleteDepartment" runat="server" Text="Delete" /></div>
    <div><asp:Button ID="SaveDepartment" runat="server" Text="Save" /></div>
    <div><asp:Label ID="CompanyLabel" runat="server" Text="Company" /> <asp:DropDownList ID="CompanyDropDown" runat="server" AutoPostBack="True" /></div>
    <div><asp:Button ID="ContactLookUp" runat="server" Text="ContactLookUp" /></div>
    <div><asp:Button ID="OrganizationLookUp" runat="server" Text="OrganizationLookUp" /></div>
    <div><asp:Button ID="SiteLookUp" runat="server" Text="SiteLookUp" /></div>
    <div><asp:Button ID="BusinessUnitLookUp" runat="server" Text="BusinessUnitLookUp" /></div>
    <div><asp:Button ID="CompanyLookUp" runat="server" Text="CompanyLookUp" /></div>
    <div><asp:Label ID="Label26" runat="server" /></div>
    <div><asp:Label ID="Label27" runat="server" /></div>
    <div><span class="cap">Contact</span> <asp:DropDownList ID="ContactDropDown" runat="server" /></div>
    <div><asp:Label ID="Label23" runat="server" Text="Business Unit" /> <asp:DropDownList ID="BusinessUnitDropDown" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Label24" runat="server" Text="Site" /> <asp:DropDownList ID="SiteDropDown" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Label25" runat="server" Text="Organization" /> <asp:DropDownList ID="OrganizationDropDown" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Name</span> <asp:TextBox ID="Name" runat="server" /></div>
    <div><asp:Label ID="Label2" runat="server" Text="Location" /></div>
    <div><asp:Label ID="Label4" runat="server" Text="Specifics" /></div>
    <div><asp:Label ID="Label5" runat="server" Text="Identification" /></div>
    <div><asp:Label ID="ValueLabel" runat="server" Text="Value" /> <asp:DropDownList ID="ValuesList" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Attribute Value</span> <asp:TextBox ID="AttributeValue" runat="server" /></div>
    <div><asp:Label ID="SelectPreDefinedAttributeLabel" runat="server" Text="Select Existing Attribute" /></div>
    <div><span class="cap">Attribute</span> <asp:TextBox ID="Attribute" runat="server" /></div>
    <div><span class="cap">Attributes</span> <asp:DropDownList ID="AttributesList" runat="server" AutoPostBack="True" /></div>
    <div><asp:Button ID="DeleteAttribute" runat="server" Text="Delete Attribute" /></div>
    <div><asp:Button ID="SaveAttribute" runat="server" Text="Save Attribute" /></div>
    <div><asp:Button ID="AddAttachment" runat="server" Text="Add Attachment" /></div>
    <div><asp:Button ID="DeleteAttachment" runat="server" Text="Delete Attachment" /></div>
  </form>
</body>
</html>
