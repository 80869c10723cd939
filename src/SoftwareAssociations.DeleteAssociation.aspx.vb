' Handles the delete, clear and module-change events of the software associations page. Deletion
' takes two clicks. DeleteAssociation_Click checks that a record is locked in the session and that
' the login may delete, then shows a confirmation state. No_Click cancels that state. Yes_Click
' deletes through the business component, clears the session keys that remember selection, search,
' paging and order, resets the form and reloads the page. ClearAssociation_Click does the same
' reset without deleting, and EAModule_SelectedIndexChanged reloads the saved-search list for the
' chosen module.
Imports ADODB
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Math
Partial Class SoftwareAssociations
    Inherits System.Web.UI.Page

    Private Sub DeleteAssociation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAssociation.Click
        If IsNothing(Session("RecordLockSoftwareAssociationID")) Then
            ' Text is looked up in Application under the session language, a space and the English
            ' phrase, then wrapped in a VBScript MsgBox block placed in ErrorMessage.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & Chr(32) & "Please select an Association to Delete.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        Else
            ' Single quotes in the login ID are doubled before the permission lookup.
            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Asset") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & Chr(32) & "You do not have permission to delete a Software Association.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            Else
                ' Confirmation state: the delete button is disabled so the user can only go on
                ' through Yes or No.
                DeleteAssociation.Text = Application(Session("Language") & Chr(32) & "Are you sure?")
                DeleteAssociation.Enabled = False
                No.Enabled = True
                Yes.Enabled = True
            End If


        End If

    End Sub

    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        DeleteAssociation.Text = Application(Session("Language") & Chr(32) & "Delete Association")
        DeleteAssociation.Enabled = True
        No.Enabled = False
        Yes.Enabled = False
    End Sub
    ''' <summary>
    ''' Asks the business component whether the agent has the given permission on the module. An
    ''' LDAP login's agent ID is replaced by its login type, so those logins are checked as a group.
    ''' After a trapped error the function returns its default of False.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        Dim Biz As Object
        ' Errors are trapped only when Tracing is exactly "False". With any other value they reach
        ' the caller.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Session("LoginType") = "LDAP-Agent" Then AgentID = "LDAP-Agent"
        If Session("LoginType") = "LDAP-Contact" Then AgentID = "LDAP-Contact"
        Biz = CreateObject("EasyAccess.biz")
        CheckPermissions = Biz.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
' This label is also reached on success. It only releases the component, so the result already
' assigned is kept.
ErrorHandler:
        Biz = Nothing
        Exit Function

    End Function

    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        Dim AssociationId As String
        Dim WhereClause As String
        Dim bizObject As Object
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' A missing LoggedIn key is treated as an expired session.
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")
        Dim RSS As New ADODB.Recordset
        ' The locked ID is appended unquoted, so 42 gives "AssociationID = 42".
        WhereClause = "AssociationID = " & Session("RecordLockSoftwareAssociationID")
        bizObject = CreateObject("EasyAccess.biz")
        AssociationId = bizObject.EADelete("Association", WhereClause, Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' Clearing these keys makes the reloaded page start with no highlight, lock, search,
        ' paging or order.
        Session.Remove("HighlightedSoftwareAssociationID")
        Session.Remove("RecordLockSoftwareAssociationID")
        Session.Remove("SoftwareHighlightedModuleAssociationID")
        Session.Remove("SoftwareAssociationSearchCriteria")
        Session.Remove("SoftwareAssociationsPageIndex")
        Session.Remove("SoftwareAssociationOrder")
        AssociationDBID.Text = ""
        DeleteAssociation.Text = Application(Session("Language") & Chr(32) & "Delete Association")
        DeleteAssociation.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
        ' The guard avoids setting SelectedIndex on an empty list. The first item's text and value
        ' are then blanked.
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
        Call ClearDirtyData()
        ' Response.Redirect ends the response by raising ThreadAbortException. When errors are
        ' trapped, that jumps to ErrorHandler.
        Response.Redirect ("SoftwareAssociations.aspx")
ErrorHandler:
        ' The abort from the redirect is filtered out. Other errors have quotes doubled and line
        ' breaks replaced with spaces so the text fits inside the VBScript string literal.
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Err.Description, """", """"""), vbCrLf, " ") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        bizObject = Nothing

        Exit Sub
    End Sub

    Private Sub ClearAssociation_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClearAssociation.Click

        Session.Remove("HighlightedSoftwareAssociationID")
        Session.Remove("RecordLockSoftwareAssociationID")
        Session.Remove("SoftwareHighlightedModuleAssociationID")
        Session.Remove("SoftwareAssociationsPageIndex")
        Session.Remove("SoftwareAssociationsDatagrid2PageIndex")
        Session.Remove("SoftwareAssociationOrder")
        Session.Remove("SoftwareAssociationSearchCriteria")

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
        AssociatedDescription.Text = ""
        PrimaryDescription.Text = ""
        DeleteAssociation.Text = Application(Session("Language") & Chr(32) & "Delete Association")
        DeleteAssociation.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
        Call ClearDirtyData()
        ' The second grid's page index is stored as "0", not just removed, so the reloaded page
        ' starts it on its first page.
        Session.Remove("SoftwareAssociationsDatagrid2PageIndex")
        Session.Add("SoftwareAssociationsDatagrid2PageIndex", "0")
        Response.Redirect ("SoftwareAssociations.aspx")
    End Sub

    Private Sub EAModule_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EAModule.SelectedIndexChanged
        Dim Biz As Object
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim RSPreSavedCriteria As New Recordset

        ' When the blank item is chosen, the saved-search list is left as it was.
        If Trim(EAModule.SelectedItem.Text) <> "" Then 'skip if the blank line item is selected
            'The Sql to get the preSaved Searches should be filtered on the LoginID and the selected EAModule
            Biz = CreateObject("EasyAccess.biz")
            ' Fetches up to 999 criteria, ordered by name, that belong to 'Global' or to the
            ' current login for this module. Quotes are doubled in both values.
            RSPreSavedCriteria = Biz.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            PreSavedCriteria.Items.Clear()
            PreSavedCriteria.Items.Add(" ")

            If Not RSPreSavedCriteria.EOF Then RSPreSavedCriteria.MoveFirst()
            While Not RSPreSavedCriteria.EOF
                ' Rows with a null Criteria are skipped; the item's value is the CriteriaID.
                If Not IsDBNull(RSPreSavedCriteria.Fields("Criteria").Value) Then
                    PreSavedCriteria.Items.Add(New ListItem(RSPreSavedCriteria.Fields("Criteria").Value, RSPreSavedCriteria.Fields("CriteriaID").Value))
                End If
                RSPreSavedCriteria.MoveNext()
            End While
            RSPreSavedCriteria.Close()
            Biz = Nothing
        End If
        Session.Remove("SoftwareAssociationSearchCriteria")
        Session.Remove("HighlightedSoftwareAssociationID")
        Session.Remove("SoftwareHighlightedModuleAssociationID")
        Session.Remove("SoftwareAssociationSearchEAModule")
        ' The module text is stored even when it is blank.
        Session.Add("SoftwareAssociationSearchEAModule", EAModule.SelectedItem.Text)
        PreSavedCriteria.SelectedIndex = 0
        SearchCriteria.Text = ""
        ' The results grid and its labels stay hidden until a new search runs.
        Datagrid2.Visible = False
        PageLabel2.Text = ""
        NumFoundLabel2.Text = ""
' Reached on success as well. A trapped error is dropped without a message.
ErrorHandler:

        Exit Sub

    End Sub
End Class
