<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.SurveyTemplate" %>
<html>
<head>
  <title>SurveyTemplate</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" /></div>
    <div><asp:LinkButton ID="ChangeSettings" runat="server" Text="ChangeSettings" /></div>
    <div><asp:LinkButton ID="ChangePassword" runat="server" Text="ChangePassword" /></div>
    <div><asp:Button ID="Logout" runat="server" Text="Logout" /></div>
    <div><asp:LinkButton ID="MainConsole" runat="server" Text="MainConsole" /></div>
    <div><asp:Button ID="NextPage" runat="server" Text="NextPage" /></div>
    <div><span class="cap">TextBox2</span> <asp:TextBox ID="TextBox2" runat="server" /></div>
    <div><span class="cap">Answer9</span> <asp:TextBox ID="Answer9" runat="server" /></div>
    <div><span class="cap">EAModule</span> <asp:DropDownList ID="EAModule" runat="server" /></div>
    <div><span class="cap">EAModuleID</span> <asp:TextBox ID="EAModuleID" runat="server" /></div>
    <div><asp:Label ID="Questionlable11" runat="server" /></div>
    <div><span class="cap">Question1</span> <asp:TextBox ID="Question1" runat="server" /></div>
    <div><span class="cap">Question2</span> <asp:TextBox ID="Question2" runat="server" /></div>
    <div><span class="cap">SurveyName</span> <asp:TextBox ID="SurveyName" runat="server" /></div>
    <div><span class="cap">Question3</span> <asp:TextBox ID="Question3" runat="server" /></div>
    <div><span class="cap">Question4</span> <asp:TextBox ID="Question4" runat="server" /></div>
    <div><span class="cap">Question5</span> <asp:TextBox ID="Question5" runat="server" /></div>
    <div><span class="cap">Question8</span> <asp:TextBox ID="Question8" runat="server" /></div>
    <div><span class="cap">Question7</span> <asp:TextBox ID="Question7" runat="server" /></div>
    <div><span class="cap">Question6</span> <asp:TextBox ID="Question6" runat="server" /></div>
    <div><span class="cap">Question9</span> <asp:TextBox ID="Question9" runat="server" /></div>
    <div><span class="cap">Question10</span> <asp:TextBox ID="Question10" runat="server" /></div>
    <div><span class="cap">Q2Answer1</span> <asp:TextBox ID="Q2Answer1" runat="server" /></div>
    <div><span class="cap">Q2Answer2</span> <asp:TextBox ID="Q2Answer2" runat="server" /></div>
    <div><span class="cap">Q2Answer4</span> <asp:TextBox ID="Q2Answer4" runat="server" /></div>
    <div><span class="cap">Q2Answer5</span> <asp:TextBox ID="Q2Answer5" runat="server" /></div>
    <div><span class="cap">Q2Answer3</span> <asp:TextBox ID="Q2Answer3" runat="server" /></div>
    <div><span class="cap">Q3Answer1</span> <asp:TextBox ID="Q3Answer1" runat="server" /></div>
    <div><span class="cap">Q3Answer2</span> <asp:TextBox ID="Q3Answer2" runat="server" /></div>
    <div><span class="cap">Q3Answer3</span> <asp:TextBox ID="Q3Answer3" runat="server" /></div>
    <div><span class="cap">Q3Answer4</span> <asp:TextBox ID="Q3Answer4" runat="server" /></div>
    <div><span class="cap">Q3Answer5</span> <asp:TextBox ID="Q3Answer5" runat="server" /></div>
    <div><span class="cap">Q4Answer1</span> <asp:TextBox ID="Q4Answer1" runat="server" /></div>
    <div><span class="cap">Q4Answer2</span> <asp:TextBox ID="Q4Answer2" runat="server" /></div>
    <div><span class="cap">Q4Answer3</span> <asp:TextBox ID="Q4Answer3" runat="server" /></div>
    <div><span class="cap">Q4Answer4</span> <asp:TextBox ID="Q4Answer4" runat="server" /></div>
    <div><span class="cap">Q4Answer5</span> <asp:TextBox ID="Q4Answer5" runat="server" /></div>
    <div><span class="cap">Q7Answer2</span> <asp:TextBox ID="Q7Answer2" runat="server" /></div>
    <div><span class="cap">Q5Answer1</span> <asp:TextBox ID="Q5Answer1" runat="server" /></div>
    <div><span class="cap">Q5Answer2</span> <asp:TextBox ID="Q5Answer2" runat="server" /></div>
    <div><span class="cap">Q5Answer3</span> <asp:TextBox ID="Q5Answer3" runat="server" /></div>
    <div><span class="cap">Q6Answer1</span> <asp:TextBox ID="Q6Answer1" runat="server" /></div>
    <div><span class="cap">Q7Answer3</span> <asp:TextBox ID="Q7Answer3" runat="server" /></div>
    <div><span class="cap">Q7Answer1</span> <asp:TextBox ID="Q7Answer1" runat="server" /></div>
    <div><span class="cap">Q6Answer2</span> <asp:TextBox ID="Q6Answer2" runat="server" /></div>
    <div><span class="cap">Q6Answer3</span> <asp:TextBox ID="Q6Answer3" runat="server" /></div>
    <div><span class="cap">Q6Anser4</span> <asp:TextBox ID="Q6Anser4" runat="server" /></div>
    <div><span class="cap">Q5Answer4</span> <asp:TextBox ID="Q5Answer4" runat="server" /></div>
    <div><span class="cap">Q8Answer1</span> <asp:TextBox ID="Q8Answer1" runat="server" /></div>
    <div><span class="cap">Q7Answer4</span> <asp:TextBox ID="Q7Answer4" runat="server" /></div>
    <div><span class="cap">Q8Answer2</span> <asp:TextBox ID="Q8Answer2" runat="server" /></div>
    <div><span class="cap">Q8Answer4</span> <asp:TextBox ID="Q8Answer4" runat="server" /></div>
    <div><span class="cap">Q8Answer3</span> <asp:TextBox ID="Q8Answer3" runat="server" /></div>
    <div><span class="cap">CheckBox31</span> <asp:CheckBox ID="CheckBox31" runat="server" /></div>
    <div><span class="cap">CheckBox32</span> <asp:CheckBox ID="CheckBox32" runat="server" /></div>
    <div><span class="cap">CheckBox33</span> <asp:CheckBox ID="CheckBox33" runat="server" /></div>
    <div><asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" /></div>
    <div><span class="cap">Q6Answer4</span> <asp:TextBox ID="Q6Answer4" runat="server" /></div>
    <div><span class="cap">Q10Answer3</span> <asp:TextBox ID="Q10Answer3" runat="server" /></div>
    <div><span class="cap">Q10Answer2</span> <asp:TextBox ID="Q10Answer2" runat="server" /></div>
    <div><span class="cap">Q10Answer1</span> <asp:TextBox ID="Q10Answer1" runat="server" /></div>
    <div><span class="cap">Q2Score</span> <asp:TextBox ID="Q2Score" runat="server" /></div>
    <div><span class="cap">Q2Answer1Weight</span> <asp:TextBox ID="Q2Answer1Weight" runat="server" /></div>
    <div><span class="cap">Q2Answer2Weight</span> <asp:TextBox ID="Q2Answer2Weight" runat="server" /></div>
    <div><span class="cap">Q2Answer3Weight</span> <asp:TextBox ID="Q2Answer3Weight" runat="server" /></div>
    <div><span class="cap">Q2Answer4Weight</span> <asp:TextBox ID="Q2Answer4Weight" runat="server" /></div>
    <div><span class="cap">Q2Answer5Weight</span> <asp:TextBox ID="Q2Answer5Weight" runat="server" /></div>
    <div><span class="cap">Q3Answer1Weight</span> <asp:TextBox ID="Q3Answer1Weight" runat="server" /></div>
    <div><span class="cap">Q3Answer2Weight</span> <asp:TextBox ID="Q3Answer2Weight" runat="server" /></div>
    <div><span class="cap">Q3Answer3Weight</span> <asp:TextBox ID="Q3Answer3Weight" runat="server" /></div>
    <div><span class="cap">Q3Answer4Weight</span> <asp:TextBox ID="Q3Answer4Weight" runat="server" /></div>
    <div><span class="cap">Q3Answer5Weight</span> <asp:TextBox ID="Q3Answer5Weight" runat="server" /></div>
    <div><span class="cap">Q4Answer1Weight</span> <asp:TextBox ID="Q4Answer1Weight" runat="server" /></div>
    <div><span class="cap">Q4Answer2Weight</span> <asp:TextBox ID="Q4Answer2Weight" runat="server" /></div>
    <div><span class="cap">Q4Answer5Weight</span> <asp:TextBox ID="Q4Answer5Weight" runat="server" /></div>
    <div><span class="cap">Q4Answer4Weight</span> <asp:TextBox ID="Q4Answer4Weight" runat="server" /></div>
    <div><span class="cap">Q4Answer3Weight</span> <asp:TextBox ID="Q4Answer3Weight" runat="server" /></div>
    <div><span class="cap">Q3Score</span> <asp:TextBox ID="Q3Score" runat="server" /></div>
    <div><span class="cap">Q4Score</span> <asp:TextBox ID="Q4Score" runat="server" /></div>
    <div><span class="cap">Q5Score</span> <asp:TextBox ID="Q5Score" runat="server" /></div>
    <div><span class="cap">Q6Score</span> <asp:TextBox ID="Q6Score" runat="server" /></div>
    <div><span class="cap">Q7Score</span> <asp:TextBox ID="Q7Score" runat="server" /></div>
    <div><span class="cap">Q5Answer3Weight</span> <asp:TextBox ID="Q5Answer3Weight" runat="server" /></div>
    <div><span class="cap">Q5Answer2Weight</span> <asp:TextBox ID="Q5Answer2Weight" runat="server" /></div>
    <div><span class="cap">Q5Answer1Weight</span> <asp:TextBox ID="Q5Answer1Weight" runat="server" /></div>
    <div><span class="cap">Q8Score</span> <asp:TextBox ID="Q8Score" runat="server" /></div>
    <div><span class="cap">Q5Answer4Weight</span> <asp:TextBox ID="Q5Answer4Weight" runat="server" /></div>
    <div><span class="cap">Q7Answer4Weight</span> <asp:TextBox ID="Q7Answer4Weight" runat="server" /></div>
    <div><span class="cap">Q6Answer4Weight</span> <asp:TextBox ID="Q6Answer4Weight" runat="server" /></div>
    <div><span class="cap">Q6Answer3Weight</span> <asp:TextBox ID="Q6Answer3Weight" runat="server" /></div>
    <div><span class="cap">Q7Answer3Weight</span> <asp:TextBox ID="Q7Answer3Weight" runat="server" /></div>
    <div><span class="cap">Q8Answer2Weight</span> <asp:TextBox ID="Q8Answer2Weight" runat="server" /></div>
    <div><span class="cap">Q7Answer2Weight</span> <asp:TextBox ID="Q7Answer2Weight" runat="server" /></div>
    <div><span class="cap">Q6Answer2Weight</span> <asp:TextBox ID="Q6Answer2Weight" runat="server" /></div>
    <div><span class="cap">Q8Answer1Weight</span> <asp:TextBox ID="Q8Answer1Weight" runat="server" /></div>
    <div><span class="cap">Q7Answer1Weight</span> <asp:TextBox ID="Q7Answer1Weight" runat="server" /></div>
    <div><span class="cap">Q6Answer1Weight</span> <asp:TextBox ID="Q6Answer1Weight" runat="server" /></div>
    <div><span class="cap">Q8Answer3Weight</span> <asp:TextBox ID="Q8Answer3Weight" runat="server" /></div>
    <div><span class="cap">Q8Answer4Weight</span> <asp:TextBox ID="Q8Answer4Weight" runat="server" /></div>
    <div><asp:Button ID="TrySurvey" runat="server" Text="TrySurvey" /></div>
    <div><asp:LinkButton ID="Linkbutton1" runat="server" Text="Linkbutton1" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><span class="cap">ThankYouMessage</span> <asp:TextBox ID="ThankYouMessage" runat="server" /></div>
    <div><span class="cap">Q1Answer1</span> <asp:TextBox ID="Q1Answer1" runat="server" /></div>
    <div><span class="cap">Q1Answer2</span> <asp:TextBox ID="Q1Answer2" runat="server" /></div>
    <div><asp:LinkButton ID="HelpLink" runat="server" Text="HelpLink" /></div>
  </form>
</body>
</html>
