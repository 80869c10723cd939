' The business-layer method only the time pages (TimeReportedHours) call.
Partial Public Class EasyAccessBiz

    ''' <summary>
    ''' The hours Agent reported from FromDate to ToDate (both included), newest first: one row per
    ''' time entry (TimeEntry) and per work log of the modules the calendar and the time search add up
    ''' (Incident, Change, Task, Project, Problem, Known Error). Columns: EntryDate, EAModule,
    ''' RecordID (the module's record; none for a time entry), Hours and Description.
    ''' </summary>
    Public Function getReportedHours(ByVal Agent As Object, ByVal FromDate As Object, ByVal ToDate As Object, ByVal ParamArray Context() As Object) As ADODB.Recordset
        Dim Worklog As String = ""
        For Each m As String() In New String()() {New String() {"Incident", "Incident"}, New String() {"Change", "Change"}, New String() {"Task", "Task"}, _
                                                  New String() {"Project", "Project"}, New String() {"Problem", "Problem"}, New String() {"KnownError", "Known Error"}}
            Worklog &= " UNION ALL SELECT WorklogDate, '" & m(1) & "', " & m(0) & "ID, HoursWorked, Comments FROM " & m(0) & "Worklog " & _
                "WHERE Agent = @p0 AND WorklogDate >= @p1 AND WorklogDate <= @p2"
        Next
        Return GetRecordset("SELECT TimeEntryDate AS EntryDate, 'Time Entry' AS EAModule, CAST(NULL AS integer) AS RecordID, Duration AS Hours, " & _
            "Description FROM TimeEntry WHERE AgentID = @p0 AND TimeEntryDate >= @p1 AND TimeEntryDate <= @p2" & Worklog & " ORDER BY EntryDate Desc", _
            AsText(Agent), CDate(FromDate), CDate(ToDate))
    End Function

End Class
