Imports ADODB
Partial Public Class PurchaseOrderAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Starts a two-step delete. It checks that a row is selected and that the user may delete,
    ''' then turns the button into an "Are you sure?" prompt and enables Yes and No. The record is
    ''' removed only later, in Yes_Click.
    ''' </summary>
    Private Sub DeleteAssociation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAssociation.Click
        ' The record-lock session key holds the ID of the selected association. Without it there
        ' is nothing to delete, so the user sees a message box and nothing changes.
        If IsNothing(Session("RecordLockPurchaseOrderAssociationID")) Then
            ' The text is looked up in Application state under the session language followed by
            ' the English phrase. It is wrapped in a VBScript MsgBox block that the browser runs
            ' when the label renders.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " &
            Application(Session("Language") & " Please select a line item to delete") &
             " """ & ", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' Single quotes in the login ID are doubled before it is passed on. A False result,
        ' including one caused by an error inside CheckPermissions, blocks the delete.
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "PurchaseOrder") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " &
            Application(Session("Language") & " You do not have permission to delete a PurchaseOrder Association.") &
            " """ & ", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Disabling the delete button while Yes and No are enabled means the user must answer the
        ' prompt before asking again.
        DeleteAssociation.Text = Application(Session("Language") & " Are you sure?")
        DeleteAssociation.Enabled = False
        No.Enabled = True
        Yes.Enabled = True
    End Sub

    ''' <summary>
    ''' Cancels the prompt by restoring the caption and button states that DeleteAssociation_Click
    ''' changed.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        DeleteAssociation.Text = Application(Session("Language") & " Delete Association")
        DeleteAssociation.Enabled = True
        No.Enabled = False
        Yes.Enabled = False
    End Sub
    ''' <summary>
    ''' Asks the business object whether the agent holds the given permission type on the module,
    ''' passing the session's login type, login ID and session ID as context.
    ''' </summary>
    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        ' The error trap is set only when Tracing is "False". Otherwise errors are raised
        ' normally.
        If Session("Tracing") = "False" Then
            On Error GoTo GetFields_Err
        End If
        ' LDAP logins are checked under a fixed role name instead of the individual login ID.
        If Session("LoginType") = "LDAP-Agent" Then AgentID = "LDAP-Agent"
        If Session("LoginType") = "LDAP-Contact" Then AgentID = "LDAP-Contact"
        Dim EasyObject As Object
        Dim ReturnValue As Boolean
        EasyObject = CreateObject("EasyAccess.biz")
        ReturnValue = EasyObject.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        CheckPermissions = ReturnValue
        EasyObject = Nothing
        Exit Function
' On any error the function exits without assigning its result, so it returns False.
GetFields_Err:
        Exit Function
    End Function


    ''' <summary>
    ''' Runs after the user confirms the delete. It removes the locked association, clears the
    ''' page's session state and form fields, then reloads the page.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        If Session("Tracing") = "False" Then
            On Error GoTo GetFields_Err
        End If

        ' A missing LoggedIn key means the session has expired, so the user is sent to the login
        ' page.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim Criteria As String
        Dim rs As New Recordset
        ' Targets exactly one row: the association ID held in the record-lock key. For example, a
        ' lock value of 42 gives "AssociationID = 42".
        Dim SearchCriteria As String = "AssociationID = " & Session("RecordLockPurchaseOrderAssociationID")
        Dim EasyObject As Object


        EasyObject = CreateObject("EasyAccess.biz")
        Criteria = EasyObject.EADelete("Association", SearchCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
        EasyObject = Nothing

        ' Dropping the selection, lock, search, paging and sort keys makes the reloaded page start
        ' with nothing highlighted or filtered.
        Session.Remove("HighlightedPurchaseOrderAssociationID")
        Session.Remove("RecordLockPurchaseOrderAssociationID")
        Session.Remove("PurchaseOrderHighlightedModuleAssociationID")
        Session.Remove("PurchaseOrderAssociationSearchCriteria")
        Session.Remove("PurchaseOrderAssociationsPageIndex")
        Session.Remove("PurchaseOrderAssociationOrder")

        AssociationDBID.Text = ""
        DeleteAssociation.Text = Application(Session("Language") & " Delete Association")
        DeleteAssociation.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
        ' The count check avoids selecting index 0 in an empty list. The first item's text and
        ' value are then blanked.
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
        ' The redirect issues a fresh request, so the grids are rebuilt without the deleted row.
        Response.Redirect("PurchaseOrderAssociations.aspx")
        Exit Sub
GetFields_Err:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Resets the form without deleting anything. It clears the same session keys as Yes_Click plus
    ''' the second grid's page index, and also blanks PrimaryDescription.
    ''' </summary>
    Private Sub ClearAssociation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAssociation.Click
        If Session("Tracing") = "False" Then
            On Error GoTo GetFields_Err
        End If

        Session.Remove("HighlightedPurchaseOrderAssociationID")
        Session.Remove("RecordLockPurchaseOrderAssociationID")
        Session.Remove("PurchaseOrderHighlightedModuleAssociationID")
        Session.Remove("PurchaseOrderAssociationsPageIndex")
        Session.Remove("PurchaseOrderAssociationsDatagrid2PageIndex")
        Session.Remove("PurchaseOrderAssociationOrder")
        Session.Remove("PurchaseOrderAssociationSearchCriteria")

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
        Response.Redirect("PurchaseOrderAssociations.aspx")
        Exit Sub
GetFields_Err:
        Exit Sub
    End Sub


    ''' <summary>
    ''' Reloads the saved-criteria list for the newly chosen module, then discards search state that
    ''' belonged to the previous module.
    ''' </summary>
    Private Sub EAModule_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EAModule.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo GetFields_Err
        End If


        Dim rs As New Recordset
        Dim EasyObject As Object

        ' A blank module skips the query, but the session and grid state below are still reset.
        If Trim(EAModule.SelectedItem.Text) <> "" Then

            EasyObject = CreateObject("EasyAccess.biz")
            ' Fetches up to 999 saved criteria that are either global or owned by this login, for
            ' the selected module, sorted by Criteria. Quotes in both values are doubled.
            rs = EasyObject.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            PreSavedCriteria.Items.Clear()
            ' The blank first entry stands for "no saved criteria chosen" and is what
            ' SelectedIndex 0 later selects.
            PreSavedCriteria.Items.Add(" ")
            If Not (rs.EOF) Then
                rs.MoveFirst()
            End If
            Do While Not rs.EOF
                ' Rows with a null Criteria are skipped. Each kept row shows its Criteria text and
                ' carries its CriteriaID as the value.
                If Not IsDBNull(rs.Fields("Criteria").Value) Then
                    PreSavedCriteria.Items.Add(New System.Web.UI.WebControls.ListItem(rs.Fields("Criteria").Value, rs.Fields("CriteriaID").Value))
                End If
                rs.MoveNext()
            Loop
            rs.Close()
            EasyObject = Nothing
        End If

        Session.Remove("PurchaseOrderAssociationSearchCriteria")
        Session.Remove("HighlightedPurchaseOrderAssociationID")
        Session.Remove("PurchaseOrderHighlightedModuleAssociationID")
        Session.Remove("PurchaseOrderAssociationSearchEAModule")
        ' Records the chosen module name so later searches run against this module.
        Session.Add("PurchaseOrderAssociationSearchEAModule", EAModule.SelectedItem.Text)

        PreSavedCriteria.SelectedIndex = 0
        SearchCriteria.Text = ""
        ' The second grid's results and its page and count labels belong to the old module, so
        ' they are hidden and cleared.
        Datagrid2.Visible = False
        PageLabel2.Text = ""
        NumFoundLabel2.Text = ""


        Exit Sub
GetFields_Err:
        Exit Sub
    End Sub

End Class
