' Resets the project form and handles the page's navigation, delete and list-selection events.
' ClearProject blanks every field, reloads the company list, disables the tab buttons and removes
' the project keys from the session. Clear_Click calls it and then reloads Project.aspx. The
' navigation handlers call SaveDirtyData before redirecting to another page. Labels come from
' Application entries keyed by the session language, a space, then the English text.
Imports System.Web.Mail
Imports ADODB


Partial Public Class Project
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

#End Region

    ''' <summary>
    ''' Returns the page to its empty "new project" state. Several other pages read the session keys
    ''' it removes, so those pages start with no project, phase, player or resource lock or
    ''' highlight.
    ''' </summary>
    Private Sub ClearProject()
        ' With Tracing set to "False", any runtime error jumps to the label at the end of the sub,
        ' which skips the remaining steps without a message. With any other value, errors are
        ' raised normally.
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        ClearDirtyData()
        'Reset all items in web form.
        ErrorMessage.Text = ""
        Yes.Enabled = False
        No.Enabled = False

        ' For example, Language "English" reads the Application key "English Delete". A missing
        ' key gives an empty caption.
        Delete.Text = Application.Item(Session.Item("Language") & " Delete")
        Tier1.ReadOnly = False

        ProjectLabel.Text = Application.Item(Session.Item("Language") & " Project")

        DBID.Text = ""
        Name.Text = ""
        ' The first entry of each list is selected and its text is blanked, so it acts as the
        ' empty choice. This needs at least one item in each list.
        Status.SelectedIndex = 0
        Status.SelectedItem.Text = ""
        Priority.SelectedIndex = 0
        Priority.SelectedItem.Text = ""
        Location.Text = ""
        Impact.SelectedIndex = 0
        Impact.SelectedItem.Text = ""
        SLA.SelectedIndex = 0
        SLA.SelectedItem.Text = ""
        ProjectType.SelectedIndex = 0
        ProjectType.SelectedItem.Text = ""
        Comment.Text = ""
        Owner.Items(0).Text = ""
        Owner.SelectedIndex = 0
        Manager.SelectedIndex = 0
        Manager.SelectedItem.Text = ""
        SteeringCommitteeList.SelectedIndex = 0
        SteeringCommitteeList.SelectedItem.Text = ""
        ProjectPlayerList.SelectedIndex = 0
        ProjectPlayerList.SelectedItem.Text = ""
        ProjectType.Items(0).Text = ""
        ProjectType.SelectedIndex = 0
        Committee.Text = ""
        ProjectPlayer.Text = ""

        ProposedStart.Text = ""
        ActualStart.Text = ""
        ProposedEnd.Text = ""
        ActualEnd.Text = ""
        Deadline.Text = ""
        AuditDate.Text = ""

        Dim oRecordSet As New ADODB.Recordset
        Dim strSQL As String
        Dim bizObject As Object

        ' The company list is rebuilt on every clear. Only Agent logins get real company names,
        ' and every login type gets a blank first entry.
        Me.Company.Items.Clear()

        If Session.Item("LoginType") = "Agent" Then
            Me.Company.Items.Add(" ")
            bizObject = CreateObject("EasyAccess.biz")
            ' The "1=1" criteria places no restriction, so every company the business object
            ' returns for this login and session is listed.
            oRecordSet = bizObject.getCompanyNameList("1=1", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            ' MoveFirst is called only when the recordset has rows, because ADO raises an error
            ' when moving on an empty recordset.
            If oRecordSet.EOF = False Then
                oRecordSet.MoveFirst()
            End If
            Do Until oRecordSet.EOF
                Me.Company.Items.Add(oRecordSet.Fields("CompanyName").Value)
                oRecordSet.MoveNext()
            Loop
            oRecordSet.Close()
            bizObject = Nothing
        Else
            Me.Company.Items.Add(" ")
        End If

        Tier1.Text = ""
        ' The lower tier lists are emptied rather than reset, because their items depend on the
        ' tier above.
        Tier2.Items.Clear()
        Tier3.Items.Clear()
        Tier4.Items.Clear()

        Session.Remove("RecordLockProjectID")
        Session.Remove("HighlightedProjectPhaseID")
        Session.Remove("RecordLockProjectPlayersID")
        Session.Remove("ProjectTier1")
        Session.Remove("ProjectTier2")
        Session.Remove("ProjectTier3")
        Session.Remove("ProjectTier3")
        Session.Remove("ProjectName")
        Session.Remove("ProjectPhaseSearchCriteria")
        ' "1=2" is always false, so a phase search matches no rows until a project is loaded and
        ' replaces this value.
        Session.Add("ProjectPhaseSearchCriteria", "1=2")

        Save.Text = Application.Item(Session.Item("Language") & " Save")

        ' These buttons stay disabled because the linked pages need a loaded project, and none is
        ' loaded after a clear.
        Resources.Enabled = False
        Phases.Enabled = False
        Items.Enabled = False
        Dependencies.Enabled = False
        Worklog.Enabled = False
        Tracking.Enabled = False
        Associations.Enabled = False
        Attachments.Enabled = False

        Delete.Enabled = False
        Yes.Enabled = False
        No.Enabled = False

        Session.Remove("HighlightedSteeringCommitteeAgentID")
        Session.Remove("ProjectResourcesPageSteeringCommitteeIndex")
        Session.Remove("RecordLockSteeringCommitteeResourceID")
        Session.Remove("RecordLockProjectResourceAssetID")
        Session.Remove("HighlightedProjectResourceAssetID")
        Session.Remove("ProjectResourcesPageAssetIndex")
        Session.Remove("RecordLockProjectPlayersResourceID")
        Session.Remove("ProjectResourcesPageProjectPlayersIndex")
        Session.Remove("HighlightedProjectPlayersAgentID")

        Session.Remove("RecordLockSteeringCommitteeID")
        Session.Remove("RecordLockProjectPlayersID")

ErrorHandler:

    End Sub

    Private Sub Clear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Clear.Click

        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        ClearProject()

        ' The label is set before the redirect. Code placed after Response.Redirect does not run,
        ' because the redirect ends the request.
        ProjectLabel.Text = Application.Item(Session.Item("Language") & " Project")

        Response.Redirect("Project.aspx")

ErrorHandler:

    End Sub

    Private Sub SteeringCommitteeList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SteeringCommitteeList.SelectedIndexChanged
        Committee.Text = SteeringCommitteeList.SelectedItem.Text
    End Sub

    ''' <summary>
    ''' This is the first step of a two-step delete. It only checks the selection and the user's
    ''' permission, then swaps the Delete button for the Yes and No confirmation buttons.
    ''' </summary>
    Private Sub Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Delete.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        'Make sure a project has been selected.
        If IsNothing(DBID.Text) = True Or Trim(DBID.Text).length = 0 Then
            ' The message is sent as a client-side VBScript MsgBox inside the ErrorMessage label,
            ' so it pops up when the page renders.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " Please select a Project to delete.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"

            Exit Sub
        End If

        ' Single quotes in the login ID are doubled, so the value can sit inside a quoted SQL
        ' string literal.
        If CheckPermissions(Replace(Session.Item("LoginID"), "'", "''"), "Delete", "Project") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " You do not have permission to delete a Project.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"

            Exit Sub
        End If

        Delete.Text = Application.Item(Session.Item("Language") & " Are you sure?")
        Delete.Enabled = False
        Yes.Enabled = True
        No.Enabled = True

ErrorHandler:

    End Sub

    Private Sub ProjectPlayerList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProjectPlayerList.SelectedIndexChanged
        ProjectPlayer.Text = ProjectPlayerList.SelectedItem.Text
    End Sub

    ''' <summary>
    ''' Pending edits are saved before leaving the page. Each navigation handler below follows the
    ''' same save-then-redirect pattern.
    ''' </summary>
    Private Sub Worklog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Worklog.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()

        Response.Redirect("ProjectWorklog.aspx")

ErrorHandler:

    End Sub

    Private Sub ProjectConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProjectConsole.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()

        Response.Redirect("ProjectConsole.aspx")

ErrorHandler:

    End Sub

    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()

        Response.Redirect("ProjectDependencies.aspx")

ErrorHandler:

    End Sub

    Private Sub Dependencies_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Dependencies.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()

        Response.Redirect("ProjectDependencies.aspx")

ErrorHandler:

    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()

        Response.Redirect("ChangePassword.aspx")

ErrorHandler:

    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' The permission check runs before SaveDirtyData. A user without Read permission therefore
        ' gets only the message, and nothing is saved and no redirect happens.
        If CheckPermissions(Replace(Session.Item("LoginID"), "'", "''"), "Read", "Project") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  """ & "You do not have permission to Read Project information. " & """, vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"

            Exit Sub
        End If

        SaveDirtyData()
        Session.Remove("OpenProjectRedirect")
        ' This flag tells ProjectSearch.aspx it was opened from this page. Removing the stored
        ' grid page index makes the search results start on their first page.
        Session.Add("OpenProjectRedirect", "True")
        Session.Remove("ProjectSearchDatagridPage")

        Response.Redirect("ProjectSearch.aspx")

ErrorHandler:

    End Sub

    ''' <summary>
    ''' Adds a startup script that focuses the control on the client through its rendered ClientID.
    ''' The fixed "FocusScript" key means only the first registration in a request is kept.
    ''' </summary>
    Private Sub SetFocus(ByVal ctrl As System.Web.UI.Control)
        Dim focusScript As String = "<script language='javascript'>" & _
                                    "document.getElementById('" + ctrl.ClientID + "').focus();</script>"

        Page.RegisterStartupScript("FocusScript", focusScript)
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        ' Unlike the other navigation handlers, this one redirects without calling SaveDirtyData.
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
