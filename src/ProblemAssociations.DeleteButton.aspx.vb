#Region "Namespaces"
Option Strict Off

Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports ADODB
#End Region

Partial Public Class ProblemAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' First half of a two-step delete. It only continues when an association is recorded in the
    ''' RecordLockProblemAssociationID session key and the user has Delete permission on the
    ''' Incident module. It then turns this button into a disabled "Are you sure?" prompt and
    ''' enables Yes and No, which finish or cancel the delete.
    ''' </summary>
    Private Sub DeleteAssociation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAssociation.Click
        If IsNothing(Session("RecordLockProblemAssociationID")) Then
            ' Messages reach the user as a client-side VBScript MsgBox written into the
            ' ErrorMessage label. The text is read from Application state under a key made of the
            ' session language, a space and the English phrase.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select an Association to Delete.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' Single quotes in the login ID are doubled before the check, the same escaping used for
        ' SQL text elsewhere in this class.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Incident") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to delete a Problem Association.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        DeleteAssociation.Text = Application(Session("Language") & " Are you sure?")
        ' Disabling the Delete button while Yes and No are live keeps the user on the
        ' confirm-or-cancel path until one of them resets the buttons.
        DeleteAssociation.Enabled = False
        No.Enabled = True
        Yes.Enabled = True
    End Sub

    ''' <summary>
    ''' Cancels the confirmation by restoring the Delete button's label and state. Runtime errors
    ''' are trapped only when the Tracing session value is "False"; the ErrorHandler label falls
    ''' straight to End Sub, so a trapped error just ends the handler.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        DeleteAssociation.Text = Application(Session("Language") & " Delete Association")
        DeleteAssociation.Enabled = True
        No.Enabled = False
        Yes.Enabled = False
ExitHandler: Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' For LDAP logins the agent ID is replaced by the login type string, so the permission is
    ''' checked for that login type rather than for the individual login. The EasyAccess.biz COM
    ''' object is late-bound. Its answer is converted with CBool, so it must be something CBool
    ''' accepts.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, _
    ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Dim objCheckPermissions As Object
        If Session("LoginType") = "LDAP-Agent" Then AgentID = "LDAP-Agent"
        If Session("LoginType") = "LDAP-Contact" Then AgentID = "LDAP-Contact"
        objCheckPermissions = CreateObject("EasyAccess.biz")
        CheckPermissions = CBool(objCheckPermissions.CheckPermissions(AgentID, PermissionType _
        , EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID))
' A trapped error jumps past this line to ErrorHandler, so the function then returns its default
' value, False, and permission is treated as denied.
ExitHandler: objCheckPermissions = Nothing : Exit Function
ErrorHandler:
    End Function

    ''' <summary>
    ''' Second half of the delete, reached from the Yes button. It sends an expired session to the
    ''' login page and deletes the locked association through EasyAccess.biz. It then clears the
    ''' association's session state and form fields and reloads the page.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")
        Dim AssociationRecordset As New ADODB.Recordset
        ' The session ID is concatenated unquoted into the criteria, so a stored value of 42 gives
        ' "AssociationID = 42".
        Dim Criteria As String = "AssociationID = " & Session("RecordLockProblemAssociationID")
        Dim objEADelete As Object
        objEADelete = CreateObject("EasyAccess.biz")
        ' Result is not examined, so the reset and redirect below run whatever the delete
        ' returned.
        Dim Result As String = CType(objEADelete.EADelete("Association", Criteria, Session("LoginType") _
        , Session("LoginID"), Session.SessionID), String)
        objEADelete = Nothing

        Session.Remove("HighlightedProblemAssociationID")
        Session.Remove("RecordLockProblemAssociationID")
        Session.Remove("ProblemHighlightedModuleAssociationID")
        Session.Remove("ProblemAssociationSearchCriteria")
        Session.Remove("ProblemAssociationsPageIndex")
        Session.Remove("ProblemAssociationOrder")
        AssociationDBID.Text = ""
        DeleteAssociation.Text = Application(Session("Language") & " Delete Association")
        DeleteAssociation.Enabled = True
        Yes.Enabled = False
        No.Enabled = False

        ' The count check matters because setting SelectedIndex on an empty list raises an error.
        ' The first entry is blanked in place, not removed.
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
        'AVCODE-433 (Dirty Data Popup when leaving the page after clicking YES on Deleting an Association)
        ClearDirtyData()
        Response.Redirect("ProblemAssociations.aspx")
ExitHandler: Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Resets every search, paging and selection value for both grids, blanks the form, restores
    ''' the Delete button and reloads the page. Unlike Yes_Click, it also clears PrimaryDescription.
    ''' </summary>
    Private Sub ClearAssociation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAssociation.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Session.Remove("HighlightedProblemAssociationID")
        Session.Remove("RecordLockProblemAssociationID")
        Session.Remove("ProblemHighlightedModuleAssociationID")
        Session.Remove("ProblemAssociationsPageIndex")
        Session.Remove("ProblemAssociationsDatagrid2PageIndex")
        Session.Remove("ProblemAssociationOrder")
        Session.Remove("ProblemAssociationSearchCriteria")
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
        DeleteAssociation.Text = Application(Session("Language") & "Delete Association")
        DeleteAssociation.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
        'AVCODE-433 (Dirty Data Popup when leaving the page)
        ClearDirtyData()
        Session.Remove("ProblemAssociationsDatagrid2PageIndex")
        ' The second grid's page index is stored again as "0" after removal, so the reloaded page
        ' shows that grid's first page.
        Session.Add("ProblemAssociationsDatagrid2PageIndex", "0")
        Response.Redirect("ProblemAssociations.aspx")
ExitHandler: Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Reloads the saved-criteria list for the chosen module and clears the previous search. That
    ''' includes storing the module in session and hiding the results grid.
    ''' </summary>
    Private Sub EAModule_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles EAModule.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Dim CriteriaRecordset As New ADODB.Recordset, objEAGet As Object
        If Trim(EAModule.SelectedItem.Text) <> "" Then
            objEAGet = CreateObject("EasyAccess.biz")
            ' Criteria owned by "Global" or by the current login are fetched for the selected
            ' module, up to 999 rows sorted by criteria text.
            CriteriaRecordset = DirectCast(objEAGet.EAGet("SearchCriteria", "Criteria, CriteriaID" _
            , "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") _
            & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", 999, "Criteria Asc", Session("LoginType") _
            , Session("LoginID"), Session.SessionID), Recordset)
            PreSavedCriteria.Items.Clear()
            ' A blank first entry gives the list a "no criteria" choice, which is selected further
            ' down.
            PreSavedCriteria.Items.Add(" ")

            ' MoveFirst is skipped on an empty recordset, where it would raise an error.
            If CriteriaRecordset.EOF = False Then CriteriaRecordset.MoveFirst()
            Do While CriteriaRecordset.EOF = False
                ' Rows whose Criteria is null are left out, so each list item has display text and
                ' uses CriteriaID as its value.
                If IsDBNull(CriteriaRecordset.Fields("Criteria").Value) = False Then
                    PreSavedCriteria.Items.Add(New System.Web.UI.WebControls.ListItem( _
                    CStr(CriteriaRecordset.Fields("Criteria").Value), CStr(CriteriaRecordset.Fields("CriteriaID").Value)))
                End If
                CriteriaRecordset.MoveNext()
            Loop
            CriteriaRecordset.Close()
            objEAGet = Nothing
        End If
        Session.Remove("ProblemAssociationSearchCriteria")
        Session.Remove("HighlightedProblemAssociationID")
        Session.Remove("ProblemHighlightedModuleAssociationID")
        Session.Remove("ProblemAssociationSearchEAModule")
        Session.Add("ProblemAssociationSearchEAModule", EAModule.SelectedItem.Text)
        ' Index 0 is the blank entry added above; when the module text is blank, the list keeps
        ' whatever items it already held.
        PreSavedCriteria.SelectedIndex = 0
        SearchCriteria.Text = ""
        Datagrid2.Visible = False
        PageLabel2.Text = ""
        NumFoundLabel2.Text = ""
ExitHandler: Exit Sub
ErrorHandler:
    End Sub

End Class
