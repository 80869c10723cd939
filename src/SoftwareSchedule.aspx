<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.SoftwareSchedule" %>
<html>
<head>
  <title>SoftwareSchedule</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:Button ID="Components" runat="server" Text="Components" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="SearchButton" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="10" DataKeyField="ScheduleID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Button ID="Search" runat="server" Text="Search" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:Button ID="Attributes" runat="server" Text="Attributes" /></div>
    <div><asp:Button ID="Attachments" runat="server" Text="Attachments" /></div>
    <div><asp:Button ID="Finances" runat="server" Text="Finances" /></div>
    <div><asp:Button ID="Audit" runat="server" Text="Audit" /></div>
    <div><asp:LinkButton ID="ChangeMyProfile" runat="server" Text="ChangeMyProfile" /></div>
    <div><asp:LinkButton ID="CreateNewComponent" runat="server" Text="CreateNewComponent" /></div>
    <div><asp:Button ID="Schedule" runat="server" Text="Schedule" /></div>
    <div><asp:Label ID="ScheduleTypeLabel" runat="server" /></div>
    <div><asp:DropDownList ID="ScheduleType" runat="server" /></div>
    <div><asp:Label ID="DescriptionLabel" runat="server" /></div>
    <div><asp:TextBox ID="Description" runat="server" /></div>
    <div><asp:Label ID="FrequencyLabel" runat="server" /></div>
    <div><asp:DropDownList ID="Frequency" runat="server" /></div>
    <div><asp:Label ID="PeriodLabel" runat="server" /></div>
    <div><asp:Label ID="Tier1Label" runat="server" /></div>
    <div><asp:Label ID="Tier2Label" runat="server" /></div>
    <div><asp:Label ID="Tier3Label" runat="server" /></div>
    <div><asp:Label ID="Tier4Label" runat="server" /></div>
    <div><asp:DropDownList ID="Tier1" runat="server" AutoPostBack="True" /></div>
    <div><asp:DropDownList ID="Tier2" runat="server" AutoPostBack="True" /></div>
    <div><asp:DropDownList ID="Tier3" runat="server" AutoPostBack="True" /></div>
    <div><asp:DropDownList ID="Tier4" runat="server" /></div>
    <div><asp:Label ID="ClassLabel" runat="server" /></div>
    <div><span class="cap">ScheduleClass</span> <asp:DropDownList ID="ScheduleClass" runat="server" /></div>
    <div><asp:DropDownList ID="Type" runat="server" /></div>
    <div><asp:Label ID="StatusLabel" runat="server" /></div>
    <div><asp:DropDownList ID="Status" runat="server" /></div>
    <div><asp:Label ID="ScheduleLabel" runat="server" /></div>
    <div><asp:Label ID="CompanyLabel" runat="server" /></div>
    <div><asp:Label ID="BusinessUnitLabel" runat="server" /></div>
    <div><asp:Label ID="SiteLabel" runat="server" /></div>
    <div><asp:Label ID="OrganizationLabel" runat="server" /></div>
    <div><asp:Label ID="DepartmentLabel" runat="server" /></div>
    <div><asp:Label ID="IdentificationLabel" runat="server" /></div>
    <div><asp:Label ID="AssignedToLabel" runat="server" /></div>
    <div><asp:DropDownList ID="Company" runat="server" AutoPostBack="True" /></div>
    <div><asp:DropDownList ID="BusinessUnit" runat="server" AutoPostBack="True" /></div>
    <div><asp:DropDownList ID="Organization" runat="server" AutoPostBack="True" /></div>
    <div><asp:DropDownList ID="Department" runat="server" AutoPostBack="True" /></div>
    <div><asp:DropDownList ID="AssignedTo" runat="server" /></div>
    <div><asp:Label ID="ScheduledStartDateLabel" runat="server" /></div>
    <div><asp:TextBox ID="ScheduledStartDate" runat="server" /></div>
    <div><asp:Label ID="ScheduledEndDateLabel" runat="server" /></div>
    <div><asp:Label ID="ActualStartDateLabel" runat="server" /></div>
    <div><asp:TextBox ID="ActualStartDate" runat="server" /></div>
    <div><asp:TextBox ID="ScheduledEndDate" runat="server" /></div>
    <div><asp:Label ID="ActualEndDateLabel" runat="server" /></div>
    <div><asp:TextBox ID="ActualEndDate" runat="server" /></div>
    <div><asp:Label ID="ScheduledDurationLabel" runat="server" /></div>
    <div><asp:Label ID="ActualDurationLabel" runat="server" /></div>
    <div><asp:Label ID="NameLabel" runat="server" /></div>
    <div><asp:TextBox ID="Name" runat="server" /></div>
    <div><asp:TextBox ID="Period" runat="server" /></div>
    <div><asp:Label ID="CategorizationLabel" runat="server" /></div>
    <div><asp:Label ID="DBIDLabel" runat="server" Text="DBID" /></div>
    <div><asp:Label ID="SubmitterLabel" runat="server" Text="Submitter" /></div>
    <div><asp:Label ID="SubmitDateLabel" runat="server" Text="Submit Date" /></div>
    <div><asp:Label ID="LastModifiedByLabel" runat="server" Text="Last Modified By" /></div>
    <div><asp:Label ID="LastModifiedDateLabel" runat="server" Text="Last Modified Date" /></div>
    <div><asp:TextBox ID="DBID" runat="server" /></div>
    <div><asp:TextBox ID="Submitter" runat="server" /></div>
    <div><asp:TextBox ID="SubmitDate" runat="server" /></div>
    <div><asp:TextBox ID="LastModifiedBy" runat="server" /></div>
    <div><asp:TextBox ID="LastModifiedDate" runat="server" /></div>
    <div><asp:Label ID="ScheduledDatesLabel" runat="server" /></div>
    <div><asp:Label ID="ActualDatesLabel" runat="server" /></div>
    <div><asp:Label ID="SystemInformationLabel" runat="server" Text="System Information" /></div>
    <div><asp:Button ID="SaveSchedule" runat="server" Text="SaveSchedule" /></div>
    <div><asp:LinkButton ID="CreateNewSchedule" runat="server" Text="CreateNewSchedule" /></div>
    <div><asp:Button ID="ClearSchedule" runat="server" Text="ClearSchedule" /></div>
    <div><asp:Button ID="RemoveSchedule" runat="server" Text="RemoveSchedule" /></div>
    <div><asp:Label ID="TypeLabel" runat="server" /></div>
    <div><asp:TextBox ID="ScheduledDuration" runat="server" /></div>
    <div><asp:TextBox ID="ActualDuration" runat="server" /></div>
    <div><span class="cap">ScheduleSite</span> <asp:DropDownList ID="ScheduleSite" runat="server" AutoPostBack="True" /></div>
    <div><asp:LinkButton ID="SoftwareConsole" runat="server" Text="SoftwareConsole" /></div>
    <div><asp:Button ID="SoftwareButton" runat="server" Text="SoftwareButton" /></div>
    <div><asp:Label ID="SoftwareScheduleLabel" runat="server" /></div>
    <div><asp:LinkButton ID="CreateNewSoftware" runat="server" Text="CreateNewSoftware" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
  </form>
</body>
</html>
