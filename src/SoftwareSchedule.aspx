<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.SoftwareSchedule" %>
<html>
<head>
  <title>SoftwareSchedule</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:Button ID="Components" runat="server" Text="Licenses" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="10" DataKeyField="ScheduleID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Button ID="Search" runat="server" Text="Search" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="Attributes" runat="server" Text="Attributes" /></div>
    <div><asp:Button ID="Attachments" runat="server" Text="Attachments" /></div>
    <div><asp:Button ID="Finances" runat="server" Text="Finances" /></div>
    <div><asp:Button ID="Audit" runat="server" Text="Audit" /></div>
    <div><asp:LinkButton ID="ChangeMyProfile" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="CreateNewComponent" runat="server" Text="CreateNewComponent" /></div>
    <div><asp:Button ID="Schedule" runat="server" Text="Schedule" /></div>
    <div><asp:Label ID="ScheduleTypeLabel" runat="server" Text="Schedule Type" /> <asp:DropDownList ID="ScheduleType" runat="server" /></div>
    <div><asp:Label ID="DescriptionLabel" runat="server" Text="Description" /> <asp:TextBox ID="Description" runat="server" /></div>
    <div><asp:Label ID="FrequencyLabel" runat="server" Text="Frequency" /> <asp:DropDownList ID="Frequency" runat="server" /></div>
    <div><asp:Label ID="Tier1Label" runat="server" Text="Tier 1" /> <asp:DropDownList ID="Tier1" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Tier2Label" runat="server" Text="Tier 2" /> <asp:DropDownList ID="Tier2" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Tier3Label" runat="server" Text="Tier 3" /> <asp:DropDownList ID="Tier3" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Tier4Label" runat="server" Text="Tier 4" /> <asp:DropDownList ID="Tier4" runat="server" /></div>
    <div><asp:Label ID="ClassLabel" runat="server" Text="Class" /> <asp:DropDownList ID="ScheduleClass" runat="server" /></div>
    <div><asp:Label ID="TypeLabel" runat="server" Text="Type" /> <asp:DropDownList ID="Type" runat="server" /></div>
    <div><asp:Label ID="StatusLabel" runat="server" Text="Status" /> <asp:DropDownList ID="Status" runat="server" /></div>
    <div><asp:Label ID="ScheduleLabel" runat="server" Text="Schedule Information" /></div>
    <div><asp:Label ID="IdentificationLabel" runat="server" Text="Owner Identification" /></div>
    <div><asp:Label ID="CompanyLabel" runat="server" Text="Company" /> <asp:DropDownList ID="Company" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="BusinessUnitLabel" runat="server" Text="Business Unit" /> <asp:DropDownList ID="BusinessUnit" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="OrganizationLabel" runat="server" Text="Organization" /> <asp:DropDownList ID="Organization" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="DepartmentLabel" runat="server" Text="Department" /> <asp:DropDownList ID="Department" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="AssignedToLabel" runat="server" Text="Assigned To" /> <asp:DropDownList ID="AssignedTo" runat="server" /></div>
    <div><asp:Label ID="ScheduledStartDateLabel" runat="server" Text="Start Date" /> <asp:TextBox ID="ScheduledStartDate" runat="server" /></div>
    <div><asp:Label ID="ActualStartDateLabel" runat="server" Text="Start Date" /> <asp:TextBox ID="ActualStartDate" runat="server" /></div>
    <div><asp:Label ID="ScheduledEndDateLabel" runat="server" Text="End Date" /> <asp:TextBox ID="ScheduledEndDate" runat="server" /></div>
    <div><asp:Label ID="ActualEndDateLabel" runat="server" Text="End Date" /> <asp:TextBox ID="ActualEndDate" runat="server" /></div>
    <div><asp:Label ID="NameLabel" runat="server" Text="Name" /> <asp:TextBox ID="Name" runat="server" /></div>
    <div><asp:Label ID="PeriodLabel" runat="server" Text="Period" /> <asp:TextBox ID="Period" runat="server" /></div>
    <div><asp:Label ID="CategorizationLabel" runat="server" Text="Categorization" /></div>
    <div><asp:Label ID="DBIDLabel" runat="server" Text="DBID" /> <asp:TextBox ID="DBID" runat="server" /></div>
    <div><asp:Label ID="SubmitterLabel" runat="server" Text="Submitter" /> <asp:TextBox ID="Submitter" runat="server" /></div>
    <div><asp:Label ID="SubmitDateLabel" runat="server" Text="Submit Date" /> <asp:TextBox ID="SubmitDate" runat="server" /></div>
    <div><asp:Label ID="LastModifiedByLabel" runat="server" Text="Last Modified By" /> <asp:TextBox ID="LastModifiedBy" runat="server" /></div>
    <div><asp:Label ID="LastModifiedDateLabel" runat="server" Text="Last Modified Date" /> <asp:TextBox ID="LastModifiedDate" runat="server" /></div>
    <div><asp:Label ID="ScheduledDatesLabel" runat="server" Text="Scheduled Dates" /></div>
    <div><asp:Label ID="ActualDatesLabel" runat="server" Text="Actual Dates" /></div>
    <div><asp:Label ID="SystemInformationLabel" runat="server" Text="System Information" /></div>
    <div><asp:Button ID="SaveSchedule" runat="server" Text="Save" /></div>
    <div><asp:LinkButton ID="CreateNewSchedule" runat="server" Text="Create New Schedule" /></div>
    <div><asp:Button ID="ClearSchedule" runat="server" Text="Clear" /></div>
    <div><asp:Button ID="RemoveSchedule" runat="server" Text="Delete" /></div>
    <div><asp:Label ID="ScheduledDurationLabel" runat="server" Text="Duration" /> <asp:TextBox ID="ScheduledDuration" runat="server" /></div>
    <div><asp:Label ID="ActualDurationLabel" runat="server" Text="Duration" /> <asp:TextBox ID="ActualDuration" runat="server" /></div>
    <div><asp:Label ID="SiteLabel" runat="server" Text="Site" /> <asp:DropDownList ID="ScheduleSite" runat="server" AutoPostBack="True" /></div>
    <div><asp:LinkButton ID="SoftwareConsole" runat="server" Text="Asset Console" /></div>
    <div><asp:Button ID="SoftwareButton" runat="server" Text="Software" /></div>
    <div><asp:Label ID="SoftwareScheduleLabel" runat="server" Text="Software Schedule" /></div>
    <div><asp:LinkButton ID="CreateNewSoftware" runat="server" Text="Create New Software" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
  </form>
</body>
</html>
