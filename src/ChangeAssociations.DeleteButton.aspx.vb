' Runs the Change Associations page's two-step delete plus its clear and module-selection
' handlers, with session keys as the shared state. DeleteAssociation_Click requires a locked
' association ID in session and a passing CheckPermissions result, then turns the delete button
' into an "Are you sure?" prompt and enables Yes and No. No restores the button, while Yes deletes
' through the business object, drops every association session key, blanks the form and reloads
' the page. ClearAssociation_Click does the same reset without deleting, and
' EAModule_SelectedIndexChanged reloads the saved-criteria list for the chosen module.
Imports System.Data.OleDb
Imports System.data
Imports ADODB


Partial Class ChangeAssociations
    Inherits System.Web.UI.Page

    Private Sub DeleteAssociation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAssociation.Click

        ' Yes has nothing to delete unless a record has been locked into this session key
        ' elsewhere on the page.
        If IsNothing(Session("RecordLockChangeAssociationID")) Then
            ' Message text comes from Application state, keyed by the session language followed by
            ' the English phrase, and is shown through a client-side MsgBox script.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please select an Association to Delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Single quotes in the login ID are doubled before the permission check.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Change") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You do not have permission to delete a Change Association.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Only this step enables Yes and No, so confirmation always follows the selection and
        ' permission checks above.
        DeleteAssociation.Text = Application(Session("Language") & " Are you sure?")
        DeleteAssociation.Enabled = False
        No.Enabled = True
        Yes.Enabled = True

    End Sub

    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click

        If Session("Tracing") = "False" Then
            ' Error trapping is on only when tracing is the string "False"; otherwise errors
            ' propagate, and the ErrorHandler label is reached on normal flow too and simply
            ' exits.
            On Error GoTo ErrorHandler
        End If

        DeleteAssociation.Text = Application(Session("Language") & " Delete Association")
        DeleteAssociation.Enabled = True
        No.Enabled = False
        Yes.Enabled = False

ErrorHandler: Exit Sub

    End Sub

    ''' <summary>
    ''' Asks the business object whether the agent may perform PermissionType in EAModule; if a
    ''' trapped error occurs before the assignment, the function returns its default of False.
    ''' </summary>
    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' LDAP sessions are checked under a fixed role name instead of the individual login ID.
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        Dim EA As Object
        EA = CreateObject("EasyAccess.biz")
        CheckPermissions = EA.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        EA = Nothing
ErrorHandler: Exit Function

    End Function

    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' A missing LoggedIn key is treated as a timed-out session and sends the user to the login
        ' page.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim AssociationRS As New Recordset

        ' The ID is placed into the filter unquoted, as a numeric comparison, for example
        ' "AssociationID = 42".
        Dim AssociationSearchCriteria As String = "AssociationID = " & Session("RecordLockChangeAssociationID")

        Dim EA As Object
        EA = CreateObject("EasyAccess.biz")

        ' The returned value in Rtn is not examined, so the reset below runs whatever the delete
        ' reports.
        Dim Rtn As String = EA.EADelete("Association", AssociationSearchCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)

        EA = Nothing

        ' Removing these keys releases the selection, highlight, paging, sort and search state, so
        ' the reloaded page starts with no association chosen.
        Session.Remove("HighlightedChangeAssociationID")
        Session.Remove("RecordLockChangeAssociationID")
        Session.Remove("ChangeHighlightedModuleAssociationID")
        Session.Remove("ChangeAssociationSearchCriteria")
        Session.Remove("ChangeAssociationsPageIndex")
        Session.Remove("ChangeAssociationOrder")
        AssociationDBID.Text = ""
        DeleteAssociation.Text = Application(Session("Language") & " Delete Association")
        DeleteAssociation.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
        ' The first saved-criteria entry is selected and blanked rather than the list being
        ' cleared.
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


        ' The redirect rebuilds the page from the now-empty session state.
        Response.Redirect("ChangeAssociations.aspx")

ErrorHandler: Exit Sub

    End Sub

    Private Sub ClearAssociation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAssociation.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Session.Remove("HighlightedChangeAssociationID")
        Session.Remove("RecordLockChangeAssociationID")
        Session.Remove("ChangeHighlightedModuleAssociationID")
        Session.Remove("ChangeAssociationsPageIndex")
        Session.Remove("ChangeAssociationsDatagrid2PageIndex")
        Session.Remove("ChangeAssociationOrder")
        Session.Remove("ChangeAssociationSearchCriteria")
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
        DeleteAssociation.Text = Application(Session("Language") & " Delete Association")
        DeleteAssociation.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
        ClearDirtyData()
        Session.Remove("ChangeAssociationsDatagrid2PageIndex")
        ' The second grid's page index is reset to "0" so it reopens on its first page.
        Session.Add("ChangeAssociationsDatagrid2PageIndex", "0")
        Response.Redirect("ChangeAssociations.aspx")

ErrorHandler: Exit Sub

    End Sub

    Private Sub EAModule_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EAModule.SelectedIndexChanged

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim CriteriaRS As New Recordset
        If Trim(EAModule.SelectedItem.Text) <> "" Then
            Dim EA As Object
            EA = CreateObject("EasyAccess.biz")
            ' Fetches up to 999 saved criteria, either global or owned by this login, for the
            ' selected module, sorted by name.
            CriteriaRS = EA.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            PreSavedCriteria.Items.Clear()
            PreSavedCriteria.Items.Add(" ")
            If CriteriaRS.EOF = False Then CriteriaRS.MoveFirst()
            Do While CriteriaRS.EOF = False
                ' Rows with a null Criteria are skipped, so the list holds only named criteria.
                If IsDBNull(CriteriaRS.Fields("Criteria").Value) = False Then
                    Dim Item As New System.Web.UI.WebControls.ListItem(CriteriaRS.Fields("Criteria").Value, CriteriaRS.Fields("CriteriaID").Value)
                    PreSavedCriteria.Items.Add(Item)
                End If
                CriteriaRS.MoveNext()
            Loop
            CriteriaRS.Close()
            EA = Nothing
        End If

        Session.Remove("ChangeAssociationSearchCriteria")
        Session.Remove("HighlightedChangeAssociationID")
        Session.Remove("ChangeHighlightedModuleAssociationID")
        Session.Remove("ChangeAssociationSearchEAModule")
        ' The module is stored even when its text is blank, and the old search and highlights are
        ' dropped.
        Session.Add("ChangeAssociationSearchEAModule", EAModule.SelectedItem.Text)
        PreSavedCriteria.SelectedIndex = 0
        SearchCriteria.Text = ""
        ' The second grid and its labels are hidden until a new search is run for the module.
        Datagrid2.Visible = False
        PageLabel2.Text = ""
        NumFoundLabel2.Text = ""

ErrorHandler: Exit Sub

    End Sub

End Class
