' Handles the ProjectItems results grid: sorting by column, moving between pages, and opening the
' record behind a clicked row. Sort column, sort order, page index and the highlighted row are
' kept in session keys, then BindData1 rebuilds the grid from them. A row click reads the record
' type from the row's second cell and its key from DataKeys. It stores that key under the session
' slot the matching page reads, clears leftover worklog and redirect keys, and redirects to that
' page. When Session("Tracing") is "False", errors are sent to ErrorPage.aspx, with the page name
' and message left in session.
Imports System.Data.SqlClient

Partial Class ProjectItems
    Inherits System.Web.UI.Page

#Region " SortResults "

    Public Sub SortResults(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs)
        ' Error trapping is switched on only when tracing is "False"; in any other case errors are
        ' not caught here.
        If Session("Tracing") = "False" Then
            On Error GoTo SortResults_Error
        End If

        ' Clicking the sorted column again flips the order. For example, C3 sorted Desc becomes
        ' Asc, and any other stored order, including none, becomes Desc. Clicking a different
        ' column keeps the existing order.
        If Session("ProjectItemSortColumn") = e.SortExpression Then
            If Session("ProjectItemSortOrder") = "Desc" Then
                Session.Remove("ProjectItemSortOrder")
                Session.Add("ProjectItemSortOrder", "Asc")
            Else
                Session.Remove("ProjectItemSortOrder")
                Session.Add("ProjectItemSortOrder", "Desc")
            End If
        End If

        Session.Remove("ProjectItemSortColumn")
        Session.Add("ProjectItemSortColumn", e.SortExpression)

        ' The old number is removed first, so a sort expression outside C1, C3, C6, C4 and C2
        ' leaves no column number at all. The mapping is C1→0, C3→1, C6→2, C4→3 and C2→4.
        Session.Remove("ProjectItemSortColumnNumber")
        If Session("ProjectItemSortColumn") = "C1" Then
            Session.Add("ProjectItemSortColumnNumber", 0)
        End If
        If Session("ProjectItemSortColumn") = "C3" Then
            Session.Add("ProjectItemSortColumnNumber", 1)
        End If
        If Session("ProjectItemSortColumn") = "C6" Then
            Session.Add("ProjectItemSortColumnNumber", 2)
        End If
        If Session("ProjectItemSortColumn") = "C4" Then
            Session.Add("ProjectItemSortColumnNumber", 3)
        End If
        If Session("ProjectItemSortColumn") = "C2" Then
            Session.Add("ProjectItemSortColumnNumber", 4)
        End If

        ' The grid is rebound only after all sort keys are updated.
        BindData1()

SortResults_Bye:
        Exit Sub

SortResults_Error:
        ' Records where the error happened and its text for ErrorPage.aspx to show.
        Session.Add("ErrorPage", "ProjectItems.aspx")
        Session.Add("LastError", Err.Description)
        Response.Redirect("ErrorPage.aspx")

    End Sub

#End Region

#Region " Pagination "

    Private Sub DataGrid1_Paged(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex

        Session.Remove("ProjectItemsPageIndex")
        ' The page index is kept in session so it outlasts this postback.
        Session.Add("ProjectItemsPageIndex", DataGrid1.CurrentPageIndex)

        ' The highlight holds a row index within a page (see DataGrid1_Click), so after a page
        ' change it would point at a different record.
        Session.Remove("HighlightedProjectItemID")

        BindData1()
    End Sub

#End Region

#Region " DataGrid1_Click "

    Public Sub DataGrid1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo DataGrid1_Click_Error
        End If

        If e.CommandName = "ProjectItemID_Click" Then
            Dim picked As String

            ' The key of the clicked row comes from the grid's DataKeys at the row's index on the
            ' current page.
            picked = DataGrid1.DataKeys(e.Item.ItemIndex)

            ' The second cell's text picks the record type. Each matching branch ends in a
            ' redirect, and unmatched text does nothing.
            If e.Item.Cells(1).Text = "ProjectItem" Then
                Session.Remove("HighlightedProjectItemID")
                Session.Add("HighlightedProjectItemID", e.Item.ItemIndex)
                Session.Remove("RecordLockProjectItemID")
                Session.Add("RecordLockProjectItemID", picked)
                ' Reloads this page with the row highlighted and its key set for a lock attempt.
                Response.Redirect("ProjectItems.aspx")
            End If

            If e.Item.Cells(1).Text = "Incident" Then
                ' The key goes into the TryAndGetLock slot, and the old Locked flag is removed.
                ' Worklog selection and redirect flags from any earlier record are cleared so
                ' Incident.aspx opens without them.
                ClearIncidentDirtyData()
                Session.Remove("RecordLockIncidentIDTryAndGetLock")
                Session.Add("RecordLockIncidentIDTryAndGetLock", picked)
                Session.Remove("IncidentLocked")

                Session.Remove("HighlightedWorklogEntry")
                Session.Remove("HighlightedWorklogDate")
                Session.Remove("HighlightedWorklogDuration")
                Session.Remove("HighlightedWorklog")
                Session.Remove("RecordLockWorklogID")
                Session.Remove("Priority1Redirect")
                Session.Remove("OpenIncidentRedirect")
                Response.Redirect("Incident.aspx")
            End If

            If e.Item.Cells(1).Text = "Problem" Then
                ClearProblemDirtyData()

                Session.Remove("RecordLockProblemIDTryAndGetLock")
                Session.Add("RecordLockProblemIDTryAndGetLock", picked)
                Session.Remove("ProblemLocked")

                Session.Remove("HighlightedWorklogEntry")
                Session.Remove("HighlightedWorklogDate")
                Session.Remove("HighlightedWorklogDuration")
                Session.Remove("HighlightedWorklog")
                Session.Remove("RecordLockWorklogID")
                Session.Remove("Priority1Redirect")
                Session.Remove("OpenProblemRedirect")
                Response.Redirect("Problem.aspx")
            End If

            If e.Item.Cells(1).Text = "KnownError" Then
                ClearKnownErrorDirtyData()

                Session.Remove("RecordLockKnownErrorIDTryAndGetLock")
                Session.Add("RecordLockKnownErrorIDTryAndGetLock", picked)
                Session.Remove("KnownErrorLocked")

                Session.Remove("HighlightedWorklogEntry")
                Session.Remove("HighlightedWorklogDate")
                Session.Remove("HighlightedWorklogDuration")
                Session.Remove("HighlightedWorklog")
                Session.Remove("RecordLockWorklogID")
                Session.Remove("Priority1Redirect")
                Session.Remove("OpenKnownErrorRedirect")
                Response.Redirect("KnownError.aspx")
            End If

            If e.Item.Cells(1).Text = "Change" Then
                ' The Change and Task branches only clear dirty data and set the lock key. They
                ' remove no worklog or redirect keys.
                ClearDirtyChangeData()

                Session.Remove("RecordLockChangeIDTryAndGetLock")
                Session.Add("RecordLockChangeIDTryAndGetLock", picked)
                Response.Redirect("Change.aspx")
            End If

            If e.Item.Cells(1).Text = "Task" Then
                ClearDirtyTaskData()

                Session.Remove("RecordLockTaskIDTryAndGetLock")
                Session.Add("RecordLockTaskIDTryAndGetLock", picked)
                Response.Redirect("Task.aspx")
            End If

            If e.Item.Cells(1).Text = "Requisition" Then
                ClearDirtyRequisitionData()

                Session.Remove("RecordLockRequisitionIDTryAndGetLock")
                Session.Add("RecordLockRequisitionIDTryAndGetLock", picked)
                Session.Remove("RequisitionLocked")

                Session.Remove("HighlightedWorklogEntry")
                Session.Remove("HighlightedWorklogDate")
                Session.Remove("HighlightedWorklogDuration")
                Session.Remove("HighlightedWorklog")
                Session.Remove("RecordLockWorklogID")
                Session.Remove("Priority1Redirect")
                Session.Remove("OpenIncidentRedirect")
                Response.Redirect("Requisition.aspx")
            End If

        End If

DataGrid1_Click_Bye:
        Exit Sub

DataGrid1_Click_Error:
        ' Response.Redirect inside the trapped region ends the request by raising
        ' ThreadAbortException. Exiting here lets the intended redirect go ahead instead of the
        ' error page.
        If TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then Exit Sub
        Session.Add("ErrorPage", "ProjectItems.aspx")
        Session.Add("LastError", Err.Description)
        Response.Redirect("ErrorPage.aspx")

    End Sub

#End Region

End Class
