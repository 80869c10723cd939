<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.LDAPContact" %>
<html>
<head>
  <title>LDAPContact</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="ContactIDLabel" runat="server" Text="Contact ID" /> <asp:TextBox ID="ContactID" runat="server" /></div>
    <div><asp:Label ID="FirstNameLabel" runat="server" Text="First Name" /> <asp:TextBox ID="FirstName" runat="server" /></div>
    <div><span class="cap">Last Name</span> <asp:TextBox ID="LastName" runat="server" /></div>
    <div><asp:Label ID="AddressLabel" runat="server" Text="Address" /> <asp:TextBox ID="Address" runat="server" /></div>
    <div><asp:Label ID="CityLabel" runat="server" Text="City" /> <asp:TextBox ID="City" runat="server" /></div>
    <div><span class="cap">State</span> <asp:DropDownList ID="State" runat="server" /></div>
    <div><asp:Label ID="CountryLabel" runat="server" Text="Country" /> <asp:TextBox ID="Country" runat="server" /></div>
    <div><asp:Label ID="ZipLabel" runat="server" Text="Zip" /> <asp:TextBox ID="ZIP" runat="server" /></div>
    <div><asp:Label ID="PhoneLabel" runat="server" Text="Phone" /> <asp:TextBox ID="Phone" runat="server" /></div>
    <div><asp:Label ID="FaxLabel" runat="server" Text="Fax" /> <asp:TextBox ID="Fax" runat="server" /></div>
    <div><asp:Label ID="EMailLabel" runat="server" Text="E Mail" /> <asp:TextBox ID="Email" runat="server" /></div>
    <div><asp:Label ID="PagerLabel" runat="server" Text="Pager" /> <asp:TextBox ID="Pager" runat="server" /></div>
    <div><span class="cap">Workstation</span> <asp:TextBox ID="Workstation" runat="server" /></div>
    <div><asp:Label ID="PasswordLabel" runat="server" Text="Password" /> <asp:TextBox ID="Password" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Role</span> <asp:TextBox ID="Role" runat="server" /></div>
    <div><asp:Label ID="TitleLabel" runat="server" Text="Title" /> <asp:TextBox ID="Title" runat="server" /></div>
    <div><span class="cap">SLA</span> <asp:DropDownList ID="SLA" runat="server" /></div>
    <div><asp:Button ID="SaveContactButton" runat="server" Text="SaveContactButton" /></div>
    <div><asp:Button ID="DeleteContactButton" runat="server" Text="DeleteContactButton" /></div>
    <div><asp:Button ID="SearchContactButton" runat="server" Text="SearchContactButton" /></div>
    <div><asp:Button ID="ClearContactButton" runat="server" Text="ClearContactButton" /></div>
    <div><span class="cap">Notes</span> <asp:TextBox ID="Notes" runat="server" /></div>
    <div><asp:Label ID="Noteslabel" runat="server" /></div>
    <div><asp:Label ID="DBIDLabel" runat="server" Text="DBID" /> <asp:TextBox ID="DBID" runat="server" /></div>
    <div><span class="cap">Company</span> <asp:DropDownList ID="CompanyDropDown" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="LastNameLabe" runat="server" /></div>
    <div><asp:Label ID="StateProvLabel" runat="server" Text="State Prov" /></div>
    <div><asp:Label ID="Workstationlabel" runat="server" /></div>
    <div><asp:Label ID="RoleLbel" runat="server" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="20" DataKeyField="cn" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
    <div><asp:Panel ID="Panel2" runat="server"></asp:Panel></div>
    <div><asp:LinkButton ID="LinkButton3" runat="server" Text="LinkButton3" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="ChangeSettings" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:Button ID="SelectContact" runat="server" Text="SelectContact" /></div>
    <div><asp:LinkButton ID="GoBack" runat="server" Text="GoBack" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:Button ID="CompanyLookup" runat="server" Text="CompanyLookup" /></div>
    <div><asp:Label ID="DepartmentLabel" runat="server" Text="Department" /> <asp:TextBox ID="Department" runat="server" /></div>
    <div><asp:Label ID="OfficeLabel" runat="server" Text="Office" /> <asp:TextBox ID="Office" runat="server" /></div>
    <div><asp:Label ID="TraderIDLabel" runat="server" Text="Trader ID" /> <asp:TextBox ID="TraderID" runat="server" /></div>
    <div><asp:Label ID="AliasLabel" runat="server" Text="Alias" /></div>
    <div><span class="cap">Aliasfield</span> <asp:TextBox ID="Aliasfield" runat="server" /></div>
    <div><asp:Label ID="MachineLabel" runat="server" Text="Machine" /> <asp:DropDownList ID="Machine" runat="server" /></div>
    <div><asp:Label ID="CompanyLabel" runat="server" Text="Company" /> <asp:TextBox ID="Company" runat="server" /></div>
    <div><span class="cap">Data Sources</span> <asp:DropDownList ID="DataSources" runat="server" /></div>
    <div><asp:Label ID="Label3" runat="server" /></div>
    <div><asp:Button ID="SaveAgent" runat="server" Text="SaveAgent" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:Button ID="SelectContactForChange" runat="server" Text="SelectContactForChange" /></div>
    <div><asp:Button ID="SelectContactForTask" runat="server" Text="SelectContactForTask" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
  </form>
</body>
</html>
