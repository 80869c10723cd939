' Shows a stored Crystal Reports report in a web viewer and lets the user download it as a PDF,
' .doc or .xls file. Page_Load checks login state in session and looks up the report record by
' ReportName and ReportModule through a COM data object. It then finds the .rpt file, sets the
' database logon on every report table, fills parameters from session values and binds the
' document to the viewer. PrintReport_Click repeats the load and logon, exports to a unique temp
' file, streams it back and deletes it, reading the ReportFileName and ReportParameters keys that
' Page_Load stores. Page_Unload closes the viewer's document, and the paging handlers keep the
' current page in ReportPage.
Imports System.Web.UI
Imports System.IO
Imports System.Web.Mail
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Web
Imports System.Web.Security


''' <summary>
''' All state carried between requests lives in Session rather than in fields. The handlers read and
''' write a shared set of keys such as ReportPage, ReportFileName, ReportParameters and GoToPage.
''' </summary>
Public Class ReportPreview
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()

        Dim Packet As String
        If Right(Session("ReportsURL"), 1) <> "\" Then
            Packet = Session("ReportsURL") & "\"
        Else
            Packet = Session("ReportsURL")
        End If

        ' Page_Init runs before Page_Load on every request. Clearing the viewer's source and
        ' hiding it here means a request where Page_Load exits early (no ReportName, no matching
        ' record, no report file) renders an empty, invisible viewer, and Page_Unload then finds
        ' no ReportDocument to close.
        CrystalReportViewer1.ReportSource = Nothing
        CrystalReportViewer1.DataBind()
        CrystalReportViewer1.Visible = False

    End Sub

#End Region

    ''' <summary>
    ''' Runs on every request, postbacks included, so the report is reloaded and rebound before any
    ''' button handler on this page runs. The order is: redirect contacts, apply culture, check the
    ''' session, honour a pending GoToPage redirect, verify the login is still active, record the
    ''' referring page, then load the report. Each one-argument Response.Redirect ends the request,
    ''' so the steps after it do not run.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' With Tracing set to the string "False", any runtime error jumps to the ErrorOccured
        ' label at the end and the handler ends quietly, keeping whatever was already set. With
        ' any other value, or no value, errors are raised normally. The same switch opens most
        ' handlers below.
        If Session("Tracing") = "False" Then On Error GoTo ErrorOccured

        ' Contact logins never reach the report code; both the plain and the LDAP contact types
        ' are sent to the session's console page.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ErrorMessage.Text = ""

        ' The culture is switched only when an LCID is stored and is not zero. It governs how
        ' Month, Day and Year below parse the session's date values.
        If Not IsNothing(Session("LCID")) Then
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If
        ' A missing LoggedIn key means the session has expired or was never set up, and the login
        ' page is told so through the query string.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim Packet As String
        ' GoToPage is a one-shot redirect. The key is removed before redirecting so the target
        ' page does not bounce back here, and it is removed on the other branch too so no stale
        ' value lingers. The same check appears again further down.
        If Not IsNothing(Session("GoToPage")) Then
            Packet = Session("GoToPage")
            Session.Remove("GoToPage")
            Response.Redirect(Packet)
        Else
            Session.Remove("GoToPage")
        End If

        ' StillLoggedIn returns False for an unknown user or one whose Status is "Logged Out".
        ' LDAP-Agent logins stay on the page even then.
        If Not StillLoggedIn() And Session("LoginType") <> "LDAP-Agent" Then
            Response.Redirect("Login.aspx")
        End If


        ' The referrer is stored only on the first, non-postback request. Paging and export
        ' postbacks, whose referrer is this page itself, therefore do not overwrite LastPage.
        If Page.IsPostBack = False And Not IsNothing(Request.UrlReferrer) Then
            Session.Remove("LastPage")
            Session.Add("LastPage", Request.UrlReferrer.ToString())
        End If
        Session.Remove("InitialLoad")
        ' InitialLoad is reset to "False" on every request that gets this far.
        Session.Add("InitialLoad", "False")

        If Not IsNothing(Session("GoToPage")) Then
            Packet = Session("GoToPage")
            Session.Remove("GoToPage")
            Response.Redirect(Packet)
        Else
            Session.Remove("GoToPage")
        End If

        ' Without a ReportName there is nothing to show, and the viewer stays hidden as Page_Init
        ' left it.
        If IsNothing(Session("ReportName")) Then
            Exit Sub
        End If


        ' One ParameterField and one ParameterDiscreteValue are created for each parameter the
        ' page knows. A field is added to RepParams only when its name appears in the report's
        ' ReportParameters text, so pairs that are never added are discarded when the method ends.
        Dim RepParams As CrystalDecisions.Shared.ParameterFields
        RepParams = New CrystalDecisions.Shared.ParameterFields()
        Dim ReportStartDate As New CrystalDecisions.Shared.ParameterField()
        Dim RepStartValue As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportEndDate As New CrystalDecisions.Shared.ParameterField()
        Dim RepEndValue As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportAssetID As New CrystalDecisions.Shared.ParameterField()
        Dim RepAssetIDValue As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportComponent As New CrystalDecisions.Shared.ParameterField()
        Dim RepComponentValue As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportContactID As New CrystalDecisions.Shared.ParameterField()
        Dim RepContactIDValue As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportCompanyID As New CrystalDecisions.Shared.ParameterField()
        Dim RepCompanyIDValue As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportAgentID As New CrystalDecisions.Shared.ParameterField()
        Dim RepAgentIDValue As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportGroupID As New CrystalDecisions.Shared.ParameterField()
        Dim RepGroupIDValue As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportPriority As New CrystalDecisions.Shared.ParameterField()
        Dim RepPriorityValue As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportStatus As New CrystalDecisions.Shared.ParameterField()
        Dim RepStatusValue As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportTier1 As New CrystalDecisions.Shared.ParameterField()
        Dim RepTier1Value As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportTier2 As New CrystalDecisions.Shared.ParameterField()
        Dim RepTier2Value As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportTier3 As New CrystalDecisions.Shared.ParameterField()
        Dim RepTier3Value As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportTier4 As New CrystalDecisions.Shared.ParameterField()
        Dim RepTier4Value As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportProblemID As New CrystalDecisions.Shared.ParameterField()
        Dim RepProblemIDValue As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportKnownErrorID As New CrystalDecisions.Shared.ParameterField()
        Dim RepKnownErrorIDValue As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportProjectName As New CrystalDecisions.Shared.ParameterField()
        Dim RepProjectNameValue As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportProjectItem As New CrystalDecisions.Shared.ParameterField()
        Dim RepProjectItemValue As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportChangeID As New CrystalDecisions.Shared.ParameterField()
        Dim RepChangeIDValue As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportTaskID As New CrystalDecisions.Shared.ParameterField()
        Dim RepTaskIDValue As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportImplementorGroup As New CrystalDecisions.Shared.ParameterField()
        Dim RepImplementorGroupValue As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportImplementor As New CrystalDecisions.Shared.ParameterField()
        Dim RepImplementorValue As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportAssetLocation As New CrystalDecisions.Shared.ParameterField()
        Dim RepAssetLocationValue As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportProjectOwner As New CrystalDecisions.Shared.ParameterField()
        Dim RepProjectOwnerValue As New CrystalDecisions.Shared.ParameterDiscreteValue()

        Dim myConnectionInfo As New CrystalDecisions.Shared.ConnectionInfo()
        Dim myReportDocument As New CrystalDecisions.CrystalReports.Engine.ReportDocument()

        If Not IsNothing(Session("GoToPage")) Then
            Packet = Session("GoToPage")
            Session.Remove("GoToPage")
            Response.Redirect(Packet)
        Else
            Session.Remove("GoToPage")
        End If

        Dim rsReport As ADODB.Recordset
        rsReport = New ADODB.Recordset
        Dim objReport As Object
        objReport = CreateObject("EasyAccess.biz")
        ' The data object is asked for table "Report", all columns, filtered by name and module
        ' and ordered by name, along with the caller's login type, ID and session ID. Single
        ' quotes in both values are doubled so they stay inside the SQL string literals; for
        ' example, a name of Region's Totals becomes 'Region''s Totals'.
        rsReport = objReport.EAGet("Report", "*", "ReportName = '" & Replace(Session("ReportName"), "'", "''") & "' And EAModule = '" & Replace(Session("ReportModule"), "'", "''") & "'", 1, "ReportName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' When no row matches, the error label receives a client-side VBScript MsgBox block titled
        ' with MsgBoxTitle. The browser shows it once the page renders, and the viewer stays
        ' hidden.
        If rsReport.EOF = True Then
            rsReport.Close()
            objReport = Nothing


            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The report could not be found. Please contact your .Biz Administrator. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' ReportFileName and ReportParameters are saved in session because PrintReport_Click reads
        ' them instead of querying the record again.
        Session.Remove("ReportFileName")
        Session.Add("ReportFileName", rsReport.Fields("ReportFileName").Value)
        Session.Remove("ReportParameters")
        ' An empty ReportParameters becomes "None", which skips all parameter work below. A DBNull
        ' value leaves the key removed, so Session("ReportParameters") is Nothing. Nothing
        ' compares as an empty string, which differs from "None", so the parameter block still
        ' runs; but InStr on Nothing returns 0 for every name, and the viewer receives an empty
        ' parameter collection.
        If Not IsDBNull(rsReport.Fields("ReportParameters").Value) Then
            If rsReport.Fields("ReportParameters").Value = "" Then
                Session.Add("ReportParameters", "None")
            Else
                Session.Add("ReportParameters", rsReport.Fields("ReportParameters").Value)
            End If
        End If
        ' The recordset is closed and the data object released as soon as the two fields are
        ' copied.
        rsReport.Close()
        objReport = Nothing

        Dim Packet2 As String
        ' Packet2 becomes an absolute folder path ending in a backslash, and GetFullPath resolves
        ' a relative ReportsURL against the process's current directory. For example, D:\Reports
        ' and D:\Reports\ both yield D:\Reports\.
        If Right(Session("ReportsURL"), 1) <> "\" Then
            Packet2 = System.IO.Path.GetFullPath(Session("ReportsURL")) & "\"
        Else
            Packet2 = System.IO.Path.GetFullPath(Session("ReportsURL"))
        End If
        'Check for a Report file first.

        If Not System.IO.File.Exists(Packet2 & Session("ReportFileName")) Then
            ' When the file is not in the reports folder, the folder named by the session's
            ' Version value under this page's directory is tried next. Server.MapPath(".") returns
            ' that directory.
            Packet2 = Server.MapPath(".") & "\" & Session("Version") & "\"
        End If

        ' If neither location has the file, the user sees a message and the method ends before the
        ' viewer is made visible.
        If Not System.IO.File.Exists(Packet2 & Session("ReportFileName")) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Report File could not be located. Please check your Report Configuration, or contact your .Biz Administrator. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        Else

            ' Load opens the .rpt from disk. Once the document becomes the viewer's source, it is
            ' closed and disposed in Page_Unload at the end of the request.
            myReportDocument.Load(Packet2 & Session("ReportFileName"))

        End If


        ' The viewer is shown only now, after a report file has actually been loaded.
        CrystalReportViewer1.Visible = True


        'Crystal Report 10 Connection Sample 
        myConnectionInfo.Password = Session("ReportDBLoginIDPassword")
        ' One ConnectionInfo built from the session's report database settings is shared by every
        ' table in the report.
        myConnectionInfo.DatabaseName = Session("ReportDatabase")
        myConnectionInfo.ServerName = Session("ReportServerName")
        myConnectionInfo.UserID = Session("ReportDBLoginID")

        Dim oTable As CrystalDecisions.CrystalReports.Engine.Table
        Dim oLogon As CrystalDecisions.Shared.TableLogOnInfo
        Dim oTables As CrystalDecisions.CrystalReports.Engine.Tables
        Dim oLogons As CrystalDecisions.Shared.TableLogOnInfos

        'Initialize the Tables collection
        oTables = myReportDocument.Database.Tables
        'Within the For .. Next block, the second line is checking for the 
        'Connection info on each of the tables and then setting them to the correct 
        'connection.
        For Each oTable In oTables

            ' Each table's existing LogOnInfo is reused so its other settings stay; only its
            ' ConnectionInfo is swapped. ApplyLogOnInfo then pushes the change into the table;
            ' without that call the table would keep the connection saved in the .rpt file.
            oLogon = oTable.LogOnInfo
            oLogon.ConnectionInfo = myConnectionInfo
            oTable.ApplyLogOnInfo(oLogon)
        Next

        CrystalReportViewer1.ReportSource = myReportDocument

        Dim exportLocation As String
        exportLocation = Environ("Temp") & "\CrystalReportTempFile.pdf"

        Dim opts2 As CrystalDecisions.Shared.DiskFileDestinationOptions
        opts2 = New CrystalDecisions.Shared.DiskFileDestinationOptions()
        opts2.DiskFileName = exportLocation

        'After instanciating an ExportOptions object, set its properties:
        With myReportDocument.ExportOptions
            .DestinationOptions = opts2
            .ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
            .ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat
        End With


        ' Parameter names are found by plain substring search (InStr returns the 1-based position,
        ' or 0), so the separator used in ReportParameters does not matter. A value of
        ' "ReportStartDate;ReportAgentID" adds just those two fields. A name that is a prefix of
        ' another also matches inside the longer name, which is why ReportImplementor is matched
        ' separately below.
        If Session("ReportParameters") <> "None" Then


            If InStr(Session("ReportParameters"), "ReportStartDate") > 0 Then
                ReportStartDate.ParameterFieldName = "ReportStartDate"
                Dim rdDateDir As String
                ' Month, Day and Year parse the session value under the culture set from LCID. The
                ' result is always written month first without zero padding, so the fifth day of
                ' March comes out as 3/5/ followed by the four-digit year. The end date below is
                ' built the same way.
                rdDateDir = CStr(Month(Session("ReportStartDate"))) & "/" & CStr(Day(Session("ReportStartDate"))) & "/" & CStr(Year(Session("ReportStartDate")))
                RepStartValue.Value = rdDateDir
                ReportStartDate.CurrentValues.Add(RepStartValue)
                RepParams.Add(ReportStartDate)
            End If

            If InStr(Session("ReportParameters"), "ReportEndDate") > 0 Then
                ReportEndDate.ParameterFieldName = "ReportEndDate"
                Dim rdDateDir2 As String
                rdDateDir2 = CStr(Month(Session("ReportEndDate"))) & "/" & CStr(Day(Session("ReportEndDate"))) & "/" & CStr(Year(Session("ReportEndDate")))
                RepEndValue.Value = rdDateDir2
                ReportEndDate.CurrentValues.Add(RepEndValue)
                RepParams.Add(ReportEndDate)

            End If

            If InStr(Session("ReportParameters"), "ReportAssetID") > 0 Then
                ReportAssetID.ParameterFieldName = "ReportAssetID"
                ' From here on each parameter passes its session value through unchanged. A
                ' missing session key gives the discrete value Nothing.
                RepAssetIDValue.Value = Session("ReportAssetID")
                ReportAssetID.CurrentValues.Add(RepAssetIDValue)
                RepParams.Add(ReportAssetID)
            End If

            If InStr(Session("ReportParameters"), "ReportComponent") > 0 Then
                ReportComponent.ParameterFieldName = "ReportComponent"
                RepComponentValue.Value = Session("ReportComponent")
                ReportComponent.CurrentValues.Add(RepComponentValue)
                RepParams.Add(ReportComponent)
            End If

            If InStr(Session("ReportParameters"), "ReportContactID") > 0 Then
                ReportContactID.ParameterFieldName = "ReportContactID"
                RepContactIDValue.Value = Session("ReportContactID")
                ReportContactID.CurrentValues.Add(RepContactIDValue)
                RepParams.Add(ReportContactID)
            End If

            If InStr(Session("ReportParameters"), "ReportCompanyID") > 0 Then
                ReportCompanyID.ParameterFieldName = "ReportCompanyID"
                RepCompanyIDValue.Value = Session("ReportCompanyID")
                ReportCompanyID.CurrentValues.Add(RepCompanyIDValue)
                RepParams.Add(ReportCompanyID)
            End If

            If InStr(Session("ReportParameters"), "ReportAgentID") > 0 Then
                ReportAgentID.ParameterFieldName = "ReportAgentID"
                RepAgentIDValue.Value = Session("ReportAgentID")
                ReportAgentID.CurrentValues.Add(RepAgentIDValue)
                RepParams.Add(ReportAgentID)
            End If

            If InStr(Session("ReportParameters"), "ReportGroupID") > 0 Then
                ReportGroupID.ParameterFieldName = "ReportGroupID"
                RepGroupIDValue.Value = Session("ReportGroupID")
                ReportGroupID.CurrentValues.Add(RepGroupIDValue)
                RepParams.Add(ReportGroupID)
            End If

            If InStr(Session("ReportParameters"), "ReportPriority") > 0 Then
                ReportPriority.ParameterFieldName = "ReportPriority"
                RepPriorityValue.Value = Session("ReportPriority")
                ReportPriority.CurrentValues.Add(RepPriorityValue)
                RepParams.Add(ReportPriority)
            End If

            If InStr(Session("ReportParameters"), "ReportStatus") > 0 Then
                ReportStatus.ParameterFieldName = "ReportStatus"
                RepStatusValue.Value = Session("ReportStatus")
                ReportStatus.CurrentValues.Add(RepStatusValue)
                RepParams.Add(ReportStatus)
            End If

            If InStr(Session("ReportParameters"), "ReportTier1") > 0 Then
                ReportTier1.ParameterFieldName = "ReportTier1"
                RepTier1Value.Value = Session("ReportTier1")
                ReportTier1.CurrentValues.Add(RepTier1Value)
                RepParams.Add(ReportTier1)
            End If

            If InStr(Session("ReportParameters"), "ReportTier2") > 0 Then
                ReportTier2.ParameterFieldName = "ReportTier2"
                RepTier2Value.Value = Session("ReportTier2")
                ReportTier2.CurrentValues.Add(RepTier2Value)
                RepParams.Add(ReportTier2)
            End If

            If InStr(Session("ReportParameters"), "ReportTier3") > 0 Then
                ReportTier3.ParameterFieldName = "ReportTier3"
                RepTier3Value.Value = Session("ReportTier3")
                ReportTier3.CurrentValues.Add(RepTier3Value)
                RepParams.Add(ReportTier3)
            End If

            If InStr(Session("ReportParameters"), "ReportTier4") > 0 Then
                ReportTier4.ParameterFieldName = "ReportTier4"
                RepTier4Value.Value = Session("ReportTier4")
                ReportTier4.CurrentValues.Add(RepTier4Value)
                RepParams.Add(ReportTier4)
            End If

            If InStr(Session("ReportParameters"), "ReportProblemID") > 0 Then
                ReportProblemID.ParameterFieldName = "ReportProblemID"
                RepProblemIDValue.Value = Session("ReportProblemID")
                ReportProblemID.CurrentValues.Add(RepProblemIDValue)
                RepParams.Add(ReportProblemID)
            End If

            If InStr(Session("ReportParameters"), "ReportKnownErrorID") > 0 Then
                ReportKnownErrorID.ParameterFieldName = "ReportKnownErrorID"
                RepKnownErrorIDValue.Value = Session("ReportKnownErrorID")
                ReportKnownErrorID.CurrentValues.Add(RepKnownErrorIDValue)
                RepParams.Add(ReportKnownErrorID)
            End If

            If InStr(Session("ReportParameters"), "ReportProjectName") > 0 Then
                ReportProjectName.ParameterFieldName = "ReportProjectName"
                RepProjectNameValue.Value = Session("ReportProjectName")
                ReportProjectName.CurrentValues.Add(RepProjectNameValue)
                RepParams.Add(ReportProjectName)
            End If

            If InStr(Session("ReportParameters"), "ReportProjectItem") > 0 Then
                ReportProjectItem.ParameterFieldName = "ReportProjectItem"
                RepProjectItemValue.Value = Session("ReportProjectItem")
                ReportProjectItem.CurrentValues.Add(RepProjectItemValue)
                RepParams.Add(ReportProjectItem)
            End If

            If InStr(Session("ReportParameters"), "ReportChangeID") > 0 Then
                ReportChangeID.ParameterFieldName = "ReportChangeID"
                RepChangeIDValue.Value = Session("ReportChangeID")
                ReportChangeID.CurrentValues.Add(RepChangeIDValue)
                RepParams.Add(ReportChangeID)
            End If

            If InStr(Session("ReportParameters"), "ReportTaskID") > 0 Then
                ReportTaskID.ParameterFieldName = "ReportTaskID"
                RepTaskIDValue.Value = Session("ReportTaskID")
                ReportTaskID.CurrentValues.Add(RepTaskIDValue)
                RepParams.Add(ReportTaskID)
            End If

            If InStr(Session("ReportParameters"), "ReportImplementorGroup") > 0 Then
                ReportImplementorGroup.ParameterFieldName = "ReportImplementorGroup"
                RepImplementorGroupValue.Value = Session("ReportImplementorGroup")
                ReportImplementorGroup.CurrentValues.Add(RepImplementorGroupValue)
                RepParams.Add(ReportImplementorGroup)
            End If

            ' ReportImplementorGroup is removed before matching, so it alone does not fill
            ' ReportImplementor here.
            If InStr(Replace(Session("ReportParameters"), "ReportImplementorGroup", ""), "ReportImplementor") > 0 Then
                ReportImplementor.ParameterFieldName = "ReportImplementor"
                RepImplementorValue.Value = Session("ReportImplementor")
                ReportImplementor.CurrentValues.Add(RepImplementorValue)
                RepParams.Add(ReportImplementor)
            End If

            If InStr(Session("ReportParameters"), "ReportAssetLocation") > 0 Then
                ReportAssetLocation.ParameterFieldName = "ReportAssetLocation"
                RepAssetLocationValue.Value = Session("ReportAssetLocation")
                ReportAssetLocation.CurrentValues.Add(RepAssetLocationValue)
                RepParams.Add(ReportAssetLocation)
            End If

            If InStr(Session("ReportParameters"), "ReportProjectOwner") > 0 Then
                ReportProjectOwner.ParameterFieldName = "ReportProjectOwner"
                RepProjectOwnerValue.Value = Session("ReportProjectOwner")
                ReportProjectOwner.CurrentValues.Add(RepProjectOwnerValue)
                RepParams.Add(ReportProjectOwner)
            End If


            ' The collection is attached only when the report has parameters; with "None" the
            ' viewer's ParameterFieldInfo is left as it was.
            CrystalReportViewer1.ParameterFieldInfo = RepParams
        End If
        ' RefreshReport makes the viewer reload the bound document with the logon and parameters
        ' just set.
        CrystalReportViewer1.RefreshReport()

        ' ReportPage restarts at 1 on the first load. On postbacks Page_Load runs before the
        ' paging click handlers, so the enabled state set here reflects the page number before the
        ' click, and the handlers adjust it afterwards.
        If Page.IsPostBack = False Then
            Session.Remove("ReportPage")
            Session.Add("ReportPage", 1)
        End If
        If Session("ReportPage") > 1 Then
            ShowPreviousPage.Enabled = True
        Else
            ShowPreviousPage.Enabled = False
        End If
        Exit Sub

' Target of the On Error jumps; reaching it simply ends the handler.
ErrorOccured:
    End Sub

    ''' <summary>
    ''' Closing and disposing the loaded document at the end of each request releases the report
    ''' engine's hold on it. The TypeOf test skips requests where the Nothing set in Page_Init was
    ''' never replaced.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        If TypeOf CrystalReportViewer1.ReportSource Is CrystalDecisions.CrystalReports.Engine.ReportDocument Then
            Dim myLoadedReport As CrystalDecisions.CrystalReports.Engine.ReportDocument = CType(CrystalReportViewer1.ReportSource, CrystalDecisions.CrystalReports.Engine.ReportDocument)
            myLoadedReport.Close()
            myLoadedReport.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Asks the data object whether the logged-in user has administrator rights, passing the login
    ''' ID both as the user to check and as the caller. When error trapping is on and the call
    ''' fails, the function returns its default, False.
    ''' </summary>
    Function IsAdmin() As Boolean
        If Session("Tracing") = "False" Then On Error GoTo ErrorOccured

        Dim strLoginID As String
        strLoginID = Session("LoginID")

        Dim blnAdmin As Boolean
        Dim objStatus As Object
        objStatus = CreateObject("EasyAccess.biz")
        blnAdmin = objStatus.CheckAdminPermission(strLoginID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        IsAdmin = blnAdmin
        objStatus = Nothing

ErrorOccured:
    End Function

    Private Sub Logout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorOccured
        ' Abandon drops every session key, so Login.aspx starts from an empty session.
        Session.Abandon()
        Response.Redirect("Login.aspx")
ErrorOccured:
    End Sub

    ''' <summary>
    ''' An agent row found by AgentID decides the result; only when there is none is the LDAPLogin
    ''' table searched by LDAPLoginID. True means a row exists whose Status is not "Logged Out". The
    ''' two lookups treat a null Status differently: a null agent Status gives False, while a null
    ''' LDAP Status gives True. With error trapping on, a failure returns the default False.
    ''' </summary>
    Function StillLoggedIn() As Boolean
        If Session("Tracing") = "False" Then On Error GoTo ErrorOccured
        Dim Username As String
        ' Quotes are doubled so the ID stays inside the SQL string literal in both lookups.
        Username = Replace(Session("LoginID"), "'", "''")

        Dim rsAgent As ADODB.Recordset
        rsAgent = New ADODB.Recordset
        Dim objAgent As Object
        objAgent = CreateObject("EasyAccess.biz")
        rsAgent = objAgent.EAGet("Agents", "Status", "AgentID ='" & Username & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If rsAgent.EOF = True Then
            ' The first recordset is closed and a new data object is created before the second
            ' query reuses the same variables.
            StillLoggedIn = False
            rsAgent.Close()
            objAgent = Nothing
            objAgent = CreateObject("EasyAccess.biz")
            rsAgent = objAgent.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & Username & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rsAgent.EOF = True Then
                StillLoggedIn = False
            Else
                ' AndAlso skips the comparison when Status is DBNull, so a null LDAP status falls
                ' through to True.
                If Not IsDBNull(rsAgent.Fields("Status").Value) AndAlso rsAgent.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        Else

            ' MoveFirst puts the cursor on the first returned row before Status is read.
            rsAgent.MoveFirst()
            If IsDBNull(rsAgent.Fields("Status").Value) Then
                StillLoggedIn = False
            Else
                If rsAgent.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        End If
        ' Closes whichever recordset the branch above left in rsAgent.
        rsAgent.Close()
        objAgent = Nothing


ErrorOccured:
    End Function

    ''' <summary>
    ''' Sets the two search flags to opposite values so Search.aspx sees open-incident mode rather
    ''' than priority-1 mode. LinkButton1 below sets the reverse pair.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorOccured
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "False")
        Response.Redirect("Search.aspx")
ErrorOccured:
    End Sub

    ''' <summary>
    ''' Mirror of LinkButton2: priority-1 mode is turned on and open-incident mode off.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorOccured
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "False")
        Response.Redirect("Search.aspx")
ErrorOccured:
    End Sub
    ''' <summary>
    ''' StartNewIncident is set to "True" before Incident.aspx opens.
    ''' </summary>
    Private Sub StartNewIncident_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
    End Sub
    ''' <summary>
    ''' Returns to whichever console page the session holds for this user.
    ''' </summary>
    Private Sub MainConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        Response.Redirect(Session("ConsolePage"))
    End Sub

    ''' <summary>
    ''' Builds a fresh ReportDocument rather than reusing the viewer's, because the viewer's
    ''' document is closed at the end of every request. It depends on the ReportFileName and
    ''' ReportParameters keys, which Page_Load refreshed earlier in this same postback. The export
    ''' file is streamed to the browser and removed in the Finally block. There is no On Error
    ''' switch here, so a failure is raised normally.
    ''' </summary>
    Private Sub PrintReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintReport.Click
        Dim RepParams As CrystalDecisions.Shared.ParameterFields
        RepParams = New CrystalDecisions.Shared.ParameterFields()
        Dim ReportStartDate As New CrystalDecisions.Shared.ParameterField()
        Dim RepStartValue As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportEndDate As New CrystalDecisions.Shared.ParameterField()
        Dim RepEndValue As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportAssetID As New CrystalDecisions.Shared.ParameterField()
        Dim RepAssetIDValue As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportComponent As New CrystalDecisions.Shared.ParameterField()
        Dim RepComponentValue As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportContactID As New CrystalDecisions.Shared.ParameterField()
        Dim RepContactIDValue As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportCompanyID As New CrystalDecisions.Shared.ParameterField()
        Dim RepCompanyIDValue As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportAgentID As New CrystalDecisions.Shared.ParameterField()
        Dim RepAgentIDValue As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportGroupID As New CrystalDecisions.Shared.ParameterField()
        Dim RepGroupIDValue As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportPriority As New CrystalDecisions.Shared.ParameterField()
        Dim RepPriorityValue As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportStatus As New CrystalDecisions.Shared.ParameterField()
        Dim RepStatusValue As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportTier1 As New CrystalDecisions.Shared.ParameterField()
        Dim RepTier1Value As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportTier2 As New CrystalDecisions.Shared.ParameterField()
        Dim RepTier2Value As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportTier3 As New CrystalDecisions.Shared.ParameterField()
        Dim RepTier3Value As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportTier4 As New CrystalDecisions.Shared.ParameterField()
        Dim RepTier4Value As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportProblemID As New CrystalDecisions.Shared.ParameterField()
        Dim RepProblemIDValue As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportKnownErrorID As New CrystalDecisions.Shared.ParameterField()
        Dim RepKnownErrorIDValue As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportProjectName As New CrystalDecisions.Shared.ParameterField()
        Dim RepProjectNameValue As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportProjectItem As New CrystalDecisions.Shared.ParameterField()
        Dim RepProjectItemValue As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportChangeID As New CrystalDecisions.Shared.ParameterField()
        Dim RepChangeIDValue As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportTaskID As New CrystalDecisions.Shared.ParameterField()
        Dim RepTaskIDValue As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportImplementorGroup As New CrystalDecisions.Shared.ParameterField()
        Dim RepImplementorGroupValue As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportImplementor As New CrystalDecisions.Shared.ParameterField()
        Dim RepImplementorValue As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportAssetLocation As New CrystalDecisions.Shared.ParameterField()
        Dim RepAssetLocationValue As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim ReportProjectOwner As New CrystalDecisions.Shared.ParameterField()
        Dim RepProjectOwnerValue As New CrystalDecisions.Shared.ParameterDiscreteValue()

        Dim myConnectionInfo As New CrystalDecisions.Shared.ConnectionInfo()
        Dim myReportDocument As New CrystalDecisions.CrystalReports.Engine.ReportDocument()


        ' Same guard as in Page_Load: nothing is exported without a ReportName.
        If IsNothing(Session("ReportName")) Then
            Exit Sub
        End If

        Dim Packet As String
        ' Only a trailing backslash is ensured here; unlike Page_Load, the path is not passed
        ' through GetFullPath.
        If Right(Session("ReportsURL"), 1) <> "\" Then
            Packet = Session("ReportsURL") & "\"
        Else
            Packet = Session("ReportsURL")
        End If

        ' The file is loaded from ReportsURL, falling back to the Version folder under the
        ' application as Page_Load does.
        If Not System.IO.File.Exists(Packet & Session("ReportFileName")) Then
            Packet = Server.MapPath(".") & "\" & Session("Version") & "\"
        End If
        myReportDocument.Load(Packet & Session("ReportFileName"))


        'Crystal Report 10 Connection Sample 
        myConnectionInfo.Password = Session("ReportDBLoginIDPassword")
        myConnectionInfo.DatabaseName = Session("ReportDatabase")
        myConnectionInfo.ServerName = Session("ReportServerName")
        myConnectionInfo.UserID = Session("ReportDBLoginID")

        Dim oTable As CrystalDecisions.CrystalReports.Engine.Table
        Dim oLogon As CrystalDecisions.Shared.TableLogOnInfo
        Dim oTables As CrystalDecisions.CrystalReports.Engine.Tables
        Dim oLogons As CrystalDecisions.Shared.TableLogOnInfos

        'Initialize the Tables collection
        oTables = myReportDocument.Database.Tables
        'Within the For .. Next block, the second line is checking for the 
        'Connection info on each of the tables and then setting them to the correct 
        'connection.
        For Each oTable In oTables

            ' Same per-table logon step as in Page_Load, so the exported data comes from the
            ' session's report database.
            oLogon = oTable.LogOnInfo
            oLogon.ConnectionInfo = myConnectionInfo
            oTable.ApplyLogOnInfo(oLogon)
        Next


        Dim opts2 As CrystalDecisions.Shared.DiskFileDestinationOptions
        Dim exportLocation As String
        ' The selected item's text picks the extension here, the export format in the With block
        ' and the content type below, so the three sets of exact string checks must stay in step.
        ' Guid.ToString("N") adds 32 hex digits without hyphens, giving each export its own file
        ' in the shared Temp folder so concurrent exports do not overwrite each other.
        If ExportToApplication.SelectedItem.Text = "Adobe Acrobat (v5+)" Then
            exportLocation = Environ("Temp") & "\CrystalReportTempFile" & Guid.NewGuid().ToString("N") & ".pdf"
        End If
        If ExportToApplication.SelectedItem.Text = "Microsoft Word" Then
            exportLocation = Environ("Temp") & "\CrystalReportTempFile" & Guid.NewGuid().ToString("N") & ".doc"
        End If

        If ExportToApplication.SelectedItem.Text = "Microsoft Excel" Then
            exportLocation = Environ("Temp") & "\CrystalReportExcelFile" & Guid.NewGuid().ToString("N") & ".xls"
        End If

        ' The destination options carry only the full path of the file that Export will write.
        opts2 = New CrystalDecisions.Shared.DiskFileDestinationOptions()
        opts2.DiskFileName = exportLocation


        'After instanciating an ExportOptions object, set its properties:
        With myReportDocument.ExportOptions
            .DestinationOptions = opts2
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


        ' Unlike in Page_Load, values go to the document through SetParameterValue exactly as
        ' stored in session, with no date reformatting. The same substring matching decides which
        ' names are set.
        If Session("ReportParameters") <> "None" Then


            If InStr(Session("ReportParameters"), "ReportStartDate") > 0 Then
                myReportDocument.SetParameterValue("ReportStartDate", Session("ReportStartDate"))
            End If

            If InStr(Session("ReportParameters"), "ReportEndDate") > 0 Then
                myReportDocument.SetParameterValue("ReportEndDate", Session("ReportEndDate"))
            End If

            If InStr(Session("ReportParameters"), "ReportAssetID") > 0 Then
                myReportDocument.SetParameterValue("ReportAssetID", Session("ReportAssetID"))
            End If

            If InStr(Session("ReportParameters"), "ReportComponent") > 0 Then
                myReportDocument.SetParameterValue("ReportComponent", Session("ReportComponent"))
            End If

            If InStr(Session("ReportParameters"), "ReportContactID") > 0 Then
                myReportDocument.SetParameterValue("ReportContactID", Session("ReportContactID"))
            End If

            If InStr(Session("ReportParameters"), "ReportCompanyID") > 0 Then
                myReportDocument.SetParameterValue("ReportCompanyID", Session("ReportCompanyID"))
            End If

            If InStr(Session("ReportParameters"), "ReportAgentID") > 0 Then
                myReportDocument.SetParameterValue("ReportAgentID", Session("ReportAgentID"))
            End If

            If InStr(Session("ReportParameters"), "ReportGroupID") > 0 Then
                myReportDocument.SetParameterValue("ReportGroupID", Session("ReportGroupID"))
            End If

            If InStr(Session("ReportParameters"), "ReportPriority") > 0 Then
                myReportDocument.SetParameterValue("ReportPriority", Session("ReportPriority"))

            End If

            If InStr(Session("ReportParameters"), "ReportStatus") > 0 Then
                myReportDocument.SetParameterValue("ReportStatus", Session("ReportStatus"))

            End If

            If InStr(Session("ReportParameters"), "ReportStatus") > 0 Then
                myReportDocument.SetParameterValue("ReportStatus", Session("ReportStatus"))

            End If


            If InStr(Session("ReportParameters"), "ReportTier1") > 0 Then
                myReportDocument.SetParameterValue("ReportTier1", Session("ReportTier1"))
            End If

            If InStr(Session("ReportParameters"), "ReportTier2") > 0 Then
                myReportDocument.SetParameterValue("ReportTier2", Session("ReportTier2"))
            End If

            If InStr(Session("ReportParameters"), "ReportTier3") > 0 Then
                myReportDocument.SetParameterValue("ReportTier3", Session("ReportTier3"))
            End If

            If InStr(Session("ReportParameters"), "ReportTier4") > 0 Then
                myReportDocument.SetParameterValue("ReportTier4", Session("ReportTier4"))
            End If

            If InStr(Session("ReportParameters"), "ReportProblemID") > 0 Then
                myReportDocument.SetParameterValue("ReportProblemID", Session("ReportProblemID"))
            End If

            If InStr(Session("ReportParameters"), "ReportKnownErrorID") > 0 Then
                myReportDocument.SetParameterValue("ReportKnownErrorID", Session("ReportKnownErrorID"))
            End If

            If InStr(Session("ReportParameters"), "ReportProjectName") > 0 Then
                myReportDocument.SetParameterValue("ReportProjectName", Session("ReportProjectName"))
            End If

            If InStr(Session("ReportParameters"), "ReportProjectItem") > 0 Then
                myReportDocument.SetParameterValue("ReportProjectItem", Session("ReportProjectItem"))
            End If

            If InStr(Session("ReportParameters"), "ReportChangeID") > 0 Then
                myReportDocument.SetParameterValue("ReportChangeID", Session("ReportChangeID"))
            End If

            If InStr(Session("ReportParameters"), "ReportTaskID") > 0 Then
                myReportDocument.SetParameterValue("ReportTaskID", Session("ReportTaskID"))
            End If

            If InStr(Session("ReportParameters"), "ReportImplementorGroup") > 0 Then
                myReportDocument.SetParameterValue("ReportImplementorGroup", Session("ReportImplementorGroup"))
            End If

            ' ReportImplementorGroup is removed before matching, so it alone does not set
            ' ReportImplementor here.
            If InStr(Replace(Session("ReportParameters"), "ReportImplementorGroup", ""), "ReportImplementor") > 0 Then
                myReportDocument.SetParameterValue("ReportImplementor", Session("ReportImplementor"))
            End If

            If InStr(Session("ReportParameters"), "ReportAssetLocation") > 0 Then
                myReportDocument.SetParameterValue("ReportAssetLocation", Session("ReportAssetLocation"))
            End If

            If InStr(Session("ReportParameters"), "ReportProjectOwner") > 0 Then
                myReportDocument.SetParameterValue("ReportProjectOwner", Session("ReportProjectOwner"))
            End If

        End If

        ' Export writes the report to exportLocation using the options set above. The file must
        ' exist before WriteFile below sends it.
        myReportDocument.Export()

        ' Clearing drops any page markup already buffered, so the response holds only the exported
        ' file.
        Response.Clear()
        Response.Buffer = True


        ' The content type follows the chosen format; the .xls case replaces it again just below.
        If ExportToApplication.SelectedItem.Text = "Adobe Acrobat (v5+)" Then
            Response.ContentType = "application/pdf"
        End If
        If ExportToApplication.SelectedItem.Text = "Microsoft Word" Then
            Response.ContentType = "application/msword"
        End If
        If ExportToApplication.SelectedItem.Text = "Microsoft Excel" Then
            Response.ContentType = "application/vnd.ms-xls"
        End If


        ' For .xls the response is sent as a generic download with a fixed file name, whatever
        ' GUID the temp name holds. The buffer is cleared again and the headers are re-added
        ' before flushing, so only the header block precedes the file content.
        If ExportToApplication.SelectedItem.Text = "Microsoft Excel" Then

            Dim fileName As String = exportLocation
            Dim FilePath As String = exportLocation
            Response.ContentType = "application/octet-stream"
            Response.AddHeader("Content-Disposition", "attachment; filename=""CrystalReportExcelFile.xls""")
            Dim fileName2 As String = Path.GetFileName(fileName)


            Response.Clear()
            Response.ContentType = "application/octet-stream"
            Response.AddHeader("Content-Disposition", "attachment; filename=""CrystalReportExcelFile.xls""")

            Response.Flush()
            Response.WriteFile(FilePath)


        Else
            ' PDF and .doc output carries no Content-Disposition header, so the browser decides
            ' whether to show or save it.
            Response.WriteFile(exportLocation)
        End If
        ' Flush pushes the written file to the client before Response.End ends the request.
        Response.Flush()


        ' Response.End stops the request by raising ThreadAbortException, so the Finally block is
        ' where cleanup runs. The document is closed and the temp file removed after its content
        ' has gone out.
        Try
            Response.End()
        Finally
            myReportDocument.Close()
            myReportDocument.Dispose()
            File.Delete(exportLocation)
        End Try
    End Sub

    ''' <summary>
    ''' The report administration, configuration, selection and profile buttons each just redirect
    ''' to their own page.
    ''' </summary>
    Private Sub ReportAdministration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReportAdministration.Click
        Response.Redirect("ReportAdministration.aspx")
    End Sub

    Private Sub ReportConfiguration_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReportConfiguration.Click
        Response.Redirect("ReportConfiguration.aspx")
    End Sub

    Private Sub ReportSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReportSelect.Click
        Response.Redirect("ReportSelection.aspx")
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click

        Response.Redirect("ChangeProfile.aspx")

    End Sub

    ''' <summary>
    ''' Moves forward one page. ReportPage is read, increased and stored back, or started at 1 when
    ''' absent; then the viewer shows that page. For example, ReportPage 2 becomes 3, the label
    ''' reads "Page 3" and the previous button is enabled.
    ''' </summary>
    Private Sub ShowNextPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowNextPage.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorOccured
        Dim PageNum As Integer

        If Not (IsNothing(Session("ReportPage"))) Then
            PageNum = Session("ReportPage")
            PageNum = PageNum + 1
            Session.Remove("ReportPage")
            Session.Add("ReportPage", PageNum)
        Else
            PageNum = 1
            Session.Add("ReportPage", PageNum)
        End If

        ' ShowNthPage asks the viewer to render that page of the document Page_Load bound earlier
        ' in this postback.
        CrystalReportViewer1.ShowNthPage(PageNum)

        PageLabel.Text = "Page " & PageNum

        If PageNum > 1 Then
            ShowPreviousPage.Enabled = True
        End If

ErrorOccured:
    End Sub

    ''' <summary>
    ''' Moves back one page the same way. From ReportPage 2 the value becomes 1, the label reads
    ''' "Page 1" and the previous button is disabled. Any result of 1 or less shows the label "Page
    ''' 1".
    ''' </summary>
    Private Sub ShowPreviousPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowPreviousPage.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorOccured
        Dim PageNum As Integer
        If Not (IsNothing(Session("ReportPage"))) Then
            PageNum = Session("ReportPage")
            PageNum = PageNum - 1
            Session.Remove("ReportPage")
            Session.Add("ReportPage", PageNum)
        Else
            PageNum = 1
            Session.Add("ReportPage", PageNum)
        End If

        ' The viewer is told to show the decreased page number before the label and button are
        ' updated.
        CrystalReportViewer1.ShowNthPage(PageNum)

        If PageNum > 1 Then
            PageLabel.Text = "Page " & PageNum
        Else
            PageLabel.Text = "Page 1"
            ShowPreviousPage.Enabled = False
        End If

ErrorOccured:
    End Sub
    ''' <summary>
    ''' Leaves for ReportViewer.aspx.
    ''' </summary>
    Protected Sub Button3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button3.Click

        Response.Redirect("ReportViewer.aspx")

    End Sub
End Class
