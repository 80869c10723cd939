Partial Class KnownErrorSearch
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Saves the Advanced Search Criteria text as a KnownError criterion for this user and then
    ''' reloads the PreSavedCriteria list. Empty text, text that fails either check, or text already
    ''' saved shows a message or exits, and nothing is stored.
    ''' </summary>
    Private Sub SaveCriteria_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveCriteria.Click
        ' Errors are trapped only when Session("Tracing") is exactly "False". A trapped error
        ' jumps to ErrorHandler and is shown as a message box.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        If IsNothing(AdvancedSearchCriteria) Or Trim(AdvancedSearchCriteria.Text) = "" Then
            Exit Sub
        End If
        Dim strCriteriaID As String
        Dim strUser As String
        Dim rsData As New ADODB.Recordset
        Dim oCriteria As Object, oData As Object, strCriteriaList, strCriteria As String


        strUser = Session("LoginID")

        If IsNothing(AdvancedSearchCriteria.Text) = False And Trim(AdvancedSearchCriteria.Text) <> "" Then
            ' 1=2 is never true, so the combined clause can match no rows. This combined text, not
            ' the raw box text, is what CheckCriteria receives.
            strCriteriaList = AdvancedSearchCriteria.Text & " and 1=2"

            oCriteria = CreateObject("EasyAccess.biz")
            ' OrElse skips the CheckCriteria call when IsPlainCriteria already rejects the text.
            ' Either rejection shows the same message and stops before any save.
            If Not IsPlainCriteria(AdvancedSearchCriteria.Text) OrElse CBool(oCriteria.CheckCriteria("KnownError", strCriteriaList, Session("LoginType"), Session("LoginID"), Session.SessionID)) = False Then
                ' The message is looked up in Application by the session language followed by the
                ' English text. It is then sent to the browser as a client-side VBScript MsgBox.
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Advanced Search Criteria is invalid. Please use valid SQL Where Clause Syntax.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If
        oCriteria = CreateObject("EasyAccess.biz")
        ' Reads at most one row that has the same criteria text under KnownError, owned by this
        ' user or by Global. Single quotes are doubled so the text stays inside the SQL literal.
        ' For example, O'Brien becomes O''Brien.
        rsData = oCriteria.EAGet("SearchCriteria", "CriteriaID", "Criteria = '" & Replace(AdvancedSearchCriteria.Text, "'", "''") & "' And EAModule = 'KnownError' And (AgentID = '" & Replace(strUser, "'", "''") & "' or AgentID = 'Global')", 1, "CriteriaID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' A match means this exact text already exists for this user or globally, so nothing is
        ' saved.
        If Not rsData.EOF Then
            rsData.Close()
            oCriteria = Nothing
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " This Advanced Search Criteria already exists. Please specify a unique Search Criteria.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        rsData.Close()
        oCriteria = Nothing
        ' The text is passed to SaveSearchCriteria with its single quotes already doubled.
        strCriteria = Replace(AdvancedSearchCriteria.Text, "'", "''")
        oData = CreateObject("EasyAccess.biz")
        strCriteriaID = oData.SaveSearchCriteria(strUser, strCriteria, "KnownError", Session("LoginType"), Session("LoginID"), Session.SessionID)
        oData = Nothing
        oCriteria = CreateObject("EasyAccess.biz")
        ' Reloads up to 999 criteria owned by Global or this user, sorted ascending. Unlike the
        ' duplicate check, this filter has no EAModule condition.
        rsData = oCriteria.EAGet("SearchCriteria", "Criteria", "AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        PreSavedCriteria.Items.Clear()
        ' Index 0 is a blank item, so nothing is chosen by default. Yes_Click treats a blank
        ' selection as nothing to delete.
        PreSavedCriteria.Items.Add(" ")
        If Not rsData.EOF Then rsData.MoveFirst()
        Do While Not rsData.EOF
            ' Rows with a null Criteria are skipped, so the list holds only text entries.
            If Not IsDBNull(rsData.Fields("Criteria").Value) Then
                PreSavedCriteria.Items.Add(rsData.Fields("Criteria").Value)
            End If
            rsData.MoveNext()
        Loop
        rsData.Close()
        oCriteria = Nothing
        ' This puts the delete controls back to their resting state: Delete Criteria is enabled
        ' and Yes and No are disabled.
        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = Application.Item(Session("Language") & " Delete Criteria")
        Yes.Enabled = False
        No.Enabled = False
        Exit Sub
ErrorHandler:
        ' Double quotes in the error text are doubled and line breaks become spaces. This keeps
        ' the description inside one VBScript string literal.
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Err.Description, """", """"""), vbCrLf, " ") & " "", vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    ''' <summary>
    ''' Deletes the criterion selected in PreSavedCriteria, rebuilds the list the same way
    ''' SaveCriteria_Click does, and resets the confirmation buttons.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim MyCriteriaID As Long
        Dim MyAgentID, NewCriteria As String
        Dim rsData As New ADODB.Recordset
        Dim oData, oCriteria As Object


        ' With no selection, or only the blank item, nothing is deleted and the buttons are reset.
        If IsNothing(PreSavedCriteria.SelectedItem) OrElse Trim(PreSavedCriteria.SelectedItem.Text) = "" Then
            DeletePreSavedCriteria.Enabled = True
            DeletePreSavedCriteria.Text = Application.Item(Session("Language") & " Delete Criteria")
            Yes.Enabled = False
            No.Enabled = False
            Exit Sub
        End If

        MyCriteriaID = 1
        MyAgentID = Session("LoginID")
        oData = CreateObject("EasyAccess.biz")
        ' Deletes rows whose criteria text equals the trimmed selection, limited to KnownError and
        ' to rows owned by Global or by this user. Because Global is included, a global criterion
        ' is removed too.
        NewCriteria = oData.EADelete("SearchCriteria", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = 'KnownError' And Criteria = '" & Trim(Replace(PreSavedCriteria.SelectedItem.Text, "'", "''")) & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
        oData = Nothing

        oCriteria = CreateObject("EasyAccess.biz")
        rsData = oCriteria.EAGet("SearchCriteria", "Criteria", "AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        PreSavedCriteria.Items.Clear()
        PreSavedCriteria.Items.Add(" ")
        If Not rsData.EOF Then rsData.MoveFirst()
        Do While Not rsData.EOF
            If Not IsDBNull(rsData.Fields("Criteria").Value) Then
                PreSavedCriteria.Items.Add(rsData.Fields("Criteria").Value)
            End If
            rsData.MoveNext()
        Loop
        rsData.Close()
        oCriteria = Nothing
        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = Application.Item(Session("Language") & " Delete Criteria")
        Yes.Enabled = False
        No.Enabled = False
        Exit Sub
ErrorHandler:
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Err.Description, """", """"""), vbCrLf, " ") & " "", vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    ''' <summary>
    ''' Cancels the confirmation, so nothing is deleted and the buttons return to their resting
    ''' state.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = Application.Item(Session("Language") & " Delete Criteria")
        Yes.Enabled = False
        No.Enabled = False
    End Sub

    Private Sub KnownError_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KnownError.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' The fields are saved first, because Response.Redirect ends the response and nothing
        ' after it runs.
        savedirtydata()
        Response.Redirect("KnownError.aspx")
' The label sits just before End Sub, so a trapped error simply ends the handler with no message.
ErrorHandler:
    End Sub
    ''' <summary>
    ''' Copies each search field into session under a KnownError-prefixed key, which
    ''' RestoreDirtyData reads back later. Remove followed by Add replaces any earlier value. A list
    ''' with no selected item leaves its earlier saved value in place.
    ''' </summary>
    Private Sub savedirtydata()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        If IsNothing(CompanyDropDown.SelectedItem) = False Then
            Session.Remove("KnownErrorCompanyDropDown")
            Session.Add("KnownErrorCompanyDropDown", CompanyDropDown.SelectedItem.Text)
        End If
        If IsNothing(KnownErrorID.Text) = False Then
            Session.Remove("KnownErrorKnownErrorID")
            Session.Add("KnownErrorKnownErrorID", KnownErrorID.Text)
        End If
        If IsNothing(AssignedTo.SelectedItem) = False Then
            Session.Remove("KnownErrorAssignedTo")
            Session.Add("KnownErrorAssignedTo", AssignedTo.SelectedItem.Text)
        End If
        If IsNothing(AssignToGroup.SelectedItem) = False Then
            Session.Remove("KnownErrorAssignToGroup")
            Session.Add("KnownErrorAssignToGroup", AssignToGroup.SelectedItem.Text)
        End If
        If IsNothing(Manager.SelectedItem) = False Then
            Session.Remove("KnownErrorManager")
            Session.Add("KnownErrorManager", Manager.SelectedItem.Text)
        End If
        If IsNothing(Statusdropdownlist.SelectedItem) = False Then
            ' Session keys are not case-sensitive, so this key is the same one RestoreDirtyData
            ' reads as KnownErrorStatusDropDownList.
            Session.Remove("KnownErrorStatusdropdownlist")
            Session.Add("KnownErrorStatusdropdownlist", Statusdropdownlist.SelectedItem.Text)
        End If
        If IsNothing(Impact.SelectedItem) = False Then
            Session.Remove("KnownErrorImpact")
            Session.Add("KnownErrorImpact", Impact.SelectedItem.Text)
        End If
        If IsNothing(Priority.SelectedItem) = False Then
            Session.Remove("KnownErrorPriority")
            Session.Add("KnownErrorPriority", Priority.SelectedItem.Text)
        End If
        If IsNothing(SortBy.SelectedItem) = False Then
            Session.Remove("KnownErrorSortBy")
            Session.Add("KnownErrorSortBy", SortBy.SelectedItem.Text)
        End If
        If IsNothing(SortOrder.SelectedItem) = False Then
            Session.Remove("KnownErrorSortOrder")
            Session.Add("KnownErrorSortOrder", SortOrder.SelectedItem.Text)
        End If
        If IsNothing(PreSavedCriteria.SelectedItem) = False Then
            Session.Remove("KnownErrorPreSavedCriteria")
            Session.Add("KnownErrorPreSavedCriteria", PreSavedCriteria.SelectedItem.Text)
        End If
        If IsNothing(SDate.Text) = False Then
            Session.Remove("KnownErrorSDate")
            Session.Add("KnownErrorSDate", SDate.Text)
        End If
        If IsNothing(AdvancedSearchCriteria.Text) = False Then
            Session.Remove("KnownErrorAdvancedSearchCriteria")
            Session.Add("KnownErrorAdvancedSearchCriteria", AdvancedSearchCriteria.Text)
        End If
        If IsNothing(EDate.Text) = False Then
            Session.Remove("KnownErrorEDate")
            Session.Add("KnownErrorEDate", EDate.Text)
        End If

' A trapped error stops the copying here. Fields already stored keep their new values, and the
' remaining fields keep whatever was saved before.
ErrorHandler:
    End Sub


    ''' <summary>
    ''' Delegates to bizClass.ClearKnownErrorDirtyData. StartNewKnownError_Click calls it before
    ''' redirecting to start a new known error.
    ''' </summary>
    Private Sub ClearDirtydata()
        Dim oClear As bizClass
        oClear = New bizClass
        oClear.ClearKnownErrorDirtyData()
        oClear = Nothing
    End Sub
End Class
