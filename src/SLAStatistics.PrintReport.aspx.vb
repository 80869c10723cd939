' Resets an SLA statistics search and exports a Crystal report of the signed-in agent's results.
' Clear_Click reloads the module list from the EasyAccess.biz COM object and resets the filters.
' It then deletes this agent's SLAStatistic and SLAMetric rows, drops the paging and mode session
' keys, and reloads the page. PrintReport_Click picks a report file from the "SLAStats" session
' value, applies the session's database logon to it and exports it to a temporary file. It then
' streams that file to the browser and deletes it. Session values carry the login,
' report-connection and mode state shared by these steps.
Imports System.IO
Imports System.Data.SqlClient
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Web.Mail

Partial Public Class SLAStatistics : Inherits System.Web.UI.Page

    Private Sub Clear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Clear.Click
        ' Errors are trapped only when Tracing is "False", and then they jump to the empty handler
        ' label at the end; otherwise they propagate.
        If Session("Tracing") = "False" Then On Error GoTo myErrorHandler
        Dim myDataSet As Object
        Dim oBiz As Object
        Dim oResultSet As New ADODB.Recordset

        EAModule.Items.Clear()
        EAModule.Items.Add(" ")
        oBiz = CreateObject("EasyAccess.biz")
        ' Requests modules whose Status is 'Licensed', sorted ascending, passing the caller's
        ' login type, login ID and session ID along with the query.
        oResultSet = oBiz.EAGet("EAModule", "EAModule", "Status = 'Licensed'", 100, "EAModule Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' MoveFirst is guarded by the EOF check, so an empty result leaves the list with only its
        ' blank first entry.
        If Not oResultSet.EOF Then oResultSet.MoveFirst()
        Do While Not oResultSet.EOF
            EAModule.Items.Add(oResultSet.Fields("EAModule").Value)
            oResultSet.MoveNext()
        Loop
        oResultSet.Close()
        oBiz = Nothing
        ' The status choices are added only when the list is empty, so later clicks just reset the
        ' selection below instead of adding duplicates.
        If Status.Items.Count < 1 Then
            Status.Items.Add(" ")
            Status.Items.Add("Violation")
            Status.Items.Add("Within")
            Status.SelectedIndex = 0
        End If

        SLA.Items.Clear()
        SLA.Items.Add(" ")
        StartDate.Text = ""
        EndDate.Text = ""
        Status.SelectedIndex = 0
        NumFoundLabel.Text = ""
        PageLabel1.Text = ""

        oBiz = CreateObject("EasyAccess.biz")
        ' Doubling single quotes keeps the login ID inside the SQL literal, so O'Neil becomes
        ' O''Neil. Both deletes use the same AgentID filter and remove only this agent's rows.
        myDataSet = oBiz.EADelete("SLAStatistic", "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
        myDataSet = oBiz.EADelete("SLAMetric", "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
        oBiz = Nothing

        ' Dropping these keys makes the reloaded page start from its first grid page with no
        ' report mode chosen.
        Session.Remove("SLAStatisticsDatagridPage")
        Session.Remove("SLAStats")

        DataGrid1.CurrentPageIndex = 0
        If DataGrid1.Items.Count > 0 Then DataGrid1.CurrentPageIndex = 0
        Response.Redirect("SLAStatistics.aspx")

myErrorHandler:
    End Sub ' Clear_Click

    ''' <summary>
    ''' Removes every Incident* session key. Removing a key that is not present does nothing, and On
    ''' Error Resume Next lets later removals run even if one fails.
    ''' </summary>
    Public Sub ClearDirtyData()
        On Error Resume Next
        Session.Remove("IncidentSummary")
        Session.Remove("IncidentContactID")
        Session.Remove("IncidentFirstName")
        Session.Remove("IncidentLastName")
        Session.Remove("IncidentPhone")
        Session.Remove("IncidentEMail")
        Session.Remove("IncidentCompany")
        Session.Remove("IncidentAddress")
        Session.Remove("IncidentCity")
        Session.Remove("IncidentState")
        Session.Remove("IncidentZip")
        Session.Remove("IncidentSummary")
        Session.Remove("IncidentPriority")
        Session.Remove("IncidentStatus")
        Session.Remove("IncidentStartdate")
        Session.Remove("IncidentSLA")
        Session.Remove("IncidentProduct")
        Session.Remove("IncidentVersion")
        Session.Remove("IncidentPlatform")
        Session.Remove("IncidentDatabase")
        Session.Remove("IncidentAssignedToGroup")
        Session.Remove("IncidentAssignedTo")
        Session.Remove("IncidentResolutiondate")
        Session.Remove("IncidentCauseType")
        Session.Remove("IncidentResolution")
        Session.Remove("IncidentWorklogEntry")
        Session.Remove("IncidentWorklogDuration")
        Session.Remove("IncidentWorklogDate")
    End Sub 'ClearDirtyData

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("SLAAssociations.aspx")
    End Sub 'Button9_Click

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("SLAAttachments.aspx")
    End Sub 'Button3_Click

    Private Sub SLAConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SLAConsole.Click
        Response.Redirect("SLAConsole.aspx")
    End Sub 'SLAConsole_Click

    Private Sub PrintReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintReport.Click
        Dim FileName As String
        If Session("Tracing") = "False" Then On Error GoTo myErrorHandler
        Dim myReportFileName As String

        Dim myParameterFields As New CrystalDecisions.Shared.ParameterFields
        Dim myParameterField As New CrystalDecisions.Shared.ParameterField
        Dim myParameterDiscreteValue As New CrystalDecisions.Shared.ParameterDiscreteValue
        Dim myTableLogOnInfos As New TableLogOnInfos
        Dim mylogOnInfo As New CrystalDecisions.Shared.TableLogOnInfo
        Dim myConnectionInfo As New CrystalDecisions.Shared.ConnectionInfo
        Dim myReportDocument As New CrystalDecisions.CrystalReports.Engine.ReportDocument

        ' Maps the mode to a report file: Entries and OutstandingEntries share SLAStatistic.rpt,
        ' Violations uses SLAViolations.rpt and Statistics uses SLAMetric.rpt. Any other value
        ' keeps whatever ReportFileName the session already holds.
        If Session("SLAStats") = "Entries" Or Session("SLAStats") = "OutstandingEntries" Then
            Session.Remove("ReportFileName")
            Session.Add("ReportFileName", "SLAStatistic.rpt")
        End If

        If Session("SLAStats") = "Violations" Then
            Session.Remove("ReportFileName")
            Session.Add("ReportFileName", "SLAViolations.rpt")
        End If

        If Session("SLAStats") = "Statistics" Then
            Session.Remove("ReportFileName")
            Session.Add("ReportFileName", "SLAMetric.rpt")
        End If

        ' Ensures a trailing backslash, so "C:\Reports" becomes "C:\Reports\" before the file name
        ' is appended.
        If Right(Session("ReportsURL"), 1) <> "\" Then
            myReportFileName = Session("ReportsURL") & "\"
        Else
            myReportFileName = Session("ReportsURL")
        End If
        ' Falls back to a folder named by the session Version under the application directory when
        ' the configured folder lacks the file.
        If Not System.IO.File.Exists(myReportFileName & Session("ReportFileName")) Then
            myReportFileName = Server.MapPath(".") & "\" & Session("Version") & "\"
        End If

        Dim ShortFileName As String
        Dim FromFile, ToFile
        If Not System.IO.File.Exists(myReportFileName & Session("ReportFileName")) Then
            ' Shows the missing-file message as a VBScript MsgBox written into the ErrorMessage
            ' label. The message text is looked up in Application state under a key prefixed with
            ' the session language.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Report file not be located. Please check your Report Configuration or contact your .Biz Administrator.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        myReportDocument.Load(myReportFileName & Session("ReportFileName"))

        ' These session values replace each table's connection details, so the report reads from
        ' the configured server and database instead of the ones saved in the .rpt file.
        myConnectionInfo.Password = Session("ReportDBLoginIDPassword")
        myConnectionInfo.DatabaseName = Session("ReportDatabase")
        myConnectionInfo.ServerName = Session("ReportServerName")
        myConnectionInfo.UserID = Session("ReportDBLoginID")

        Dim myTables As CrystalDecisions.CrystalReports.Engine.Tables = myReportDocument.Database.Tables
        For Each myTable As CrystalDecisions.CrystalReports.Engine.Table In myTables
            ' The logon info is read, changed and handed back through ApplyLogOnInfo, which is
            ' what makes the new connection take effect for that table.
            mylogOnInfo = myTable.LogOnInfo
            mylogOnInfo.ConnectionInfo = myConnectionInfo
            myTable.ApplyLogOnInfo(mylogOnInfo)
        Next

        ' A GUID in "N" format (32 hex digits, no hyphens) gives each export its own temp file, so
        ' simultaneous requests do not overwrite each other. If no listed format matches, FileName
        ' stays empty.
        If ExportToApplication.SelectedItem.Text = "Adobe Acrobat (v5+)" Then FileName = Environ("Temp") & "\CrystalReportTempFile" & Guid.NewGuid().ToString("N") & ".pdf"
        If ExportToApplication.SelectedItem.Text = "Microsoft Word" Then FileName = Environ("Temp") & "\CrystalReportTempFile" & Guid.NewGuid().ToString("N") & ".doc"
        If ExportToApplication.SelectedItem.Text = "Microsoft Excel" Then FileName = Environ("Temp") & "\CrystalReportExcelFile" & Guid.NewGuid().ToString("N") & ".xls"

        ' The report receives the login ID as ReportAgentID, the same value Clear_Click uses to
        ' pick this agent's rows.
        myReportDocument.SetParameterValue("ReportAgentID", Session("LoginID"))

        Dim myDiskFileDestinationOptions As New CrystalDecisions.Shared.DiskFileDestinationOptions()
        myDiskFileDestinationOptions.DiskFileName = FileName
        With myReportDocument.ExportOptions
            .DestinationOptions = myDiskFileDestinationOptions
            .ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
            If ExportToApplication.SelectedItem.Text = "Adobe Acrobat (v5+)" Then
                .ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat
            End If
            If ExportToApplication.SelectedItem.Text = "Microsoft Word" Then
                .ExportFormatType = CrystalDecisions.Shared.ExportFormatType.WordForWindows
            End If
            If ExportToApplication.SelectedItem.Text = "Microsoft Excel" Then
                .ExportFormatType = CrystalDecisions.Shared.ExportFormatType.Excel
            End If
        End With
        ' The export writes to disk at FileName. The document is closed and disposed before
        ' streaming so the file is no longer held by the report engine.
        myReportDocument.Export()
        myReportDocument.Close()
        myReportDocument.Dispose()

        Response.Clear()
        Response.Buffer = True
        If ExportToApplication.SelectedItem.Text = "Adobe Acrobat (v5+)" Then Response.ContentType = "application/pdf"
        If ExportToApplication.SelectedItem.Text = "Microsoft Word" Then Response.ContentType = "application/msword"
        If ExportToApplication.SelectedItem.Text = "Microsoft Excel" Then Response.ContentType = "application/vnd.ms-xls"

        ' Excel output is sent as octet-stream with an attachment header and a fixed download
        ' name, overriding the content type set above. PDF and Word keep the types set on the
        ' lines above.
        If ExportToApplication.SelectedItem.Text = "Microsoft Excel" Then
            ToFile = FileName
            FromFile = FileName
            Response.ContentType = "application/octet-stream"
            Response.AddHeader("Content-Disposition", "attachment; filename=""CrystalReportExcelFile.xls""")
            ShortFileName = Path.GetFileName(ToFile)
            Response.Clear()
            Response.ContentType = "application/octet-stream"
            Response.AddHeader("Content-Disposition", "attachment; filename=""CrystalReportExcelFile.xls""")
            Response.Flush()
            Response.WriteFile(FromFile)
        Else
            Response.WriteFile(FileName)
        End If

        Response.Flush()

        ' SuppressContent stops page markup from following the file bytes. The temp file is
        ' deleted before Response.End, which ends the request.
        Response.SuppressContent = True
        System.IO.File.Delete(FileName)
        Response.End()

myErrorHandler:
        ' Err.Number is zero when control simply falls through to this label, so the report is
        ' closed and disposed here only after a trapped error.
        If Err.Number <> 0 AndAlso Not myReportDocument Is Nothing Then myReportDocument.Close() : myReportDocument.Dispose()
    End Sub 'PrintReport_Click

End Class 'SLAStatistics
