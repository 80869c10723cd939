' Fills a project tracking summary with counts and totals drawn from project, change, task,
' incident, problem and known error records. Page_Load runs a fixed sequence of aggregate queries
' through an EasyAccess.biz object; each returns an ADODB recordset whose single value is aliased
' C1, and each non-null value is copied into its own label. Project-level queries filter by the
' session's RecordLockProjectID, while change, task, problem, known error and incident queries
' match the session's ProjectTier1 text. After BindData and an optional Translate on first load, a
' second set of queries through BizClass.NET counts the project's related records and writes each
' count onto its control.
Imports System
Imports System.Data
Imports System.Web
Imports System.Web.Mail
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl
Imports System.Web.UI.HtmlControls


Partial Public Class ProjectTracking
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Everything depends on session values set before this page is reached: LoginType,
    ''' ConsolePage, LCID, Language, ProjectName, RecordLockProjectID and ProjectTier1. The queries
    ''' run in a fixed order, and each one must finish before the next begins.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Only when tracing is explicitly "False" does a runtime error jump to Trap, which ends
        ' the method silently. Labels filled before the error keep their values, and later labels
        ' keep their markup text. With any other Tracing value, errors propagate normally.
        If Session("Tracing") = "False" Then
            On Error GoTo Trap
        End If

        ' Contact logins, whether direct or LDAP, never see this summary; they are sent to their
        ' console page before any query runs.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ' Cleared on every request, so a message from an earlier request is not shown again.
        ErrorMessage.Text = ""


        ' A missing or zero LCID leaves the session's existing locale in place. A nonzero value
        ' changes how dates and numbers are formatted when they are converted to label text below.
        If Not IsNothing(Session("LCID")) Then
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If

        Dim objRS As New ADODB.Recordset
        ' The heading is looked up in application state under the language name followed by "
        ' Tracking for Project". For example, Language "English" uses the key "English Tracking
        ' for Project", and the project name is appended after a space.
        ProjectTrackingLabel.Text = Application.Item(Session("Language") & " Tracking for Project") & " " & Session("ProjectName")

        ' The pattern repeats for every metric: create the object, call EAGet with the table, the
        ' aggregate aliased C1, the filter and the caller's login details, then close the
        ' recordset and release the object. A label changes only when a row came back and C1 is
        ' not DBNull. A Sum over no matching rows yields NULL, so the label keeps its markup text
        ' instead of showing zero.
        Dim objEasy = CreateObject("EasyAccess.biz")
        ' The project ID is concatenated without quotes, so this filter only works when
        ' RecordLockProjectID holds a number.
        objRS = objEasy.EAGet("ProjectItem", "Sum(ProjectedCost) as C1", "ProjectID = " & Session("RecordLockProjectID"), 9999, "C1 Asc ", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If objRS.EOF = False And Not IsDBNull(objRS.Fields("C1").Value) Then
            TotalProjectedItemCost.Text = objRS.Fields("C1").Value
        End If
        objRS.Close()
        objEasy = Nothing

        objEasy = CreateObject("EasyAccess.biz")
        objRS = objEasy.EAGet("ProjectPhase", "Sum(ProjectedCost) as C1", "ProjectID = " & Session("RecordLockProjectID"), 9999, "C1 Asc ", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If objRS.EOF = False And Not IsDBNull(objRS.Fields("C1").Value) Then
            TotalProjectedPhaseCosts.Text = objRS.Fields("C1").Value
        End If
        objRS.Close()
        objEasy = Nothing

        objEasy = CreateObject("EasyAccess.biz")
        objRS = objEasy.EAGet("ProjectItem", "Count(ProjectItemID) as C1", "ProjectID = " & Session("RecordLockProjectID"), 9999, "C1 Asc ", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If objRS.EOF = False And Not IsDBNull(objRS.Fields("C1").Value) Then
            NumberOfProjectItems.Text = objRS.Fields("C1").Value
        End If
        objRS.Close()
        objEasy = Nothing

        objEasy = CreateObject("EasyAccess.biz")
        ' Items in either the Completed or the Cancelled status count as completed.
        objRS = objEasy.EAGet("ProjectItem", "Count(ProjectItemID) as C1", "ProjectID = " & Session("RecordLockProjectID") & " And (Status = 'Completed' or Status = 'Cancelled')", 9999, "C1 Asc ", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If objRS.EOF = False And Not IsDBNull(objRS.Fields("C1").Value) Then
            NumberOfCompletedProjectItems.Text = objRS.Fields("C1").Value
        End If
        objRS.Close()
        objEasy = Nothing

        objEasy = CreateObject("EasyAccess.biz")
        objRS = objEasy.EAGet("ProjectItem", "Count(ProjectItemID) as C1", "ProjectID = " & Session("RecordLockProjectID") & " And (Status = 'Rejected')", 9999, "C1 Asc ", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If objRS.EOF = False And Not IsDBNull(objRS.Fields("C1").Value) Then
            NumberOfRejectedItems.Text = objRS.Fields("C1").Value
        End If
        objRS.Close()
        objEasy = Nothing

        Dim rightnow As Date = Now
        Dim myDate As String
        ' The timestamp has no zero padding; 9:05:07 in the morning becomes "9:5:7", and
        ' single-digit months and days are written the same way. How the query compares this
        ' string with date columns is left to the database.
        myDate = Year(rightnow) & "-" & Month(rightnow) & "-" & Day(rightnow) & " " & Hour(rightnow) & ":" & Minute(rightnow) & ":" & Second(rightnow)

        objEasy = CreateObject("EasyAccess.biz")
        ' An item counts as late if it ended on or after its proposed end, or if its proposed end
        ' is not after now. The second test ignores status, so a finished item whose deadline has
        ' passed is still counted.
        objRS = objEasy.EAGet("ProjectItem", "Count(ProjectItemID) as C1", "ProjectID = " & Session("RecordLockProjectID") & " And ((ActualEndDate >= ProposedEndDate) or (ProposedEndDate <= '" & myDate & "'))", 9999, "C1 Asc ", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If objRS.EOF = False And Not IsDBNull(objRS.Fields("C1").Value) Then
            NumberOfLateProjectItems.Text = objRS.Fields("C1").Value
        End If
        objRS.Close()
        objEasy = Nothing

        objEasy = CreateObject("EasyAccess.biz")
        ' Doubling single quotes keeps the Tier1 text intact inside the SQL literal; for example,
        ' A'B is sent as 'A''B'.
        objRS = objEasy.EAGet("Change", "Count(ChangeID) as C1", "Tier1 = '" & Replace(Session("ProjectTier1"), "'", "''") & "'", 9999, "C1 Asc ", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If objRS.EOF = False And Not IsDBNull(objRS.Fields("C1").Value) Then
            NumberOfChangeRequests.Text = objRS.Fields("C1").Value
        End If
        objRS.Close()
        objEasy = Nothing

        objEasy = CreateObject("EasyAccess.biz")
        objRS = objEasy.EAGet("Change", "Count(ChangeID) as C1", "Tier1 = '" & Replace(Session("ProjectTier1"), "'", "''") & "' And (Status = 'Closed')", 9999, "C1 Asc ", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If objRS.EOF = False And Not IsDBNull(objRS.Fields("C1").Value) Then
            ChangeRequestsCompleted.Text = objRS.Fields("C1").Value
        End If
        objRS.Close()
        objEasy = Nothing

        objEasy = CreateObject("EasyAccess.biz")
        objRS = objEasy.EAGet("Change", "Count(ChangeID) as C1", "Tier1 = '" & Replace(Session("ProjectTier1"), "'", "''") & "' And (Status = 'Rejected')", 9999, "C1 Asc ", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If objRS.EOF = False And Not IsDBNull(objRS.Fields("C1").Value) Then
            NumberOfRejectedChangeRequests.Text = objRS.Fields("C1").Value
        End If
        objRS.Close()
        objEasy = Nothing

        ' The timestamp is rebuilt just before each late-count query, so each one compares against
        ' the current time rather than the time the page started.
        rightnow = Now
        myDate = Year(rightnow) & "-" & Month(rightnow) & "-" & Day(rightnow) & " " & Hour(rightnow) & ":" & Minute(rightnow) & ":" & Second(rightnow)

        objEasy = CreateObject("EasyAccess.biz")
        objRS = objEasy.EAGet("Change", "Count(ChangeID) as C1", "Tier1 = '" & Replace(Session("ProjectTier1"), "'", "''") & "' And ((ActualEndDate >= PlannedEndDate) or (PlannedEndDate <= '" & myDate & "'))", 9999, "C1 Asc ", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If objRS.EOF = False And Not IsDBNull(objRS.Fields("C1").Value) Then
            NumberOfLateChangeRequests.Text = objRS.Fields("C1").Value
        End If
        objRS.Close()
        objEasy = Nothing

        objEasy = CreateObject("EasyAccess.biz")
        objRS = objEasy.EAGet("Task", "Count(TaskID) as C1", "Tier1 = '" & Replace(Session("ProjectTier1"), "'", "''") & "'", 9999, "C1 Asc ", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' Only EOF is checked here. SQL Count returns 0 rather than NULL when nothing matches, so
        ' C1 has a value whenever a row exists.
        If objRS.EOF = False Then
            NumberOfProjectTasks.Text = objRS.Fields("C1").Value
        End If
        objRS.Close()
        objEasy = Nothing

        objEasy = CreateObject("EasyAccess.biz")
        objRS = objEasy.EAGet("Task", "Count(TaskID) as C1", "Tier1 = '" & Replace(Session("ProjectTier1"), "'", "''") & "' And (Status = 'Closed')", 9999, "C1 Asc ", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If objRS.EOF = False And Not IsDBNull(objRS.Fields("C1").Value) Then
            TasksCompleted.Text = objRS.Fields("C1").Value
        End If
        objRS.Close()
        objEasy = Nothing

        objEasy = CreateObject("EasyAccess.biz")
        objRS = objEasy.EAGet("Task", "Count(TaskID) as C1", "Tier1 = '" & Replace(Session("ProjectTier1"), "'", "''") & "' And (Status = 'Rejected')", 9999, "C1 Asc ", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If objRS.EOF = False And Not IsDBNull(objRS.Fields("C1").Value) Then
            NumberOfRejectedTasks.Text = objRS.Fields("C1").Value
        End If
        objRS.Close()
        objEasy = Nothing

        objEasy = CreateObject("EasyAccess.biz")
        ' Counts open tasks (neither Closed nor Rejected) whose actual end is not after the
        ' planned end. Under SQL comparison rules, a task with either date NULL fails this test
        ' and is not counted.
        objRS = objEasy.EAGet("Task", "Count(TaskID) as C1", "Tier1 = '" & Replace(Session("ProjectTier1"), "'", "''") & "' And (Status <> 'Closed' and Status <> 'Rejected') And (ActualEndDate <= PlannedEndDate )", 9999, "C1 Asc ", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If objRS.EOF = False And Not IsDBNull(objRS.Fields("C1").Value) Then
            TasksCompletedOnTime.Text = objRS.Fields("C1").Value
        End If
        objRS.Close()
        objEasy = Nothing

        rightnow = Now
        myDate = Year(rightnow) & "-" & Month(rightnow) & "-" & Day(rightnow) & " " & Hour(rightnow) & ":" & Minute(rightnow) & ":" & Second(rightnow)

        objEasy = CreateObject("EasyAccess.biz")
        objRS = objEasy.EAGet("Task", "Count(TaskID) as C1", "Tier1 = '" & Replace(Session("ProjectTier1"), "'", "''") & "' And ((ActualEndDate >= PlannedEndDate) or (PlannedEndDate <= '" & myDate & "'))", 9999, "C1 Asc ", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If objRS.EOF = False And Not IsDBNull(objRS.Fields("C1").Value) Then
            NumberOfLateTasks.Text = objRS.Fields("C1").Value
        End If
        objRS.Close()
        objEasy = Nothing

        objEasy = CreateObject("EasyAccess.biz")
        ' Incidents are matched on their Product column rather than Tier1, but they use the same
        ' ProjectTier1 value.
        objRS = objEasy.EAGet("Incident", "Count(IncidentID) as C1", "Product = '" & Replace(Session("ProjectTier1"), "'", "''") & "'", 9999, "C1 Asc ", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If objRS.EOF = False And Not IsDBNull(objRS.Fields("C1").Value) Then
            NumberOfProjectIncidents.Text = objRS.Fields("C1").Value
        End If
        objRS.Close()
        objEasy = Nothing

        objEasy = CreateObject("EasyAccess.biz")
        objRS = objEasy.EAGet("Problem", "Count(ProblemID) as C1", "Tier1 = '" & Replace(Session("ProjectTier1"), "'", "''") & "'", 9999, "C1 Asc ", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If objRS.EOF = False And Not IsDBNull(objRS.Fields("C1").Value) Then
            NumberOfProjectProblems.Text = objRS.Fields("C1").Value
        End If
        objRS.Close()
        objEasy = Nothing

        objEasy = CreateObject("EasyAccess.biz")
        objRS = objEasy.EAGet("KnownError", "Count(KnownErrorID) as C1", "Tier1 = '" & Replace(Session("ProjectTier1"), "'", "''") & "'", 9999, "C1 Asc ", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If objRS.EOF = False And Not IsDBNull(objRS.Fields("C1").Value) Then
            NumberOfProjectKnownErrors.Text = objRS.Fields("C1").Value
        End If
        objRS.Close()
        objEasy = Nothing

        objEasy = CreateObject("EasyAccess.biz")
        objRS = objEasy.EAGet("ProjectWorkLog", "Sum(HoursWorked) as C1", "ProjectID = " & Session("RecordLockProjectID"), 9999, "C1 Asc ", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If objRS.EOF = False And Not IsDBNull(objRS.Fields("C1").Value) Then
            TotalProjectHours.Text = objRS.Fields("C1").Value
        End If
        objRS.Close()
        objEasy = Nothing


        objEasy = CreateObject("EasyAccess.biz")
        ' Hours come from change worklogs whose ChangeID belongs to a change with this project's
        ' Tier1, so the hours follow the same change set counted above.
        objRS = objEasy.EAGet("ChangeWorkLog", "Sum(HoursWorked) as C1", "ChangeID in (Select ChangeID from Change where Tier1 = '" & Replace(Session("ProjectTier1"), "'", "''") & "')", 9999, "C1 Asc ", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If objRS.EOF = False And Not IsDBNull(objRS.Fields("C1").Value) Then
            TotalChangeHours.Text = objRS.Fields("C1").Value
        End If
        objRS.Close()
        objEasy = Nothing

        objEasy = CreateObject("EasyAccess.biz")
        ' Sums HoursWorked for task worklog rows whose TaskID appears in the subquery's result.
        objRS = objEasy.EAGet("TaskWorkLog", "Sum(HoursWorked) as C1", "TaskID in (Select TaskID from Change where Tier1 = '" & Replace(Session("ProjectTier1"), "'", "''") & "')", 9999, "C1 Asc ", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If objRS.EOF = False And Not IsDBNull(objRS.Fields("C1").Value) Then
            TotalTaskHours.Text = objRS.Fields("C1").Value
        End If
        objRS.Close()
        objEasy = Nothing


        ' BindData runs before Translate, and both run only on the first request. On postbacks the
        ' controls keep whatever view state restored, while the counts above are re-queried every
        ' time.
        If Not Page.IsPostBack Then
            BindData()
        End If
        ' English is the base language; any other language is translated once, on first load.
        If Session("Language") <> "English" And Not Page.IsPostBack Then
            Translate()
        End If


        ' This section runs only when the project ID is present and numeric. The earlier aggregate
        ' queries have no such guard.
        If Not IsNothing(Session("RecordLockProjectID")) Then
            If IsNumeric(Session("RecordLockProjectID")) Then

                Dim objDataSet As New System.Data.DataSet

                ' This block uses BizClass.NET, which returns a DataSet rather than a recordset.
                ' Only the row count of its first table matters; the selected column is never
                ' read.
                objEasy = CreateObject("BizClass.NET")
                objDataSet = objEasy.EAGet("ProjectWorkLog", "ProjectID", "ProjectID = " & Session("RecordLockProjectID"), 999, "WorkLogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                ' With no rows, the control keeps its markup text and style. With one or more
                ' rows, it turns bold dark blue and shows the count with a singular or plural
                ' noun, separated by two spaces: one row gives "1  Worklog", three give "3
                ' Worklogs".
                If objDataSet.Tables(0).Rows.Count > 0 Then
                    Worklog.ForeColor = Drawing.Color.DarkBlue
                    Worklog.Font.Bold = True
                    If objDataSet.Tables(0).Rows.Count = 1 Then
                        Worklog.Text = objDataSet.Tables(0).Rows.Count & "  Worklog"
                    Else
                        Worklog.Text = objDataSet.Tables(0).Rows.Count & "  Worklogs"
                    End If
                End If
                ' The DataSet is disposed and the object released before the next query reuses
                ' both variables.
                objDataSet.Dispose()
                objEasy = Nothing


                objEasy = CreateObject("BizClass.NET")
                objDataSet = objEasy.EAGet("ProjectResource", "ProjectResourceID", "ProjectID = " & Session("RecordLockProjectID"), 999, "ProjectResourceID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If objDataSet.Tables(0).Rows.Count > 0 Then
                    Resources.ForeColor = Drawing.Color.DarkBlue
                    Resources.Font.Bold = True
                    If objDataSet.Tables(0).Rows.Count = 1 Then
                        Resources.Text = objDataSet.Tables(0).Rows.Count & "  Resource"
                    Else
                        Resources.Text = objDataSet.Tables(0).Rows.Count & "  Resources"
                    End If
                End If
                objDataSet.Dispose()
                objEasy = Nothing

                objEasy = CreateObject("BizClass.NET")
                objDataSet = objEasy.EAGet("ProjectPhase", "ProjectPhaseID", "ProjectID = " & Session("RecordLockProjectID"), 999, "ProjectPhaseID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If objDataSet.Tables(0).Rows.Count > 0 Then
                    Phases.ForeColor = Drawing.Color.DarkBlue
                    Phases.Font.Bold = True
                    If objDataSet.Tables(0).Rows.Count = 1 Then
                        Phases.Text = objDataSet.Tables(0).Rows.Count & "  Phase"
                    Else
                        Phases.Text = objDataSet.Tables(0).Rows.Count & "  Phases"
                    End If
                End If
                objDataSet.Dispose()
                objEasy = Nothing

                objEasy = CreateObject("BizClass.NET")
                objDataSet = objEasy.EAGet("ProjectItem", "ProjectItemID", "ProjectID = " & Session("RecordLockProjectID"), 999, "ProjectItemID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If objDataSet.Tables(0).Rows.Count > 0 Then
                    Items.ForeColor = Drawing.Color.DarkBlue
                    Items.Font.Bold = True
                    If objDataSet.Tables(0).Rows.Count = 1 Then
                        Items.Text = objDataSet.Tables(0).Rows.Count & "  Item"
                    Else
                        Items.Text = objDataSet.Tables(0).Rows.Count & "  Items"
                    End If
                End If
                objDataSet.Dispose()
                objEasy = Nothing

                objEasy = CreateObject("BizClass.NET")
                ' Attachments are linked by module name and record ID, so only rows tagged as
                ' 'Project' with this ID are counted.
                objDataSet = objEasy.EAGet("Attachments", "EAModuleID", "EAModule = 'Project' and EAModuleID = " & Session("RecordLockProjectID"), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If objDataSet.Tables(0).Rows.Count > 0 Then
                    Attachments.ForeColor = Drawing.Color.DarkBlue
                    Attachments.Font.Bold = True
                    If objDataSet.Tables(0).Rows.Count = 1 Then
                        Attachments.Text = objDataSet.Tables(0).Rows.Count & "  Attachment"
                    Else
                        Attachments.Text = objDataSet.Tables(0).Rows.Count & "  Attachments"
                    End If
                End If
                objDataSet.Dispose()
                objEasy = Nothing

                objEasy = CreateObject("BizClass.NET")
                ' Associations are counted in both directions: rows where this project is the
                ' source and rows where it is the associated target.
                objDataSet = objEasy.EAGet("Association", "AssociationID", "(EAModule = 'Project' and EAModuleID = " & Session("RecordLockProjectID") & ") or (AssociatedEAModule = 'Project' and AssociatedEAModuleID = " & Session("RecordLockProjectID") & ")", 999, "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If objDataSet.Tables(0).Rows.Count > 0 Then
                    Associations.ForeColor = Drawing.Color.DarkBlue
                    Associations.Font.Bold = True
                    If objDataSet.Tables(0).Rows.Count = 1 Then
                        Associations.Text = objDataSet.Tables(0).Rows.Count & "  Association"
                    Else
                        Associations.Text = objDataSet.Tables(0).Rows.Count & "  Associations"
                    End If
                End If
                objDataSet.Dispose()
                objEasy = Nothing

                objEasy = CreateObject("BizClass.NET")
                ' Unlike associations, dependencies are counted only where this project is the
                ' owning module.
                objDataSet = objEasy.EAGet("Dependency", "DependencyID", "EAModule = 'Project' and EAModuleID = " & Session("RecordLockProjectID"), 999, "DependencyID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If objDataSet.Tables(0).Rows.Count > 0 Then
                    Dependencies.ForeColor = Drawing.Color.DarkBlue
                    Dependencies.Font.Bold = True
                    If objDataSet.Tables(0).Rows.Count = 1 Then
                        Dependencies.Text = objDataSet.Tables(0).Rows.Count & "  Dependency"
                    Else
                        Dependencies.Text = objDataSet.Tables(0).Rows.Count & "  Dependencies"
                    End If
                End If
                objDataSet.Dispose()
                objEasy = Nothing


            End If
        End If


' The target of the error jump. Nothing is reported or logged here; the method simply returns.
Trap:
    End Sub

End Class
