Option Strict Off
Option Explicit On
Imports System.Web.UI.WebControls

Partial Public Class SLAAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' This is the first step of a two-step delete. It needs a locked association and Delete
    ''' permission on SLA. It then disables this button and enables Yes and No; Yes_Click performs
    ''' the actual delete.
    ''' </summary>
    Private Sub DeleteAssociation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAssociation.Click
        If IsNothing(Session("RecordLockSLAAssociationID")) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select an Association to delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' The login ID is quote-doubled before it is handed to the permission check.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "SLA") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission ot delete an SLA Association.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        DeleteAssociation.Text = Application.Item(Session("Language") & " Are you sure?")
        DeleteAssociation.Enabled = False
        No.Enabled = True
        Yes.Enabled = True
    End Sub

    ''' <summary>
    ''' Cancelling the confirmation puts the three buttons back in their initial state.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        DeleteAssociation.Text = Application.Item(Session("Language") & " Delete Association")
        DeleteAssociation.Enabled = True
        No.Enabled = False
        Yes.Enabled = False
    End Sub
    ''' <summary>
    ''' The business object decides the permission. For the two LDAP login types, the agent ID is
    ''' replaced by the login type string, so the check is made for that shared name rather than for
    ''' the individual login.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        ' With tracing off, an error skips the assignment, and the function returns the Boolean
        ' default False, which denies the action.
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If
        Dim objwfBIZ As Object
        objwfBIZ = CreateObject("EasyAccess.biz")
        CheckPermissions = objwfBIZ.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objwfBIZ = Nothing
PROC_EXIT:
        Exit Function

' Errors end here silently, and the result is whatever CheckPermissions already holds.
PROC_ERR:
    End Function

    ''' <summary>
    ''' Deletes the association whose ID is in RecordLockSLAAssociationID, clears the related
    ''' session state and form fields, and redirects. It is reached through the Yes button that
    ''' DeleteAssociation_Click enables.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR
        If Session.Item("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim rsAssociation As New ADODB.Recordset
        Dim strFunctionReturnValue As String
        Dim strCriteria As String
        Dim objwfBIZ As Object
        ' The ID is appended without quotes, so the criterion treats it as a number.
        strCriteria = "AssociationID = " & Session("RecordLockSLAAssociationID")
        objwfBIZ = CreateObject("EasyAccess.biz")
        strFunctionReturnValue = objwfBIZ.EADelete("Association", strCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objwfBIZ = Nothing
        ' Removing the highlight, lock, search, page-index and order keys means the reload shows
        ' no selection and no kept paging or sort.
        Session.Remove("HighlightedSLAAssociationID")
        Session.Remove("RecordLockSLAAssociationID")
        Session.Remove("SLAHighlightedModuleAssociationID")
        Session.Remove("SLAAssociationSearchCriteria")
        Session.Remove("SLAAssociationsPageIndex")
        Session.Remove("SLAAssociationOrder")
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
        ClearDirtyData()
        Response.Redirect("SLAAssociations.aspx")
PROC_EXIT:
        Exit Sub
' With tracing off, errors end here silently, and any form changes made before the error remain.
PROC_ERR:
    End Sub

    ''' <summary>
    ''' Resets more than Add or Delete do: it also clears the Datagrid2 page index and
    ''' PrimaryDescription, then reloads the page.
    ''' </summary>
    Private Sub ClearAssociation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAssociation.Click
        Session.Remove("HighlightedSLAAssociationID")
        Session.Remove("RecordLockSLAAssociationID")
        Session.Remove("SLAHighlightedModuleAssociationID")
        Session.Remove("SLAAssociationsPageIndex")
        Session.Remove("SLAAssociationsDatagrid2PageIndex")
        Session.Remove("SLAAssociationOrder")
        Session.Remove("SLAAssociationSearchCriteria")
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
        Response.Redirect("SLAAssociations.aspx")
    End Sub

    ''' <summary>
    ''' Rebuilds PreSavedCriteria from the criteria saved globally or by the current login for the
    ''' chosen module, sorted by name with a cap of 999 rows, with a blank first item. It then
    ''' resets the Datagrid2 search state and records the module in session.
    ''' </summary>
    Private Sub EAModule_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EAModule.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR
        Dim rsSearchCriterias As New ADODB.Recordset
        Dim objwfBIZ As Object
        If Trim(EAModule.SelectedItem.Text) <> "" Then
            objwfBIZ = CreateObject("EasyAccess.biz")
            rsSearchCriterias = objwfBIZ.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            PreSavedCriteria.Items.Clear()
            PreSavedCriteria.Items.Add(" ")
            ' MoveFirst is guarded because the recordset may be empty.
            If Not rsSearchCriterias.EOF Then rsSearchCriterias.MoveFirst()
            While Not rsSearchCriterias.EOF
                ' Rows with a null Criteria are skipped, and each list item carries its CriteriaID
                ' as the value.
                If Not IsDBNull(rsSearchCriterias.Fields("Criteria").Value) Then PreSavedCriteria.Items.Add(New ListItem(rsSearchCriterias.Fields("Criteria").Value, rsSearchCriterias.Fields("CriteriaID").Value))
                rsSearchCriterias.MoveNext()
            End While
            rsSearchCriterias.Close()
            objwfBIZ = Nothing
        End If
        Session.Remove("SLAAssociationSearchCriteria")
        Session.Remove("HighlightedSLAAssociationID")
        Session.Remove("SLAHighlightedModuleAssociationID")
        Session.Remove("SLAAssociationSearchEAModule")
        Session.Remove("SLAAssociationsDatagrid2PageIndex")
        Datagrid2.CurrentPageIndex = 0
        ' The module text is stored even when it is blank, in which case the list above is not
        ' rebuilt.
        Session.Add("SLAAssociationSearchEAModule", EAModule.SelectedItem.Text)
        PreSavedCriteria.SelectedIndex = 0
        SearchCriteria.Text = ""
        ' The grid and its labels stay hidden until a new search fills them.
        Datagrid2.Visible = False
        PageLabel2.Text = ""
        NumFoundLabel2.Text = ""
PROC_EXIT:
        Exit Sub
PROC_ERR:
    End Sub

End Class
