Imports System.Web.UI.WebControls

Partial Public Class ChangeAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Its selected text names the module that saved criteria belong to, and every query in these
    ''' handlers filters on it. The blank first item counts as no module chosen.
    ''' </summary>
    Protected WithEvents EAModule As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Search As System.Web.UI.WebControls.Button
    Protected WithEvents SearchCriteria As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Page_Load disables this and Yes when a locked association is loaded for modifying.
    ''' </summary>
    Protected WithEvents No As System.Web.UI.WebControls.Button
    Protected WithEvents Yes As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Each item shows a criteria's text and carries its CriteriaID as the value. The list is
    ''' rebuilt with a leading blank item after every save or delete.
    ''' </summary>
    Protected WithEvents PreSavedCriteria As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' Deleting takes two steps: this button asks for confirmation, then DeleteCriteriaYes or
    ''' DeleteCriteriaNo finishes it. Exactly one side of the pair is enabled at a time.
    ''' </summary>
    Protected WithEvents DeletePreSavedCriteria As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteCriteriaNo As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteCriteriaYes As System.Web.UI.WebControls.Button
    Protected WithEvents GlobalCriteria As System.Web.UI.WebControls.CheckBox
    ''' <summary>
    ''' Messages are sent as a client VBScript MsgBox block, with text looked up by language.
    ''' Page_Load clears it on each pass.
    ''' </summary>
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal

    ''' <summary>
    ''' Validates the module and criteria text, refuses duplicates, stores the criteria for this
    ''' login or as Global, then reloads the saved list and resets the delete buttons. Every failed
    ''' check sets a message and exits before anything is saved.
    ''' </summary>
    Private Sub SaveCriteria_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SaveCriteria.Click
        ' Errors are trapped only when Tracing is exactly "False". Otherwise they propagate, so
        ' they can be seen while tracing.
        If Session("Tracing") = "False" Then
            On Error GoTo OnErrorHandler
        End If
        Dim LoginID, Save, SaveSearchCriteria As String
        Dim EAModuleName, FullSearchCriteria As String
        Dim Obj As Object
        Dim BizObj As Object
        Dim MyPreSavedCriteria As ADODB.Recordset

        If Trim(EAModule.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please select the EAModule the Search Criteria relates to") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        If Trim(SearchCriteria.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please enter a Search Criteria. Please use standard SQL Where Clause syntax.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        Else
            LoginID = Session("LoginID")

            If Not IsNothing(SearchCriteria.Text) And Not Trim(SearchCriteria.Text) = "" Then

                ' " and 1=2" is appended only to the copy sent to CheckCriteria. The stored
                ' criteria is the text as the user entered it.
                FullSearchCriteria = SearchCriteria.Text & " and 1=2"
                EAModuleName = EAModule.SelectedItem.Text
                BizObj = CreateObject("EasyAccess.biz")
                ' OrElse calls CheckCriteria only when IsPlainCriteria accepts the text, so the
                ' business object never sees text that IsPlainCriteria rejects.
                If Not IsPlainCriteria(SearchCriteria.Text) OrElse Not BizObj.CheckCriteria(EAModuleName, FullSearchCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID) Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Advanced Search Criteria is invalid. Please use Valid SQL Where Clause Syntax.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                    Exit Sub
                End If
            End If

            MyPreSavedCriteria = New ADODB.Recordset
            BizObj = CreateObject("EasyAccess.biz")
            ' Finds an identical criteria for the same module that is owned by this login or
            ' stored as Global. Single quotes are doubled inside the literals, so the login O'Neil
            ' is written as 'O''Neil'.
            MyPreSavedCriteria = BizObj.EAGet("SearchCriteria", "CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') and  EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "' And Criteria = '" & Replace(SearchCriteria.Text, "'", "''") & "'", 1, "CriteriaID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not MyPreSavedCriteria.EOF Then
                MyPreSavedCriteria.Close()
                BizObj = Nothing
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " This Search Criteria has already been saved for this Module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            End If
            MyPreSavedCriteria.Close()
            BizObj = Nothing

            ' The quote-doubled text is what SaveSearchCriteria receives.
            SaveSearchCriteria = Replace(SearchCriteria.Text, "'", "''")

            Obj = CreateObject("EasyAccess.biz")

            ' Criteria saved under AgentID "Global" show up in every login's list, because each
            ' list query also matches AgentID = 'Global'.
            If GlobalCriteria.Checked = False Then
                Save = Obj.SaveSearchCriteria(LoginID, SaveSearchCriteria, EAModule.SelectedItem.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                Save = Obj.SaveSearchCriteria("Global", SaveSearchCriteria, EAModule.SelectedItem.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If

            Obj = Nothing
        End If

        ' This runs only after a successful save, because each failure path above exits. It lists
        ' Global and own criteria for the module, up to 999 rows sorted by text, and rows with a
        ' null Criteria are skipped.
        BizObj = CreateObject("EasyAccess.biz")

        MyPreSavedCriteria = BizObj.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        PreSavedCriteria.Items.Clear()
        PreSavedCriteria.Items.Add(" ")
        If Not MyPreSavedCriteria.EOF Then MyPreSavedCriteria.MoveFirst()
        Do While Not MyPreSavedCriteria.EOF
            If Not IsDBNull(MyPreSavedCriteria.Fields("Criteria").Value) Then
                PreSavedCriteria.Items.Add(New ListItem(MyPreSavedCriteria.Fields("Criteria").Value, MyPreSavedCriteria.Fields("CriteriaID").Value))
            End If
            MyPreSavedCriteria.MoveNext()
        Loop
        ' Clean up objects
        MyPreSavedCriteria.Close()
        BizObj = Nothing
        ' Puts the delete controls back in their first state, which clears any confirmation that
        ' was still pending.
        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = Application(Session("Language") & " Delete Criteria")
        DeleteCriteriaYes.Enabled = False
        DeleteCriteriaNo.Enabled = False
        Exit Sub
' A trapped error ends the handler quietly and leaves the controls as far as they were set.
OnErrorHandler:
    End Sub

    ''' <summary>
    ''' First step of deleting: after both selections are checked, the button switches to the "Are
    ''' you sure?" state and nothing is deleted yet.
    ''' </summary>
    Private Sub DeletePreSavedCriteria_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DeletePreSavedCriteria.Click
        If Session("Tracing") = "False" Then
            On Error GoTo OnErrorHandler
        End If

        If Trim(EAModule.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please select the EAModule the Search Criteria relates to.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        If Trim(PreSavedCriteria.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please select the Search Criteria to Delete") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' The delete button is disabled while Yes and No are enabled, so the next click must be a
        ' confirmation or a cancel.
        DeletePreSavedCriteria.Enabled = False
        DeletePreSavedCriteria.Text = Application(Session("Language") & " Are you sure?")
        DeleteCriteriaYes.Enabled = True
        DeleteCriteriaNo.Enabled = True
        Exit Sub
OnErrorHandler:
    End Sub

    ''' <summary>
    ''' Second step of deleting: removes the selected criteria, then rebuilds the list the same way
    ''' SaveCriteria_Click does.
    ''' </summary>
    Private Sub DeleteCriteriaYes_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DeleteCriteriaYes.Click
        If Session("Tracing") = "False" Then
            On Error GoTo OnErrorHandler
        End If
        Dim LoginID, Delete As String
        Dim SaveCriteriaID As Long
        Dim Obj As Object
        Dim BizObj As Object
        Dim SavedCriteria As New ADODB.Recordset

        ' If the selection is missing or blank, for example because the list was rebuilt in
        ' between, the confirmation is cancelled instead of deleting anything.
        If IsNothing(PreSavedCriteria.SelectedItem) OrElse Trim(PreSavedCriteria.SelectedItem.Text) = "" Then
            DeletePreSavedCriteria.Enabled = True
            DeletePreSavedCriteria.Text = Application(Session("Language") & " Delete Criteria")
            DeleteCriteriaNo.Enabled = False
            DeleteCriteriaYes.Enabled = False
            Exit Sub
        End If

        ' The item value is converted to Long here. A non-numeric value raises an error and goes
        ' to the handler when errors are trapped.
        SaveCriteriaID = PreSavedCriteria.SelectedItem.Value
        LoginID = Session("LoginID")

        Obj = CreateObject("EasyAccess.biz")
        ' A row is deleted only when the ID, module, trimmed text and owner (this login or Global)
        ' all match. A criteria with ID 7 and text "Status = 'Open'" must still carry that text
        ' and ID.
        Delete = Obj.EADelete("SearchCriteria", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "' And CriteriaID = " & SaveCriteriaID & " And Criteria = '" & Trim(Replace(PreSavedCriteria.SelectedItem.Text, "'", "''")) & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Obj = Nothing
        BizObj = CreateObject("EasyAccess.biz")

        SavedCriteria = BizObj.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        PreSavedCriteria.Items.Clear()
        PreSavedCriteria.Items.Add(" ")
        If Not SavedCriteria.EOF Then SavedCriteria.MoveFirst()
        Do While Not SavedCriteria.EOF
            If Not IsDBNull(SavedCriteria.Fields("Criteria").Value) Then
                PreSavedCriteria.Items.Add(New ListItem(SavedCriteria.Fields("Criteria").Value, SavedCriteria.Fields("CriteriaID").Value))
            End If
            SavedCriteria.MoveNext()
        Loop
        ' Clean up objects
        SavedCriteria.Close()
        BizObj = Nothing
        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = Application(Session("Language") & " Delete Criteria")
        DeleteCriteriaNo.Enabled = False
        DeleteCriteriaYes.Enabled = False
        Exit Sub
OnErrorHandler:
    End Sub

    ''' <summary>
    ''' Cancels the confirmation and returns the delete controls to their first state without
    ''' touching the list.
    ''' </summary>
    Private Sub DeleteCriteriaNo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DeleteCriteriaNo.Click
        If Session("Tracing") = "False" Then
            On Error GoTo OnErrorHandler
        End If
        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = Application(Session("Language") & " Delete Criteria")
        DeleteCriteriaYes.Enabled = False
        DeleteCriteriaNo.Enabled = False
        Exit Sub
OnErrorHandler:
    End Sub

End Class
