<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.Survey" %>
<html>
<head>
  <title>Survey</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Label ID="Question10" runat="server" /></div>
    <div><asp:Label ID="Question9" runat="server" /></div>
    <div><asp:Label ID="Question8" runat="server" /></div>
    <div><asp:Label ID="Question7" runat="server" /></div>
    <div><asp:Label ID="Question6" runat="server" /></div>
    <div><asp:Label ID="Question5" runat="server" /></div>
    <div><span class="cap">EA Module</span> <asp:DropDownList ID="EAModule" runat="server" /></div>
    <div><span class="cap">EA Module ID</span> <asp:TextBox ID="EAModuleID" runat="server" /></div>
    <div><asp:Label ID="Question3" runat="server" /></div>
    <div><asp:Label ID="Question11" runat="server" /></div>
    <div><asp:Label ID="Question4" runat="server" /></div>
    <div><asp:Label ID="Question2" runat="server" /></div>
    <div><asp:Label ID="Question1" runat="server" /></div>
    <div><asp:Label ID="SurveyName" runat="server" /></div>
    <div><span class="cap">Q 2 C 1</span> <asp:CheckBox ID="Q2C1" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q 2 C 5</span> <asp:CheckBox ID="Q2C5" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q 2 C 4</span> <asp:CheckBox ID="Q2C4" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q 2 C 3</span> <asp:CheckBox ID="Q2C3" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q 2 C 2</span> <asp:CheckBox ID="Q2C2" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q 2 Answer 1</span> <asp:TextBox ID="Q2Answer1" runat="server" /></div>
    <div><span class="cap">Q 2 Answer 4</span> <asp:TextBox ID="Q2Answer4" runat="server" /></div>
    <div><span class="cap">Q 2 Answer 3</span> <asp:TextBox ID="Q2Answer3" runat="server" /></div>
    <div><span class="cap">Q 2 Answer 2</span> <asp:TextBox ID="Q2Answer2" runat="server" /></div>
    <div><span class="cap">Q 2 Answer 5</span> <asp:TextBox ID="Q2Answer5" runat="server" /></div>
    <div><span class="cap">Q 3 C 2</span> <asp:CheckBox ID="Q3C2" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q 3 C 3</span> <asp:CheckBox ID="Q3C3" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q 3 C 1</span> <asp:CheckBox ID="Q3C1" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q 3 Answer 3</span> <asp:TextBox ID="Q3Answer3" runat="server" /></div>
    <div><span class="cap">Q 3 Answer 2</span> <asp:TextBox ID="Q3Answer2" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q 3 C 5</span> <asp:CheckBox ID="Q3C5" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q 3 C 4</span> <asp:CheckBox ID="Q3C4" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q 3 Answer 1</span> <asp:TextBox ID="Q3Answer1" runat="server" /></div>
    <div><span class="cap">Q 3 Answer 5</span> <asp:TextBox ID="Q3Answer5" runat="server" /></div>
    <div><span class="cap">Q 3 Answer 4</span> <asp:TextBox ID="Q3Answer4" runat="server" /></div>
    <div><span class="cap">Q 4 C 2</span> <asp:CheckBox ID="Q4C2" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q 4 C 3</span> <asp:CheckBox ID="Q4C3" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q 4 C 4</span> <asp:CheckBox ID="Q4C4" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q 4 C 5</span> <asp:CheckBox ID="Q4C5" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q 4 C 1</span> <asp:CheckBox ID="Q4C1" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q 5 C 1</span> <asp:CheckBox ID="Q5C1" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q 5 C 4</span> <asp:CheckBox ID="Q5C4" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q 5 C 3</span> <asp:CheckBox ID="Q5C3" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q 5 C 2</span> <asp:CheckBox ID="Q5C2" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q 6 C 2</span> <asp:CheckBox ID="Q6C2" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q 6 C 1</span> <asp:CheckBox ID="Q6C1" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q 6 C 3</span> <asp:CheckBox ID="Q6C3" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q 8 C 1</span> <asp:CheckBox ID="Q8C1" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q 7 C 2</span> <asp:CheckBox ID="Q7C2" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q 7 C 1</span> <asp:CheckBox ID="Q7C1" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q 6 C 4</span> <asp:CheckBox ID="Q6C4" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q 8 C 2</span> <asp:CheckBox ID="Q8C2" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q 7 C 4</span> <asp:CheckBox ID="Q7C4" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q 7 C 3</span> <asp:CheckBox ID="Q7C3" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q 8 C 4</span> <asp:CheckBox ID="Q8C4" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q 8 C 3</span> <asp:CheckBox ID="Q8C3" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q 5 Answer 1</span> <asp:TextBox ID="Q5Answer1" runat="server" /></div>
    <div><span class="cap">Q 5 Answer 2</span> <asp:TextBox ID="Q5Answer2" runat="server" /></div>
    <div><span class="cap">Q 5 Answer 3</span> <asp:TextBox ID="Q5Answer3" runat="server" /></div>
    <div><span class="cap">Q 5 Answer 4</span> <asp:TextBox ID="Q5Answer4" runat="server" /></div>
    <div><span class="cap">Q 6 Answer 4</span> <asp:TextBox ID="Q6Answer4" runat="server" /></div>
    <div><span class="cap">Q 7 Answer 1</span> <asp:TextBox ID="Q7Answer1" runat="server" /></div>
    <div><span class="cap">Q 7 Answer 2</span> <asp:TextBox ID="Q7Answer2" runat="server" /></div>
    <div><span class="cap">Q 6 Answer 3</span> <asp:TextBox ID="Q6Answer3" runat="server" /></div>
    <div><span class="cap">Q 6 Answer 1</span> <asp:TextBox ID="Q6Answer1" runat="server" /></div>
    <div><span class="cap">Q 6 Answer 2</span> <asp:TextBox ID="Q6Answer2" runat="server" /></div>
    <div><span class="cap">Q 8 Answer 1</span> <asp:TextBox ID="Q8Answer1" runat="server" /></div>
    <div><span class="cap">Q 8 Answer 2</span> <asp:TextBox ID="Q8Answer2" runat="server" /></div>
    <div><span class="cap">Q 8 Answer 4</span> <asp:TextBox ID="Q8Answer4" runat="server" /></div>
    <div><span class="cap">Q 8 Answer 3</span> <asp:TextBox ID="Q8Answer3" runat="server" /></div>
    <div><span class="cap">Q 7 Answer 4</span> <asp:TextBox ID="Q7Answer4" runat="server" /></div>
    <div><span class="cap">Q 10 C 1</span> <asp:CheckBox ID="Q10C1" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q 10 C 2</span> <asp:CheckBox ID="Q10C2" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q 10 C 3</span> <asp:CheckBox ID="Q10C3" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q 10 Answer 1</span> <asp:TextBox ID="Q10Answer1" runat="server" /></div>
    <div><span class="cap">Q 10 Answer 2</span> <asp:TextBox ID="Q10Answer2" runat="server" /></div>
    <div><span class="cap">Q 10 Answer 3</span> <asp:TextBox ID="Q10Answer3" runat="server" /></div>
    <div><span class="cap">Q 4 Answer 3</span> <asp:TextBox ID="Q4Answer3" runat="server" /></div>
    <div><span class="cap">Q 4 Answer 2</span> <asp:TextBox ID="Q4Answer2" runat="server" /></div>
    <div><span class="cap">Q 4 Answer 5</span> <asp:TextBox ID="Q4Answer5" runat="server" /></div>
    <div><span class="cap">Q 4 Answer 4</span> <asp:TextBox ID="Q4Answer4" runat="server" AutoPostBack="True" /></div>
    <div><span class="cap">Q 4 Answer 1</span> <asp:TextBox ID="Q4Answer1" runat="server" /></div>
    <div><asp:Button ID="SaveSurvey" runat="server" Text="Save Survey" /></div>
    <div><span class="cap">Q 9 Answer 1</span> <asp:TextBox ID="Q9Answer1" runat="server" /></div>
    <div><span class="cap">E-mail Phone</span> <asp:TextBox ID="EMailPhone" runat="server" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><span class="cap">Q 1 Answer 1</span> <asp:TextBox ID="Q1Answer1" runat="server" /></div>
    <div><span class="cap">Q 1 Answer 2</span> <asp:TextBox ID="Q1Answer2" runat="server" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
    <div><span class="cap">Q 7 Answer 3</span> <asp:TextBox ID="Q7Answer3" runat="server" /></div>
  </form>
</body>
</html>
