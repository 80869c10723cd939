Imports System.Web.UI.WebControls

Partial Public Class PurchaseOrderAssociations
    Inherits System.Web.UI.Page

    Private Sub SaveCriteria_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveCriteria.Click
        ' Errors go to ErrorArea only when tracing is off. ErrorArea is also reached by falling
        ' through after a normal run, where Err.Number is 0, so a message is shown only when a
        ' step actually failed.
        If Session("Tracing") = "False" Then On Error GoTo ErrorArea
        Dim oComp, Rec2 As Object
        Dim strUserName, SQL, sMsgbox As String
        Dim strLoginID As String = Session("LoginID")
        ' Each module list gets a blank " " item first, which Trim turns into "", so leaving that
        ' item selected counts as no module chosen.
        If Trim(EAModule.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select the EAModule the Search Criteria relates to.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Trim(SearchCriteria.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter a Search Criteria. Please use standard SQL Where Clause syntax.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Both the local check and the component check must pass. OrElse means CheckCriteria is
        ' not called at all when IsPlainCriteria rejects the text.
        If IsNothing(SearchCriteria.Text) = False And Trim(SearchCriteria.Text) <> "" Then
            Dim sSql As String = SearchCriteria.Text
            ' Adding " and 1=2" makes the clause false for every row, so the checked statement can
            ' never select anything.
            sSql = sSql & " and 1=2"
            Dim sModule As String = EAModule.SelectedItem.Text
            oComp = CreateObject("EasyAccess.biz")
            If Not IsPlainCriteria(SearchCriteria.Text) OrElse CBool(oComp.CheckCriteria(sModule, sSql, Session("LoginType"), Session("LoginID"), Session.SessionID)) = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Advanced Search Criteria is invalid. Please use Valid SQL Where Clause Syntax.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If

        Dim Rs As New ADODB.Recordset
        oComp = CreateObject("EasyAccess.biz")
        ' Looks for one row with exactly this text for this module, owned by the user or by
        ' "Global". Single quotes are doubled so that text such as O'Brien becomes O''Brien inside
        ' the SQL literal.
        Rs = oComp.EAGet("SearchCriteria", "CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') and  EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "' And Criteria = '" & Replace(SearchCriteria.Text, "'", "''") & "'", 1, "CriteriaID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' A match means the criteria is already saved. The component is released and the save
        ' stops before anything is written.
        If Rs.EOF = False Then
            Rs.Close()
            oComp = Nothing
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select a line item to delete") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            ' Writes a second alert straight into the response, apart from the ErrorMessage label.
            Response.Write("<script language=""vbscript"">MsgBox(""This Search Criteria has already been saved for this Module."")</script>")
            Exit Sub
        Else
            Rs.Close()
            oComp = Nothing
        End If

        'Insert into Database
        Dim sCriteria As String = Replace(SearchCriteria.Text, "'", "''")
        Dim oCriteria As Object
        ' sCriteria was quote-doubled on the line above, so that escaped text is what is passed to
        ' SaveSearchCriteria.
        oCriteria = CreateObject("EasyAccess.biz")
        ' Unchecked saves the criteria under the user's login ID, checked saves it under "Global".
        ' These are the same two owners that the lookups in this file filter on.
        If GlobalCriteria.Checked = False Then
            sMsgbox = oCriteria.SaveSearchCriteria(strLoginID, sCriteria, EAModule.SelectedItem.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        Else
            sMsgbox = oCriteria.SaveSearchCriteria("Global", sCriteria, EAModule.SelectedItem.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If
        oCriteria = Nothing

        'Refresh Values
        Rs = New ADODB.Recordset
        oComp = CreateObject("EasyAccess.biz")
        ' Reloads every criteria the user can see for the selected module, up to 999 rows, ordered
        ' by text.
        Rs = oComp.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        PreSavedCriteria.Items.Clear()
        ' The blank first item keeps "nothing selected" as the default.
        ' DeletePreSavedCriteria_Click and DeleteCriteriaYes_Click test for it.
        PreSavedCriteria.Items.Add(" ")
        If Rs.EOF = False Then Rs.MoveFirst()
        While Not Rs.EOF
            If IsDBNull(Rs.Fields("Criteria").Value) = False Then
                ' The item text is the criteria and the value is its CriteriaID.
                ' DeleteCriteriaYes_Click reads that value back, and rows with a null Criteria are
                ' skipped.
                PreSavedCriteria.Items.Add(New ListItem(Rs.Fields("Criteria").Value, Rs.Fields("CriteriaID").Value))
            End If
            Rs.MoveNext()
        End While
        Rs.Close()
        oComp = Nothing
        ' Puts the delete controls back in their idle state: the delete button is enabled and
        ' Yes/No are disabled.
        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = Application.Item(Session("Language") & " Delete Criteria")
        DeleteCriteriaYes.Enabled = False
        DeleteCriteriaNo.Enabled = False
ErrorArea:
        ' Quotes are doubled and CR/LF become spaces so the error text stays inside a single
        ' VBScript string literal.
        If Err.Number <> 0 Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub


    ''' <summary>
    ''' First step of a two-step delete. It only validates the selection and switches to a confirm
    ''' state. Nothing is deleted until DeleteCriteriaYes_Click runs.
    ''' </summary>
    Private Sub DeletePreSavedCriteria_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeletePreSavedCriteria.Click

        If Trim(EAModule.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select the EAModule the Search Criteria relates to.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Trim(PreSavedCriteria.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select the Search Criteria to Delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' The delete button turns into an "Are you sure?" prompt, and the Yes/No buttons become
        ' the only way forward.
        DeletePreSavedCriteria.Enabled = False
        DeletePreSavedCriteria.Text = Application.Item(Session("Language") & " Are you sure?")
        DeleteCriteriaYes.Enabled = True
        DeleteCriteriaNo.Enabled = True

    End Sub
    ''' <summary>
    ''' Confirms the delete. The selection is checked again because the list may have changed
    ''' between the two postbacks.
    ''' </summary>
    Private Sub DeleteCriteriaYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteCriteriaYes.Click

        If Session("Tracing") = "False" Then On Error GoTo ErrorArea
        Dim oComp, Rec2 As Object
        Dim Rs As New ADODB.Recordset
        Dim strUserName, sSql, sMsgbox As String
        Dim iCriteriaID As Long
        Dim strLoginID As String = Session("LoginID")

        'Get Values
        If IsNothing(PreSavedCriteria.SelectedItem) = True OrElse Trim(PreSavedCriteria.SelectedItem.Text) = "" Then
            ' With no usable selection, the buttons are reset to idle rather than an error being
            ' shown.
            DeletePreSavedCriteria.Enabled = True
            DeletePreSavedCriteria.Text = Application.Item(Session("Language") & " Delete Criteria")
            DeleteCriteriaNo.Enabled = False
            DeleteCriteriaYes.Enabled = False
            Exit Sub
        Else
            ' The item value holds the CriteriaID set when the list was filled, converted here to
            ' Long.
            iCriteriaID = PreSavedCriteria.SelectedItem.Value
        End If

        'Delete Criteria
        oComp = CreateObject("EasyAccess.biz")
        ' The delete is limited to this CriteriaID, and also to rows owned by the user or "Global"
        ' in the selected module.
        sMsgbox = oComp.EADelete("SearchCriteria", "CriteriaID = " & CStr(iCriteriaID) & " And (AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
        oComp = Nothing

        'Refresh Values
        Rs = New ADODB.Recordset
        oComp = CreateObject("EasyAccess.biz")
        Rs = oComp.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        PreSavedCriteria.Items.Clear()
        PreSavedCriteria.Items.Add(" ")
        ' Refills the list the same way SaveCriteria_Click does, so the deleted entry disappears
        ' and the blank first item returns.
        If Rs.EOF = False Then Rs.MoveFirst()
        While Not Rs.EOF
            If IsDBNull(Rs.Fields("Criteria").Value) = False Then
                PreSavedCriteria.Items.Add(New ListItem(Rs.Fields("Criteria").Value, Rs.Fields("CriteriaID").Value))
            End If
            Rs.MoveNext()
        End While
        Rs.Close()
        oComp = Nothing
        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = Application.Item(Session("Language") & " Delete Criteria")
        DeleteCriteriaYes.Enabled = False
        DeleteCriteriaNo.Enabled = False
' Unlike SaveCriteria_Click, this handler shows no message, so a failure just skips the remaining
' steps.
ErrorArea:
    End Sub

    ''' <summary>
    ''' Cancels the confirm state without deleting anything and restores the idle buttons.
    ''' </summary>
    Private Sub DeleteCriteriaNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteCriteriaNo.Click

        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = Application.Item(Session("Language") & " Delete Criteria")
        DeleteCriteriaYes.Enabled = False
        DeleteCriteriaNo.Enabled = False

    End Sub


End Class
