<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.ComingSoon" %>
<html>
<head>
  <title>ComingSoon</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:Button ID="HelpDesk" runat="server" Text="HelpDesk" /></div>
    <div><asp:Button ID="Assets" runat="server" Text="Assets" /></div>
    <div><asp:Button ID="Change" runat="server" Text="Change" /></div>
    <div><asp:Panel ID="Panel2" runat="server"></asp:Panel></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="True"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" Text="Num Found" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><span class="cap">Incident</span> <asp:RadioButtonList ID="IncidentRadioButton" runat="server" /></div>
    <div><asp:Button ID="Refresh" runat="server" Text="Refresh" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:Button ID="Button2" runat="server" Text="Button2" /></div>
    <div><asp:Button ID="Button11" runat="server" Text="Button11" /></div>
    <div><asp:Panel ID="Panel8" runat="server"></asp:Panel></div>
    <div><asp:Label ID="Label7" runat="server" /></div>
    <div><span class="cap">Incident</span> <asp:DropDownList ID="IncidentList" runat="server" /></div>
    <div><asp:Label ID="Label12" runat="server" /></div>
    <div><asp:Label ID="Label13" runat="server" /></div>
    <div><span class="cap">Change</span> <asp:DropDownList ID="ChangeList" runat="server" /></div>
    <div><asp:Label ID="Label14" runat="server" /></div>
    <div><span class="cap">Asset</span> <asp:DropDownList ID="AssetList" runat="server" /></div>
    <div><asp:Label ID="Label15" runat="server" /></div>
    <div><span class="cap">Contact</span> <asp:DropDownList ID="ContactList" runat="server" /></div>
    <div><asp:Label ID="Label16" runat="server" /></div>
    <div><span class="cap">Configuration</span> <asp:DropDownList ID="ConfigurationList" runat="server" /></div>
    <div><asp:Label ID="Label17" runat="server" /></div>
    <div><span class="cap">Administration</span> <asp:DropDownList ID="AdministrationList" runat="server" /></div>
    <div><asp:Label ID="Label18" runat="server" /></div>
    <div><span class="cap">Related Functions</span> <asp:DropDownList ID="RelatedFunctionsList" runat="server" /></div>
    <div><asp:Label ID="Label19" runat="server" /></div>
    <div><span class="cap">Utility</span> <asp:DropDownList ID="UtilityList" runat="server" /></div>
    <div><span class="cap">Pre Defined</span> <asp:DropDownList ID="PreDefinedList" runat="server" /></div>
    <div><asp:Label ID="Label20" runat="server" /></div>
    <div><asp:Label ID="Label9" runat="server" /></div>
    <div><asp:Panel ID="Panel13" runat="server"></asp:Panel></div>
    <div><asp:Button ID="ProjectButton" runat="server" Text="ProjectButton" /></div>
    <div><asp:Button ID="Configuration" runat="server" Text="Configuration" /></div>
    <div><asp:Button ID="Button12" runat="server" Text="Button12" /></div>
    <div><asp:Panel ID="Panel16" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="Panel17" runat="server"></asp:Panel></div>
    <div><asp:Button ID="Utilities" runat="server" Text="Utilities" /></div>
    <div><asp:Button ID="Approvals" runat="server" Text="Approvals" /></div>
    <div><asp:Button ID="Button1" runat="server" Text="Button1" /></div>
    <div><asp:Button ID="Button3" runat="server" Text="Button3" /></div>
    <div><asp:Button ID="Button7" runat="server" Text="Button7" /></div>
    <div><asp:Button ID="Button18" runat="server" Text="Button18" /></div>
    <div><asp:Panel ID="Panel19" runat="server"></asp:Panel></div>
    <div><asp:Label ID="Label22" runat="server" /></div>
    <div><asp:Label ID="Label24" runat="server" /></div>
    <div><asp:Panel ID="Panel21" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="Panel15" runat="server"></asp:Panel></div>
    <div><asp:LinkButton ID="Linkbutton4" runat="server" Text="Linkbutton4" /></div>
    <div><asp:LinkButton ID="Linkbutton5" runat="server" Text="Linkbutton5" /></div>
    <div><asp:LinkButton ID="Linkbutton6" runat="server" Text="Linkbutton6" /></div>
    <div><asp:LinkButton ID="Linkbutton7" runat="server" Text="Linkbutton7" /></div>
    <div><asp:LinkButton ID="Linkbutton8" runat="server" Text="Linkbutton8" /></div>
    <div><asp:LinkButton ID="Linkbutton9" runat="server" Text="Linkbutton9" /></div>
    <div><asp:LinkButton ID="Linkbutton10" runat="server" Text="Linkbutton10" /></div>
    <div><asp:LinkButton ID="Linkbutton11" runat="server" Text="Linkbutton11" /></div>
    <div><asp:LinkButton ID="Linkbutton12" runat="server" Text="Linkbutton12" /></div>
    <div><asp:LinkButton ID="Linkbutton13" runat="server" Text="Linkbutton13" /></div>
    <div><asp:LinkButton ID="EAModules" runat="server" Text="EAModules" /></div>
  </form>
</body>
</html>
