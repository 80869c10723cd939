<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.ChangeContactProfile" %>
<html>
<head>
  <title>ChangeContactProfile</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="ChangeSettingsLabel" runat="server" /></div>
    <div><asp:Button ID="SaveSettings" runat="server" Text="SaveSettings" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="StartNewIncident" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="GoBack" runat="server" Text="GoBack" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:Label ID="CompanyLabel" runat="server" /></div>
    <div><span class="cap">CompanyDropDown</span> <asp:DropDownList ID="CompanyDropDown" runat="server" /></div>
    <div><asp:TextBox ID="Address" runat="server" /></div>
    <div><asp:Label ID="AddressLabel" runat="server" /></div>
    <div><asp:TextBox ID="LastName" runat="server" /></div>
    <div><asp:TextBox ID="FirstName" runat="server" /></div>
    <div><asp:Label ID="FirstNameLabel" runat="server" /></div>
    <div><asp:Label ID="ContactIDLabel" runat="server" /></div>
    <div><asp:TextBox ID="ContactID" runat="server" /></div>
    <div><asp:TextBox ID="Country" runat="server" /></div>
    <div><asp:Label ID="CountryLabel" runat="server" /></div>
    <div><asp:Label ID="StateProvLabel" runat="server" /></div>
    <div><span class="cap">State</span> <asp:DropDownList ID="State" runat="server" /></div>
    <div><asp:Label ID="CityLabel" runat="server" /></div>
    <div><asp:TextBox ID="City" runat="server" /></div>
    <div><asp:Label ID="FaxLabel" runat="server" /></div>
    <div><asp:TextBox ID="Fax" runat="server" /></div>
    <div><asp:Label ID="Label3" runat="server" /></div>
    <div><asp:Label ID="ZipLabel" runat="server" /></div>
    <div><asp:TextBox ID="ZIP" runat="server" /></div>
    <div><asp:Label ID="Workstationlabel" runat="server" /></div>
    <div><asp:TextBox ID="Workstation" runat="server" /></div>
    <div><asp:Label ID="Label4" runat="server" /></div>
    <div><asp:Label ID="PagerLabel" runat="server" /></div>
    <div><asp:TextBox ID="Pager" runat="server" /></div>
    <div><span class="cap">Email</span> <asp:TextBox ID="Email" runat="server" /></div>
    <div><asp:Label ID="TitleLabel" runat="server" /></div>
    <div><asp:TextBox ID="Title" runat="server" /></div>
    <div><asp:TextBox ID="Role" runat="server" /></div>
    <div><asp:Label ID="Label5" runat="server" /></div>
    <div><asp:Label ID="Label6" runat="server" /></div>
    <div><span class="cap">SLA</span> <asp:DropDownList ID="SLA" runat="server" /></div>
    <div><asp:TextBox ID="Notes" runat="server" /></div>
    <div><asp:Label ID="Noteslabel" runat="server" /></div>
    <div><span class="cap">Password</span> <asp:TextBox ID="Password" runat="server" /></div>
    <div><span class="cap">Phone</span> <asp:TextBox ID="Phone" runat="server" /></div>
    <div><span class="cap">DBID</span> <asp:TextBox ID="DBID" runat="server" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:Label ID="LastNameLabel" runat="server" /></div>
    <div><asp:Label ID="RoleLabel" runat="server" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
  </form>
</body>
</html>
