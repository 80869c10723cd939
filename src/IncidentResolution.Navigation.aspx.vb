Imports System
Imports ADODB
Partial Public Class IncidentResolution
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Every handler in this file opens with this guard. When Tracing is "False", an error jumps to
    ''' the empty ErrorHandler label at the end, so it is dropped and the page carries on; with any
    ''' other value, errors propagate.
    ''' </summary>
    Private Sub Logout_Click(sender As Object, e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' The session is abandoned before the redirect, so none of its values, including unsaved
        ' resolution fields, follow the user to the login page. Abandon takes effect at the end of
        ' the request.
        Session.Abandon()
        Response.Redirect("Login.aspx")
' Redirect ends the request by raising ThreadAbortException, and under On Error that also lands on
' this empty label.
ErrorHandler:
    End Sub

    Private Sub MainConsole_Click(sender As Object, e As System.EventArgs) Handles MainConsole.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' Unsaved resolution fields are copied to session before leaving, so RestoreDirtyData can
        ' refill the form when the user comes back.
        SaveDirtyData()
        ' The target is whatever page name Session("ConsolePage") holds.
        Response.Redirect(Session("ConsolePage"))
ErrorHandler:
    End Sub

    Private Sub Associations_Click(sender As Object, e As System.EventArgs) Handles Associations.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("IncidentAssociations.aspx")
ErrorHandler:
    End Sub

    Private Sub ChangeSettings_Click(sender As Object, e As System.EventArgs) Handles ChangeSettings.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")
ErrorHandler:
    End Sub

    Private Sub SearchButton_Click(sender As Object, e As System.EventArgs) Handles SearchButton.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("Search.aspx")
ErrorHandler:
    End Sub

    Private Sub DeleteWorklog_Click(sender As Object, e As System.EventArgs) Handles DeleteWorklog.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' This is the first step of a two-click delete. The button turns into a disabled "Are you
        ' sure?" prompt and Yes and No are enabled; Yes_Click then performs the delete and
        ' No_Click restores the button. The prompt text is fixed English, not looked up in the
        ' Application table.
        DeleteWorklog.Text = "Are you sure?"
        DeleteWorklog.Enabled = False
        Yes.Enabled = True
        No.Enabled = True
ErrorHandler:
    End Sub

    Private Sub Yes_Click(sender As Object, e As System.EventArgs) Handles Yes.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Dim User As String
        ' This array is passed to EAUpdate like the one in AddResolution_Click, but here
        ' CallDuration sits at index 4, while AddResolution_Click writes it at index 12.
        Dim updatestring(255)
        Dim lastModifiedText As String
        Dim DBIDstring As String
        Dim RecordID
        Dim bizObject
        Dim Result
        Dim currentTime As Date
        ' Deleting does not remove a row. It blanks every resolution column of the Incident row,
        ' setting text columns to empty strings and KBID, duration and dates to NULL. Status and
        ' the other incident columns are left as they are.
        updatestring(0) = "ResolutionSummary = ''"
        updatestring(1) = "WorkAround = ''"
        updatestring(2) = "KnownError = ''"
        updatestring(3) = "KBID = NULL"
        updatestring(4) = "CallDuration = NULL"
        updatestring(5) = "RootCause = ''"
        updatestring(6) = "ClosureSource = ''"
        updatestring(7) = "ResolutionDate = NULL"
        updatestring(8) = "WorkAroundDate = NULL"
        currentTime = Now()
        ' Same minute-precision stamp as the save path, with unpadded parts.
        lastModifiedText = Year(currentTime) & "-" & Month(currentTime) & "-" & Day(currentTime) & " " & Hour(currentTime) & ":" & Minute(currentTime)
        updatestring(9) = "LastModifiedDate = '" & lastModifiedText & "'"
        updatestring(10) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
        User = Session("LoginID")
        ' Val keeps the WHERE clause numeric: "57x" gives 57 and empty text gives 0.
        DBIDstring = "IncidentID = " & Val(DBID.Text)
        RecordID = DBID.Text
        bizObject = CreateObject("BizClass.NET")
        Result = bizObject.EAUpdate(RecordID, "Incident", DBIDstring, User, updatestring, _
            Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        ' Session copies are cleared too, so a later RestoreDirtyData cannot put the deleted
        ' values back into the form.
        ClearDirtyData()
        DeleteWorklog.Text = Application(Session("Language") & " Delete Resolution")
        ' The delete button stays disabled after a delete, whereas No_Click enables it again.
        DeleteWorklog.Enabled = False
        Yes.Enabled = False
        No.Enabled = False
        WorklogLabel.Text = Application(Session("Language") & " Resolution") & " " & _
                Application(Session("Language") & " for Incident") & " " & Session("RecordLockIncidentID")
        Response.Redirect("IncidentResolution.aspx")
ErrorHandler:
    End Sub

    Private Sub No_Click(sender As Object, e As System.EventArgs) Handles No.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' Cancelling restores the translated caption, re-enables the delete button and disables
        ' Yes and No, returning to the state before DeleteWorklog_Click.
        DeleteWorklog.Text = Application(Session("Language") & " Delete Resolution")
        DeleteWorklog.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
ErrorHandler:
    End Sub

    Private Sub ClearWorklog_Click(sender As Object, e As System.EventArgs) Handles ClearWorklog.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' Clearing touches only the form and the session copies, and the database keeps its values
        ' until AddResolution_Click saves. Delete is left disabled afterwards.
        DeleteWorklog.Enabled = False
        DeleteWorklog.Text = Application(Session("Language") & " Delete Resolution")
        WorkAround.Text = ""
        WorklogDate.Text = ""
        ProblemDuration.Text = ""
        WorkAroundDate.Text = ""
        ResolutionDescription.Text = ""
        KnownErrorCreated.Text = ""
        KnowledgebaseEntry.Text = ""
        ' Item 0 of each list is renamed to a single space and selected. This undoes the saved
        ' text RestoreDirtyData writes into item 0, and AddResolution_Click stores a single-space
        ' selection as an empty string.
        RootCause.Items(0).Text = " "
        RootCause.SelectedIndex = 0
        ClosureSource.Items(0).Text = " "
        ClosureSource.SelectedIndex = 0
        WorklogLabel.Text = Application(Session("Language") & " Resolution") & " " & _
                        Application(Session("Language") & " for Incident") & " " & Session("RecordLockIncidentID")
        ClearDirtyData()
ErrorHandler:
    End Sub

    Private Sub LinkButton3_Click(sender As Object, e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' StartNewIncident is replaced with "True" before the redirect to Incident.aspx, and the
        ' saved resolution fields are left in session.
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
ErrorHandler:
    End Sub

    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, _
        ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' LDAP logins are checked under a shared name, "LDAP-Agent" or "LDAP-Contact", instead of
        ' the AgentID passed in. Every login of one LDAP type therefore gets the same answer.
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If
        Dim bizObject
        bizObject = CreateObject("BizClass.NET")
        Dim CheckResult As Boolean
        CheckResult = bizObject.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), _
            Session.SessionID)
        ' If an error is caught before this assignment, the function ends at ErrorHandler and
        ' returns its default False, so a failed check denies the permission.
        CheckPermissions = CheckResult
        bizObject = Nothing
ErrorHandler:
    End Function

    Public Sub SaveDirtyData()
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        'save fields in session variables in case we need to refresh the page
        If Not IsNothing(ResolutionDescription.Text) Then
            ' Remove then Add replaces any copy left by an earlier save. The nine keys written
            ' here are the same nine that RestoreDirtyData reads and ClearDirtyData removes.
            Session.Remove("IncidentResolution")
            Session.Add("IncidentResolution", ResolutionDescription.Text)
        End If
        If Not IsNothing(ProblemDuration.Text) Then
            Session.Remove("IncidentProblemDuration")
            Session.Add("IncidentProblemDuration", ProblemDuration.Text)
        End If
        If Not IsNothing(WorklogDate.Text) Then
            Session.Remove("IncidentResolutionDate")
            Session.Add("IncidentResolutionDate", WorklogDate.Text)
        End If
        If Not IsNothing(WorkAround.Text) Then
            Session.Remove("IncidentWorkAround")
            Session.Add("IncidentWorkAround", WorkAround.Text)
        End If
        If Not IsNothing(WorkAroundDate.Text) Then
            Session.Remove("IncidentWorkAroundDate")
            Session.Add("IncidentWorkAroundDate", WorkAroundDate.Text)
        End If
        ' A list is saved by the text of its selected item, not its index or value. With nothing
        ' selected, any earlier copy stays in session.
        If Not IsNothing(RootCause.SelectedItem) Then
            Session.Remove("IncidentRootCause")
            Session.Add("IncidentRootCause", RootCause.SelectedItem.Text)
        End If
        If Not IsNothing(ClosureSource.SelectedItem) Then
            Session.Remove("IncidentClosureSource")
            Session.Add("IncidentClosureSource", ClosureSource.SelectedItem.Text)
        End If
        If Not IsNothing(KnowledgebaseEntry.Text) Then
            Session.Remove("IncidentKnowledgebaseEntry")
            Session.Add("IncidentKnowledgebaseEntry", KnowledgebaseEntry.Text)
        End If
        If Not IsNothing(KnownErrorCreated.Text) Then
            Session.Remove("IncidentKnownErrorCreated")
            Session.Add("IncidentKnownErrorCreated", KnownErrorCreated.Text)
        End If
ErrorHandler:
    End Sub

    Public Sub RestoreDirtyData()
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        'reset the fields back to the session values before the page refresh
        If Not IsNothing(Session("IncidentResolution")) Then
            ' Only keys present in session are written back, so a field with no saved copy keeps
            ' what the page already holds.
            ResolutionDescription.Text = Session("IncidentResolution")
        End If
        If Not IsNothing(Session("IncidentResolutionDate")) Then
            WorklogDate.Text = Session("IncidentResolutionDate")
        End If
        If Not IsNothing(Session("IncidentProblemDuration")) Then
            ProblemDuration.Text = Session("IncidentProblemDuration")
        End If
        If Not IsNothing(Session("IncidentKnownErrorCreated")) Then
            KnownErrorCreated.Text = Session("IncidentKnownErrorCreated")
        End If
        If Not IsNothing(Session("IncidentKnowledgebaseEntry")) Then
            KnowledgebaseEntry.Text = Session("IncidentKnowledgebaseEntry")
        End If
        If Not IsNothing(Session("IncidentRootCause")) Then
            ' A list is not reselected by value. Item 0 is selected and its text is replaced by
            ' the saved text, after adding a single-space item if the list is empty, so a saved
            ' "Hardware" appears as the first entry whatever item 0 was.
            If RootCause.Items.Count < 1 Then RootCause.Items.Add(" ")
            RootCause.SelectedIndex = 0
            RootCause.SelectedItem.Text = Session("IncidentRootCause")
        End If
        If Not IsNothing(Session("IncidentClosureSource")) Then
            If ClosureSource.Items.Count < 1 Then ClosureSource.Items.Add(" ")
            ClosureSource.SelectedIndex = 0
            ClosureSource.SelectedItem.Text = Session("IncidentClosureSource")
        End If
        If Not IsNothing(Session("IncidentWorkAroundDate")) Then
            WorkAroundDate.Text = Session("IncidentWorkAroundDate")
        End If
        If Not IsNothing(Session("IncidentWorkAround")) Then
            WorkAround.Text = Session("IncidentWorkAround")
        End If
ErrorHandler:
    End Sub

    Public Sub ClearDirtyData()
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' Removing an absent key does nothing, so this can run whether or not SaveDirtyData ran
        ' first.
        Session.Remove("IncidentResolution")
        Session.Remove("IncidentResolutionDate")
        Session.Remove("IncidentWorkAround")
        Session.Remove("IncidentProblemDuration")
        Session.Remove("IncidentRootCause")
        Session.Remove("IncidentClosureSource")
        Session.Remove("IncidentKnownErrorCreated")
        Session.Remove("IncidentKnowledgebaseEntry")
        Session.Remove("IncidentWorkAroundDate")
ErrorHandler:
    End Sub

    Private Sub ChangePassword_Click(sender As Object, e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")
ErrorHandler:
    End Sub

    Private Sub ProblemButton_Click(sender As Object, e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("Problem.aspx")
ErrorHandler:
    End Sub

    Private Sub ChangeConsole_Click(sender As Object, e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("ChangeConsole.aspx")
ErrorHandler:
    End Sub

    Private Sub ImpactedAreas_Click(sender As Object, e As System.EventArgs) Handles ImpactedAreas.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("IncidentImpactedAreas.aspx")
ErrorHandler:
    End Sub

    Private Sub AttachmentsButton_Click(sender As Object, e As System.EventArgs) Handles AttachmentsButton.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("Attachments.aspx")
ErrorHandler:
    End Sub

    Private Sub AuditButton_Click(sender As Object, e As System.EventArgs) Handles AuditButton.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("Audit.aspx")
ErrorHandler:
    End Sub

    Private Sub MyChangeRequests_Click(sender As Object, e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("ProblemSearch.aspx")
ErrorHandler:
    End Sub

    Private Sub NewChangeRequest_Click(sender As Object, e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' Unlike NewProblemRequest_Click, this clears the saved resolution fields before
        ' StartNewProblem is set, so they are not restored later.
        ClearDirtyData()
        Session.Remove("StartNewProblem")
        Session.Add("StartNewProblem", "True")
        Response.Redirect("Problem.aspx")
ErrorHandler:
    End Sub

    Private Sub ResolutionButton_Click(sender As Object, e As System.EventArgs) Handles ResolutionButton.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' The session copies are dropped before reloading, so RestoreDirtyData finds nothing to
        ' put back.
        ClearDirtyData()
        Response.Redirect("IncidentResolution.aspx")
ErrorHandler:
    End Sub

    Private Sub IncidentConsole_Click(sender As Object, e As System.EventArgs) Handles IncidentConsole.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("IncidentConsole.aspx")
ErrorHandler:
    End Sub

    Private Sub MyProblemRequests_Click(sender As Object, e As System.EventArgs) Handles MyProblemRequests.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "False")
        ' Besides the two flags that MyOpenIncidents_Click also sets, this removes
        ' SearchDatagridPage, which MyOpenIncidents_Click leaves in place.
        Session.Remove("SearchDatagridPage")
        Response.Redirect("Search.aspx")
ErrorHandler:
    End Sub

    Private Sub MyOpenIncidents_Click(sender As Object, e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "False")
        Response.Redirect("Search.aspx")
ErrorHandler:
    End Sub

    Private Sub NewProblemRequest_Click(sender As Object, e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Session.Remove("StartNewProblem")
        Session.Add("StartNewProblem", "True")
        Response.Redirect("Problem.aspx")
ErrorHandler:
    End Sub
End Class
