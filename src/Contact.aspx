<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.Contact" %>
<html>
<head>
  <title>Contact</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server" enctype="multipart/form-data">
    <div><asp:Label ID="CompanyLabel" runat="server" Text="Company" /> <asp:DropDownList ID="CompanyDropDown" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Workstationlabel" runat="server" /></div>
    <div><asp:Label ID="RoleLbel" runat="server" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" DataKeyField="C1" OnSortCommand="SortResults" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="Label2" runat="server" Text="Contact Information" /></div>
    <div><asp:Panel ID="Panel2" runat="server"></asp:Panel></div>
    <div><asp:LinkButton ID="LinkButton3" runat="server" Text="Start New Incident" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="My Open Incidents" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:Button ID="SelectContact" runat="server" Text="Select Contact for Incident" /></div>
    <div><asp:LinkButton ID="GoBack" runat="server" Text="GoBack" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="CompanyLookup" runat="server" Text="CompanyLookup" /></div>
    <div><asp:Button ID="Department" runat="server" Text="Departments" /></div>
    <div><asp:Button ID="Button1" runat="server" Text="Contacts" /></div>
    <div><asp:Button ID="Organization" runat="server" Text="Organizations" /></div>
    <div><asp:Button ID="Sites" runat="server" Text="Sites" /></div>
    <div><asp:Button ID="BusinessUnit" runat="server" Text="Business Unit" /></div>
    <div><asp:Button ID="CompanyButton" runat="server" Text="Company" /></div>
    <div><asp:Button ID="BusinessUnitLookUp" runat="server" Text="BusinessUnitLookUp" /></div>
    <div><asp:Button ID="SiteLookUp" runat="server" Text="SiteLookUp" /></div>
    <div><asp:Label ID="Label4" runat="server" Text="Sites" /> <asp:DropDownList ID="SiteDropDown" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Label7" runat="server" Text="Organizations" /> <asp:DropDownList ID="OrganizationDropDown" runat="server" AutoPostBack="True" /></div>
    <div><asp:Button ID="OrganizationLookUp" runat="server" Text="OrganizationLookUp" /></div>
    <div><asp:Button ID="DepartmentLookUp" runat="server" Text="DepartmentLookUp" /></div>
    <div><asp:Label ID="Label5" runat="server" Text="Department" /> <asp:DropDownList ID="DepartmentDropDown" runat="server" /></div>
    <div><asp:Label ID="Label3" runat="server" Text="Business Units" /> <asp:DropDownList ID="BusinessUnitDropdown" runat="server" AutoPostBack="True" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><span class="cap">Values</span> <asp:DropDownList ID="ValuesList" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Attribute Value</span> <asp:TextBox ID="AttributeValue" runat="server" /></div>
    <div><asp:Label ID="SelectPreDefinedAttributeLabel" runat="server" Text="Select Existing Attribute" /></div>
    <div><span class="cap">Attribute</span> <asp:TextBox ID="Attribute" runat="server" /></div>
    <div><span class="cap">Attributes</span> <asp:DropDownList ID="AttributesList" runat="server" AutoPostBack="True" /></div>
    <div><asp:Button ID="DeleteAttribute" runat="server" Text="Delete Attribute" /></div>
    <div><asp:Label ID="ContactIDLabel" runat="server" Text="Contact ID" /> <asp:TextBox ID="ContactID" runat="server" /></div>
    <div><asp:Label ID="FirstNameLabel" runat="server" Text="First Name" /> <asp:TextBox ID="FirstName" runat="server" /></div>
    <div><asp:Label ID="LastNameLabe" runat="server" Text="Last Name" /> <asp:TextBox ID="LastName" runat="server" /></div>
    <div><asp:Label ID="AddressLabel" runat="server" Text="Address" /> <asp:TextBox ID="Address" runat="server" /></div>
    <div><asp:Label ID="CityLabel" runat="server" Text="City" /> <asp:TextBox ID="City" runat="server" /></div>
    <div><asp:Label ID="StateProvLabel" runat="server" Text="State" /> <asp:DropDownList ID="State" runat="server" /></div>
    <div><asp:Label ID="CountryLabel" runat="server" Text="Country" /> <asp:TextBox ID="Country" runat="server" /></div>
    <div><asp:Label ID="ZipLabel" runat="server" Text="Zip" /> <asp:TextBox ID="ZIP" runat="server" /></div>
    <div><asp:Label ID="PhoneLabel" runat="server" Text="Phone" /> <asp:TextBox ID="Phone" runat="server" /></div>
    <div><asp:Label ID="FaxLabel" runat="server" Text="Fax" /> <asp:TextBox ID="Fax" runat="server" /></div>
    <div><asp:Label ID="EMailLabel" runat="server" Text="Email" /> <asp:TextBox ID="Email" runat="server" /></div>
    <div><asp:Label ID="PagerLabel" runat="server" Text="Cellular" /> <asp:TextBox ID="Pager" runat="server" /></div>
    <div><span class="cap">Workstation</span> <asp:TextBox ID="Workstation" runat="server" /></div>
    <div><asp:Label ID="PasswordLabel" runat="server" Text="Password" /> <asp:TextBox ID="Password" runat="server" TextMode="Password" /></div>
    <div><span class="cap">Role</span> <asp:TextBox ID="Role" runat="server" /></div>
    <div><asp:Label ID="TitleLabel" runat="server" Text="Title" /> <asp:TextBox ID="Title" runat="server" /></div>
    <div><asp:Label ID="Label1" runat="server" Text="Language" /> <asp:DropDownList ID="DefaultLanguage" runat="server" /></div>
    <div><asp:Button ID="SaveContactButton" runat="server" Text="Save" /></div>
    <div><asp:Button ID="DeleteContactButton" runat="server" Text="Delete" /></div>
    <div><asp:Button ID="SearchContactButton" runat="server" Text="Search" /></div>
    <div><asp:Button ID="ClearContactButton" runat="server" Text="Clear" /></div>
    <div><asp:Label ID="Noteslabel" runat="server" Text="Notes" /> <asp:TextBox ID="Notes" runat="server" /></div>
    <div><asp:Label ID="DBIDLabel" runat="server" Text="DBID" /> <asp:TextBox ID="DBID" runat="server" /></div>
    <div><asp:Button ID="SaveAttribute" runat="server" Text="Save Attribute" /></div>
    <div><asp:Button ID="AddAttachment" runat="server" Text="Add Attachment" /></div>
    <div><asp:Button ID="DeleteAttachment" runat="server" Text="Delete Attachment" /></div>
    <div><asp:Button ID="DeleteYes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="DeleteNo" runat="server" Text="No" /></div>
    <div><span class="cap">File Input</span> <input type="file" id="FileInput" runat="server" /></div>
    <div><asp:Label ID="Label16" runat="server" Text="StartDate" /> <asp:TextBox ID="StartDate" runat="server" /></div>
    <div><asp:Label ID="Label19" runat="server" Text="EndDate" /> <asp:TextBox ID="EndDate" runat="server" /></div>
    <div><asp:Label ID="Label20" runat="server" Text="Renewal Date" /> <asp:TextBox ID="RenewalDate" runat="server" /></div>
    <div><asp:Label ID="Label18" runat="server" Text="Expiry Date" /> <asp:TextBox ID="ExpiryDate" runat="server" /></div>
    <div><asp:Label ID="Label21" runat="server" Text="Contact Dates" /></div>
    <div><asp:Button ID="DeleteJournalEntryYes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="DeleteJournalEntry" runat="server" Text="Delete Entry" /></div>
    <div><asp:Button ID="SaveJournal" runat="server" Text="Save Journal Entry" /></div>
    <div><span class="cap">Journal Entry</span> <asp:TextBox ID="JournalEntry" runat="server" /></div>
    <div><asp:Button ID="DeleteJournalEntryNo" runat="server" Text="No" /></div>
    <div><asp:LinkButton ID="ShowProjects" runat="server" Text="Show Projects" /></div>
    <div><asp:LinkButton ID="ShowJournalEntries" runat="server" Text="Show Journal Entries" /></div>
    <div><asp:LinkButton ID="ShowAudit" runat="server" Text="Show Audit" /></div>
    <div><asp:LinkButton ID="ShowChangeRequests" runat="server" Text="Show Change Requests" /></div>
    <div><asp:LinkButton ID="ShowOpenIncidents" runat="server" Text="Show Open Incidents" /></div>
    <div><asp:LinkButton ID="ShowAttachments" runat="server" Text="Show Attachments" /></div>
    <div><asp:LinkButton ID="ShowAssets" runat="server" Text="Show Assets" /></div>
    <div><asp:LinkButton ID="ShowAttributes" runat="server" Text="Show Attributes" /></div>
    <div><asp:Label ID="AttachmentComment" runat="server" Text="Comments" /> <asp:TextBox ID="AttachmentComments" runat="server" /></div>
    <div><asp:Button ID="ShowAttachment" runat="server" Text="Show Attachment" /></div>
    <div><asp:Button ID="SaveToDisk" runat="server" Text="Save To Disk" /></div>
    <div><asp:Button ID="DeleteAttributeYes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="DeleteAttributeNo" runat="server" Text="No" /></div>
    <div><asp:LinkButton ID="ShowAssociations" runat="server" Text="Show Associations" /></div>
    <div><asp:Label ID="OrLabel" runat="server" Text="Or" /></div>
    <div><asp:Label ID="CreateNewAttributeLabel" runat="server" Text="Create New Attribute" /></div>
    <div><asp:Label ID="ValueLabel1" runat="server" /></div>
    <div><asp:Label ID="ValueLabel2" runat="server" /></div>
    <div><asp:Button ID="JournalEntriesButton" runat="server" Text="Journal Entries" /></div>
    <div><asp:Button ID="AttributesButton" runat="server" Text="Attributes" /></div>
    <div><asp:Button ID="Attachments" runat="server" Text="Attachments" /></div>
    <div><asp:Button ID="ClearAttribute" runat="server" Text="Clear" /></div>
    <div><asp:LinkButton ID="ContactConsole" runat="server" Text="Contact Console" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="ContactInfoViaLDAP" runat="server" Text="ContactInfoViaLDAP" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
  </form>
</body>
</html>
