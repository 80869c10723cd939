' Shows one saved response to survey 1 and lets the user change who it is assigned to. All data
' comes through a late-bound COM business object that returns ADO recordsets. Page_Load fills the
' group, agent, status and module lists whenever they are empty. On the first request it also
' writes the survey's question and answer texts into fixed labels, then overlays the saved header
' fields and marks the chosen answers for the response whose ID is in the session. That same
' session ID is used by SaveSurvey_Click, which writes the selected group and agent back to the
' response. AssignedToGroup_SelectedIndexChanged rebuilds the agent list for the chosen group,
' while login details, language, the tracing flag and the console URL come from session state and
' translated captions from application state.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.HttpContext
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports ADODB

''' <summary>
''' Page class that keeps no fields of its own; everything it needs between requests lives in
''' session state (login, language, open response ID) or in the controls it fills.
''' </summary>
Public Class SurveyResponse
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Runs on every request, first load and postback alike. The lookup lists are guarded by their
    ''' item counts and the survey text by IsPostBack, so a postback whose lists come back filled
    ''' skips every query here and leaves the work to the event handler that raised it.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim bizObject As Object
        Dim rs As Recordset = New Recordset
        Dim iMaxRecords As Long
        Dim fld As Field
        ' The error handler is installed only when the session flag equals the string "False"; for
        ' any other value, including no value at all, errors are not trapped here and reach
        ' ASP.NET's own error handling instead.
        If Session("Tracing") = "False" Then On Error GoTo TrapError
        ' A non-zero LCID stored in the session becomes the session's locale, which governs how
        ' the survey date and the scores are turned into text further down; a missing or zero
        ' value leaves the default locale in place.
        If Not IsNothing(Session("LCID")) Then
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If

        ' Fixed module choices with a blank first entry; the count check stops the list from
        ' gaining a second copy of every entry when the page posts back with its items still
        ' present.
        If EAModule.Items.Count < 1 Then
            EAModule.Items.Add("")
            EAModule.Items.Add("Incident")
            EAModule.Items.Add("Problem")
            EAModule.Items.Add("KnownError")
            EAModule.Items.Add("Change")
            EAModule.Items.Add("Task")
            EAModule.Items.Add("Project")
        End If

        ' Groups that are not Inactive and not named Contacts, sorted by name, with a row limit of
        ' 99999. A single space goes in first so the list opens on an empty-looking choice, and
        ' that first item may later be overwritten with the saved group.
        If AssignedToGroup.Items.Count < 1 Then
            AssignedToGroup.Items.Clear()
            AssignedToGroup.Items.Add(" ")
            'get a list of groups
            bizObject = CreateObject("EasyAccess.biz")
            With bizObject
                rs = .EAGet("Groups", "*", "GroupStatus <> 'Inactive' and GroupName <> 'Contacts'", 99999, "GroupName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                ' ADO raises an error when MoveFirst is called on an empty recordset, so it is
                ' only called when there is at least one row; with no rows the loop below simply
                ' does not run.
                If Not rs.EOF Then
                    rs.MoveFirst()
                End If
                Do While Not rs.EOF
                    AssignedToGroup.Items.Add(rs.Fields("GroupName").Value)
                    rs.MoveNext()
                Loop
                ' The recordset is closed before rs is reused for the next query, and the object
                ' variable is cleared so this page no longer holds the COM object.
                rs.Close()
            End With
            bizObject = Nothing
        End If

        If AssignedTo.Items.Count < 1 Then
            AssignedTo.Items.Clear()
            AssignedTo.Items.Add(" ")
            'get a list of agents
            bizObject = CreateObject("EasyAccess.biz")
            With bizObject
                ' Agent list for the current login; each row's AgentID becomes the item text, so
                ' the list holds IDs rather than display names, which is also what the
                ' group-change handler puts back in.
                rs = .getAgentList(Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not rs.EOF Then
                    rs.MoveFirst()
                    Do While Not rs.EOF
                        AssignedTo.Items.Add(rs.Fields("AgentID").Value)
                        rs.MoveNext()
                    Loop
                End If
                rs.Close()
            End With
            bizObject = Nothing
        End If

        ' Makes sure EAModule has a selected item, because the saved-response code below writes
        ' the module name straight into EAModule.SelectedItem; index 0 is the blank entry added
        ' above.
        If IsNothing(EAModule.SelectedItem) Then
            EAModule.SelectedIndex = 0
        End If

        ' Statuses listed for the "Survey" category, after a single-space entry that the saved
        ' status may later replace.
        If SurveyStatus.Items.Count < 1 Then
            SurveyStatus.Items.Add(" ")
            'get a list of statuses
            bizObject = CreateObject("EasyAccess.biz")
            With bizObject
                rs = .getStatusList("Survey", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not rs.EOF Then
                    rs.MoveFirst()
                End If
                Do While Not rs.EOF
                    SurveyStatus.Items.Add(rs.Fields("Status").Value)
                    rs.MoveNext()
                Loop
                rs.Close()
            End With
            bizObject = Nothing
        End If

        ' Survey text and the saved response are loaded only on the first request; postbacks skip
        ' this whole block, so nothing here is re-read after a save or a group change.
        If Not Page.IsPostBack Then 'Fill the survey in the boxes of the screen.
            'get a list of questions
            bizObject = CreateObject("EasyAccess.biz")
            With bizObject
                ' Question texts for survey 1, up to 1000 rows, placed by SurveyQuestionOrder into
                ' Question1 to Question10. Rows with a null order or an order outside 1 to 10 are
                ' dropped. If two rows share an order, the one with the higher SurveyQuestionID
                ' wins, because rows arrive in ascending ID order and each match overwrites the
                ' label. Example: a row with order 3 fills Question3 whatever its ID.
                rs = .EAGet("SurveyQuestion", "SurveyQuestion, SurveyQuestionOrder, QuestionScore", "SurveyID = 1", 1000, "SurveyQuestionID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not rs.EOF Then rs.MoveFirst()
                Do While Not rs.EOF
                    If Not IsDBNull(rs.Fields("SurveyQuestionOrder").Value) Then
                        If rs.Fields("SurveyQuestionOrder").Value = 1 Then
                            Question1.Text = rs.Fields("SurveyQuestion").Value
                        End If
                        If rs.Fields("SurveyQuestionOrder").Value = 2 Then
                            Question2.Text = rs.Fields("SurveyQuestion").Value
                        End If
                        If rs.Fields("SurveyQuestionOrder").Value = 3 Then
                            Question3.Text = rs.Fields("SurveyQuestion").Value
                        End If
                        If rs.Fields("SurveyQuestionOrder").Value = 4 Then
                            Question4.Text = rs.Fields("SurveyQuestion").Value
                        End If
                        If rs.Fields("SurveyQuestionOrder").Value = 5 Then
                            Question5.Text = rs.Fields("SurveyQuestion").Value
                        End If
                        If rs.Fields("SurveyQuestionOrder").Value = 6 Then
                            Question6.Text = rs.Fields("SurveyQuestion").Value
                        End If
                        If rs.Fields("SurveyQuestionOrder").Value = 7 Then
                            Question7.Text = rs.Fields("SurveyQuestion").Value
                        End If
                        If rs.Fields("SurveyQuestionOrder").Value = 8 Then
                            Question8.Text = rs.Fields("SurveyQuestion").Value
                        End If
                        If rs.Fields("SurveyQuestionOrder").Value = 9 Then
                            Question9.Text = rs.Fields("SurveyQuestion").Value
                        End If
                        If rs.Fields("SurveyQuestionOrder").Value = 10 Then
                            Question10.Text = rs.Fields("SurveyQuestion").Value
                        End If
                    End If
                    rs.MoveNext()
                Loop
                rs.Close()
            End With
            bizObject = Nothing
            'get a list of answers
            bizObject = CreateObject("EasyAccess.biz")
            With bizObject
                ' Answer texts are placed by SurveyQuestionID, not by the display order used for
                ' questions, and then by ValueOrder within that question. Slots exist only for
                ' question IDs 1 to 8 and 10: two answers for 1, five each for 2 to 4, four each
                ' for 5 to 8, and three for 10. Any other combination is ignored. Example: ID 4
                ' with ValueOrder 5 fills Q4Answer5.
                rs = .EAGet("SurveyAnswer", "SurveyAnswer, ValueOrder, SurveyQuestionID, AnswerWeight", "SurveyID = 1", 1000, "SurveyAnswerID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not rs.EOF Then rs.MoveFirst()
                Do While Not rs.EOF
                    ' Rows with a null answer text are skipped, leaving whatever text the label
                    ' already had.
                    If Not IsDBNull(rs.Fields("SurveyAnswer").Value) Then
                        If rs.Fields("SurveyQuestionID").Value = 1 Then
                            If rs.Fields("ValueOrder").Value = 1 Then
                                Q1Answer1.Text = rs.Fields("SurveyAnswer").Value
                            End If
                            If rs.Fields("ValueOrder").Value = 2 Then
                                Q1Answer2.Text = rs.Fields("SurveyAnswer").Value
                            End If
                        End If
                        If rs.Fields("SurveyQuestionID").Value = 2 Then
                            If rs.Fields("ValueOrder").Value = 1 Then
                                Q2Answer1.Text = rs.Fields("SurveyAnswer").Value
                            End If
                            If rs.Fields("ValueOrder").Value = 2 Then
                                Q2Answer2.Text = rs.Fields("SurveyAnswer").Value
                            End If
                            If rs.Fields("ValueOrder").Value = 3 Then
                                Q2Answer3.Text = rs.Fields("SurveyAnswer").Value
                            End If
                            If rs.Fields("ValueOrder").Value = 4 Then
                                Q2Answer4.Text = rs.Fields("SurveyAnswer").Value
                            End If
                            If rs.Fields("ValueOrder").Value = 5 Then
                                Q2Answer5.Text = rs.Fields("SurveyAnswer").Value
                            End If
                        End If
                        If rs.Fields("SurveyQuestionID").Value = 3 Then
                            If rs.Fields("ValueOrder").Value = 1 Then
                                Q3Answer1.Text = rs.Fields("SurveyAnswer").Value
                            End If
                            If rs.Fields("ValueOrder").Value = 2 Then
                                Q3Answer2.Text = rs.Fields("SurveyAnswer").Value
                            End If
                            If rs.Fields("ValueOrder").Value = 3 Then
                                Q3Answer3.Text = rs.Fields("SurveyAnswer").Value
                            End If
                            If rs.Fields("ValueOrder").Value = 4 Then
                                Q3Answer4.Text = rs.Fields("SurveyAnswer").Value
                            End If
                            If rs.Fields("ValueOrder").Value = 5 Then
                                Q3Answer5.Text = rs.Fields("SurveyAnswer").Value
                            End If
                        End If
                        If rs.Fields("SurveyQuestionID").Value = 4 Then
                            If rs.Fields("ValueOrder").Value = 1 Then
                                Q4Answer1.Text = rs.Fields("SurveyAnswer").Value
                            End If
                            If rs.Fields("ValueOrder").Value = 2 Then
                                Q4Answer2.Text = rs.Fields("SurveyAnswer").Value
                            End If
                            If rs.Fields("ValueOrder").Value = 3 Then
                                Q4Answer3.Text = rs.Fields("SurveyAnswer").Value
                            End If
                            If rs.Fields("ValueOrder").Value = 4 Then
                                Q4Answer4.Text = rs.Fields("SurveyAnswer").Value
                            End If
                            If rs.Fields("ValueOrder").Value = 5 Then
                                Q4Answer5.Text = rs.Fields("SurveyAnswer").Value
                            End If
                        End If
                        If rs.Fields("SurveyQuestionID").Value = 5 Then
                            If rs.Fields("ValueOrder").Value = 1 Then
                                Q5Answer1.Text = rs.Fields("SurveyAnswer").Value
                            End If
                            If rs.Fields("ValueOrder").Value = 2 Then
                                Q5Answer2.Text = rs.Fields("SurveyAnswer").Value
                            End If
                            If rs.Fields("ValueOrder").Value = 3 Then
                                Q5Answer3.Text = rs.Fields("SurveyAnswer").Value
                            End If
                            If rs.Fields("ValueOrder").Value = 4 Then
                                Q5Answer4.Text = rs.Fields("SurveyAnswer").Value
                            End If
                        End If
                        If rs.Fields("SurveyQuestionID").Value = 6 Then
                            If rs.Fields("ValueOrder").Value = 1 Then
                                Q6Answer1.Text = rs.Fields("SurveyAnswer").Value
                            End If
                            If rs.Fields("ValueOrder").Value = 2 Then
                                Q6Answer2.Text = rs.Fields("SurveyAnswer").Value
                            End If
                            If rs.Fields("ValueOrder").Value = 3 Then
                                Q6Answer3.Text = rs.Fields("SurveyAnswer").Value
                            End If
                            If rs.Fields("ValueOrder").Value = 4 Then
                                Q6Answer4.Text = rs.Fields("SurveyAnswer").Value
                            End If
                        End If
                        If rs.Fields("SurveyQuestionID").Value = 7 Then
                            If rs.Fields("ValueOrder").Value = 1 Then
                                Q7Answer1.Text = rs.Fields("SurveyAnswer").Value
                            End If
                            If rs.Fields("ValueOrder").Value = 2 Then
                                Q7Answer2.Text = rs.Fields("SurveyAnswer").Value
                            End If
                            If rs.Fields("ValueOrder").Value = 3 Then
                                Q7Answer3.Text = rs.Fields("SurveyAnswer").Value
                            End If
                            If rs.Fields("ValueOrder").Value = 4 Then
                                Q7Answer4.Text = rs.Fields("SurveyAnswer").Value
                            End If
                        End If
                        If rs.Fields("SurveyQuestionID").Value = 8 Then
                            If rs.Fields("ValueOrder").Value = 1 Then
                                Q8Answer1.Text = rs.Fields("SurveyAnswer").Value
                            End If
                            If rs.Fields("ValueOrder").Value = 2 Then
                                Q8Answer2.Text = rs.Fields("SurveyAnswer").Value
                            End If
                            If rs.Fields("ValueOrder").Value = 3 Then
                                Q8Answer3.Text = rs.Fields("SurveyAnswer").Value
                            End If
                            If rs.Fields("ValueOrder").Value = 4 Then
                                Q8Answer4.Text = rs.Fields("SurveyAnswer").Value
                            End If
                        End If
                        If rs.Fields("SurveyQuestionID").Value = 10 Then
                            If rs.Fields("ValueOrder").Value = 1 Then
                                Q10Answer1.Text = rs.Fields("SurveyAnswer").Value
                            End If
                            If rs.Fields("ValueOrder").Value = 2 Then
                                Q10Answer2.Text = rs.Fields("SurveyAnswer").Value
                            End If
                            If rs.Fields("ValueOrder").Value = 3 Then
                                Q10Answer3.Text = rs.Fields("SurveyAnswer").Value
                            End If
                        End If
                    End If
                    rs.MoveNext()
                Loop
                rs.Close()
            End With
            bizObject = Nothing

            ' The response to show is named by this session key; without it the page stops after
            ' the survey text and shows a blank survey.
            If Not IsNothing(Session("RecordLockSurveyResponseID")) Then
                bizObject = CreateObject("EasyAccess.biz")
                With bizObject
                    ' The session value is appended unquoted to the filter, so it has to be a
                    ' number or some other value the filter accepts without quotes; only one row
                    ' is requested.
                    rs = .EAGet("SurveyResponse", "*", "SurveyResponseID = " & Session("RecordLockSurveyResponseID"), 1, "SurveyResponseID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    ' Leaving here also skips the translation step at the end of Page_Load, so
                    ' when the ID matches no row the captions stay untranslated on this request.
                    If rs.EOF Then 'no survey response saved in the "SurveyResponse" table
                        rs.Close()
                        bizObject = Nothing
                        Exit Sub
                    End If
                    rs.MoveFirst()
                    If Not IsDBNull(rs.Fields("SurveyDate").Value) Then
                        ' Each fixed phrase in the header is looked up in application state under
                        ' the language name, a space and the English phrase; for example, language
                        ' "French" gives the key "French Survey by". Int drops the fraction of the
                        ' percentage, so 87.6 shows as 87 %. The header is built only when the
                        ' survey date is present.
                        HeaderLabel.Text = Application.Item(Session("Language") & " Survey by") & " " & rs.Fields("Submitter").Value & Application.Item(Session("Language") & " on") & " " & rs.Fields("SurveyDate").Value & " - " & Application.Item(Session("Language") & " Score") & ": " & Int(rs.Fields("ResponsePercentage").Value) & " %"
                    End If
                    If Not IsDBNull(rs.Fields("SurveyDate").Value) Then
                        SurveyDate.Text = rs.Fields("SurveyDate").Value
                    End If
                    If Not IsDBNull(rs.Fields("SurveyStatus").Value) Then
                        ' The saved status is not matched against the loaded statuses. Instead,
                        ' the text of item 0 (the blank entry) is replaced with it and that item
                        ' is selected. The saved value therefore appears first, and any identical
                        ' entry further down stays as a separate item.
                        SurveyStatus.Items(0).Text = rs.Fields("SurveyStatus").Value
                        SurveyStatus.SelectedIndex = 0
                    End If
                    If Not IsDBNull(rs.Fields("Submitter").Value) Then
                        Submitter.Text = rs.Fields("Submitter").Value
                    End If
                    If Not IsDBNull(rs.Fields("SurveyScore").Value) Then
                        ' The stored SurveyScore is what appears in the MaximumScore box.
                        MaximumScore.Text = rs.Fields("SurveyScore").Value
                    End If
                    If Not IsDBNull(rs.Fields("ResponseScore").Value) Then
                        ResponseScore.Text = rs.Fields("ResponseScore").Value
                    End If
                    If Not IsDBNull(rs.Fields("ResponsePercentage").Value) Then
                        ResponsePercentage.Text = rs.Fields("ResponsePercentage").Value
                    End If
                    If Not IsDBNull(rs.Fields("AssignedToGroup").Value) Then
                        ' Same overwrite-item-0 pattern as the status. Because SaveSurvey_Click
                        ' reads SelectedItem.Text, saving without touching the list writes the
                        ' same group text back.
                        AssignedToGroup.Items(0).Text = rs.Fields("AssignedToGroup").Value
                        AssignedToGroup.SelectedIndex = 0
                    End If
                    If Not IsDBNull(rs.Fields("AssignedTo").Value) Then
                        ' Same pattern for the agent; the group-change handler later keeps this
                        ' value as the first item when it rebuilds the list.
                        AssignedTo.Items(0).Text = rs.Fields("AssignedTo").Value
                        AssignedTo.SelectedIndex = 0
                    End If
                    rs.Close()
                End With
                bizObject = Nothing

                'fill the questions and answers from the saved response entries.
                bizObject = CreateObject("EasyAccess.biz")
                With bizObject
                    ' Saved entries for this response, up to 1000 rows. For each matched question,
                    ' the question text stored with the entry replaces the text loaded from the
                    ' survey above, so the overlay has to run after the survey text is loaded.
                    rs = .EAGet("SurveyResponseEntry", "*", "SurveyResponseID = " & Session("RecordLockSurveyResponseID"), 1000, "SurveyResponseID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If Not rs.EOF Then
                        rs.MoveFirst()
                    End If
                    Do While Not rs.EOF
                        If Not IsDBNull(rs.Fields("SurveyQuestionID").Value) Then
                            If rs.Fields("SurveyQuestionID").Value = 1 Then
                                Question1.Text = rs.Fields("Question").Value
                                ' Question 1 stores the module and its record ID in one answer
                                ' separated by a space. Example: "Incident 1234" gives InStr 9, so
                                ' Left takes "Incident " (keeping the trailing space) as the
                                ' selected module's text, and Right takes 13 - 9 = 4 characters,
                                ' "1234", for EAModuleID. With no space, InStr is 0, so the module
                                ' text becomes empty and the whole answer goes to EAModuleID.
                                If rs.Fields("AnswerIndex").Value = 1 Then
                                    EAModule.SelectedIndex = 0
                                    EAModule.SelectedItem.Text = Left(rs.Fields("Answer").Value, InStr(rs.Fields("Answer").Value, " "))
                                    EAModuleID.Text = Right(rs.Fields("Answer").Value, Len(rs.Fields("Answer").Value) - Len(Left(rs.Fields("Answer").Value, InStr(rs.Fields("Answer").Value, " "))))
                                End If
                            End If
                            If rs.Fields("SurveyQuestionID").Value = 2 Then
                                Question2.Text = rs.Fields("Question").Value
                                ' For questions 2 to 8 and 10, AnswerIndex chooses which answer
                                ' slot to mark: the slot's label gets the saved text and bold
                                ' font, and its check box is checked and enabled. Several entries
                                ' for one question mark several slots. A null index changes only
                                ' the question text, and an index with no matching slot is
                                ' ignored.
                                If Not IsDBNull(rs.Fields("AnswerIndex").Value) Then
                                    If rs.Fields("AnswerIndex").Value = 1 Then
                                        Q2Answer1.Text = rs.Fields("Answer").Value
                                        Q2Answer1.Font.Bold = True
                                        Q2C1.Checked = True
                                        Q2C1.Enabled = True
                                    End If
                                    If rs.Fields("AnswerIndex").Value = 2 Then
                                        Q2Answer2.Text = rs.Fields("Answer").Value
                                        Q2Answer2.Font.Bold = True
                                        Q2C2.Checked = True
                                        Q2C2.Enabled = True
                                    End If
                                    If rs.Fields("AnswerIndex").Value = 3 Then
                                        Q2Answer3.Text = rs.Fields("Answer").Value
                                        Q2Answer3.Font.Bold = True
                                        Q2C3.Checked = True
                                        Q2C3.Enabled = True
                                    End If
                                    If rs.Fields("AnswerIndex").Value = 4 Then
                                        Q2Answer4.Text = rs.Fields("Answer").Value
                                        Q2Answer4.Font.Bold = True
                                        Q2C4.Checked = True
                                        Q2C4.Enabled = True
                                    End If
                                    If rs.Fields("AnswerIndex").Value = 5 Then
                                        Q2Answer5.Text = rs.Fields("Answer").Value
                                        Q2Answer5.Font.Bold = True
                                        Q2C5.Checked = True
                                        Q2C5.Enabled = True
                                    End If
                                End If
                            End If
                            If rs.Fields("SurveyQuestionID").Value = 3 Then
                                Question3.Text = rs.Fields("Question").Value
                                If Not IsDBNull(rs.Fields("AnswerIndex").Value) Then
                                    If rs.Fields("AnswerIndex").Value = 1 Then
                                        Q3Answer1.Text = rs.Fields("Answer").Value
                                        Q3Answer1.Font.Bold = True
                                        Q3C1.Checked = True
                                        Q3C1.Enabled = True
                                    End If
                                    If rs.Fields("AnswerIndex").Value = 2 Then
                                        Q3Answer2.Text = rs.Fields("Answer").Value
                                        Q3Answer2.Font.Bold = True
                                        Q3C2.Checked = True
                                        Q3C2.Enabled = True
                                    End If
                                    If rs.Fields("AnswerIndex").Value = 3 Then
                                        Q3Answer3.Text = rs.Fields("Answer").Value
                                        Q3Answer3.Font.Bold = True
                                        Q3C3.Checked = True
                                        Q3C3.Enabled = True
                                    End If
                                    If rs.Fields("AnswerIndex").Value = 4 Then
                                        Q3Answer4.Text = rs.Fields("Answer").Value
                                        Q3Answer4.Font.Bold = True
                                        Q3C4.Checked = True
                                        Q3C4.Enabled = True
                                    End If
                                    If rs.Fields("AnswerIndex").Value = 5 Then
                                        Q3Answer5.Text = rs.Fields("Answer").Value
                                        Q3Answer5.Font.Bold = True
                                        Q3C5.Checked = True
                                        Q3C5.Enabled = True
                                    End If
                                End If
                            End If
                            If rs.Fields("SurveyQuestionID").Value = 4 Then
                                Question4.Text = rs.Fields("Question").Value
                                If Not IsDBNull(rs.Fields("AnswerIndex").Value) Then
                                    If rs.Fields("AnswerIndex").Value = 1 Then
                                        Q4Answer1.Text = rs.Fields("Answer").Value
                                        Q4Answer1.Font.Bold = True
                                        Q4C1.Checked = True
                                        Q4C1.Enabled = True
                                    End If
                                    If rs.Fields("AnswerIndex").Value = 2 Then
                                        Q4Answer2.Text = rs.Fields("Answer").Value
                                        Q4Answer2.Font.Bold = True
                                        Q4C2.Checked = True
                                        Q4C2.Enabled = True
                                    End If
                                    If rs.Fields("AnswerIndex").Value = 3 Then
                                        Q4Answer3.Text = rs.Fields("Answer").Value
                                        Q4Answer3.Font.Bold = True
                                        Q4C3.Checked = True
                                        Q4C3.Enabled = True
                                    End If
                                    If rs.Fields("AnswerIndex").Value = 4 Then
                                        Q4Answer4.Text = rs.Fields("Answer").Value
                                        Q4Answer4.Font.Bold = True
                                        Q4C4.Checked = True
                                        Q4C4.Enabled = True
                                    End If
                                    If rs.Fields("AnswerIndex").Value = 5 Then
                                        Q4Answer5.Text = rs.Fields("Answer").Value
                                        Q4Answer5.Font.Bold = True
                                        Q4C5.Checked = True
                                        Q4C5.Enabled = True
                                    End If
                                End If
                            End If
                            If rs.Fields("SurveyQuestionID").Value = 5 Then
                                Question5.Text = rs.Fields("Question").Value
                                If Not IsDBNull(rs.Fields("AnswerIndex").Value) Then
                                    If rs.Fields("AnswerIndex").Value = 1 Then
                                        Q5Answer1.Text = rs.Fields("Answer").Value
                                        Q5Answer1.Font.Bold = True
                                        Q5C1.Checked = True
                                        Q5C1.Enabled = True
                                    End If
                                    If rs.Fields("AnswerIndex").Value = 2 Then
                                        Q5Answer2.Text = rs.Fields("Answer").Value
                                        Q5Answer2.Font.Bold = True
                                        Q5C2.Checked = True
                                        Q5C2.Enabled = True
                                    End If
                                    If rs.Fields("AnswerIndex").Value = 3 Then
                                        Q5Answer3.Text = rs.Fields("Answer").Value
                                        Q5Answer3.Font.Bold = True
                                        Q5C3.Checked = True
                                        Q5C3.Enabled = True
                                    End If
                                    If rs.Fields("AnswerIndex").Value = 4 Then
                                        Q5Answer4.Text = rs.Fields("Answer").Value
                                        Q5Answer4.Font.Bold = True
                                        Q5C4.Checked = True
                                        Q5C4.Enabled = True
                                    End If
                                End If
                            End If
                        If rs.Fields("SurveyQuestionID").Value = 6 Then
                            Question6.Text = rs.Fields("Question").Value
                            If Not IsDBNull(rs.Fields("AnswerIndex").Value) Then
                                If rs.Fields("AnswerIndex").Value = 1 Then
                                    Q6Answer1.Text = rs.Fields("Answer").Value
                                    Q6Answer1.Font.Bold = True
                                    Q6C1.Checked = True
                                    Q6C1.Enabled = True
                                End If
                                If rs.Fields("AnswerIndex").Value = 2 Then
                                    Q6Answer2.Text = rs.Fields("Answer").Value
                                    Q6Answer2.Font.Bold = True
                                    Q6C2.Checked = True
                                    Q6C2.Enabled = True
                                End If
                                If rs.Fields("AnswerIndex").Value = 3 Then
                                    Q6Answer3.Text = rs.Fields("Answer").Value
                                    Q6Answer3.Font.Bold = True
                                    Q6C3.Checked = True
                                    Q6C3.Enabled = True
                                End If
                                If rs.Fields("AnswerIndex").Value = 4 Then
                                    Q6Answer4.Text = rs.Fields("Answer").Value
                                    Q6Answer4.Font.Bold = True
                                    Q6C4.Checked = True
                                    Q6C4.Enabled = True
                                End If
                            End If
                        End If
                        If rs.Fields("SurveyQuestionID").Value = 7 Then
                            Question7.Text = rs.Fields("Question").Value
                            If Not IsDBNull(rs.Fields("AnswerIndex").Value) Then
                                If rs.Fields("AnswerIndex").Value = 1 Then
                                    Q7Answer1.Text = rs.Fields("Answer").Value
                                    Q7Answer1.Font.Bold = True
                                    Q7C1.Checked = True
                                    Q7C1.Enabled = True
                                End If
                                If rs.Fields("AnswerIndex").Value = 2 Then
                                    Q7Answer2.Text = rs.Fields("Answer").Value
                                    Q7Answer2.Font.Bold = True
                                    Q7C2.Checked = True
                                    Q7C2.Enabled = True
                                End If
                                If rs.Fields("AnswerIndex").Value = 3 Then
                                    Q7Answer3.Text = rs.Fields("Answer").Value
                                    Q7Answer3.Font.Bold = True
                                    Q7C3.Checked = True
                                    Q7C3.Enabled = True
                                End If
                                If rs.Fields("AnswerIndex").Value = 4 Then
                                    Q7Answer4.Text = rs.Fields("Answer").Value
                                    Q7Answer4.Font.Bold = True
                                    Q7C4.Checked = True
                                    Q7C4.Enabled = True
                                End If
                            End If
                        End If
                        If rs.Fields("SurveyQuestionID").Value = 8 Then
                            Question8.Text = rs.Fields("Question").Value
                            If Not IsDBNull(rs.Fields("AnswerIndex").Value) Then
                                If rs.Fields("AnswerIndex").Value = 1 Then
                                    Q8Answer1.Text = rs.Fields("Answer").Value
                                    Q8Answer1.Font.Bold = True
                                    Q8C1.Checked = True
                                    Q8C1.Enabled = True
                                End If
                                If rs.Fields("AnswerIndex").Value = 2 Then
                                    Q8Answer2.Text = rs.Fields("Answer").Value
                                    Q8Answer2.Font.Bold = True
                                    Q8C2.Checked = True
                                    Q8C2.Enabled = True
                                End If
                                If rs.Fields("AnswerIndex").Value = 3 Then
                                    Q8Answer3.Text = rs.Fields("Answer").Value
                                    Q8Answer3.Font.Bold = True
                                    Q8C3.Checked = True
                                    Q8C3.Enabled = True
                                End If
                                If rs.Fields("AnswerIndex").Value = 4 Then
                                    Q8Answer4.Text = rs.Fields("Answer").Value
                                    Q8Answer4.Font.Bold = True
                                    Q8C4.Checked = True
                                    Q8C4.Enabled = True
                                End If
                            End If
                        End If
                        ' Question 9 has a single free-text slot; its saved answer is shown
                        ' without looking at AnswerIndex.
                        If rs.Fields("SurveyQuestionID").Value = 9 Then
                            Question9.Text = rs.Fields("Question").Value
                            Q9Answer1.Text = rs.Fields("Answer").Value
                        End If
                        If rs.Fields("SurveyQuestionID").Value = 10 Then
                            Question10.Text = rs.Fields("Question").Value
                            If Not IsDBNull(rs.Fields("AnswerIndex").Value) Then
                                If rs.Fields("AnswerIndex").Value = 1 Then
                                    ' Question 10's answer holds a choice and contact details
                                    ' separated by "&". Example: "Call me&12345" gives InStr 8, so
                                    ' Left takes 7 characters, "Call me", for the label, and Right
                                    ' takes 13 - 8 = 5 characters, "12345", for EMailPhone. With
                                    ' no "&", Math.Max keeps the Left length at 0 rather than -1,
                                    ' the label becomes empty, and the whole answer goes to
                                    ' EMailPhone.
                                    Q10Answer1.Text = Left(rs.Fields("Answer").Value, Math.Max(InStr(rs.Fields("Answer").Value, "&") - 1, 0))
                                    EMailPhone.Text = Right(rs.Fields("Answer").Value, Len(rs.Fields("Answer").Value) - InStr(rs.Fields("Answer").Value, "&"))
                                    Q10Answer1.Font.Bold = True
                                    Q10C1.Checked = True
                                    Q10C1.Enabled = True
                                End If
                                If rs.Fields("AnswerIndex").Value = 2 Then
                                    Q10Answer2.Text = Left(rs.Fields("Answer").Value, Math.Max(InStr(rs.Fields("Answer").Value, "&") - 1, 0))
                                    EMailPhone.Text = Right(rs.Fields("Answer").Value, Len(rs.Fields("Answer").Value) - InStr(rs.Fields("Answer").Value, "&"))
                                    Q10Answer2.Font.Bold = True
                                    Q10C2.Checked = True
                                    Q10C2.Enabled = True
                                End If
                                If rs.Fields("AnswerIndex").Value = 3 Then
                                    Q10Answer3.Text = Left(rs.Fields("Answer").Value, Math.Max(InStr(rs.Fields("Answer").Value, "&") - 1, 0))
                                    EMailPhone.Text = Right(rs.Fields("Answer").Value, Len(rs.Fields("Answer").Value) - InStr(rs.Fields("Answer").Value, "&"))
                                    Q10Answer3.Font.Bold = True
                                    Q10C3.Checked = True
                                    Q10C3.Enabled = True
                                End If
                            End If
                        End If
                        End If
                        ' Every row advances here, whether or not it matched any question, which
                        ' is what lets the loop reach EOF.
                        rs.MoveNext()
                    Loop
                    rs.Close()
                End With
                bizObject = Nothing
            End If
        End If
        ' Translation runs only on the first request and only for sessions whose language is not
        ' English; on postbacks this code does not reapply the captions.
        If Session("Language") <> "English" And Not Page.IsPostBack Then
            Translate()
        End If
        Exit Sub
' Reached only when the handler was installed at the top. The error number and description are
' written into the response and the rest of Page_Load is abandoned, so every list or label after
' the failing step keeps whatever it had.
TrapError:
        With Err
            Response.Write("Error " & .Number & " encountered: '" & .description & "'.")
        End With
    End Sub

    ''' <summary>
    ''' Sets navigation and field captions from application state, using the same key scheme as the
    ''' header: language name, a space, then the English phrase. A key that is not present returns
    ''' Nothing, which leaves that caption blank.
    ''' </summary>
    Private Sub Translate()
        Linkbutton3.Text = Application.Item(Session("Language") & " Survey Console")
        SaveSurvey.Text = Application.Item(Session("Language") & " Update Survey")
        Button1.Text = Application.Item(Session("Language") & " Survey Response Search")
        Button2.Text = Application.Item(Session("Language") & " Survey Response")

        Label1.Text = Application.Item(Session("Language") & " System Information")
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        Logout.Text = Application.Item(Session("Language") & " Logout")

        SubmitterLabel.Text = Application.Item(Session("Language") & " Submitter")
        SurveyDateLabel.Text = Application.Item(Session("Language") & " Survey Date")
        SurveyStatusLabel.Text = Application.Item(Session("Language") & " Status")
        ' Label1 was already set a few lines up; this later assignment is the text it ends up
        ' with.
        Label1.Text = Application.Item(Session("Language") & " Maximum Survey Score")
        ResponseScoreLabel.Text = Application.Item(Session("Language") & " Response Score")
        ResponsePercentageLabel.Text = Application.Item(Session("Language") & " Response Percentage")
        AssignedToGroupLabel.Text = Application.Item(Session("Language") & " Assigned to group")
        AssignedToLabel.Text = Application.Item(Session("Language") & " Assigned To")

    End Sub


    ''' <summary>
    ''' Ends the session, which discards the login and the open-response ID, then sends the browser
    ''' to the login page. On a trapped error the message is written and Resume jumps to the exit
    ''' label.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then On Error GoTo TrapError
        Session.Abandon()
        Response.Redirect("Login.aspx")
Resume1:
        Exit Sub
TrapError:
        With Err
            Response.Write("Error " & .Number & " encountered: '" & .description & "'.")
        End With
        Resume Resume1
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        ' The console URL is whatever the session holds for ConsolePage, and it is used exactly as
        ' stored.
        Response.Redirect(Session("ConsolePage"))
    End Sub

    ''' <summary>
    ''' Writes only the assignment back to the open response. Slot 0 of the 256-slot parameter array
    ''' holds the survey fragment, slots 1 and 2 hold the agent and group when those lists have a
    ''' selection, and every other slot stays Nothing.
    ''' </summary>
    Private Sub SaveSurvey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveSurvey.Click
        If Session("Tracing") = "False" Then On Error GoTo TrapError
        Dim bizObject As Object
        Dim arrParams(255) As Object
        Dim lRecordsAffected As Long
        Dim strLastUpdate As String
        Dim dtNow As Date = Now
        strLastUpdate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
        arrParams(0) = "SurveyID = 1"
        If Not IsNothing(AssignedTo.SelectedItem) Then
            ' Each assignment is an SQL-style fragment whose single quotes are doubled so the text
            ' stays inside its literal; for example, O'Neil becomes 'O''Neil'.
            arrParams(1) = "AssignedTo = '" & Replace(AssignedTo.SelectedItem.Text, "'", "''") & "'"
        End If
        If Not IsNothing(AssignedToGroup.SelectedItem) Then
            arrParams(2) = "AssignedToGroup = '" & Replace(AssignedToGroup.SelectedItem.Text, "'", "''") & "'"
        End If
        bizObject = CreateObject("EasyAccess.biz")
        With bizObject
            ' The session's response ID is passed both as the record ID and inside the filter,
            ' together with the login ID twice and the session ID; Page_Load reads this same
            ' session key to choose which response to show.
            lRecordsAffected = .EAUpdate(Session("RecordLockSurveyResponseID"), "SurveyResponse", "SurveyResponseID = " & Session("RecordLockSurveyResponseID"), Session("LoginID"), arrParams, Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With
        bizObject = Nothing
Resume1:
        Exit Sub
TrapError:
        With Err
            Response.Write("Error " & .Number & " encountered: '" & .description & "'.")
        End With
        Resume Resume1
    End Sub

    ''' <summary>
    ''' Moves to the survey response search page.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Response.Redirect("SurveySearch.aspx")
    End Sub

    ''' <summary>
    ''' Rebuilds the agent list for the group just chosen, keeping the current agent at the top,
    ''' followed by a blank entry and then the group's available agents.
    ''' </summary>
    Private Sub AssignedToGroup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssignedToGroup.SelectedIndexChanged
        Dim ssAgent As String
        Dim bizObject As Object
        Dim rs As New Recordset
        'get a list of agents
        bizObject = CreateObject("EasyAccess.biz")
        With bizObject
            ' Joins GroupMembers, Groups and Agents to get agents in the selected group whose
            ' status is Available, up to 200 rows ordered by AgentID. The group name has its
            ' single quotes doubled so it stays inside the quoted literal.
            rs = .EAGet("GroupMembers, Groups, Agents", "GroupMembers.AgentID, Agents.AssignedIncidents, Agents.Name", "GroupName='" & Replace(AssignedToGroup.SelectedItem.Text, "'", "''") & "' And Agents.AgentStatus = 'Available' And GroupMembers.GroupID = Groups.GroupID And GroupMembers.AgentID = Agents.AgentID ", 200, "GroupMembers.AgentID", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With
        bizObject = Nothing

        ' The current agent is remembered before the list is cleared; a missing selection or text
        ' that is only spaces counts as no agent.
        If Not IsNothing(AssignedTo.SelectedItem) Then
            If Trim(AssignedTo.SelectedItem.Text) <> "" Then
                ssAgent = AssignedTo.SelectedItem.Text
            Else
                ssAgent = ""
            End If
        Else
            ssAgent = ""
        End If
        ' Example: current agent "jdoe" and group agents amy, jdoe and zed give the items "jdoe",
        ' "", "amy", "zed". With no current agent, the first two items are both empty.
        AssignedTo.Items.Clear()

        AssignedTo.Items.Add(ssAgent)
        AssignedTo.Items.Add("")

        ' With no available agents in the group, the list keeps only the remembered agent and the
        ' blank entry.
        If rs.EOF Then
            rs.Close()
            bizObject = Nothing
            Exit Sub
        End If
        Do While Not rs.EOF
            ' Skips the remembered agent so it is not listed twice; the comparison is on the exact
            ' AgentID text.
            If rs.Fields("AgentID").Value <> ssAgent Then
                AssignedTo.Items.Add(rs.Fields("AgentID").Value)
            End If
            rs.MoveNext()
        Loop
        rs.Close()
        bizObject = Nothing
    End Sub

    ''' <summary>
    ''' Moves to the survey console page.
    ''' </summary>
    Private Sub Linkbutton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton3.Click
        Response.Redirect("SurveyConsole.aspx")
    End Sub

    ''' <summary>
    ''' Moves to the help page.
    ''' </summary>
    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        'This procedure redirects the user to change his/her profile
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    ''' <summary>
    ''' Moves to the page where the user changes their password.
    ''' </summary>
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        Response.Redirect("ChangePassword.aspx")
    End Sub

End Class
