' Resolves every open incident linked to the current problem when the user clicks the
' resolve-related button, then reports how many were resolved on the problem page. The handler
' reads the problem's 'Related To' associations to incidents and re-queries each linked incident
' that is neither Closed nor Resolved. For each such incident it updates status, resolution text,
' dates and SLA-based call duration, runs notification and SLA checks, and saves a work log entry,
' all through late-bound business objects. It relies on session values set elsewhere: the locked
' problem ID, the resolution text, and the login ID and type.
Imports System
Imports System.Data
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data.OleDb
Imports Microsoft.VisualBasic
Imports System.Web.Mail


Partial Public Class Problem
	Inherits System.Web.UI.Page

    Private Sub ResolveRelatedIncidents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResolveRelatedIncidents.Click

        ' Error trapping is switched on only when tracing is off; then any error jumps to exitsub
        ' and the handler ends without storing a message or redirecting.
        If Session("Tracing") = "False" Then
            On Error GoTo exitsub
        End If

        Dim dataSet As ADODB.Recordset = New ADODB.Recordset
        Dim dataSet2 As ADODB.Recordset = New ADODB.Recordset
        ' values holds the work log fields and columns the incident update fields, each as a 'Name
        ' = value' text fragment; both arrays are reused and overwritten for each incident.
        Dim values(255) As Object
        Dim columns(255) As Object
        ' rowCount counts incidents actually resolved here, while count is the number of
        ' associations found, so the final message can read '2 of 3' when one linked incident was
        ' already closed.
        Dim rowCount As Integer = 0
        Dim count As Integer = 0

        ' Without a login in session the user is sent to the login page flagged as a session
        ' timeout.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=" & "True")
        End If

        Dim obj As Object = CreateObject("EasyAccess.biz")
        ' Fetches the linked incident ID of each association where this problem is 'Related To' an
        ' incident on both sides, ordered by AssociationID.
        dataSet = obj.EAGet("Association", "AssociatedEAModuleID", "PrimaryAssociationType = '" & "Related To" & "' And SecondaryAssociationType = '" & "Related To" & "' And EAModule = '" & "Problem" & "' And EAModuleID = " & Session("RecordLockProblemID") & " And AssociatedEAModule = '" & "Incident" & "'", 99999, "AssociationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' Taken before the loop as the denominator of the final message, so it includes
        ' associations whose incidents are later skipped.
        count = dataSet.RecordCount

        ' With no related incidents a message is stored and the user is returned to the problem
        ' page before the loop.
        If dataSet.EOF Then
            dataSet.Close()
            obj = Nothing
            Session.Remove("ResolvedRelatedMessage")
            Session.Add("ResolvedRelatedMessage", "There are no Related Incidents.")
            Response.Redirect("Problem.aspx")
        End If

        If Not dataSet.EOF Then
            dataSet.MoveFirst()
        End If

        While Not dataSet.EOF
            Dim agent As String
            Dim criteriaFlag As Boolean

            ' Association rows whose incident ID is null or non-numeric are skipped, since the ID
            ' is placed unquoted into the incident query.
            If Not IsDBNull(dataSet.Fields("AssociatedEAModuleID").Value()) Then
                If IsNumeric(dataSet.Fields("AssociatedEAModuleID").Value) Then
                    Dim obj2 As Object = CreateObject("EasyAccess.biz")
                    ' The query itself excludes Closed and Resolved incidents, so a finished
                    ' incident returns no rows and counts toward count but not rowCount.
                    dataSet2 = obj2.EAGet("Incident", "Status, StartDate, SLAName", "IncidentID = " & dataSet.Fields("AssociatedEAModuleID").Value & " and Status <> " & "'" & "Closed" & "'" & " and Status <> " & "'" & "Resolved" & "'", 99999, "IncidentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

                    If Not dataSet2.EOF Then
                        If Not IsDBNull(dataSet2.Fields("Status").Value()) Then
                            If dataSet2.Fields("Status").Value <> "Resolved" And dataSet2.Fields("Status").Value <> "Closed" Then

                                columns(0) = "Status = 'Resolved'"
                                columns(1) = "ResolutionSummary = '" & Replace(Session("ProblemResolution"), "'", "''") & "'"

                                Dim resolvedDateCriteria As String = ""
                                Dim dtNow As Date = System.DateTime.Now
                                ' Builds a year-month-day hour:minute:second string without zero
                                ' padding; the same dtNow is reused below for the work log
                                ' CreateDate and LastModifiedDate.
                                resolvedDateCriteria = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
                                columns(2) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
                                columns(3) = "LastModifiedDate = '" & Trim(resolvedDateCriteria) & "'"


                                'Set call duration (diff between start and resolved dates)
                                Dim startDate As Date
                                ' Call duration is the outage from the incident's start to now, as
                                ' computed by CalculateOutage under the incident's SLA.
                                startDate = dataSet2.Fields("StartDate").Value
                                Dim nowDate As Date
                                nowDate = Now

                                Dim slaName As String
                                If Not IsDBNull(dataSet2.Fields("SLAName").Value) Then
                                    slaName = dataSet2.Fields("SLAName").Value
                                Else
                                    slaName = " "
                                End If

                                ' A null SLA name was set to a single space, which trims to empty,
                                ' so both null and blank names fall back to 'Default SLA'.
                                If Trim(slaName) = "" Then
                                    slaName = "Default SLA"
                                End If

                                Dim obj4 As Object = CreateObject("EasyAccess.biz")
                                Dim callDurationCriteria As Double = 0
                                callDurationCriteria = obj4.CalculateOutage(startDate, nowDate, slaName)
                                obj4 = Nothing

                                ' The outage is divided by 60 and any comma decimal separator
                                ' becomes a dot so the number stays valid in the update text; for
                                ' example 90 gives 1.5.
                                columns(4) = "CallDuration = " & Replace((callDurationCriteria / 60), ",", ".")

                                columns(5) = "ResolutionDate = '" & resolvedDateCriteria & "'"

                                Dim incidentIDCriteria As String
                                Dim findID As Object
                                Dim result As Object
                                incidentIDCriteria = "IncidentID = " & dataSet.Fields("AssociatedEAModuleID").Value

                                findID = dataSet.Fields("AssociatedEAModuleID").Value
                                agent = Session("LoginID")

                                obj = CreateObject("EasyAccess.biz")
                                ' Writes the six columns entries to the incident matching
                                ' incidentIDCriteria, attributing the change to the logged-in
                                ' agent.
                                result = obj.EAUpdate(findID, "Incident", incidentIDCriteria, agent, columns, Session("LoginType"), Session("LoginID"), Session.SessionID)
                                obj = Nothing


                                Dim incidentID As VariantType
                                incidentID = dataSet.Fields("AssociatedEAModuleID").Value
                                agent = Session("LoginID")

                                obj = CreateObject("EasyAccess.biz")
                                ' Notification rules and SLA state are evaluated only after the
                                ' update, so they see the incident already marked Resolved.
                                criteriaFlag = obj.CheckNotificationCriteria(incidentID, agent, "Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
                                obj = Nothing

                                obj = CreateObject("EasyAccess.biz")
                                result = obj.checkSLA(incidentID, "Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
                                obj = Nothing

                                'Save a worklog with detail
                                values(0) = "IncidentID = '" & findID & "'"
                                ' The doubled single quotes become single quotes in the stored
                                ' comment, which names the problem the resolution came from.
                                values(1) = "Comments = '" & "This Incident was automatically Resolved via ''Resolve Related Incidents'' from related Problem " & Session("RecordLockProblemID") & "'"
                                values(2) = "HoursWorked = 0"
                                Dim datum As Date
                                datum = Now
                                Dim workLogDateCriteria As String
                                workLogDateCriteria = Year(datum) & "-" & Month(datum) & "-" & Day(datum) & " " & Hour(datum) & ":" & Minute(datum) & ":" & Second(datum)
                                values(3) = "WorkLogDate = '" & workLogDateCriteria & "'"
                                values(4) = "Agent = '" & Replace(Session("LoginID"), "'", "''") & "'"

                                Dim createDateCriteria As String = ""
                                ' CreateDate and LastModifiedDate reuse dtNow, matching the
                                ' incident's resolution time, while WorkLogDate above comes from a
                                ' fresh Now read slightly later.
                                If Trim(System.DateTime.Now).Length() <> 0 And IsDate(System.DateTime.Now) = True Then
                                    createDateCriteria = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
                                    values(5) = "CreateDate = '" & Trim(createDateCriteria) & "'"
                                End If

                                Dim lastModifiedDateCriteria As String = ""
                                lastModifiedDateCriteria = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

                                values(6) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
                                values(7) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
                                values(8) = "LastModifiedDate = '" & Trim(lastModifiedDateCriteria) & "'"

                                obj = CreateObject("BizClass.NET")
                                ' The value EASave returns is passed on as the record identifier
                                ' for the work log notification check.
                                result = obj.EASave("IncidentWorkLog", "WorkLogID", values, Session("LoginType"), Session("LoginID"), Session.SessionID)
                                obj = Nothing

                                Dim obj9 As Object = CreateObject("BizClass.NET")
                                criteriaFlag = obj9.CheckNotificationCriteria(result, agent, "IncidentWorklog", Session("LoginType"), Session("LoginID"), Session.SessionID)
                                obj9 = Nothing

                                ' An incident is counted only after its update, checks and work
                                ' log have all run.
                                rowCount = rowCount + 1
                            End If
                        End If
                    End If
                    ' dataSet2 is opened once per numeric incident ID and closed here, whether or
                    ' not that incident was resolved.
                    dataSet2.Close()
                    obj2 = Nothing
                End If
            End If
            dataSet.MoveNext()
        End While
        dataSet.Close()
        obj = Nothing

        ' Incident dirty data is cleared once after the loop, and only if at least one incident
        ' changed.
        If rowCount > 0 Then
            Dim obj7 As bizClass = New bizClass
            obj7.ClearIncidentDirtyData()
            obj7 = Nothing
        End If

        Session.Remove("ResolvedRelatedMessage")
        ' The message is read back on Problem.aspx; removing it first keeps only the latest
        ' outcome in session.
        Session.Add("ResolvedRelatedMessage", rowCount & " of " & count & " Related Incidents have been Resolved.")
        Response.Redirect("Problem.aspx")
exitsub:
    End Sub

End Class
