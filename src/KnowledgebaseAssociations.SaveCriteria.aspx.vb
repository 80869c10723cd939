Imports System.Data.SqlClient
Imports System.Math

Partial Public Class KnowledgebaseAssociations
    Inherits System.Web.UI.Page


    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        ' Errors are trapped only when Session("Tracing") is exactly "False"; with any other value
        ' they propagate to the page. The other handlers that end in Err_Renamed use the same
        ' pattern.
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed
        If Session("LoggedIn") Is Nothing Then
            ' Response.Redirect ends the request by raising ThreadAbortException. With tracing
            ' off, that jumps to Err_Renamed, where ShowErrorMessage recognises the exception and
            ' shows nothing.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim returned_data As Object
        Dim Association As String
        Dim del_Association As New ADODB.Recordset
        Dim biz As Object
        ' The delete filter uses the record ID locked in the session, not a value read from the
        ' form.
        Association = "AssociationID = " & Session("RecordLockKnowledgeBaseAssociationID")
        biz = CreateObject("EasyAccess.biz")
        returned_data = biz.EADelete("Association", Association, Session("LoginType"), Session("LoginID"), Session.SessionID)
        biz = Nothing
        ' Clearing the highlight, lock, search, paging and sort keys makes the reloaded page start
        ' with no selected record and no earlier search.
        Session.Remove("HighlightedKnowledgeBaseAssociationID")
        Session.Remove("RecordLockKnowledgeBaseAssociationID")
        Session.Remove("KnowledgeBaseHighlightedModuleAssociationID")
        Session.Remove("KnowledgeBaseAssociationSearchCriteria")
        Session.Remove("KnowledgeBaseAssociationsPageIndex")
        Session.Remove("KnowledgeBaseAssociationOrder")
        AssociationDBID.Text = ""
        DeleteAssociation.Text = Application.Item(Session("Language") & " Delete Association")
        DeleteAssociation.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
        ' The count check guards SelectedItem, which is Nothing on an empty list. Item 0 is the
        ' blank entry that the list fills add first, and emptying its text and value leaves no
        ' saved criteria shown as chosen.
        If PreSavedCriteria.Items.Count > 0 Then
            PreSavedCriteria.SelectedIndex = 0
            PreSavedCriteria.SelectedItem.Text = ""
            PreSavedCriteria.SelectedItem.Value = ""
        End If
        AssociationDBID.Text = ""
        AssociatedID.Text = ""
        Description.Text = ""
        AssociatedEAModule.SelectedIndex = 0
        EAModuleID.Text = ""
        AssociatedDescription.Text = ""
        AssociationType.SelectedIndex = 0
        Status.SelectedIndex = 0
        ClearDirtyData()
        Response.Redirect("KnowledgeBaseAssociations.aspx")
        Exit Sub
Err_Renamed:
        ShowErrorMessage(Err.Description)
    End Sub

    ''' <summary>
    ''' This handler has no On Error line, so any error here propagates to the page whatever the
    ''' tracing setting.
    ''' </summary>
    Private Sub ClearAssociation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAssociation.Click
        Session.Remove("HighlightedKnowledgeBaseAssociationID")
        Session.Remove("RecordLockKnowledgeBaseAssociationID")
        Session.Remove("KnowledgeBaseHighlightedModuleAssociationID")
        Session.Remove("KnowledgeBaseAssociationsPageIndex")
        ' Session keys ignore case, so this is the same entry that is re-created as "0" just
        ' before the redirect.
        Session.Remove("KnowledgeBaseAssociationsDatagrid2PageIndex")
        Session.Remove("KnowledgeBaseAssociationOrder")
        Session.Remove("KnowledgeBaseAssociationSearchCriteria")
        If PreSavedCriteria.Items.Count > 0 Then
            PreSavedCriteria.SelectedIndex = 0
            PreSavedCriteria.SelectedItem.Text = ""
            PreSavedCriteria.SelectedItem.Value = ""
        End If
        AssociationType.SelectedIndex = 0
        Status.SelectedIndex = 0
        AssociationDBID.Text = ""
        AssociatedID.Text = ""
        Description.Text = ""
        AssociatedEAModule.SelectedIndex = 0
        EAModuleID.Text = ""
        PrimaryDescription.Text = ""
        AssociatedDescription.Text = ""
        DeleteAssociation.Text = Application.Item(Session("Language") & " Delete Association")
        DeleteAssociation.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
        ClearDirtyData()
        Session.Remove("KnowledgebaseAssociationsDatagrid2PageIndex")
        ' Storing "0" instead of leaving the key absent makes BindData2 bind the grid at its first
        ' page.
        Session.Add("KnowledgebaseAssociationsDatagrid2PageIndex", "0")
        Response.Redirect("KnowledgeBaseAssociations.aspx")
    End Sub

    Private Sub EAModule_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EAModule.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed
        Dim returned_data As Object
        Dim biz As Object
        Dim EASearchCriteria As New ADODB.Recordset
        ' When the blank module is chosen, the saved-criteria list keeps its old entries, but the
        ' session keys below are still reset and the blank name is stored.
        If Trim(EAModule.SelectedItem.Text) <> "" Then
            biz = CreateObject("EasyAccess.biz")
            ' The filter selects criteria saved as Global or under the current login for this
            ' module, up to 999 rows sorted by text. Single quotes are doubled, so a login such as
            ' ab'c becomes 'ab''c' inside the SQL literal.
            returned_data = biz.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            EASearchCriteria = returned_data
            PreSavedCriteria.Items.Clear()
            ' The leading blank item keeps index 0 meaning no saved criteria, which Search_Click
            ' treats as not chosen after Trim.
            PreSavedCriteria.Items.Add(" ")
            If Not EASearchCriteria.EOF Then EASearchCriteria.MoveFirst()
            Do While Not EASearchCriteria.EOF
                ' Rows with a null Criteria are skipped. Each item shows the criteria text and
                ' carries its CriteriaID as the value.
                If Not IsDBNull(EASearchCriteria.Fields("Criteria").Value) Then
                    PreSavedCriteria.Items.Add(New System.Web.UI.WebControls.ListItem(EASearchCriteria.Fields("Criteria").Value, EASearchCriteria.Fields("CriteriaID").Value))
                End If
                EASearchCriteria.MoveNext()
            Loop
            EASearchCriteria.Close()
            biz = Nothing
        End If
        Session.Remove("KnowledgeBaseAssociationSearchCriteria")
        Session.Remove("HighlightedKnowledgeBaseAssociationID")
        Session.Remove("KnowledgeBaseHighlightedModuleAssociationID")
        Session.Remove("KnowledgeBaseAssociationSearchEAModule")
        ' BindData2 reads this key as the module to search, so it must hold the module name
        ' exactly as listed.
        Session.Add("KnowledgeBaseAssociationSearchEAModule", EAModule.SelectedItem.Text)
        PreSavedCriteria.SelectedIndex = 0
        SearchCriteria.Text = ""
        ' The grid and its labels are hidden because the results shown belong to the previous
        ' module.
        Datagrid2.Visible = False
        PageLabel2.Text = ""
        NumFoundLabel2.Text = ""
        Exit Sub
Err_Renamed:
        ShowErrorMessage(Err.Description)
    End Sub

    Private Sub SaveCriteria_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveCriteria.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed
        Dim LoginID As String
        Dim returned_data As String
        Dim Criteria As String
        Dim returned_data2 As Object
        Dim biz As Object
        Dim EASearchCriteria As ADODB.Recordset
        Dim SelectedModule As String
        ' A module is required because criteria are stored, checked and listed per module.
        If Trim(EAModule.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & "Please select the EAModule the Search Criteria relates to.  " & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Trim(SearchCriteria.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Advanced Search Criteria is invalid. Please using SQL Where clause syntax.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        LoginID = Session("LoginID")
        If Not IsNothing(SearchCriteria.Text) And Trim(SearchCriteria.Text) <> "" Then
            ' The " and 1=2" suffix is added only to the copy sent for checking. The value saved
            ' later is rebuilt from SearchCriteria.Text without it.
            Criteria = SearchCriteria.Text & " and 1=2"
            SelectedModule = EAModule.SelectedItem.Text
            biz = CreateObject("EasyAccess.biz")
            ' AndAlso calls CheckCriteria only when IsPlainCriteria returns True, so text it
            ' rejects never reaches the biz object.
            returned_data2 = IsPlainCriteria(SearchCriteria.Text) AndAlso biz.CheckCriteria(SelectedModule, Criteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
            biz = Nothing
            If CBool(returned_data2) = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Advanced Search Criteria is invalid. Please using SQL Where clause syntax.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If
        EASearchCriteria = New ADODB.Recordset
        biz = CreateObject("EasyAccess.biz")
        ' The duplicate test compares the exact text, and one row is enough to decide. The same
        ' clause with different spacing counts as new.
        returned_data2 = biz.EAGet("SearchCriteria", "CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') and  EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "' And Criteria = '" & Replace(SearchCriteria.Text, "'", "''") & "'", 1, "CriteriaID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        EASearchCriteria = returned_data2
        If Not EASearchCriteria.EOF Then
            EASearchCriteria.Close()
            biz = Nothing
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Search Criteria has already been saved for this Module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        EASearchCriteria.Close()
        biz = Nothing
        ' Single quotes are doubled here before SaveSearchCriteria receives the text.
        Criteria = Replace(SearchCriteria.Text, "'", "''")
        biz = CreateObject("EasyAccess.biz")
        ' A Global entry matches the AgentID = 'Global' branch of every list fill, so it appears
        ' for all logins. Otherwise it is stored under this login only.
        If GlobalCriteria.Checked = False Then
            returned_data = biz.SaveSearchCriteria(LoginID, Criteria, EAModule.SelectedItem.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        Else
            returned_data = biz.SaveSearchCriteria("Global", Criteria, EAModule.SelectedItem.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If
        biz = Nothing
        biz = CreateObject("EasyAccess.biz")
        ' The list is refilled with the same query as EAModule_SelectedIndexChanged, so the new
        ' entry appears in its sorted place.
        returned_data2 = biz.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        EASearchCriteria = returned_data2
        PreSavedCriteria.Items.Clear()
        PreSavedCriteria.Items.Add(" ")
        If Not EASearchCriteria.EOF Then EASearchCriteria.MoveFirst()
        Do While Not EASearchCriteria.EOF
            If Not IsDBNull(EASearchCriteria.Fields("Criteria").Value) Then
                PreSavedCriteria.Items.Add(New System.Web.UI.WebControls.ListItem(EASearchCriteria.Fields("Criteria").Value, EASearchCriteria.Fields("CriteriaID").Value))
            End If
            EASearchCriteria.MoveNext()
        Loop
        EASearchCriteria.Close()
        biz = Nothing
        ' The delete-criteria controls return to their first state: delete is enabled with its
        ' localized caption, and both confirmation buttons are disabled.
        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = Application.Item(Session("Language") & " Delete Criteria")
        DeleteCriteriaYes.Enabled = False
        DeleteCriteriaNo.Enabled = False
        Exit Sub
Err_Renamed:
        ShowErrorMessage(Err.Description)
    End Sub

    Private Sub ShowErrorMessage(ByVal Description As String)
        ' Response.Redirect raises ThreadAbortException, which On Error also routes here. It is
        ' ignored so that a redirect shows no message.
        If TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then Exit Sub
        ' The text goes inside a one-line, double-quoted VBScript string. Double quotes therefore
        ' become single quotes and CR or LF become spaces, so bad "x" followed by a line break
        ' becomes bad 'x' followed by a space.
        Description = Replace(Replace(Replace(Description, """", "'"), vbCr, " "), vbLf, " ")
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Description & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

End Class
