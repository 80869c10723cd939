' Handles this calendar page's buttons, all driven by the Date kept in Session "CurrentMonthYear".
' The month buttons shift that date by one month and redirect back to TimeCalendar.aspx so the
' page rebuilds for the new month. The print handler loads the DetailedActivity Crystal report,
' passes the login ID and the shown month's first and last moments as parameters, exports a PDF to
' a temp file and streams it as the whole response. The cell handler turns the day number shown in
' C11 into a full date, stores it in "DayTimerDate" and opens the day timer.
Partial Public Class TimeCalendar
    Inherits System.Web.UI.Page

    Private Sub PrintDetailReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintDetailReport.Click
        ' Only when Tracing is "False" do runtime errors jump to TracingON; otherwise they
        ' propagate to the page.
        If Session.Item("Tracing") = "False" Then On Error GoTo TracingON
        Dim StartDateS, EndDateS As String
        Session.Remove("ShowToday")
        ' The report covers the month the calendar shows, its dates written as the timesheet report's are.
        StartDateS = Year(Session.Item("CurrentMonthYear")) & "-" & Month(Session.Item("CurrentMonthYear")) & "-1 00:00:00"
        ' Month and day are not zero-padded, so a date in February 2024 gives "2024-2-1 00:00:00"
        ' to "2024-2-29 23:59:59", with DaysInMonth accounting for leap years.
        EndDateS = Year(Session.Item("CurrentMonthYear")) & "-" & Month(Session.Item("CurrentMonthYear")) & "-" & Date.DaysInMonth(Year(Session.Item("CurrentMonthYear")), Month(Session.Item("CurrentMonthYear"))) & " 23:59:59"

        If Session.Item("Tracing") = "False" Then On Error GoTo TracingON
        Dim myReportDocument As CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim myConnectionInfo As CrystalDecisions.Shared.ConnectionInfo
        Dim myTable As CrystalDecisions.CrystalReports.Engine.Table
        Dim myTableLogOnInfo As CrystalDecisions.Shared.TableLogOnInfo
        Dim myTables As CrystalDecisions.CrystalReports.Engine.Tables
        Dim myTableLogOnInfos As CrystalDecisions.Shared.TableLogOnInfos
        myTableLogOnInfos = New CrystalDecisions.Shared.TableLogOnInfos
        myTableLogOnInfo = New CrystalDecisions.Shared.TableLogOnInfo
        myConnectionInfo = New CrystalDecisions.Shared.ConnectionInfo
        myReportDocument = New CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim MyReportsLocation As String

        ' A trailing backslash is ensured so the report file name can be appended directly to the
        ' configured folder.
        If Right(Session.Item("ReportsURL"), 1) <> "\" Then
            MyReportsLocation = Session.Item("ReportsURL") & "\"
        Else
            MyReportsLocation = Session.Item("ReportsURL")
        End If
        If Not System.IO.File.Exists(MyReportsLocation & "DetailedActivity.rpt") Then
            ' If the file is not in the configured folder, a folder under the page's own
            ' directory, named by the session's Version, is tried.
            MyReportsLocation = Server.MapPath(".") & "\" & Session.Item("Version") & "\"
        End If
        If Not System.IO.File.Exists(MyReportsLocation & "DetailedActivity.rpt") Then
            ' With neither location holding the file, a client-side VBScript MsgBox is written
            ' into ErrorMessage, its text looked up in Application under a key that starts with
            ' the session's Language.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session.Item("Language") & " The Report File could not be located. Please check your Report Configuration or contact your .Biz Administrator.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        myReportDocument.Load(MyReportsLocation & "DetailedActivity.rpt")

        ' Only for the MSSQL version is every report table given the session's server, database
        ' and login; other versions keep the connection stored in the report.
        If Session.Item("Version") = "MSSQL" Then
            myConnectionInfo.Password = Session.Item("ReportDBLoginIDPassword")
            myConnectionInfo.DatabaseName = Session.Item("ReportDatabase")
            myConnectionInfo.ServerName = Session.Item("ReportServerName")
            myConnectionInfo.UserID = Session.Item("ReportDBLoginID")
            myTables = myReportDocument.Database.Tables
            For Each myTable In myTables
                myTableLogOnInfo = myTable.LogOnInfo
                myTableLogOnInfo.ConnectionInfo = myConnectionInfo
                myTable.ApplyLogOnInfo(myTableLogOnInfo)
            Next
        End If

        CrystalReportViewer1.DisplayGroupTree = False
        CrystalReportViewer1.DisplayToolbar = False

        ' The GUID in "N" format (32 hex digits, no hyphens) gives each request its own temp file,
        ' so concurrent exports do not overwrite each other.
        Dim strExportFile As String = Environ("Temp") & "\CrystalReportTempFile" & Guid.NewGuid().ToString("N") & ".pdf"
        Dim strDiskOptions As New CrystalDecisions.Shared.DiskFileDestinationOptions
        strDiskOptions.DiskFileName = strExportFile
        Dim strExportOpts As CrystalDecisions.Shared.ExportOptions
        strExportOpts = myReportDocument.ExportOptions
        With strExportOpts
            .DestinationOptions = strDiskOptions
            .ExportDestinationType = CrystalDecisions.[Shared].ExportDestinationType.DiskFile
            .ExportFormatType = CrystalDecisions.[Shared].ExportFormatType.PortableDocFormat
        End With


        Dim crParameterFields As New CrystalDecisions.Shared.ParameterFields()
        Dim crParameterField As New CrystalDecisions.Shared.ParameterField()
        Dim crParameterDiscreteValue As New CrystalDecisions.Shared.ParameterDiscreteValue()

        crParameterField.ParameterFieldName = "ReportAgentID"
        crParameterDiscreteValue.Value = Session.Item("LoginID")
        crParameterField.CurrentValues.Add(crParameterDiscreteValue)
        crParameterFields.Add(crParameterField)
        ' The report's ReportAgentID parameter receives the session's LoginID.
        myReportDocument.SetParameterValue("ReportAgentID", crParameterDiscreteValue)

        Dim crParameterField2 As New CrystalDecisions.Shared.ParameterField()
        Dim crParameterDiscreteValue2 As New CrystalDecisions.Shared.ParameterDiscreteValue()

        crParameterField2.ParameterFieldName = "ReportStartDate"

        crParameterDiscreteValue2.Value = StartDateS
        crParameterField2.CurrentValues.Add(crParameterDiscreteValue2)
        crParameterFields.Add(crParameterField2)
        myReportDocument.SetParameterValue("ReportStartDate", crParameterDiscreteValue2)

        Dim crParameterField3 As New CrystalDecisions.Shared.ParameterField()
        Dim crParameterDiscreteValue3 As New CrystalDecisions.Shared.ParameterDiscreteValue()

        crParameterField3.ParameterFieldName = "ReportEndDate"
        crParameterDiscreteValue3.Value = EndDateS
        crParameterField3.CurrentValues.Add(crParameterDiscreteValue3)
        crParameterFields.Add(crParameterField3)

        myReportDocument.SetParameterValue("ReportEndDate", crParameterDiscreteValue3)

        ' Export writes the PDF to the temp file set in the export options; the document is then
        ' closed and disposed before the file is streamed.
        myReportDocument.Export()
        myReportDocument.Close()
        myReportDocument.Dispose()

        ' Clearing buffered page output and headers leaves the response holding only the PDF
        ' bytes.
        Response.ClearContent()
        Response.ClearHeaders()
        Response.ContentType = "application/pdf"
        Response.WriteFile(strExportFile)
        Response.Flush()
        Response.Close()

        ' The temp file is removed once its contents have been written to the client.
        System.IO.File.Delete(strExportFile)
TracingON:
        ' Reached after success as well as after an error; the report is only closed here when an
        ' error occurred, since the success path already closed it.
        If Err.Number <> 0 AndAlso Not myReportDocument Is Nothing Then myReportDocument.Close() : myReportDocument.Dispose()
    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        Response.Redirect("TimeSearch.aspx")
    End Sub

    Private Sub DayTimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DayTimer.Click
        Response.Redirect("TimeDayTimer.aspx")
    End Sub

    Private Sub NextMonth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NextMonth.Click
        Dim currentDate As Date

        currentDate = Session.Item("CurrentMonthYear")
        ' DateAdd clamps to the month's end, so January 31 becomes February 29 in 2024.
        currentDate = DateAdd(DateInterval.Month, 1, currentDate)
        Session.Remove("CurrentMonthYear")
        Session.Add("CurrentMonthYear", currentDate)
        Response.Redirect("TimeCalendar.aspx")

    End Sub

    Private Sub PreviousMonth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreviousMonth.Click
        Dim currentDate As Date

        currentDate = Session.Item("CurrentMonthYear")
        ' Moving back also clamps; March 31 becomes February 29 in 2024.
        currentDate = DateAdd(DateInterval.Month, -1, currentDate)
        Session.Remove("CurrentMonthYear")
        Session.Add("CurrentMonthYear", currentDate)
        Response.Redirect("TimeCalendar.aspx")

    End Sub

    Private Sub C11TotalEntries_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles C11TotalEntries.Click
        ' Check if date is in the curent month or not
        Dim intPickDate As Integer
        Dim popDate As Date

        ' The cell text converts implicitly to Integer, so non-numeric text raises an error.
        intPickDate = C11.Text
        Session.Remove("DayTimerDate")
        ' Numbers 1 to 7 are read as days of the shown month: with CurrentMonthYear March 15 and
        ' C11 showing 3, March 15 minus 15 plus 3 gives March 3.
        If intPickDate > 0 And intPickDate < 8 Then
            popDate = DateAdd(DateInterval.Day, -Day(Session.Item("CurrentMonthYear")) + intPickDate, Session.Item("CurrentMonthYear"))
            Session.Add("DayTimerDate", popDate)
        Else
            ' Larger numbers are read as days of the previous month: March 15 becomes February 15,
            ' and February 15 minus 15 plus 26 gives February 26.
            popDate = Session.Item("CurrentMonthYear")
            popDate = DateAdd(DateInterval.Month, -1, popDate)
            popDate = DateAdd(DateInterval.Day, -Day(popDate) + intPickDate, popDate)
            Session.Add("DayTimerDate", popDate)
        End If
        Response.Redirect("TimeDayTimer.aspx")

    End Sub


End Class
