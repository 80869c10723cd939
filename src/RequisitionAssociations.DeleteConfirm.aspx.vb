' Runs a two-step delete of the selected requisition association, clears the association form, and
' loads saved search criteria when a module is picked. The selected record is identified by the
' session value RecordLockRequisitionAssociationID. DeleteAssociation_Click checks that value and
' the user's permission, then enables Yes and No; No puts the buttons back, and Yes deletes
' through the EasyAccess.biz object, clears session and form state, and reloads the page. Messages
' are shown by writing a VBScript MsgBox block into the ErrorMessage label. Errors are trapped
' only when the session value Tracing is "False"; otherwise they are raised normally.
Option Strict Off
Option Explicit On
Imports FreeTextBoxControls
Imports ADODB
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class RequisitionAssociations
    Inherits System.Web.UI.Page

    '04/06/2006 Added Delete Confirmation
    Private Sub DeleteAssociation_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteAssociation.Click

        ' With no association selected, the user gets a message and the buttons are left
        ' unchanged.
        If IsNothing(Session("RecordLockRequisitionAssociationID")) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please select an Association to Delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Return
        End If

        ' Quotes in the login ID are doubled before the permission check, which is made against
        ' the Requisition module.
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Requisition") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You do not have permission to delete an Requisition Association.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Return
        End If

        ' The button becomes the confirmation prompt and is disabled, so the user can only go on
        ' with Yes or No.
        DeleteAssociation.Text = Application(Session("Language") & " Are you sure?")
        DeleteAssociation.Enabled = False
        No.Enabled = True
        Yes.Enabled = True
    End Sub

    ''' <summary>
    ''' Cancelling puts the buttons back in the state they had before DeleteAssociation_Click.
    ''' </summary>
    Private Sub No_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles No.Click

        DeleteAssociation.Text = Application(Session("Language") & " Delete Association")
        DeleteAssociation.Enabled = True
        No.Enabled = False
        Yes.Enabled = False
    End Sub

    '12/07/2009 Add EAModule paramerter to CheckPermissions function call
    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' For LDAP logins the login type string is sent in place of the agent ID.
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If

        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        Dim objEA As Object
        objEA = CreateObject("EasyAccess.biz")
        ' The object is late-bound, so whatever it returns is converted to Boolean here.
        CheckPermissions = objEA.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objEA = Nothing

' Normal completion also falls through to this label, which does nothing.
ErrorHandler:

    End Function

    Private Sub Yes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Yes.Click
        Dim Criteria As String
        Dim result As String
        Dim EARecordset As Recordset
        Dim objEA As Object

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        EARecordset = New Recordset

        ' The ID is not quoted, so it is compared as a number; for example, 42 gives
        ' "AssociationID = 42".
        Criteria = "AssociationID = " & Session("RecordLockRequisitionAssociationID")

        'Call function in EA library
        objEA = CreateObject("EasyAccess.biz")
        ' The result is not checked, so the state below is cleared whether or not the delete
        ' worked.
        result = objEA.EADelete("Association", Criteria, Session("LoginType"), Session("LoginID"), Session.SessionID)


        objEA = Nothing

        ' Removing the selection, lock, search, page index and sort order makes the reloaded list
        ' start fresh.
        Session.Remove("HighlightedRequisitionAssociationID")
        Session.Remove("RecordLockRequisitionAssociationID")
        Session.Remove("RequisitionHighlightedModuleAssociationID")
        Session.Remove("RequisitionAssociationSearchCriteria")
        Session.Remove("RequisitionAssociationsPageIndex")
        Session.Remove("RequisitionAssociationOrder")

        AssociationDBID.Text = ""
        DeleteAssociation.Text = Application(Session("Language") & " Delete Association")
        DeleteAssociation.Enabled = True
        Yes.Enabled = False
        No.Enabled = False

        ' The guard is needed because SelectedItem is Nothing for an empty list. The first item is
        ' blanked rather than removed.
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


        ' The redirect raises ThreadAbortException, which sends control to ErrorHandler even on
        ' success.
        Response.Redirect("RequisitionAssociations.aspx")

ErrorHandler:
        ' Only real failures show the message; the abort raised by the redirect is ignored.
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  ""Unable to delete the Association."", vbExclamation, """ & Session("MsgBoxTitle") & """</script>"
        End If

    End Sub

    ''' <summary>
    ''' Clears the same session keys as a delete, plus the Datagrid2 page index, and also blanks
    ''' PrimaryDescription.
    ''' </summary>
    Private Sub ClearAssociation_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClearAssociation.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Session.Remove("HighlightedRequisitionAssociationID")
        Session.Remove("RecordLockRequisitionAssociationID")
        Session.Remove("RequisitionHighlightedModuleAssociationID")
        Session.Remove("RequisitionAssociationsPageIndex")
        'FB1232
        Session.Remove("RequisitionAssociationsDatagrid2PageIndex")
        Session.Remove("RequisitionAssociationOrder")
        'Bugfixing:Removing the Session State object for Module Search
        'Start
        Session.Remove("RequisitionAssociationSearchCriteria")
        'End
        If PreSavedCriteria.Items.Count > 0 Then
            PreSavedCriteria.SelectedIndex = 0
            PreSavedCriteria.SelectedItem.Text = ""
            PreSavedCriteria.SelectedItem.Value = ""
        End If
        AssociationType.SelectedIndex = 0
        Status.SelectedIndex = 0

        AssociationDBID.Text = ""
        AssociatedID.Text = ""
        'FB1059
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
        Response.Redirect("RequisitionAssociations.aspx")

' Trapped errors are dropped without a message.
ErrorHandler:

    End Sub

    ''' <summary>
    ''' Fills PreSavedCriteria with the criteria saved as Global or by the current user for the
    ''' chosen module.
    ''' </summary>
    Private Sub EAModule_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles EAModule.SelectedIndexChanged
        Dim result As Object
        Dim objEA As Object
        Dim EARecordset As Recordset

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        EARecordset = New Recordset

        ' A blank module skips the query and keeps the existing list, but the search state below
        ' is still reset.
        If Trim(EAModule.SelectedItem.Text) <> "" Then

            'Call function in EA library
            objEA = CreateObject("EasyAccess.biz")
            ' Quotes are doubled in both values; for example, a module ab'c becomes 'ab''c'. Up to
            ' 999 rows come back, ordered by Criteria ascending.
            result = objEA.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)


            EARecordset = result
            PreSavedCriteria.Items.Clear()

            PreSavedCriteria.Items.Add(" ")
            If Not EARecordset.EOF Then EARecordset.MoveFirst()
            Do While Not EARecordset.EOF
                ' Rows with a null Criteria are skipped; each item shows Criteria as its text and
                ' CriteriaID as its value.
                If Not IsDBNull(EARecordset.Fields("Criteria").Value) Then
                    PreSavedCriteria.Items.Add(New System.Web.UI.WebControls.ListItem(EARecordset.Fields("Criteria").Value, EARecordset.Fields("CriteriaID").Value))
                End If
                EARecordset.MoveNext()
            Loop
            EARecordset.Close()

            'Clean up objects
            objEA = Nothing

        End If

        'FB1232
        Session.Remove("RequisitionAssociationSearchCriteria")
        ' Changing the module makes the earlier highlights and search results meaningless, so they
        ' are removed and the grid is hidden below.
        Session.Remove("HighlightedRequisitionAssociationID")
        Session.Remove("RequisitionHighlightedModuleAssociationID")
        Session.Remove("RequisitionAssociationSearchEAModule")

        ' The key was removed just before, so Add stores the new module name without a duplicate.
        Session.Add("RequisitionAssociationSearchEAModule", EAModule.SelectedItem.Text)
        PreSavedCriteria.SelectedIndex = 0
        SearchCriteria.Text = ""
        Datagrid2.Visible = False
        PageLabel2.Text = ""
        NumFoundLabel2.Text = ""

ErrorHandler:
        ' After a failure the list holds only the blank entry and the search state is cleared as
        ' on the normal path, but the module name is not stored.
        If Err.Number <> 0 Then
            PreSavedCriteria.Items.Clear()
            PreSavedCriteria.Items.Add(" ")
            Session.Remove("RequisitionAssociationSearchCriteria")
            Session.Remove("HighlightedRequisitionAssociationID")
            Session.Remove("RequisitionHighlightedModuleAssociationID")
            Session.Remove("RequisitionAssociationSearchEAModule")
            SearchCriteria.Text = ""
            Datagrid2.Visible = False
            PageLabel2.Text = ""
            NumFoundLabel2.Text = ""
        End If

    End Sub

End Class
