<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.sla" %>
<html>
<head>
  <title>SLA</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><span class="cap">dbid</span> <asp:TextBox ID="dbid" runat="server" /></div>
    <div><asp:Label ID="EnabledLabel" runat="server" /></div>
    <div><asp:RadioButtonList ID="Enabled" runat="server" RepeatDirection="Horizontal"><asp:ListItem Value="TRUE" Selected="True">Enabled</asp:ListItem><asp:ListItem Value="FALSE">Disabled</asp:ListItem></asp:RadioButtonList></div>
    <div><asp:Label ID="SLAInformationLabel" runat="server" /></div>
    <div><asp:Label ID="CallDurationLabel" runat="server" /></div>
    <div><asp:Label ID="HolidaysLabel" runat="server" /></div>
    <div><asp:Label ID="NameLabel" runat="server" /></div>
    <div><asp:TextBox ID="Name" runat="server" /></div>
    <div><asp:Label ID="StartTimeLabel" runat="server" /></div>
    <div><asp:TextBox ID="StartTime" runat="server" /></div>
    <div><asp:DropDownList ID="Holidays" runat="server" /></div>
    <div><asp:Label ID="StartCriteriaLabel" runat="server" /></div>
    <div><asp:TextBox ID="StartCriteria" runat="server" /></div>
    <div><asp:Label ID="EndTimeLabel" runat="server" /></div>
    <div><asp:TextBox ID="EndTime" runat="server" /></div>
    <div><asp:Label ID="DescriptionLabel" runat="server" /></div>
    <div><asp:Label ID="EndCriteriaLabel" runat="server" /></div>
    <div><asp:TextBox ID="EndCriteria" runat="server" /></div>
    <div><asp:Label ID="MeasurementLabel" runat="server" /></div>
    <div><asp:TextBox ID="Measurement" runat="server" /></div>
    <div><asp:Label ID="MinutesLabel" runat="server" /></div>
    <div><asp:Label ID="ModuleLabel" runat="server" /></div>
    <div><span class="cap">EAModule</span> <asp:DropDownList ID="EAModule" runat="server" /></div>
    <div><asp:TextBox ID="Description" runat="server" /></div>
    <div><asp:Button ID="AddHoliday" runat="server" Text="Add Holiday" /></div>
    <div><asp:Button ID="DeleteHoliday" runat="server" Text="Delete Holiday" /></div>
    <div><asp:Button ID="ClearSLAInfo" runat="server" Text="Clear" /></div>
    <div><asp:Button ID="SaveSLA" runat="server" Text="Save" /></div>
    <div><asp:Button ID="DeleteSLA" runat="server" Text="Delete" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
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
    <div><asp:LinkButton ID="SLAConsole" runat="server" Text="SLAConsole" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
    <div><asp:Label ID="HolidayLabel" runat="server" Text="Holiday" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:TextBox ID="Holiday" runat="server" /></div>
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
    <div><asp:Button ID="SLAButton" runat="server" Text="SLAButton" /></div>
    <div><span class="cap">Monday</span> <asp:CheckBox ID="Monday" runat="server" /></div>
    <div><span class="cap">Tuesday</span> <asp:CheckBox ID="Tuesday" runat="server" /></div>
    <div><span class="cap">Wednesday</span> <asp:CheckBox ID="Wednesday" runat="server" /></div>
    <div><span class="cap">Thursday</span> <asp:CheckBox ID="Thursday" runat="server" /></div>
    <div><span class="cap">Friday</span> <asp:CheckBox ID="Friday" runat="server" /></div>
    <div><span class="cap">Saturday</span> <asp:CheckBox ID="Saturday" runat="server" /></div>
    <div><span class="cap">Sunday</span> <asp:CheckBox ID="Sunday" runat="server" /></div>
    <div><asp:Button ID="CompanyLookUp" runat="server" Text="CompanyLookUp" /></div>
    <div><asp:Label ID="Label12" runat="server" /></div>
    <div><asp:Label ID="Label11" runat="server" /></div>
    <div><asp:Button ID="SiteLookUp" runat="server" Text="SiteLookUp" /></div>
    <div><asp:Button ID="OrganizationLookUp" runat="server" Text="OrganizationLookUp" /></div>
    <div><asp:Label ID="Label10" runat="server" /></div>
    <div><asp:Label ID="Label9" runat="server" /></div>
    <div><asp:Button ID="DepartmentLookUp" runat="server" Text="DepartmentLookUp" /></div>
    <div><asp:Button ID="ContactLookUp" runat="server" Text="ContactLookUp" /></div>
    <div><asp:Label ID="Label8" runat="server" /></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
    <div><asp:Label ID="Label3" runat="server" /></div>
    <div><asp:Label ID="Label4" runat="server" /></div>
    <div><asp:Label ID="Label5" runat="server" /></div>
    <div><asp:Label ID="Label6" runat="server" /></div>
    <div><asp:Label ID="Label7" runat="server" /></div>
    <div><asp:Label ID="Label13" runat="server" /></div>
    <div><asp:Label ID="Label14" runat="server" /></div>
    <div><asp:Label ID="Label15" runat="server" /></div>
    <div><span class="cap">SLAStartDate</span> <asp:TextBox ID="SLAStartDate" runat="server" /></div>
    <div><asp:Label ID="Label16" runat="server" /></div>
    <div><span class="cap">SLAEndDate</span> <asp:TextBox ID="SLAEndDate" runat="server" /></div>
    <div><asp:Label ID="Label17" runat="server" /></div>
    <div><asp:Label ID="Label18" runat="server" /></div>
    <div><asp:Button ID="Button9" runat="server" Text="Associations" /></div>
    <div><asp:Button ID="Button10" runat="server" Text="Attachments" /></div>
    <div><span class="cap">ProviderSite</span> <asp:DropDownList ID="ProviderSite" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">ProviderCompany</span> <asp:DropDownList ID="ProviderCompany" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">ProviderBusinessUnit</span> <asp:DropDownList ID="ProviderBusinessUnit" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">ProviderContact</span> <asp:DropDownList ID="ProviderContact" runat="server" /></div>
    <div><span class="cap">ProviderDepartment</span> <asp:DropDownList ID="ProviderDepartment" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">ProviderOrganization</span> <asp:DropDownList ID="ProviderOrganization" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">ReceiverCompany</span> <asp:DropDownList ID="ReceiverCompany" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">ReceiverBusinessUnit</span> <asp:DropDownList ID="ReceiverBusinessUnit" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">ReceiverContact</span> <asp:DropDownList ID="ReceiverContact" runat="server" /></div>
    <div><span class="cap">ReceiverDepartment</span> <asp:DropDownList ID="ReceiverDepartment" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">ReceiverOrganization</span> <asp:DropDownList ID="ReceiverOrganization" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">ReceiverSite</span> <asp:DropDownList ID="ReceiverSite" runat="server" AutoPostBack="True" /></div>
  </form>
</body>
</html>
