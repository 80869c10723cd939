<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.sla" %>
<html>
<head>
  <title>SLA</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><span class="cap">dbid</span> <asp:TextBox ID="dbid" runat="server" /></div>
    <div><asp:Label ID="EnabledLabel" runat="server" Text="Enabled" /> <asp:RadioButtonList ID="Enabled" runat="server" RepeatDirection="Horizontal"><asp:ListItem Value="TRUE" Selected="True">Enabled</asp:ListItem><asp:ListItem Value="FALSE">Disabled</asp:ListItem></asp:RadioButtonList></div>
    <div><asp:Label ID="SLAInformationLabel" runat="server" Text="SLA Information" /></div>
    <div><asp:Label ID="CallDurationLabel" runat="server" Text="Call Duration Calculation Parameters:" /></div>
    <div><asp:Label ID="NameLabel" runat="server" Text="Name" /> <asp:TextBox ID="Name" runat="server" /></div>
    <div><asp:Label ID="StartTimeLabel" runat="server" Text="Start Time:" /> <asp:TextBox ID="StartTime" runat="server" /></div>
    <div><asp:Label ID="HolidaysLabel" runat="server" Text="Holidays:" /> <asp:DropDownList ID="Holidays" runat="server" /></div>
    <div><asp:Label ID="StartCriteriaLabel" runat="server" Text="Start Criteria:" /> <asp:TextBox ID="StartCriteria" runat="server" /></div>
    <div><asp:Label ID="EndTimeLabel" runat="server" Text="End Time:" /> <asp:TextBox ID="EndTime" runat="server" /></div>
    <div><asp:Label ID="EndCriteriaLabel" runat="server" Text="End Criteria:" /> <asp:TextBox ID="EndCriteria" runat="server" /></div>
    <div><asp:Label ID="MeasurementLabel" runat="server" Text="Measurement:" /> <asp:TextBox ID="Measurement" runat="server" /></div>
    <div><asp:Label ID="MinutesLabel" runat="server" Text="Minutes" /></div>
    <div><asp:Label ID="ModuleLabel" runat="server" Text="Module:" /> <asp:DropDownList ID="EAModule" runat="server" /></div>
    <div><asp:Label ID="DescriptionLabel" runat="server" Text="Description:" /> <asp:TextBox ID="Description" runat="server" /></div>
    <div><asp:Button ID="AddHoliday" runat="server" Text="Add Holiday" /></div>
    <div><asp:Button ID="DeleteHoliday" runat="server" Text="Delete Holiday" /></div>
    <div><asp:Button ID="ClearSLAInfo" runat="server" Text="Clear" /></div>
    <div><asp:Button ID="SaveSLA" runat="server" Text="Save" /></div>
    <div><asp:Button ID="DeleteSLA" runat="server" Text="Delete" /></div>
    <div><asp:Label ID="Label1" runat="server" Text="Service Level Agreements" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" DataKeyField="SLAID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="Label19" runat="server" /></div>
    <div><asp:Button ID="ProviderBusinessUnitLookup" runat="server" Text="ProviderBusinessUnitLookup" /></div>
    <div><asp:Button ID="ProviderSiteLookup" runat="server" Text="ProviderSiteLookup" /></div>
    <div><asp:Button ID="ProviderCompanyLookup" runat="server" Text="ProviderCompanyLookup" /></div>
    <div><asp:Button ID="BusinessUnitLookup" runat="server" Text="BusinessUnitLookup" /></div>
    <div><asp:Button ID="ProviderContactLookup" runat="server" Text="ProviderContactLookup" /></div>
    <div><asp:Button ID="ProviderDepartmentLookup" runat="server" Text="ProviderDepartmentLookup" /></div>
    <div><asp:Button ID="ProviderOrganizationLookup" runat="server" Text="ProviderOrganizationLookup" /></div>
    <div><asp:LinkButton ID="SLAConsole" runat="server" Text="Service Level Console" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:Label ID="HolidayLabel" runat="server" Text="Holiday" /> <asp:TextBox ID="Holiday" runat="server" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="Start New Incident" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="My Open Incidents" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="Priority 1 Incidents" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="SLAButton" runat="server" Text="Service Level Agreements" /></div>
    <div><asp:CheckBox ID="Monday" runat="server" Text="Monday" /></div>
    <div><asp:CheckBox ID="Tuesday" runat="server" Text="Tuesday" /></div>
    <div><asp:CheckBox ID="Wednesday" runat="server" Text="Wednesday" /></div>
    <div><asp:CheckBox ID="Thursday" runat="server" Text="Thursday" /></div>
    <div><asp:CheckBox ID="Friday" runat="server" Text="Friday" /></div>
    <div><asp:CheckBox ID="Saturday" runat="server" Text="Saturday" /></div>
    <div><asp:CheckBox ID="Sunday" runat="server" Text="Sunday" /></div>
    <div><asp:Button ID="CompanyLookUp" runat="server" Text="CompanyLookUp" /></div>
    <div><asp:Label ID="Label12" runat="server" Text="Company" /></div>
    <div><asp:Label ID="Label11" runat="server" Text="Site" /></div>
    <div><asp:Button ID="SiteLookUp" runat="server" Text="SiteLookUp" /></div>
    <div><asp:Button ID="OrganizationLookUp" runat="server" Text="OrganizationLookUp" /></div>
    <div><asp:Label ID="Label10" runat="server" Text="Organization" /></div>
    <div><asp:Label ID="Label9" runat="server" Text="Department" /></div>
    <div><asp:Button ID="DepartmentLookUp" runat="server" Text="DepartmentLookUp" /></div>
    <div><asp:Button ID="ContactLookUp" runat="server" Text="ContactLookUp" /></div>
    <div><asp:Label ID="Label8" runat="server" Text="Contact" /></div>
    <div><asp:Label ID="Label2" runat="server" Text="Business Unit" /></div>
    <div><asp:Label ID="Label3" runat="server" Text="Company" /></div>
    <div><asp:Label ID="Label4" runat="server" Text="Site" /></div>
    <div><asp:Label ID="Label5" runat="server" Text="Organization" /></div>
    <div><asp:Label ID="Label6" runat="server" Text="Department" /></div>
    <div><asp:Label ID="Label7" runat="server" Text="Contact" /></div>
    <div><asp:Label ID="Label13" runat="server" Text="Business Unit" /></div>
    <div><asp:Label ID="Label14" runat="server" Text="Service Provider" /></div>
    <div><asp:Label ID="Label15" runat="server" Text="Service Receiver" /></div>
    <div><asp:Label ID="Label16" runat="server" Text="Start Date" /> <asp:TextBox ID="SLAStartDate" runat="server" /></div>
    <div><asp:Label ID="Label17" runat="server" Text="End Date" /> <asp:TextBox ID="SLAEndDate" runat="server" /></div>
    <div><asp:Label ID="Label18" runat="server" Text="Duration" /></div>
    <div><asp:Button ID="Button9" runat="server" Text="SLA Associations" /></div>
    <div><asp:Button ID="Button10" runat="server" Text="SLA Attachments" /></div>
    <div><span class="cap">Provider Site</span> <asp:DropDownList ID="ProviderSite" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Provider Company</span> <asp:DropDownList ID="ProviderCompany" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Provider Business Unit</span> <asp:DropDownList ID="ProviderBusinessUnit" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Provider Contact</span> <asp:DropDownList ID="ProviderContact" runat="server" /></div>
    <div><span class="cap">Provider Department</span> <asp:DropDownList ID="ProviderDepartment" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Provider Organization</span> <asp:DropDownList ID="ProviderOrganization" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Receiver Company</span> <asp:DropDownList ID="ReceiverCompany" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Receiver Business Unit</span> <asp:DropDownList ID="ReceiverBusinessUnit" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Receiver Contact</span> <asp:DropDownList ID="ReceiverContact" runat="server" /></div>
    <div><span class="cap">Receiver Department</span> <asp:DropDownList ID="ReceiverDepartment" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Receiver Organization</span> <asp:DropDownList ID="ReceiverOrganization" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Receiver Site</span> <asp:DropDownList ID="ReceiverSite" runat="server" AutoPostBack="True" /></div>
  </form>
</body>
</html>
