' Loads survey 1's name, thank-you message, questions, question scores, answer choices and answer
' weights, and writes each value into a fixed label on the page. Page_Load does all of it on the
' first request only. It first sends contact logins away, then runs three EAGet queries in turn
' (survey, questions, answers). Each query uses a freshly created late-bound component, and each
' ADO recordset is walked to its end and then closed. Questions are placed by their order field
' and answers by their question ID and value order, so a value lands on the label whose name
' carries those numbers. Option Strict Off lets Session values and recordset fields be compared
' and assigned without casts.
Option Strict Off
Option Explicit On

Partial Public Class SurveyTemplate
    Inherits System.Web.UI.Page

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' InitializeComponent has an empty body, so this handler adds nothing to page initialisation
    ''' beyond the call itself.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' All loading happens here, in this order: error mode, login check, tooltips, then the three
    ''' queries on first load only, then the language check.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' When the Tracing session value is "False", any runtime error later in this method jumps
        ' straight to NextStep. That skips every remaining query and the Translate call. For any
        ' other Tracing value, errors are not caught here and propagate out of the page.
        If Session("Tracing") = "False" Then On Error GoTo NextStep
        ' Logins of type Contact or LDAP-Contact are sent to the page stored in ConsolePage. The
        ' single-argument Response.Redirect ends the response, so none of the loading below runs
        ' for them.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then Response.Redirect(Session("ConsolePage"))
        LoadToolTips()
        Dim rstSurvey As ADODB.Recordset
        Dim objEAData As Object
        ' The three queries run only on the first request. On postbacks the labels keep the text
        ' set here through view state, so no data is fetched again.
        If Page.IsPostBack = False Then
            objEAData = CreateObject("EasyAccess.biz")

            ' The filter is fixed at SurveyID = 1, sorted by SurveyID, with the fourth argument
            ' set to 1. The last three arguments pass the session's login type, login ID and
            ' session ID through to the component.
            rstSurvey = objEAData.EAGet("Survey", "SurveyName, SurveyThankYouMessage", "SurveyID = 1", 1, "SurveyID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' If no record available then exit sub
            If rstSurvey.EOF Then
                ' Leaving here also skips the language check below, because that check sits after
                ' this block. With no survey row, neither the questions nor the answers are loaded
                ' and Translate is not called.
                rstSurvey.Close()
                objEAData = Nothing
                Exit Sub
            Else
                ' At this point the recordset has at least one row, so moving to the first row is
                ' valid.
                rstSurvey.MoveFirst()
            End If

            ' Each of the two values replaces the markup text only when the column is not null. A
            ' null name or message leaves that label as the markup set it.
            If Not IsDBNull(rstSurvey.Fields("SurveyName").Value) Then SurveyName.Text = rstSurvey.Fields("SurveyName").Value
            If Not IsDBNull(rstSurvey.Fields("SurveyThankYouMessage").Value) Then ThankYouMessage.Text = rstSurvey.Fields("SurveyThankYouMessage").Value
            rstSurvey.Close()
            ' The component reference is dropped after each query and a new one is created for the
            ' next. No component object is shared between the three queries.
            objEAData = Nothing

            'retrieve each questions for the particular survey according to order
            objEAData = CreateObject("EasyAccess.biz")

            ' The rows come sorted by SurveyQuestionID, but placement below uses
            ' SurveyQuestionOrder. Each question therefore lands on the label for its order,
            ' whatever order the rows arrive in.
            rstSurvey = objEAData.EAGet("SurveyQuestion", "SurveyQuestion, SurveyQuestionOrder, QuestionScore", "SurveyID = 1", 1000, "SurveyQuestionID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' MoveFirst is called only when the result has rows. If survey 1 has no question rows,
            ' the question labels keep what the markup set.
            If Not rstSurvey.EOF Then rstSurvey.MoveFirst()

            ' Each row's order value is compared against 1 to 10 in turn, and at most one
            ' comparison matches. If two rows share an order value, the later row in
            ' SurveyQuestionID order overwrites the earlier one. Example: a row with order 3, text
            ' "Was the call answered quickly?" and score 2 sets Question3 to that text and Q3Score
            ' to "2".
            Do While Not rstSurvey.EOF
                ' Only the order column is tested for null. The question text and score are
                ' assigned as they come from the row, and an order outside 1 to 10 matches no
                ' branch and sets nothing.
                If Not IsDBNull(rstSurvey.Fields("SurveyQuestionOrder").Value) Then
                    ' Orders 1, 9 and 10 set only the question text. Orders 2 to 8 also set a
                    ' score label, so the score column is read only for those orders.
                    If rstSurvey.Fields("SurveyQuestionOrder").Value = 1 Then
                        Question1.Text = rstSurvey.Fields("SurveyQuestion").Value
                    End If
                    If rstSurvey.Fields("SurveyQuestionOrder").Value = 2 Then
                        Question2.Text = rstSurvey.Fields("SurveyQuestion").Value
                        Q2Score.Text = rstSurvey.Fields("QuestionScore").Value
                    End If
                    If rstSurvey.Fields("SurveyQuestionOrder").Value = 3 Then
                        Question3.Text = rstSurvey.Fields("SurveyQuestion").Value
                        Q3Score.Text = rstSurvey.Fields("QuestionScore").Value
                    End If
                    If rstSurvey.Fields("SurveyQuestionOrder").Value = 4 Then
                        Question4.Text = rstSurvey.Fields("SurveyQuestion").Value
                        Q4Score.Text = rstSurvey.Fields("QuestionScore").Value
                    End If
                    If rstSurvey.Fields("SurveyQuestionOrder").Value = 5 Then
                        Question5.Text = rstSurvey.Fields("SurveyQuestion").Value
                        Q5Score.Text = rstSurvey.Fields("QuestionScore").Value
                    End If
                    If rstSurvey.Fields("SurveyQuestionOrder").Value = 6 Then
                        Question6.Text = rstSurvey.Fields("SurveyQuestion").Value
                        Q6Score.Text = rstSurvey.Fields("QuestionScore").Value
                    End If
                    If rstSurvey.Fields("SurveyQuestionOrder").Value = 7 Then
                        Question7.Text = rstSurvey.Fields("SurveyQuestion").Value
                        Q7Score.Text = rstSurvey.Fields("QuestionScore").Value
                    End If
                    If rstSurvey.Fields("SurveyQuestionOrder").Value = 8 Then
                        Question8.Text = rstSurvey.Fields("SurveyQuestion").Value
                        Q8Score.Text = rstSurvey.Fields("QuestionScore").Value
                    End If
                    If rstSurvey.Fields("SurveyQuestionOrder").Value = 9 Then
                        Question9.Text = rstSurvey.Fields("SurveyQuestion").Value
                    End If
                    If rstSurvey.Fields("SurveyQuestionOrder").Value = 10 Then
                        Question10.Text = rstSurvey.Fields("SurveyQuestion").Value
                    End If
                End If
                ' Without this step EOF would never become true and the loop would not end.
                rstSurvey.MoveNext()
            Loop
            ' The question recordset is closed before the answer query reuses the same variable.
            rstSurvey.Close()
            objEAData = Nothing

            objEAData = CreateObject("EasyAccess.biz")

            ' The answers for survey 1 come sorted by SurveyAnswerID, and the fourth argument is
            ' 1000, as for the questions.
            rstSurvey = objEAData.EAGet("SurveyAnswer", "SurveyAnswer, ValueOrder, SurveyQuestionID, AnswerWeight", "SurveyID = 1", 1000, "SurveyAnswerID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' As with the questions, an empty answer result skips MoveFirst and the loop.
            If Not rstSurvey.EOF Then rstSurvey.MoveFirst()

            Do While Not rstSurvey.EOF
                ' A row with a null answer text is skipped completely, including its weight. The
                ' question ID, value order and weight columns are not tested for null.
                If Not IsDBNull(rstSurvey.Fields("SurveyAnswer").Value) Then
                    ' Answers are matched on SurveyQuestionID, not on the order number used to
                    ' place the questions. Question 1 has two answer slots and no weight labels,
                    ' so its AnswerWeight column is never read.
                    If rstSurvey.Fields("SurveyQuestionID").Value = 1 Then
                        If rstSurvey.Fields("ValueOrder").Value = 1 Then
                            Q1Answer1.Text = rstSurvey.Fields("SurveyAnswer").Value
                        End If
                        If rstSurvey.Fields("ValueOrder").Value = 2 Then
                            Q1Answer2.Text = rstSurvey.Fields("SurveyAnswer").Value
                        End If
                    End If
                    ' For question IDs 2, 3 and 4, value orders 1 to 5 each set an answer label
                    ' and its weight label. Example: a row with question ID 3, value order 2,
                    ' answer "Agree" and weight 4 sets Q3Answer2 to "Agree" and Q3Answer2Weight to
                    ' "4".
                    If rstSurvey.Fields("SurveyQuestionID").Value = 2 Then
                        If rstSurvey.Fields("ValueOrder").Value = 1 Then
                            Q2Answer1.Text = rstSurvey.Fields("SurveyAnswer").Value
                            Q2Answer1Weight.Text = rstSurvey.Fields("AnswerWeight").Value
                        End If
                        If rstSurvey.Fields("ValueOrder").Value = 2 Then
                            Q2Answer2.Text = rstSurvey.Fields("SurveyAnswer").Value
                            Q2Answer2Weight.Text = rstSurvey.Fields("AnswerWeight").Value
                        End If
                        If rstSurvey.Fields("ValueOrder").Value = 3 Then
                            Q2Answer3.Text = rstSurvey.Fields("SurveyAnswer").Value
                            Q2Answer3Weight.Text = rstSurvey.Fields("AnswerWeight").Value
                        End If
                        If rstSurvey.Fields("ValueOrder").Value = 4 Then
                            Q2Answer4.Text = rstSurvey.Fields("SurveyAnswer").Value
                            Q2Answer4Weight.Text = rstSurvey.Fields("AnswerWeight").Value
                        End If
                        If rstSurvey.Fields("ValueOrder").Value = 5 Then
                            Q2Answer5.Text = rstSurvey.Fields("SurveyAnswer").Value
                            Q2Answer5Weight.Text = rstSurvey.Fields("AnswerWeight").Value
                        End If
                    End If
                    If rstSurvey.Fields("SurveyQuestionID").Value = 3 Then
                        If rstSurvey.Fields("ValueOrder").Value = 1 Then
                            Q3Answer1.Text = rstSurvey.Fields("SurveyAnswer").Value
                            Q3Answer1Weight.Text = rstSurvey.Fields("AnswerWeight").Value
                        End If
                        If rstSurvey.Fields("ValueOrder").Value = 2 Then
                            Q3Answer2.Text = rstSurvey.Fields("SurveyAnswer").Value
                            Q3Answer2Weight.Text = rstSurvey.Fields("AnswerWeight").Value
                        End If
                        If rstSurvey.Fields("ValueOrder").Value = 3 Then
                            Q3Answer3.Text = rstSurvey.Fields("SurveyAnswer").Value
                            Q3Answer3Weight.Text = rstSurvey.Fields("AnswerWeight").Value
                        End If
                        If rstSurvey.Fields("ValueOrder").Value = 4 Then
                            Q3Answer4.Text = rstSurvey.Fields("SurveyAnswer").Value
                            Q3Answer4Weight.Text = rstSurvey.Fields("AnswerWeight").Value
                        End If
                        If rstSurvey.Fields("ValueOrder").Value = 5 Then
                            Q3Answer5.Text = rstSurvey.Fields("SurveyAnswer").Value
                            Q3Answer5Weight.Text = rstSurvey.Fields("AnswerWeight").Value
                        End If
                    End If
                    If rstSurvey.Fields("SurveyQuestionID").Value = 4 Then
                        If rstSurvey.Fields("ValueOrder").Value = 1 Then
                            Q4Answer1.Text = rstSurvey.Fields("SurveyAnswer").Value
                            Q4Answer1Weight.Text = rstSurvey.Fields("AnswerWeight").Value
                        End If
                        If rstSurvey.Fields("ValueOrder").Value = 2 Then
                            Q4Answer2.Text = rstSurvey.Fields("SurveyAnswer").Value
                            Q4Answer2Weight.Text = rstSurvey.Fields("AnswerWeight").Value
                        End If
                        If rstSurvey.Fields("ValueOrder").Value = 3 Then
                            Q4Answer3.Text = rstSurvey.Fields("SurveyAnswer").Value
                            Q4Answer3Weight.Text = rstSurvey.Fields("AnswerWeight").Value
                        End If
                        If rstSurvey.Fields("ValueOrder").Value = 4 Then
                            Q4Answer4.Text = rstSurvey.Fields("SurveyAnswer").Value
                            Q4Answer4Weight.Text = rstSurvey.Fields("AnswerWeight").Value
                        End If
                        If rstSurvey.Fields("ValueOrder").Value = 5 Then
                            Q4Answer5.Text = rstSurvey.Fields("SurveyAnswer").Value
                            Q4Answer5Weight.Text = rstSurvey.Fields("AnswerWeight").Value
                        End If
                    End If
                    ' Question IDs 5 to 8 have only four answer slots each. A row with value order
                    ' 5 for these IDs matches no branch and sets nothing.
                    If rstSurvey.Fields("SurveyQuestionID").Value = 5 Then
                        If rstSurvey.Fields("ValueOrder").Value = 1 Then
                            Q5Answer1.Text = rstSurvey.Fields("SurveyAnswer").Value
                            Q5Answer1Weight.Text = rstSurvey.Fields("AnswerWeight").Value
                        End If
                        If rstSurvey.Fields("ValueOrder").Value = 2 Then
                            Q5Answer2.Text = rstSurvey.Fields("SurveyAnswer").Value
                            Q5Answer2Weight.Text = rstSurvey.Fields("AnswerWeight").Value
                        End If
                        If rstSurvey.Fields("ValueOrder").Value = 3 Then
                            Q5Answer3.Text = rstSurvey.Fields("SurveyAnswer").Value
                            Q5Answer3Weight.Text = rstSurvey.Fields("AnswerWeight").Value
                        End If
                        If rstSurvey.Fields("ValueOrder").Value = 4 Then
                            Q5Answer4.Text = rstSurvey.Fields("SurveyAnswer").Value
                            Q5Answer4Weight.Text = rstSurvey.Fields("AnswerWeight").Value
                        End If
                    End If
                    If rstSurvey.Fields("SurveyQuestionID").Value = 6 Then
                        If rstSurvey.Fields("ValueOrder").Value = 1 Then
                            Q6Answer1.Text = rstSurvey.Fields("SurveyAnswer").Value
                            Q6Answer1Weight.Text = rstSurvey.Fields("AnswerWeight").Value
                        End If
                        If rstSurvey.Fields("ValueOrder").Value = 2 Then
                            Q6Answer2.Text = rstSurvey.Fields("SurveyAnswer").Value
                            Q6Answer2Weight.Text = rstSurvey.Fields("AnswerWeight").Value
                        End If
                        If rstSurvey.Fields("ValueOrder").Value = 3 Then
                            Q6Answer3.Text = rstSurvey.Fields("SurveyAnswer").Value
                            Q6Answer3Weight.Text = rstSurvey.Fields("AnswerWeight").Value
                        End If
                        If rstSurvey.Fields("ValueOrder").Value = 4 Then
                            Q6Answer4.Text = rstSurvey.Fields("SurveyAnswer").Value
                            Q6Answer4Weight.Text = rstSurvey.Fields("AnswerWeight").Value
                        End If
                    End If
                    If rstSurvey.Fields("SurveyQuestionID").Value = 7 Then
                        If rstSurvey.Fields("ValueOrder").Value = 1 Then
                            Q7Answer1.Text = rstSurvey.Fields("SurveyAnswer").Value
                            Q7Answer1Weight.Text = rstSurvey.Fields("AnswerWeight").Value
                        End If
                        If rstSurvey.Fields("ValueOrder").Value = 2 Then
                            Q7Answer2.Text = rstSurvey.Fields("SurveyAnswer").Value
                            Q7Answer2Weight.Text = rstSurvey.Fields("AnswerWeight").Value
                        End If
                        If rstSurvey.Fields("ValueOrder").Value = 3 Then
                            Q7Answer3.Text = rstSurvey.Fields("SurveyAnswer").Value
                            Q7Answer3Weight.Text = rstSurvey.Fields("AnswerWeight").Value
                        End If
                        If rstSurvey.Fields("ValueOrder").Value = 4 Then
                            Q7Answer4.Text = rstSurvey.Fields("SurveyAnswer").Value
                            Q7Answer4Weight.Text = rstSurvey.Fields("AnswerWeight").Value
                        End If
                    End If
                    ' Duplicate rows for the same question ID and value order overwrite each
                    ' other, and the last one in SurveyAnswerID order wins, as with the questions.
                    If rstSurvey.Fields("SurveyQuestionID").Value = 8 Then
                        If rstSurvey.Fields("ValueOrder").Value = 1 Then
                            Q8Answer1.Text = rstSurvey.Fields("SurveyAnswer").Value
                            Q8Answer1Weight.Text = rstSurvey.Fields("AnswerWeight").Value
                        End If
                        If rstSurvey.Fields("ValueOrder").Value = 2 Then
                            Q8Answer2.Text = rstSurvey.Fields("SurveyAnswer").Value
                            Q8Answer2Weight.Text = rstSurvey.Fields("AnswerWeight").Value
                        End If
                        If rstSurvey.Fields("ValueOrder").Value = 3 Then
                            Q8Answer3.Text = rstSurvey.Fields("SurveyAnswer").Value
                            Q8Answer3Weight.Text = rstSurvey.Fields("AnswerWeight").Value
                        End If
                        If rstSurvey.Fields("ValueOrder").Value = 4 Then
                            Q8Answer4.Text = rstSurvey.Fields("SurveyAnswer").Value
                            Q8Answer4Weight.Text = rstSurvey.Fields("AnswerWeight").Value
                        End If
                    End If
                    ' There is no branch for question ID 9, so its answer rows set nothing.
                    ' Question 10 has three answer slots and, like question 1, no weight labels.
                    If rstSurvey.Fields("SurveyQuestionID").Value = 10 Then
                        If rstSurvey.Fields("ValueOrder").Value = 1 Then
                            Q10Answer1.Text = rstSurvey.Fields("SurveyAnswer").Value
                        End If
                        If rstSurvey.Fields("ValueOrder").Value = 2 Then
                            Q10Answer2.Text = rstSurvey.Fields("SurveyAnswer").Value
                        End If
                        If rstSurvey.Fields("ValueOrder").Value = 3 Then
                            Q10Answer3.Text = rstSurvey.Fields("SurveyAnswer").Value
                        End If
                    End If
                End If
                ' MoveNext advances to the next row so that EOF is eventually reached and the loop
                ' ends.
                rstSurvey.MoveNext()
            Loop
            ' The answer recordset is closed and the last component reference is dropped once
            ' every row has been examined.
            rstSurvey.Close()
            objEAData = Nothing
        End If

        ' Translate is called only on the first request and only when the session language is not
        ' "English". Because this check comes after the loading block, it runs after the labels
        ' hold the database text. It is skipped when the survey row is missing, because of the
        ' early exit above.
        If Session("Language") <> "English" And Page.IsPostBack = False Then
            Translate()
        End If

' NextStep is the jump target for runtime errors when Tracing is "False". Reaching it ends the
' method, leaving whatever labels were already filled.
NextStep:
    End Sub

End Class
