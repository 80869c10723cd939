<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.Knowledgebase" %>
<%@ Register TagPrefix="CR" Namespace="CrystalDecisions.Web" Assembly="Biz" %>
<html>
<head>
  <title>Knowledgebase</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form2" method="post" runat="server">
    <div><asp:Label ID="ProductLabel" runat="server" Text="Tier 1" /> <asp:DropDownList ID="Product" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="VersionLabel" runat="server" Text="Tier 2" /> <asp:DropDownList ID="Version" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="PlatformLabel" runat="server" Text="Tier 3" /> <asp:DropDownList ID="Platform" runat="server" AutoPostBack="True" /></div>
    <div><asp:Label ID="DatabaseLabel" runat="server" Text="Tier 4" /> <asp:DropDownList ID="Database" runat="server" /></div>
    <div><asp:Label ID="SummaryLabel" runat="server" Text="Summary" /> <asp:TextBox ID="Summary" runat="server" /></div>
    <div><asp:Label ID="DetailsLabel" runat="server" Text="Details" /> <asp:TextBox ID="Details" runat="server" TextMode="MultiLine" /></div>
    <div><asp:Label ID="KBIDLabel" runat="server" Text="KBID" /> <asp:TextBox ID="KBID" runat="server" /></div>
    <div><asp:Label ID="StatusLabel" runat="server" Text="Status" /> <asp:DropDownList ID="Status" runat="server" /></div>
    <div><asp:Label ID="KBDateLabel" runat="server" Text="KB Date" /> <asp:TextBox ID="KBDate" runat="server" /></div>
    <div><asp:Label ID="IncidentIDLabel" runat="server" Text="IncidentID" /> <asp:TextBox ID="IncidentID" runat="server" /></div>
    <div><asp:Label ID="CategorizationLabel" runat="server" Text="Categorization" /></div>
    <div><asp:Label ID="URLLabel" runat="server" Text="URL" /></div>
    <div><asp:Label ID="KnowledgebaseInformationLabel" runat="server" Text="Knowledgebase Information" /></div>
    <div><asp:Button ID="YesButton" runat="server" Text="YesButton" /></div>
    <div><asp:Button ID="NoButton" runat="server" Text="NoButton" /></div>
    <div><asp:Button ID="NewKnowledgebase" runat="server" Text="Clear" /></div>
    <div><asp:Button ID="SaveKnowledgebase" runat="server" Text="Save" /></div>
    <div><asp:Button ID="DeleteKnowledgebase" runat="server" Text="Delete" /></div>
    <div><asp:Button ID="KBYesButton" runat="server" Text="Yes" Enabled="False" /></div>
    <div><asp:Button ID="KBNoButton" runat="server" Text="No" Enabled="False" /></div>
    <div><asp:Button ID="Incident" runat="server" Text="Knowledgebase" /></div>
    <div><span class="cap">KBURL</span> <asp:TextBox ID="KBURLTextBox" runat="server" /></div>
    <div><asp:LinkButton ID="About" runat="server" Text="About" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="Start New Incident" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="My Open Incidents" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="Priority 1 Incidents" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change my Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change my Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="KBSearchButton" runat="server" Text="Search" /></div>
    <div><asp:Button ID="ResolutionButton" runat="server" Text="Resolution" /></div>
    <div><asp:Button ID="KeywordsButton" runat="server" Text="Keywords" /></div>
    <div><asp:Button ID="Attachments" runat="server" Text="Attachments" /></div>
    <div><asp:Label ID="KnowledgebaseLabel" runat="server" /></div>
    <div><span class="cap">KB Owner</span> <asp:TextBox ID="KBOwnerTextbox" runat="server" /></div>
    <div><asp:Label ID="KBOwnerLabel" runat="server" Text="KB Owner" /> <asp:DropDownList ID="KBOwner" runat="server" /></div>
    <div><asp:Button ID="PrintKnowledgeBase" runat="server" Text="Print Knowledgebase" /></div>
    <div><CR:CrystalReportViewer ID="CrystalReportViewer1" runat="server" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:Label ID="Label2" runat="server" Text="Resolution" /> <asp:TextBox ID="Resolution" runat="server" TextMode="MultiLine" /></div>
    <div><asp:Button ID="ShowResolution" runat="server" Text="Expand" /></div>
    <div><asp:LinkButton ID="GoBack" runat="server" Text="Go Back" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:LinkButton ID="IncidentConsole" runat="server" Text="Incident Console" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:Button ID="SelectKBResolution" runat="server" Text="This solves my request" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><asp:Button ID="GoURL" runat="server" Text="Go" /></div>
  </form>
</body>
</html>
