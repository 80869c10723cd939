' Handles the delete, clear and module-change actions of a component-association page. Deleting
' takes two clicks: DeleteAssociation_Click checks that a record is selected in session and that
' delete permission is granted, then switches the buttons into a Yes/No confirmation state;
' No_Click undoes that, and Yes_Click calls EADelete on the EasyAccess.biz object, clears session
' keys and form fields, and redirects back to the page. ClearAssociation_Click does the same reset
' without deleting. When session "Tracing" is "False", errors jump to handlers that mostly exit
' without a message.
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Web.UI.WebControls
Imports System.Web.Mail


Partial Public Class ComponentAssociations
    Inherits System.Web.UI.Page


    Private Sub DeleteAssociation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAssociation.Click

        ' The session key "RecordLockComponentAssociationID" marks the selected association.
        ' Without it, a client-side VBScript message box is shown and nothing else happens.
        ' Messages are looked up in Application under the language prefix plus the English text.
        If IsNothing(Session.Item("RecordLockComponentAssociationID")) Then
            ErrorMessage.Text = ("<script language=""vbscript"">MsgBox """ & Application.Item(Session.Item("Language") & " Please select an Association to Delete.") & """, vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>")
            Exit Sub
        End If


        'Check permissions
        If CheckPermissions(Replace(Session.Item("LoginID"), "'", "''"), "Delete", "Asset") = False Then
            ErrorMessage.Text = ("<script language=""vbscript"">MsgBox """ & Application.Item(Session.Item("Language") & " You do not have permission to delete a Component Association.") & """, vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>") 'display permission denied error message
            Exit Sub
        End If

        ' Nothing is deleted here. The button only enters confirmation mode, and Yes_Click
        ' performs the deletion.
        DeleteAssociation.Text = Application.Item(Session.Item("Language") & " Are you sure?")
        DeleteAssociation.Enabled = False
        No.Enabled = True
        Yes.Enabled = True

    End Sub

    ''' <summary>
    ''' Restores the button states from before confirmation.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        DeleteAssociation.Text = Application.Item(Session.Item("Language") & " Delete Association")
        DeleteAssociation.Enabled = True
        No.Enabled = False
        Yes.Enabled = False
    End Sub

    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        ' With tracing off, any error reaches ErrorHandler, which exits with CheckPermissions
        ' still at its default False, so a failed check denies access.
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' For LDAP logins the agent ID becomes the login-type string, so permission is checked for
        ' the LDAP role rather than the user. The real LoginID is still passed separately.
        If Session.Item("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If

        If Session.Item("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        Dim obj As Object
        obj = CreateObject("EasyAccess.biz")
        CheckPermissions = obj.CheckPermissions(AgentID, PermissionType, EAModule, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        obj = Nothing

        Exit Function
        ErrorHandler:
        Exit Function
    End Function

    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click

        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' Response.Redirect ends the request by raising ThreadAbortException.
        If Session.Item("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim rs As New ADODB.Recordset
        Dim AssociationID As String

        ' Builds a filter from the session value. For example, an ID of 42 gives "AssociationID =
        ' 42" for EADelete.
        AssociationID = "AssociationID = " & Session.Item("RecordLockComponentAssociationID")

        Dim obj As Object
        obj = CreateObject("EasyAccess.biz")
        Dim Valid As String
        Valid = obj.EADelete("Association", AssociationID, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        obj = Nothing

        ' Drops the selection, lock, search, paging and sort keys so that the reloaded page starts
        ' with no association selected.
        Session.Remove("HighlightedComponentAssociationID")
        Session.Remove("RecordLockComponentAssociationID")
        Session.Remove("ComponentHighlightedModuleAssociationID")
        Session.Remove("ComponentAssociationSearchCriteria")
        Session.Remove("ComponentAssociationsPageIndex")
        Session.Remove("ComponentAssociationOrder")

        AssociationDBID.Text = ""

        DeleteAssociation.Text = Application.Item(Session.Item("Language") & " Delete Association")
        DeleteAssociation.Enabled = True
        Yes.Enabled = False
        No.Enabled = False

        ' SelectedItem is Nothing on an empty list, so the guard avoids a null reference. Note
        ' that this blanks the text and value of the first item itself.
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
        ' The redirect's ThreadAbortException lands in ErrorHandler when tracing is off, hence the
        ' type check below.
        Response.Redirect("ComponentAssociations.aspx")

        Exit Sub
        ErrorHandler:
        Dim DeleteFailedMessage As Object = Application.Item(Session.Item("Language") & " The Association could not be deleted.")
        ' Falls back to English when Application holds no translation.
        If IsNothing(DeleteFailedMessage) Then DeleteFailedMessage = "The Association could not be deleted."
        ' Skips the message for the redirect's abort, so a completed delete shows no failure box.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = ("<script language=""vbscript"">MsgBox """ & DeleteFailedMessage & """, vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>")
        Exit Sub
    End Sub


    ''' <summary>
    ''' Resets the same state as a completed delete, and also clears PrimaryDescription and the
    ''' second grid's page index, without calling the server object.
    ''' </summary>
    Private Sub ClearAssociation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAssociation.Click

        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        Session.Remove("HighlightedComponentAssociationID")
        Session.Remove("RecordLockComponentAssociationID")
        Session.Remove("ComponentHighlightedModuleAssociationID")
        Session.Remove("ComponentAssociationsPageIndex")
        Session.Remove("ComponentAssociationsDatagrid2PageIndex")
        Session.Remove("ComponentAssociationOrder")
        Session.Remove("ComponentAssociationSearchCriteria")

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

        DeleteAssociation.Text = Application.Item(Session.Item("Language") & " Delete Association")
        DeleteAssociation.Enabled = True
        Yes.Enabled = False
        No.Enabled = False

        ClearDirtyData()

        Session.Remove("ComponentAssociationsDatagrid2PageIndex")
        ' Page index "0" makes the second grid open on its first page after the redirect.
        Session.Add("ComponentAssociationsDatagrid2PageIndex", "0")
        Response.Redirect("ComponentAssociations.aspx")
        Exit Sub
        ErrorHandler:
        ' Also reached by the redirect's abort when tracing is off.
        Exit Sub

    End Sub

    ''' <summary>
    ''' Reloads the pre-saved criteria list for the newly chosen module and discards the current
    ''' search.
    ''' </summary>
    Private Sub EAModule_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EAModule.SelectedIndexChanged

        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim rs As New ADODB.Recordset

        If Trim(EAModule.SelectedItem.Text) <> "" Then

            Dim obj As Object
            obj = CreateObject("EasyAccess.biz")
            ' Fetches criteria owned by 'Global' or the current login for this module, at most 999
            ' rows sorted by Criteria. Quotes are doubled so that names cannot break the SQL
            ' string literals.
            rs = obj.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" + Replace(Session.Item("LoginID"), "'", "''") + "') And EAModule = '" + Replace(EAModule.SelectedItem.Text, "'", "''") + "'", 999, "Criteria Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

            PreSavedCriteria.Items.Clear()

            ' A blank first entry means index 0 stands for no saved criteria, which is selected
            ' below.
            PreSavedCriteria.Items.Add(" ")

            'Check for empty recordset.
            If Not rs.EOF Then rs.MoveFirst()
            While Not rs.EOF
                ' Rows with a null Criteria are skipped. Each item shows the criteria text and
                ' carries its CriteriaID as the value.
                If Not IsDBNull(rs("Criteria").Value) Then
                    PreSavedCriteria.Items.Add(New ListItem(CType(rs("Criteria").Value, String), CType(rs("CriteriaID").Value, String)))
                End If
                rs.MoveNext()
            End While
            rs.Close()
            obj = Nothing
        End If

        ' The chosen module is stored even when it is blank, and the second grid stays hidden
        ' until a new search runs.
        Session.Remove("ComponentAssociationSearchCriteria")
        Session.Remove("HighlightedComponentAssociationID")
        Session.Remove("ComponentHighlightedModuleAssociationID")
        Session.Remove("ComponentAssociationSearchEAModule")
        Session.Add("ComponentAssociationSearchEAModule", EAModule.SelectedItem.Text)

        PreSavedCriteria.SelectedIndex = 0

        SearchCriteria.Text = ""
        Datagrid2.Visible = False
        PageLabel2.Text = ""
        NumFoundLabel2.Text = ""

        Exit Sub
        ErrorHandler:
        Exit Sub

    End Sub

End Class
