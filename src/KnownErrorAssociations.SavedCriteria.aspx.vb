Option Strict Off
Option Explicit On

Partial Public Class KnownErrorAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Saves the text in SearchCriteria as a stored search filter for the chosen EAModule, either
    ''' for the logged-in agent or under the shared agent ID "Global", then reloads PreSavedCriteria
    ''' and resets the delete buttons. Each failed check shows a VBScript MsgBox through
    ''' ErrorMessage and exits before anything is saved. Message texts are looked up in Application
    ''' under the key "&lt;language&gt; &lt;English text&gt;", so a language of "English" reads
    ''' "English Please select the EAModule ...".
    ''' </summary>
    Private Sub SaveCriteria_Click(sender As Object, e As EventArgs) Handles SaveCriteria.Click
        Dim strAgentID As String
        Dim strCriteria As String
        Dim strSafeCriteria As String
        Dim objBiz As Object
        Dim intLoop As Integer
        Dim rsCriteria As ADODB.Recordset
        Dim strEAModule As String
        Dim strSQLWhere As String
        ' Errors are trapped only when Session("Tracing") is exactly "False"; any other value lets
        ' them reach ASP.NET unhandled.
        If Session("Tracing") = "False" Then On Error GoTo Error_Handler
        If Trim(EAModule.SelectedItem.Text) = "" Then
            'Error Message.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select the EAModule the Search Criteria relates to.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Trim(SearchCriteria.Text) = "" Then
            'Error Message.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please enter the Search Criteria. Please use standard SQL Where clause syntax.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        strAgentID = Session("LoginID")
        ' A blank criteria text has already exited above, so this block runs every time control
        ' reaches it.
        If Not IsNothing(SearchCriteria.Text) And Not Trim(SearchCriteria.Text) = "" Then
            'Check if the criteria was correct.
            strSQLWhere = SearchCriteria.Text & " and 1=2"
            strEAModule = EAModule.SelectedItem.Text
            objBiz = CreateObject("EasyAccess.biz")
            ' Both IsPlainCriteria and CheckCriteria must accept the text; OrElse skips the
            ' database check once the first test rejects it.
            If Not IsPlainCriteria(SearchCriteria.Text) OrElse Not objBiz.CheckCriteria(strEAModule, strSQLWhere, Session("LoginType"), Session("LoginID"), Session.SessionID) Then
                'Error Message.
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Advanced Search Criteria is invalid. Please using SQL Where clause syntax.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If
        rsCriteria = New ADODB.Recordset
        objBiz = CreateObject("EasyAccess.biz")
        ' Looks for the identical criteria text already stored for this agent or for Global in the
        ' same module. Quotes are doubled because each value sits inside a SQL string literal, and
        ' only one row is requested since only existence matters.
        rsCriteria = objBiz.EAGet("SearchCriteria", "CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') and  EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "' And Criteria = '" & Replace(SearchCriteria.Text, "'", "''") & "'", 1, "CriteriaID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' Any match rejects the save, so an agent never sees the same criteria twice in the list
        ' for one module.
        If Not rsCriteria.EOF Then
            'Error Message.
            rsCriteria.Close()
            objBiz = Nothing
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Advanced Search Criteria is Invalid. Please use standard SQL Where clause syntax.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        rsCriteria.Close()
        objBiz = Nothing
        ' Single quotes are doubled before saving, so Name = 'x' is passed as Name = ''x''.
        strSafeCriteria = Replace(SearchCriteria.Text, "'", "''")
        objBiz = CreateObject("EasyAccess.biz")
        ' When GlobalCriteria is checked the row is stored under AgentID "Global", which every
        ' list query here matches for every agent.
        If Not GlobalCriteria.Checked Then
            strCriteria = objBiz.SaveSearchCriteria(strAgentID, strSafeCriteria, EAModule.SelectedItem.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        Else
            strCriteria = objBiz.SaveSearchCriteria("Global", strSafeCriteria, EAModule.SelectedItem.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If
        objBiz = Nothing
        objBiz = CreateObject("EasyAccess.biz")
        ' Reloads up to 999 criteria belonging to this agent or to Global for the module, sorted
        ' by criteria text.
        rsCriteria = objBiz.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        PreSavedCriteria.Items.Clear()
        ' A blank first entry keeps no real criteria preselected; the delete handlers treat a
        ' blank selected text as no choice.
        PreSavedCriteria.Items.Add(" ")
        If Not rsCriteria.EOF Then
            rsCriteria.MoveFirst()
        End If
        Do Until rsCriteria.EOF
            If Not IsDBNull(rsCriteria.Fields("Criteria").Value) Then
                ' The item text shows the criteria and the value holds CriteriaID, which
                ' DeleteCriteriaYes_Click reads back as the delete key; rows with a null criteria
                ' are left out.
                PreSavedCriteria.Items.Add(New ListItem(CStr(rsCriteria.Fields("Criteria").Value), CStr(rsCriteria.Fields("CriteriaID").Value)))
            End If
            rsCriteria.MoveNext()
        Loop
        rsCriteria.Close()
        objBiz = Nothing
        ' Returns the delete controls to their idle state: the main delete button enabled, the Yes
        ' and No confirmation buttons disabled.
        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = Application(Session("Language") & " Delete Criteria")
        DeleteCriteriaYes.Enabled = False
        DeleteCriteriaNo.Enabled = False
        Exit Sub
' Any trapped error from the validation, duplicate check, save or reload ends here with one
' generic failure message.
Error_Handler:
        'Exception.
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Search Criteria could not be saved. Please try again."", vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    ''' <summary>
    ''' First click of a two-step delete: it only validates the selection and switches the buttons
    ''' into the confirmation state; nothing is deleted here.
    ''' </summary>
    Private Sub DeletePreSavedCriteria_Click(sender As Object, e As EventArgs) Handles DeletePreSavedCriteria.Click
        Dim intLoop As Integer
        If Session("Tracing") = "False" Then On Error GoTo Error_Handler
        If Trim(EAModule.SelectedItem.Text) = "" Then
            'Error Message.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select the EAModule the Search Criteria relates to.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Trim(PreSavedCriteria.SelectedItem.Text) = "" Then
            'Error Message.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select the Search Criteria to Delete.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' Disabling the main button, relabelling it "Are you sure?" and enabling Yes and No leaves
        ' confirm or cancel as the only next steps.
        DeletePreSavedCriteria.Enabled = False
        DeletePreSavedCriteria.Text = Application(Session("Language") & " Are you sure?")
        DeleteCriteriaYes.Enabled = True
        DeleteCriteriaNo.Enabled = True
        Exit Sub
' The handler is empty, so with tracing off a trapped error ends the click with no message.
Error_Handler:
        'Exception.
    End Sub

    ''' <summary>
    ''' Second step of the delete: removes the selected criteria, reloads the list the same way as
    ''' after a save, and returns the buttons to idle.
    ''' </summary>
    Private Sub DeleteCriteriaYes_Click(sender As Object, e As EventArgs) Handles DeleteCriteriaYes.Click
        Dim strAgentID As String
        Dim lngCriteriaID As Int64
        Dim strCriteria As String
        Dim objBiz As Object
        Dim rsCriteria As New ADODB.Recordset
        Dim strEAModule As String
        If Session("Tracing") = "False" Then On Error GoTo Error_Handler
        ' If the selection vanished or is the blank entry, only the buttons are reset and nothing
        ' is deleted.
        If IsNothing(PreSavedCriteria.SelectedItem) OrElse Trim(PreSavedCriteria.SelectedItem.Text) = "" Then
            DeletePreSavedCriteria.Enabled = True
            DeletePreSavedCriteria.Text = Application(Session("Language") & " Delete Criteria")
            DeleteCriteriaNo.Enabled = False
            DeleteCriteriaYes.Enabled = False
            Exit Sub
        End If
        ' The list value is the CriteriaID text; Option Strict Off converts it to Int64 here, and
        ' a non-numeric value raises an error.
        lngCriteriaID = PreSavedCriteria.SelectedItem.Value
        strAgentID = Session("LoginID")
        objBiz = CreateObject("EasyAccess.biz")
        ' Agent or Global, module, CriteriaID and the trimmed criteria text must all match, so a
        ' row of another agent or module is not removed even when its ID matches.
        strCriteria = objBiz.EADelete("SearchCriteria", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "' And CriteriaID = " & lngCriteriaID & " And Criteria = '" & Trim(Replace(PreSavedCriteria.SelectedItem.Text, "'", "''")) & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
        objBiz = Nothing
        objBiz = CreateObject("EasyAccess.biz")
        rsCriteria = objBiz.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        PreSavedCriteria.Items.Clear()
        PreSavedCriteria.Items.Add(" ")
        If Not rsCriteria.EOF Then
            rsCriteria.MoveFirst()
        End If
        Do Until rsCriteria.EOF
            If Not IsDBNull(rsCriteria.Fields("Criteria").Value) Then
                PreSavedCriteria.Items.Add(New ListItem(CStr(rsCriteria.Fields("Criteria").Value), CStr(rsCriteria.Fields("CriteriaID").Value)))
            End If
            rsCriteria.MoveNext()
        Loop
        rsCriteria.Close()
        objBiz = Nothing
        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = Application(Session("Language") & " Delete Criteria")
        DeleteCriteriaNo.Enabled = False
        DeleteCriteriaYes.Enabled = False
        Exit Sub
Error_Handler:
        'Exception.
    End Sub

    ''' <summary>
    ''' Cancels the confirmation, putting the buttons back in their idle state without deleting
    ''' anything.
    ''' </summary>
    Private Sub DeleteCriteriaNo_Click(sender As Object, e As EventArgs) Handles DeleteCriteriaNo.Click
        Dim strEAModule As String
        If Session("Tracing") = "False" Then On Error GoTo Error_Handler
        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = Application(Session("Language") & " Delete Criteria")
        DeleteCriteriaYes.Enabled = False
        DeleteCriteriaNo.Enabled = False
        Exit Sub
Error_Handler:
        'Exception.
    End Sub

End Class
