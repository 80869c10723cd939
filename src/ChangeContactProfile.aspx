<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.ChangeContactProfile" %>
<html>
<head>
  <title>ChangeContactProfile</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="ChangeSettingsLabel" runat="server" Text="Change Contact Profile" /></div>
    <div><asp:Button ID="SaveSettings" runat="server" Text="Save Profile" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="Start New Incident" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="My Open Incidents" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="Priority 1 Incidents" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="GoBack" runat="server" Text="Go Back" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Label ID="CompanyLabel" runat="server" Text="Company" /> <asp:DropDownList ID="CompanyDropDown" runat="server" /></div>
    <div><asp:Label ID="AddressLabel" runat="server" Text="Address" /> <asp:TextBox ID="Address" runat="server" /></div>
    <div><asp:Label ID="LastNameLabel" runat="server" Text="Last Name" /> <asp:TextBox ID="LastName" runat="server" /></div>
    <div><asp:Label ID="FirstNameLabel" runat="server" Text="First Name" /> <asp:TextBox ID="FirstName" runat="server" /></div>
    <div><asp:Label ID="ContactIDLabel" runat="server" Text="Login ID" /> <asp:TextBox ID="ContactID" runat="server" /></div>
    <div><asp:Label ID="CountryLabel" runat="server" Text="Country" /> <asp:TextBox ID="Country" runat="server" /></div>
    <div><asp:Label ID="StateProvLabel" runat="server" Text="State" /> <asp:DropDownList ID="State" runat="server" /></div>
    <div><asp:Label ID="CityLabel" runat="server" Text="City" /> <asp:TextBox ID="City" runat="server" /></div>
    <div><asp:Label ID="FaxLabel" runat="server" Text="Fax" /> <asp:TextBox ID="Fax" runat="server" /></div>
    <div><asp:Label ID="ZipLabel" runat="server" Text="Zip" /> <asp:TextBox ID="ZIP" runat="server" /></div>
    <div><asp:Label ID="Workstationlabel" runat="server" Text="Workstation" /> <asp:TextBox ID="Workstation" runat="server" /></div>
    <div><asp:Label ID="PagerLabel" runat="server" Text="Pager" /> <asp:TextBox ID="Pager" runat="server" /></div>
    <div><asp:Label ID="Label4" runat="server" Text="Email" /> <asp:TextBox ID="Email" runat="server" /></div>
    <div><asp:Label ID="TitleLabel" runat="server" Text="Title" /> <asp:TextBox ID="Title" runat="server" /></div>
    <div><asp:Label ID="RoleLabel" runat="server" Text="Role" /> <asp:TextBox ID="Role" runat="server" /></div>
    <div><asp:Label ID="Label6" runat="server" Text="Language" /></div>
    <div><span class="cap">SLA</span> <asp:DropDownList ID="SLA" runat="server" /></div>
    <div><span class="cap">Notes</span> <asp:TextBox ID="Notes" runat="server" /></div>
    <div><asp:Label ID="Noteslabel" runat="server" /></div>
    <div><asp:Label ID="Label5" runat="server" Text="Password" /> <asp:TextBox ID="Password" runat="server" /></div>
    <div><asp:Label ID="Label3" runat="server" Text="Phone" /> <asp:TextBox ID="Phone" runat="server" /></div>
    <div><span class="cap">DBID</span> <asp:TextBox ID="DBID" runat="server" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
  </form>
</body>
</html>
