Imports System.Web.UI.WebControls

Partial Class ProblemAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Validates the module and the typed criterion, rejects a criterion that fails the checks or
    ''' already exists for this module, and then saves it under the current login or as "Global". It
    ''' then reloads the saved-criteria dropdown and puts the delete controls back into their normal
    ''' state. Each failure writes a VBScript MsgBox block into ErrorMessage and returns before
    ''' anything is saved.
    ''' </summary>
    Private Sub SaveCriteria_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveCriteria.Click
        ' When Session("Tracing") is exactly "False", any runtime error jumps to Err_Handler and
        ' the handler ends without a message. With any other value, errors propagate as
        ' exceptions.
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        ' The module name feeds the duplicate lookup, the save and the dropdown refresh, so
        ' nothing proceeds without it.
        If Trim(EAModule.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please select the EAModule the Search Criteria relates to.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' A blank criterion is refused here, so the validity block below always has text to check.
        If Trim(SearchCriteria.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter a Search Criteria. Please use standard SQL Where clause syntax."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        Dim objUser As String
        Objuser = Session("LoginID")
        Dim strSearchCriteria As String
        Dim strSelect As String
        Dim obj As Object
        Dim objRecordset As ADODB.Recordset

        'First check the validity of the Where clause
        If Not IsNothing(SearchCriteria.Text) And Not Trim(SearchCriteria.Text) = "" Then
            ' The text sent to CheckCriteria gets " and 1=2" appended, so "Status='Open'" becomes
            ' "Status='Open' and 1=2". IsPlainCriteria receives the text as typed.
            strSearchCriteria = SearchCriteria.Text & " and 1=2"
            strSelect = EAModule.SelectedItem.Text
            obj = CreateObject("EasyAccess.biz")
            ' Both checks must pass. OrElse skips the business-object call when IsPlainCriteria
            ' already rejects the text.
            If Not IsPlainCriteria(SearchCriteria.Text) OrElse Not obj.CheckCriteria(strSelect, strSearchCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox "" The Advanced Search Criteria is invalid. Please use valid SQL Where clause syntax. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If

        'Now check to see if this same Where clause has already been entered
        objRecordset = New ADODB.Recordset
        obj = CreateObject("EasyAccess.biz")
        ' Looks for an existing row with the same module and the exact criterion text, owned
        ' either by "Global" or by the current login. Single quotes in each value are doubled so
        ' they stay inside the SQL string literals. The row limit passed here is 1, where the
        ' refresh below passes 999.
        objRecordset = obj.EAGet("SearchCriteria", "CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') and  EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "' And Criteria = '" & Replace(SearchCriteria.Text, "'", "''") & "'", 1, "CriteriaID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' Any row at all counts as a duplicate, so the recordset is closed and the save is
        ' skipped.
        If Not objRecordset.EOF Then
            objRecordset.Close()
            obj = Nothing
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""This Search Criteria has already been saved for this Module.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        objRecordset.Close()
        obj = Nothing

        'Now save this where clause
        Dim strCriteria As String
        ' Quotes are doubled before the text is handed to SaveSearchCriteria, as in the WHERE
        ' clauses built above.
        strCriteria = Replace(SearchCriteria.Text, "'", "''")

        Dim obj1 As Object
        obj1 = CreateObject("EasyAccess.biz")
        Dim objReturnValue As String
        ' With GlobalCriteria unchecked, the row's owner is the login ID. When checked, the owner
        ' is "Global", which every lookup in these handlers matches for any login.
        If Not GlobalCriteria.Checked Then
            objReturnValue = obj1.SaveSearchCriteria(objUser, strCriteria, EAModule.SelectedItem.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        Else
            objReturnValue = obj1.SaveSearchCriteria("Global", strCriteria, EAModule.SelectedItem.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If
        obj1 = Nothing

        'Refresh the PreSaved Criteria dropdown
        obj = CreateObject("EasyAccess.biz")
        ' Reloads every criterion visible to this login for the selected module, ordered by its
        ' text, so the new one appears in sorted position.
        objRecordset = obj.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        PreSavedCriteria.Items.Clear()
        ' A blank first entry lets the list show no selection. Search_Click and the delete
        ' handlers treat a trimmed-empty text as nothing chosen.
        PreSavedCriteria.Items.Add(" ")
        If Not objRecordset.EOF Then
            objRecordset.MoveFirst()
        End If
        Do While Not objRecordset.EOF
            ' Rows with a null Criteria are skipped. Each item shows the criterion text and
            ' carries its CriteriaID as the value that DeleteCriteriaYes_Click later reads.
            If Not IsDBNull(objRecordset.Fields("Criteria").Value) Then
                PreSavedCriteria.Items.Add(New ListItem(objRecordset.Fields("Criteria").Value, objRecordset.Fields("CriteriaID").Value))
            End If
            objRecordset.MoveNext()
        Loop
        objRecordset.Close()
        obj = Nothing
        ' Restores the unconfirmed delete state in case a delete confirmation was pending when the
        ' save happened.
        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = "Delete Criteria"
        DeleteCriteriaYes.Enabled = False
        DeleteCriteriaNo.Enabled = False

        Exit Sub

Err_Handler:
    End Sub

    ''' <summary>
    ''' First step of a two-step delete. It only checks that a module and a non-blank criterion are
    ''' chosen, then swaps the delete button for the Yes/No confirmation. Nothing is removed until
    ''' DeleteCriteriaYes_Click runs.
    ''' </summary>
    Private Sub DeletePreSavedCriteria_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeletePreSavedCriteria.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        If Trim(EAModule.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox "" Please select the EAModule the Search Criteria relates to. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Trim(PreSavedCriteria.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please select the Search Criteria to Delete. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        DeletePreSavedCriteria.Enabled = False
        DeletePreSavedCriteria.Text = "Are you sure?"
        DeleteCriteriaYes.Enabled = True
        DeleteCriteriaNo.Enabled = True
        Exit Sub

Err_Handler:
    End Sub

    ''' <summary>
    ''' Second step of the delete. It removes the selected criterion, rebuilds the dropdown, and
    ''' returns the buttons to the same unconfirmed state that DeleteCriteriaNo_Click restores.
    ''' </summary>
    Private Sub DeleteCriteriaYes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteCriteriaYes.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        Dim objUser As String
        Dim objReturnValue As String
        Dim obj As Object
        Dim obj1 As Object
        Dim objCriteriaID As Long
        Dim objRecordset As New ADODB.Recordset


        ' If the selection became blank between the two steps, the confirmation is cancelled
        ' rather than deleting anything.
        If IsNothing(PreSavedCriteria.SelectedItem) OrElse Trim(PreSavedCriteria.SelectedItem.Text) = "" Then
            DeletePreSavedCriteria.Enabled = True
            DeletePreSavedCriteria.Text = "Delete Criteria"
            DeleteCriteriaNo.Enabled = False
            DeleteCriteriaYes.Enabled = False
            Exit Sub
        Else
            ' The item value is the CriteriaID put there by the dropdown refresh. It is converted
            ' to Long; a value that will not convert raises an error that follows the On Error
            ' setting above.
            objCriteriaID = PreSavedCriteria.SelectedItem.Value
        End If
        objUser = Session("LoginID")

        'Delete the Where Clause
        obj = CreateObject("EasyAccess.biz")
        ' All of these must match: owner "Global" or the current login, the selected module, the
        ' ID, and the trimmed criterion text. A posted ID alone therefore cannot remove a row
        ' saved under another login.
        objReturnValue = obj.EADelete("SearchCriteria", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "' And CriteriaID = " & objCriteriaID & " And Criteria = '" & Trim(Replace(PreSavedCriteria.SelectedItem.Text, "'", "''")) & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
        obj = Nothing

        'Now Get the latest Where Clauses
        obj1 = CreateObject("EasyAccess.biz")
        ' This is the same refresh query and fill loop as in SaveCriteria_Click. The list ends up
        ' with the blank entry followed by the remaining criteria.
        objRecordset = obj1.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        PreSavedCriteria.Items.Clear()
        PreSavedCriteria.Items.Add(" ")
        If Not objRecordset.EOF Then
            objRecordset.MoveFirst()
        End If
        Do While Not objRecordset.EOF
            If Not IsDBNull(objRecordset.Fields("Criteria").Value) Then
                PreSavedCriteria.Items.Add(New ListItem(objRecordset.Fields("Criteria").Value, objRecordset.Fields("CriteriaID").Value))
            End If
            objRecordset.MoveNext()
        Loop
        objRecordset.Close()
        obj1 = Nothing
        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = "Delete Criteria"
        DeleteCriteriaNo.Enabled = False
        DeleteCriteriaYes.Enabled = False
        Exit Sub

Err_Handler:
    End Sub

    ''' <summary>
    ''' Cancels a pending delete by restoring the button states that DeletePreSavedCriteria_Click
    ''' changed.
    ''' </summary>
    Private Sub DeleteCriteriaNo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteCriteriaNo.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = "Delete Criteria"
        DeleteCriteriaYes.Enabled = False
        DeleteCriteriaNo.Enabled = False
        Exit Sub

Err_Handler:
    End Sub

    ''' <summary>
    ''' Tooltips are set only when Session("Language") is "English". For any other value, the
    ''' controls keep whatever tooltips they already have.
    ''' </summary>
    Public Sub LoadTooltips()
        If Session("Language") = "English" Then
            GlobalCriteria.ToolTip = "Click here to make the Search Criteria Global, so all users can see it."
            MainConsole.ToolTip = "Click here to go to the Main Console page."
            Search.ToolTip = "Click here to Search for Problems"
            AddAssociation.ToolTip = "Click here to Add or Modify the Association"
            ClearAssociation.ToolTip = "Click here to clear the page"
            DeleteAssociation.ToolTip = "Click here to Delete the current Association"
            Yes.ToolTip = "Click here to confirm you want to Delete the current Association"
            No.ToolTip = "Click here if you changed your mind, and do not want to Delete the current Association"
            SaveCriteria.ToolTip = "Click here to Save your current Search Criteria for later use."
            DeletePreSavedCriteria.ToolTip = "Click here to delete the current Search Criteria"
            DeleteCriteriaYes.ToolTip = "Click here to confirm you want to delete the current Search Criteria"
            DeleteCriteriaNo.ToolTip = "Click here if you changed your mind, and do not want to delete the current Search Criteria"
            DataGrid1.ToolTip = "List of Associations for Problem " & Session("CurrentProblem") & ". "
            Datagrid2.ToolTip = "List of available items to be Associated with the Problem"
            AssociationTypeLabel.ToolTip = "Please select the type of Association"
            StatusLabel.ToolTip = "Please select the Status of the Association"
            Search.ToolTip = "Click here to Search for items to Associate with this Problem"
            Description.ToolTip = "Please enter a description of the Association"
            AssociatedDescription.ToolTip = "Please enter a description of the Associated item"
            SearchCriteria.ToolTip = "Please enter the Search Criteria. Use standard SQL Where clause syntax."
        End If
    End Sub

    ''' <summary>
    ''' Copies the page's current field values into session keys so they can be read back later.
    ''' Each key is removed before it is added, so it holds only the latest value. A field whose
    ''' item or text is Nothing leaves its earlier session value in place.
    ''' </summary>
    Public Sub SaveDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        If Not IsNothing(AssociatedEAModule.SelectedItem) Then
            Session.Remove("ProblemAssociatedEAModule")
            Session.Add("ProblemAssociatedEAModule", AssociatedEAModule.SelectedItem.Text)
        End If
        If Not IsNothing(EAModuleID.Text) Then
            Session.Remove("ProblemAssociatedEAModuleID")
            Session.Add("ProblemAssociatedEAModuleID", EAModuleID.Text)
        End If
        If Not IsNothing(AssociatedDescription.Text) Then
            Session.Remove("ProblemAssociatedItem")
            Session.Add("ProblemAssociatedItem", AssociatedDescription.Text)
        End If
        If Not IsNothing(AssociationType.SelectedItem) Then
            Session.Remove("ProblemAssociatedType")
            Session.Add("ProblemAssociatedType", AssociationType.SelectedItem.Text)
        End If
        If Not IsNothing(Status.SelectedItem) Then
            Session.Remove("ProblemAssociatedStatus")
            Session.Add("ProblemAssociatedStatus", Status.SelectedItem.Text)
        End If
        If Not IsNothing(Description.Text) Then
            Session.Remove("ProblemAssociatedDescription")
            Session.Add("ProblemAssociatedDescription", Description.Text)
        End If
        If Not IsNothing(PrimaryDescription.Text) Then
            Session.Remove("ProblemPrimaryDescription")
            Session.Add("ProblemPrimaryDescription", PrimaryDescription.Text)
        End If
        If Not IsNothing(EAModule.SelectedItem) Then
            Session.Remove("ProblemEAModule")
            Session.Add("ProblemEAModule", EAModule.SelectedItem.Text)
        End If
        If Not IsNothing(SearchCriteria.Text) Then
            Session.Remove("ProblemSearchCriteria")
            Session.Add("ProblemSearchCriteria", SearchCriteria.Text)
        End If
        If Not IsNothing(PreSavedCriteria.SelectedItem) Then
            Session.Remove("ProblemPreSavedCriteria")
            Session.Add("ProblemPreSavedCriteria", PreSavedCriteria.SelectedItem.Text)
        End If
        ' The checkbox state is stored as a Boolean rather than as text, unlike the other keys.
        If Not IsNothing(GlobalCriteria) Then
            Session.Remove("ProblemGlobalCriteria")
            If GlobalCriteria.Checked Then
                Session.Add("ProblemGlobalCriteria", True)
            Else
                Session.Add("ProblemGlobalCriteria", False)
            End If
        End If
        Exit Sub

Err_Handler:
    End Sub
End Class
