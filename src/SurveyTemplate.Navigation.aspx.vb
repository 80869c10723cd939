' Handles the survey template page's navigation links and form helpers. Each click handler sends
' the browser to another page with Response.Redirect. LoadToolTips attaches guidance text to the
' score and answer-weight inputs, and SetFocus moves the cursor to a control once the page has
' loaded in the browser. The handlers share no state and rely only on the controls declared for
' the page.
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.Page
Imports System.Web.UI.WebControls


Partial Public Class SurveyTemplate
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Both this link and TrySurvey lead to Survey.aspx, so the template can be tried out from
    ''' either control.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        Response.Redirect("Survey.aspx")
    End Sub

    ''' <summary>
    ''' Sets hover text on the scoring inputs for questions 2 to 8. ToolTip renders as the HTML
    ''' title attribute, so this must run before the page renders for the text to reach the browser.
    ''' </summary>
    Public Sub LoadToolTips()
        ' The score is the points for the whole question, and each weight is a percentage of that
        ' score. For example, a score of 10 with a 40% weight makes that answer worth 4 points,
        ' which is what the tooltip text tells the author.
        Q2Score.ToolTip = "Question Score: Enter the number of Points given to this Question."
        Q2Answer1Weight.ToolTip = "Answer Weight: Enter the % of the Question Score this answer is worth."
        Q2Answer2Weight.ToolTip = "Answer Weight: Enter the % of the Question Score this answer is worth."
        Q2Answer3Weight.ToolTip = "Answer Weight: Enter the % of the Question Score this answer is worth."
        Q2Answer4Weight.ToolTip = "Answer Weight: Enter the % of the Question Score this answer is worth."
        Q2Answer5Weight.ToolTip = "Answer Weight: Enter the % of the Question Score this answer is worth."

        Q3Score.ToolTip = "Question Score: Enter the number of Points given to this Question."
        Q3Answer1Weight.ToolTip = "Answer Weight: Enter the % of the Question Score this answer is worth."
        Q3Answer2Weight.ToolTip = "Answer Weight: Enter the % of the Question Score this answer is worth."
        Q3Answer3Weight.ToolTip = "Answer Weight: Enter the % of the Question Score this answer is worth."
        Q3Answer4Weight.ToolTip = "Answer Weight: Enter the % of the Question Score this answer is worth."
        Q3Answer5Weight.ToolTip = "Answer Weight: Enter the % of the Question Score this answer is worth."

        Q4Score.ToolTip = "Question Score: Enter the number of Points given to this Question."
        Q4Answer1Weight.ToolTip = "Answer Weight: Enter the % of the Question Score this answer is worth."
        Q4Answer2Weight.ToolTip = "Answer Weight: Enter the % of the Question Score this answer is worth."
        Q4Answer3Weight.ToolTip = "Answer Weight: Enter the % of the Question Score this answer is worth."
        Q4Answer4Weight.ToolTip = "Answer Weight: Enter the % of the Question Score this answer is worth."
        Q4Answer5Weight.ToolTip = "Answer Weight: Enter the % of the Question Score this answer is worth."


        ' From question 5 on, each question has four answer-weight boxes instead of the five used
        ' by questions 2 to 4, so adding another answer here needs a matching control.
        Q5Score.ToolTip = "Question Score: Enter the number of Points given to this Question."
        Q5Answer1Weight.ToolTip = "Answer Weight: Enter the % of the Question Score this answer is worth."
        Q5Answer2Weight.ToolTip = "Answer Weight: Enter the % of the Question Score this answer is worth."
        Q5Answer3Weight.ToolTip = "Answer Weight: Enter the % of the Question Score this answer is worth."
        Q5Answer4Weight.ToolTip = "Answer Weight: Enter the % of the Question Score this answer is worth."

        Q6Score.ToolTip = "Question Score: Enter the number of Points given to this Question."
        Q6Answer1Weight.ToolTip = "Answer Weight: Enter the % of the Question Score this answer is worth."
        Q6Answer2Weight.ToolTip = "Answer Weight: Enter the % of the Question Score this answer is worth."
        Q6Answer3Weight.ToolTip = "Answer Weight: Enter the % of the Question Score this answer is worth."
        Q6Answer4Weight.ToolTip = "Answer Weight: Enter the % of the Question Score this answer is worth."

        Q7Score.ToolTip = "Question Score: Enter the number of Points given to this Question."
        Q7Answer1Weight.ToolTip = "Answer Weight: Enter the % of the Question Score this answer is worth."
        Q7Answer2Weight.ToolTip = "Answer Weight: Enter the % of the Question Score this answer is worth."
        Q7Answer3Weight.ToolTip = "Answer Weight: Enter the % of the Question Score this answer is worth."
        Q7Answer4Weight.ToolTip = "Answer Weight: Enter the % of the Question Score this answer is worth."

        Q8Score.ToolTip = "Question Score: Enter the number of Points given to this Question."
        Q8Answer1Weight.ToolTip = "Answer Weight: Enter the % of the Question Score this answer is worth."
        Q8Answer2Weight.ToolTip = "Answer Weight: Enter the % of the Question Score this answer is worth."
        Q8Answer3Weight.ToolTip = "Answer Weight: Enter the % of the Question Score this answer is worth."
        Q8Answer4Weight.ToolTip = "Answer Weight: Enter the % of the Question Score this answer is worth."

    End Sub
    Private Sub TrySurvey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrySurvey.Click
        Response.Redirect("Survey.aspx")
    End Sub

    Private Sub Linkbutton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton1.Click
        Response.Redirect("SurveyConsole.aspx")
    End Sub

    ''' <summary>
    ''' Focus is set by script in the browser because a server control cannot move the cursor during
    ''' postback processing.
    ''' </summary>
    Private Sub SetFocus(ByVal ctrl As Control)
        ' ClientID is used instead of ID because naming containers can prefix the rendered id, and
        ' getElementById needs the exact rendered value.
        Dim focusScript As String = "<script language='javascript'>document.getElementById('" + ctrl.ClientID + "').focus();</script>"
        ' Startup scripts are emitted just before the form closes, so the target element already
        ' exists when the script runs. Because the key FocusScript is fixed, a second call in the
        ' same request is ignored and the first control keeps focus.
        Page.RegisterStartupScript("FocusScript", focusScript)
    End Sub


    ''' <summary>
    ''' The help, profile and password handlers below only redirect and pass no state to the target
    ''' pages.
    ''' </summary>
    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")

    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        Response.Redirect("ChangePassword.aspx")
    End Sub
End Class
