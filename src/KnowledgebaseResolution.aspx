<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.KnowledgebaseResolution" %>
<html>
<head>
  <title>KnowledgebaseResolution</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form2" method="post" runat="server">
    <div><span class="cap">Resolution</span> <asp:TextBox ID="Resolution" runat="server" TextMode="MultiLine" /></div>
    <div><asp:Button ID="YesButton" runat="server" Text="YesButton" /></div>
    <div><asp:Button ID="NoButton" runat="server" Text="NoButton" /></div>
    <div><asp:Button ID="NewKnowledgebase" runat="server" Text="Clear" /></div>
    <div><asp:Button ID="SaveKnowledgebase" runat="server" Text="Save" /></div>
    <div><asp:Button ID="Incident" runat="server" Text="Knowledgebase" /></div>
    <div><asp:Button ID="SearchButton" runat="server" Text="Search" /></div>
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
    <div><asp:Button ID="Attachments" runat="server" Text="Resolution" /></div>
    <div><asp:Button ID="Audit" runat="server" Text="Attachments" /></div>
    <div><asp:Label ID="KnowledgebaseResolutionlabel" runat="server" /></div>
    <div><asp:LinkButton ID="GoBack" runat="server" Text="Go Back" /></div>
    <div><asp:Button ID="Associations" runat="server" Text="Associations" /></div>
    <div><asp:LinkButton ID="IncidentConsole" runat="server" Text="Incident Console" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><asp:Button ID="KnowledgebaseButton" runat="server" Text="Keywords" /></div>
  </form>
</body>
</html>
