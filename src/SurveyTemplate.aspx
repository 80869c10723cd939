<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.SurveyTemplate" %>
<html>
<head>
  <title>SurveyTemplate</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="Change My Profile" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="Change My Password" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="Main Console" /></div>
    <div><asp:Button ID="NextPage" runat="server" Text="Save Survey" /></div>
    <div><span class="cap">Text Box 2</span> <asp:TextBox ID="TextBox2" runat="server" /></div>
    <div><span class="cap">Answer 9</span> <asp:TextBox ID="Answer9" runat="server" /></div>
    <div><span class="cap">EA Module</span> <asp:DropDownList ID="EAModule" runat="server" /></div>
    <div><span class="cap">EA Module ID</span> <asp:TextBox ID="EAModuleID" runat="server" /></div>
    <div><asp:Label ID="Questionlable11" runat="server" /></div>
    <div><span class="cap">Question 1</span> <asp:TextBox ID="Question1" runat="server" /></div>
    <div><span class="cap">Question 2</span> <asp:TextBox ID="Question2" runat="server" /></div>
    <div><span class="cap">Survey Name</span> <asp:TextBox ID="SurveyName" runat="server" /></div>
    <div><span class="cap">Question 3</span> <asp:TextBox ID="Question3" runat="server" /></div>
    <div><span class="cap">Question 4</span> <asp:TextBox ID="Question4" runat="server" /></div>
    <div><span class="cap">Question 5</span> <asp:TextBox ID="Question5" runat="server" /></div>
    <div><span class="cap">Question 8</span> <asp:TextBox ID="Question8" runat="server" /></div>
    <div><span class="cap">Question 7</span> <asp:TextBox ID="Question7" runat="server" /></div>
    <div><span class="cap">Question 6</span> <asp:TextBox ID="Question6" runat="server" /></div>
    <div><span class="cap">Question 9</span> <asp:TextBox ID="Question9" runat="server" /></div>
    <div><span class="cap">Question 10</span> <asp:TextBox ID="Question10" runat="server" /></div>
    <div><span class="cap">Q 2 Answer 1</span> <asp:TextBox ID="Q2Answer1" runat="server" /></div>
    <div><span class="cap">Q 2 Answer 2</span> <asp:TextBox ID="Q2Answer2" runat="server" /></div>
    <div><span class="cap">Q 2 Answer 4</span> <asp:TextBox ID="Q2Answer4" runat="server" /></div>
    <div><span class="cap">Q 2 Answer 5</span> <asp:TextBox ID="Q2Answer5" runat="server" /></div>
    <div><span class="cap">Q 2 Answer 3</span> <asp:TextBox ID="Q2Answer3" runat="server" /></div>
    <div><span class="cap">Q 3 Answer 1</span> <asp:TextBox ID="Q3Answer1" runat="server" /></div>
    <div><span class="cap">Q 3 Answer 2</span> <asp:TextBox ID="Q3Answer2" runat="server" /></div>
    <div><span class="cap">Q 3 Answer 3</span> <asp:TextBox ID="Q3Answer3" runat="server" /></div>
    <div><span class="cap">Q 3 Answer 4</span> <asp:TextBox ID="Q3Answer4" runat="server" /></div>
    <div><span class="cap">Q 3 Answer 5</span> <asp:TextBox ID="Q3Answer5" runat="server" /></div>
    <div><span class="cap">Q 4 Answer 1</span> <asp:TextBox ID="Q4Answer1" runat="server" /></div>
    <div><span class="cap">Q 4 Answer 2</span> <asp:TextBox ID="Q4Answer2" runat="server" /></div>
    <div><span class="cap">Q 4 Answer 3</span> <asp:TextBox ID="Q4Answer3" runat="server" /></div>
    <div><span class="cap">Q 4 Answer 4</span> <asp:TextBox ID="Q4Answer4" runat="server" /></div>
    <div><span class="cap">Q 4 Answer 5</span> <asp:TextBox ID="Q4Answer5" runat="server" /></div>
    <div><span class="cap">Q 7 Answer 2</span> <asp:TextBox ID="Q7Answer2" runat="server" /></div>
    <div><span class="cap">Q 5 Answer 1</span> <asp:TextBox ID="Q5Answer1" runat="server" /></div>
    <div><span class="cap">Q 5 Answer 2</span> <asp:TextBox ID="Q5Answer2" runat="server" /></div>
    <div><span class="cap">Q 5 Answer 3</span> <asp:TextBox ID="Q5Answer3" runat="server" /></div>
    <div><span class="cap">Q 6 Answer 1</span> <asp:TextBox ID="Q6Answer1" runat="server" /></div>
    <div><span class="cap">Q 7 Answer 3</span> <asp:TextBox ID="Q7Answer3" runat="server" /></div>
    <div><span class="cap">Q 7 Answer 1</span> <asp:TextBox ID="Q7Answer1" runat="server" /></div>
    <div><span class="cap">Q 6 Answer 2</span> <asp:TextBox ID="Q6Answer2" runat="server" /></div>
    <div><span class="cap">Q 6 Answer 3</span> <asp:TextBox ID="Q6Answer3" runat="server" /></div>
    <div><span class="cap">Q 6 Anser 4</span> <asp:TextBox ID="Q6Anser4" runat="server" /></div>
    <div><span class="cap">Q 5 Answer 4</span> <asp:TextBox ID="Q5Answer4" runat="server" /></div>
    <div><span class="cap">Q 8 Answer 1</span> <asp:TextBox ID="Q8Answer1" runat="server" /></div>
    <div><span class="cap">Q 7 Answer 4</span> <asp:TextBox ID="Q7Answer4" runat="server" /></div>
    <div><span class="cap">Q 8 Answer 2</span> <asp:TextBox ID="Q8Answer2" runat="server" /></div>
    <div><span class="cap">Q 8 Answer 4</span> <asp:TextBox ID="Q8Answer4" runat="server" /></div>
    <div><span class="cap">Q 8 Answer 3</span> <asp:TextBox ID="Q8Answer3" runat="server" /></div>
    <div><span class="cap">Check Box 31</span> <asp:CheckBox ID="CheckBox31" runat="server" /></div>
    <div><span class="cap">Check Box 32</span> <asp:CheckBox ID="CheckBox32" runat="server" /></div>
    <div><span class="cap">Check Box 33</span> <asp:CheckBox ID="CheckBox33" runat="server" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><span class="cap">Q 6 Answer 4</span> <asp:TextBox ID="Q6Answer4" runat="server" /></div>
    <div><span class="cap">Q 10 Answer 3</span> <asp:TextBox ID="Q10Answer3" runat="server" /></div>
    <div><span class="cap">Q 10 Answer 2</span> <asp:TextBox ID="Q10Answer2" runat="server" /></div>
    <div><span class="cap">Q 10 Answer 1</span> <asp:TextBox ID="Q10Answer1" runat="server" /></div>
    <div><span class="cap">Q 2 Score</span> <asp:TextBox ID="Q2Score" runat="server" /></div>
    <div><span class="cap">Q 2 Answer 1 Weight</span> <asp:TextBox ID="Q2Answer1Weight" runat="server" /></div>
    <div><span class="cap">Q 2 Answer 2 Weight</span> <asp:TextBox ID="Q2Answer2Weight" runat="server" /></div>
    <div><span class="cap">Q 2 Answer 3 Weight</span> <asp:TextBox ID="Q2Answer3Weight" runat="server" /></div>
    <div><span class="cap">Q 2 Answer 4 Weight</span> <asp:TextBox ID="Q2Answer4Weight" runat="server" /></div>
    <div><span class="cap">Q 2 Answer 5 Weight</span> <asp:TextBox ID="Q2Answer5Weight" runat="server" /></div>
    <div><span class="cap">Q 3 Answer 1 Weight</span> <asp:TextBox ID="Q3Answer1Weight" runat="server" /></div>
    <div><span class="cap">Q 3 Answer 2 Weight</span> <asp:TextBox ID="Q3Answer2Weight" runat="server" /></div>
    <div><span class="cap">Q 3 Answer 3 Weight</span> <asp:TextBox ID="Q3Answer3Weight" runat="server" /></div>
    <div><span class="cap">Q 3 Answer 4 Weight</span> <asp:TextBox ID="Q3Answer4Weight" runat="server" /></div>
    <div><span class="cap">Q 3 Answer 5 Weight</span> <asp:TextBox ID="Q3Answer5Weight" runat="server" /></div>
    <div><span class="cap">Q 4 Answer 1 Weight</span> <asp:TextBox ID="Q4Answer1Weight" runat="server" /></div>
    <div><span class="cap">Q 4 Answer 2 Weight</span> <asp:TextBox ID="Q4Answer2Weight" runat="server" /></div>
    <div><span class="cap">Q 4 Answer 5 Weight</span> <asp:TextBox ID="Q4Answer5Weight" runat="server" /></div>
    <div><span class="cap">Q 4 Answer 4 Weight</span> <asp:TextBox ID="Q4Answer4Weight" runat="server" /></div>
    <div><span class="cap">Q 4 Answer 3 Weight</span> <asp:TextBox ID="Q4Answer3Weight" runat="server" /></div>
    <div><span class="cap">Q 3 Score</span> <asp:TextBox ID="Q3Score" runat="server" /></div>
    <div><span class="cap">Q 4 Score</span> <asp:TextBox ID="Q4Score" runat="server" /></div>
    <div><span class="cap">Q 5 Score</span> <asp:TextBox ID="Q5Score" runat="server" /></div>
    <div><span class="cap">Q 6 Score</span> <asp:TextBox ID="Q6Score" runat="server" /></div>
    <div><span class="cap">Q 7 Score</span> <asp:TextBox ID="Q7Score" runat="server" /></div>
    <div><span class="cap">Q 5 Answer 3 Weight</span> <asp:TextBox ID="Q5Answer3Weight" runat="server" /></div>
    <div><span class="cap">Q 5 Answer 2 Weight</span> <asp:TextBox ID="Q5Answer2Weight" runat="server" /></div>
    <div><span class="cap">Q 5 Answer 1 Weight</span> <asp:TextBox ID="Q5Answer1Weight" runat="server" /></div>
    <div><span class="cap">Q 8 Score</span> <asp:TextBox ID="Q8Score" runat="server" /></div>
    <div><span class="cap">Q 5 Answer 4 Weight</span> <asp:TextBox ID="Q5Answer4Weight" runat="server" /></div>
    <div><span class="cap">Q 7 Answer 4 Weight</span> <asp:TextBox ID="Q7Answer4Weight" runat="server" /></div>
    <div><span class="cap">Q 6 Answer 4 Weight</span> <asp:TextBox ID="Q6Answer4Weight" runat="server" /></div>
    <div><span class="cap">Q 6 Answer 3 Weight</span> <asp:TextBox ID="Q6Answer3Weight" runat="server" /></div>
    <div><span class="cap">Q 7 Answer 3 Weight</span> <asp:TextBox ID="Q7Answer3Weight" runat="server" /></div>
    <div><span class="cap">Q 8 Answer 2 Weight</span> <asp:TextBox ID="Q8Answer2Weight" runat="server" /></div>
    <div><span class="cap">Q 7 Answer 2 Weight</span> <asp:TextBox ID="Q7Answer2Weight" runat="server" /></div>
    <div><span class="cap">Q 6 Answer 2 Weight</span> <asp:TextBox ID="Q6Answer2Weight" runat="server" /></div>
    <div><span class="cap">Q 8 Answer 1 Weight</span> <asp:TextBox ID="Q8Answer1Weight" runat="server" /></div>
    <div><span class="cap">Q 7 Answer 1 Weight</span> <asp:TextBox ID="Q7Answer1Weight" runat="server" /></div>
    <div><span class="cap">Q 6 Answer 1 Weight</span> <asp:TextBox ID="Q6Answer1Weight" runat="server" /></div>
    <div><span class="cap">Q 8 Answer 3 Weight</span> <asp:TextBox ID="Q8Answer3Weight" runat="server" /></div>
    <div><span class="cap">Q 8 Answer 4 Weight</span> <asp:TextBox ID="Q8Answer4Weight" runat="server" /></div>
    <div><asp:Button ID="TrySurvey" runat="server" Text="Try Survey" /></div>
    <div><asp:LinkButton ID="Linkbutton1" runat="server" Text="Survey Console" /></div>
    <div><asp:Label ID="Label1" runat="server" Text="Survey Thank You Message" /> <asp:TextBox ID="ThankYouMessage" runat="server" /></div>
    <div><span class="cap">Q 1 Answer 1</span> <asp:TextBox ID="Q1Answer1" runat="server" /></div>
    <div><span class="cap">Q 1 Answer 2</span> <asp:TextBox ID="Q1Answer2" runat="server" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="Help" /></div>
  </form>
</body>
</html>
