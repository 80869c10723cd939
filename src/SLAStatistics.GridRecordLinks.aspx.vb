' Routes a click on a row of the search-results grid to the detail page for that row's record
' type, which is read from the text of the row's first cell. Each of the ten type branches
' compares a database timestamp kept in application state with the time this session's search
' results were produced. When the results are stale, the grid is rebound through BindData and the
' user is asked to pick the row again. Otherwise the row's data key goes into session state under
' lock, highlight and page keys, and the browser is redirected to the type's page.
Option Strict Off
Imports System.Web.UI.Page
Imports System.Web.UI.WebControls.DataGrid
Imports System.Web.UI.WebControls.Label
Imports System.Web.UI.WebControls
Imports CrystalDecisions
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.CrystalReports.Engine

Partial Public Class SLAStatistics
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Only the EAModuleID_Click command is handled; any other command name falls through and does
    ''' nothing. Every type branch ends in Exit Sub or in Response.Redirect, which by default ends
    ''' the response, so at most one branch acts on a click.
    ''' </summary>
    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        'Process the click from an item in the search results datagrid

        Dim ObjectType As String
        Dim IncidentID As String
        Dim ProblemID As String
        Dim KnownErrorID As String
        Dim ChangeID As String
        Dim TaskID As String
        Dim ProjectID As String
        Dim AssetID As String
        Dim ComponentID As String
        Dim SoftwareID As String
        Dim CompanyID As String

        If e.CommandName = "EAModuleID_Click" Then

            ObjectType = e.Item.Cells(0).Text

            ' Matching is on the exact cell text and is case-sensitive. A first-column value that
            ' differs in case, spacing or encoding matches no branch, and the click does nothing.
            If e.Item.Cells(0).Text = "Incident" Then
                Dim IncidentDBTimestamp As Date
                ' A missing application entry converts from Nothing to Date.MinValue, so every
                ' search timestamp looks newer and the results are treated as current.
                IncidentDBTimestamp = CType(Application("IncidentDBTimestamp"), Date)
                ' DateDiff counts whole seconds from the database timestamp to the session's
                ' search timestamp, and a negative value means the search ran before the last
                ' recorded change. For example, a change at 10:00:30 and a search at 10:00:10 give
                ' -20, which is stale. A session with no search timestamp converts to
                ' Date.MinValue and counts as stale whenever a database timestamp is set.
                If DateDiff(DateInterval.Second, IncidentDBTimestamp, CType(Session("IncidentSearchResultsTimestamp"), Date)) < 0 Then
                    ' The session stored as the submitter is not refreshed. It still reaches the
                    ' Exit Sub below, so its click neither rebinds nor navigates.
                    If Not Me.CurrentSession.Equals(Application("IncidentSubmitterSessionID")) Then
                        ' The grid is rebound first, and then the session is stamped with the
                        ' current time, so the next click on the refreshed rows passes the check.
                        BindData()
                        Session.Remove("IncidentSearchResultsTimestamp")
                        Session.Add("IncidentSearchResultsTimestamp", Now)
                        ' The message is looked up in application state under a key made of the
                        ' session language, a space and the English sentence. If the key is
                        ' missing, the label ends up empty.
                        Me.NumFoundLabel.Text = Application.Item(Session("Language") & " Sorry, the Search Results were out of date and have been refreshed. Please re-select your entry.")
                    End If
                    ' Leaving here keeps a stale row from reaching the redirect, so the user has
                    ' to click again on the rebound grid.
                    Exit Sub
                Else
                    ' ItemIndex is the row's position on the current page, and DataKeys holds keys
                    ' only for the rows bound to that page, so the two line up.
                    IncidentID = DataGrid1.DataKeys(e.Item.ItemIndex)
                    ' Dirty data is cleared before the lock key is written and before the redirect
                    ' ends the request.
                    ClearIncidentDirtyData()
                    Session.Remove("RecordLockIncidentIDTryAndGetLock")
                    Session.Add("RecordLockIncidentIDTryAndGetLock", IncidentID)
                    ' The redirect ends the response, so none of the later type checks run for
                    ' this click.
                    Response.Redirect("Incident.aspx")
                End If
            End If

            If e.Item.Cells(0).Text = "Problem" Then
                Dim ProblemDBTimestamp As Date
                ProblemDBTimestamp = CType(Application("ProblemDBTimestamp"), Date)
                If DateDiff(DateInterval.Second, ProblemDBTimestamp, CType(Session("ProblemSearchResultsTimestamp"), Date)) < 0 Then
                    If Not Me.CurrentSession.Equals(Application("ProblemSubmitterSessionID")) Then
                        BindData()
                        Session.Remove("ProblemSearchResultsTimestamp")
                        Session.Add("ProblemSearchResultsTimestamp", Now)
                        Me.NumFoundLabel.Text = Application.Item(Session("Language") & " Sorry, the Search Results were out of date and have been refreshed. Please re-select your entry.")
                    End If
                    Exit Sub
                Else
                    ' The stale-check pattern is the same as for Incident, but the navigation step
                    ' differs.
                    ProblemID = DataGrid1.DataKeys(e.Item.ItemIndex)
                    ClearProblemDirtyData()
                    ' Problem sets RecordLockProblemID as well as the try-and-get-lock key, while
                    ' Incident sets only the latter.
                    Session.Remove("RecordLockProblemID")
                    Session.Add("RecordLockProblemID", ProblemID)
                    Session.Remove("RecordLockProblemIDTryAndGetLock")
                    Session.Add("RecordLockProblemIDTryAndGetLock", ProblemID)
                    Response.Redirect("Problem.aspx")
                End If
            End If

            If e.Item.Cells(0).Text = "KnownError" Then
                Dim KnownErrorDBTimestamp As Date
                KnownErrorDBTimestamp = CType(Application("KnownErrorDBTimestamp"), Date)
                If DateDiff(DateInterval.Second, KnownErrorDBTimestamp, CType(Session("KnownErrorSearchResultsTimestamp"), Date)) < 0 Then
                    If Not Me.CurrentSession.Equals(Application("KnownErrorSubmitterSessionID")) Then
                        BindData()
                        Session.Remove("KnownErrorSearchResultsTimestamp")
                        Session.Add("KnownErrorSearchResultsTimestamp", Now)
                        Me.NumFoundLabel.Text = Application.Item(Session("Language") & " Sorry, the Search Results were out of date and have been refreshed. Please re-select your entry.")
                    End If
                    Exit Sub
                Else
                    ' KnownError stores only the try-and-get-lock key, as Incident does.
                    KnownErrorID = DataGrid1.DataKeys(e.Item.ItemIndex)
                    ClearKnownErrorDirtyData()
                    Session.Remove("RecordLockKnownErrorIDTryAndGetLock")
                    Session.Add("RecordLockKnownErrorIDTryAndGetLock", KnownErrorID)
                    Response.Redirect("KnownError.aspx")
                End If
            End If

            If e.Item.Cells(0).Text = "Change" Then
                Dim ChangeDBTimestamp As Date
                ChangeDBTimestamp = CType(Application("ChangeDBTimestamp"), Date)
                If DateDiff(DateInterval.Second, ChangeDBTimestamp, CType(Session("ChangeSearchResultsTimestamp"), Date)) < 0 Then
                    If Not Me.CurrentSession.Equals(Application("ChangeSubmitterSessionID")) Then
                        BindData()
                        Session.Remove("ChangeSearchResultsTimestamp")
                        Session.Add("ChangeSearchResultsTimestamp", Now)
                        Me.NumFoundLabel.Text = Application.Item(Session("Language") & " Sorry, the Search Results were out of date and have been refreshed. Please re-select your entry.")
                    End If
                    Exit Sub
                Else
                    ' Change follows the same steps as Incident: key, dirty-data clear,
                    ' try-and-get-lock key, then redirect.
                    ChangeID = DataGrid1.DataKeys(e.Item.ItemIndex)
                    ClearChangeDirtyData()
                    Session.Remove("RecordLockChangeIDTryAndGetLock")
                    Session.Add("RecordLockChangeIDTryAndGetLock", ChangeID)
                    Response.Redirect("Change.aspx")
                End If
            End If

            If e.Item.Cells(0).Text = "Task" Then
                Dim TaskDBTimestamp As Date
                TaskDBTimestamp = CType(Application("TaskDBTimestamp"), Date)
                If DateDiff(DateInterval.Second, TaskDBTimestamp, CType(Session("TaskSearchResultsTimestamp"), Date)) < 0 Then
                    If Not Me.CurrentSession.Equals(Application("TaskSubmitterSessionID")) Then
                        BindData()
                        Session.Remove("TaskSearchResultsTimestamp")
                        Session.Add("TaskSearchResultsTimestamp", Now)
                        Me.NumFoundLabel.Text = Application.Item(Session("Language") & " Sorry, the Search Results were out of date and have been refreshed. Please re-select your entry.")
                    End If
                    Exit Sub
                Else
                    ' Task follows the same steps as Incident, under its own session key names.
                    TaskID = DataGrid1.DataKeys(e.Item.ItemIndex)
                    ClearTaskDirtyData()
                    Session.Remove("RecordLockTaskIDTryAndGetLock")
                    Session.Add("RecordLockTaskIDTryAndGetLock", TaskID)
                    Response.Redirect("Task.aspx")
                End If
            End If

            If e.Item.Cells(0).Text = "Project" Then
                Dim ProjectDBTimestamp As Date
                ProjectDBTimestamp = CType(Application("ProjectDBTimestamp"), Date)
                If DateDiff(DateInterval.Second, ProjectDBTimestamp, CType(Session("ProjectSearchResultsTimestamp"), Date)) < 0 Then
                    If Not Me.CurrentSession.Equals(Application("ProjectSubmitterSessionID")) Then
                        BindData()
                        Session.Remove("ProjectSearchResultsTimestamp")
                        Session.Add("ProjectSearchResultsTimestamp", Now)
                        Me.NumFoundLabel.Text = Application.Item(Session("Language") & " Sorry, the Search Results were out of date and have been refreshed. Please re-select your entry.")
                    End If
                    Exit Sub
                Else
                    ProjectID = DataGrid1.DataKeys(e.Item.ItemIndex)
                    ' Project clears dirty data through a new bizClass instance rather than a
                    ' method of this page.
                    Dim myBizClass As New bizClass
                    myBizClass.ClearProjectDirtyData()
                    myBizClass = Nothing
                    Session.Remove("HighlightedProjectID")
                    ' This stores the row's index on its grid page, not the record ID. Together
                    ' with ProjectPageIndex it locates the row; for example, row 3 on page 2
                    ' stores 3 and 2.
                    Session.Add("HighlightedProjectID", e.Item.ItemIndex)
                    ' Project writes RecordLockProjectID directly and sets no TryAndGetLock key.
                    Session.Remove("RecordLockProjectID")
                    Session.Add("RecordLockProjectID", ProjectID)
                    Session.Remove("ProjectPageIndex")
                    Session.Add("ProjectPageIndex", DataGrid1.CurrentPageIndex)
                    Response.Redirect("Project.aspx")
                End If
            End If

            If e.Item.Cells(0).Text = "Asset" Then
                Dim AssetDBTimestamp As Date
                AssetDBTimestamp = CType(Application("AssetDBTimestamp"), Date)
                ' Unlike the other branches, both tests are joined in one condition here. Stale
                ' results seen by the submitter session therefore fall into the Else branch and
                ' navigate instead of exiting.
                If DateDiff(DateInterval.Second, AssetDBTimestamp, CType(Session("AssetSearchResultsTimestamp"), Date)) < 0 AndAlso Not Me.CurrentSession.Equals(Application("AssetSubmitterSessionID")) Then
                        BindData()
                        Session.Remove("AssetSearchResultsTimestamp")
                        Session.Add("AssetSearchResultsTimestamp", Now)
                        Me.NumFoundLabel.Text = Application.Item(Session("Language") & " Sorry, the Search Results were out of date and have been refreshed. Please re-select your entry.")
                    Exit Sub
                Else
                    ' The asset key is read before the dirty-data clear, the same order that
                    ' Project and Software use.
                    AssetID = DataGrid1.DataKeys(e.Item.ItemIndex)
                    Dim myBizClass As New bizClass
                    myBizClass.ClearAssetDirtyData()
                    myBizClass = Nothing
                    Session.Remove("HighlightedAssetID")
                    ' The row index stored here pairs with AssetSearchDatagridPage below in the
                    ' same way as the Project highlight pairs with its page index.
                    Session.Add("HighlightedAssetID", e.Item.ItemIndex)
                    Session.Remove("RecordLockAssetIDTryAndGetLock")
                    Session.Add("RecordLockAssetIDTryAndGetLock", AssetID)
                    ' Any schedule lock ID left in the session is dropped before the asset page
                    ' opens, so it does not carry over to the new asset.
                    Session.Remove("RecordLockScheduleID")
                    Session.Remove("AssetSearchDatagridPage")
                    ' The asset page index is kept under AssetSearchDatagridPage, which does not
                    ' follow the PageIndex naming that Project, Software and Company use.
                    Session.Add("AssetSearchDatagridPage", DataGrid1.CurrentPageIndex)
                    Response.Redirect("Asset.aspx")
                End If
            End If

            If e.Item.Cells(0).Text = "Component" Then
                Dim ComponentDBTimestamp As Date
                ComponentDBTimestamp = CType(Application("ComponentDBTimestamp"), Date)
                ' Component uses the nested form of the stale check, so its submitter session
                ' exits without navigating.
                If DateDiff(DateInterval.Second, ComponentDBTimestamp, CType(Session("ComponentSearchResultsTimestamp"), Date)) < 0 Then
                    If Not Me.CurrentSession.Equals(Application("ComponentSubmitterSessionID")) Then
                        BindData()
                        Session.Remove("ComponentSearchResultsTimestamp")
                        Session.Add("ComponentSearchResultsTimestamp", Now)
                        Me.NumFoundLabel.Text = Application.Item(Session("Language") & " Sorry, the Search Results were out of date and have been refreshed. Please re-select your entry.")
                    End If
                    Exit Sub
                Else
                    ' Component clears its dirty data before reading the row key, the reverse of
                    ' the order used by the other bizClass branches.
                    Dim myBizClass As New bizClass
                    myBizClass.ClearComponentDirtyData()
                    myBizClass = Nothing
                    ComponentID = DataGrid1.DataKeys(e.Item.ItemIndex)
                    Session.Remove("HighlightedComponentID")
                    Session.Add("HighlightedComponentID", e.Item.ItemIndex)
                    Session.Remove("RecordLockComponentIDTryAndGetLock")
                    Session.Add("RecordLockComponentIDTryAndGetLock", ComponentID)
                    ' Besides the lock key, Component also records the ID as CurrentComponent, so
                    ' two session entries hold the same value.
                    Session.Remove("CurrentComponent")
                    Session.Add("CurrentComponent", ComponentID)
                    Response.Redirect("Component.aspx")
                End If
            End If

            If e.Item.Cells(0).Text = "Software" Then
                Dim SoftwareDBTimestamp As Date
                SoftwareDBTimestamp = CType(Application("SoftwareDBTimestamp"), Date)
                If DateDiff(DateInterval.Second, SoftwareDBTimestamp, CType(Session("SoftwareSearchResultsTimestamp"), Date)) < 0 Then
                    If Not Me.CurrentSession.Equals(Application("SoftwareSubmitterSessionID")) Then
                        BindData()
                        Session.Remove("SoftwareSearchResultsTimestamp")
                        Session.Add("SoftwareSearchResultsTimestamp", Now)
                        Me.NumFoundLabel.Text = Application.Item(Session("Language") & " Sorry, the Search Results were out of date and have been refreshed. Please re-select your entry.")
                    End If
                    Exit Sub
                Else
                    ' Software follows the Project pattern: a bizClass clear, a highlight row
                    ' index, a lock key and a page index.
                    SoftwareID = DataGrid1.DataKeys(e.Item.ItemIndex)
                    Dim myBizClass As New bizClass
                    myBizClass.ClearSoftwareDirtyData()
                    myBizClass = Nothing
                    Session.Remove("HighlightedSoftwareID")
                    Session.Add("HighlightedSoftwareID", e.Item.ItemIndex)
                    Session.Remove("RecordLockSoftwareIDTryAndGetLock")
                    Session.Add("RecordLockSoftwareIDTryAndGetLock", SoftwareID)
                    ' SoftwarePageIndex holds the grid page and HighlightedSoftwareID holds the
                    ' row on that page, so both are needed to locate the row.
                    Session.Remove("SoftwarePageIndex")
                    Session.Add("SoftwarePageIndex", DataGrid1.CurrentPageIndex)
                    Response.Redirect("Software.aspx")
                End If
            End If

            If e.Item.Cells(0).Text = "Company" Then
                Dim CompanyDBTimestamp As Date
                CompanyDBTimestamp = CType(Application("CompanyDBTimestamp"), Date)
                ' The stale check for Company matches the nested form used by most branches.
                If DateDiff(DateInterval.Second, CompanyDBTimestamp, CType(Session("CompanySearchResultsTimestamp"), Date)) < 0 Then
                    If Not Me.CurrentSession.Equals(Application("CompanySubmitterSessionID")) Then
                        BindData()
                        Session.Remove("CompanySearchResultsTimestamp")
                        Session.Add("CompanySearchResultsTimestamp", Now)
                        Me.NumFoundLabel.Text = Application.Item(Session("Language") & " Sorry, the Search Results were out of date and have been refreshed. Please re-select your entry.")
                    End If
                    Exit Sub
                Else
                    ' Company is the only branch that clears no dirty data before navigating.
                    CompanyID = DataGrid1.DataKeys(e.Item.ItemIndex)
                    Session.Remove("HighlightedCompanyID")
                    ' As with the other highlight keys, the value stored is the row position on
                    ' the page, not the company ID.
                    Session.Add("HighlightedCompanyID", e.Item.ItemIndex)
                    Session.Remove("RecordLockCompanyIDTryAndGetLock")
                    Session.Add("RecordLockCompanyIDTryAndGetLock", CompanyID)
                    ' CompanyPageIndex takes the grid's current page, so it pairs with the
                    ' highlight index stored just above it.
                    Session.Remove("CompanyPageIndex")
                    Session.Add("CompanyPageIndex", DataGrid1.CurrentPageIndex)
                    Response.Redirect("Company.aspx")
                End If
            End If

        End If

    End Sub

End Class
