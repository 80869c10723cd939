<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.ServiceRequestConsole" %>
<html>
<head>
  <title>ServiceRequestConsole</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="Label1" runat="server" Text="Contact Console" /></div>
    <div><asp:Button ID="HelpDesk" runat="server" Text="Create an Incident" /></div>
    <div><asp:Panel ID="Panel2" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="Panel3" runat="server"></asp:Panel></div>
    <div><asp:Panel ID="Panel6" runat="server"></asp:Panel></div>
    <div><asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" DataKeyField="C2" OnItemCommand="DataGrid1_Click" OnSortCommand="SortResults"></asp:DataGrid></div>
    <div><asp:Label ID="NumFoundLabel" runat="server" /></div>
    <div><asp:Label ID="PageLabel1" runat="server" /></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
    <div><asp:DataGrid ID="Datagrid2" runat="server" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="True"></asp:DataGrid></div>
    <div><span class="cap">Incident</span> <asp:RadioButtonList ID="IncidentRadioButton" runat="server" AutoPostBack="True"><asp:ListItem Selected="True">Show my Open Incidents</asp:ListItem><asp:ListItem>Show all my Incidents</asp:ListItem></asp:RadioButtonList></div>
    <div><asp:Label ID="NumFoundLabel2" runat="server" /></div>
    <div><asp:Label ID="PageLabel2" runat="server" /></div>
    <div><span class="cap">Change</span> <asp:RadioButtonList ID="ChangeRadioButton" runat="server"><asp:ListItem Selected="True">Show my Open Changes</asp:ListItem><asp:ListItem>Show all my Changes</asp:ListItem></asp:RadioButtonList></div>
    <div><asp:Button ID="Refresh" runat="server" Text="Refresh" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:Label ID="Label6" runat="server" /></div>
    <div><asp:Button ID="Button16" runat="server" Text="Search Knowledgebase" /></div>
    <div><asp:AdRotator ID="AdRotator1" runat="server" /></div>
    <div><asp:LinkButton ID="StartNewIncident" runat="server" Text="StartNewIncident" /></div>
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:LinkButton ID="SiteFeedback" runat="server" Text="SiteFeedback" /></div>
    <div><asp:LinkButton ID="FrequentlyAsked" runat="server" Text="FrequentlyAsked" /></div>
    <div><asp:Button ID="Button1" runat="server" Text="Search Incidents" /></div>
    <div><asp:Label ID="Label9" runat="server" Text="Late Breaking News" /></div>
    <div><asp:Label ID="TimeLabel" runat="server" Text="Time" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><asp:Button ID="CheckMessageBoard" runat="server" Text="Check my Message Board" /></div>
    <div><asp:ImageButton ID="ImageButton4" runat="server" AlternateText="ImageButton4" /></div>
    <div><asp:ImageButton ID="ImageButton1" runat="server" AlternateText="ImageButton1" /></div>
    <div><asp:ImageButton ID="KnowledgeImage" runat="server" AlternateText="KnowledgeImage" /></div>
    <div><asp:ImageButton ID="ImageButton2" runat="server" AlternateText="ImageButton2" /></div>
    <div><asp:Button ID="ServiceConsole" runat="server" Text="ServiceConsole" /></div>
    <div><asp:Button ID="ServiceRequestButton" runat="server" Text="ServiceRequestButton" /></div>
    <div><asp:Button ID="PreDefinedRequest" runat="server" Text="PreDefinedRequest" /></div>
    <div><asp:LinkButton ID="Linkbutton3" runat="server" Text="Linkbutton3" /></div>
    <div><asp:LinkButton ID="MainConsoleLink" runat="server" Text="Main Console" /></div>
    <div><asp:LinkButton ID="PreDefinedServiceRequest" runat="server" Text="PreDefinedServiceRequest" /></div>
    <div><asp:ImageButton ID="SurveyImageButton" runat="server" AlternateText="SurveyImageButton" /></div>
    <div><asp:Button ID="Survey" runat="server" Text="Survey" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><asp:LinkButton ID="StartPreDefined" runat="server" Text="Start a Common Request" /></div>
    <div><asp:LinkButton ID="SubmitASurvey" runat="server" Text="Submit a Survey" /></div>
    <div><asp:LinkButton ID="CheckMyMessageBoard" runat="server" Text="Check my Message Board" /></div>
    <div><span class="cap">Language</span> <asp:RadioButtonList ID="Language" runat="server" AutoPostBack="True" RepeatDirection="Horizontal"><asp:ListItem Selected="True">English</asp:ListItem><asp:ListItem>Français</asp:ListItem></asp:RadioButtonList></div>
    <div><span class="cap">Approver</span> <asp:RadioButtonList ID="ApproverRadioButtonList" runat="server" AutoPostBack="True"><asp:ListItem Selected="True">Show my Open Requests</asp:ListItem><asp:ListItem>Show all my Requests</asp:ListItem><asp:ListItem>Show my required Approvals</asp:ListItem></asp:RadioButtonList></div>
  </form>
</body>
</html>
