' Builds a one-user timesheet PDF for the current month, or for today only when the ShowToday
' session value is present, and sends it back as the response. Time rows for the logged-in user
' are read from TimeEntry and six worklog tables through the EasyAccess.biz COM object and copied
' into the scratch table TimeEntryData, keyed by the login ID in column C1. Those rows are then
' summed per day into TimeEntryDataSummary before the Crystal report TimeSheet.rpt is loaded and
' given the agent and date-range parameters. The report is exported to a uniquely named PDF in the
' temp folder, read into memory, deleted and written to the response.
Imports System.IO
Imports System.Data.OleDb
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Partial Public Class TimeCalendar
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Runs the whole pipeline in one pass: clear the scratch tables, refill them from every time
    ''' source, summarise, render the report and stream the PDF. The scratch steps must finish
    ''' before the report is exported, because the summary rows are filled only here.
    ''' </summary>
    Private Sub PrintTimesheet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrintTimesheet.Click
        Dim doc As CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim rs As New ADODB.Recordset
        Dim WLrs As ADODB.Recordset
        Dim StartDate, EndDate, sSQL, ServerBuild As String
        ' Declared with 13 slots, but only 0 to 11 are used, indexed by month number minus one.
        Dim aiDaysMonth(12) As Integer
        Dim MonthMax As Object
        Dim MonDate As Date
        Dim num As Object
        Dim adoRs As Object
        Dim adoRs2 As Object
        Dim ServerBuild1 As Object
        Dim StrSearchAgent As String
        Dim intRecordAffected As Object

        ' The handler is armed only when Tracing is exactly "False"; otherwise errors, and the
        ' exception raised by Response.End, propagate out of the sub unhandled.
        If Session("Tracing") = "False" Then
            On Error GoTo PrintTimesheet_Click_Err_Handler
        End If

        ' Moves back to the first of the month by adding 1 minus the day number, e.g. 15 March
        ' 2024 gives 15, so -14 days lands on 1 March 2024.
        StartDate = DateAdd(DateInterval.Day, (-Day(CDate(Session("CurrentMonthYear"))) + 1), CDate(Session("CurrentMonthYear")))

        'Default monthly days.

        aiDaysMonth(0) = 31 'Jan
        aiDaysMonth(1) = 28 'Feb
        aiDaysMonth(2) = 31 'Mar
        aiDaysMonth(3) = 30 'Apr
        aiDaysMonth(4) = 31 'May
        aiDaysMonth(5) = 30 'Jun
        aiDaysMonth(6) = 31 'Jul
        aiDaysMonth(7) = 31 'Aug
        aiDaysMonth(8) = 30 'Sep
        aiDaysMonth(9) = 31 'Oct
        aiDaysMonth(10) = 30 'Nov
        aiDaysMonth(11) = 31 'Dec

        MonDate = DateAdd(DateInterval.Day, (-Day(CDate(Session("CurrentMonthYear"))) + 1), CDate(Session("CurrentMonthYear")))

        'Correct for Leap years.
        If Year(MonDate) Mod 4 = 0 Then aiDaysMonth(1) = 29   'leap year function
        ' Applied in this order so each later test overrides the earlier one: 2024 gives 29, 1900
        ' becomes 28 again, 2000 goes back to 29.
        If Year(MonDate) Mod 100 = 0 Then aiDaysMonth(1) = 28 'every 100 years is not leap year
        If Year(MonDate) Mod 400 = 0 Then aiDaysMonth(1) = 29 'every 400 years is a leap year

        'Default value for Maximum Date is the last day of the month
        EndDate = DateAdd(DateInterval.Day, (aiDaysMonth(Month(MonDate) - 1) - 1), (MonDate))
        MonthMax = Session("MaxRows")

        ' Any ShowToday value, whatever it holds, narrows the range to today from midnight to
        ' 23:59:59 and resets TimeSearchAgent to the logged-in user.
        If Not IsNothing(Session("ShowToday")) Then
            Dim dtNow As Date = Now
            StartDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " 00:00:00"
            EndDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " 23:59:59"
            ' Single quotes in the login are doubled so the ID stays inside its SQL string
            ' literal.
            ServerBuild = "Agent = '" & Replace(CStr(Session("LoginID")), "'", "''") & "'"
            ' TimeEntry filters on AgentID while the worklog tables filter on Agent, so two filter
            ' strings are kept.
            ServerBuild1 = "AgentID = '" & Replace(CStr(Session("LoginID")), "'", "''") & "'"
            Session.Remove("TimeSearchAgent")
            Session.Add("TimeSearchAgent", Session("LoginID"))
            StrSearchAgent = CStr(Session("LoginID"))
        Else
            ' Rebuilds the bounds as unpadded text, e.g. "2024-3-1 00:00:00" and "2024-3-31
            ' 23:59:59", and these strings are used both in the SQL filters and as report
            ' parameters.
            StartDate = Year(StartDate) & "-" & Month(StartDate) & "-" & Day(StartDate) & " 00:00:00"
            EndDate = Year(EndDate) & "-" & Month(EndDate) & "-" & Day(EndDate) & " 23:59:59"
            ServerBuild1 = "AgentID = '" & Replace(CStr(Session("LoginID")), "'", "''") & "'"
            ServerBuild = "Agent = '" & Replace(CStr(Session("LoginID")), "'", "''") & "'"
        End If

        'Clear the Temp File
        If IsNothing(ServerBuild1) Then Exit Sub

        ' Removes this login's earlier scratch rows first; without it, printing twice would add
        ' the same hours again to the summary.
        adoRs = CreateObject("EasyAccess.biz")
        sSQL = "Delete from TimeEntryData where C1 = '" & Replace(Session("LoginID"), "'", "''") & "'"
        num = adoRs.EASQL(sSQL, Session("LoginType"), Session("LoginID"), Session.SessionID)

        sSQL = "Delete from TimeEntryDataSummary where C1 = '" & Replace(CStr(Session("LoginID")), "'", "''") & "'"
        num = adoRs.EASQL(sSQL, Session("LoginType"), Session("LoginID"), Session.SessionID)

        'Get Incident Time
        WLrs = adoRs.EAGet("TimeEntry", "*", ServerBuild1 & " And TimeEntryDate >= '" & StartDate & "' And TimeEntryDate <= '" & EndDate & "'", 999999, "TimeEntryDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        intRecordAffected = WLrs.RecordCount
        If Not WLrs.EOF Then
            WLrs.MoveFirst()
            Do While Not WLrs.EOF

                adoRs2 = CreateObject("EasyAccess.biz")
                ' Stores login, the date with its time part dropped, and the duration. Commas are
                ' turned into dots so a value like 1,5 becomes the SQL number 1.5.
                num = adoRs2.EASQL("Insert into TimeEntryData values ('" & Replace(CStr(Session("LoginID")), "'", "''") & "', '" & Year(WLrs.Fields("TimeEntryDate").Value) & "-" & _
                                        Month(WLrs.Fields("TimeEntryDate").Value) & "-" & Day(WLrs.Fields("TimeEntryDate").Value) & "', " & Replace(WLrs.Fields("Duration").Value, ",", ".") & ")", Session("LoginType"), Session("LoginID"), Session.SessionID)
                adoRs2 = Nothing

                WLrs.MoveNext()
            Loop
        End If
        WLrs.Close()

        adoRs = Nothing

        'Incident worklog
        adoRs = CreateObject("EasyAccess.biz")
        ' Each worklog block repeats the TimeEntry pattern, reading HoursWorked by WorklogDate and
        ' appending to the same scratch table.
        WLrs = adoRs.EAGet("IncidentWorklog", "*", ServerBuild & " And WorklogDate >= '" & StartDate & "' And WorklogDate <= '" & EndDate & "'", 999999, "WorklogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        intRecordAffected = WLrs.RecordCount
        If Not WLrs.EOF Then
            WLrs.MoveFirst()
            Do While Not WLrs.EOF

                adoRs2 = CreateObject("EasyAccess.biz")
                num = adoRs2.EASQL("Insert into TimeEntryData values ('" & Replace(CStr(Session("LoginID")), "'", "''") & "', '" & Year(WLrs.Fields("WorkLogDate").Value) & "-" & _
                                        Month(WLrs.Fields("WorkLogDate").Value) & "-" & Day(WLrs.Fields("WorkLogDate").Value) & "', " & Replace(WLrs.Fields("HoursWorked").Value, ",", ".") & ")", Session("LoginType"), Session("LoginID"), Session.SessionID)
                adoRs2 = Nothing

                WLrs.MoveNext()
            Loop
        End If
        WLrs.Close()

        adoRs = Nothing

        'Change worklog
        adoRs = CreateObject("EasyAccess.biz")
        WLrs = adoRs.EAGet("ChangeWorklog", "*", ServerBuild & " And WorklogDate >= '" & StartDate & "' And WorklogDate <= '" & EndDate & "'", 999999, "WorklogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        intRecordAffected = WLrs.RecordCount
        If Not WLrs.EOF Then
            WLrs.MoveFirst()
            Do While Not WLrs.EOF

                adoRs2 = CreateObject("EasyAccess.biz")
                num = adoRs2.EASQL("Insert into TimeEntryData values ('" & Replace(CStr(Session("LoginID")), "'", "''") & "', '" & Year(WLrs.Fields("WorkLogDate").Value) & "-" & _
                                        Month(WLrs.Fields("WorkLogDate").Value) & "-" & Day(WLrs.Fields("WorkLogDate").Value) & "', " & Replace(WLrs.Fields("HoursWorked").Value, ",", ".") & ")", Session("LoginType"), Session("LoginID"), Session.SessionID)
                adoRs2 = Nothing

                WLrs.MoveNext()
            Loop
        End If
        WLrs.Close()

        adoRs = Nothing

        'Task worklog
        adoRs = CreateObject("EasyAccess.biz")
        WLrs = adoRs.EAGet("TaskWorklog", "*", ServerBuild & " And WorklogDate >= '" & StartDate & "' And WorklogDate <= '" & EndDate & "'", 999999, "WorklogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        intRecordAffected = WLrs.RecordCount
        If Not WLrs.EOF Then
            WLrs.MoveFirst()
            Do While Not WLrs.EOF

                adoRs2 = CreateObject("EasyAccess.biz")
                num = adoRs2.EASQL("Insert into TimeEntryData values ('" & Replace(CStr(Session("LoginID")), "'", "''") & "', '" & Year(WLrs.Fields("WorkLogDate").Value) & "-" & _
                                        Month(WLrs.Fields("WorkLogDate").Value) & "-" & Day(WLrs.Fields("WorkLogDate").Value) & "', " & Replace(WLrs.Fields("HoursWorked").Value, ",", ".") & ")", Session("LoginType"), Session("LoginID"), Session.SessionID)
                adoRs2 = Nothing

                WLrs.MoveNext()
            Loop
        End If
        WLrs.Close()

        adoRs = Nothing

        'Project worklog
        adoRs = CreateObject("EasyAccess.biz")
        WLrs = adoRs.EAGet("ProjectWorklog", "*", ServerBuild & " And WorklogDate >= '" & StartDate & "' And WorklogDate <= '" & EndDate & "'", 999999, "WorklogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        intRecordAffected = WLrs.RecordCount
        If Not WLrs.EOF Then
            WLrs.MoveFirst()
            Do While Not WLrs.EOF

                adoRs2 = CreateObject("EasyAccess.biz")
                num = adoRs2.EASQL("Insert into TimeEntryData values ('" & Replace(CStr(Session("LoginID")), "'", "''") & "', '" & Year(WLrs.Fields("WorkLogDate").Value) & "-" & _
                                        Month(WLrs.Fields("WorkLogDate").Value) & "-" & Day(WLrs.Fields("WorkLogDate").Value) & "', " & Replace(WLrs.Fields("HoursWorked").Value, ",", ".") & ")", Session("LoginType"), Session("LoginID"), Session.SessionID)
                adoRs2 = Nothing

                WLrs.MoveNext()
            Loop
        End If
        WLrs.Close()

        adoRs = Nothing

        'Problem worklog
        adoRs = CreateObject("EasyAccess.biz")
        WLrs = adoRs.EAGet("ProblemWorklog", "*", ServerBuild & " And WorklogDate >= '" & StartDate & "' And WorklogDate <= '" & EndDate & "'", 999999, "WorklogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        intRecordAffected = WLrs.RecordCount
        If Not WLrs.EOF Then
            WLrs.MoveFirst()
            Do While Not WLrs.EOF

                adoRs2 = CreateObject("EasyAccess.biz")
                num = adoRs2.EASQL("Insert into TimeEntryData values ('" & Replace(CStr(Session("LoginID")), "'", "''") & "', '" & Year(WLrs.Fields("WorkLogDate").Value) & "-" & _
                                        Month(WLrs.Fields("WorkLogDate").Value) & "-" & Day(WLrs.Fields("WorkLogDate").Value) & "', " & Replace(WLrs.Fields("HoursWorked").Value, ",", ".") & ")", Session("LoginType"), Session("LoginID"), Session.SessionID)
                adoRs2 = Nothing

                WLrs.MoveNext()
            Loop
        End If
        WLrs.Close()

        adoRs = Nothing

        'Known Error worklog
        adoRs = CreateObject("EasyAccess.biz")
        WLrs = adoRs.EAGet("KnownErrorWorklog", "*", ServerBuild & " And WorklogDate >= '" & StartDate & "' And WorklogDate <= '" & EndDate & "'", 999999, "WorklogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        intRecordAffected = WLrs.RecordCount
        If Not WLrs.EOF Then
            WLrs.MoveFirst()
            Do While Not WLrs.EOF

                adoRs2 = CreateObject("EasyAccess.biz")
                num = adoRs2.EASQL("Insert into TimeEntryData values ('" & Replace(CStr(Session("LoginID")), "'", "''") & "', '" & Year(WLrs.Fields("WorkLogDate").Value) & "-" & _
                                        Month(WLrs.Fields("WorkLogDate").Value) & "-" & Day(WLrs.Fields("WorkLogDate").Value) & "', " & Replace(WLrs.Fields("HoursWorked").Value, ",", ".") & ")", Session("LoginType"), Session("LoginID"), Session.SessionID)
                adoRs2 = Nothing

                WLrs.MoveNext()
            Loop
        End If
        WLrs.Close()

        adoRs = Nothing

        'update the rsTempSummary
        adoRs = CreateObject("EasyAccess.biz")
        ' Collapses scratch rows to one row per day by summing C3, e.g. two rows for 2024-3-4
        ' holding 1.5 and 2 give one row with 3.5.
        num = adoRs.EASQL("Insert into TimeEntryDataSummary (C1, C2, C3) Select Distinct C1, C2, Sum(C3) as C3 from TimeEntryData where C1 = '" & Replace(CStr(Session("LoginID")), "'", "''") & "' Group By C1, C2", Session("LoginType"), Session("LoginID"), Session.SessionID)

        adoRs = Nothing

        ' Instantiate Report Document object
        Dim paramFields As New CrystalDecisions.Shared.ParameterFields
        Dim paramField As New CrystalDecisions.Shared.ParameterField
        Dim paramDiscreteValue As New CrystalDecisions.Shared.ParameterDiscreteValue
        Dim paramField1 As New CrystalDecisions.Shared.ParameterField
        Dim paramDiscreteValue1 As New CrystalDecisions.Shared.ParameterDiscreteValue
        Dim paramField2 As New CrystalDecisions.Shared.ParameterField
        Dim paramDiscreteValue2 As New CrystalDecisions.Shared.ParameterDiscreteValue
        Dim myTableLogonInfos As New CrystalDecisions.Shared.TableLogOnInfos
        Dim myTableLogonInfo As New CrystalDecisions.Shared.TableLogOnInfo
        Dim crConnectionInfo As New CrystalDecisions.Shared.ConnectionInfo
        Dim myTable As CrystalDecisions.CrystalReports.Engine.Table
        Dim myTables As CrystalDecisions.CrystalReports.Engine.Tables
        Dim rptReportsURL As String

        doc = New CrystalDecisions.CrystalReports.Engine.ReportDocument

        ' Makes sure the folder path ends in a backslash before the file name is appended.
        If Right(CStr(Session("ReportsURL")), 1) <> "\" Then
            rptReportsURL = CStr(Session("ReportsURL") & "\")
        Else
            rptReportsURL = CStr(Session("ReportsURL"))
        End If
        If File.Exists(rptReportsURL & "TimeSheet.rpt") = False Then
            ' If the configured folder lacks TimeSheet.rpt, falls back to a subfolder of the
            ' page's directory named by Session("Version").
            rptReportsURL = Server.MapPath(".") & "\" & Session("Version") & "\"
        End If

        If File.Exists(rptReportsURL & "TimeSheet.rpt") = False Then
            ' Shows the failure as a client-side VBScript message box through the ErrorMessage
            ' label. The text is looked up in Application under the language value joined to the
            ' English sentence.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Report File could not be located. Please check your Report Configuration or contact your .Biz Administrator.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            doc.Close()
            doc.Dispose()
            Exit Sub
        End If

        doc.Load(rptReportsURL & "TimeSheet.rpt")
        ' Only for MSSQL does each report table get the session's server, database and
        ' credentials; other versions keep the connection saved in the report.
        If Session("Version") = "MSSQL" Then
            crConnectionInfo.Password = CStr(Session("ReportDBLoginIDPassword"))
            crConnectionInfo.DatabaseName = CStr(Session("ReportDatabase"))
            crConnectionInfo.ServerName = CStr(Session("ReportServerName"))
            crConnectionInfo.UserID = CStr(Session("ReportDBLoginID"))

            myTables = doc.Database.Tables
            For Each myTable In myTables
                myTableLogonInfo = myTable.LogOnInfo
                myTableLogonInfo.ConnectionInfo = crConnectionInfo
                myTable.ApplyLogOnInfo(myTableLogonInfo)
            Next
        End If

        CrystalReportViewer1.DisplayGroupTree = False
        CrystalReportViewer1.DisplayToolbar = False

        'Export to PDF - Put it in the Temp folder

        Dim diskOpts As CrystalDecisions.Shared.DiskFileDestinationOptions
        Dim PDFFileName As String
        Dim crExportOptions As CrystalDecisions.Shared.ExportOptions

        ' The GUID in "N" form (32 hex digits without hyphens) gives each request its own file, so
        ' concurrent prints do not overwrite each other.
        PDFFileName = Environ("Temp") & "\CrystalReportTempFile" & Guid.NewGuid().ToString("N") & ".pdf"
        diskOpts = New CrystalDecisions.Shared.DiskFileDestinationOptions()
        diskOpts.DiskFileName = PDFFileName
        crExportOptions = doc.ExportOptions
        With crExportOptions
            .DestinationOptions = diskOpts
            .ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
            .ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat
        End With

        paramField.ParameterFieldName = "ReportAgentID"
        paramDiscreteValue.Value = Session("LoginID")
        paramField.CurrentValues.Add(paramDiscreteValue)
        paramFields.Add(paramField)
        ' SetParameterValue is what hands each value to the loaded report; the same pattern
        ' repeats for the start and end dates below.
        doc.SetParameterValue("ReportAgentID", paramDiscreteValue)

        paramField1.ParameterFieldName = "ReportStartDate"
        paramDiscreteValue1.Value = StartDate
        paramField1.CurrentValues.Add(paramDiscreteValue1)
        paramFields.Add(paramField1)
        doc.SetParameterValue("ReportStartDate", paramDiscreteValue1)

        paramField2.ParameterFieldName = "ReportEndDate"
        paramDiscreteValue2.Value = EndDate
        paramField2.CurrentValues.Add(paramDiscreteValue2)
        paramFields.Add(paramField2)
        doc.SetParameterValue("ReportEndDate", paramDiscreteValue2)

        ' Renders the report to the PDF file with the disk and format options set above; the
        ' document is then released before the file is read.
        doc.Export()
        doc.Close()
        doc.Dispose()
        doc = Nothing

        ' Send the output to the Response stream.

        Response.Clear()

        Response.Buffer() = True
        Response.ContentType = "application/pdf"

        ' The bytes are read into memory before the file is deleted, so the temp file does not
        ' outlive the request.
        Dim pdfBytes As Byte() = File.ReadAllBytes(PDFFileName)

        'Delete the Temp report file.
        File.Delete(PDFFileName)

        Response.BinaryWrite(pdfBytes)
        Response.Flush()
        ' Stops the page's own markup from being appended after the PDF bytes. Response.End then
        ' ends the request by raising ThreadAbortException.
        Response.SuppressContent = True
        Response.End()

' When the handler is armed, any error jumps here and the sub ends with a message and no PDF.
PrintTimesheet_Click_Err_Handler:
        ' The document is closed here too, since an error can occur after it was created and
        ' before the normal close.
        If Not doc Is Nothing Then
            doc.Close()
            doc.Dispose()
        End If
        ' The abort raised by Response.End is skipped so a successful download shows no error.
        ' Quotes are doubled and line breaks turned into spaces to keep the VBScript string
        ' literal valid on one line.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Err.Description, """", """"""), vbCrLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"

    End Sub
End Class
