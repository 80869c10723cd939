Partial Public Class ProjectPhases
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

#End Region

    ''' <summary>
    ''' Resets the phase form and grid, then discards the pending unsaved-change state.
    ''' </summary>
    Private Sub Clear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Clear.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Clear_Info()

        'Clear DirtyData 
        Call ClearDirtyData()
        Exit Sub
ErrorHandler:
        ' A trapped error sends the user to the error page, with the description and source placed
        ' in the query string.
        Response.Redirect("ApplicationError.aspx?Details=" & Err.Description & " Location= " & Err.Source)
    End Sub

    ''' <summary>
    ''' Blanks every field, resets the delete buttons, and reloads the grid filtered to the current
    ''' project on its first page.
    ''' </summary>
    Private Sub Clear_Info()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        DBID.Text = ""
        ErrorMessage.Text = ""
        Name.Text = ""
        Description.Text = ""
        Sequence.Text = ""
        Duration.Text = ""
        ProjectedCost.Text = ""
        CurrentCost.Text = ""
        ActualCost.Text = ""
        PercentageCompleted.Text = ""
        ProposedStart.Text = ""
        ActualStart.Text = ""
        ProposedEnd.Text = ""
        ActualEnd.Text = ""
        Deadline.Text = ""
        Tier2.Text = ""
        Tier3.Text = ""
        Tier4.Text = ""
        Comments.Text = ""

        ' Index 0 is selected first so that SelectedItem is not Nothing when its display text is
        ' blanked on the next line.
        Status.SelectedIndex = 0
        Status.SelectedItem.Text = ""

        ' Captions come from the "Item" entry in application state, indexed by the session
        ' language, a space and the English phrase.
        Delete.Text = Application("Item")(Session("Language") & " Delete")
        Delete.Enabled = False
        No.Enabled = False
        Yes.Enabled = False

        ProjectPhaseCategorizationID.Text = ""

        Session.Remove("RecordLockProjectPhaseID")
        Session.Remove("HighlightedProjectPhaseID")
        Session.Remove("ProjectPhaseSearchCriteria")
        ' The phase list is limited to the project whose ID is held in RecordLockProjectID.
        Session.Add("ProjectPhaseSearchCriteria", "ProjectID = " & Session("RecordLockProjectID"))

        Save.Text = Application("Item")(Session("Language") & " Save")

        Session.Remove("ProjectPhasePageIndex")
        ' The page index is reset before BindData, so the rebound grid shows page 1.
        DataGrid1.CurrentPageIndex = 0

        Call BindData()

        ' Clears the phase name remembered from the last load, which Yes_Click prefers over the
        ' Name field.
        Session.Remove("OriginalPhaseName")

        Exit Sub
ErrorHandler:
        Response.Redirect("ApplicationError.aspx?Details=" & Err.Description & " Location= " & Err.Source)
    End Sub

    ''' <summary>
    ''' Checks that a phase is selected and that the user has the Delete right before switching to
    ''' the Yes/No confirmation.
    ''' </summary>
    Private Sub Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Delete.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler


        ' Or evaluates both sides, and a blank or whitespace-only ID stops the delete here.
        If IsNothing(DBID.Text) Or Trim(DBID.Text).Length = 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application("Item")(Session("Language") & " Please select a Phase to delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Project") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application("Item")(Session("Language") & " You do not have permission to delete a Project.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        Delete.Text = Application("Item")(Session("Language") & " Are you sure?")
        Delete.Enabled = False
        Yes.Enabled = True
        No.Enabled = True

        Exit Sub
ErrorHandler:
        Response.Redirect("ApplicationError.aspx?Details=" & Err.Description & " Location= " & Err.Source)
    End Sub

    ''' <summary>
    ''' Returns the business object's verdict. LDAP logins are checked under a shared role name
    ''' instead of their own ID, so LoginType "LDAP-Agent" is checked as "LDAP-Agent".
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If
        Dim objBiz = CreateObject("EasyAccess.biz")
        CheckPermissions = objBiz.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objBiz = Nothing

        Exit Function
ErrorHandler:
        ' After a trapped error the function redirects, and its result keeps the Boolean default
        ' False.
        Response.Redirect("ApplicationError.aspx?Details=" & Err.Description & " Location= " & Err.Source)
    End Function

    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' An expired session goes to the login page before any button state changes.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
            Exit Sub
        End If

        Delete.Text = Application("Item")(Session("Language") & " Delete")
        Delete.Enabled = True
        No.Enabled = False
        Yes.Enabled = False

        Exit Sub
ErrorHandler:
        Response.Redirect("ApplicationError.aspx?Details=" & Err.Description & " Location= " & Err.Source)
    End Sub

    ''' <summary>
    ''' Deletes the phase row, then the categorizations tied to the phase name, then blanks that
    ''' phase on project items. After that it resets the form and the pending-change state.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
            Exit Sub
        End If

        ' Val of a blank or non-numeric ID gives 0.
        Dim CriteriaString As String = "ProjectPhaseID = " & Val(Trim(DBID.Text))
        Dim objBiz = CreateObject("EasyAccess.biz")
        Dim DeleteCount = objBiz.EADelete("ProjectPhase", CriteriaString, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objBiz = Nothing

        'delete all project dependencies that are related to the phase name
        Dim StoredPhaseName As String = Name.Text
        ' Prefers the name stored when the phase was loaded, since the Name field may have been
        ' edited since then.
        If Not Session("OriginalPhaseName") Is Nothing Then StoredPhaseName = Session("OriginalPhaseName")
        objBiz = CreateObject("EasyAccess.biz")
        ' Removes categorization rows whose Product equals the session's ProjectTier1 value and
        ' whose Version equals the phase name. Single quotes are doubled in both values.
        Dim ProjectDependenciesDeleteCount = objBiz.EADelete("Categorizations", "Product = '" & Replace(Session("ProjectTier1"), "'", "''") & "' And Version = '" & Replace(StoredPhaseName, "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
        objBiz = Nothing

        objBiz = CreateObject("EasyAccess.biz")
        ' The update matches on phase name alone, so every ProjectItem row with that ProjectPhase
        ' gets its ProjectPhase and Tier2 blanked.
        Dim ProjectPhaseNameDeleteCount = objBiz.EASQL("Update ProjectItem Set ProjectPhase = '', Tier2 = '' where ProjectPhase = '" & Replace(StoredPhaseName, "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
        objBiz = Nothing



        'Clear DirtyData 
        Call Session.Remove("RecordLockProjectPhaseID")
        ' Clear_Info below resets the same session keys and page index again.
        Call Session.Remove("HighlightedProjectPhaseID")
        Call Session.Remove("ProjectPhaseSearchCriteria")
        Session.Add("ProjectPhaseSearchCriteria", "ProjectID = " & Session("RecordLockProjectID"))

        Session.Remove("ProjectPhasePageIndex")
        DataGrid1.CurrentPageIndex = 0

        Call Clear_Info()

        'Clear DirtyData 
        Call ClearDirtyData()

        ' Captions and button states are set again after ClearDirtyData, leaving Delete disabled
        ' until a phase is loaded.
        Save.Text = Application("Item")(Session("Language") & " Save")
        Delete.Text = Application("Item")(Session("Language") & " Delete")
        Delete.Enabled = False
        Yes.Enabled = False
        No.Enabled = False

        Exit Sub
ErrorHandler:
        Response.Redirect("ApplicationError.aspx?Details=" & Err.Description & " Location= " & Err.Source)
    End Sub

    ''' <summary>
    ''' Saves pending edits before leaving for the tracking page. The navigation buttons below
    ''' redirect without saving.
    ''' </summary>
    Private Sub Tracking_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tracking.Click
        Call SaveDirtyData()
        Response.Redirect("ProjectTracking.aspx")
    End Sub
    Private Sub Worklog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Worklog.Click
        Response.Redirect("ProjectWorklog.aspx")
    End Sub
    Private Sub ProjectConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProjectConsole.Click
        Response.Redirect("ProjectConsole.aspx")
    End Sub

    Private Sub Dependencies_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Dependencies.Click
        Response.Redirect("ProjectDependencies.aspx")
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
