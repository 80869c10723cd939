<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.WebSubmit" %>
<html>
<head>
  <title>WebSubmit</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server" enctype="multipart/form-data">
    <div><asp:Label ID="IncidentIDLabel" runat="server" Text="Incident ID" /> <asp:TextBox ID="IncidentID" runat="server" /></div>
    <div><asp:Label ID="PriorityLabel" runat="server" Text="Priority" /> <asp:DropDownList ID="Priority" runat="server" /></div>
    <div><asp:Label ID="StatusLabel" runat="server" Text="Status" /> <asp:DropDownList ID="Status" runat="server" /></div>
    <div><asp:Label ID="SLALabel" runat="server" Text="SLA" /> <asp:DropDownList ID="SLA" runat="server" /></div>
    <div><asp:Label ID="ProductLabel" runat="server" Text="Product" /> <asp:DropDownList ID="Product" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="VersionLabel" runat="server" Text="Version" /> <asp:DropDownList ID="Version" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Platform</span> <asp:DropDownList ID="Platform" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Platformlabel" runat="server" /></div>
    <div><asp:Label ID="DatabaseLabel" runat="server" Text="Database" /> <asp:DropDownList ID="Database" runat="server" /></div>
    <div><asp:Label ID="ResolutionDateLabel" runat="server" Text="Resolution Date" /> <asp:TextBox ID="ResolutionDate" runat="server" /></div>
    <div><asp:Label ID="CauseTypeLabel" runat="server" Text="Cause Type" /> <asp:DropDownList ID="CauseType" runat="server" /></div>
    <div><asp:Label ID="DurationLabel" runat="server" Text="Duration" /> <asp:TextBox ID="Duration" runat="server" /></div>
    <div><asp:Label ID="ContactInformation" runat="server" /></div>
    <div><asp:Label ID="IncidentDescriptionLabel" runat="server" Text="Incident Description" /></div>
    <div><asp:Label ID="Categorizationlabel" runat="server" /></div>
    <div><asp:Label ID="SummaryLabel" runat="server" Text="Summary" /> <asp:TextBox ID="Summary" runat="server" /></div>
    <div><asp:Label ID="ResolutionLabel" runat="server" Text="Resolution" /> <asp:TextBox ID="Resolution" runat="server" /></div>
    <div><asp:Label ID="AssignedToLabel" runat="server" Text="Assigned To" /> <asp:DropDownList ID="AssignedTo" runat="server" /></div>
    <div><span class="cap">Assigned To Group</span> <asp:DropDownList ID="AssignedToGroup" runat="server"><asp:ListItem Text=" " Value=" " /></asp:DropDownList></div>
    <div><asp:Label ID="SubmitterLabel" runat="server" Text="Submitter" /> <asp:TextBox ID="Submitter" runat="server" /></div>
    <div><asp:Button ID="StartNewIncident" runat="server" Text="StartNewIncident" /></div>
    <div><asp:Button ID="SaveIncident" runat="server" Text="SaveIncident" /></div>
    <div><asp:Label ID="Assign" runat="server" /></div>
    <div><asp:Label ID="ContactIDLabel" runat="server" Text="Contact ID" /> <asp:DropDownList ID="ContactID" runat="server" /></div>
    <div><asp:Label ID="FirstNameLabel" runat="server" Text="First Name" /> <asp:TextBox ID="FirstName" runat="server" /></div>
    <div><asp:Label ID="LastNameLabel" runat="server" Text="Last Name" /> <asp:TextBox ID="LastName" runat="server" /></div>
    <div><asp:Label ID="AddressLabel" runat="server" Text="Address" /> <asp:TextBox ID="Address" runat="server" /></div>
    <div><asp:Label ID="PhoneLabel" runat="server" Text="Phone" /> <asp:TextBox ID="Phone" runat="server" /></div>
    <div><asp:Label ID="CityLabel" runat="server" Text="City" /> <asp:TextBox ID="City" runat="server" /></div>
    <div><asp:Label ID="EMailLabel" runat="server" Text="E Mail" /> <asp:TextBox ID="EMail" runat="server" /></div>
    <div><asp:Label ID="StateLabel" runat="server" Text="State" /> <asp:DropDownList ID="State" runat="server" /></div>
    <div><asp:Label ID="ZipLabel" runat="server" Text="Zip" /> <asp:TextBox ID="Zip" runat="server" /></div>
    <div><asp:Label ID="ResolutionLabel1" runat="server" /></div>
    <div><asp:Button ID="YesDeleteIncidentButton" runat="server" Text="YesDeleteIncidentButton" /></div>
    <div><asp:Button ID="NoDeleteIncidentButton" runat="server" Text="NoDeleteIncidentButton" /></div>
    <div><asp:Label ID="Assignmentlabel" runat="server" /></div>
    <div><asp:Panel ID="Panel4" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="Panel5" runat="server"></asp:Panel></div>
    <div><span class="cap">Attachments</span> <asp:ListBox ID="Attachments" runat="server" /></div>
    <div><span class="cap">Asset</span> <asp:DropDownList ID="AssetDropDownList" runat="server" /></div>
    <div><asp:Label ID="AssetsDropDownListLabel" runat="server" Text="Assets Drop Down List" /></div>
    <div><asp:Label ID="StartDateLabel" runat="server" Text="Start Date" /> <asp:TextBox ID="StartDate" runat="server" /></div>
    <div><asp:Label ID="IncidentLabel" runat="server" /></div>
    <div><asp:Panel ID="Panel9" runat="server"></asp:Panel></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
    <div><asp:Label ID="CompanyLabel" runat="server" Text="Company" /> <asp:TextBox ID="CompanyName" runat="server" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><span class="cap">Request Type</span> <asp:RadioButtonList ID="RequestType" runat="server"><asp:ListItem Selected="True">Incident Request</asp:ListItem><asp:ListItem>Change Request</asp:ListItem></asp:RadioButtonList></div>
    <div><span class="cap">File Input</span> <input type="file" id="FileInput" runat="server" /></div>
    <div><asp:Label ID="Label3" runat="server" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
  </form>
</body>
</html>
