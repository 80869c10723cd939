Imports System.Data.SqlClient
Imports ADODB

Partial Class AssetAssociations
    Inherits System.Web.UI.Page

    '-- Literal - Error Messages --

    Private Sub DeleteAssociation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAssociation.Click
        ' First step of a two-step delete: an association must be selected and the user must hold
        ' Delete permission on the Asset module. The button then turns into an "Are you sure?"
        ' prompt and Yes and No are enabled; Yes_Click does the delete and No_Click cancels.
        If IsNothing(Session("RecordLockAssetAssociationID")) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select an Association to Delete.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' When the permission call fails with tracing off, CheckPermissions returns False, so an
        ' error denies the delete.
        If Not CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Delete", "Asset") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to delete an Asset Association.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        DeleteAssociation.Text = Application.Item(Session("Language") & " Are you sure?")
        DeleteAssociation.Enabled = False
        No.Enabled = True
        Yes.Enabled = True
    End Sub

    ''' <summary>
    ''' Cancels the confirmation by restoring the button and disabling Yes and No; the selected
    ''' association stays in session.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        DeleteAssociation.Text = Application.Item(Session("Language") & " Delete Association")
        DeleteAssociation.Enabled = True
        No.Enabled = False
        Yes.Enabled = False
    End Sub

    ''' <summary>
    ''' Asks the business object whether the agent holds the given permission on the module. LDAP
    ''' logins replace the agent ID with the login type itself, so all LDAP agents share one
    ''' permission set, as do all LDAP contacts.
    ''' </summary>
    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then
            On Error GoTo PROC_ERR
        End If
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If
        Dim obj
        obj = CreateObject("EasyAccess.biz")
        ' If the call or the CBool conversion fails with tracing off, control resumes at PROC_EXIT
        ' and the function keeps its default result of False.
        CheckPermissions = CBool(obj.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID))
' Reached on both success and error, so the object reference is released either way.
PROC_EXIT:
        obj = Nothing
        Exit Function
PROC_ERR:
        Resume PROC_EXIT
    End Function

    ''' <summary>
    ''' Deletes the association whose ID is in RecordLockAssetAssociationID, then resets the session
    ''' keys, form and buttons and reloads the page.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        If Session("Tracing") = "False" Then
            On Error GoTo PROC_ERR
        End If
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim RS As New ADODB.Recordset
        Dim SQL As String
        Dim obj
        ' The stored ID is placed unquoted as a number in the delete filter.
        SQL = "AssociationID = " & Session("RecordLockAssetAssociationID")
        obj = CreateObject("EasyAccess.biz")
        SQL = obj.EADelete("Association", SQL, Session("LoginType"), Session("LoginID"), Session.SessionID)
        obj = Nothing
' With tracing off, an error in the delete also resumes here, so the page resets and reloads
' whether or not the row was removed, and no message is shown.
PROC_EXIT:
        Session.Remove("HighlightedAssetAssociationID")
        Session.Remove("RecordLockAssetAssociationID")
        Session.Remove("AssetHighlightedModuleAssociationID")
        Session.Remove("AssetAssociationSearchCriteria")
        Session.Remove("AssetAssociationsPageIndex")
        Session.Remove("AssetAssociationOrder")
        AssociationDBID.Text = ""
        DeleteAssociation.Text = Application.Item(Session("Language") & " Delete Association")
        DeleteAssociation.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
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
        ' Drops the saved form entries so RestoreDirtyData cannot bring back the deleted
        ' association's values.
        ClearDirtyData()
        ' False: no ThreadAbortException, which the handler below would resume into this redirect again.
        Response.Redirect("AssetAssociations.aspx", False)
        Exit Sub
PROC_ERR:
        Resume PROC_EXIT
    End Sub

    ''' <summary>
    ''' Resets selection, paging, sort and search state and every form field without deleting
    ''' anything, then reloads the page with its second grid on page 0.
    ''' </summary>
    Private Sub ClearAssociation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAssociation.Click
        Session.Remove("HighlightedAssetAssociationID")
        Session.Remove("RecordLockAssetAssociationID")
        Session.Remove("AssetHighlightedModuleAssociationID")
        Session.Remove("AssetAssociationsPageIndex")
        Session.Remove("AssetAssociationsDatagrid2PageIndex")
        Session.Remove("AssetAssociationOrder")
        Session.Remove("AssetAssociationSearchCriteria")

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
        DeleteAssociation.Text = Application.Item(Session("Language") & " Delete Association")
        DeleteAssociation.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
        ClearDirtyData()
        Session.Remove("AssetAssociationsDatagrid2PageIndex")
        ' The second grid's page index is set back to the first page, stored as the string "0"
        ' rather than a number.
        Session.Add("AssetAssociationsDatagrid2PageIndex", "0")
        Response.Redirect("AssetAssociations.aspx")
    End Sub


    ''' <summary>
    ''' Rebuilds the saved-criteria list for the chosen module from rows owned by the user or marked
    ''' Global, sorted by name, then clears the previous search and hides its results.
    ''' </summary>
    Private Sub EAModule_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EAModule.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo PROC_ERR
        End If
        Dim rs As New ADODB.Recordset
        Dim obj
        If Not Trim(EAModule.SelectedItem.Text) = "" Then
            obj = CreateObject("EasyAccess.biz")
            rs = obj.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(CStr(Session("LoginID")), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            obj = Nothing
            PreSavedCriteria.Items.Clear()
            ' A blank first entry stands for no saved criterion, and selecting index 0 below picks
            ' it.
            PreSavedCriteria.Items.Add(" ")
            If Not rs.EOF Then rs.MoveFirst()
            While Not rs.EOF
                If Not IsDBNull(rs.Fields("Criteria").Value) Then
                    PreSavedCriteria.Items.Add(New Web.UI.WebControls.ListItem(CStr(rs.Fields("Criteria").Value), CStr(rs.Fields("CriteriaID").Value)))
                End If
                rs.MoveNext()
            End While
            rs.Close()
        End If
' Runs after success or error. It records the chosen module in AssetAssociationSearchEAModule and
' clears the search text, the results grid and its labels, since they belonged to the previous
' module.
PROC_EXIT:
        Session.Remove("AssetAssociationSearchCriteria")
        Session.Remove("HighlightedAssetAssociationID")
        Session.Remove("AssetHighlightedModuleAssociationID")
        Session.Remove("AssetAssociationSearchEAModule")
        Session.Add("AssetAssociationSearchEAModule", CStr(EAModule.SelectedItem.Text))
        PreSavedCriteria.SelectedIndex = 0
        SearchCriteria.Text = ""
        Datagrid2.Visible = False
        PageLabel2.Text = ""
        NumFoundLabel2.Text = ""
        obj = Nothing
        Exit Sub
PROC_ERR:
        Resume PROC_EXIT
    End Sub

End Class
