<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.Agents" %>
<%@ Register TagPrefix="CR" Namespace="CrystalDecisions.Web" Assembly="Biz" %>
<html>
<head>
  <title>Biz - Agents</title>
  <style type="text/css">
    body { font-family: Verdana, Arial, sans-serif; font-size: 10pt; }
    h3 { font-size: 11pt; margin: 12px 0 4px 0; }
    div { margin: 2px 0; }
    .cap { display: inline-block; min-width: 12em; font-size: smaller; color: #555; }
    div > span:first-child { display: inline-block; min-width: 14em; }
    .bar { background: #4a6b8a; color: #fff; padding: 3px 6px; }
  </style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="Label2" runat="server" Text="Agents" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" />
      <asp:LinkButton ID="AdministratorConsole" runat="server" Text="Administrator Console" />
      <asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" />
      <asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" />
      <asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="Start New Incident" />
      <asp:LinkButton ID="LinkButton2" runat="server" Text="My Open Incidents" />
      <asp:LinkButton ID="LinkButton1" runat="server" Text="Priority 1 Incidents" />
      <asp:LinkButton ID="About" runat="server" Text="About" />
      <asp:LinkButton ID="SiteFeedback" runat="server" Text="Site Feedback" />
      <asp:LinkButton ID="FrequentlyAsked" runat="server" Text="Frequently Asked Questions" /></div>
    <div><asp:Button ID="Agent" runat="server" Text="Agents" Enabled="False" />
      <asp:Button ID="Groups" runat="server" Text="Groups" />
      <asp:Button ID="GroupAssignments" runat="server" Text="Group Assignments" />
      <asp:Button ID="AgentAssignments" runat="server" Text="Agent Assignments" />
      <asp:Button ID="Notifications" runat="server" Text="Notifications" />
      <asp:Button ID="Escalations" runat="server" Text="Escalations" />
      <asp:Button ID="Auditing" runat="server" Text="Auditing" />
      <asp:Button ID="Categorizations" runat="server" Text="Categorizations" /></div>
    <h3>Agent</h3>
    <div><asp:Label ID="LoginIDLabel" runat="server" Text="Login ID" />
      <asp:TextBox ID="LoginID" runat="server" /></div>
    <div><asp:Label ID="OriginalLoginIDLabel" runat="server" Text="Original Login ID" />
      <asp:TextBox ID="OriginalLoginID" runat="server" /></div>
    <div><asp:Label ID="DBIDLabel" runat="server" Text="DBID" />
      <asp:TextBox ID="dbid" runat="server" /></div>
    <div><asp:Label ID="AgentNameLabel" runat="server" Text="Agent Name" />
      <asp:TextBox ID="AgentName" runat="server" /></div>
    <div><asp:Label ID="FirstNameLabel" runat="server" Text="First Name" />
      <asp:TextBox ID="FirstName" runat="server" /></div>
    <div><asp:Label ID="MiddleNameLabel" runat="server" Text="Middle Name" />
      <asp:TextBox ID="MiddleName" runat="server" /></div>
    <div><asp:Label ID="LastNameLabel" runat="server" Text="Last Name" />
      <asp:TextBox ID="LastName" runat="server" /></div>
    <div><asp:Label ID="NickNameLabel" runat="server" Text="Nick Name" />
      <asp:TextBox ID="NickName" runat="server" /></div>
    <div><asp:Label ID="TitleLabel" runat="server" Text="Title" />
      <asp:TextBox ID="Title" runat="server" /></div>
    <div><asp:Label ID="JobTitleLabel" runat="server" Text="Job Title" />
      <asp:TextBox ID="JobTitle" runat="server" /></div>
    <div><asp:Label ID="EmployeeNumberLabel" runat="server" Text="Employee Number" />
      <asp:TextBox ID="EmployeeNumber" runat="server" /></div>
    <div><asp:Label ID="CorporateIDLabel" runat="server" Text="Corporate ID" />
      <asp:TextBox ID="CorporateID" runat="server" /></div>
    <div><asp:Label ID="PasswordLabel" runat="server" Text="Password" />
      <asp:TextBox ID="Password" runat="server" TextMode="Password" /></div>
    <div><asp:Label ID="Label3" runat="server" />
      <asp:TextBox ID="TempPassword" runat="server" Visible="False" /></div>
    <div><asp:Label ID="Label" runat="server" Text="Expiry" />
      <asp:TextBox ID="Expiry" runat="server" /></div>
    <div><asp:Label ID="ProfileStatusLabel" runat="server" Text="Profile Status" />
      <asp:DropDownList ID="ProfileStatus" runat="server" /></div>
    <div><asp:Label ID="WebAccessLabel" runat="server" Text="Web Access" />
      <asp:TextBox ID="WebAccess" runat="server" /></div>
    <div><asp:Label ID="ContactInformationLabel" runat="server" Text="Contact Information" /></div>
    <div><asp:Label ID="EmailLabel" runat="server" Text="Email" />
      <asp:TextBox ID="AgentEmail" runat="server" /></div>
    <div><asp:Label ID="CorporateEmailLabel" runat="server" Text="Corporate Email" />
      <asp:TextBox ID="CorporateEmail" runat="server" /></div>
    <div><asp:Label ID="PhoneLabel" runat="server" Text="Phone" />
      <asp:TextBox ID="Phone" runat="server" /></div>
    <div><asp:Label ID="MobileNumberLabel" runat="server" Text="Mobile Number" />
      <asp:TextBox ID="MobileNumber" runat="server" /></div>
    <div><asp:Label ID="PagerNumberLabel" runat="server" Text="Pager Number" />
      <asp:TextBox ID="PagerNumber" runat="server" /></div>
    <div><asp:Label ID="FaxNumberLabel" runat="server" Text="Fax Number" />
      <asp:TextBox ID="FaxNumber" runat="server" /></div>
    <div><asp:Label ID="ACDLabel" runat="server" Text="ACD" />
      <asp:TextBox ID="ACD" runat="server" /></div>
    <div><asp:Label ID="NotificationMethodLabel" runat="server" Text="Notification Method" />
      <asp:DropDownList ID="NotificationMethod" runat="server" /></div>
    <div><asp:Label ID="LocationInformationLabel" runat="server" Text="Location Information" /></div>
    <div><asp:Label ID="AddressLabel" runat="server" Text="Address" />
      <asp:TextBox ID="Address" runat="server" /></div>
    <div><asp:Label ID="CityLabel" runat="server" Text="City" />
      <asp:TextBox ID="City" runat="server" /></div>
    <div><asp:Label ID="StateLabel" runat="server" Text="State" />
      <asp:DropDownList ID="State" runat="server" /></div>
    <div><asp:Label ID="ZipLabel" runat="server" Text="Zip" />
      <asp:TextBox ID="Zip" runat="server" /></div>
    <div><asp:Label ID="CountryLabel" runat="server" Text="Country" />
      <asp:DropDownList ID="Country" runat="server" /></div>
    <div><asp:Label ID="LocationLabel" runat="server" Text="Location" />
      <asp:TextBox ID="Location" runat="server" /></div>
    <div><asp:Label ID="MailStationLabel" runat="server" Text="Mail Station" />
      <asp:TextBox ID="MailStation" runat="server" /></div>
    <div><asp:Label ID="WorkstationLabel" runat="server" Text="Workstation" />
      <asp:TextBox ID="Workstation" runat="server" /></div>
    <div><asp:Label ID="CompanyLabel" runat="server" Text="Company" />
      <asp:DropDownList ID="Company" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="BusinessUnitLabel" runat="server" Text="Business Unit" />
      <asp:DropDownList ID="BusinessUnit" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="SiteLabel" runat="server" Text="Site" />
      <asp:DropDownList ID="SiteDropDown" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="OrganizationLabel" runat="server" Text="Organization" />
      <asp:DropDownList ID="Organization" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="DepartmentLabel" runat="server" Text="Department" />
      <asp:DropDownList ID="Department" runat="server" /></div>
    <div><asp:Label ID="CostCenterLabel" runat="server" Text="Cost Center" />
      <asp:DropDownList ID="CostCenter" runat="server" /></div>
    <div><asp:Label ID="Label5" runat="server" /></div>
    <div><asp:Label ID="ManagerLabel" runat="server" Text="Manager" />
      <asp:DropDownList ID="Manager" runat="server" /></div>
    <div><asp:Label ID="HumanResourceManagerLabel" runat="server" Text="Human Resource Manager" />
      <asp:DropDownList ID="HumanResourceManager" runat="server" /></div>
    <div><asp:Label ID="BackupAgentLabel" runat="server" Text="Backup Agent" />
      <asp:DropDownList ID="BackupAgentID" runat="server" /></div>
    <div><asp:Label ID="AvailabilityLabel" runat="server" Text="Availability" />
      <asp:DropDownList ID="Availability" runat="server" /></div>
    <div><asp:Label ID="AssignmentAvailabilityLabel" runat="server" Text="Assignment Availability" />
      <asp:DropDownList ID="AssignmentAvailability" runat="server" /></div>
    <div><asp:Label ID="AssignmentCountLabel" runat="server" Text="Assignment Count" />
      <asp:TextBox ID="AssignmentCount" runat="server" /></div>
    <div><asp:Label ID="VIPLabel" runat="server" Text="VIP" />
      <asp:DropDownList ID="VIP" runat="server" /></div>
    <div><asp:Label ID="SLALabel" runat="server" Text="SLA" />
      <asp:DropDownList ID="SLA" runat="server" /></div>
    <div><asp:Label ID="DefaultGroupLabel" runat="server" Text="Default Group" />
      <asp:DropDownList ID="DefaultGroup" runat="server" /></div>
    <div><asp:Label ID="DefaultConsoleLabel" runat="server" Text="Default Console" />
      <asp:DropDownList ID="DefaultConsole" runat="server">
        <asp:ListItem Value=""></asp:ListItem>
        <asp:ListItem>AgentConsole.aspx</asp:ListItem>
        <asp:ListItem>Console.aspx</asp:ListItem>
        <asp:ListItem>AlternateManagementConsole.aspx</asp:ListItem>
      </asp:DropDownList></div>
    <div><asp:Label ID="DefaultLanguageLabel" runat="server" Text="Default Language" />
      <asp:DropDownList ID="DefaultLanguage" runat="server" /></div>
    <div><asp:Label ID="StartDateLabel" runat="server" Text="Start Date" />
      <asp:TextBox ID="StartDate" runat="server" ToolTip="M/d/yyyy" /></div>
    <div><asp:Label ID="AgentGroupListLabel" runat="server" Text="Agent Group List" />
      <asp:DropDownList ID="AgentGroupList" runat="server" /></div>
    <div><asp:Label ID="AgentPermissionsLabel" runat="server" Text="Agent Permissions" />
      <asp:DropDownList ID="AgentPermissions" runat="server" /></div>
    <div><asp:Label ID="Label8" runat="server" /></div>
    <div><asp:Label ID="CreateDateLabel" runat="server" Text="Create Date" />
      <asp:TextBox ID="CreateDate" runat="server" /></div>
    <div><asp:Label ID="SubmitterLabel" runat="server" Text="Submitter" />
      <asp:TextBox ID="Submitter" runat="server" /></div>
    <div><asp:Label ID="LastModifiedByLabel" runat="server" Text="Last Modified By" />
      <asp:TextBox ID="LastModifiedBy" runat="server" /></div>
    <div><asp:Label ID="LastModifiedDateLabel" runat="server" Text="Last Modified Date" />
      <asp:TextBox ID="LastModifiedDate" runat="server" /></div>
    <div><asp:Label ID="Label4" runat="server" /></div>
    <div><asp:Button ID="Search" runat="server" Text="Search" />
      <asp:Button ID="SaveAgent" runat="server" Text="Save Agent" />
      <asp:Button ID="ClearAgentInfo" runat="server" Text="Clear" />
      <asp:Button ID="DeleteAgent" runat="server" Text="Delete Agent" Enabled="False" />
      <asp:Button ID="Yes" runat="server" Text="Yes" Enabled="False" />
      <asp:Button ID="No" runat="server" Text="No" Enabled="False" />
      <asp:Button ID="PrintAgentInfo" runat="server" Text="Print Agent Info" Enabled="False" /></div>
    <div class="bar">
      <asp:Label ID="NumFoundLabel" runat="server" />
      <asp:Label ID="PageLabel1" runat="server" />
    </div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="False" AutoGenerateColumns="False" PageSize="20" DataKeyField="AgentID" OnItemCommand="DataGrid1_Click" CellPadding="3" Width="100%"></asp:DataGrid></div>
    <div><CR:CrystalReportViewer ID="CrystalReportViewer1" runat="server" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
  </form>
</body>
</html>
