Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Class TaskAssociations
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

#End Region

    Private Sub SaveCriteria_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveCriteria.Click
        '***********************************************************************
        ' ProcedureName        : SaveCriteria_Click
        ' Purpose              : To save a search criteria
        ' Arguments            : sender, e - the usual arguments
        '***********************************************************************
        If Session("Tracing") = "False" Then
            On Error GoTo Errorhandler
        End If
        Dim CurrentUser As String
        Dim ReturnValue As String
        Dim EAContext As Object
        Dim srSearch As ADODB.Recordset
        Dim SearchCriteria1 As String
        Dim EAModule1 As String

        ' The EAModule list begins with a blank " " item that stands for nothing chosen, so a
        ' trimmed empty text means no module was picked.
        If Trim(EAModule.SelectedItem.Text) = "" Then
            ' Messages are shown by putting a client-side VBScript MsgBox into the ErrorMessage
            ' label; the text comes from Application("Item"), keyed by the session language
            ' followed by the English phrase.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select the EAModule the Search Criteria relates to.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Trim(SearchCriteria.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter a Search Criteria. Please use standard SQL Where clause syntax.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        CurrentUser = Session("LoginID")
        If IsNothing(SearchCriteria.Text) = False And Trim(SearchCriteria.Text) <> "" Then
            ' Adding " and 1=2" makes the condition always false, so checking it can test the
            ' criteria against the module without bringing back any rows.
            SearchCriteria1 = SearchCriteria.Text & " and 1=2"
            EAModule1 = EAModule.SelectedItem.Text
            EAContext = CreateObject("EasyAccess.biz")
            ' The criteria is rejected unless IsPlainCriteria accepts the raw text and
            ' CheckCriteria also accepts the padded text for the chosen module.
            If Not IsPlainCriteria(SearchCriteria.Text) OrElse Not EAContext.CheckCriteria(EAModule1, SearchCriteria1, Session("LoginType"), Session("LoginID"), Session.SessionID) Then
                'An invalid Search criteria has been passed. Warn the User.
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Advanced Search Criteria is invalid. Please use standard SQL Where clause syntax.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If

        srSearch = New ADODB.Recordset
        EAContext = CreateObject("EasyAccess.biz")
        ' A duplicate is the same module and exactly the same criteria text, saved either as
        ' Global or under the current login. Each single quote is doubled so the text fits inside
        ' a SQL string literal; for example, Name = 'O'Brien' becomes Name = ''O''Brien''. One row
        ' is enough to prove a duplicate.
        srSearch = EAContext.EAGet("SearchCriteria", "CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') and  EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "' And Criteria = '" & Replace(SearchCriteria.Text, "'", "''") & "'", 1, "CriteriaID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' Any row found means the criteria already exists, so the recordset is closed and nothing
        ' is saved.
        If srSearch.EOF = False Then
            srSearch.Close()
            EAContext = Nothing
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " This Search Criteria has already been saved for this Module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        srSearch.Close()
        EAContext = Nothing
        ' The quotes are doubled before the text is passed to SaveSearchCriteria, so the saved
        ' text matches what the duplicate check compared.
        SearchCriteria1 = Replace(SearchCriteria.Text, "'", "''")
        EAContext = CreateObject("EasyAccess.biz")
        ' Unchecked saves the criteria under the current LoginID. Checked saves it under "Global",
        ' which every user's list query also matches.
        If GlobalCriteria.Checked = False Then
            ReturnValue = EAContext.SaveSearchCriteria(CurrentUser, SearchCriteria1, EAModule.SelectedItem.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        Else
            ReturnValue = EAContext.SaveSearchCriteria("Global", SearchCriteria1, EAModule.SelectedItem.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If

        EAContext = Nothing
        EAContext = CreateObject("EasyAccess.biz")
        ' The list is reloaded from the back end so that it includes the new entry: up to 999 rows
        ' for this module, Global and the user's own, sorted by criteria text.
        srSearch = EAContext.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        PreSavedCriteria.Items.Clear()
        ' The leading blank item stands for no criteria chosen, and the delete handlers check for
        ' it.
        PreSavedCriteria.Items.Add(" ")
        If srSearch.EOF = False Then srSearch.MoveFirst()
        Do While srSearch.EOF = False
            ' Rows with a null Criteria are skipped. Each item's text is the criteria and its
            ' value is the CriteriaID, which DeleteCriteriaYes_Click reads back.
            If IsDBNull(srSearch.Fields("Criteria").Value) = False Then
                PreSavedCriteria.Items.Add(New ListItem(srSearch.Fields("Criteria").Value, srSearch.Fields("CriteriaID").Value))
            End If
            srSearch.MoveNext()
        Loop
        srSearch.Close()
        EAContext = Nothing
        ' After a reload, the delete controls are reset to their first step, with the confirmation
        ' buttons turned off.
        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = Application.Item(Session("Language") & " Delete Criteria")
        DeleteCriteriaYes.Enabled = False
        DeleteCriteriaNo.Enabled = False

' With tracing off, any error jumps here and the handler simply ends, so the user sees no message
' and the list may stay as it was.
Errorhandler:
    End Sub

    ''' <summary>
    ''' This is the first step of a two-step delete. It only checks the selections and switches the
    ''' controls into a confirmation state. DeleteCriteriaYes_Click does the deletion, and
    ''' DeleteCriteriaNo_Click cancels it.
    ''' </summary>
    Private Sub DeletePreSavedCriteria_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeletePreSavedCriteria.Click
        '***********************************************************************
        ' ProcedureName        : DeletePreSavedCriteria_Click
        ' Purpose              : This procedure allows deletion of PreSaved Search criteria
        ' Arguments            : Sender, E are the usual fields passed to
        '                        recognise the event that called this procedure
        '***********************************************************************
        If Session("Tracing") = "False" Then
            On Error GoTo Errorhandler
        End If
        If Trim(EAModule.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select the EAModule the Search Criteria relates to.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Trim(PreSavedCriteria.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select the Search Criteria to Delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' The delete button is turned off and relabelled as the question, so Yes or No must be
        ' chosen before another delete can start.
        DeletePreSavedCriteria.Enabled = False
        DeletePreSavedCriteria.Text = Application.Item(Session("Language") & " Are you sure?")
        DeleteCriteriaYes.Enabled = True
        DeleteCriteriaNo.Enabled = True
Errorhandler:
    End Sub

    Private Sub DeleteCriteriaYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteCriteriaYes.Click
        '***********************************************************************
        ' ProcedureName        : DeleteCriteriaYes_Click
        ' Purpose              : This procedure deletes the PreSaved
        '                        Search Criteria Chosen
        ' Arguments            : sender, e are the usual parameters passed to 
        '                        recognise the event that called this procedure
        '***********************************************************************
        If Session("Tracing") = "False" Then
            On Error GoTo Errorhandler
        End If
        Dim CriteriaID As Long
        Dim srSearch As New ADODB.Recordset
        Dim CurrentUser As String
        Dim EAContext As Object
        Dim ReturnString As String
        ' The selection may have changed since the confirmation was shown. If nothing or the blank
        ' item is selected, the controls return to their first step and nothing is deleted.
        If IsNothing(PreSavedCriteria.SelectedItem) = True OrElse Trim(PreSavedCriteria.SelectedItem.Text) = "" Then
            DeletePreSavedCriteria.Enabled = True
            DeletePreSavedCriteria.Text = Application.Item(Session("Language") & " Delete Criteria")
            DeleteCriteriaNo.Enabled = False
            DeleteCriteriaYes.Enabled = False
            Exit Sub
        End If
        ' The item value is the CriteriaID set when the list was filled. It is joined into the
        ' delete condition as a number, without quotes.
        CriteriaID = PreSavedCriteria.SelectedItem.Value
        CurrentUser = Session("LoginID")
        EAContext = CreateObject("EasyAccess.biz")
        ' A row is removed only when the owner (Global or the current login), the module, the id
        ' and the trimmed criteria text all match. An item whose text no longer matches is left
        ' alone.
        ReturnString = EAContext.EADelete("SearchCriteria", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "' And CriteriaID = " & CriteriaID & " And Criteria = '" & Trim(Replace(PreSavedCriteria.SelectedItem.Text, "'", "''")) & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
        EAContext = Nothing
        EAContext = CreateObject("EasyAccess.biz")
        ' The reload uses the same query as SaveCriteria_Click, so the list shows the remaining
        ' criteria in criteria order.
        srSearch = EAContext.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        PreSavedCriteria.Items.Clear()
        PreSavedCriteria.Items.Add(" ")
        If srSearch.EOF = False Then srSearch.MoveFirst()
        Do While srSearch.EOF = False
            If IsDBNull(srSearch.Fields("Criteria").Value) = False Then
                PreSavedCriteria.Items.Add(New ListItem(srSearch.Fields("Criteria").Value, srSearch.Fields("CriteriaID").Value))
            End If
            srSearch.MoveNext()
        Loop
        srSearch.Close()
        EAContext = Nothing
        ' The controls return to their first step whether or not a row was actually deleted.
        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = Application.Item(Session("Language") & " Delete Criteria")
        DeleteCriteriaNo.Enabled = False
        DeleteCriteriaYes.Enabled = False
Errorhandler:
    End Sub

    ''' <summary>
    ''' Cancelling only restores the delete button and turns off Yes and No. Nothing is sent to the
    ''' back end, and the selected criteria stays selected.
    ''' </summary>
    Private Sub DeleteCriteriaNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteCriteriaNo.Click
        '***********************************************************************
        ' ProcedureName           : DeleteCriteriaNo_Click
        ' Purpose                 : When the User Clicks No During Criteria Deletion
        '                           Process
        ' Arguments               : sender, e - the usual arguments
        '***********************************************************************
        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = Application.Item(Session("Language") & " Delete Criteria")
        DeleteCriteriaYes.Enabled = False
        DeleteCriteriaNo.Enabled = False
    End Sub

End Class
