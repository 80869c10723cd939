Option Strict Off
Option Explicit On
Imports ADODB
Imports System.Web


''' <summary>
''' Runs one fixed survey, SurveyID 1, as a web form. On the first request Page_Load reads the
''' survey name, question texts and answer texts through a late-bound business object and fills the
''' page controls, and it stores each scored question's QuestionScore and each answer's AnswerWeight
''' in Session. SaveSurvey_Click reads those Session values back and checks that every scored
''' question has a box ticked. It then writes one SurveyResponse row and one SurveyResponseEntry row
''' per question, and finishes with three update statements that total the scores. Session links the
''' two steps, so a save works only after a first load in the same session has filled the keys; the
''' CheckedChanged handlers make each question's check boxes act as a single choice.
''' </summary>
Public Class Survey
    Inherits System.Web.UI.Page


#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' Runs before Load and only calls the empty InitializeComponent, so no control setup happens
    ''' at this stage.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Runs on every request. The drop-down and query-string defaults are applied each time, but
    ''' the survey, question and answer text and the Session score keys are loaded only on the first
    ''' request. Later postbacks rely on view state for control text and on Session for the scores.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Add set default LCID code

        Dim rs As ADODB.Recordset
        ' Late bound, which Option Strict Off allows. Each read below creates a fresh instance
        ' through CreateObject and drops the reference afterwards.
        Dim eaBiz As Object

        ' The handler is installed only when Session Tracing holds the text False. If the key is
        ' missing or holds any other value, errors propagate out of the page instead of being
        ' written to ErrorMessage.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        '*
        '****Add code to set the language LCID
        '*
        If Not IsNothing(Session("LCID")) Then
            ' A stored LCID of 0 is skipped, so the session keeps its current locale. Any other
            ' value sets the session culture, which also governs how numbers and dates are turned
            ' into text later in the same request.
            If Session("LCID") <> 0 Then
                Session.LCID = CType(Session("LCID"), Integer)
            End If
        End If
        ' The label keeps its text through view state, so it is blanked first; otherwise a message
        ' from an earlier postback would show again on this one.
        ErrorMessage.Text = ""

        ' The items survive postbacks in view state, so the list is built only once per page
        ' visit. Index 0 is a blank entry that stands for no module chosen, and there are seven
        ' entries in all.
        If EAModule.Items.Count < 1 Then
            EAModule.Items.Add("")
            EAModule.Items.Add("Incident")
            EAModule.Items.Add("Problem")
            EAModule.Items.Add("KnownError")
            EAModule.Items.Add("Change")
            EAModule.Items.Add("Task")
            EAModule.Items.Add("Project")
        End If 'Add drop down menu

        'Set default query string values.
        If IsNothing(EAModule.SelectedItem) Then EAModule.SelectedIndex = 0
        ' A query-string module is applied only while the selected entry is the blank one. It
        ' renames that entry's text instead of selecting a matching entry, so afterwards the list
        ' can show the same module twice. A module the user picked is never overwritten.
        If Not IsNothing(Request.QueryString("EAModule")) Then
            If EAModule.SelectedItem.Text = "" Then
                EAModule.SelectedItem.Text = Trim(Request.QueryString("EAModule"))
            End If
        End If
        ' Filled only while the box is empty, so a value the user typed survives postbacks.
        ' Clearing the box makes the next request refill it from the query string.
        If Not IsNothing(Request.QueryString("EAModuleID")) Then
            If EAModuleID.Text = "" Then
                EAModuleID.Text = Trim(Request.QueryString("EAModuleID"))
            End If
        End If

        ' Everything in this block runs only on the first request. Text set here is kept in view
        ' state, and the score values stay in Session until the session ends or another first load
        ' replaces them.
        If Me.Page.IsPostBack = False Then

            'Get survey
            rs = New ADODB.Recordset
            eaBiz = CreateObject("EasyAccess.biz")
            ' The strings passed name the Survey table, the SurveyName column and the SurveyID = 1
            ' condition, so only that one survey is shown. The last three arguments pass the
            ' caller's login type, login ID and session ID, as every later call does.
            rs = eaBiz.EAGet("Survey", "SurveyName", "SurveyID = 1", 1, "SurveyID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            'It goes based on a pre determined order.

            If rs.EOF Then
                ' With no survey row the sub returns early. No question or answer text is loaded,
                ' the Session score keys are not set, and Translate is skipped for this request.
                rs.Close()
                eaBiz = Nothing
                Exit Sub
            End If
            ' Only the first row is used, and a null name leaves the label at its markup text.
            rs.MoveFirst()
            If Not IsDBNull(rs.Fields("SurveyName").value) Then SurveyName.Text = CType(rs.Fields("SurveyName").Value, String)
            rs.Close()
            ' The reference is dropped after each query and a new instance is created for the
            ' next, so no business object is shared between the three reads.
            eaBiz = Nothing

            'Get questions
            eaBiz = CreateObject("EasyAccess.biz")
            ' Reads up to 1000 question rows for survey 1, each with its display order and
            ' QuestionScore.
            rs = eaBiz.EAGet("SurveyQuestion", "SurveyQuestion, SurveyQuestionOrder, QuestionScore", "SurveyID = 1", 1000, "SurveyQuestionID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            'It goes based on a pre determined order.
            Rs.MoveFirst()
            ' Each row is routed to a label by SurveyQuestionOrder, not by its ID. Orders 1 to 10
            ' map to Question1 to Question10, and rows with a null order or an order outside 1 to
            ' 10 are ignored. If two rows share an order, the one read later, by SurveyQuestionID
            ' ascending, wins.
            Do While Rs.EOF = False
                If Not IsDBNull(rs.Fields("SurveyQuestionOrder").value) Then
                    If rs.Fields("SurveyQuestionOrder").Value = 1 Then
                        Question1.Text = CType(rs.Fields("SurveyQuestion").Value, String)
                    End If
                    If rs.Fields("SurveyQuestionOrder").Value = 2 Then
                        Question2.Text = CType(rs.Fields("SurveyQuestion").Value, String)
                        ' Only orders 2 to 8 store a QuestionScore, under Q2Score to Q8Score.
                        ' SaveSurvey_Click divides each chosen answer's weight by these, and
                        ' questions 1, 9 and 10 have no score key and are saved with zero scores.
                        Session.Remove("Q2Score")
                        Session.Add("Q2Score", rs.Fields("QuestionScore").Value)
                    End If
                    If rs.Fields("SurveyQuestionOrder").Value = 3 Then
                        Question3.Text = CType(rs.Fields("SurveyQuestion").Value, String)
                        Session.Remove("Q3Score")
                        Session.Add("Q3Score", rs.Fields("QuestionScore").Value)
                    End If
                    If rs.Fields("SurveyQuestionOrder").Value = 4 Then
                        Question4.Text = CType(rs.Fields("SurveyQuestion").Value, String)
                        Session.Remove("Q4Score")
                        Session.Add("Q4Score", rs.Fields("QuestionScore").Value)
                    End If
                    If rs.Fields("SurveyQuestionOrder").Value = 5 Then
                        Question5.Text = CType(rs.Fields("SurveyQuestion").Value, String)
                        Session.Remove("Q5Score")
                        Session.Add("Q5Score", rs.Fields("QuestionScore").Value)
                    End If
                    If rs.Fields("SurveyQuestionOrder").Value = 6 Then
                        Question6.Text = CType(rs.Fields("SurveyQuestion").Value, String)
                        Session.Remove("Q6Score")
                        Session.Add("Q6Score", rs.Fields("QuestionScore").Value)
                    End If
                    If rs.Fields("SurveyQuestionOrder").Value = 7 Then
                        Question7.Text = CType(rs.Fields("SurveyQuestion").Value, String)
                        Session.Remove("Q7Score")
                        Session.Add("Q7Score", rs.Fields("QuestionScore").Value)
                    End If
                    If rs.Fields("SurveyQuestionOrder").Value = 8 Then
                        Question8.Text = CType(rs.Fields("SurveyQuestion").Value, String)
                        Session.Remove("Q8Score")
                        Session.Add("Q8Score", rs.Fields("QuestionScore").Value)
                    End If
                    If rs.Fields("SurveyQuestionOrder").Value = 9 Then
                        Question9.Text = CType(rs.Fields("SurveyQuestion").Value, String)
                    End If
                    If rs.Fields("SurveyQuestionOrder").Value = 10 Then
                        Question10.Text = CType(rs.Fields("SurveyQuestion").Value, String)
                    End If
                End If
                ' Advancing is the loop's only exit path, and the loop ends once the recordset
                ' reaches EOF.
                Rs.MoveNext()
            Loop
            ' Closing releases the question recordset before rs is reassigned to the answer query.
            rs.Close()
            eaBiz = Nothing

            'Get answers
            eaBiz = CreateObject("EasyAccess.biz")
            ' Reads the answers for survey 1 with their option position (ValueOrder), the question
            ' they belong to and their AnswerWeight.
            rs = eaBiz.EAGet("SurveyAnswer", "SurveyAnswer, ValueOrder, SurveyQuestionID, AnswerWeight", "SurveyID = 1", 1000, "SurveyAnswerID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            'It goes based on a pre determined order.


            Rs.MoveFirst()
            ' Answers are matched to questions by SurveyQuestionID, while the question labels
            ' above were matched by SurveyQuestionOrder. An answer row therefore lands beside the
            ' intended question only where that question's ID equals its order. Rows with a null
            ' answer text are skipped entirely, including their weight.
            Do While Rs.EOF = False
                If Not IsDBNull(rs.Fields("SurveyAnswer").value) Then
                    ' Question 1 takes two options, questions 2 to 4 take five, questions 5 to 8
                    ' take four and question 10 takes three. Question 9 has no option controls,
                    ' and any ValueOrder beyond these counts is ignored.
                    If rs.Fields("SurveyQuestionID").Value = 1 Then
                        If rs.Fields("ValueOrder").Value = 1 Then
                            Q1Answer1.Text = CType(rs.Fields("SurveyAnswer").Value, String)
                            ' Each weight is kept in Session under a key made of the question and
                            ' option numbers; for example, the row with SurveyQuestionID 3 and
                            ' ValueOrder 2 fills Q3Answer2 and the key Q3Answer2Weight. The save
                            ' handler reads these keys back by the same names.
                            Session.Remove("Q1Answer1Weight")
                            Session.Add("Q1Answer1Weight", rs.Fields("AnswerWeight").Value)
                        End If
                        If rs.Fields("ValueOrder").Value = 2 Then
                            Q1Answer2.Text = CType(rs.Fields("SurveyAnswer").Value, String)
                            Session.Remove("Q1Answer2Weight")
                            Session.Add("Q1Answer2Weight", rs.Fields("AnswerWeight").Value)
                        End If
                   End If
                   If rs.Fields("SurveyQuestionID").Value = 2 Then
                        If rs.Fields("ValueOrder").Value = 1 Then
                            Q2Answer1.Text = CType(rs.Fields("SurveyAnswer").Value, String)
                            Session.Remove("Q2Answer1Weight")
                            Session.Add("Q2Answer1Weight", rs.Fields("AnswerWeight").Value)
                        End If
                        If rs.Fields("ValueOrder").Value = 2 Then
                            Q2Answer2.Text = CType(rs.Fields("SurveyAnswer").Value, String)
                            Session.Remove("Q2Answer2Weight")
                            Session.Add("Q2Answer2Weight", rs.Fields("AnswerWeight").Value)
                        End If
                        If rs.Fields("ValueOrder").Value = 3 Then
                            Q2Answer3.Text = CType(rs.Fields("SurveyAnswer").Value, String)
                            Session.Remove("Q2Answer3Weight")
                            Session.Add("Q2Answer3Weight", rs.Fields("AnswerWeight").Value)
                        End If
                        If rs.Fields("ValueOrder").Value = 4 Then
                            Q2Answer4.Text = CType(rs.Fields("SurveyAnswer").Value, String)
                            Session.Remove("Q2Answer4Weight")
                            Session.Add("Q2Answer4Weight", rs.Fields("AnswerWeight").Value)
                        End If
                        If rs.Fields("ValueOrder").Value = 5 Then
                            Q2Answer5.Text = CType(rs.Fields("SurveyAnswer").Value, String)
                            Session.Remove("Q2Answer5Weight")
                            Session.Add("Q2Answer5Weight", rs.Fields("AnswerWeight").Value)
                        End If
                    End If
                    If rs.Fields("SurveyQuestionID").Value = 3 Then
                        If rs.Fields("ValueOrder").Value = 1 Then
                            Q3Answer1.Text = CType(rs.Fields("SurveyAnswer").Value, String)
                            Session.Remove("Q3Answer1Weight")
                            Session.Add("Q3Answer1Weight", rs.Fields("AnswerWeight").Value)
                        End If
                        If rs.Fields("ValueOrder").Value = 2 Then
                            Q3Answer2.Text = CType(rs.Fields("SurveyAnswer").Value, String)
                            Session.Remove("Q3Answer2Weight")
                            Session.Add("Q3Answer2Weight", rs.Fields("AnswerWeight").Value)
                        End If
                        If rs.Fields("ValueOrder").Value = 3 Then
                            Q3Answer3.Text = CType(rs.Fields("SurveyAnswer").Value, String)
                            Session.Remove("Q3Answer3Weight")
                            Session.Add("Q3Answer3Weight", rs.Fields("AnswerWeight").Value)
                        End If
                        If rs.Fields("ValueOrder").Value = 4 Then
                            Q3Answer4.Text = CType(rs.Fields("SurveyAnswer").Value, String)
                            Session.Remove("Q3Answer4Weight")
                            Session.Add("Q3Answer4Weight", rs.Fields("AnswerWeight").Value)
                        End If
                        If rs.Fields("ValueOrder").Value = 5 Then
                            Q3Answer5.Text = CType(rs.Fields("SurveyAnswer").Value, String)
                            Session.Remove("Q3Answer5Weight")
                            Session.Add("Q3Answer5Weight", rs.Fields("AnswerWeight").Value)
                        End If
                    End If
                    If rs.Fields("SurveyQuestionID").Value = 4 Then
                        If rs.Fields("ValueOrder").Value = 1 Then
                            Q4Answer1.Text = CType(rs.Fields("SurveyAnswer").Value, String)
                            Session.Remove("Q4Answer1Weight")
                            Session.Add("Q4Answer1Weight", rs.Fields("AnswerWeight").Value)
                        End If
                        If rs.Fields("ValueOrder").Value = 2 Then
                            Q4Answer2.Text = CType(rs.Fields("SurveyAnswer").Value, String)
                            Session.Remove("Q4Answer2Weight")
                            Session.Add("Q4Answer2Weight", rs.Fields("AnswerWeight").Value)
                        End If
                        If rs.Fields("ValueOrder").Value = 3 Then
                            Q4Answer3.Text = CType(rs.Fields("SurveyAnswer").Value, String)
                            Session.Remove("Q4Answer3Weight")
                            Session.Add("Q4Answer3Weight", rs.Fields("AnswerWeight").Value)
                        End If
                        If rs.Fields("ValueOrder").Value = 4 Then
                            Q4Answer4.Text = CType(rs.Fields("SurveyAnswer").Value, String)
                            Session.Remove("Q4Answer4Weight")
                            Session.Add("Q4Answer4Weight", rs.Fields("AnswerWeight").Value)
                        End If
                        If rs.Fields("ValueOrder").Value = 5 Then
                            Q4Answer5.Text = CType(rs.Fields("SurveyAnswer").Value, String)
                            Session.Remove("Q4Answer5Weight")
                            Session.Add("Q4Answer5Weight", rs.Fields("AnswerWeight").Value)
                        End If
                    End If
                    If rs.Fields("SurveyQuestionID").Value = 5 Then
                        If rs.Fields("ValueOrder").Value = 1 Then
                            Q5Answer1.Text = CType(rs.Fields("SurveyAnswer").Value, String)
                            Session.Remove("Q5Answer1Weight")
                            Session.Add("Q5Answer1Weight", rs.Fields("AnswerWeight").Value)
                        End If
                        If rs.Fields("ValueOrder").Value = 2 Then
                            Q5Answer2.Text = CType(rs.Fields("SurveyAnswer").Value, String)
                            Session.Remove("Q5Answer2Weight")
                            Session.Add("Q5Answer2Weight", rs.Fields("AnswerWeight").Value)
                        End If
                        If rs.Fields("ValueOrder").Value = 3 Then
                            Q5Answer3.Text = CType(rs.Fields("SurveyAnswer").Value, String)
                            Session.Remove("Q5Answer3Weight")
                            Session.Add("Q5Answer3Weight", rs.Fields("AnswerWeight").Value)
                        End If
                        If rs.Fields("ValueOrder").Value = 4 Then
                            Q5Answer4.Text = CType(rs.Fields("SurveyAnswer").Value, String)
                            Session.Remove("Q5Answer4Weight")
                            Session.Add("Q5Answer4Weight", rs.Fields("AnswerWeight").Value)
                        End If
                    End If
                    If rs.Fields("SurveyQuestionID").Value = 6 Then
                        If rs.Fields("ValueOrder").Value = 1 Then
                            Q6Answer1.Text = CType(rs.Fields("SurveyAnswer").Value, String)
                            Session.Remove("Q6Answer1Weight")
                            Session.Add("Q6Answer1Weight", rs.Fields("AnswerWeight").Value)
                        End If
                        If rs.Fields("ValueOrder").Value = 2 Then
                            Q6Answer2.Text = CType(rs.Fields("SurveyAnswer").Value, String)
                            Session.Remove("Q6Answer2Weight")
                            Session.Add("Q6Answer2Weight", rs.Fields("AnswerWeight").Value)
                        End If
                        If rs.Fields("ValueOrder").Value = 3 Then
                            Q6Answer3.Text = CType(rs.Fields("SurveyAnswer").Value, String)
                            Session.Remove("Q6Answer3Weight")
                            Session.Add("Q6Answer3Weight", rs.Fields("AnswerWeight").Value)
                        End If
                        If rs.Fields("ValueOrder").Value = 4 Then
                            Q6Answer4.Text = CType(rs.Fields("SurveyAnswer").Value, String)
                            Session.Remove("Q6Answer4Weight")
                            Session.Add("Q6Answer4Weight", rs.Fields("AnswerWeight").Value)
                        End If
                    End If
                    If rs.Fields("SurveyQuestionID").Value = 7 Then
                        If rs.Fields("ValueOrder").Value = 1 Then
                            Q7Answer1.Text = CType(rs.Fields("SurveyAnswer").Value, String)
                            Session.Remove("Q7Answer1Weight")
                            Session.Add("Q7Answer1Weight", rs.Fields("AnswerWeight").Value)
                        End If
                        If rs.Fields("ValueOrder").Value = 2 Then
                            Q7Answer2.Text = CType(rs.Fields("SurveyAnswer").Value, String)
                            Session.Remove("Q7Answer2Weight")
                            Session.Add("Q7Answer2Weight", rs.Fields("AnswerWeight").Value)
                        End If
                        If rs.Fields("ValueOrder").Value = 3 Then
                            Q7Answer3.Text = CType(rs.Fields("SurveyAnswer").Value, String)
                            Session.Remove("Q7Answer3Weight")
                            Session.Add("Q7Answer3Weight", rs.Fields("AnswerWeight").Value)
                        End If
                        If rs.Fields("ValueOrder").Value = 4 Then
                            Q7Answer4.Text = CType(rs.Fields("SurveyAnswer").Value, String)
                            Session.Remove("Q7Answer4Weight")
                            Session.Add("Q7Answer4Weight", rs.Fields("AnswerWeight").Value)
                        End If
                    End If
                    If rs.Fields("SurveyQuestionID").Value = 8 Then
                        If rs.Fields("ValueOrder").Value = 1 Then
                            Q8Answer1.Text = CType(rs.Fields("SurveyAnswer").Value, String)
                            Session.Remove("Q8Answer1Weight")
                            Session.Add("Q8Answer1Weight", rs.Fields("AnswerWeight").Value)
                        End If
                        If rs.Fields("ValueOrder").Value = 2 Then
                            Q8Answer2.Text = CType(rs.Fields("SurveyAnswer").Value, String)
                            Session.Remove("Q8Answer2Weight")
                            Session.Add("Q8Answer2Weight", rs.Fields("AnswerWeight").Value)
                        End If
                        If rs.Fields("ValueOrder").Value = 3 Then
                            Q8Answer3.Text = CType(rs.Fields("SurveyAnswer").Value, String)
                            Session.Remove("Q8Answer3Weight")
                            Session.Add("Q8Answer3Weight", rs.Fields("AnswerWeight").Value)
                        End If
                        If rs.Fields("ValueOrder").Value = 4 Then
                            Q8Answer4.Text = CType(rs.Fields("SurveyAnswer").Value, String)
                            Session.Remove("Q8Answer4Weight")
                            Session.Add("Q8Answer4Weight", rs.Fields("AnswerWeight").Value)
                        End If
                    End If
                    ' Question 10 options store no weight, because the save handler writes fixed
                    ' zero scores for that question.
                    If rs.Fields("SurveyQuestionID").Value = 10 Then
                        If rs.Fields("ValueOrder").Value = 1 Then
                            Q10Answer1.Text = CType(rs.Fields("SurveyAnswer").Value, String)
                        End If
                        If rs.Fields("ValueOrder").Value = 2 Then
                            Q10Answer2.Text = CType(rs.Fields("SurveyAnswer").Value, String)
                        End If
                        If rs.Fields("ValueOrder").Value = 3 Then
                            Q10Answer3.Text = CType(rs.Fields("SurveyAnswer").Value, String)
                        End If
                    End If
                End If
                ' The same EOF-driven loop as for questions, so every answer row is visited once
                ' in SurveyAnswerID order.
                Rs.MoveNext()
            Loop
            rs.Close()
            eaBiz = Nothing
        End If
        '*
        '****Translate to the selected language
        '*
        If Session("Language") <> "English" And Me.Page.IsPostBack = False Then
            Translate()
        End If
        Exit Sub
ErrorHandler:
        ' Err.Description is HTML-encoded before it goes into the label, so characters such as <
        ' in the message are shown as text.
        ErrorMessage.Text = Server.HtmlEncode(Err.Description)
    End Sub
    '*
    '*Translate to selected language
    '*
    Private Sub Translate()

        ' Each caption comes from Application state under a key made of the Session Language
        ' value, a space and the English caption; for example, a Language of French reads the item
        ' French Logout.
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        Logout.Text = Application.Item(Session("Language") & " Logout")
        SaveSurvey.Text = Application.Item(Session("Language") & " Save Survey")

    End Sub
    ''' <summary>
    ''' Ends the session, which discards every Session key including the stored scores and weights,
    ''' then sends the browser to Login.aspx.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Session.Abandon()
        Response.Redirect("Login.aspx")
' No Exit Sub precedes this label, so normal flow also reaches it. The handler is empty, so when
' tracing is off an error in Abandon or Redirect leaves the page with no message.
ErrorHandler:

    End Sub

    ''' <summary>
    ''' Has no Handles clause, so nothing in this class attaches it to an event. SaveSurvey_Click
    ''' performs the same redirect itself after saving.
    ''' </summary>
    Private Sub Finish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("SurveyThankYou.aspx")
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        ' Redirects to whatever URL Session ConsolePage holds. This handler installs no error
        ' trap.
        Response.Redirect(Session("ConsolePage"))
    End Sub

    Private Sub Q4Answer4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Q4Answer4.TextChanged

    End Sub

    ''' <summary>
    ''' Checks run in question order, 2 through 8, then the contact details for question 10. The
    ''' first failure stops the save with a prompt, and rows are written only when all checks pass.
    ''' Questions 1, 9 and 10 are not required.
    ''' </summary>
    Private Sub SaveSurvey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveSurvey.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        'Default answers
        If Q2C1.Checked = False And Q2C2.Checked = False And Q2C3.Checked = False And Q2C4.Checked = False And Q2C5.Checked = False Then
            ' The prompt is client script placed in the ErrorMessage label: a VBScript MsgBox
            ' whose text is the question itself and whose title is Session MsgBoxTitle. The
            ' unanswered question is set in italics and questions 2 to 8 otherwise are reset, so
            ' only the current one stands out.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox " & Chr(34) & Question2.Text & Chr(34) & ", vbQuestion, """ & Session("MsgBoxTitle") & """</script>"
            Question2.Font.Italic = True
            Question3.Font.Italic = False
            Question4.Font.Italic = False
            Question5.Font.Italic = False
            Question6.Font.Italic = False
            Question7.Font.Italic = False
            Question8.Font.Italic = False
            ' Moves focus to the first option box of the unanswered question when the page comes
            ' back; Exit Sub then skips every later check and save.
            SetFocus(Q2C1)
            Exit Sub
        End If
        If Q3C1.Checked = False And Q3C2.Checked = False And Q3C3.Checked = False And Q3C4.Checked = False And Q3C5.Checked = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox " & Chr(34) & Question3.Text & Chr(34) & ", vbQuestion, """ & Session("MsgBoxTitle") & """</script>"
            Question2.Font.Italic = False
            Question3.Font.Italic = True
            Question4.Font.Italic = False
            Question5.Font.Italic = False
            Question6.Font.Italic = False
            Question7.Font.Italic = False
            Question8.Font.Italic = False
            SetFocus(Q3C1)
            Exit Sub
        End If
        If Q4C1.Checked = False And Q4C2.Checked = False And Q4C3.Checked = False And Q4C4.Checked = False And Q4C5.Checked = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox " & Chr(34) & Question4.Text & Chr(34) & ", vbQuestion, """ & Session("MsgBoxTitle") & """</script>"
            Question2.Font.Italic = False
            Question3.Font.Italic = False
            Question4.Font.Italic = True
            Question5.Font.Italic = False
            Question6.Font.Italic = False
            Question7.Font.Italic = False
            Question8.Font.Italic = False
            SetFocus(Q4C1)
            Exit Sub
        End If
        ' Questions 5 to 8 have four options, and their prompts put the Question11 label text, a
        ' space and then the question text into the message box.
        If Q5C1.Checked = False And Q5C2.Checked = False And Q5C3.Checked = False And Q5C4.Checked = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox " & Chr(34) & Question11.Text & " " & Question5.Text & Chr(34) & ", vbQuestion, """ & Session("MsgBoxTitle") & """</script>"
            Question2.Font.Italic = False
            Question3.Font.Italic = False
            Question4.Font.Italic = False
            Question5.Font.Italic = True
            Question6.Font.Italic = False
            Question7.Font.Italic = False
            Question8.Font.Italic = False
            SetFocus(Q5C1)
            Exit Sub
        End If
        If Q6C1.Checked = False And Q6C2.Checked = False And Q6C3.Checked = False And Q6C4.Checked = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox " & Chr(34) & Question11.Text & " " & Question6.Text & Chr(34) & ", vbQuestion, """ & Session("MsgBoxTitle") & """</script>"
            Question2.Font.Italic = False
            Question3.Font.Italic = False
            Question4.Font.Italic = False
            Question5.Font.Italic = False
            Question6.Font.Italic = True
            Question7.Font.Italic = False
            Question8.Font.Italic = False
            SetFocus(Q6C1)
            Exit Sub
        End If
        If Q7C1.Checked = False And Q7C2.Checked = False And Q7C3.Checked = False And Q7C4.Checked = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox " & Chr(34) & Question11.Text & " " & Question7.Text & Chr(34) & ", vbQuestion, """ & Session("MsgBoxTitle") & """</script>"
            Question2.Font.Italic = False
            Question3.Font.Italic = False
            Question4.Font.Italic = False
            Question5.Font.Italic = False
            Question6.Font.Italic = False
            Question7.Font.Italic = True
            Question8.Font.Italic = False
            SetFocus(Q7C1)
            Exit Sub
        End If
        If Q8C1.Checked = False And Q8C2.Checked = False And Q8C3.Checked = False And Q8C4.Checked = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox " & Chr(34) & Question11.Text & " " & Question8.Text & Chr(34) & ", vbQuestion, """ & Session("MsgBoxTitle") & """</script>"
            Question2.Font.Italic = False
            Question3.Font.Italic = False
            Question4.Font.Italic = False
            Question5.Font.Italic = False
            Question6.Font.Italic = False
            Question7.Font.Italic = False
            Question8.Font.Italic = True
            SetFocus(Q8C1)
            Exit Sub
        End If
        ' Option 2 or 3 of question 10 needs text in EMailPhone, while option 1 does not.
        ' Whitespace-only input counts as empty because of Trim.
        If Q10C2.Checked = True And Trim(EMailPhone.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox " & Chr(34) & "Please specify your E-Mail Address." & Chr(34) & ", " & "vbInformation" & ", """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(EMailPhone)
            Exit Sub
        End If
        If Q10C3.Checked = True And Trim(EMailPhone.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox " & Chr(34) & "Please specify your Phone Number." & Chr(34) & ", " & "vbInformation" & ", """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(EMailPhone)
            Exit Sub
        End If
        Dim result As Object
        Dim l As Long
        Dim bizObject As Object
        ' s keeps the value the first EASave returns. Every entry row and all three final updates
        ' use it as SurveyResponseID.
        Dim s As Long
        ' Left as Nothing unless the module ID text is numeric. The later IsNumeric checks on it
        ' choose between writing the number and writing NULL.
        Dim iEAModuleID As Object
        Dim sEAModule As String
        'Save the first master response table.
        Dim AEAFields(255) As Object
        ' Single quotes are doubled because the value goes inside a quoted string below. With no
        ' selected item, sEAModule stays Nothing and concatenates as an empty string.
        If IsNothing(EAModule.SelectedItem) = False Then sEAModule = Replace(EAModule.SelectedItem.Text, "'", "''")

        If Trim(EAModuleID.Text) <> "" Then
            ' IsNumeric accepts decimals, and CInt rounds them to even at the midpoint, so 3.5
            ' becomes 4 and 2.5 becomes 2. A value outside the Integer range raises an overflow
            ' error, which goes to ErrorHandler when tracing is off.
            If IsNumeric(EAModuleID.Text) Then iEAModuleID = CInt(EAModuleID.Text)
        End If
        Dim dtNow As Date = Date.Now
        ' Built piece by piece with no zero padding, so a minute of 5 appears as 5 rather than 05.
        ' All parts come from the server clock at the moment of saving.
        Dim sDate As String = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
        ' Each slot holds one column assignment as text, and only slots 0 to 11 are used. The
        ' array is reused for every save that follows, so any slot a later block does not set
        ' again keeps the text from the previous save.
        AEAFields(0) = "SurveyID = 1"
        AEAFields(1) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
        AEAFields(2) = "SurveyDate = '" & sDate & "'"
        ' SurveyScore starts as NULL and is filled by the first update at the end of this handler.
        AEAFields(3) = "SurveyScore = NULL"
        AEAFields(4) = "SurveyStatus = 'Active'"
        AEAFields(5) = "AssignedTo = ''"
        AEAFields(6) = "AssignedToGroup = ''"
        AEAFields(7) = "FollowUpDate = NULL"
        AEAFields(8) = "ResolutionDate = NULL"
        AEAFields(9) = "Comment = ''"
        AEAFields(10) = "EAModule = '" & sEAModule & "'"
        ' IsNumeric on Nothing is False, so a blank or non-numeric module ID is stored as NULL.
        If IsNumeric(iEAModuleID) Then
            AEAFields(11) = "EAModuleID = " & iEAModuleID
        Else
            AEAFields(11) = "EAModuleID = NULL"
        End If
        bizObject = CreateObject("EasyAccess.biz")
        ' Creates the master response row. Its return value, s, links all the entry rows below and
        ' the closing updates.
        s = bizObject.EASave("SurveyResponse", "SurveyResponseID", AEAFields, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        'Save the first answer's response score.
        AEAFields(0) = "SurveyID = 1"
        AEAFields(1) = "SurveyQuestionID = 1"
        AEAFields(2) = "Question = '" & Replace(Question1.Text, "'", "''") & "'"
        ' Question 1 records the module choice and the module ID as its answer text, joined by a
        ' space, with zero weight, score and question score.
        AEAFields(3) = "Answer = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & " " & Replace(EAModuleID.Text, "'", "''") & "'"
        AEAFields(4) = "AnswerWeight = 0"
        AEAFields(5) = "ResponseScore = 0"
        AEAFields(6) = "SurveyResponseID = " & s
        AEAFields(7) = "QuestionScore = 0"
        AEAFields(8) = "AnswerIndex = 1"
        ' Slot 9 is emptied for every entry; on the master row it held the Comment column.
        AEAFields(9) = ""
        AEAFields(10) = "EAModule = '" & sEAModule & "'"
        If IsNumeric(iEAModuleID) Then
            AEAFields(11) = "EAModuleID = " & iEAModuleID
        Else
            AEAFields(11) = "EAModuleID = NULL"
        End If
        bizObject = CreateObject("EasyAccess.biz")
        ' Saves one SurveyResponseEntry row for this question tagged with SurveyResponseID s. The
        ' same call is repeated for each of questions 2 to 10.
        l = bizObject.EASave("SurveyResponseEntry", "SurveyResponseEntryID", AEAFields, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        'Save the second answer's response score.
        AEAFields(0) = "SurveyID = 1"
        AEAFields(1) = "SurveyQuestionID = 2"
        AEAFields(2) = "Question = '" & Replace(Question2.Text, "'", "''") & "'"
        ' Each option box overwrites slots 3, 4, 5 and 8, so if more than one were checked the
        ' last one tested would win; validation above ensures at least one is checked.
        ' ResponseScore is the option weight as a percent of the question score: weight 3 with
        ' Q2Score 5 gives 3 / 5 * 100 = 60. The number becomes text in the current culture.
        If Q2C1.Checked = True Then
            AEAFields(3) = "Answer = '" & Replace(Q2Answer1.Text, "'", "''") & "'"
            AEAFields(4) = "AnswerWeight = " & Session("Q2Answer1Weight")
            AEAFields(8) = "AnswerIndex = 1"
            AEAFields(5) = "ResponseScore = " & (Session("Q2Answer1Weight") / Session("Q2Score")) * 100
        End If
        If Q2C2.Checked = True Then
            AEAFields(3) = "Answer = '" & Replace(Q2Answer2.Text, "'", "''") & "'"
            AEAFields(4) = "AnswerWeight = " & Session("Q2Answer2Weight")
            AEAFields(8) = "AnswerIndex = 2"
            AEAFields(5) = "ResponseScore = " & (Session("Q2Answer2Weight") / Session("Q2Score")) * 100
        End If
        If Q2C3.Checked = True Then
            AEAFields(3) = "Answer = '" & Replace(Q2Answer3.Text, "'", "''") & "'"
            AEAFields(4) = "AnswerWeight = " & Session("Q2Answer3Weight")
            AEAFields(8) = "AnswerIndex = 3"
            AEAFields(5) = "ResponseScore = " & (Session("Q2Answer3Weight") / Session("Q2Score")) * 100
        End If
        If Q2C4.Checked = True Then
            AEAFields(3) = "Answer = '" & Replace(Q2Answer4.Text, "'", "''") & "'"
            AEAFields(4) = "AnswerWeight = " & Session("Q2Answer4Weight")
            AEAFields(8) = "AnswerIndex = 4"
            AEAFields(5) = "ResponseScore = " & (Session("Q2Answer4Weight") / Session("Q2Score")) * 100
        End If
        If Q2C5.Checked = True Then
            AEAFields(3) = "Answer = '" & Replace(Q2Answer5.Text, "'", "''") & "'"
            AEAFields(8) = "AnswerIndex = 5"
            AEAFields(4) = "AnswerWeight = " & Session("Q2Answer5Weight")
            AEAFields(5) = "ResponseScore = " & (Session("Q2Answer5Weight") / Session("Q2Score")) * 100
        End If
        AEAFields(6) = "SurveyResponseID = " & s
        ' QuestionScore repeats the Q2Score value stored by Page_Load, so the entry keeps the
        ' maximum it was scored against.
        AEAFields(7) = "QuestionScore = " & Session("Q2Score")
        AEAFields(9) = ""
        AEAFields(10) = "EAModule = '" & sEAModule & "'"
        If IsNumeric(iEAModuleID) Then
            AEAFields(11) = "EAModuleID = " & iEAModuleID
        Else
            AEAFields(11) = "EAModuleID = NULL"
        End If
        bizObject = CreateObject("EasyAccess.biz")
        l = bizObject.EASave("SurveyResponseEntry", "SurveyResponseEntryID", AEAFields, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        'Save the third answer's response score.
        AEAFields(0) = "SurveyID = 1"
        AEAFields(1) = "SurveyQuestionID = 3"
        AEAFields(2) = "Question = '" & Replace(Question3.Text, "'", "''") & "'"
        ' Same pattern as question 2 with the Q3 keys; for example, weight 4 against Q3Score 5
        ' stores a ResponseScore of 80.
        If Q3C1.Checked = True Then
            AEAFields(3) = "Answer = '" & Replace(Q3Answer1.Text, "'", "''") & "'"
            AEAFields(4) = "AnswerWeight = " & Session("Q3Answer1Weight")
            AEAFields(8) = "AnswerIndex = 1"
            AEAFields(5) = "ResponseScore = " & (Session("Q3Answer1Weight") / Session("Q3Score")) * 100
        End If
        If Q3C2.Checked = True Then
            AEAFields(3) = "Answer = '" & Replace(Q3Answer2.Text, "'", "''") & "'"
            AEAFields(4) = "AnswerWeight = " & Session("Q3Answer2Weight")
            AEAFields(8) = "AnswerIndex = 2"
            AEAFields(5) = "ResponseScore = " & (Session("Q3Answer2Weight") / Session("Q3Score")) * 100
        End If
        If Q3C3.Checked = True Then
            AEAFields(3) = "Answer = '" & Replace(Q3Answer3.Text, "'", "''") & "'"
            AEAFields(4) = "AnswerWeight = " & Session("Q3Answer3Weight")
            AEAFields(8) = "AnswerIndex = 3"
            AEAFields(5) = "ResponseScore = " & (Session("Q3Answer3Weight") / Session("Q3Score")) * 100
        End If
        If Q3C4.Checked = True Then
            AEAFields(3) = "Answer = '" & Replace(Q3Answer4.Text, "'", "''") & "'"
            AEAFields(4) = "AnswerWeight = " & Session("Q3Answer4Weight")
            AEAFields(8) = "AnswerIndex = 4"
            AEAFields(5) = "ResponseScore = " & (Session("Q3Answer4Weight") / Session("Q3Score")) * 100
        End If
        If Q3C5.Checked = True Then
            AEAFields(3) = "Answer = '" & Replace(Q3Answer5.Text, "'", "''") & "'"
            AEAFields(4) = "AnswerWeight = " & Session("Q3Answer5Weight")
            AEAFields(8) = "AnswerIndex = 5"
            AEAFields(5) = "ResponseScore = " & (Session("Q3Answer5Weight") / Session("Q3Score")) * 100
        End If
        AEAFields(6) = "SurveyResponseID = " & s
        AEAFields(7) = "QuestionScore = " & Session("Q3Score")
        AEAFields(9) = ""
        AEAFields(10) = "EAModule = '" & sEAModule & "'"
        If IsNumeric(iEAModuleID) Then
            AEAFields(11) = "EAModuleID = " & iEAModuleID
        Else
            AEAFields(11) = "EAModuleID = NULL"
        End If
        bizObject = CreateObject("EasyAccess.biz")
        l = bizObject.EASave("SurveyResponseEntry", "SurveyResponseEntryID", AEAFields, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing


        'Save the fourth answer's response score.
        AEAFields(0) = "SurveyID = 1"
        AEAFields(1) = "SurveyQuestionID = 4"
        AEAFields(2) = "Question = '" & Replace(Question4.Text, "'", "''") & "'"
        ' Question 4 follows the same five-option pattern with the Q4 keys and the Q4Score
        ' divisor.
        If Q4C1.Checked = True Then
            AEAFields(3) = "Answer = '" & Replace(Q4Answer1.Text, "'", "''") & "'"
            AEAFields(4) = "AnswerWeight = " & Session("Q4Answer1Weight")
            AEAFields(8) = "AnswerIndex = 1"
            AEAFields(5) = "ResponseScore = " & (Session("Q4Answer1Weight") / Session("Q4Score")) * 100
        End If
        If Q4C2.Checked = True Then
            AEAFields(3) = "Answer = '" & Replace(Q4Answer2.Text, "'", "''") & "'"
            AEAFields(4) = "AnswerWeight = " & Session("Q4Answer2Weight")
            AEAFields(8) = "AnswerIndex = 2"
            AEAFields(5) = "ResponseScore = " & (Session("Q4Answer2Weight") / Session("Q4Score")) * 100
        End If
        If Q4C3.Checked = True Then
            AEAFields(3) = "Answer = '" & Replace(Q4Answer3.Text, "'", "''") & "'"
            AEAFields(4) = "AnswerWeight = " & Session("Q4Answer3Weight")
            AEAFields(8) = "AnswerIndex = 3"
            AEAFields(5) = "ResponseScore = " & (Session("Q4Answer3Weight") / Session("Q4Score")) * 100
        End If
        If Q4C4.Checked = True Then
            AEAFields(3) = "Answer = '" & Replace(Q4Answer4.Text, "'", "''") & "'"
            AEAFields(4) = "AnswerWeight = " & Session("Q4Answer4Weight")
            AEAFields(8) = "AnswerIndex = 4"
            AEAFields(5) = "ResponseScore = " & (Session("Q4Answer4Weight") / Session("Q4Score")) * 100
        End If
        If Q4C5.Checked = True Then
            AEAFields(3) = "Answer = '" & Replace(Q4Answer5.Text, "'", "''") & "'"
            AEAFields(4) = "AnswerWeight = " & Session("Q4Answer5Weight")
            AEAFields(8) = "AnswerIndex = 5"
            AEAFields(5) = "ResponseScore = " & (Session("Q4Answer5Weight") / Session("Q4Score")) * 100
        End If
        AEAFields(6) = "SurveyResponseID = " & s
        AEAFields(7) = "QuestionScore = " & Session("Q4Score")
        AEAFields(9) = ""
        AEAFields(10) = "EAModule = '" & sEAModule & "'"
        If IsNumeric(iEAModuleID) Then
            AEAFields(11) = "EAModuleID = " & iEAModuleID
        Else
            AEAFields(11) = "EAModuleID = NULL"
        End If
        bizObject = CreateObject("EasyAccess.biz")
        l = bizObject.EASave("SurveyResponseEntry", "SurveyResponseEntryID", AEAFields, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        'Save the fifth answer's response score.
        AEAFields(0) = "SurveyID = 1"
        AEAFields(1) = "SurveyQuestionID = 5"
        AEAFields(2) = "Question = '" & Replace(Question5.Text, "'", "''") & "'"
        ' From question 5 on there are four options; for example, weight 1 with Q5Score 4 gives 1
        ' / 4 * 100 = 25.
        If Q5C1.Checked = True Then
            AEAFields(3) = "Answer = '" & Replace(Q5Answer1.Text, "'", "''") & "'"
            AEAFields(4) = "AnswerWeight = " & Session("Q5Answer1Weight")
            AEAFields(8) = "AnswerIndex = 1"
            AEAFields(5) = "ResponseScore = " & (Session("Q5Answer1Weight") / Session("Q5Score")) * 100
        End If
        If Q5C2.Checked = True Then
            AEAFields(3) = "Answer = '" & Replace(Q5Answer2.Text, "'", "''") & "'"
            AEAFields(4) = "AnswerWeight = " & Session("Q5Answer2Weight")
            AEAFields(8) = "AnswerIndex = 2"
            AEAFields(5) = "ResponseScore = " & (Session("Q5Answer2Weight") / Session("Q5Score")) * 100
        End If
        If Q5C3.Checked = True Then
            AEAFields(3) = "Answer = '" & Replace(Q5Answer3.Text, "'", "''") & "'"
            AEAFields(4) = "AnswerWeight = " & Session("Q5Answer3Weight")
            AEAFields(8) = "AnswerIndex = 3"
            AEAFields(5) = "ResponseScore = " & (Session("Q5Answer3Weight") / Session("Q5Score")) * 100
        End If
        If Q5C4.Checked = True Then
            AEAFields(3) = "Answer = '" & Replace(Q5Answer4.Text, "'", "''") & "'"
            AEAFields(4) = "AnswerWeight = " & Session("Q5Answer4Weight")
            AEAFields(8) = "AnswerIndex = 4"
            AEAFields(5) = "ResponseScore = " & (Session("Q5Answer4Weight") / Session("Q5Score")) * 100
        End If
        AEAFields(6) = "SurveyResponseID = " & s
        AEAFields(7) = "QuestionScore = " & Session("Q5Score")
        AEAFields(9) = ""
        AEAFields(10) = "EAModule = '" & sEAModule & "'"
        If IsNumeric(iEAModuleID) Then
            AEAFields(11) = "EAModuleID = " & iEAModuleID
        Else
            AEAFields(11) = "EAModuleID = NULL"
        End If
        bizObject = CreateObject("EasyAccess.biz")
        l = bizObject.EASave("SurveyResponseEntry", "SurveyResponseEntryID", AEAFields, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing


        'Save the Sixth answer's response score.
        AEAFields(0) = "SurveyID = 1"
        AEAFields(1) = "SurveyQuestionID = 6"
        AEAFields(2) = "Question = '" & Replace(Question6.Text, "'", "''") & "'"
        ' Question 6 uses four options and the Q6 keys, computed the same way.
        If Q6C1.Checked = True Then
            AEAFields(3) = "Answer = '" & Replace(Q6Answer1.Text, "'", "''") & "'"
            AEAFields(4) = "AnswerWeight = " & Session("Q6Answer1Weight")
            AEAFields(8) = "AnswerIndex = 1"
            AEAFields(5) = "ResponseScore = " & (Session("Q6Answer1Weight") / Session("Q6Score")) * 100
        End If
        If Q6C2.Checked = True Then
            AEAFields(3) = "Answer = '" & Replace(Q6Answer2.Text, "'", "''") & "'"
            AEAFields(4) = "AnswerWeight = " & Session("Q6Answer2Weight")
            AEAFields(8) = "AnswerIndex = 2"
            AEAFields(5) = "ResponseScore = " & (Session("Q6Answer2Weight") / Session("Q6Score")) * 100
        End If
        If Q6C3.Checked = True Then
            AEAFields(3) = "Answer = '" & Replace(Q6Answer3.Text, "'", "''") & "'"
            AEAFields(4) = "AnswerWeight = " & Session("Q6Answer3Weight")
            AEAFields(8) = "AnswerIndex = 3"
            AEAFields(5) = "ResponseScore = " & (Session("Q6Answer3Weight") / Session("Q6Score")) * 100
        End If
        If Q6C4.Checked = True Then
            AEAFields(3) = "Answer = '" & Replace(Q6Answer4.Text, "'", "''") & "'"
            AEAFields(4) = "AnswerWeight = " & Session("Q6Answer4Weight")
            AEAFields(8) = "AnswerIndex = 4"
            AEAFields(5) = "ResponseScore = " & (Session("Q6Answer4Weight") / Session("Q6Score")) * 100
        End If
        AEAFields(6) = "SurveyResponseID = " & s
        AEAFields(7) = "QuestionScore = " & Session("Q6Score")
        AEAFields(9) = ""
        AEAFields(10) = "EAModule = '" & sEAModule & "'"
        If IsNumeric(iEAModuleID) Then
            AEAFields(11) = "EAModuleID = " & iEAModuleID
        Else
            AEAFields(11) = "EAModuleID = NULL"
        End If
        bizObject = CreateObject("EasyAccess.biz")
        l = bizObject.EASave("SurveyResponseEntry", "SurveyResponseEntryID", AEAFields, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing


        'Save the seven answer's response score.
        AEAFields(0) = "SurveyID = 1"
        AEAFields(1) = "SurveyQuestionID = 7"
        AEAFields(2) = "Question = '" & Replace(Question7.Text, "'", "''") & "'"
        ' Question 7 uses four options and the Q7 keys, computed the same way.
        If Q7C1.Checked = True Then
            AEAFields(3) = "Answer = '" & Replace(Q7Answer1.Text, "'", "''") & "'"
            AEAFields(4) = "AnswerWeight = " & Session("Q7Answer1Weight")
            AEAFields(8) = "AnswerIndex = 1"
            AEAFields(5) = "ResponseScore = " & (Session("Q7Answer1Weight") / Session("Q7Score")) * 100
        End If
        If Q7C2.Checked = True Then
            AEAFields(3) = "Answer = '" & Replace(Q7Answer2.Text, "'", "''") & "'"
            AEAFields(4) = "AnswerWeight = " & Session("Q7Answer2Weight")
            AEAFields(8) = "AnswerIndex = 2"
            AEAFields(5) = "ResponseScore = " & (Session("Q7Answer2Weight") / Session("Q7Score")) * 100
        End If
        If Q7C3.Checked = True Then
            AEAFields(3) = "Answer = '" & Replace(Q7Answer3.Text, "'", "''") & "'"
            AEAFields(4) = "AnswerWeight = " & Session("Q7Answer3Weight")
            AEAFields(8) = "AnswerIndex = 3"
            AEAFields(5) = "ResponseScore = " & (Session("Q7Answer3Weight") / Session("Q7Score")) * 100
        End If
        If Q7C4.Checked = True Then
            AEAFields(3) = "Answer = '" & Replace(Q7Answer4.Text, "'", "''") & "'"
            AEAFields(4) = "AnswerWeight = " & Session("Q7Answer4Weight")
            AEAFields(8) = "AnswerIndex = 4"
            AEAFields(5) = "ResponseScore = " & (Session("Q7Answer4Weight") / Session("Q7Score")) * 100
        End If
        AEAFields(6) = "SurveyResponseID = " & s
        AEAFields(7) = "QuestionScore = " & Session("Q7Score")
        AEAFields(9) = ""
        AEAFields(10) = "EAModule = '" & sEAModule & "'"
        If IsNumeric(iEAModuleID) Then
            AEAFields(11) = "EAModuleID = " & iEAModuleID
        Else
            AEAFields(11) = "EAModuleID = NULL"
        End If
        bizObject = CreateObject("EasyAccess.biz")
        l = bizObject.EASave("SurveyResponseEntry", "SurveyResponseEntryID", AEAFields, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        'Save the eighth answer's response score.
        AEAFields(0) = "SurveyID = 1"
        AEAFields(1) = "SurveyQuestionID = 8"
        AEAFields(2) = "Question = '" & Replace(Question8.Text, "'", "''") & "'"
        ' Question 8 uses four options and the Q8 keys; it is the last question that carries a
        ' score.
        If Q8C1.Checked = True Then
            AEAFields(3) = "Answer = '" & Replace(Q8Answer1.Text, "'", "''") & "'"
            AEAFields(4) = "AnswerWeight = " & Session("Q8Answer1Weight")
            AEAFields(8) = "AnswerIndex = 1"
            AEAFields(5) = "ResponseScore = " & (Session("Q8Answer1Weight") / Session("Q8Score")) * 100
        End If
        If Q8C2.Checked = True Then
            AEAFields(3) = "Answer = '" & Replace(Q8Answer2.Text, "'", "''") & "'"
            AEAFields(4) = "AnswerWeight = " & Session("Q8Answer2Weight")
            AEAFields(8) = "AnswerIndex = 2"
            AEAFields(5) = "ResponseScore = " & (Session("Q8Answer2Weight") / Session("Q8Score")) * 100
        End If
        If Q8C3.Checked = True Then
            AEAFields(3) = "Answer = '" & Replace(Q8Answer3.Text, "'", "''") & "'"
            AEAFields(4) = "AnswerWeight = " & Session("Q8Answer3Weight")
            AEAFields(8) = "AnswerIndex = 3"
            AEAFields(5) = "ResponseScore = " & (Session("Q8Answer3Weight") / Session("Q8Score")) * 100
        End If
        If Q8C4.Checked = True Then
            AEAFields(3) = "Answer = '" & Replace(Q8Answer4.Text, "'", "''") & "'"
            AEAFields(4) = "AnswerWeight = " & Session("Q8Answer4Weight")
            AEAFields(8) = "AnswerIndex = 4"
            AEAFields(5) = "ResponseScore = " & (Session("Q8Answer4Weight") / Session("Q8Score")) * 100
        End If
        AEAFields(6) = "SurveyResponseID = " & s
        AEAFields(7) = "QuestionScore = " & Session("Q8Score")
        AEAFields(9) = ""
        AEAFields(10) = "EAModule = '" & sEAModule & "'"
        If IsNumeric(iEAModuleID) Then
            AEAFields(11) = "EAModuleID = " & iEAModuleID
        Else
            AEAFields(11) = "EAModuleID = NULL"
        End If
        bizObject = CreateObject("EasyAccess.biz")
        l = bizObject.EASave("SurveyResponseEntry", "SurveyResponseEntryID", AEAFields, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        'Save the Ninth answer's response score.
        AEAFields(0) = "SurveyID = 1"
        ' Question 9 saves the free text of Q9Answer1 with zero weight, score and index. Slots 10
        ' and 11 are not set here, so they carry the EAModule and EAModuleID text left from the
        ' question 8 save.
        AEAFields(1) = "SurveyQuestionID = 9"
        AEAFields(2) = "Question = '" & Replace(Question9.Text, "'", "''") & "'"
        AEAFields(3) = "Answer = '" & Replace(Q9Answer1.Text, "'", "''") & "'"
        AEAFields(4) = "AnswerWeight = 0"
        AEAFields(5) = "ResponseScore = 0"
        AEAFields(6) = "SurveyResponseID = " & s
        AEAFields(7) = "QuestionScore = 0"
        AEAFields(8) = "AnswerIndex = 0"
        AEAFields(9) = ""
        bizObject = CreateObject("EasyAccess.biz")
        l = bizObject.EASave("SurveyResponseEntry", "SurveyResponseEntryID", AEAFields, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        'Save the Tenth answer's response score.
        AEAFields(0) = "SurveyID = 1"
        AEAFields(1) = "SurveyQuestionID = 10"
        AEAFields(2) = "Question = '" & Replace(Question10.Text, "'", "''") & "'"
        ' The answer text joins the option caption and the EMailPhone text with an ampersand. A
        ' caption X with input Y is stored as X&Y, and quotes in either part are doubled.
        If Q10C1.Checked = True Then
            AEAFields(3) = "Answer = '" & Replace(Q10Answer1.Text, "'", "''") & "&" & Replace(EMailPhone.Text, "'", "''") & "'"
            AEAFields(8) = "AnswerIndex = 1"
        End If
        If Q10C2.Checked = True Then
            AEAFields(3) = "Answer = '" & Replace(Q10Answer2.Text, "'", "''") & "&" & Replace(EMailPhone.Text, "'", "''") & "'"
            AEAFields(8) = "AnswerIndex = 2"
        End If
        If Q10C3.Checked = True Then
            AEAFields(3) = "Answer = '" & Replace(Q10Answer3.Text, "'", "''") & "&" & Replace(EMailPhone.Text, "'", "''") & "'"
            AEAFields(8) = "AnswerIndex = 3"
        End If
        ' With no option ticked, the answer is stored empty with index 0, so no text from question
        ' 9 carries over into these slots.
        If Q10C1.Checked = False And Q10C2.Checked = False And Q10C3.Checked = False Then
            AEAFields(3) = "Answer = ''"
            AEAFields(8) = "AnswerIndex = 0"
        End If

        ' Question 10 carries no weight or score, so these fixed zeros replace whatever the slots
        ' held from the previous save.
        AEAFields(4) = "AnswerWeight = 0"
        AEAFields(5) = "ResponseScore = 0"
        AEAFields(6) = "SurveyResponseID = " & s
        AEAFields(7) = "QuestionScore = 0"
        AEAFields(9) = ""
        AEAFields(10) = "EAModule = '" & sEAModule & "'"
        If IsNumeric(iEAModuleID) Then
            AEAFields(11) = "EAModuleID = " & iEAModuleID
        Else
            AEAFields(11) = "EAModuleID = NULL"
        End If
        bizObject = CreateObject("EasyAccess.biz")
        l = bizObject.EASave("SurveyResponseEntry", "SurveyResponseEntryID", AEAFields, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        'Update the survey score.
        bizObject = CreateObject("EasyAccess.biz")
        ' SurveyScore becomes the total QuestionScore of every question defined for survey 1,
        ' answered or not. Questions whose score is NULL add nothing, because SQL SUM skips nulls.
        result = bizObject.EASQL("Update SurveyResponse set SurveyScore = (Select Sum(QuestionScore) from SurveyQuestion where SurveyID = 1) where SurveyResponseID = " & s, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        'Update the response score.
        bizObject = CreateObject("EasyAccess.biz")
        ' ResponseScore becomes the sum of this response's entry scores. Each entry score is
        ' already a percentage, so seven fully weighted answers sum to 700. This update must
        ' follow the save of every entry.
        result = bizObject.EASQL("Update SurveyResponse set ResponseScore = (Select Sum(ResponseScore) from SurveyResponseEntry where SurveyResponseID = " & s & ") where SurveyResponseID = " & s, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        'Update the response score percentage.
        bizObject = CreateObject("EasyAccess.biz")
        ' Runs last because it reads the two columns set by the previous updates; for example, a
        ' ResponseScore of 420 over a SurveyScore of 700 stores 60.
        result = bizObject.EASQL("Update SurveyResponse set ResponsePercentage =  (ResponseScore * 100) / SurveyScore  " & _
                " Where SurveyResponseID =  " & s, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        ' The redirect happens only after every save and update. If any call raises an error while
        ' tracing is off, the handler shows the error, and nothing in this handler removes the
        ' rows already written.
        Response.Redirect("SurveyThankYou.aspx")
        Exit Sub


ErrorHandler:
        ErrorMessage.Text = Server.HtmlEncode(Err.Description)
    End Sub

    ''' <summary>
    ''' Each check box of a question clears its siblings when it changes, so each group acts as one
    ''' choice. Change events are raised before the SaveSurvey click event, so the save sees the
    ''' cleared state. Unchecking also runs the handler, so when one box is unchecked and another
    ''' checked in the same postback, which box stays checked depends on the order the events are
    ''' raised.
    ''' </summary>
    Private Sub Q2C1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Q2C1.CheckedChanged
        Q2C2.Checked = False
        Q2C3.Checked = False
        Q2C4.Checked = False
        Q2C5.Checked = False
    End Sub

    Private Sub Q2C2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Q2C2.CheckedChanged
        Q2C1.Checked = False
        Q2C3.Checked = False
        Q2C4.Checked = False
        Q2C5.Checked = False
    End Sub

    Private Sub Q2C3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Q2C3.CheckedChanged
        Q2C1.Checked = False
        Q2C2.Checked = False
        Q2C4.Checked = False
        Q2C5.Checked = False
    End Sub

    Private Sub Q2C4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Q2C4.CheckedChanged
        Q2C1.Checked = False
        Q2C2.Checked = False
        Q2C3.Checked = False
        Q2C5.Checked = False
    End Sub

    Private Sub Q2C5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Q2C5.CheckedChanged
        Q2C1.Checked = False
        Q2C2.Checked = False
        Q2C3.Checked = False
        Q2C4.Checked = False
    End Sub

    ''' <summary>
    ''' The same single-choice rule applies to the five boxes of question 3.
    ''' </summary>
    Private Sub Q3C1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Q3C1.CheckedChanged
        Q3C2.Checked = False
        Q3C3.Checked = False
        Q3C4.Checked = False
        Q3C5.Checked = False
    End Sub

    Private Sub Q3C2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Q3C2.CheckedChanged
        Q3C1.Checked = False
        Q3C3.Checked = False
        Q3C4.Checked = False
        Q3C5.Checked = False
    End Sub

    Private Sub Q3C3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Q3C3.CheckedChanged
        Q3C1.Checked = False
        Q3C2.Checked = False
        Q3C4.Checked = False
        Q3C5.Checked = False
    End Sub

    Private Sub Q3C4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Q3C4.CheckedChanged
        Q3C1.Checked = False
        Q3C2.Checked = False
        Q3C3.Checked = False
        Q3C5.Checked = False
    End Sub

    Private Sub Q3C5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Q3C5.CheckedChanged
        Q3C1.Checked = False
        Q3C2.Checked = False
        Q3C3.Checked = False
        Q3C4.Checked = False
    End Sub

    ''' <summary>
    ''' The same single-choice rule applies to the five boxes of question 4.
    ''' </summary>
    Private Sub Q4C1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Q4C1.CheckedChanged
        Q4C2.Checked = False
        Q4C3.Checked = False
        Q4C4.Checked = False
        Q4C5.Checked = False
    End Sub

    Private Sub Q4C2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Q4C2.CheckedChanged
        Q4C1.Checked = False
        Q4C3.Checked = False
        Q4C4.Checked = False
        Q4C5.Checked = False
    End Sub

    Private Sub Q4C3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Q4C3.CheckedChanged
        Q4C1.Checked = False
        Q4C2.Checked = False
        Q4C4.Checked = False
        Q4C5.Checked = False
    End Sub

    Private Sub Q4C4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Q4C4.CheckedChanged
        Q4C1.Checked = False
        Q4C2.Checked = False
        Q4C3.Checked = False
        Q4C5.Checked = False
    End Sub

    Private Sub Q4C5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Q4C5.CheckedChanged
        Q4C1.Checked = False
        Q4C2.Checked = False
        Q4C3.Checked = False
        Q4C4.Checked = False
    End Sub

    ''' <summary>
    ''' Question 5 has four boxes, so each handler clears the other three.
    ''' </summary>
    Private Sub Q5C1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Q5C1.CheckedChanged
        Q5C2.Checked = False
        Q5C3.Checked = False
        Q5C4.Checked = False
    End Sub

    Private Sub Q5C2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Q5C2.CheckedChanged
        Q5C1.Checked = False
        Q5C3.Checked = False
        Q5C4.Checked = False
    End Sub

    Private Sub Q5C3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Q5C3.CheckedChanged
        Q5C1.Checked = False
        Q5C2.Checked = False
        Q5C4.Checked = False
    End Sub

    Private Sub Q5C4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Q5C4.CheckedChanged
        Q5C1.Checked = False
        Q5C2.Checked = False
        Q5C3.Checked = False
    End Sub

    ''' <summary>
    ''' The same four-box single-choice rule applies to question 6.
    ''' </summary>
    Private Sub Q6C1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Q6C1.CheckedChanged
        Q6C2.Checked = False
        Q6C3.Checked = False
        Q6C4.Checked = False
    End Sub

    Private Sub Q6C2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Q6C2.CheckedChanged
        Q6C1.Checked = False
        Q6C3.Checked = False
        Q6C4.Checked = False
    End Sub

    Private Sub Q6C3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Q6C3.CheckedChanged
        Q6C1.Checked = False
        Q6C2.Checked = False
        Q6C4.Checked = False
    End Sub

    Private Sub Q6C4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Q6C4.CheckedChanged
        Q6C1.Checked = False
        Q6C2.Checked = False
        Q6C3.Checked = False
    End Sub

    ''' <summary>
    ''' The same four-box single-choice rule applies to question 7.
    ''' </summary>
    Private Sub Q7C1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Q7C1.CheckedChanged
        Q7C2.Checked = False
        Q7C3.Checked = False
        Q7C4.Checked = False
    End Sub

    Private Sub Q7C2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Q7C2.CheckedChanged
        Q7C1.Checked = False
        Q7C3.Checked = False
        Q7C4.Checked = False
    End Sub

    Private Sub Q7C3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Q7C3.CheckedChanged
        Q7C1.Checked = False
        Q7C2.Checked = False
        Q7C4.Checked = False
    End Sub

    Private Sub Q7C4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Q7C4.CheckedChanged
        Q7C1.Checked = False
        Q7C2.Checked = False
        Q7C3.Checked = False
    End Sub

    ''' <summary>
    ''' The same four-box single-choice rule applies to question 8.
    ''' </summary>
    Private Sub Q8C1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Q8C1.CheckedChanged
        Q8C2.Checked = False
        Q8C3.Checked = False
        Q8C4.Checked = False
    End Sub

    Private Sub Q8C2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Q8C2.CheckedChanged
        Q8C1.Checked = False
        Q8C3.Checked = False
        Q8C4.Checked = False
    End Sub

    Private Sub Q8C3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Q8C3.CheckedChanged
        Q8C1.Checked = False
        Q8C2.Checked = False
        Q8C4.Checked = False
    End Sub

    Private Sub Q8C4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Q8C4.CheckedChanged
        Q8C1.Checked = False
        Q8C2.Checked = False
        Q8C3.Checked = False
    End Sub

    ''' <summary>
    ''' Question 10 has three boxes. Leaving all three unchecked is allowed and saves an empty
    ''' answer with index 0.
    ''' </summary>
    Private Sub Q10C1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Q10C1.CheckedChanged
        Q10C2.Checked = False
        Q10C3.Checked = False
    End Sub

    Private Sub Q10C2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Q10C2.CheckedChanged
        Q10C1.Checked = False
        Q10C3.Checked = False
    End Sub

    Private Sub Q10C3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Q10C3.CheckedChanged
        Q10C1.Checked = False
        Q10C2.Checked = False
    End Sub

    ''' <summary>
    ''' Registers a startup script under the fixed key FocusScript that focuses the control by its
    ''' client ID. A second registration with the same key in one request is not added again, so
    ''' only the first focus request takes effect.
    ''' </summary>
    Private Sub SetFocus(ByVal ctrl As System.Web.UI.Control)
        Dim focusScript As String = "<script language='javascript'>" & "document.getElementById('" + ctrl.ClientID + "').focus();</script>"
        Page.RegisterStartupScript("FocusScript", focusScript)
    End Sub

    ''' <summary>
    ''' Sends the browser to the help page without ending the session, so the stored scores remain
    ''' available.
    ''' </summary>
    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    Protected Sub Q3Answer2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Q3Answer2.TextChanged

    End Sub
End Class
