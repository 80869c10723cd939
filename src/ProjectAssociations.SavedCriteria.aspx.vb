Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports ADODB
Imports System.Web.Mail
Partial Public Class ProjectAssociations
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Saves the typed search criterion for the chosen module, either for the current login or as
    ''' "Global". The text must pass validation and must not already exist before it is stored, and
    ''' the saved-criteria list is then rebuilt from the store.
    ''' </summary>
    Private Sub SaveCriteria_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveCriteria.Click
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Trap
        End If

        Dim strLoginID As String
        Dim bizObject
        Dim rs As ADODB.Recordset
        Dim strEAModuleName As String
        Dim strSQLCriteria As String

        ' A blank selection, such as the leading " " item, is rejected before any object is
        ' created.
        If Trim(EAModule.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & (" Please select the EAModule the Search Criteria relates to.")) & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Trim(SearchCriteria.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & (" Please enter a Search Criteria. Please use standard SQL Where Clause syntax.")) & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'Validate Main Search Criteria before Saving....
        strLoginID = Session.Item("LoginID")
        If Not IsNothing(SearchCriteria.Text) And Not Trim(SearchCriteria.Text) = "" Then
            strSQLCriteria = SearchCriteria.Text
            ' Only the validation copy gets " and 1=2"; the duplicate check and the save use the
            ' unmodified text. For example, "Status = 'Open'" is checked as "Status = 'Open' and
            ' 1=2", which matches no rows.
            strSQLCriteria = strSQLCriteria & " and 1=2"

            strEAModuleName = EAModule.SelectedItem.Text

            bizObject = CreateObject("EasyAccess.biz")
            ' OrElse means CheckCriteria runs only when IsPlainCriteria returns True; a False from
            ' either shows the invalid-criteria message and stops the save.
            If Not IsPlainCriteria(SearchCriteria.Text) OrElse Not bizObject.CheckCriteria(strEAModuleName, strSQLCriteria, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID) Then


                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & (" The Advanced Search Criteria is invalid. Please use valid SQL Where Clause syntax.")) & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If

        rs = New ADODB.Recordset
        Dim sqlString As String
        Dim strCriteria1 As String

        '-----------------------------------------------------------------------------------------------------------------------------------
        'Check if CriteriaID with same Criteria for the user already exists....
        '-----------------------------------------------------------------------------------------------------------------------------------
        sqlString = ("(AgentID = 'Global' or AgentID = '" & Replace(Session.Item("LoginID"), "'", "''") & "') and  EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "' And Criteria = '" & Replace(SearchCriteria.Text, "'", "''") & "'")
        bizObject = CreateObject("EasyAccess.biz")
        ' One matching row is enough to refuse the save. The match covers Global rows and this
        ' login's rows for the same module and identical text. Each value has its quotes doubled
        ' so an apostrophe stays inside the literal, e.g. it's becomes it''s.
        rs = bizObject.EAGet("SearchCriteria", "CriteriaID", sqlString, 1, "CriteriaID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rs.EOF Then
            rs.Close()
            bizObject = Nothing
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & (" This Search Criteria has already been saved for this Module.")) & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        rs.Close()
        bizObject = Nothing

        Dim strUserReplace As String
        '-----------------------------------------
        'Escape quotes in the Criteria....
        strUserReplace = Replace(SearchCriteria.Text, "'", "''")

        '-----------------------------------------
        'Save the Criteria as a Global Criteria or for a user....
        bizObject = CreateObject("EasyAccess.biz")
        ' The criterion passed here is already quote-escaped. The owner is strLoginID, taken from
        ' Session LoginID, unless GlobalCriteria is checked, in which case it is "Global".
        If GlobalCriteria.Checked = False Then
            strCriteria1 = bizObject.SaveSearchCriteria(strLoginID, strUserReplace, EAModule.SelectedItem.Text, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        Else
            strCriteria1 = bizObject.SaveSearchCriteria("Global", strUserReplace, EAModule.SelectedItem.Text, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        End If
        bizObject = Nothing

        bizObject = CreateObject("EasyAccess.biz")
        ' The list is reloaded with up to 999 Global and own criteria for this module, ordered by
        ' text, so the new entry shows up in place.
        rs = bizObject.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session.Item("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        PreSavedCriteria.Items.Clear()
        ' Clear then a blank first item, so the list opens with nothing chosen and the delete
        ' handlers' blank-text checks can spot it.
        PreSavedCriteria.Items.Add(" ")
        If Not rs.EOF Then rs.MoveFirst()
        Do While Not rs.EOF
            If Not IsDBNull(rs.Fields("Criteria").Value) Then
                ' Text is the criterion and Value is its CriteriaID, which DeleteCriteriaYes_Click
                ' reads back with CLng. Rows with a null criterion are left out.
                PreSavedCriteria.Items.Add(New ListItem(rs.Fields("Criteria").Value, rs.Fields("CriteriaID").Value))
            End If
            rs.MoveNext()
        Loop
        rs.Close()
        bizObject = Nothing

        ' A save also cancels any pending delete confirmation, returning the delete controls to
        ' their idle state.
        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = Application.Item(Session("Language") & (" Delete Criteria"))
        DeleteCriteriaYes.Enabled = False
        DeleteCriteriaNo.Enabled = False
        Exit Sub

Err_Trap:
        ' rs is Nothing if the error came before it was created, and it may already be closed, so
        ' both are checked before Close.
        If Not rs Is Nothing AndAlso rs.State <> ObjectStateEnum.adStateClosed Then rs.Close()
        bizObject = Nothing
        ' Quotes in the error text are doubled and CR/LF become spaces so the VBScript string
        ' literal stays valid on one line.
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
    End Sub


    ''' <summary>
    ''' This is the first step of a two-step delete and removes nothing. It disables itself, shows
    ''' the confirm wording and enables Yes and No; only Yes_Click deletes.
    ''' </summary>
    Private Sub DeletePreSavedCriteria_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeletePreSavedCriteria.Click
        If Trim(EAModule.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & (" Please select the EAModule the Search Criteria relates to.")) & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Trim(PreSavedCriteria.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & (" Please select the Search Criteria to Delete.")) & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        DeletePreSavedCriteria.Enabled = False
        DeletePreSavedCriteria.Text = Application.Item(Session("Language") & (" Are you sure?"))
        DeleteCriteriaYes.Enabled = True
        DeleteCriteriaNo.Enabled = True

    End Sub

    Private Sub DeleteCriteriaYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteCriteriaYes.Click
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Trap
        End If

        Dim strLoginID As String
        Dim strCriteria As String
        Dim lCriteriaID As Long
        Dim bizObject
        Dim rs As New ADODB.Recordset


        ' Yes can arrive with no selection or with the blank item chosen; the buttons are then
        ' reset and nothing is deleted.
        If IsNothing(PreSavedCriteria.SelectedItem) OrElse Trim(PreSavedCriteria.SelectedItem.Text) = "" Then
            DeletePreSavedCriteria.Enabled = True
            DeletePreSavedCriteria.Text = Application.Item(Session("Language") & (" Delete Criteria"))
            DeleteCriteriaNo.Enabled = False
            DeleteCriteriaYes.Enabled = False
            Exit Sub
        End If

        ' CLng is reached only for a real entry, whose Value holds the CriteriaID stored when the
        ' list was built.
        lCriteriaID = CLng(PreSavedCriteria.SelectedItem.Value)
        strLoginID = Session.Item("LoginID")

        bizObject = CreateObject("EasyAccess.biz")
        ' The delete is limited to Global or this login's rows in the selected module, so an ID
        ' outside that scope removes nothing.
        strCriteria = bizObject.EADelete("SearchCriteria", "CriteriaID = " & CStr(lCriteriaID) & " And (AgentID = 'Global' or AgentID = '" & Replace(Session.Item("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        bizObject = CreateObject("EasyAccess.biz")
        ' The same reload as after a save, so the deleted entry disappears and the blank item is
        ' first again.
        rs = bizObject.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session.Item("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        PreSavedCriteria.Items.Clear()
        PreSavedCriteria.Items.Add(" ")
        If Not rs.EOF Then rs.MoveFirst()
        Do While Not rs.EOF
            If Not IsDBNull(rs.Fields("Criteria").Value) Then
                PreSavedCriteria.Items.Add(New ListItem(rs.Fields("Criteria").Value, rs.Fields("CriteriaID").Value))

            End If
            rs.MoveNext()
        Loop
        rs.Close()
        bizObject = Nothing

        ' Both the success path and Err_Trap return the controls to the idle state, so the page
        ' never stays stuck on "Are you sure?".
        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = Application.Item(Session("Language") & (" Delete Criteria"))
        DeleteCriteriaNo.Enabled = False
        DeleteCriteriaYes.Enabled = False
        Exit Sub

Err_Trap:
        ' rs was created with New, but EAGet replaces it; the state check avoids closing a closed
        ' recordset.
        If Not rs Is Nothing AndAlso rs.State <> ObjectStateEnum.adStateClosed Then rs.Close()
        bizObject = Nothing
        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = Application.Item(Session("Language") & (" Delete Criteria"))
        DeleteCriteriaNo.Enabled = False
        DeleteCriteriaYes.Enabled = False
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    ''' <summary>
    ''' Cancelling only restores the idle delete controls; the list and the selection are kept.
    ''' </summary>
    Private Sub DeleteCriteriaNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteCriteriaNo.Click

        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = Application.Item(Session("Language") & (" Delete Criteria"))
        DeleteCriteriaYes.Enabled = False
        DeleteCriteriaNo.Enabled = False

    End Sub



End Class
