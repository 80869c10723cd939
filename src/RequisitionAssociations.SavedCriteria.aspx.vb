Imports System.Web.UI.WebControls

Partial Public Class RequisitionAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Saves the text in SearchCriteria as a named search for the selected module, then reloads
    ''' PreSavedCriteria. The steps run in a fixed order: check that a module is chosen, check that
    ''' criteria are entered, test-run the criteria, reject an exact duplicate, save, then reload.
    ''' Runtime errors go to lerror only when Session("Tracing") is "False". With any other value,
    ''' errors reach the page unhandled.
    ''' </summary>
    Private Sub SaveCriteria_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveCriteria.Click
        If Session("Tracing") = "False" Then On Error GoTo lerror
        Dim strLoginID, strCriteriaID, strCriteria As String
        Dim bizObject As Object
        Dim rstCriteria As ADODB.Recordset
        If Trim(EAModule.SelectedItem.Text) = "" Then
            ' Each user message is looked up in Application by the session language followed by
            ' the English text. For example, language "French" gives the key "French Please select
            ' the EAModule...". The result is wrapped in a client-side VBScript MsgBox and placed
            ' in ErrorMessage, so it shows when the page renders.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select the EAModule the Search Criteria relates to.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        If Trim(SearchCriteria.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter a Search Criteria. Please use standard SQL Where Clause syntax.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        strLoginID = Session("LoginID")
        ' The blank check above has already returned, so this block runs whenever execution
        ' reaches this point.
        If Not IsNothing(SearchCriteria.Text) And Trim(SearchCriteria.Text) <> "" Then
            'Check the Where Clause has Valid SQL syntax
            Dim sSearch, sEAModule As String
            ' " and 1=2" is added only to the copy sent to CheckCriteria. The saved text and the
            ' duplicate lookup both use the user's original text.
            sSearch = SearchCriteria.Text & " and 1=2"
            sEAModule = EAModule.SelectedItem.Text
            ' The module list shows "Worklog" and "TaskWorklog", but the check needs the names
            ' "IncidentWorklog" and "TaskWorkLog". Only this check uses the mapped name. The
            ' duplicate lookup, the save and the reload all use the list text unchanged.
            If EAModule.SelectedItem.Text = "Worklog" Then
                sEAModule = "IncidentWorklog"
            End If
            If EAModule.SelectedItem.Text = "TaskWorklog" Then
                sEAModule = "TaskWorkLog"
            End If
            bizObject = CreateObject("EasyAccess.biz")
            ' Both IsPlainCriteria and CheckCriteria must accept the text. OrElse skips the
            ' business-object call when IsPlainCriteria already rejects it.
            If Not IsPlainCriteria(SearchCriteria.Text) OrElse Not bizObject.CheckCriteria(sEAModule, sSearch, Session("LoginType"), Session("LoginID"), Session.SessionID) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Advanced Search Criteria is invalid. Please use Valid SQL Where Clause Syntax.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            End If
        End If

        rstCriteria = New ADODB.Recordset
        bizObject = CreateObject("EasyAccess.biz")
        ' Looks for a row with the same module and the same criteria text, owned by "Global" or by
        ' this user, asking for at most one CriteriaID. Single quotes are doubled so each value
        ' fits inside a SQL string literal; for example, O'Neil becomes O''Neil.
        rstCriteria = bizObject.EAGet("SearchCriteria", "CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') and  EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "' And Criteria = '" & Replace(SearchCriteria.Text, "'", "''") & "'", 1, "CriteriaID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' Any match counts as a duplicate, whether the existing row is Global or personal and
        ' whatever GlobalCriteria is set to.
        If rstCriteria.EOF = False Then
            'criteria exists
            rstCriteria.Close()
            bizObject = Nothing
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " This Search Criteria has already been saved for this Module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        rstCriteria.Close()
        bizObject = Nothing

        ' The quotes are doubled again here, separately from the lookup above, because
        ' SaveSearchCriteria receives the escaped text.
        strCriteria = Replace(SearchCriteria.Text, "'", "''")
        bizObject = CreateObject("EasyAccess.biz")

        ' When unchecked, the criteria are saved under the user's login ID. When checked, they are
        ' saved under the owner "Global". Every lookup on this page asks for Global rows as well
        ' as the user's own, so Global criteria appear for all users.
        If Not GlobalCriteria.Checked Then
            strCriteriaID = bizObject.SaveSearchCriteria(strLoginID, strCriteria, EAModule.SelectedItem.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        Else
            strCriteriaID = bizObject.SaveSearchCriteria("Global", strCriteria, EAModule.SelectedItem.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If

        bizObject = Nothing

        bizObject = CreateObject("EasyAccess.biz")
        ' Reloads up to 999 saved criteria for this module, sorted by text. The filter matches the
        ' one used by DeleteCriteriaYes_Click, so both handlers rebuild the same list.
        rstCriteria = bizObject.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        PreSavedCriteria.Items.Clear()
        ' A blank first entry means nothing is selected by default. Search_Click and both delete
        ' handlers treat trimmed-blank text as "no saved criteria chosen".
        PreSavedCriteria.Items.Add(" ")
        If Not rstCriteria.EOF Then rstCriteria.MoveFirst()
        While rstCriteria.EOF = False
            ' Rows with a null Criteria are skipped. Each item shows the criteria text and stores
            ' the CriteriaID as its value, which DeleteCriteriaYes_Click reads back.
            If IsDBNull(rstCriteria.Fields("Criteria").Value) = False Then
                PreSavedCriteria.Items.Add(New ListItem(rstCriteria.Fields("Criteria").Value, rstCriteria.Fields("CriteriaID").Value))
            End If
            rstCriteria.MoveNext()
        End While
        rstCriteria.Close()
        bizObject = Nothing
        ' Returns the two-step delete controls to their idle state: Delete is enabled, and Yes and
        ' No are disabled.
        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = Application.Item(Session("Language") & " Delete Criteria")
        DeleteCriteriaYes.Enabled = False
        DeleteCriteriaNo.Enabled = False
        Exit Sub
lerror:
        ' Double quotes become apostrophes and CR/LF become spaces, so the error text fits inside
        ' the one-line VBScript string literal.
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Replace(Replace(Replace(Err.Description, """", "'"), vbCr, " "), vbLf, " ") & " "", vbCritical, """ & Session("MsgBoxTitle") & """" & "</script>"
    End Sub

    ''' <summary>
    ''' First step of deleting a saved criteria entry. Nothing is deleted here. The Delete button is
    ''' disabled and relabelled "Are you sure?", and Yes/No are enabled, so DeleteCriteriaYes_Click
    ''' or DeleteCriteriaNo_Click must follow.
    ''' </summary>
    Private Sub DeletePreSavedCriteria_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeletePreSavedCriteria.Click
        If Trim(EAModule.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select the EAModule the Search Criteria relates to.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        If Trim(PreSavedCriteria.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select the Search Criteria to Delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        DeletePreSavedCriteria.Enabled = False
        DeletePreSavedCriteria.Text = Application.Item(Session("Language") & " Are you sure?")
        DeleteCriteriaYes.Enabled = True
        DeleteCriteriaNo.Enabled = True
    End Sub

    ''' <summary>
    ''' Second step of the delete. It removes the selected entry and rebuilds the list the same way
    ''' SaveCriteria_Click does. Errors go to lerror only when tracing is "False".
    ''' </summary>
    Private Sub DeleteCriteriaYes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteCriteriaYes.Click
        If Session("Tracing") = "False" Then On Error GoTo lerror
        Dim lCriteriaID As Long
        Dim strLoginID, strResult As String
        Dim bizObject As Object
        Dim rstCriteria As New ADODB.Recordset
        ' If the selection was lost or is the blank placeholder, only the confirmation controls
        ' are reset and nothing is deleted.
        If IsNothing(PreSavedCriteria.SelectedItem) OrElse Trim(PreSavedCriteria.SelectedItem.Text) = "" Then
            DeletePreSavedCriteria.Enabled = True
            DeletePreSavedCriteria.Text = Application.Item(Session("Language") & " Delete Criteria")
            DeleteCriteriaNo.Enabled = False
            DeleteCriteriaYes.Enabled = False
            Exit Sub
        End If
        ' The list item's value holds the CriteriaID, converted here to Long. A value that cannot
        ' convert raises an error, which is handled at lerror when tracing is off.
        lCriteriaID = PreSavedCriteria.SelectedItem.Value
        strLoginID = Session("LoginID")
        bizObject = CreateObject("EasyAccess.biz")
        ' The delete needs the ID, the current module, and an owner of Global or this user all to
        ' match. An ID selected under another module matches no row.
        strResult = bizObject.EADelete("SearchCriteria", "CriteriaID = " & CStr(lCriteriaID) & " And (AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        bizObject = CreateObject("EasyAccess.biz")
        rstCriteria = bizObject.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        PreSavedCriteria.Items.Clear()
        PreSavedCriteria.Items.Add(" ")
        If Not rstCriteria.EOF Then rstCriteria.MoveFirst()
        While rstCriteria.EOF = False
            If IsDBNull(rstCriteria.Fields("Criteria").Value) = False Then
                PreSavedCriteria.Items.Add(New ListItem(rstCriteria.Fields("Criteria").Value, rstCriteria.Fields("CriteriaID").Value))
            End If
            rstCriteria.MoveNext()
        End While
        rstCriteria.Close()
        bizObject = Nothing
        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = Application.Item(Session("Language") & " Delete Criteria")
        DeleteCriteriaYes.Enabled = False
        DeleteCriteriaNo.Enabled = False
        Exit Sub
lerror:
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Replace(Replace(Replace(Err.Description, """", "'"), vbCr, " "), vbLf, " ") & " "", vbCritical, """ & Session("MsgBoxTitle") & """" & "</script>"
        ' The error path also resets the confirmation controls, so the Delete button does not stay
        ' disabled after a failure.
        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = Application.Item(Session("Language") & " Delete Criteria")
        DeleteCriteriaYes.Enabled = False
        DeleteCriteriaNo.Enabled = False
    End Sub

    ''' <summary>
    ''' Cancels the pending delete by restoring the idle button state. No data is touched.
    ''' </summary>
    Private Sub DeleteCriteriaNo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteCriteriaNo.Click
        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = Application.Item(Session("Language") & " Delete Criteria")
        DeleteCriteriaYes.Enabled = False
        DeleteCriteriaNo.Enabled = False
    End Sub
End Class
