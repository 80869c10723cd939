Option Strict Off
Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports CrystalDecisions
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Web
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports System.IO
Imports System.Configuration

Partial Public Class KnownError
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Looks for KnownError.rpt in the configured reports folder and then in a folder under the
    ''' page named after Session("Version"). It loads the report, exports it as PDF to a temp file,
    ''' streams that file as the whole response and then deletes it. Errors jump to ErrorHandler
    ''' only when Session("Tracing") is "False"; for any other value they propagate.
    ''' </summary>
    Private Sub PrintIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintIncident.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim ParameterFields As New ParameterFields
        Dim ParameterField As New ParameterField
        Dim ParameterValue As New ParameterDiscreteValue
        Dim crConnectionInfo As New ConnectionInfo
        Dim crTableLogOnInfos As New TableLogOnInfos
        Dim crTableLogOnInfo As New TableLogOnInfo
        Dim crTables As Tables
        Dim crTable As CrystalDecisions.CrystalReports.Engine.Table
        Dim Report As New ReportDocument
        Dim ConversionReportsURL As String

        ' A trailing backslash is added only when missing, so "C:\Reports" becomes "C:\Reports\"
        ' and "C:\Reports\" is kept, and the file name can be appended directly.
        If Right(Session("ReportsURL"), 1) <> "\" Then
            ConversionReportsURL = Session("ReportsURL") & "\"
        Else
            ConversionReportsURL = Session("ReportsURL")
        End If

        If Not (File.Exists(ConversionReportsURL & "KnownError.rpt")) Then
            ' This is the fallback location: the page's physical folder plus the Version value,
            ' for example "<page folder>\MSSQL\". It is used only when the configured folder lacks
            ' the report.
            ConversionReportsURL = (Server.MapPath(".") & "\" & Session("Version") & "\")
        End If

        'If the report file does not exist in the expected locations
        If Not (File.Exists(ConversionReportsURL & "KnownError.rpt")) Then
            ' The message is sent as a client-side VBScript MsgBox placed in the ErrorMessage
            ' label. Its text is looked up in Application by the session language, a space and the
            ' English sentence.
            ErrorMessage.Text = ("<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Report File could not be located. Please check your Report Configuration or contact your .Biz Administrator.") & " \"", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>")
        Else
            'Load the report
            Report.Load(ConversionReportsURL & "KnownError.rpt")
            ' Logon details are applied only for the MSSQL version. For any other Version value
            ' the tables keep the logon info saved in the report.
            If (Session("Version") = "MSSQL") Then
                'Set the properties for the database login
                crConnectionInfo.Password = Session("ReportDBLoginIDPassword")
                crConnectionInfo.DatabaseName = Session("ReportDatabase")
                crConnectionInfo.ServerName = Session("ReportServerName")
                crConnectionInfo.UserID = Session("ReportDBLoginID")
                'Retrieve the tables from the report, apply the properties
                crTables = Report.Database.Tables
                ' Logon must be applied to each table separately. Each table's LogOnInfo is taken,
                ' its ConnectionInfo is swapped for the session-based one, and it is applied back.
                For Each crTable In crTables
                    crTableLogOnInfo = crTable.LogOnInfo
                    crTableLogOnInfo.ConnectionInfo = crConnectionInfo
                    crTable.ApplyLogOnInfo(crTableLogOnInfo)
                Next
            End If

            CrystalReportViewer1.DisplayGroupTree = False
            CrystalReportViewer1.DisplayToolbar = False

            'Specify the export options to the Temp directory
            Dim DiskOpts As New CrystalDecisions.Shared.DiskFileDestinationOptions()
            Dim exportOpts As CrystalDecisions.Shared.ExportOptions
            Dim ReportFilePath As String

            ' Environ("Temp") gives the process temp folder. The GUID in "N" format is 32 hex
            ' digits without hyphens, so concurrent requests write to distinct file names.
            ReportFilePath = Environ("Temp") & "\CrystalReportTempFile" & Guid.NewGuid().ToString("N") & ".pdf"
            DiskOpts.DiskFileName = ReportFilePath

            exportOpts = Report.ExportOptions
            With exportOpts
                .DestinationOptions = DiskOpts
                .ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
                .ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat
            End With

            ' The report's ReportKnownErrorID parameter takes the hidden record id text. It has to
            ' be set before Export, which runs the report query.
            ParameterField.ParameterFieldName = "ReportKnownErrorID"
            ParameterValue.Value = CStr(Me.KnownErrorDBID.Text)
            ParameterField.CurrentValues.Add(ParameterValue)
            ParameterFields.Add(ParameterField)
            Report.SetParameterValue("ReportKnownErrorID", ParameterValue)

            'Export the report
            Report.Export()
            ' The report is closed and disposed as soon as the export finishes. From here on the
            ' PDF exists only in the temp file.
            Report.Close()
            Report.Dispose()

            'Reset the page and write the pdf from the temp directory to the HTTP
            'response stream.
            Response.Clear()
            Response.Buffer = True
            Response.ContentType = "application/pdf"
            Response.WriteFile(ReportFilePath)
            ' Clear drops any page markup already buffered, so only the PDF bytes go out. Flush
            ' sends them, SuppressContent keeps the rest of the page from being rendered into the
            ' response, and CompleteRequest skips the remaining pipeline events. The temp file is
            ' deleted only after Flush has sent its contents.
            Response.Flush() : Response.SuppressContent = True : Context.ApplicationInstance.CompleteRequest()

            'Delete the temp pdf file
            File.Delete(ReportFilePath)

        End If

' Success also falls through to this label with Err.Number 0. Only a trapped error closes and
' disposes the report here.
ErrorHandler:
        If Err.Number <> 0 AndAlso Not Report Is Nothing Then Report.Close() : Report.Dispose()

    End Sub

    ''' <summary>
    ''' When the caption differs from the localized "Create Knowledge" text, a linked KB already
    ''' exists and the user is sent to it. Otherwise the code checks permission, Summary and the id,
    ''' saves a "Proposed" KB entry, writes the new KBID back into the KnownError row, and records
    ''' it in the session.
    ''' </summary>
    Private Sub CreateKB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateKB.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If IsNothing(Session("LoggedIn")) Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' Compared in the session language: Translate sets the caption from the same key.
        If CreateKB.Text <> Application.Item(Session("Language") & " Create Knowledge") Then
            ' Before leaving, pending page data is saved and KB dirty data cleared. RecordLockKBID
            ' is replaced with the KB id stored when the KB was created.
            SaveDirtyData()
            Dim objBiz As New bizClass
            objBiz.ClearKnowledgebaseDirtyData()
            objBiz = Nothing
            Session.Remove("RecordLockKBID")
            Session.Add("RecordLockKBID", Session("KnownErrorKBID"))
            Response.Redirect("Knowledgebase.aspx")
        End If

        Dim TempCheckPermissions As Object()
        Dim Proceed As Boolean

        ' LoginID has its single quotes doubled before the check; the right needed is "Create" on
        ' "Incident".
        Proceed = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Incident")
        If Proceed = False Then
            ErrorMessage.Text = ("<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & "\"", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>")
            Exit Sub
        End If

        If Summary.Text = "" Then
            ErrorMessage.Text = ("<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please enter a Summary.") & " \"", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>")
            SetFocus(Me.Summary)
            Exit Sub
        End If

        ' A blank id passes this check and is stored as 0 below; only non-blank, non-numeric text
        ' is rejected.
        If Not IsNumeric(KnownErrorDBID.Text) And Trim(KnownErrorDBID.Text) <> "" Then
            ErrorMessage.Text = ("<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The KB Known Error ID must be numeric.") & " \"", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>")
            Exit Sub
        End If

        'Create the Knowledgebase record
        Dim TempKBID As Object()
        ' ReDim(14) gives indexes 0 through 14; indexes 6 and 14 are never assigned here.
        ReDim TempKBID(14)
        Dim CurrentTime As Date = Now()
        ' Parts are joined without zero padding, so a time of 9:07:03 is written as "9:7:3".
        Dim varChangeTimeStamp As String = (Year(CurrentTime) & "-" & Month(CurrentTime) & "-" & Day(CurrentTime) & " " & Hour(CurrentTime) & ":" & Minute(CurrentTime) & ":" & Second(CurrentTime))
        Dim varKnownErrorIDPrimaryKey As Object
        Dim varKBID As Object

        TempKBID(0) = 0 'KBID
        TempKBID(1) = "Proposed"    'State
        TempKBID(2) = Replace(varChangeTimeStamp, "'", "''") 'ChangeTimeStamp
        If KnownErrorDBID.Text = "" Then
            TempKBID(3) = 0
        Else
            TempKBID(3) = Replace(KnownErrorDBID.Text, "'", "''")
        End If
        TempKBID(4) = Replace(Session("LoginID"), "'", "''") 'Analyst
        TempKBID(5) = Replace(Summary.Text, "'", "''")    'Description
        TempKBID(7) = "Knowledgebase created from KnownError " & KnownErrorDBID.Text
        TempKBID(8) = Replace(Product.SelectedItem.Value, "'", "''")
        TempKBID(9) = Replace(Version.SelectedItem.Value, "'", "''")
        TempKBID(10) = Replace(Platform.SelectedItem.Value, "'", "''")
        TempKBID(11) = Replace(Database.SelectedItem.Value, "'", "''")
        TempKBID(12) = ""    'Solution
        TempKBID(13) = "Insert"    'Updatetype
        ' A new late-bound instance is created from the ProgID for each call and released right
        ' after.
        Dim objCall = CreateObject("EasyAccess.biz")
        varKBID = objCall.saveKBEntry(TempKBID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objCall = Nothing

        'Update the Knowledgebase ID to the KnownError record
        objCall = CreateObject("EasyAccess.biz")
        ' The returned KBID is written into the KnownError row whose id is CLng of TempKBID(3);
        ' with a blank id this is row 0.
        varKnownErrorIDPrimaryKey = objCall.EASQL("Update KnownError Set KBID = " & varKBID & " Where KnownErrorID = " & CStr(CLng(TempKBID(3))), Session("LoginType"), Session("LoginID"), Session.SessionID)
        objCall = Nothing

        ' After the new caption is set, the next click no longer matches "Create Knowledge" and
        ' takes the navigate branch above.
        CreateKB.Text = "KB " & varKBID & " Created!"
        Session.Remove("KnownErrorKBID")
        Session.Add("KnownErrorKBID", varKBID)

ErrorHandler:

    End Sub

    ''' <summary>
    ''' Saves pending page data before leaving for the console.
    ''' </summary>
    Private Sub IncidentConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentConsole.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()

        Response.Redirect("IncidentConsole.aspx")

ErrorHandler:

    End Sub

    Private Sub ResolutionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResolutionButton.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()

        Response.Redirect("KnownErrorResolution.aspx")

ErrorHandler:

    End Sub

    ''' <summary>
    ''' The script is registered under the fixed key "FocusScript". A second registration with the
    ''' same key in one request is ignored, so only the first SetFocus of a postback takes effect.
    ''' </summary>
    Private Sub SetFocus(ByVal ctrl As System.Web.UI.Control)
        Dim script As String = "<script language='javascript'>document.getElementById('" & ctrl.ClientID & "').focus();</script>"
        Me.Page.RegisterStartupScript("FocusScript", script)
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
