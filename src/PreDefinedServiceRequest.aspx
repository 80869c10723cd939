<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.PreDefinedServiceRequest" %>
<%@ Register TagPrefix="CR" Namespace="CrystalDecisions.Web" Assembly="Biz" %>
<html>
<head>
  <title>PreDefinedServiceRequest</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="IncidentIDLabel" runat="server" Text="Incident ID" /> <asp:TextBox ID="IncidentID" runat="server" /></div>
    <div><asp:Label ID="PriorityLabel" runat="server" Text="Priority" /> <asp:DropDownList ID="Priority" runat="server" /></div>
    <div><asp:Label ID="StatusLabel" runat="server" Text="Status" /> <asp:DropDownList ID="Status" runat="server" /></div>
    <div><asp:Label ID="SLALabel" runat="server" Text="SLA" /> <asp:DropDownList ID="SLA" runat="server" /></div>
    <div><asp:Label ID="ProductLabel" runat="server" Text="Tier 1" /> <asp:DropDownList ID="Product" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="VersionLabel" runat="server" Text="Tier 2" /> <asp:DropDownList ID="Version" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="Platformlabel" runat="server" Text="Tier 3" /> <asp:DropDownList ID="Platform" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="DatabaseLabel" runat="server" Text="Tier 4" /> <asp:DropDownList ID="Database" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="CauseTypeLabel" runat="server" Text="Cause Type" /></div>
    <div><asp:Label ID="IncidentDescriptionLabel" runat="server" Text="Incident Description" /></div>
    <div><asp:Label ID="Categorizationlabel" runat="server" Text="Categorization" /></div>
    <div><asp:Label ID="SummaryLabel" runat="server" Text="Summary" /> <asp:TextBox ID="Summary" runat="server" /></div>
    <div><asp:Label ID="ResolutionLabel" runat="server" Text="Resolution" /> <asp:TextBox ID="Resolution" runat="server" /></div>
    <div><asp:Label ID="AssignedToLabel" runat="server" Text="Assigned To" /> <asp:DropDownList ID="AssignedTo" runat="server" /></div>
    <div><asp:Label ID="Assign" runat="server" Text="Group" /> <asp:DropDownList ID="AssignedToGroup" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="SubmitterLabel" runat="server" Text="Submitter" /> <asp:TextBox ID="Submitter" runat="server" /></div>
    <div><asp:Button ID="DeleteIncident" runat="server" Text="Delete" /></div>
    <div><asp:Button ID="StartNewIncident" runat="server" Text="Clear Incident" /></div>
    <div><asp:Button ID="SaveIncident" runat="server" Text="Save Incident" /></div>
    <div><asp:Button ID="YesDeleteIncidentButton" runat="server" Text="YesDeleteIncidentButton" /></div>
    <div><asp:Button ID="NoDeleteIncidentButton" runat="server" Text="NoDeleteIncidentButton" /></div>
    <div><asp:Button ID="YesButton" runat="server" Text="Yes" Enabled="False" /></div>
    <div><asp:Button ID="NoButton" runat="server" Text="No" Enabled="False" /></div>
    <div><asp:Label ID="Assignmentlabel" runat="server" Text="Assignment" /></div>
    <div><span class="cap">Attachments</span> <asp:ListBox ID="Attachments" runat="server" /></div>
    <div><asp:Label ID="AssetsDropDownListLabel" runat="server" Text="Assets Drop Down List" /></div>
    <div><span class="cap">Start Date</span> <asp:TextBox ID="StartDate" runat="server" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="LinkButton3" runat="server" Text="Start New Incident" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:Label ID="IncidentLabel" runat="server" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><CR:CrystalReportViewer ID="CrystalReportViewer1" runat="server" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:ImageButton ID="KnowledgeImage" runat="server" AlternateText="KnowledgeImage" /></div>
    <div><asp:Button ID="Button1" runat="server" Text="Button1" /></div>
    <div><asp:ImageButton ID="SearchSimilarImageButton1" runat="server" AlternateText="SearchSimilarImageButton1" /></div>
    <div><asp:Button ID="SearchSimilarProblems" runat="server" Text="SearchSimilarProblems" /></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
    <div><span class="cap">Status Reason</span> <asp:TextBox ID="StatusReason" runat="server" /></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AutoGenerateColumns="False" DataKeyField="AttributeID" OnItemCommand="DataGrid1_Click"></asp:DataGrid></div>
    <div><asp:Label ID="RequestFieldLabel" runat="server" Text="Request Field" /> <asp:TextBox ID="RequestField" runat="server" /></div>
    <div><asp:Label ID="RequestFieldValueLabel" runat="server" Text="Request Field Value" /> <asp:TextBox ID="RequestFieldValue" runat="server" /></div>
    <div><asp:Button ID="SaveAttribute" runat="server" Text="SaveAttribute" /></div>
    <div><asp:Button ID="DeleteAttribute" runat="server" Text="DeleteAttribute" /></div>
    <div><asp:Button ID="No" runat="server" Text="No" /></div>
    <div><asp:Button ID="Yes" runat="server" Text="Yes" /></div>
    <div><asp:Label ID="PreDefinedServiceRequestlabel" runat="server" /></div>
    <div><asp:Label ID="RequestFieldsHeaderLabel" runat="server" Text="Request Fields Header" /></div>
    <div><asp:Button ID="Incident" runat="server" Text="Incident" /></div>
    <div><asp:Button ID="PreDefinedServiceRequestSearchButton" runat="server" Text="PreDefinedServiceRequestSearchButton" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><span class="cap">Request Type</span> <asp:RadioButtonList ID="RequestType" runat="server" AutoPostBack="True" RepeatDirection="Horizontal"><asp:ListItem Value="Incident" Selected="True">Incident Request</asp:ListItem><asp:ListItem Value="Change">Change Request</asp:ListItem><asp:ListItem Value="Requisition">Requisition Request</asp:ListItem></asp:RadioButtonList></div>
    <div><asp:Label ID="Label3" runat="server" /></div>
    <div><asp:LinkButton ID="IncidentConsole" runat="server" Text="IncidentConsole" /></div>
  </form>
</body>
</html>
