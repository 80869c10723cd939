<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.Survey" %>
<html>
<head>
  <title>Survey</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:Label ID="Question10" runat="server" /></div>
    <div><asp:Label ID="Question9" runat="server" /></div>
    <div><asp:Label ID="Question8" runat="server" /></div>
    <div><asp:Label ID="Question7" runat="server" /></div>
    <div><asp:Label ID="Question6" runat="server" /></div>
    <div><asp:Label ID="Question5" runat="server" /></div>
    <div><span class="cap">EAModule</span> <asp:DropDownList ID="EAModule" runat="server" /></div>
    <div><span class="cap">EAModuleID</span> <asp:TextBox ID="EAModuleID" runat="server" /></div>
    <div><asp:Label ID="Question3" runat="server" /></div>
    <div><asp:Label ID="Question11" runat="server" /></div>
    <div><asp:Label ID="Question4" runat="server" /></div>
    <div><asp:Label ID="Question2" runat="server" /></div>
    <div><asp:Label ID="Question1" runat="server" /></div>
    <div><asp:Label ID="SurveyName" runat="server" /></div>
    <div><span class="cap">Q2C1</span> <asp:CheckBox ID="Q2C1" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q2C5</span> <asp:CheckBox ID="Q2C5" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q2C4</span> <asp:CheckBox ID="Q2C4" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q2C3</span> <asp:CheckBox ID="Q2C3" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q2C2</span> <asp:CheckBox ID="Q2C2" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q2Answer1</span> <asp:TextBox ID="Q2Answer1" runat="server" /></div>
    <div><span class="cap">Q2Answer4</span> <asp:TextBox ID="Q2Answer4" runat="server" /></div>
    <div><span class="cap">Q2Answer3</span> <asp:TextBox ID="Q2Answer3" runat="server" /></div>
    <div><span class="cap">Q2Answer2</span> <asp:TextBox ID="Q2Answer2" runat="server" /></div>
    <div><span class="cap">Q2Answer5</span> <asp:TextBox ID="Q2Answer5" runat="server" /></div>
    <div><span class="cap">Q3C2</span> <asp:CheckBox ID="Q3C2" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q3C3</span> <asp:CheckBox ID="Q3C3" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q3C1</span> <asp:CheckBox ID="Q3C1" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q3Answer3</span> <asp:TextBox ID="Q3Answer3" runat="server" /></div>
    <div><span class="cap">Q3Answer2</span> <asp:TextBox ID="Q3Answer2" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q3C5</span> <asp:CheckBox ID="Q3C5" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q3C4</span> <asp:CheckBox ID="Q3C4" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q3Answer1</span> <asp:TextBox ID="Q3Answer1" runat="server" /></div>
    <div><span class="cap">Q3Answer5</span> <asp:TextBox ID="Q3Answer5" runat="server" /></div>
    <div><span class="cap">Q3Answer4</span> <asp:TextBox ID="Q3Answer4" runat="server" /></div>
    <div><span class="cap">Q4C2</span> <asp:CheckBox ID="Q4C2" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q4C3</span> <asp:CheckBox ID="Q4C3" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q4C4</span> <asp:CheckBox ID="Q4C4" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q4C5</span> <asp:CheckBox ID="Q4C5" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q4C1</span> <asp:CheckBox ID="Q4C1" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q5C1</span> <asp:CheckBox ID="Q5C1" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q5C4</span> <asp:CheckBox ID="Q5C4" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q5C3</span> <asp:CheckBox ID="Q5C3" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q5C2</span> <asp:CheckBox ID="Q5C2" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q6C2</span> <asp:CheckBox ID="Q6C2" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q6C1</span> <asp:CheckBox ID="Q6C1" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q6C3</span> <asp:CheckBox ID="Q6C3" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q8C1</span> <asp:CheckBox ID="Q8C1" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q7C2</span> <asp:CheckBox ID="Q7C2" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q7C1</span> <asp:CheckBox ID="Q7C1" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q6C4</span> <asp:CheckBox ID="Q6C4" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q8C2</span> <asp:CheckBox ID="Q8C2" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q7C4</span> <asp:CheckBox ID="Q7C4" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q7C3</span> <asp:CheckBox ID="Q7C3" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q8C4</span> <asp:CheckBox ID="Q8C4" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q8C3</span> <asp:CheckBox ID="Q8C3" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q5Answer1</span> <asp:TextBox ID="Q5Answer1" runat="server" /></div>
    <div><span class="cap">Q5Answer2</span> <asp:TextBox ID="Q5Answer2" runat="server" /></div>
    <div><span class="cap">Q5Answer3</span> <asp:TextBox ID="Q5Answer3" runat="server" /></div>
    <div><span class="cap">Q5Answer4</span> <asp:TextBox ID="Q5Answer4" runat="server" /></div>
    <div><span class="cap">Q6Answer4</span> <asp:TextBox ID="Q6Answer4" runat="server" /></div>
    <div><span class="cap">Q7Answer1</span> <asp:TextBox ID="Q7Answer1" runat="server" /></div>
    <div><span class="cap">Q7Answer2</span> <asp:TextBox ID="Q7Answer2" runat="server" /></div>
    <div><span class="cap">Q6Answer3</span> <asp:TextBox ID="Q6Answer3" runat="server" /></div>
    <div><span class="cap">Q6Answer1</span> <asp:TextBox ID="Q6Answer1" runat="server" /></div>
    <div><span class="cap">Q6Answer2</span> <asp:TextBox ID="Q6Answer2" runat="server" /></div>
    <div><span class="cap">Q8Answer1</span> <asp:TextBox ID="Q8Answer1" runat="server" /></div>
    <div><span class="cap">Q8Answer2</span> <asp:TextBox ID="Q8Answer2" runat="server" /></div>
    <div><span class="cap">Q8Answer4</span> <asp:TextBox ID="Q8Answer4" runat="server" /></div>
    <div><span class="cap">Q8Answer3</span> <asp:TextBox ID="Q8Answer3" runat="server" /></div>
    <div><span class="cap">Q7Answer4</span> <asp:TextBox ID="Q7Answer4" runat="server" /></div>
    <div><span class="cap">Q10C1</span> <asp:CheckBox ID="Q10C1" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q10C2</span> <asp:CheckBox ID="Q10C2" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q10C3</span> <asp:CheckBox ID="Q10C3" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q10Answer1</span> <asp:TextBox ID="Q10Answer1" runat="server" /></div>
    <div><span class="cap">Q10Answer2</span> <asp:TextBox ID="Q10Answer2" runat="server" /></div>
    <div><span class="cap">Q10Answer3</span> <asp:TextBox ID="Q10Answer3" runat="server" /></div>
    <div><span class="cap">Q4Answer3</span> <asp:TextBox ID="Q4Answer3" runat="server" /></div>
    <div><span class="cap">Q4Answer2</span> <asp:TextBox ID="Q4Answer2" runat="server" /></div>
    <div><span class="cap">Q4Answer5</span> <asp:TextBox ID="Q4Answer5" runat="server" /></div>
    <div><span class="cap">Q4Answer4</span> <asp:TextBox ID="Q4Answer4" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q4Answer1</span> <asp:TextBox ID="Q4Answer1" runat="server" /></div>
    <div><asp:Button ID="SaveSurvey" runat="server" Text="SaveSurvey" /></div>
    <div><span class="cap">Q9Answer1</span> <asp:TextBox ID="Q9Answer1" runat="server" /></div>
    <div><span class="cap">EMailPhone</span> <asp:TextBox ID="EMailPhone" runat="server" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><span class="cap">Q1Answer1</span> <asp:TextBox ID="Q1Answer1" runat="server" /></div>
    <div><span class="cap">Q1Answer2</span> <asp:TextBox ID="Q1Answer2" runat="server" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
    <div><span class="cap">Q7Answer3</span> <asp:TextBox ID="Q7Answer3" runat="server" /></div>
  </form>
</body>
</html>
