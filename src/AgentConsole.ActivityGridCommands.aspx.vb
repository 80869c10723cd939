' Handles the agent console's grid and link-button events by writing flags and record keys into
' session state and then redirecting to the page that reads them. The three link buttons each
' require read permission on the Incident module before they set their flags. A denial renders a
' client-side message box into ErrorMessage and keeps the user on the page. SortResults and
' DataGrid1_Paged store the sort column, direction, column position and page index in session,
' then call BindData so the grid is rebuilt from those values. DataGrid1_Click chooses the target
' page from the command name and, for activity rows, from the type text in the row's second cell;
' it clears that module's pending edits and stores the row key as the record to lock.
Imports System.Web
Imports System.Web.UI.WebControls

Partial Public Class AgentConsole
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Both redirect flags are written explicitly rather than only removed, so a "True" left behind
    ''' by LinkButton1 cannot carry over to Search.aspx. Removing SearchDatagridPage drops any
    ''' stored grid page for the search results.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click

        'begin permissions
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
            ' The message text is an Application entry whose key is the session language followed
            ' by the English sentence; with language "EN" the lookup key is "EN You do not have
            ' permission to view the Incident Management module.". The script tag is rendered to
            ' the client as a VBScript MsgBox.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            ' Returning here leaves every session flag unchanged and skips the redirect, so the
            ' rendered script is shown on the console itself.
            Exit Sub
        End If
        'end permissions

        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "False")
        Session.Remove("SearchDatagridPage")
        Response.Redirect("Search.aspx")
    End Sub


    ''' <summary>
    ''' This mirrors LinkButton2_Click with the flags reversed: Priority1Redirect becomes "True" and
    ''' OpenIncidentRedirect becomes "False", so Search.aspx sees exactly one of them set.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click

        'begin permissions
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        'end permissions

        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "False")
        Session.Remove("SearchDatagridPage")
        Response.Redirect("Search.aspx")
    End Sub


    ''' <summary>
    ''' Creating an incident is gated by the same "Read" check used for viewing. The
    ''' StartNewIncident flag is the only state passed to Incident.aspx.
    ''' </summary>
    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click

        'begin permissions
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        'end permissions

        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
    End Sub


    ''' <summary>
    ''' Clicking the column that is already the sort column flips the direction. Clicking a
    ''' different column keeps the stored direction and changes only the column. Example: stored C3
    ''' with Desc; clicking C3 gives Asc, while clicking C4 gives C4 with Desc.
    ''' </summary>
    Sub SortResults(ByVal sender As Object, ByVal e As DataGridSortCommandEventArgs)
        ' The error trap is installed only when Tracing is "False". Otherwise runtime errors
        ' propagate to the caller.
        If Session("Tracing") = "False" Then
            On Error GoTo Err_
        End If

        If Session("AgentConsoleSortColumn") = e.SortExpression Then
            ' Any stored order other than "Desc", including none at all, turns into "Desc" on a
            ' repeated click.
            If Session("AgentConsoleSortOrder") = "Desc" Then
                Session.Remove("AgentConsoleSortOrder")
                Session.Add("AgentConsoleSortOrder", "Asc")
            Else
                Session.Remove("AgentConsoleSortOrder")
                Session.Add("AgentConsoleSortOrder", "Desc")
            End If
        End If

        Session.Remove("AgentConsoleSortColumn")
        Session.Add("AgentConsoleSortColumn", e.SortExpression)
        ' The column number is removed first and then re-added by at most one matching branch
        ' below. A sort expression not listed for the current view leaves no number stored. Each
        ' number is that expression's position in the view's column order; for example, C8 is 3
        ' under AllActivities but 1 under the incident views.
        Session.Remove("AgentConsoleSortColumnNumber")
        If Session("ConsoleSearchCriteria") = "AllActivities" Then
            If Session("AgentConsoleSortColumn") = "C1" Then
                Session.Add("AgentConsoleSortColumnNumber", 0)
            End If
            If Session("AgentConsoleSortColumn") = "C3" Then
                Session.Add("AgentConsoleSortColumnNumber", 1)
            End If
            If Session("AgentConsoleSortColumn") = "C4" Then
                Session.Add("AgentConsoleSortColumnNumber", 2)
            End If
            If Session("AgentConsoleSortColumn") = "C8" Then
                Session.Add("AgentConsoleSortColumnNumber", 3)
            End If
            If Session("AgentConsoleSortColumn") = "C6" Then
                Session.Add("AgentConsoleSortColumnNumber", 4)
            End If
            If Session("AgentConsoleSortColumn") = "C5" Then
                Session.Add("AgentConsoleSortColumnNumber", 5)
            End If
            If Session("AgentConsoleSortColumn") = "C2" Then
                Session.Add("AgentConsoleSortColumnNumber", 6)
            End If
        End If

        ' The two incident views share positions 0 through 6. My Groups Open Incidents adds C9 at
        ' 7, which pushes C7 to 8, while Incidents puts C7 at 7.
        If Session("ConsoleSearchCriteria") = "My Groups Open Incidents" Or Session("ConsoleSearchCriteria") = "Incidents" Then
            If Session("AgentConsoleSortColumn") = "C1" Then
                Session.Add("AgentConsoleSortColumnNumber", 0)
            End If
            If Session("AgentConsoleSortColumn") = "C8" Then
                Session.Add("AgentConsoleSortColumnNumber", 1)
            End If
            If Session("AgentConsoleSortColumn") = "C2" Then
                Session.Add("AgentConsoleSortColumnNumber", 2)
            End If
            If Session("AgentConsoleSortColumn") = "C6" Then
                Session.Add("AgentConsoleSortColumnNumber", 3)
            End If
            If Session("AgentConsoleSortColumn") = "C3" Then
                Session.Add("AgentConsoleSortColumnNumber", 4)
            End If
            If Session("AgentConsoleSortColumn") = "C4" Then
                Session.Add("AgentConsoleSortColumnNumber", 5)
            End If
            If Session("AgentConsoleSortColumn") = "C5" Then
                Session.Add("AgentConsoleSortColumnNumber", 6)
            End If
            If Session("ConsoleSearchCriteria") = "My Groups Open Incidents" Then
                If Session("AgentConsoleSortColumn") = "C9" Then
                    Session.Add("AgentConsoleSortColumnNumber", 7)
                End If
                If Session("AgentConsoleSortColumn") = "C7" Then
                    Session.Add("AgentConsoleSortColumnNumber", 8)
                End If
            Else
                If Session("AgentConsoleSortColumn") = "C7" Then
                    Session.Add("AgentConsoleSortColumnNumber", 7)
                End If
            End If
        End If

        ' In this view C9 takes position 5, and C2 moves to the last position, 7.
        If Session("ConsoleSearchCriteria") = "UnAssigned Activities" Then
            If Session("AgentConsoleSortColumn") = "C1" Then
                Session.Add("AgentConsoleSortColumnNumber", 0)
            End If
            If Session("AgentConsoleSortColumn") = "C3" Then
                Session.Add("AgentConsoleSortColumnNumber", 1)
            End If
            If Session("AgentConsoleSortColumn") = "C4" Then
                Session.Add("AgentConsoleSortColumnNumber", 2)
            End If
            If Session("AgentConsoleSortColumn") = "C8" Then
                Session.Add("AgentConsoleSortColumnNumber", 3)
            End If
            If Session("AgentConsoleSortColumn") = "C5" Then
                Session.Add("AgentConsoleSortColumnNumber", 4)
            End If
            If Session("AgentConsoleSortColumn") = "C9" Then
                Session.Add("AgentConsoleSortColumnNumber", 5)
            End If
            If Session("AgentConsoleSortColumn") = "C6" Then
                Session.Add("AgentConsoleSortColumnNumber", 6)
            End If
            If Session("AgentConsoleSortColumn") = "C2" Then
                Session.Add("AgentConsoleSortColumnNumber", 7)
            End If
        End If

        ' BindData runs only after all the session writes, so it rebuilds the grid with the new
        ' column, order and number.
        BindData()

        Exit Sub
' Errors trapped above jump here and end the handler with no message and no rebind.
Err_:
    End Sub

    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        ' The new page index is applied to the grid before BindData and also saved in session, so
        ' the chosen page outlives this postback.
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("AgentConsolePageIndex")
        Session.Add("AgentConsolePageIndex", DataGrid1.CurrentPageIndex)
        BindData()
    End Sub


    Sub DataGrid1_Click(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)
        Dim ItemDataKey As String
        Dim IncidentDBTimestamp As Date

        ' DateDiff in seconds from the application timestamp to this session's search timestamp is
        ' negative when the results are older. Example: application 10:05:00 and results 10:04:30
        ' give -30, so they are stale. Stale results block the open only when the current session
        ' differs from IncidentSubmitterSessionID; the matching session proceeds.
        IncidentDBTimestamp = CType(Application("IncidentDBTimestamp"), Date)

        'ViewItem button was selected
        If CStr(e.CommandName) = "C1_Click" Then
            'Start lockout code
            If DateDiff(DateInterval.Second, IncidentDBTimestamp, CType(Session("IncidentSearchResultsTimestamp"), Date)) < 0 Then
                'Search Result date is older than last refresh
                If Not CurrentSession.Equals(Application("IncidentSubmitterSessionID")) Then
                    ' The grid is rebound and stamped with Now, so the next click passes the
                    ' check. The handler exits without opening anything, because row positions may
                    ' now point to different records.
                    BindData()
                    Session.Remove("IncidentSearchResultsTimestamp")
                    Session.Add("IncidentSearchResultsTimestamp", Now)
                    NumFoundLabel.Text = "Sorry, the Search Results were out of date and have been refreshed. Please re-select your entry."
                    Exit Sub
                End If
                'End stop code
            End If

            ' The key is read from DataKeys at the clicked row's index, so it matches the rows as
            ' they were bound when the click was posted.
            ItemDataKey = CStr(DataGrid1.DataKeys.Item(CInt(e.Item.ItemIndex)))
            ' C1_Click opens a record only in the two incident views. In every other view, nothing
            ' further happens after the timestamp check.
            If Session("ConsoleSearchCriteria") = "Incidents" Or Session("ConsoleSearchCriteria") = "My Groups Open Incidents" Then
                ClearDirtyData()
                Session.Remove("RecordLockIncidentIDTryAndGetLock")
                Session.Add("RecordLockIncidentIDTryAndGetLock", ItemDataKey)
                Session.Remove("RecordLockIncidentIDTryAndGetLock")
                Session.Add("RecordLockIncidentIDTryAndGetLock", ItemDataKey)
                ' Removing IncidentLocked and the worklog highlight and lock keys means
                ' Incident.aspx starts without lock or worklog state from a previously opened
                ' record.
                Session.Remove("IncidentLocked")
                'Remove the worklog session vars
                Session.Remove("HighlightedWorklogEntry")
                Session.Remove("HighlightedWorklogDate")
                Session.Remove("HighlightedWorklogDuration")
                Session.Remove("HighlightedWorklog")
                Session.Remove("RecordLockWorklogID")
                ' Response.Redirect with one argument ends the response, so the ActivityItemID
                ' block below never runs after this line.
                Response.Redirect("Incident.aspx")
            End If
        End If


        'This event handles all of the activity item ID lookups
        If CStr(e.CommandName) = "ActivityItemID_Click" Then
            ' The record type is the text of cell index 1 and must exactly match one of the
            ' strings below. An unmatched type leads to no redirect, and the handler simply
            ' returns.
            ItemDataKey = CStr(DataGrid1.DataKeys.Item(CInt(e.Item.ItemIndex)))
            If CStr(e.Item.Cells(1).Text) = "ProjectItem" Then
                Session.Remove("HighlightedProjectItemID")
                ' The highlight stores the row index, while the lock key stores the data key; the
                ' two differ whenever keys are not sequential row numbers.
                Session.Add("HighlightedProjectItemID", e.Item.ItemIndex)
                Session.Remove("RecordLockProjectItemID")
                Session.Add("RecordLockProjectItemID", ItemDataKey)
                Response.Redirect("ProjectItems.aspx")
            End If
            If CStr(e.Item.Cells(1).Text) = "Incident" Then
                ClearIncidentDirtyData()
                Session.Remove("RecordLockIncidentIDTryAndGetLock")
                Session.Add("RecordLockIncidentIDTryAndGetLock", ItemDataKey)
                Session.Remove("IncidentLocked")
                'remove worklog session vars
                Session.Remove("HighlightedWorklogEntry")
                Session.Remove("HighlightedWorklogDate")
                Session.Remove("HighlightedWorklogDuration")
                Session.Remove("HighlightedWorklog")
                Session.Remove("RecordLockWorklogID")
                ' Unlike the C1_Click path, this branch also clears both search redirect flags
                ' that the link buttons set.
                Session.Remove("Priority1Redirect")
                Session.Remove("OpenIncidentRedirect")
                Response.Redirect("Incident.aspx")
            End If
            If CStr(e.Item.Cells(1).Text) = "Problem" Then
                ' Problem, KnownError and Requisition follow the Incident pattern: each clears its
                ' own pending edits, stores its own lock key and locked flag, and clears the
                ' shared worklog keys.
                ClearProblemDirtyData()
                Session.Remove("RecordLockProblemIDTryAndGetLock")
                Session.Add("RecordLockProblemIDTryAndGetLock", ItemDataKey)
                Session.Remove("ProblemLocked")
                'remove worklog session vars
                Session.Remove("HighlightedWorklogEntry")
                Session.Remove("HighlightedWorklogDate")
                Session.Remove("HighlightedWorklogDuration")
                Session.Remove("HighlightedWorklog")
                Session.Remove("RecordLockWorklogID")
                Session.Remove("Priority1Redirect")
                Session.Remove("OpenProblemRedirect")
                Response.Redirect("Problem.aspx")
            End If
            If CStr(e.Item.Cells(1).Text) = "KnownError" Then
                ClearKnownErrorDirtyData()
                Session.Remove("RecordLockKnownErrorIDTryAndGetLock")
                Session.Add("RecordLockKnownErrorIDTryAndGetLock", ItemDataKey)
                Session.Remove("KnownErrorLocked")
                'remove worklog session vars
                Session.Remove("HighlightedWorklogEntry")
                Session.Remove("HighlightedWorklogDate")
                Session.Remove("HighlightedWorklogDuration")
                Session.Remove("HighlightedWorklog")
                Session.Remove("RecordLockWorklogID")
                Session.Remove("Priority1Redirect")
                Session.Remove("OpenKnownErrorRedirect")
                Response.Redirect("KnownError.aspx")
            End If
            If CStr(e.Item.Cells(1).Text) = "Requisition" Then
                ClearRequisitionDirtyData()
                Session.Remove("RecordLockRequisitionIDTryAndGetLock")
                Session.Add("RecordLockRequisitionIDTryAndGetLock", ItemDataKey)
                Session.Remove("RequisitionLocked")
                'remove worklog session vars
                Session.Remove("HighlightedWorklogEntry")
                Session.Remove("HighlightedWorklogDate")
                Session.Remove("HighlightedWorklogDuration")
                Session.Remove("HighlightedWorklog")
                Session.Remove("RecordLockWorklogID")
                Response.Redirect("Requisition.aspx")
            End If
            If CStr(e.Item.Cells(1).Text) = "Change" Then
                ' Change and Task only clear their own pending data and set the lock key. They
                ' leave the worklog and redirect keys untouched.
                ClearDirtyChangeData()
                Session.Remove("RecordLockChangeIDTryAndGetLock")
                Session.Add("RecordLockChangeIDTryAndGetLock", ItemDataKey)
                Response.Redirect("Change.aspx")
            End If
            If CStr(e.Item.Cells(1).Text) = "Task" Then
                ClearDirtyTaskData()
                Session.Remove("RecordLockTaskIDTryAndGetLock")
                Session.Add("RecordLockTaskIDTryAndGetLock", ItemDataKey)
                Response.Redirect("Task.aspx")
            End If
        End If
    End Sub


End Class
