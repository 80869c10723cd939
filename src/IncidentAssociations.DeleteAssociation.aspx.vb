Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class IncidentAssociations
    Inherits System.Web.UI.Page



#Region "Delete Incident Associations"

    ''' <summary>
    ''' Only prepares the delete: once the checks pass, it relabels the button as a confirmation
    ''' prompt and leaves the decision to Yes_Click or No_Click. An association counts as selected
    ''' when the record-lock session key is set, the same key Page_Load uses to load the row into
    ''' the form.
    ''' </summary>
    Private Sub DeleteAssociation_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteAssociation.Click
        'Verify that a update has been selected before allowing a delete 
        If IsNothing(Session("RecordLockIncidentAssociationID")) = True Then
            ' The text is looked up in Application under the language name plus the English
            ' sentence, for example "English Please select an Association to Delete.", and emitted
            ' as a VBScript MsgBox block in the ErrorMessage label, titled with the session's
            ' MsgBoxTitle.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select an Association to Delete.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        Else
            ' Single quotes in the login ID are doubled, the same escaping this class uses for SQL
            ' literals, before asking for Delete permission on the Incident module.
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Incident") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to delete an Incident Association.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Else
                DeleteAssociation.Text = Application(Session("Language") & " Are you sure?")
                'Disable the Delete Association button until the No or Yes button have been selected
                DeleteAssociation.Enabled = False
                ' Delete is off while Yes and No are on; No_Click and Yes_Click swap the three
                ' buttons back.
                No.Enabled = True
                Yes.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Cancels the confirmation step by restoring the button caption and button states; the session
    ''' and the record are left as they were.
    ''' </summary>
    Private Sub No_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles No.Click
        DeleteAssociation.Text = Application(Session("Language") & " Delete Association")
        'Enable the Delete Association button
        DeleteAssociation.Enabled = True
        No.Enabled = False
        Yes.Enabled = False
    End Sub

    ''' <summary>
    ''' Returns the business object's answer for this agent, action and module. When tracing is
    ''' "False" any error jumps to NextStep and the function returns its default False, so a failed
    ''' check denies the action.
    ''' </summary>
    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then On Error GoTo NextStep

        ' For LDAP logins the agent ID sent is the login type itself, "LDAP-Agent" or
        ' "LDAP-Contact"; the real login ID still goes as a separate argument.
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If

        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        ' Late-bound object created by ProgID; the reference is dropped right after the call.
        Dim Biz As Object = CreateObject("BizClass.NET")
        CheckPermissions = Biz.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        Biz = Nothing
NextStep:
    End Function

    Private Sub Yes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Yes.Click
        ' Deletes the selected association, resets selection, search and form state, and reloads
        ' the page. With tracing "False", errors jump to NextStep and are shown in a MsgBox.
        If Session("Tracing") = "False" Then On Error GoTo NextStep

        ' An expired session is sent to the login page before anything is deleted.
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")
        'Delete record set
        Dim WhereCriteria As String
        Dim AssociationID As String
        ' Builds the WHERE fragment from the locked ID; for ID 42 it reads "AssociationID = 42".
        AssociationID = "AssociationID = " & Session("RecordLockIncidentAssociationID")
        Dim Biz As Object = CreateObject("BizClass.NET")
        WhereCriteria = Biz.EADelete("Association", AssociationID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        Biz = Nothing

        ' Removing these keys drops the highlight, record lock, search, paging and display order,
        ' so the reloaded page comes up with no association selected and not in modify mode.
        Session.Remove("HighlightedIncidentAssociationID")
        Session.Remove("RecordLockIncidentAssociationID")
        Session.Remove("IncidentHighlightedModuleAssociationID")
        Session.Remove("IncidentAssociationSearchCriteria")
        Session.Remove("IncidentAssociationsPageIndex")
        Session.Remove("IncidentAssociationOrder")
        'Clean up text boxes
        AssociationDBID.Text = ""

        'Change Labels back to Delete Association
        DeleteAssociation.Text = Application(Session("Language") & " Delete Association")

        'Enable Delete Association button
        DeleteAssociation.Enabled = True
        Yes.Enabled = False
        No.Enabled = False

        'Reset Pre-Saved Criteria
        If PreSavedCriteria.Items.Count > 0 Then
            ' Index 0 is the blank entry added when the list is filled; its text and value are
            ' then set to empty, so " " becomes "".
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
        ' Drops the values saved by SaveDirtyData, so RestoreDirtyData on the redirected,
        ' non-postback load cannot refill the fields just cleared.
        ClearDirtyData()
        Session.Remove("IncidentAssociationsDatagrid2PageIndex")
        ' Stored as "0" rather than only removed, so the next postback puts the second grid back
        ' on its first page.
        Session.Add("IncidentAssociationsDatagrid2PageIndex", "0")
        ' Response.Redirect ends the request by throwing ThreadAbortException, which also reaches
        ' NextStep; the check below keeps that from being reported.
        Response.Redirect("IncidentAssociations.aspx")
NextStep:
        ' The error text is fitted into a VBScript string: quotes are doubled and CR and LF become
        ' spaces, so He said "no" becomes He said ""no"" on one line.
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    ''' <summary>
    ''' Same reset as after a delete, but nothing is deleted and PrimaryDescription is cleared as
    ''' well; errors here are not trapped.
    ''' </summary>
    Private Sub ClearAssociation_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClearAssociation.Click
        Session.Remove("HighlightedIncidentAssociationID")
        Session.Remove("RecordLockIncidentAssociationID")
        Session.Remove("IncidentHighlightedModuleAssociationID")
        Session.Remove("IncidentAssociationsPageIndex")
        Session.Remove("IncidentAssociationsDatagrid2PageIndex")
        Session.Remove("IncidentAssociationOrder")
        Session.Remove("IncidentAssociationSearchCriteria")

        'Clear Dropdowns
        'Reset Pre-Saved Criteria
        If PreSavedCriteria.Items.Count > 0 Then
            PreSavedCriteria.SelectedIndex = 0
            PreSavedCriteria.SelectedItem.Text = ""
            PreSavedCriteria.SelectedItem.Value = ""
        End If

        AssociationType.SelectedIndex = 0
        Status.SelectedIndex = 0

        'Clear text
        AssociationDBID.Text = ""
        AssociatedID.Text = ""
        Description.Text = ""
        AssociatedEAModule.SelectedIndex = 0
        EAModuleID.Text = ""
        PrimaryDescription.Text = ""
        AssociatedDescription.Text = ""

        'Change Labels back to Delete Association
        DeleteAssociation.Text = Application(Session("Language") & " Delete Association")

        'Enable Delete Association button
        DeleteAssociation.Enabled = True

        'Disable the Yes and No buttons
        Yes.Enabled = False
        No.Enabled = False
        Session.Remove("IncidentAssociationsDatagrid2PageIndex")
        Session.Add("IncidentAssociationsDatagrid2PageIndex", "0")
        ClearDirtyData()
        Response.Redirect("IncidentAssociations.aspx")
    End Sub

    ''' <summary>
    ''' Rebuilds the pre-saved criteria list for the chosen module and clears the current search and
    ''' its results.
    ''' </summary>
    Private Sub EAModule_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles EAModule.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo NewStep
        ' The blank entry trims to "", so choosing it skips the query and leaves the list as it
        ' was; the search state below is cleared either way.
        If Trim(EAModule.SelectedItem.Text) <> "" Then
            Dim Biz As Object = CreateObject("BizClass.NET")
            ' Loads global criteria plus the user's own for this module, at most 999, sorted by
            ' name. Quotes are doubled in both literals, so a login of x'y is matched as 'x''y'.
            Dim PreSavedCriteriaDS As DataSet = Biz.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Dim row As DataRow
            PreSavedCriteria.Items.Clear()
            'fill the dropdown with data
            PreSavedCriteria.Items.Add(" ")
            Dim rowCollectionObject As System.Collections.IEnumerator = PreSavedCriteriaDS.Tables(0).Rows.GetEnumerator
            While rowCollectionObject.MoveNext
                row = CType(rowCollectionObject.Current, DataRow)
                ' Rows with a null Criteria are skipped; each item's text is the criteria and its
                ' value the ID.
                If IsDBNull(row("Criteria")) = False Then PreSavedCriteria.Items.Add(New ListItem(row("Criteria").ToString, row("CriteriaID").ToString))
            End While
            ' The enumerator is disposed only when it implements IDisposable.
            Dim disposableEnumerator As IDisposable = TryCast(rowCollectionObject, IDisposable)
            If Not disposableEnumerator Is Nothing Then
                disposableEnumerator.Dispose()
            End If
            PreSavedCriteriaDS.Dispose()
            Biz = Nothing
        End If
        'Clear all search information on Associations
        Session.Remove("IncidentAssociationSearchCriteria")
        Session.Remove("HighlightedIncidentAssociationID")
        Session.Remove("IncidentHighlightedModuleAssociationID")
        Session.Remove("IncidentAssociationSearchEAModule")
        ' Remove then Add replaces any earlier module name kept for the search.
        Session.Add("IncidentAssociationSearchEAModule", EAModule.SelectedItem.Text)
        PreSavedCriteria.SelectedIndex = 0
        SearchCriteria.Text = ""
        ' Hides the second grid and empties its paging and count labels until a new search is run.
        Datagrid2.Visible = False
        PageLabel2.Text = ""
        NumFoundLabel2.Text = ""
NewStep:
    End Sub
#End Region

End Class
