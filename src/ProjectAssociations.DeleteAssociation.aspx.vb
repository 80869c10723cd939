' Runs the delete, cancel and reset actions of the project associations page, and reloads the
' saved search criteria when the module changes. A delete has two steps: the first click checks
' that a record is selected and that the user may delete, then offers Yes and No, and only Yes
' removes the row. The selected record is shared through
' Session("RecordLockProjectAssociationID"). Yes and Clear both remove the page's session keys and
' redirect back to ProjectAssociations.aspx. Each message shown to the user is a VBScript MsgBox
' block placed in the ErrorMessage label, with its text looked up in Application.
Imports System.Web.UI.page
Imports system.web.ui.webcontrols
Imports Microsoft.VisualBasic


Partial Public Class ProjectAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' With no selected record, the message is fetched from Application under the user's language
    ''' plus the English text, so the language "EN" gives the key "EN Please select an Association
    ''' to Delete.".
    ''' </summary>
    Private Sub DeleteAssociation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAssociation.Click
        If IsNothing(Session("RecordLockProjectAssociationID")) = True Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please select an Association to Delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        Else
            ' Single quotes in the login ID are doubled before it is passed to the permission
            ' check.
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Project") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You do not have permission to delete a Project Association.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            End If
            ' Nothing is deleted here: the button is disabled and Yes and No are enabled, so the
            ' user must confirm with Yes_Click or cancel with No_Click.
            DeleteAssociation.Text = Application(Session("Language") & " Are you sure?")
            DeleteAssociation.Enabled = False
            No.Enabled = True
            Yes.Enabled = True
        End If
    End Sub

    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click

        ' Cancelling puts back the normal caption and turns off the Yes and No buttons.
        DeleteAssociation.Text = Application(Session("Language") & " Delete Association")
        DeleteAssociation.Enabled = True
        No.Enabled = False
        Yes.Enabled = False
    End Sub
    ''' <summary>
    ''' For the LDAP login types, the agent ID is replaced by the login type itself, so the check is
    ''' made for that shared identity. When Session("Tracing") is "False", an error jumps to
    ''' Err_Handler and the function returns False, so the request is denied.
    ''' </summary>
    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        Dim bizObject As Object
        Dim bAllowed As Boolean

        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If

        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        bizObject = CreateObject("EasyAccess.biz")
        bAllowed = bizObject.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        CheckPermissions = bAllowed
        bizObject = Nothing
        Exit Function
Err_Handler:
    End Function

    ''' <summary>
    ''' Deletes the selected association after the user confirms. The session and the permission are
    ''' checked again here, whatever the first click found.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        Dim iResult As String
        Dim bizObject As Object
        Dim rsData As New ADODB.Recordset
        Dim strOrder, strCriteria As String

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Project") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You do not have permission to delete a Project Association.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' The record ID is put straight into the criteria, so ID 42 gives "AssociationID = 42".
        strCriteria = "AssociationID = " & Session("RecordLockProjectAssociationID")
        bizObject = CreateObject("EasyAccess.biz")
        iResult = bizObject.EADelete("Association", strCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        ' These keys are removed so the reloaded page has no highlight, lock, search, paging or
        ' sort order from the deleted row.
        Session.Remove("HighlightedProjectAssociationID")
        Session.Remove("RecordLockProjectAssociationID")
        Session.Remove("ProjectHighlightedModuleAssociationID")
        Session.Remove("ProjectAssociationSearchCriteria")
        Session.Remove("ProjectAssociationsPageIndex")
        Session.Remove("ProjectAssociationOrder")
        AssociationDBID.Text = ""
        DeleteAssociation.Text = Application(Session("Language") & " Delete Association")
        DeleteAssociation.Enabled = True
        Yes.Enabled = False
        No.Enabled = False

        ' The list is checked first because setting SelectedIndex 0 on an empty list would fail.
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

        ' Response.Redirect ends the request, so all cleanup must happen before it.
        ClearDirtyData()
        Response.Redirect("ProjectAssociations.aspx")
Err_Handler:
    End Sub

    ''' <summary>
    ''' Resets the page without deleting anything. It removes the same session keys and the second
    ''' grid's page index, then stores that page index again as "0".
    ''' </summary>
    Private Sub ClearAssociation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAssociation.Click
        Session.Remove("HighlightedProjectAssociationID")
        Session.Remove("RecordLockProjectAssociationID")
        Session.Remove("ProjectHighlightedModuleAssociationID")
        Session.Remove("ProjectAssociationsPageIndex")
        Session.Remove("ProjectAssociationsDatagrid2PageIndex")
        Session.Remove("ProjectAssociationOrder")
        Session.Remove("ProjectAssociationSearchCriteria")

        ErrorMessage.Text = ""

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
        Session.Remove("ProjectAssociationsDatagrid2PageIndex")
        Session.Add("ProjectAssociationsDatagrid2PageIndex", "0")
        Response.Redirect("ProjectAssociations.aspx")
    End Sub

    ''' <summary>
    ''' Fills PreSavedCriteria with the saved criteria for the chosen module, belonging to the
    ''' 'Global' agent or to the current user. Up to 999 rows are fetched, sorted by Criteria, and
    ''' the search state is reset.
    ''' </summary>
    Private Sub EAModule_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EAModule.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        Dim bizObject As Object
        Dim rsData As New ADODB.Recordset

        If Trim(EAModule.SelectedItem.Text) <> "" Then
            bizObject = CreateObject("EasyAccess.biz")
            rsData = bizObject.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", 999, , "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            PreSavedCriteria.Items.Clear()
            ' A blank first item lets index 0 stand for no saved criteria.
            PreSavedCriteria.Items.Add(" ")
            ' MoveFirst is called only when rows exist, since it would fail on an empty recordset.
            If rsData.EOF = False Then
                rsData.MoveFirst()
            End If

            Do While rsData.EOF = False
                ' Rows with a null Criteria are skipped, because they have no text to show in the
                ' list.
                If IsDBNull(rsData.Fields("Criteria").Value) = False Then
                    PreSavedCriteria.Items.Add(New System.Web.UI.WebControls.ListItem(rsData.Fields("Criteria").Value, rsData.Fields("CriteriaID").Value))
                End If
                rsData.MoveNext()
            Loop
            rsData.Close()
            bizObject = Nothing
        End If
        ' This reset also runs when the module text is blank, so the chosen module is stored even
        ' then and the grid is hidden until a new search.
        Session.Remove("ProjectAssociationSearchCriteria")
        Session.Remove("HighlightedProjectAssociationID")
        Session.Remove("ProjectHighlightedModuleAssociationID")
        Session.Remove("ProjectAssociationSearchEAModule")
        Session.Add("ProjectAssociationSearchEAModule", EAModule.SelectedItem.Text)
        PreSavedCriteria.SelectedIndex = 0
        SearchCriteria.Text = ""
        Datagrid2.Visible = False
        PageLabel2.Text = ""
        NumFoundLabel2.Text = ""
        Exit Sub
Err_Handler:
    End Sub

End Class
