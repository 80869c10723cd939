<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.Agents" %>
<%@ Register TagPrefix="CR" Namespace="CrystalDecisions.Web" Assembly="Biz" %>
<html>
<head>
  <title>Agents</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="LoginIDLabel" runat="server" Text="Login ID" /></div>
    <div><asp:TextBox ID="LoginID" runat="server" /></div>
    <div><asp:Label ID="AgentNameLabel" runat="server" Text="Agent Name" /></div>
    <div><asp:TextBox ID="AgentName" runat="server" /></div>
    <div><asp:Label ID="EmailLabel" runat="server" Text="Email" /></div>
    <div><asp:Label ID="PhoneLabel" runat="server" Text="Phone" /></div>
    <div><asp:TextBox ID="Phone" runat="server" /></div>
    <div><asp:Label ID="ManagerLabel" runat="server" Text="Manager" /></div>
    <div><asp:Label ID="LocationLabel" runat="server" Text="Location" /></div>
    <div><asp:TextBox ID="Location" runat="server" /></div>
    <div><asp:Label ID="PasswordLabel" runat="server" Text="Password" /></div>
    <div><asp:TextBox ID="Password" runat="server" TextMode="Password" /></div>
    <div><asp:Label ID="AvailabilityLabel" runat="server" Text="Availability" /></div>
    <div><asp:DropDownList ID="Availability" runat="server" /></div>
    <div><asp:Label ID="NotificationMethodLabel" runat="server" Text="Notification Method" /></div>
    <div><asp:DropDownList ID="NotificationMethod" runat="server" /></div>
    <div><asp:Label ID="AgentGroupListLabel" runat="server" Text="Agent Group List" /></div>
    <div><asp:DropDownList ID="AgentGroupList" runat="server" /></div>
    <div><asp:Label ID="AgentPermissionsLabel" runat="server" Text="Agent Permissions" /></div>
    <div><asp:DropDownList ID="AgentPermissions" runat="server" /></div>
    <div><asp:Label ID="AssignmentCountLabel" runat="server" Text="Assignment Count" /></div>
    <div><asp:TextBox ID="AssignmentCount" runat="server" /></div>
    <div><asp:Button ID="Groups" runat="server" Text="Groups" /></div>
    <div><asp:Button ID="Categorizations" runat="server" Text="Categorizations" /></div>
    <div><asp:Button ID="GroupAssignments" runat="server" Text="GroupAssignments" /></div>
    <div><asp:Button ID="AgentAssignments" runat="server" Text="AgentAssignments" /></div>
    <div><asp:Button ID="Notifications" runat="server" Text="Notifications" /></div>
    <div><asp:Button ID="Escalations" runat="server" Text="Escalations" /></div>
    <div><span class="cap">AgentEmail</span> <asp:TextBox ID="AgentEmail" runat="server" /></div>
    <div><asp:Button ID="ClearAgentInfo" runat="server" Text="ClearAgentInfo" /></div>
    <div><asp:Button ID="SaveAgent" runat="server" Text="SaveAgent" /></div>
    <div><asp:Button ID="DeleteAgent" runat="server" Text="DeleteAgent" /></div>
    <div><asp:TextBox ID="dbid" runat="server" /></div>
    <div><asp:Label ID="OriginalLoginIDLabel" runat="server" Text="Original Login ID" /></div>
    <div><asp:TextBox ID="OriginalLoginID" runat="server" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:Label ID="DBIDLabel" runat="server" Text="DBID" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="StartNewIncident" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="ChangeSettings" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:Button ID="Auditing" runat="server" Text="Auditing" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="20" DataKeyField="AgentID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><span class="cap">Expiry</span> <asp:TextBox ID="Expiry" runat="server" /></div>
    <div><asp:Label ID="Label" runat="server" /></div>
    <div><asp:Button ID="PrintAgentInfo" runat="server" Text="PrintAgentInfo" /></div>
    <div><CR:CrystalReportViewer ID="CrystalReportViewer1" runat="server" /></div>
    <div><asp:Label ID="Label3" runat="server" /></div>
    <div><span class="cap">TempPassword</span> <asp:TextBox ID="TempPassword" runat="server" /></div>
    <div><asp:Label ID="Label4" runat="server" /></div>
    <div><asp:LinkButton ID="AdministratorConsole" runat="server" Text="AdministratorConsole" /></div>
    <div><asp:Label ID="CorporateEmailLabel" runat="server" Text="Corporate Email" /></div>
    <div><asp:TextBox ID="CorporateEmail" runat="server" /></div>
    <div><asp:Label ID="ACDLabel" runat="server" Text="ACD" /></div>
    <div><asp:TextBox ID="ACD" runat="server" /></div>
    <div><asp:Label ID="PagerNumberLabel" runat="server" Text="Pager Number" /></div>
    <div><asp:TextBox ID="PagerNumber" runat="server" /></div>
    <div><asp:Label ID="CostCenterLabel" runat="server" Text="Cost Center" /></div>
    <div><asp:DropDownList ID="CostCenter" runat="server" /></div>
    <div><asp:Label ID="FaxNumberLabel" runat="server" Text="Fax Number" /></div>
    <div><asp:TextBox ID="FaxNumber" runat="server" /></div>
    <div><asp:Label ID="MobileNumberLabel" runat="server" Text="Mobile Number" /></div>
    <div><asp:TextBox ID="MobileNumber" runat="server" /></div>
    <div><asp:Label ID="MailStationLabel" runat="server" Text="Mail Station" /></div>
    <div><asp:TextBox ID="MailStation" runat="server" /></div>
    <div><asp:Label ID="AssignmentAvailabilityLabel" runat="server" Text="Assignment Availability" /></div>
    <div><asp:DropDownList ID="AssignmentAvailability" runat="server" /></div>
    <div><asp:Label ID="VIPLabel" runat="server" Text="VIP" /></div>
    <div><asp:DropDownList ID="VIP" runat="server" /></div>
    <div><asp:Label ID="ProfileStatusLabel" runat="server" Text="Profile Status" /></div>
    <div><asp:DropDownList ID="ProfileStatus" runat="server" /></div>
    <div><asp:Label ID="WebAccessLabel" runat="server" Text="Web Access" /></div>
    <div><asp:TextBox ID="WebAccess" runat="server" /></div>
    <div><asp:Label ID="CorporateIDLabel" runat="server" Text="Corporate ID" /></div>
    <div><asp:TextBox ID="CorporateID" runat="server" /></div>
    <div><asp:Label ID="NickNameLabel" runat="server" Text="Nick Name" /></div>
    <div><asp:TextBox ID="NickName" runat="server" /></div>
    <div><asp:Label ID="JobTitleLabel" runat="server" Text="Job Title" /></div>
    <div><asp:TextBox ID="JobTitle" runat="server" /></div>
    <div><asp:Label ID="LastNameLabel" runat="server" Text="Last Name" /></div>
    <div><asp:TextBox ID="LastName" runat="server" /></div>
    <div><asp:Label ID="MiddleNameLabel" runat="server" Text="Middle Name" /></div>
    <div><asp:TextBox ID="MiddleName" runat="server" /></div>
    <div><asp:Label ID="FirstNameLabel" runat="server" Text="First Name" /></div>
    <div><asp:TextBox ID="FirstName" runat="server" /></div>
    <div><asp:Label ID="HumanResourceManagerLabel" runat="server" Text="Human Resource Manager" /></div>
    <div><asp:DropDownList ID="HumanResourceManager" runat="server" /></div>
    <div><asp:Label ID="BackupAgentLabel" runat="server" Text="Backup Agent" /></div>
    <div><span class="cap">BackupAgentID</span> <asp:DropDownList ID="BackupAgentID" runat="server" /></div>
    <div><asp:Label ID="DefaultLanguageLabel" runat="server" Text="Default Language" /></div>
    <div><asp:DropDownList ID="DefaultLanguage" runat="server" /></div>
    <div><asp:Label ID="DefaultConsoleLabel" runat="server" Text="Default Console" /></div>
    <div><asp:DropDownList ID="DefaultConsole" runat="server" /></div>
    <div><asp:Label ID="CountryLabel" runat="server" Text="Country" /></div>
    <div><asp:DropDownList ID="Country" runat="server" /></div>
    <div><asp:Label ID="DefaultGroupLabel" runat="server" Text="Default Group" /></div>
    <div><asp:DropDownList ID="DefaultGroup" runat="server" /></div>
    <div><asp:Label ID="StartDateLabel" runat="server" Text="Start Date" /></div>
    <div><asp:TextBox ID="StartDate" runat="server" /></div>
    <div><asp:Label ID="WorkstationLabel" runat="server" Text="Workstation" /></div>
    <div><asp:TextBox ID="Workstation" runat="server" /></div>
    <div><asp:Label ID="StateLabel" runat="server" Text="State" /></div>
    <div><asp:DropDownList ID="State" runat="server" /></div>
    <div><asp:Label ID="ZipLabel" runat="server" Text="Zip" /></div>
    <div><asp:TextBox ID="Zip" runat="server" /></div>
    <div><asp:Label ID="CityLabel" runat="server" Text="City" /></div>
    <div><asp:TextBox ID="City" runat="server" /></div>
    <div><asp:Label ID="AddressLabel" runat="server" Text="Address" /></div>
    <div><asp:TextBox ID="Address" runat="server" /></div>
    <div><asp:Label ID="TitleLabel" runat="server" Text="Title" /></div>
    <div><asp:TextBox ID="Title" runat="server" /></div>
    <div><asp:Label ID="SLALabel" runat="server" Text="SLA" /></div>
    <div><asp:DropDownList ID="SLA" runat="server" /></div>
    <div><asp:Label ID="DepartmentLabel" runat="server" Text="Department" /></div>
    <div><asp:DropDownList ID="Department" runat="server" /></div>
    <div><asp:Label ID="OrganizationLabel" runat="server" Text="Organization" /></div>
    <div><asp:DropDownList ID="Organization" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="SiteLabel" runat="server" Text="Site" /></div>
    <div><span class="cap">SiteDropDown</span> <asp:DropDownList ID="SiteDropDown" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="BusinessUnitLabel" runat="server" Text="Business Unit" /></div>
    <div><asp:DropDownList ID="BusinessUnit" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="CompanyLabel" runat="server" Text="Company" /></div>
    <div><asp:DropDownList ID="Company" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="CreateDateLabel" runat="server" Text="Create Date" /></div>
    <div><asp:TextBox ID="CreateDate" runat="server" /></div>
    <div><asp:Label ID="SubmitterLabel" runat="server" Text="Submitter" /></div>
    <div><asp:TextBox ID="Submitter" runat="server" /></div>
    <div><asp:Label ID="LastModifiedByLabel" runat="server" Text="Last Modified By" /></div>
    <div><asp:Label ID="LastModifiedDateLabel" runat="server" Text="Last Modified Date" /></div>
    <div><asp:TextBox ID="LastModifiedBy" runat="server" /></div>
    <div><asp:TextBox ID="LastModifiedDate" runat="server" /></div>
    <div><asp:Label ID="Label5" runat="server" /></div>
    <div><asp:Label ID="LocationInformationLabel" runat="server" Text="Location Information" /></div>
    <div><asp:Label ID="Label8" runat="server" /></div>
    <div><asp:Label ID="ContactInformationLabel" runat="server" Text="Contact Information" /></div>
    <div><asp:DropDownList ID="Manager" runat="server" /></div>
    <div><asp:Label ID="EmployeeNumberLabel" runat="server" Text="Employee Number" /></div>
    <div><asp:TextBox ID="EmployeeNumber" runat="server" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
    <div><asp:Button ID="Search" runat="server" Text="Search" /></div>
    <div><asp:Button ID="Agent" runat="server" Text="Agent" /></div>
  </form>
</body>
</html>
