Partial Public Class IncidentAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Saves the text in SearchCriteria as a saved criterion for the selected module. The owner is
    ''' either the current login or "Global", and the text must first pass validation and must not
    ''' be an exact duplicate. It then reloads PreSavedCriteria with every criterion the login can
    ''' see for that module and resets the delete confirmation buttons.
    ''' </summary>
    Private Sub SaveCriteria_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveCriteria.Click
        ' An error jumps to ErrorExit only when Tracing holds the string "False"; with any other
        ' value no handler is set and the error leaves the method.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorExit
        End If

        Dim EmployeeID As String
        Dim dsSearch As DataSet
        Dim Results As String
        Dim SqlString As String
        Dim oCriteria As Object
        Dim oSearch As Object
        Dim dr As DataRow
        Dim [Module] As String
        Dim TestSearch As String

        If Trim(EAModule.SelectedItem.Text) = "" Then
            ' ErrorMessage receives a client-side VBScript block, so each message appears as a
            ' browser message box titled with Session("MsgBoxTitle"). The wording comes from
            ' Application state, keyed by the session language, a space and the English sentence.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select the EAModule the Search Criteria relates to.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Trim(SearchCriteria.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please enter the Search Criteria. Please use standard SQL Where clause syntax.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        EmployeeID = Session("LoginID")

        If Not IsNothing(SearchCriteria.Text) And Trim(SearchCriteria.Text) <> "" Then
            ' CheckCriteria receives this variant, with " and 1=2" appended; IsPlainCriteria below
            ' sees the raw text.
            TestSearch = SearchCriteria.Text & " and 1=2"
            [Module] = EAModule.SelectedItem.Text
            ' Only the validity check uses these remapped names: "Worklog" becomes
            ' "IncidentWorklog" and "TaskWorklog" becomes "TaskWorkLog". The duplicate lookup, the
            ' save and the reload all use the selected text unchanged.
            If EAModule.SelectedItem.Text = "Worklog" Then
                [Module] = "IncidentWorklog"
            End If
            If EAModule.SelectedItem.Text = "TaskWorklog" Then
                [Module] = "TaskWorkLog"
            End If

            oSearch = CreateObject("BizDataSet")
            ' Both tests must pass; OrElse skips CheckCriteria once IsPlainCriteria rejects the
            ' text.
            If Not IsPlainCriteria(SearchCriteria.Text) OrElse Not oSearch.CheckCriteria([Module], TestSearch, Session("LoginType"), Session("LoginID"), Session.SessionID) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Advanced Search Criteria is Invalid. Please use standard SQL Where clause syntax.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If

        'check to see that the search critria has not already been saved.
        oSearch = CreateObject("BizClass.NET")
        ' Single quotes are doubled so each value stays inside its SQL string literal, e.g. O'Hara
        ' becomes 'O''Hara'. A row counts as a duplicate when its owner is Global or this login,
        ' its module matches and its Criteria equals the typed text.
        dsSearch = oSearch.EAGet("SearchCriteria", "CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') and  EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "' And Criteria = '" & Replace(SearchCriteria.Text, "'", "''") & "'", 1, "CriteriaID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If dsSearch.Tables(0).Rows.Count > 0 Then
            ' The DataSet and the object are released on this early exit as well as on the normal
            ' path below.
            dsSearch.Dispose()
            oSearch = Nothing
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " This Search Criteria has already been saved for this Module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        dsSearch.Dispose()
        oSearch = Nothing


        'Save the Search Criteria
        SqlString = Replace(SearchCriteria.Text, "'", "''")
        oCriteria = CreateObject("BizClass.NET")
        ' A checked GlobalCriteria stores "Global" as the owner instead of the login ID; the
        ' reload below lists both kinds together.
        If Not GlobalCriteria.Checked Then
            Results = oCriteria.SaveSearchCriteria(EmployeeID, SqlString, EAModule.SelectedItem.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        Else
            Results = oCriteria.SaveSearchCriteria("Global", SqlString, EAModule.SelectedItem.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If

        'Bind the Search Criteria to the SearchCriteria List
        oCriteria = Nothing
        oSearch = CreateObject("BizClass.NET")
        ' Reloads up to 999 criteria, ordered by their text, using the same owner and module
        ' filter as the duplicate check.
        dsSearch = oSearch.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        PreSavedCriteria.Items.Clear()
        ' The leading " " item keeps the first, default entry blank; Search_Click and the delete
        ' handlers treat a blank selected text as no saved criterion chosen.
        PreSavedCriteria.Items.Add(" ")
        For Each dr In dsSearch.Tables(0).Rows
            If Not IsDBNull(dr("Criteria")) Then
                ' Each item shows the criterion text and carries CriteriaID as its value, which
                ' DeleteCriteriaYes_Click reads back as the row's ID; rows whose Criteria is null
                ' are left out.
                PreSavedCriteria.Items.Add(New System.Web.UI.WebControls.ListItem(dr("Criteria").ToString(), dr("CriteriaID").ToString()))
            End If
        Next
        dsSearch.Dispose()
        oSearch = Nothing

        ' Restoring the delete button and disabling Yes and No cancels any confirmation left
        ' pending by DeletePreSavedCriteria_Click, because the list it referred to has just been
        ' rebuilt.
        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = Application(Session("Language") & " Delete Criteria")
        DeleteCriteriaYes.Enabled = False
        DeleteCriteriaNo.Enabled = False
        Exit Sub
ErrorExit:
        ' Reached only through On Error, since the normal path ends with Exit Sub just above; this
        ' message is fixed English text rather than a localized lookup.
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Search Criteria could not be saved."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    ''' <summary>
    ''' First step of a two-step delete. It checks that a module and a non-blank criterion are
    ''' selected, then turns the delete button into an "Are you sure?" prompt and enables Yes and
    ''' No. Nothing is deleted here.
    ''' </summary>
    Private Sub DeletePreSavedCriteria_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeletePreSavedCriteria.Click
        If Trim(EAModule.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select the EAModule the Search Criteria relates to.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Trim(PreSavedCriteria.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select the Search Criteria to Delete.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        DeletePreSavedCriteria.Enabled = False
        DeletePreSavedCriteria.Text = Application(Session("Language") & " Are you sure?")
        DeleteCriteriaYes.Enabled = True
        DeleteCriteriaNo.Enabled = True
    End Sub

    ''' <summary>
    ''' Second step of the delete: removes the selected criterion, reloads the list and returns the
    ''' buttons to their normal state.
    ''' </summary>
    Private Sub DeleteCriteriaYes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteCriteriaYes.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorExit
        End If

        Dim EmployeeID As String
        Dim dsSearch As DataSet
        Dim Results As String
        Dim CriteriaID As Int64
        Dim oCriteria As Object
        Dim oSearch As Object
        Dim dr As DataRow

        ' The selection can change between the two clicks; a missing or blank selection only
        ' restores the buttons and deletes nothing.
        If IsNothing(PreSavedCriteria.SelectedItem) OrElse Trim(PreSavedCriteria.SelectedItem.Text) = "" Then
            DeletePreSavedCriteria.Enabled = True
            DeletePreSavedCriteria.Text = Application(Session("Language") & " Delete Criteria")
            DeleteCriteriaNo.Enabled = False
            DeleteCriteriaYes.Enabled = False
            Exit Sub
        End If

        ' The item value is converted to Int64; a non-numeric value raises an error, which goes to
        ' ErrorExit when tracing is off.
        CriteriaID = PreSavedCriteria.SelectedItem.Value
        EmployeeID = Session("LoginID")
        oCriteria = CreateObject("BizClass.NET")
        ' The delete filter requires the owner (Global or this login), the module, the ID and the
        ' trimmed criterion text to match together, so an ID whose text no longer matches removes
        ' nothing.
        Results = oCriteria.EADelete("SearchCriteria", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "' And CriteriaID = " & CriteriaID & " And Criteria = '" & Trim(Replace(PreSavedCriteria.SelectedItem.Text, "'", "''")) & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
        oCriteria = Nothing

        'Update the Search Criteria List
        oSearch = CreateObject("BizClass.NET")
        ' This reload mirrors the one in SaveCriteria_Click, so the deleted item disappears and
        ' the blank first entry is kept.
        dsSearch = oSearch.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        PreSavedCriteria.Items.Clear()
        PreSavedCriteria.Items.Add(" ")
        For Each dr In dsSearch.Tables(0).Rows
            If Not IsDBNull(dr("Criteria")) Then
                PreSavedCriteria.Items.Add(New System.Web.UI.WebControls.ListItem(dr("Criteria").ToString(), dr("CriteriaID").ToString()))
            End If
        Next
        dsSearch.Dispose()
        oSearch = Nothing

        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = Application(Session("Language") & " Delete Criteria")
        DeleteCriteriaNo.Enabled = False
        DeleteCriteriaYes.Enabled = False
        Exit Sub

ErrorExit:
        ' On failure the confirmation is cancelled just as on success, so the page is never left
        ' waiting on Yes or No.
        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = Application(Session("Language") & " Delete Criteria")
        DeleteCriteriaNo.Enabled = False
        DeleteCriteriaYes.Enabled = False
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Search Criteria could not be deleted."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    ''' <summary>
    ''' Cancels a pending delete by restoring the delete button and disabling both confirm buttons;
    ''' the list and the stored criteria are untouched.
    ''' </summary>
    Private Sub DeleteCriteriaNo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteCriteriaNo.Click
        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = Application(Session("Language") & " Delete Criteria")
        DeleteCriteriaYes.Enabled = False
        DeleteCriteriaNo.Enabled = False
    End Sub
End Class
