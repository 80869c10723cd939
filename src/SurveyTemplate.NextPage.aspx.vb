Imports ADODB
Partial Public Class SurveyTemplate
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Click handler for the NextPage button. It checks the form's fields in a fixed order and
    ''' stops at the first one that fails. Once every check passes, it writes one survey row, ten
    ''' question rows and their answer rows through a late-bound business object. Every row is keyed
    ''' to survey 1, whatever name was typed.
    ''' </summary>
    Private Sub NextPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NextPage.Click
        ' Question 2's text is the only question text this handler requires. Trim makes a box
        ' holding only spaces count as empty, so "   " is rejected the same as "".
        If Trim(Question2.Text).Length = 0 Then
            ' This message goes straight into the response stream through Response.Write instead
            ' of the ErrorMessage label used by most later checks. It also passes no title
            ' argument to MsgBox, so the session title is not applied here.
            Response.Write("<script language=""vbscript"">MsgBox(""Please enter Question number 2."")</script>")
            Exit Sub
        End If
        ' The local error handler is armed only when the session value equals the string "False".
        ' With any other value, or no value at all, a runtime failure below surfaces as an
        ' ordinary exception instead of the summary message at ErrorHandler.
        If Session("Tracing") = "False" Then
            ' Once armed, the handler covers every statement after this point, including the
            ' validation and each business-object call. The first raised error jumps straight to
            ' ErrorHandler and skips every write not yet made.
            On Error GoTo ErrorHandler
        End If
        Dim LoginID As String
        Dim Result As Boolean
        ' Declared As Object, so CreateObject's result and the EAUpdate calls on it are bound by
        ' name at run time. A misspelt method or a wrong argument count is only detected when that
        ' line executes.
        Dim bizObject As Object
        ' Ten of this array's 256 slots (indexes 0 to 255) are filled for the survey row. The
        ' other slots stay Nothing, and the whole array is handed to the business object in one
        ' call.
        Dim RecordValuesX(255) As Object
        Dim rs As New Recordset
        ' A blank survey name stops the click before anything is written. The check trims the
        ' name, and the name is stored trimmed at RecordValuesX(0), so " x " passes and is saved
        ' as "x".
        If Trim(SurveyName.Text).Length = 0 Then
            Response.Write("<script language=""vbscript"">MsgBox(""You must enter a name for this Survey"")</script>")
            Exit Sub
        End If
        ' Each numeric check puts a client-side VBScript message box into the ErrorMessage label,
        ' which renders it as part of the page. It then moves focus to the offending box with
        ' SetFocus and leaves. Only the first bad field is reported per click, and nothing is
        ' saved.
        If Not IsNumeric(Q2Score.Text) Then
            ' The message-box title comes from the session and is concatenated inside the quoted
            ' title argument. A title containing a double quote would therefore end the VBScript
            ' string early.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The score for Question 2 is not numeric."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Q2Score)
            Exit Sub
        End If
        ' Weights are checked in answer order, after the score. For example, if the weights for
        ' answers 2 and 4 both hold "abc", only answer 2 is reported and focused; answer 4 is
        ' reported on the next click once answer 2 is fixed.
        If Not IsNumeric(Q2Answer1Weight.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Answer Weight for Question 2's first answer is not numeric."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Q2Answer1Weight)
            Exit Sub
        End If
        If Not IsNumeric(Q2Answer2Weight.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Answer Weight for Question 2's second answer is not numeric."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Q2Answer2Weight)
            Exit Sub
        End If
        If Not IsNumeric(Q2Answer3Weight.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Answer Weight for Question 2's third answer is not numeric."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Q2Answer3Weight)
            Exit Sub
        End If
        If Not IsNumeric(Q2Answer4Weight.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Answer Weight for Question 2's fourth answer is not numeric."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Q2Answer4Weight)
            Exit Sub
        End If
        If Not IsNumeric(Q2Answer5Weight.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Answer Weight for Question 2's fifth answer is not numeric."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Q2Answer5Weight)
            Exit Sub
        End If
        'Question 3
        If Trim(SurveyName.Text).Length = 0 Then
            Response.Write("<script language=""vbscript"">MsgBox(""You must enter a name for this Survey"")</script>")
            Exit Sub
        End If
        ' Question 3 follows the same sequence as question 2: the score first, then five answer
        ' weights. That matches the five answer rows written for question 3 further down.
        If Not IsNumeric(Q3Score.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The score for Question 3 is not numeric."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Q3Score)
            Exit Sub
        End If
        If Not IsNumeric(Q3Answer1Weight.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Answer Weight for Question 3's first answer is not numeric."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Q3Answer1Weight)
            Exit Sub
        End If
        If Not IsNumeric(Q3Answer2Weight.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Answer Weight for Question 3's second answer is not numeric."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Q3Answer2Weight)
            Exit Sub
        End If
        If Not IsNumeric(Q3Answer3Weight.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Answer Weight for Question 3's third answer is not numeric."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Q3Answer3Weight)
            Exit Sub
        End If
        If Not IsNumeric(Q3Answer4Weight.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Answer Weight for Question 3's fourth answer is not numeric."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Q3Answer4Weight)
            Exit Sub
        End If
        If Not IsNumeric(Q3Answer5Weight.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Answer Weight for Question 3's fifth answer is not numeric."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Q3Answer5Weight)
            Exit Sub
        End If
        'Question 4
        If Trim(SurveyName.Text).Length = 0 Then
            Response.Write("<script language=""vbscript"">MsgBox(""You must enter a name for this Survey"")</script>")
            Exit Sub
        End If
        ' Question 4 also checks a score and five weights. This is the same count as the answer
        ' rows saved for it below, each of whose weights is sent as an unquoted number.
        If Not IsNumeric(Q4Score.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The score for Question 4 is not numeric."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Q4Score)
            Exit Sub
        End If
        If Not IsNumeric(Q4Answer1Weight.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Answer Weight for Question 4's first answer is not numeric."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Q4Answer1Weight)
            Exit Sub
        End If
        If Not IsNumeric(Q4Answer2Weight.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Answer Weight for Question 4's second answer is not numeric."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Q4Answer2Weight)
            Exit Sub
        End If
        If Not IsNumeric(Q4Answer3Weight.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Answer Weight for Question 4's third answer is not numeric."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Q4Answer3Weight)
            Exit Sub
        End If
        If Not IsNumeric(Q4Answer4Weight.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Answer Weight for Question 4's fourth answer is not numeric."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Q4Answer4Weight)
            Exit Sub
        End If
        If Not IsNumeric(Q4Answer5Weight.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Answer Weight for Question 4's fifth answer is not numeric."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Q4Answer5Weight)
            Exit Sub
        End If
        'Question 5
        If Trim(SurveyName.Text).Length = 0 Then
            Response.Write("<script language=""vbscript"">MsgBox(""You must enter a name for this Survey"")</script>")
            Exit Sub
        End If
        ' Question 5 checks its score and four weights. Four answer rows are written for it below,
        ' using ValueOrder 1 to 4.
        If Not IsNumeric(Q5Score.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The score for Question 5 is not numeric."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Q5Score)
            Exit Sub
        End If
        If Not IsNumeric(Q5Answer1Weight.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Answer Weight for Question 5's first answer is not numeric."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Q5Answer1Weight)
            Exit Sub
        End If
        If Not IsNumeric(Q5Answer2Weight.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Answer Weight for Question 5's second answer is not numeric."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Q5Answer2Weight)
            Exit Sub
        End If
        If Not IsNumeric(Q5Answer3Weight.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Answer Weight for Question 5's third answer is not numeric."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Q5Answer3Weight)
            Exit Sub
        End If
        If Not IsNumeric(Q5Answer4Weight.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Answer Weight for Question 5's fourth answer is not numeric."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Q5Answer4Weight)
            Exit Sub
        End If
        'Question 6
        If Not IsNumeric(Q6Score.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The score for Question 6 is not numeric."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Q6Score)
            Exit Sub
        End If
        If Not IsNumeric(Q6Answer1Weight.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Answer Weight for Question 6's first answer is not numeric."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Q6Answer1Weight)
            Exit Sub
        End If
        If Not IsNumeric(Q6Answer2Weight.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Answer Weight for Question 6's second answer is not numeric."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Q6Answer2Weight)
            Exit Sub
        End If
        If Not IsNumeric(Q6Answer3Weight.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Answer Weight for Question 6's third answer is not numeric."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Q6Answer3Weight)
            Exit Sub
        End If
        If Not IsNumeric(Q6Answer4Weight.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Answer Weight for Question 6's fourth answer is not numeric."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Q6Answer4Weight)
            Exit Sub
        End If
        'Question 7
        If Not IsNumeric(Q7Score.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The score for Question 7 is not numeric."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Q7Score)
            Exit Sub
        End If
        If Not IsNumeric(Q7Answer1Weight.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Answer Weight for Question 7's first answer is not numeric."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Q7Answer1Weight)
            Exit Sub
        End If
        If Not IsNumeric(Q7Answer2Weight.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Answer Weight for Question 7's second answer is not numeric."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Q7Answer2Weight)
            Exit Sub
        End If
        If Not IsNumeric(Q7Answer3Weight.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Answer Weight for Question 7's third answer is not numeric."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Q7Answer3Weight)
            Exit Sub
        End If
        If Not IsNumeric(Q7Answer4Weight.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Answer Weight for Question 7's fourth answer is not numeric."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Q7Answer4Weight)
            Exit Sub
        End If
        'Question 8
        If Not IsNumeric(Q8Score.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The score for Question 8 is not numeric."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Q8Score)
            Exit Sub
        End If
        If Not IsNumeric(Q8Answer1Weight.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Answer Weight for Question 8's first answer is not numeric."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Q8Answer1Weight)
            Exit Sub
        End If
        If Not IsNumeric(Q8Answer2Weight.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Answer Weight for Question 8's second answer is not numeric."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Q8Answer2Weight)
            Exit Sub
        End If
        If Not IsNumeric(Q8Answer3Weight.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Answer Weight for Question 8's third answer is not numeric."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Q8Answer3Weight)
            Exit Sub
        End If
        If Not IsNumeric(Q8Answer4Weight.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Answer Weight for Question 8's fourth answer is not numeric."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Q8Answer4Weight)
            Exit Sub
        End If
        ' The thank-you message is tested after trimming, so whitespace alone counts as missing.
        ' The copy saved at RecordValuesX(9) is not trimmed, so leading or trailing spaces typed
        ' by the user are kept.
        If Trim(ThankYouMessage.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter the Survey Thank You Message at the bottom of the page."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(ThankYouMessage)
            Exit Sub
        End If
        'Add the Survey and questions to the database
        RecordValuesX(0) = "SurveyName = '" & Replace(Trim(SurveyName.Text), "'", "''") & "'"
        ' These survey settings are fixed literals, not form values. Every survey saved from this
        ' page gets the same module, threshold, enabled flag, qualification, comment, status and
        ' point values.
        RecordValuesX(1) = "SurveyModule = 'Global'"
        RecordValuesX(2) = "SurveyThreshold = '100'"
        RecordValuesX(3) = "SurveyEnabled = 'Enabled'"
        RecordValuesX(4) = "SurveyQualification = '1=1'"
        RecordValuesX(5) = "SurveyComments = '.Biz Predefined Satisfaction Survey'"
        RecordValuesX(6) = "SurveyStatus = 'Active'"
        ' The owner is the logged-in user's login ID from the session. It is quote-doubled the
        ' same way as typed text so it stays inside its quoted literal.
        RecordValuesX(7) = "SurveyOwner = '" & Replace(Session("LoginID"), "'", "''") & "'"
        ' SurveyPoints is sent as a bare number. SurveyThreshold above is sent as the quoted
        ' string '100', so the two fragments differ in quoting even though both carry 100.
        RecordValuesX(8) = "SurveyPoints = 100"
        ' The thank-you text keeps its original spacing but has its single quotes doubled. A
        ' message of It's done is sent as SurveyThankYouMessage = 'It''s done'.
        RecordValuesX(9) = "SurveyThankYouMessage = '" & Replace(ThankYouMessage.Text, "'", "''") & "'"
        ' The criteria string and the record ID both point at survey 1. Every question and answer
        ' row below also carries SurveyID = 1, so this page always writes to survey 1 regardless
        ' of the name entered.
        Dim RQ As String = "SurveyID = 1"
        ' The login ID travels twice in each call, once through this local and once straight from
        ' the session. The session's login type and session ID are also passed on every call.
        LoginID = Session("LoginID")
        Dim RID As Long = 1
        ' The component is created from its ProgID. If it is not registered, CreateObject raises
        ' an error. That error lands in ErrorHandler when the handler is armed and propagates
        ' otherwise.
        bizObject = CreateObject("EasyAccess.biz")
        ' Arguments in order: record ID, table name, criteria, user, field array, login type,
        ' login ID, session ID. The Boolean returned is the only success signal this method looks
        ' at.
        Result = bizObject.EAUpdate(RID, "Survey", RQ, LoginID, RecordValuesX, Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' Clearing the variable drops this method's reference. A fresh instance is created for
        ' every later write, so no state is carried on the object from one call to the next.
        bizObject = Nothing
        ' If this survey write returns False, the user sees "could not be saved" and no question
        ' or answer row is touched, because the method exits before any of those calls.
        If Not Result Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Survey could not be saved."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' A separate array holds question and answer rows. Only slots 0 to 3 are assigned, and
        ' every block below sets all four before its call, so nothing from one row leaks into the
        ' next. A field added in slot 4 would stay in the array and be resent by every later call
        ' unless each block reset it.
        Dim RecordValues(255) As Object
        ' Question rows carry the parent survey ID, the trimmed question text with quotes doubled,
        ' the display order and an enabled flag, in that slot order.
        RecordValues(0) = "SurveyID = 1"
        RecordValues(1) = "SurveyQuestion = '" & Replace(Trim(Question1.Text), "'", "''") & "'"
        RecordValues(2) = "SurveyQuestionOrder = 1"
        RecordValues(3) = "QuestionEnabled = 'Enabled'"
        ' Question 1 is located by its order within survey 1. Questions 2 to 10 are located by
        ' SurveyQuestionID alone, with the record ID equal to the question number.
        RQ = "SurveyQuestionOrder  = 1 and SurveyID = 1"
        RID = 1
        bizObject = CreateObject("EasyAccess.biz")
        ' From here on Result is reassigned by each call and not tested. A write that returns
        ' False lets the remaining writes continue; only a raised error reaches ErrorHandler.
        Result = bizObject.EAUpdate(RID, "SurveyQuestion", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        'Question 1 
        RecordValues(0) = "SurveyID = 1"
        RecordValues(1) = "SurveyAnswer = '" & Replace(Trim(Q1Answer1.Text), "'", "''") & "'"
        RecordValues(2) = "Enabled = 'Enabled'"
        RecordValues(3) = "AnswerWeight = 100"
        RQ = "SurveyID = 1 and SurveyQuestionID = 1 and ValueOrder = 1"
        RID = 1
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(RID, "SurveyAnswer", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        RecordValues(0) = "SurveyID = 1"
        ' Second answer for question 1. The criteria differ from the previous block only by
        ' ValueOrder = 2, and slots 0, 2 and 3 are set to the same values again.
        RecordValues(1) = "SurveyAnswer = '" & Replace(Trim(Q1Answer2.Text), "'", "''") & "'"
        RecordValues(2) = "Enabled = 'Enabled'"
        RecordValues(3) = "AnswerWeight = 100"
        RQ = "SurveyID = 1 and SurveyQuestionID = 1 and ValueOrder = 2"
        RID = 1
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(RID, "SurveyAnswer", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        'Question 2
        RecordValues(0) = "SurveyID = 1"
        RecordValues(1) = "SurveyQuestion = '" & Replace(Trim(Question2.Text), "'", "''") & "'"
        RecordValues(2) = "SurveyQuestionOrder = 2"
        RecordValues(3) = "QuestionEnabled = 'Enabled'"
        RQ = "SurveyQuestionID = 2"
        RID = 2
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(RID, "SurveyQuestion", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        RecordValues(0) = "SurveyID = 1"
        RecordValues(1) = "SurveyAnswer = '" & Replace(Trim(Q2Answer1.Text), "'", "''") & "'"
        RecordValues(2) = "Enabled = 'Enabled'"
        ' Percent signs are removed and the rest is appended without quotes, so the weight goes in
        ' as a bare number. For example, a weight typed as 25 gives AnswerWeight = 25.
        RecordValues(3) = "AnswerWeight = " & Replace(Q2Answer1Weight.Text, "%", "")
        RQ = "SurveyID = 1 and SurveyQuestionID = 2 and ValueOrder = 1"
        ' From question 2 on, answer record IDs run on across questions. Question 2's five answers
        ' take 1 to 5, question 3's take 6 to 10, question 4's take 11 to 15, and so on up to 34
        ' for question 10's third answer.
        RID = 1
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(RID, "SurveyAnswer", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        RecordValues(0) = "SurveyID = 1"
        RecordValues(1) = "SurveyAnswer = '" & Replace(Trim(Q2Answer2.Text), "'", "''") & "'"
        RecordValues(2) = "Enabled = 'Enabled'"
        RecordValues(3) = "AnswerWeight = " & Replace(Q2Answer2Weight.Text, "%", "")
        RQ = "SurveyID = 1 and SurveyQuestionID = 2 and ValueOrder = 2"
        ' Each following answer block advances ValueOrder and the record ID together. Here the
        ' values are 2 and 2; answer 5 ends at 5 and 5.
        RID = 2
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(RID, "SurveyAnswer", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        RecordValues(0) = "SurveyID = 1"
        RecordValues(1) = "SurveyAnswer = '" & Replace(Trim(Q2Answer3.Text), "'", "''") & "'"
        RecordValues(2) = "Enabled = 'Enabled'"
        RecordValues(3) = "AnswerWeight = " & Replace(Q2Answer3Weight.Text, "%", "")
        RQ = "SurveyID = 1 and SurveyQuestionID = 2 and ValueOrder = 3"
        RID = 3
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(RID, "SurveyAnswer", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        RecordValues(0) = "SurveyID = 1"
        RecordValues(1) = "SurveyAnswer = '" & Replace(Trim(Q2Answer4.Text), "'", "''") & "'"
        RecordValues(2) = "Enabled = 'Enabled'"
        RecordValues(3) = "AnswerWeight = " & Replace(Q2Answer4Weight.Text, "%", "")
        RQ = "SurveyID = 1 and SurveyQuestionID = 2 and ValueOrder = 4"
        RID = 4
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(RID, "SurveyAnswer", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        RecordValues(0) = "SurveyID = 1"
        RecordValues(1) = "SurveyAnswer = '" & Replace(Trim(Q2Answer5.Text), "'", "''") & "'"
        RecordValues(2) = "Enabled = 'Enabled'"
        RecordValues(3) = "AnswerWeight = " & Replace(Q2Answer5Weight.Text, "%", "")
        RQ = "SurveyID = 1 and SurveyQuestionID = 2 and ValueOrder = 5"
        RID = 5
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(RID, "SurveyAnswer", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        'Question 3
        RecordValues(0) = "SurveyID = 1"
        ' Question 3's row follows the question 2 pattern: order 3, criteria SurveyQuestionID = 3,
        ' record ID 3.
        RecordValues(1) = "SurveyQuestion = '" & Replace(Trim(Question3.Text), "'", "''") & "'"
        RecordValues(2) = "SurveyQuestionOrder = 3"
        RecordValues(3) = "QuestionEnabled = 'Enabled'"
        RQ = "SurveyQuestionID = 3"
        RID = 3
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(RID, "SurveyQuestion", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        RecordValues(0) = "SurveyID = 1"
        RecordValues(1) = "SurveyAnswer = '" & Replace(Trim(Q3Answer1.Text), "'", "''") & "'"
        RecordValues(2) = "Enabled = 'Enabled'"
        RecordValues(3) = "AnswerWeight = " & Replace(Q3Answer1Weight.Text, "%", "")
        RQ = "SurveyID = 1 and SurveyQuestionID = 3 and ValueOrder = 1"
        ' Question 3's answers continue the record-ID sequence at 6 rather than restarting.
        ' ValueOrder restarts at 1 for each question.
        RID = 6
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(RID, "SurveyAnswer", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        RecordValues(0) = "SurveyID = 1"
        RecordValues(1) = "SurveyAnswer = '" & Replace(Trim(Q3Answer2.Text), "'", "''") & "'"
        RecordValues(2) = "Enabled = 'Enabled'"
        RecordValues(3) = "AnswerWeight = " & Replace(Q3Answer2Weight.Text, "%", "")
        RQ = "SurveyID = 1 and SurveyQuestionID = 3 and ValueOrder = 2"
        RID = 7
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(RID, "SurveyAnswer", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        RecordValues(0) = "SurveyID = 1"
        RecordValues(1) = "SurveyAnswer = '" & Replace(Trim(Q3Answer3.Text), "'", "''") & "'"
        RecordValues(2) = "Enabled = 'Enabled'"
        ' The extra spaces after the equals sign here and in later weight fragments only change
        ' the whitespace in the text passed. The number that follows is built the same way.
        RecordValues(3) = "AnswerWeight =  " & Replace(Q3Answer3Weight.Text, "%", "")
        RQ = "SurveyID = 1 and SurveyQuestionID = 3 and ValueOrder = 3"
        RID = 8
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(RID, "SurveyAnswer", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        RecordValues(0) = "SurveyID = 1"
        RecordValues(1) = "SurveyAnswer = '" & Replace(Trim(Q3Answer4.Text), "'", "''") & "'"
        RecordValues(2) = "Enabled = 'Enabled'"
        RecordValues(3) = "AnswerWeight =  " & Replace(Q3Answer4Weight.Text, "%", "")
        RQ = "SurveyID = 1 and SurveyQuestionID = 3 and ValueOrder = 4"
        RID = 9
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(RID, "SurveyAnswer", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        RecordValues(0) = "SurveyID = 1"
        RecordValues(1) = "SurveyAnswer = '" & Replace(Trim(Q3Answer5.Text), "'", "''") & "'"
        RecordValues(2) = "Enabled = 'Enabled'"
        RecordValues(3) = "AnswerWeight =  " & Replace(Q3Answer5Weight.Text, "%", "")
        RQ = "SurveyID = 1 and SurveyQuestionID = 3 and ValueOrder = 5"
        RID = 10
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(RID, "SurveyAnswer", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        'Question 4
        RecordValues(0) = "SurveyID = 1"
        ' Question 4 writes its question row, then five answer rows with ValueOrder 1 to 5 and
        ' record IDs 11 to 15.
        RecordValues(1) = "SurveyQuestion = '" & Replace(Trim(Question4.Text), "'", "''") & "'"
        RecordValues(2) = "SurveyQuestionOrder = 4"
        RecordValues(3) = "QuestionEnabled = 'Enabled'"
        RQ = "SurveyQuestionID = 4"
        RID = 4
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(RID, "SurveyQuestion", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        RecordValues(0) = "SurveyID = 1"
        RecordValues(1) = "SurveyAnswer = '" & Replace(Trim(Q4Answer1.Text), "'", "''") & "'"
        RecordValues(2) = "Enabled = 'Enabled'"
        RecordValues(3) = "AnswerWeight =  " & Replace(Q4Answer1Weight.Text, "%", "")
        RQ = "SurveyID = 1 and SurveyQuestionID = 4 and ValueOrder = 1"
        ' First answer of question 4. Its weight comes from Q4Answer1Weight, which was checked as
        ' numeric before any write.
        RID = 11
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(RID, "SurveyAnswer", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        RecordValues(0) = "SurveyID = 1"
        RecordValues(1) = "SurveyAnswer = '" & Replace(Trim(Q4Answer2.Text), "'", "''") & "'"
        RecordValues(2) = "Enabled = 'Enabled'"
        RecordValues(3) = "AnswerWeight =   " & Replace(Q4Answer2Weight.Text, "%", "")
        RQ = "SurveyID = 1 and SurveyQuestionID = 4 and ValueOrder = 2"
        RID = 12
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(RID, "SurveyAnswer", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        RecordValues(0) = "SurveyID = 1"
        RecordValues(1) = "SurveyAnswer = '" & Replace(Trim(Q4Answer3.Text), "'", "''") & "'"
        RecordValues(2) = "Enabled = 'Enabled'"
        RecordValues(3) = "AnswerWeight =   " & Replace(Q4Answer3Weight.Text, "%", "")
        RQ = "SurveyID = 1 and SurveyQuestionID = 4 and ValueOrder = 3"
        RID = 13
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(RID, "SurveyAnswer", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        RecordValues(0) = "SurveyID = 1"
        RecordValues(1) = "SurveyAnswer = '" & Replace(Trim(Q4Answer4.Text), "'", "''") & "'"
        RecordValues(2) = "Enabled = 'Enabled'"
        RecordValues(3) = "AnswerWeight =   " & Replace(Q4Answer4Weight.Text, "%", "")
        RQ = "SurveyID = 1 and SurveyQuestionID = 4 and ValueOrder = 4"
        RID = 14
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(RID, "SurveyAnswer", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        RecordValues(0) = "SurveyID = 1"
        RecordValues(1) = "SurveyAnswer = '" & Replace(Trim(Q4Answer5.Text), "'", "''") & "'"
        RecordValues(2) = "Enabled = 'Enabled'"
        RecordValues(3) = "AnswerWeight =   " & Replace(Q4Answer5Weight.Text, "%", "")
        RQ = "SurveyID = 1 and SurveyQuestionID = 4 and ValueOrder = 5"
        RID = 15
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(RID, "SurveyAnswer", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        'Question 5
        RecordValues(0) = "SurveyID = 1"
        ' Question 5 writes its question row, then only four answer rows. Its record IDs run from
        ' 16 to 19, so question 6 starts at 20.
        RecordValues(1) = "SurveyQuestion = '" & Replace(Trim(Question5.Text), "'", "''") & "'"
        RecordValues(2) = "SurveyQuestionOrder = 5"
        RecordValues(3) = "QuestionEnabled = 'Enabled'"
        RQ = "SurveyQuestionID = 5"
        RID = 5
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(RID, "SurveyQuestion", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        RecordValues(0) = "SurveyID = 1"
        RecordValues(1) = "SurveyAnswer = '" & Replace(Trim(Q5Answer1.Text), "'", "''") & "'"
        RecordValues(2) = "Enabled = 'Enabled'"
        RecordValues(3) = "AnswerWeight =   " & Replace(Q5Answer1Weight.Text, "%", "")
        RQ = "SurveyID = 1 and SurveyQuestionID = 5 and ValueOrder = 1"
        ' The question 5 answers use ValueOrder 1 to 4, matching the four weights validated for
        ' this question.
        RID = 16
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(RID, "SurveyAnswer", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        RecordValues(0) = "SurveyID = 1"
        RecordValues(1) = "SurveyAnswer = '" & Replace(Trim(Q5Answer2.Text), "'", "''") & "'"
        RecordValues(2) = "Enabled = 'Enabled'"
        RecordValues(3) = "AnswerWeight =   " & Replace(Q5Answer2Weight.Text, "%", "")
        RQ = "SurveyID = 1 and SurveyQuestionID = 5 and ValueOrder = 2"
        RID = 17
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(RID, "SurveyAnswer", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        RecordValues(0) = "SurveyID = 1"
        RecordValues(1) = "SurveyAnswer = '" & Replace(Trim(Q5Answer3.Text), "'", "''") & "'"
        RecordValues(2) = "Enabled = 'Enabled'"
        RecordValues(3) = "AnswerWeight =   " & Replace(Q5Answer3Weight.Text, "%", "")
        RQ = "SurveyID = 1 and SurveyQuestionID = 5 and ValueOrder = 3"
        RID = 18
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(RID, "SurveyAnswer", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        RecordValues(0) = "SurveyID = 1"
        RecordValues(1) = "SurveyAnswer = '" & Replace(Trim(Q5Answer4.Text), "'", "''") & "'"
        RecordValues(2) = "Enabled = 'Enabled'"
        RecordValues(3) = "AnswerWeight =   " & Replace(Q5Answer4Weight.Text, "%", "")
        RQ = "SurveyID = 1 and SurveyQuestionID = 5 and ValueOrder = 4"
        RID = 19
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(RID, "SurveyAnswer", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        'Question 6
        RecordValues(0) = "SurveyID = 1"
        ' Question 6 has four answers, with record IDs 20 to 23. This is the first of three
        ' consecutive four-answer questions.
        RecordValues(1) = "SurveyQuestion = '" & Replace(Trim(Question6.Text), "'", "''") & "'"
        RecordValues(2) = "SurveyQuestionOrder = 6"
        RecordValues(3) = "QuestionEnabled = 'Enabled'"
        RQ = "SurveyQuestionID = 6"
        RID = 6
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(RID, "SurveyQuestion", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        RecordValues(0) = "SurveyID = 1"
        RecordValues(1) = "SurveyAnswer = '" & Replace(Trim(Q6Answer1.Text), "'", "''") & "'"
        RecordValues(2) = "Enabled = 'Enabled'"
        RecordValues(3) = "AnswerWeight =   " & Replace(Q6Answer1Weight.Text, "%", "")
        RQ = "SurveyID = 1 and SurveyQuestionID = 6 and ValueOrder = 1"
        ' The weights for questions 6 to 8 come from form fields in the same way as question 2,
        ' with percent signs dropped and the value left unquoted.
        RID = 20
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(RID, "SurveyAnswer", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        RecordValues(0) = "SurveyID = 1"
        RecordValues(1) = "SurveyAnswer = '" & Replace(Trim(Q6Answer2.Text), "'", "''") & "'"
        RecordValues(2) = "Enabled = 'Enabled'"
        RecordValues(3) = "AnswerWeight = " & Replace(Q6Answer2Weight.Text, "%", "")
        RQ = "SurveyID = 1 and SurveyQuestionID = 6 and ValueOrder = 2"
        RID = 21
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(RID, "SurveyAnswer", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        RecordValues(0) = "SurveyID = 1"
        RecordValues(1) = "SurveyAnswer = '" & Replace(Trim(Q6Answer3.Text), "'", "''") & "'"
        RecordValues(2) = "Enabled = 'Enabled'"
        RecordValues(3) = "AnswerWeight =  " & Replace(Q6Answer3Weight.Text, "%", "")
        RQ = "SurveyID = 1 and SurveyQuestionID = 6 and ValueOrder = 3"
        RID = 22
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(RID, "SurveyAnswer", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        RecordValues(0) = "SurveyID = 1"
        RecordValues(1) = "SurveyAnswer = '" & Replace(Trim(Q6Answer4.Text), "'", "''") & "'"
        RecordValues(2) = "Enabled = 'Enabled'"
        RecordValues(3) = "AnswerWeight =  " & Replace(Q6Answer4Weight.Text, "%", "")
        RQ = "SurveyID = 1 and SurveyQuestionID = 6 and ValueOrder = 4"
        RID = 23
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(RID, "SurveyAnswer", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        'Question 7
        RecordValues(0) = "SurveyID = 1"
        ' Question 7's four answers take record IDs 24 to 27, continuing directly after question
        ' 6's last answer at 23.
        RecordValues(1) = "SurveyQuestion = '" & Replace(Trim(Question7.Text), "'", "''") & "'"
        RecordValues(2) = "SurveyQuestionOrder = 7"
        RecordValues(3) = "QuestionEnabled = 'Enabled'"
        RQ = "SurveyQuestionID = 7"
        RID = 7
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(RID, "SurveyQuestion", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        RecordValues(0) = "SurveyID = 1"
        RecordValues(1) = "SurveyAnswer = '" & Replace(Trim(Q7Answer1.Text), "'", "''") & "'"
        RecordValues(2) = "Enabled = 'Enabled'"
        RecordValues(3) = "AnswerWeight =  " & Replace(Q7Answer1Weight.Text, "%", "")
        RQ = "SurveyID = 1 and SurveyQuestionID = 7 and ValueOrder = 1"
        RID = 24
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(RID, "SurveyAnswer", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        RecordValues(0) = "SurveyID = 1"
        RecordValues(1) = "SurveyAnswer = '" & Replace(Trim(Q7Answer2.Text), "'", "''") & "'"
        RecordValues(2) = "Enabled = 'Enabled'"
        RecordValues(3) = "AnswerWeight =   " & Replace(Q7Answer2Weight.Text, "%", "")
        RQ = "SurveyID = 1 and SurveyQuestionID = 7 and ValueOrder = 2"
        RID = 25
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(RID, "SurveyAnswer", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        RecordValues(0) = "SurveyID = 1"
        RecordValues(1) = "SurveyAnswer = '" & Replace(Trim(Q7Answer3.Text), "'", "''") & "'"
        RecordValues(2) = "Enabled = 'Enabled'"
        RecordValues(3) = "AnswerWeight =   " & Replace(Q7Answer3Weight.Text, "%", "")
        RQ = "SurveyID = 1 and SurveyQuestionID = 7 and ValueOrder = 3"
        RID = 26
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(RID, "SurveyAnswer", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        RecordValues(0) = "SurveyID = 1"
        RecordValues(1) = "SurveyAnswer = '" & Replace(Trim(Q7Answer4.Text), "'", "''") & "'"
        RecordValues(2) = "Enabled = 'Enabled'"
        RecordValues(3) = "AnswerWeight =   " & Replace(Q7Answer4Weight.Text, "%", "")
        RQ = "SurveyID = 1 and SurveyQuestionID = 7 and ValueOrder = 4"
        RID = 27
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(RID, "SurveyAnswer", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        'Question 8
        RecordValues(0) = "SurveyID = 1"
        ' Question 8's four answers take record IDs 28 to 31. The last scored question ends here.
        RecordValues(1) = "SurveyQuestion = '" & Replace(Trim(Question8.Text), "'", "''") & "'"
        RecordValues(2) = "SurveyQuestionOrder = 8"
        RecordValues(3) = "QuestionEnabled = 'Enabled'"
        RQ = "SurveyQuestionID = 8"
        RID = 8
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(RID, "SurveyQuestion", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        RecordValues(0) = "SurveyID = 1"
        RecordValues(1) = "SurveyAnswer = '" & Replace(Trim(Q8Answer1.Text), "'", "''") & "'"
        RecordValues(2) = "Enabled = 'Enabled'"
        RecordValues(3) = "AnswerWeight =   " & Replace(Q8Answer1Weight.Text, "%", "")
        RQ = "SurveyID = 1 and SurveyQuestionID = 8 and ValueOrder = 1"
        RID = 28
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(RID, "SurveyAnswer", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        RecordValues(0) = "SurveyID = 1"
        RecordValues(1) = "SurveyAnswer = '" & Replace(Trim(Q8Answer2.Text), "'", "''") & "'"
        RecordValues(2) = "Enabled = 'Enabled'"
        RecordValues(3) = "AnswerWeight =   " & Replace(Q8Answer2Weight.Text, "%", "")
        RQ = "SurveyID = 1 and SurveyQuestionID = 8 and ValueOrder = 2"
        RID = 29
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(RID, "SurveyAnswer", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        RecordValues(0) = "SurveyID = 1"
        RecordValues(1) = "SurveyAnswer = '" & Replace(Trim(Q8Answer3.Text), "'", "''") & "'"
        RecordValues(2) = "Enabled = 'Enabled'"
        RecordValues(3) = "AnswerWeight =   " & Replace(Q8Answer3Weight.Text, "%", "")
        RQ = "SurveyID = 1 and SurveyQuestionID = 8 and ValueOrder = 3"
        RID = 30
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(RID, "SurveyAnswer", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        RecordValues(0) = "SurveyID = 1"
        RecordValues(1) = "SurveyAnswer = '" & Replace(Trim(Q8Answer4.Text), "'", "''") & "'"
        RecordValues(2) = "Enabled = 'Enabled'"
        RecordValues(3) = "AnswerWeight =   " & Replace(Q8Answer4Weight.Text, "%", "")
        RQ = "SurveyID = 1 and SurveyQuestionID = 8 and ValueOrder = 4"
        RID = 31
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(RID, "SurveyAnswer", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        'Question 9
        RecordValues(0) = "SurveyID = 1"
        ' Question 9 gets only a question row. No answer rows are written for it on this page.
        RecordValues(1) = "SurveyQuestion = '" & Replace(Trim(Question9.Text), "'", "''") & "'"
        RecordValues(2) = "SurveyQuestionOrder = 9"
        RecordValues(3) = "QuestionEnabled = 'Enabled'"
        RQ = "SurveyQuestionID = 9"
        RID = 9
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(RID, "SurveyQuestion", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        'Question 10
        RecordValues(0) = "SurveyID = 1"
        ' Question 10's row is written before its answers, following the same
        ' question-then-answers order used for every question above.
        RecordValues(1) = "SurveyQuestion = '" & Replace(Trim(Question10.Text), "'", "''") & "'"
        RecordValues(2) = "SurveyQuestionOrder = 10"
        RecordValues(3) = "QuestionEnabled = 'Enabled'"
        RQ = "SurveyQuestionID = 10"
        RID = 10
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(RID, "SurveyQuestion", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        'Question 10 - first answer--open - ended
        RecordValues(0) = "SurveyID = 1"
        RecordValues(1) = "SurveyAnswer = '" & Replace(Trim(Q10Answer1.Text), "'", "''") & "'"
        RecordValues(2) = "Enabled = 'Enabled'"
        ' Question 10's answers always carry a weight of 0, so the weight boxes used for the other
        ' questions play no part here.
        RecordValues(3) = "AnswerWeight = 0"
        RQ = "SurveyID = 1 and SurveyQuestionID = 10 and ValueOrder = 1"
        RID = 32
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(RID, "SurveyAnswer", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        RecordValues(0) = "SurveyID = 1"
        RecordValues(1) = "SurveyAnswer = '" & Replace(Trim(Q10Answer2.Text), "'", "''") & "'"
        RecordValues(2) = "Enabled = 'Enabled'"
        RecordValues(3) = "AnswerWeight = 0"
        RQ = "SurveyID = 1 and SurveyQuestionID = 10 and ValueOrder = 2"
        RID = 33
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(RID, "SurveyAnswer", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        RecordValues(0) = "SurveyID = 1"
        RecordValues(1) = "SurveyAnswer = '" & Replace(Trim(Q10Answer3.Text), "'", "''") & "'"
        RecordValues(2) = "Enabled = 'Enabled'"
        RecordValues(3) = "AnswerWeight = 0"
        RQ = "SurveyID = 1 and SurveyQuestionID = 10 and ValueOrder = 3"
        RID = 34
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(RID, "SurveyAnswer", RQ, LoginID, RecordValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
' This label is reached in two ways. It is either reached by falling through after the last write,
' when Err.Number is still 0, or by a jump from the armed handler when any statement above raises
' an error.
ErrorHandler:
        ' A nonzero error number means the jump path was taken. Writes completed before the
        ' failure stay as they are, and the failed call and every call after it are not made,
        ' which is why the message says the save was incomplete.
        If Err.Number <> 0 Then
            ' On the normal fall-through path no message is set, so a successful click renders the
            ' page without any script in the ErrorMessage label.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Survey could not be saved completely."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If
    End Sub

End Class
