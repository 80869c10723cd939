' Runs the delete, clear and module-selection actions of the task association page, with every
' database call going through a business object created by `CreateObject`. Deleting takes two
' clicks: `DeleteAssociation_Click` checks the selection and permission, then enables Yes and No.
' `Yes_Click` checks both again and deletes, and `No_Click` puts the button back. The selected
' record is shared through `Session("RecordLockTaskAssociationID")`, and paging, ordering and
' search state live in other Session keys that delete and clear remove before reloading the page.
Imports ADODB
Imports System.Web.Mail
Imports System.text
Imports System.Security.Cryptography
Imports System.Web.UI.WebControls

Partial Public Class TaskAssociations
    Inherits System.Web.UI.Page

    Private Sub DeleteAssociation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAssociation.Click
        ' Only when `Tracing` is "False" do runtime errors jump to the handler and quietly end the
        ' sub; with any other value they propagate.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        If IsNothing(Session("RecordLockTaskAssociationID")) Then
            ' The message text comes from `Application` under the language prefix plus the English
            ' text, e.g. "X Please select..." when Language is "X". It is sent as a client-side
            ' VBScript `MsgBox` through the `ErrorMessage` label.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select an Association to Delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</" & "script>"
            Exit Sub
        End If
        ' Doubling apostrophes turns O'Neil into O''Neil before the login ID reaches the
        ' permission query.
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Change") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to delete a Task Association.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</" & "script>"
            Exit Sub
        End If
        ' Nothing is deleted here; disabling this button and enabling Yes and No forces a second,
        ' confirming click.
        DeleteAssociation.Text = Application.Item(Session("Language") & " Are you sure?")
        DeleteAssociation.Enabled = False
        No.Enabled = True
        Yes.Enabled = True
ErrorHandler:
        Exit Sub
    End Sub

    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        DeleteAssociation.Text = Application.Item(Session("Language") & " Delete Association")
        DeleteAssociation.Enabled = True
        No.Enabled = False
        Yes.Enabled = False
ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' If the business call fails while the error handler is active, nothing is assigned, so the
    ''' function returns False and the action is refused.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' For LDAP logins, permissions are checked against a shared identity named after the login
        ' type, not against the individual's ID.
        If Session("LoginType") = "LDAP-Agent" Then AgentID = "LDAP-Agent"
        If Session("LoginType") = "LDAP-Contact" Then AgentID = "LDAP-Contact"
        Dim objBiz = CreateObject("EasyAccess.biz")
        CheckPermissions = objBiz.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objBiz = Nothing

ErrorHandler:
    End Function

    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' Sessions without `LoggedIn` are sent to the login page, flagged as a timeout.
        If Session.Item("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        ' Selection and permission are checked again because Yes is a separate postback from the
        ' first click.
        If IsNothing(Session("RecordLockTaskAssociationID")) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select an Association to Delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</" & "script>"
            Exit Sub
        End If
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Change") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to delete a Task Association.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</" & "script>"
            Exit Sub
        End If
        Dim oRs As New ADODB.Recordset, strReturn, SearchCriteria As String
        ' The locked ID is inserted as-is, e.g. 42 gives "AssociationID = 42".
        SearchCriteria = "AssociationID = " & Session("RecordLockTaskAssociationID")
        Dim objBiz = CreateObject("EasyAccess.biz")
        strReturn = objBiz.EADelete("Association", SearchCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objBiz = Nothing
        ' Removing the selection, search, page and sort keys makes the reloaded page open with no
        ' record chosen and an unfiltered first page.
        Session.Remove("HighlightedTaskAssociationID")
        Session.Remove("RecordLockTaskAssociationID")
        Session.Remove("TaskHighlightedModuleAssociationID")
        Session.Remove("TaskAssociationSearchCriteria")
        Session.Remove("TaskAssociationsPageIndex")
        Session.Remove("TaskAssociationOrder")
        AssociationDBID.Text = ""
        DeleteAssociation.Text = Application.Item(Session("Language") & " Delete Association")
        DeleteAssociation.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
        ' The first criteria entry is blanked rather than removed, so the list keeps its items
        ' while showing nothing selected.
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
        ' Redirecting reloads the page as a fresh request, so the form is rebuilt from the cleared
        ' Session state.
        Response.Redirect("TaskAssociations.aspx")
ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Without an `On Error` statement, errors here always propagate whatever the tracing setting.
    ''' </summary>
    Private Sub ClearAssociation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAssociation.Click
        Session.Remove("HighlightedTaskAssociationID")
        Session.Remove("RecordLockTaskAssociationID")
        Session.Remove("TaskHighlightedModuleAssociationID")
        Session.Remove("TaskAssociationsPageIndex")
        Session.Remove("TaskAssociationsDatagrid2PageIndex")
        Session.Remove("TaskAssociationOrder")
        Session.Remove("TaskAssociationSearchCriteria")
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
        ' The second grid's page index is reset to "0", not left absent, so that grid starts on
        ' its first page.
        Session.Remove("TaskAssociationsDatagrid2PageIndex")
        Session.Add("TaskAssociationsDatagrid2PageIndex", "0")
        Response.Redirect("TaskAssociations.aspx")
    End Sub

    Private Sub EAModule_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EAModule.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim oRs As New ADODB.Recordset, objBiz
        ' A module with blank text loads no criteria, but the Session and grid resets below still
        ' run.
        If Trim(EAModule.SelectedItem.Text) <> "" Then
            objBiz = CreateObject("EasyAccess.biz")
            ' Loads at most 999 saved criteria, either global or owned by the current login, for
            ' the chosen module, sorted by name.
            oRs = objBiz.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            PreSavedCriteria.Items.Clear()
            ' A single-space first entry lets index 0 mean no saved criteria is chosen.
            PreSavedCriteria.Items.Add(" ")
            If Not oRs.EOF Then oRs.MoveFirst()
            While Not oRs.EOF
                ' Rows with a null Criteria are skipped; each remaining item shows the name and
                ' carries CriteriaID as its value.
                If Not IsDBNull(oRs.Fields("Criteria").Value) Then PreSavedCriteria.Items.Add(New ListItem(oRs.Fields("Criteria").Value, oRs.Fields("CriteriaID").Value))
                oRs.MoveNext()
            End While
            oRs.Close()
            objBiz = Nothing
        End If
        Session.Remove("TaskAssociationSearchCriteria")
        Session.Remove("HighlightedTaskAssociationID")
        Session.Remove("TaskHighlightedModuleAssociationID")
        Session.Remove("TaskAssociationSearchEAModule")
        ' The chosen module's text is saved for later searches, and the results grid is hidden
        ' until a new search runs.
        Session.Add("TaskAssociationSearchEAModule", EAModule.SelectedItem.Text)
        If PreSavedCriteria.Items.Count > 0 Then PreSavedCriteria.SelectedIndex = 0
        SearchCriteria.Text = ""
        Datagrid2.Visible = False
        PageLabel2.Text = ""
        NumFoundLabel2.Text = ""
ErrorHandler:
        Exit Sub
    End Sub

End Class
