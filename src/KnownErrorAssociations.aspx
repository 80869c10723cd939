<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.KnownErrorAssociations" %>
<html>
<head>
  <title>KnownErrorAssociations</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="ChangeSettings" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:Label ID="AssociationLabel" runat="server" /></div>
    <div><asp:Button ID="DeleteAssociation" runat="server" Text="DeleteAssociation" /></div>
    <div><asp:Label ID="ModuleLabel" runat="server" /></div>
    <div><span class="cap">EAModule</span> <asp:DropDownList ID="EAModule" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="SearchCriteriaLabel" runat="server" /></div>
    <div><asp:Label ID="CurrentAssocationsLabel" runat="server" /></div>
    <div><asp:Label ID="SearchCriteriatitleLabel" runat="server" /></div>
    <div><asp:Button ID="Search" runat="server" Text="Search" /></div>
    <div><asp:Button ID="AddAssociation" runat="server" Text="AddAssociation" /></div>
    <div><asp:Button ID="ClearAssociation" runat="server" Text="ClearAssociation" /></div>
    <div><asp:Label ID="AssociationTypeLabel" runat="server" /></div>
    <div><asp:DropDownList ID="AssociationType" runat="server" /></div>
    <div><asp:Label ID="IsAssociatedToLabel" runat="server" /></div>
    <div><span class="cap">EAModuleID</span> <asp:TextBox ID="EAModuleID" runat="server" /></div>
    <div><asp:Label ID="AssetIDLabel" runat="server" Text="Asset ID" /></div>
    <div><asp:Label ID="AssociationSummaryLabel" runat="server" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" PageSize="5" DataKeyField="C3" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:DataGrid ID="Datagrid2" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="PageLabel2" runat="server" /></div>
    <div><asp:Label ID="NumFoundLabel2" runat="server" /></div>
    <div><asp:TextBox ID="SearchCriteria" runat="server" /></div>
    <div><span class="cap">AssociatedEAModule</span> <asp:DropDownList ID="AssociatedEAModule" runat="server" /></div>
    <div><span class="cap">AssociatedDescription</span> <asp:TextBox ID="AssociatedDescription" runat="server" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><span class="cap">Description</span> <asp:TextBox ID="Description" runat="server" /></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><span class="cap">PreSavedCriteria</span> <asp:DropDownList ID="PreSavedCriteria" runat="server" /></div>
    <div><asp:Label ID="Label3" runat="server" /></div>
    <div><asp:Button ID="SaveCriteria" runat="server" Text="SaveCriteria" /></div>
    <div><asp:Button ID="DeletePreSavedCriteria" runat="server" Text="DeletePreSavedCriteria" /></div>
    <div><asp:DropDownList ID="Status" runat="server" /></div>
    <div><span class="cap">AssociatedID</span> <asp:TextBox ID="AssociatedID" runat="server" /></div>
    <div><span class="cap">AssociationDBID</span> <asp:TextBox ID="AssociationDBID" runat="server" /></div>
    <div><asp:Label ID="Label5" runat="server" /></div>
    <div><asp:Button ID="DeleteCriteriaNo" runat="server" Text="DeleteCriteriaNo" /></div>
    <div><asp:Button ID="DeleteCriteriaYes" runat="server" Text="DeleteCriteriaYes" /></div>
    <div><span class="cap">GlobalCriteria</span> <asp:CheckBox ID="GlobalCriteria" runat="server" /></div>
    <div><asp:Label ID="StatusLabel" runat="server" /></div>
    <div><asp:Label ID="Label4" runat="server" /></div>
    <div><asp:TextBox ID="PrimaryDescription" runat="server" /></div>
    <div><asp:Label ID="PrimaryDescriptionLabel" runat="server" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:Button ID="WorkLog" runat="server" Text="WorkLog" /></div>
    <div><asp:Button ID="Attachments" runat="server" Text="Attachments" /></div>
    <div><asp:Button ID="Audit" runat="server" Text="Audit" /></div>
    <div><asp:LinkButton ID="MyPendingApprovals" runat="server" Text="MyPendingApprovals" /></div>
    <div><asp:Button ID="Resolution" runat="server" Text="Resolution" /></div>
    <div><asp:LinkButton ID="IncidentConsole" runat="server" Text="IncidentConsole" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="SearchButton" /></div>
    <div><asp:Button ID="KnownErrorButton" runat="server" Text="KnownErrorButton" /></div>
    <div><asp:LinkButton ID="MyKnownErrors" runat="server" Text="MyKnownErrors" /></div>
    <div><asp:LinkButton ID="NewKnownError" runat="server" Text="NewKnownError" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
  </form>
</body>
</html>
