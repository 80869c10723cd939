' Computes the number of hours the logged-in user recorded on one calendar day, as a method of the
' TimeCalendar page. GetHoursForDay rebuilds this user's rows in the TimeEntryData staging table
' from TimeEntry and five worklog tables, each queried through a fresh EasyAccess.biz object. It
' then sums those rows per date into TimeEntryDataSummary and reads the total back. Both staging
' tables are keyed by the login ID in C1 and are cleared before refilling, so each call starts
' from scratch. Session values supply the login, the row limit, an optional switch to today's date
' and whether errors are trapped.
Imports CrystalDecisions.Web
Imports CrystalDecisions.Shared
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Web.UI.WebControls
Imports System.Drawing.Printing
Imports Utilities

Partial Class TimeCalendar
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Returns the summed hours for CalendarDate, or 0 when no rows match. Every query and insert
    ''' is scoped to Session("LoginID"), whatever date is asked for.
    ''' </summary>
    Function GetHoursForDay(ByVal CalendarDate As Date) As Decimal

        ' Errors are trapped only when Tracing is exactly "False". Any other value lets an
        ' exception reach the caller, which makes tracing easier.
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        Dim oDR As ADODB.Recordset
        Dim oRs As ADODB.Recordset
        Dim obj As Object
        Dim bizObject As Object
        Dim o As Object
        Dim strFromDate As String
        Dim strToDate As String
        Dim strSearchString As String
        Dim vSearchString As Object
        Dim vShowAll As Object
        Dim strSearchAgent As String
        Dim strFound As Object
        Dim strMask As String

        oDR = New ADODB.Recordset

        ' Year, Month and Day are joined without zero padding, so month 3, day 5 gives "...-3-5
        ' 00:00:00" and "...-3-5 23:59:59". This covers the whole day inclusively down to the
        ' second.
        strFromDate = Year(CalendarDate) & "-" & Month(CalendarDate) & "-" & Day(CalendarDate) & " 00:00:00"
        strToDate = Year(CalendarDate) & "-" & Month(CalendarDate) & "-" & Day(CalendarDate) & " 23:59:59"
        ' Single quotes in the login ID are doubled so the ID stays one SQL string literal. The
        ' worklog tables filter on an Agent column, while TimeEntry (next line) uses AgentID.
        strSearchString = "Agent = '" & Replace(Session("LoginID"), "'", "''") & "'"
        vSearchString = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
        strSearchAgent = Replace(Session("LoginID"), "'", "''")
        ' MaxRows caps only the final summary read. The source queries below use a fixed limit of
        ' 999999.
        vShowAll = Session("MaxRows")
        strMask = "TimeEntryData"


        ' When ShowToday is set at all, the CalendarDate argument is ignored and today's range is
        ' used instead. The current login is also stored as TimeSearchAgent.
        If Not IsNothing(Session("ShowToday")) Then

            Dim dtNow As Date = Now
            strFromDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " 00:00:00"
            strToDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " 23:59:59"
            strSearchString = "Agent = '" & Replace(Session("LoginID"), "'", "''") & "'"
            vSearchString = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"

            Session.Remove("TimeSearchAgent")
            Session.Add("TimeSearchAgent", Session("LoginID"))
            ' strSearchAgent is only checked for being blank near the end, so it is assigned here
            ' without quote escaping.
            strSearchAgent = Session("LoginID")

        End If

        If IsNothing(vSearchString) Then
            GoTo Exit_Function
        End If

        ' The delete that follows and the one on the next statement clear this user's earlier
        ' staging rows. Without them, totals from previous calls would be added into the new sum.
        obj = CreateObject("EasyAccess.biz")
        'Populate TimeEntryMask

        o = obj.EASQL("Delete from TimeEntryData where C1 = '" & Replace(Session("LoginID"), "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)

        o = obj.EASQL("Delete from TimeEntryDataSummary where C1 = '" & Replace(Session("LoginID"), "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)


        ' TimeEntry rows for the day come back newest first. Their Duration feeds the same staging
        ' table as the worklogs' HoursWorked.
        oRs = obj.EAGet("TimeEntry", "*", "" & vSearchString & " And TimeEntryDate >= '" & strFromDate & "' And TimeEntryDate <= '" & strToDate & "'", 999999, "TimeEntryDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        oDR = oRs
        strFound = oDR.RecordCount
        ' The loop runs only when the recordset is not already at EOF, so an empty result adds
        ' nothing.
        If Not oDR.EOF Then
            oDR.MoveFirst()
            While Not oDR.EOF

                bizObject = CreateObject("EasyAccess.biz")
                ' Each row becomes (login, date without time, hours). The date is cut to Y-M-D so
                ' every entry on the day groups together later. Commas become dots so a value
                ' shown as 1,5 under a comma-decimal locale is inserted as the numeric literal
                ' 1.5.
                o = bizObject.EASQL("Insert into TimeEntryData values ('" & Replace(Session("LoginID"), "'", "''") & "', '" & Year(oDR.Fields("TimeEntryDate").Value) & "-" & Month(oDR.Fields("TimeEntryDate").Value) & "-" & Day(oDR.Fields("TimeEntryDate").Value) & "', " & Replace((oDR.Fields("Duration").Value), ",", ".") & ")", Session("LoginType"), Session("LoginID"), Session.SessionID)
                bizObject = Nothing
                oDR.MoveNext()
            End While
        End If
        ' The recordset is closed before oDR is pointed at the next table's result.
        oDR.Close()
        obj = Nothing


        obj = CreateObject("EasyAccess.biz")
        ' The five worklog blocks that follow are identical apart from the table name. Each
        ' filters on Agent and WorklogDate and stages HoursWorked.
        oRs = obj.EAGet("IncidentWorklog", "*", "" & strSearchString & " And WorklogDate >= '" & strFromDate & "' And WorklogDate <= '" & strToDate & "'", 999999, "WorklogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        oDR = oRs
        strFound = oDR.RecordCount
        If Not oDR.EOF Then
            oDR.MoveFirst()
            While Not oDR.EOF

                bizObject = CreateObject("EasyAccess.biz")
                o = bizObject.EASQL("Insert into TimeEntryData values ('" & Replace(Session("LoginID"), "'", "''") & "', '" & Year(oDR.Fields("WorkLogDate").Value) & "-" & Month(oDR.Fields("WorkLogDate").Value) & "-" & Day(oDR.Fields("WorkLogDate").Value) & "', " & Replace((oDR.Fields("HoursWorked").Value), ",", ".") & ")", Session("LoginType"), Session("LoginID"), Session.SessionID)
                bizObject = Nothing
                oDR.MoveNext()
            End While
        End If
        oDR.Close()
        obj = Nothing

        obj = CreateObject("EasyAccess.biz")
        oRs = obj.EAGet("ChangeWorklog", "*", "" & strSearchString & " And WorklogDate >= '" & strFromDate & "' And WorklogDate <= '" & strToDate & "'", 999999, "WorklogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        oDR = oRs
        strFound = oDR.RecordCount
        If Not oDR.EOF Then
            oDR.MoveFirst()
            While Not oDR.EOF

                bizObject = CreateObject("EasyAccess.biz")
                o = bizObject.EASQL("Insert into TimeEntryData values ('" & Replace(Session("LoginID"), "'", "''") & "', '" & Year(oDR.Fields("WorkLogDate").Value) & "-" & Month(oDR.Fields("WorkLogDate").Value) & "-" & Day(oDR.Fields("WorkLogDate").Value) & "', " & Replace((oDR.Fields("HoursWorked").Value), ",", ".") & ")", Session("LoginType"), Session("LoginID"), Session.SessionID)
                bizObject = Nothing
                oDR.MoveNext()
            End While
        End If
        oDR.Close()
        obj = Nothing


        obj = CreateObject("EasyAccess.biz")
        oRs = obj.EAGet("TaskWorklog", "*", "" & strSearchString & " And WorklogDate >= '" & strFromDate & "' And WorklogDate <= '" & strToDate & "'", 999999, "WorklogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        oDR = oRs
        strFound = oDR.RecordCount
        If Not oDR.EOF Then
            oDR.MoveFirst()
            While Not oDR.EOF

                bizObject = CreateObject("EasyAccess.biz")
                o = bizObject.EASQL("Insert into TimeEntryData values ('" & Replace(Session("LoginID"), "'", "''") & "', '" & Year(oDR.Fields("WorkLogDate").Value) & "-" & Month(oDR.Fields("WorkLogDate").Value) & "-" & Day(oDR.Fields("WorkLogDate").Value) & "', " & Replace((oDR.Fields("HoursWorked").Value), ",", ".") & ")", Session("LoginType"), Session("LoginID"), Session.SessionID)
                bizObject = Nothing
                oDR.MoveNext()
            End While
        End If
        oDR.Close()
        obj = Nothing

        obj = CreateObject("EasyAccess.biz")
        oRs = obj.EAGet("ProjectWorklog", "*", "" & strSearchString & " And WorklogDate >= '" & strFromDate & "' And WorklogDate <= '" & strToDate & "'", 999999, "WorklogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        oDR = oRs
        strFound = oDR.RecordCount
        If Not oDR.EOF Then
            oDR.MoveFirst()
            While Not oDR.EOF

                bizObject = CreateObject("EasyAccess.biz")
                o = bizObject.EASQL("Insert into TimeEntryData values ('" & Replace(Session("LoginID"), "'", "''") & "', '" & Year(oDR.Fields("WorkLogDate").Value) & "-" & Month(oDR.Fields("WorkLogDate").Value) & "-" & Day(oDR.Fields("WorkLogDate").Value) & "', " & Replace((oDR.Fields("HoursWorked").Value), ",", ".") & ")", Session("LoginType"), Session("LoginID"), Session.SessionID)
                bizObject = Nothing
                oDR.MoveNext()
            End While
        End If
        oDR.Close()
        obj = Nothing

        obj = CreateObject("EasyAccess.biz")
        oRs = obj.EAGet("ProblemWorklog", "*", "" & strSearchString & " And WorklogDate >= '" & strFromDate & "' And WorklogDate <= '" & strToDate & "'", 999999, "WorklogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        oDR = oRs
        strFound = oDR.RecordCount
        If Not oDR.EOF Then
            oDR.MoveFirst()
            While Not oDR.EOF

                bizObject = CreateObject("EasyAccess.biz")
                o = bizObject.EASQL("Insert into TimeEntryData values ('" & Replace(Session("LoginID"), "'", "''") & "', '" & Year(oDR.Fields("WorkLogDate").Value) & "-" & Month(oDR.Fields("WorkLogDate").Value) & "-" & Day(oDR.Fields("WorkLogDate").Value) & "', " & Replace((oDR.Fields("HoursWorked").Value), ",", ".") & ")", Session("LoginType"), Session("LoginID"), Session.SessionID)
                bizObject = Nothing
                oDR.MoveNext()
            End While
        End If
        oDR.Close()
        obj = Nothing

        obj = CreateObject("EasyAccess.biz")
        oRs = obj.EAGet("KnownErrorWorklog", "*", "" & strSearchString & " And WorklogDate >= '" & strFromDate & "' And WorklogDate <= '" & strToDate & "'", 999999, "WorklogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        oDR = oRs
        strFound = oDR.RecordCount
        If Not oDR.EOF Then
            oDR.MoveFirst()
            While Not oDR.EOF

                bizObject = CreateObject("EasyAccess.biz")
                o = bizObject.EASQL("Insert into TimeEntryData values ('" & Replace(Session("LoginID"), "'", "''") & "', '" & Year(oDR.Fields("WorkLogDate").Value) & "-" & Month(oDR.Fields("WorkLogDate").Value) & "-" & Day(oDR.Fields("WorkLogDate").Value) & "', " & Replace((oDR.Fields("HoursWorked").Value), ",", ".") & ")", Session("LoginType"), Session("LoginID"), Session.SessionID)
                bizObject = Nothing
                oDR.MoveNext()
            End While
        End If
        oDR.Close()
        obj = Nothing

        obj = CreateObject("EasyAccess.biz")
        ' This groups the staged rows by login and date and sums the hours. For example, a
        ' TimeEntry of 2 plus an incident worklog of 1.5 on the same day give one summary row with
        ' C3 = 3.5.
        o = obj.EASQL("Insert into TimeEntryDataSummary (C1, C2, C3) Select Distinct C1, C2, Sum(C3) as C3 from TimeEntryData where C1 = '" & Replace(Session("LoginID"), "'", "''") & "' Group By C1, C2", Session("LoginType"), Session("LoginID"), Session.SessionID)

        obj = Nothing

        obj = CreateObject("EasyAccess.biz")
        ' A blank agent runs the query with the always-false condition 1=2. That returns an empty
        ' recordset, and the function then returns 0.
        If Trim(strSearchAgent).Length > 0 Then

            ' Summary rows are ordered by date descending. Because the source range covers a
            ' single day, the first row holds that day's total.
            oRs = obj.EAGet("TimeEntryDataSummary", "*", "C1 = '" & Replace(Session("LoginID"), "'", "''") & "'", vShowAll, "C2 Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        Else

            oRs = obj.EAGet("TimeEntryDataSummary", "*", "1=2", vShowAll, "C2 Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        End If

        oDR = oRs

        If Not oDR.EOF Then
            oDR.MoveFirst()
            ' Only C3 of the first row is returned. It is converted to Decimal on assignment.
            GetHoursForDay = oDR.Fields("C3").Value
        Else

            ' An empty summary means nothing was logged for the day, so the result is 0.
            GetHoursForDay = 0

        End If

        oDR.Close()
        obj = Nothing

' The normal path reaches this label after closing the last recordset.
Exit_Function:

        Exit Function
' A trapped error jumps here and the function ends with whatever result was set before the error,
' which is 0 if none was. Staging rows written before the error stay until the next call deletes
' them.
Err_Handler:



    End Function

End Class
