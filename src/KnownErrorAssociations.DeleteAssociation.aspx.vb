Imports ADODB
Imports System.Web.UI.WebControls
Partial Public Class KnownErrorAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' First step of a two-step delete: it checks that an association is selected and that the user
    ''' may delete, then turns the button into an "Are you sure?" prompt and enables Yes and No. The
    ''' row itself is removed in Yes_Click.
    ''' </summary>
    Private Sub DeleteAssociation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAssociation.Click

        If IsNothing(Session("RecordLockKnownErrorAssociationID")) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select an Association to Delete.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Permission is checked as Delete on the "Incident" module, with quotes in the login ID
        ' doubled before it is passed.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Incident") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to delete an Incident Association.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Disabling the delete button while Yes and No are enabled keeps the prompt from being
        ' raised again until the user answers it.
        DeleteAssociation.Text = Application(Session("Language") & " Are you sure?")
        DeleteAssociation.Enabled = False
        No.Enabled = True
        Yes.Enabled = True

    End Sub
    ''' <summary>
    ''' Cancels a pending delete by returning the three buttons to their idle state; with tracing
    ''' "False", any error skips the rest silently.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click

        If Session("Tracing") = "False" Then
        On Error GoTo skip
        End If

        DeleteAssociation.Text = Application(Session("Language") & " Delete Association")
        DeleteAssociation.Enabled = True
        No.Enabled = False
        Yes.Enabled = False
skip:
    End Sub
    ''' <summary>
    ''' Asks the business component whether the agent holds the given permission for the module.
    ''' LDAP logins replace the agent ID with their login type, so those users are checked under a
    ''' shared LDAP-Agent or LDAP-Contact identity. If an error jumps to skip, the function returns
    ''' False, the Boolean default.
    ''' </summary>
    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean

     If Session("Tracing") = "False" Then
     On Error GoTo skip
     End If

        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If

        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        Dim objEasyAccess As Object
        objEasyAccess = CreateObject("EasyAccess.biz")
        CheckPermissions = objEasyAccess.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objEasyAccess = Nothing
skip:

    End Function
    ''' <summary>
    ''' Performs the confirmed delete of the association whose ID is in
    ''' RecordLockKnownErrorAssociationID. It then clears the related session keys, form fields and
    ''' dirty data before redirecting.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click

        If Session("Tracing") = "False" Then
        On Error GoTo skip
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim rs As New ADODB.Recordset
        Dim lres As String
        Dim btncriteria As String

        ' The ID is appended to the WHERE clause without quotes, so the session value must be
        ' numeric for the clause to match.
        lres = "AssociationID = " & Session("RecordLockKnownErrorAssociationID")
        Dim objEasyAccess As Object
        objEasyAccess = CreateObject("EasyAccess.biz")
        btncriteria = objEasyAccess.EADelete("Association", lres, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objEasyAccess = Nothing

        ' Besides the selection and highlights, this also drops the saved page index and sort
        ' order of the association grid.
        Session.Remove("HighlightedKnownErrorAssociationID")
        Session.Remove("RecordLockKnownErrorAssociationID")
        Session.Remove("KnownErrorHighlightedModuleAssociationID")
        Session.Remove("KnownErrorAssociationSearchCriteria")
        Session.Remove("KnownErrorAssociationsPageIndex")
        Session.Remove("KnownErrorAssociationOrder")

        'clear the Associations fields
        AssociationDBID.Text = ""

        DeleteAssociation.Text = Application(Session("Language") & " Delete Association")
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
        ' ClearDirtyData removes the session copies of the form values, so RestoreDirtyData cannot
        ' refill the fields after the redirect.
        ClearDirtyData()

        Response.Redirect("KnownErrorAssociations.aspx")
skip:
        ' Err.Number is tested because normal flow also falls through the skip label, and the
        ' thread abort from Response.Redirect is ignored. When tracing is not "False", errors
        ' never reach this point.
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
        End If

    End Sub
    ''' <summary>
    ''' Resets the whole page: it clears selection and search session keys, empties the form and
    ''' dirty data, sets the second grid's page index to "0" and reloads.
    ''' </summary>
    Private Sub ClearAssociation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAssociation.Click

        If Session("Tracing") = "False" Then
        On Error GoTo skip
        End If

        Session.Remove("HighlightedKnownErrorAssociationID")
        Session.Remove("RecordLockKnownErrorAssociationID")
        Session.Remove("KnownErrorHighlightedModuleAssociationID")
        Session.Remove("KnownErrorAssociationsPageIndex")
        Session.Remove("KnownErrorAssociationsDatagrid2PageIndex")
        Session.Remove("KnownErrorAssociationOrder")
        Session.Remove("KnownErrorAssociationSearchCriteria")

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

        Session.Remove("KnownErrorAssociationsDatagrid2PageIndex")
        ' Stores the second grid's page index fresh as the string "0", so the reloaded grid starts
        ' at its first page.
        Session.Add("KnownErrorAssociationsDatagrid2PageIndex", "0")
        Response.Redirect("KnownErrorAssociations.aspx")
skip:
    End Sub
    ''' <summary>
    ''' When the search module changes, this reloads the saved-criteria dropdown with global
    ''' criteria and the user's own criteria for that module, up to 999 rows sorted by name. It also
    ''' records the chosen module in session.
    ''' </summary>
    Private Sub EAModule_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EAModule.SelectedIndexChanged

        If Session("Tracing") = "False" Then
        On Error GoTo skip
        End If

        Dim rs As New ADODB.Recordset

        If Trim(EAModule.SelectedItem.Text) <> "" Then
            Dim objEasyAccess As Object
            objEasyAccess = CreateObject("EasyAccess.biz")
            rs = objEasyAccess.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            PreSavedCriteria.Items.Clear()
            ' A blank first entry lets index 0 mean that no saved criteria is chosen, which is the
            ' entry the reset below selects.
            PreSavedCriteria.Items.Add(" ")

            If rs.EOF = False Then
                rs.MoveFirst()
            End If

            Do While rs.EOF = False

                ' Rows with a null Criteria are skipped; each item shows the criteria text and
                ' carries CriteriaID as its value.
                If IsDBNull(rs.Fields("Criteria").Value) = False Then
                    PreSavedCriteria.Items.Add(New ListItem(rs.Fields("Criteria").Value, rs.Fields("CriteriaID").Value))
                End If

                rs.MoveNext()

            Loop

            rs.Close()
            objEasyAccess = Nothing
        End If

        ' Old search state and highlights are dropped, and the result grid and its labels are
        ' hidden until a new search runs.
        Session.Remove("KnownErrorAssociationSearchCriteria")
        Session.Remove("HighlightedKnownErrorAssociationID")
        Session.Remove("KnownErrorHighlightedModuleAssociationID")
        Session.Remove("KnownErrorAssociationSearchEAModule")

        Session.Add("KnownErrorAssociationSearchEAModule", EAModule.SelectedItem.Text)

        PreSavedCriteria.SelectedIndex = 0
        SearchCriteria.Text = ""
        Datagrid2.Visible = False
        PageLabel2.Text = ""
        NumFoundLabel2.Text = ""
skip:
    End Sub
End Class
