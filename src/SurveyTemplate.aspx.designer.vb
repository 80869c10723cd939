Partial Public Class SurveyTemplate
    Inherits System.Web.UI.Page

    '''<summary>
    '''LinkButton2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LinkButton2 As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''ChangeSettings control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ChangeSettings As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''ChangePassword control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ChangePassword As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''Logout control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Logout As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''MainConsole control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents MainConsole As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''NextPage control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents NextPage As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''TextBox2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TextBox2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Answer9 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Answer9 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''EAModule control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents EAModule As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''EAModuleID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents EAModuleID As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Questionlable11 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Questionlable11 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Question1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Question1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Question2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Question2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''SurveyName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents SurveyName As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Question3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Question3 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Question4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Question4 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Question5 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Question5 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Question8 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Question8 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Question7 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Question7 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Question6 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Question6 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Question9 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Question9 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Question10 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Question10 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q2Answer1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q2Answer1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q2Answer2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q2Answer2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q2Answer4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q2Answer4 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q2Answer5 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q2Answer5 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q2Answer3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q2Answer3 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q3Answer1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q3Answer1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q3Answer2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q3Answer2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q3Answer3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q3Answer3 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q3Answer4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q3Answer4 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q3Answer5 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q3Answer5 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q4Answer1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q4Answer1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q4Answer2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q4Answer2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q4Answer3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q4Answer3 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q4Answer4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q4Answer4 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q4Answer5 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q4Answer5 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q7Answer2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q7Answer2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q5Answer1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q5Answer1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q5Answer2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q5Answer2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q5Answer3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q5Answer3 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q6Answer1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q6Answer1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q7Answer3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q7Answer3 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q7Answer1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q7Answer1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q6Answer2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q6Answer2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q6Answer3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q6Answer3 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q6Anser4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q6Anser4 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q5Answer4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q5Answer4 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q8Answer1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q8Answer1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q7Answer4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q7Answer4 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q8Answer2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q8Answer2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q8Answer4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q8Answer4 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q8Answer3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q8Answer3 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CheckBox31 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CheckBox31 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''CheckBox32 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CheckBox32 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''CheckBox33 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CheckBox33 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''ErrorMessage control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ErrorMessage As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''Q6Answer4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q6Answer4 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q10Answer3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q10Answer3 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q10Answer2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q10Answer2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q10Answer1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q10Answer1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q2Score control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q2Score As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q2Answer1Weight control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q2Answer1Weight As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q2Answer2Weight control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q2Answer2Weight As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q2Answer3Weight control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q2Answer3Weight As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q2Answer4Weight control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q2Answer4Weight As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q2Answer5Weight control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q2Answer5Weight As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q3Answer1Weight control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q3Answer1Weight As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q3Answer2Weight control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q3Answer2Weight As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q3Answer3Weight control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q3Answer3Weight As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q3Answer4Weight control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q3Answer4Weight As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q3Answer5Weight control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q3Answer5Weight As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q4Answer1Weight control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q4Answer1Weight As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q4Answer2Weight control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q4Answer2Weight As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q4Answer5Weight control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q4Answer5Weight As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q4Answer4Weight control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q4Answer4Weight As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q4Answer3Weight control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q4Answer3Weight As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q3Score control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q3Score As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q4Score control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q4Score As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q5Score control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q5Score As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q6Score control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q6Score As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q7Score control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q7Score As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q5Answer3Weight control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q5Answer3Weight As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q5Answer2Weight control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q5Answer2Weight As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q5Answer1Weight control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q5Answer1Weight As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q8Score control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q8Score As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q5Answer4Weight control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q5Answer4Weight As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q7Answer4Weight control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q7Answer4Weight As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q6Answer4Weight control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q6Answer4Weight As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q6Answer3Weight control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q6Answer3Weight As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q7Answer3Weight control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q7Answer3Weight As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q8Answer2Weight control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q8Answer2Weight As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q7Answer2Weight control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q7Answer2Weight As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q6Answer2Weight control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q6Answer2Weight As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q8Answer1Weight control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q8Answer1Weight As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q7Answer1Weight control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q7Answer1Weight As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q6Answer1Weight control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q6Answer1Weight As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q8Answer3Weight control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q8Answer3Weight As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q8Answer4Weight control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q8Answer4Weight As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''TrySurvey control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TrySurvey As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Linkbutton1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Linkbutton1 As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''Label1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ThankYouMessage control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ThankYouMessage As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q1Answer1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q1Answer1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Q1Answer2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Q1Answer2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''HelpLink control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents HelpLink As Global.System.Web.UI.WebControls.LinkButton

    Public Sub New()
    End Sub

End Class
