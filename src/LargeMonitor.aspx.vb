' Shows a Crystal report in a page viewer, and lists counts of the incidents started and resolved
' today. Page_Load checks the session and login state first. It then picks a report file named in
' Session, applies database logon values from Session to every table, sets date parameters for the
' default report, and fills two labels from queries made through a late-bound COM object.
' Page_Unload closes the report document that Page_Load attached to the viewer. PrintReport_Click
' loads the same file again, exports it to a temporary file, streams it to the client and deletes
' it. The other handlers redirect, some after setting a session flag or choosing a different
' report file.
Imports System
Imports System.Configuration
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.Shared
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Web
Imports System.Web.UI.WebControls.WebControl
Imports System.Web.UI.Page
Imports ADODB
Imports System.Configuration.ConfigurationSettings


''' <summary>
''' The class keeps no state of its own. Everything shared between requests and handlers lives in
''' Session, and each COM call receives LoginType, LoginID and SessionID.
''' </summary>
Public Class LargeMonitor
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Runs before Page_Load. It leaves the viewer hidden and with no source, so a request that
    ''' ends early (redirect, missing file or error) renders no report.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()

            Dim ReportsURL As String
            If Right(Session("ReportsURL"), 1) <> "\" Then
                ReportsURL = Session("ReportsURL") & "\"
            Else
                ReportsURL = Session("ReportsURL")
            End If

            ' Page_Unload relies on this being Nothing when no document was loaded, so its TypeOf
            ' test is False and nothing is closed.
            CrystalReportViewer1.ReportSource = Nothing
            CrystalReportViewer1.DataBind()
            CrystalReportViewer1.Visible = False

    End Sub

#End Region


    ''' <summary>
    ''' The order of the guards matters. Tracing sets up error handling, contact logins and expired
    ''' sessions leave, and a pending GoToPage redirect runs before any report or database work
    ''' starts.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles MyBase.Load
' With Tracing exactly "False", any runtime error jumps to Err_Handler. With any other value no
' handler is installed and errors propagate out of the method.
If Session("Tracing") = "False" Then
On Error GoTo Err_Handler
End If
' Response.Redirect with one argument ends the request, so the code below never runs for contact
' logins.
If Session("LoginType") = "Contact" or Session("LoginType") = "LDAP-Contact" Then
Response.Redirect(Session("ConsolePage"))
End If

' A stored nonzero culture id is applied to the session, which changes how dates and numbers are
' formatted for the rest of the request.
If not IsNothing(Session("LCID")) and Session("LCID") <> 0 Then
	Session.LCID = Session("LCID")
End If

' A missing LoggedIn key is taken as an expired session. The query flag lets Login.aspx know why
' the user arrived.
If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
End If
        Dim crParameterField As CrystalDecisions.Shared.ParameterField
        Dim crParameterDiscreteValue As CrystalDecisions.Shared.ParameterDiscreteValue
        Dim crParameterField1 As CrystalDecisions.Shared.ParameterField
        Dim crParameterDiscreteValue1 As CrystalDecisions.Shared.ParameterDiscreteValue
        Dim crParameterField2 As CrystalDecisions.Shared.ParameterField
        Dim crParameterDiscreteValue2 As CrystalDecisions.Shared.ParameterDiscreteValue
        Dim crParameterField3 As CrystalDecisions.Shared.ParameterField
        Dim crParameterDiscreteValue3 As CrystalDecisions.Shared.ParameterDiscreteValue
        Dim crParameterField4 As CrystalDecisions.Shared.ParameterField
        Dim crParameterDiscreteValue4 As CrystalDecisions.Shared.ParameterDiscreteValue
        Dim MyReportDocument As CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim MyConnectionInfo As CrystalDecisions.Shared.ConnectionInfo
        Dim MyTable As CrystalDecisions.CrystalReports.Engine.Table
        Dim MyTableLogonInfo As CrystalDecisions.Shared.TableLogOnInfo
        Dim MyTables As CrystalDecisions.CrystalReports.Engine.Tables
        Dim MyTableLogonInfos As CrystalDecisions.Shared.TableLogOnInfos
        Dim crParameterField5 As CrystalDecisions.Shared.ParameterField
        Dim crParameterDiscreteValue5 As CrystalDecisions.Shared.ParameterDiscreteValue
        Dim crParameterField7 As CrystalDecisions.Shared.ParameterField
        Dim crParameterDiscreteValue7 As CrystalDecisions.Shared.ParameterDiscreteValue
        Dim Rs As ADODB.Recordset
        Dim Obj As Object
        Dim crParameterFieldDefinitions As CrystalDecisions.Shared.ParameterFields
        Dim crParameterFieldDefinition As CrystalDecisions.Shared.ParameterField
        Dim crParameterValues As CrystalDecisions.Shared.ParameterValues
        Dim crParameterDiscreteValue6 As CrystalDecisions.Shared.ParameterDiscreteValue
        Dim ReportsURL As String
        Dim crParameterField6 As CrystalDecisions.Shared.ParameterField
        Dim crParameterDiscreteValue8 As CrystalDecisions.Shared.ParameterDiscreteValue
        Dim GoToPage As String


        ' GoToPage is a one-shot redirect. It is removed before redirecting so the target page
        ' does not bounce the user back a second time.
        If not IsNothing(Session("GoToPage")) Then
            GoToPage = Session("GoToPage")
            Session.Remove("GoToPage")
            Response.Redirect(GoToPage)
        Else
            Session.Remove("GoToPage")
        End If


        ' Only the caption changes for non-admins. Button2_Click still goes to the same page
        ' whatever the caption says.
        If Session("IsAdmin") <> True Then
            Button2.Text = "Back to Console"
        End If

        ' And does not short-circuit in VB. StillLoggedIn therefore runs its queries for every
        ' login type, and its result is simply ignored for LDAP-Agent logins.
        If StillLoggedIn() = False And Session("LoginType") <> "LDAP-Agent" Then Response.Redirect("Login.aspx")


        ' LastPage is recorded only on the first GET that has a referrer. Postbacks keep the value
        ' saved earlier.
        If Page.IsPostBack = False And IsNothing(Request.UrlReferrer) = False Then
            Session.Remove("LastPage")
            Session.Add("LastPage", Request.UrlReferrer.ToString)
        End If


        If not IsNothing(Session("PanelImage")) Then
            Panel1.BackImageUrl = Session("PanelImage")
        End If

        ' Load the Main Console Only once
        Session.Remove("InitialLoad")
        Session.Add("InitialLoad", "False")


        If not IsNothing(Session("GoToPage")) Then
            GoToPage = Session("GoToPage")
            Session.Remove("GoToPage")
            Response.Redirect(GoToPage)
        Else
            Session.Remove("GoToPage")
        End If

        crParameterFieldDefinitions = New CrystalDecisions.Shared.ParameterFields
        crParameterField7 = New CrystalDecisions.Shared.ParameterField
        crParameterField5 = New CrystalDecisions.Shared.ParameterField
        crParameterField2 = New CrystalDecisions.Shared.ParameterField
        crParameterField4 = New CrystalDecisions.Shared.ParameterField
        crParameterField3 = New CrystalDecisions.Shared.ParameterField
        crParameterField1 = New CrystalDecisions.Shared.ParameterField
        crParameterField = New CrystalDecisions.Shared.ParameterField
        crParameterField6 = New CrystalDecisions.Shared.ParameterField
        crParameterField7 = New CrystalDecisions.Shared.ParameterField
        crParameterValues = New CrystalDecisions.Shared.ParameterValues
        crParameterDiscreteValue5 = New CrystalDecisions.Shared.ParameterDiscreteValue
        crParameterDiscreteValue7 = New CrystalDecisions.Shared.ParameterDiscreteValue
        crParameterDiscreteValue3 = New CrystalDecisions.Shared.ParameterDiscreteValue
        crParameterDiscreteValue4 = New CrystalDecisions.Shared.ParameterDiscreteValue
        crParameterDiscreteValue2 = New CrystalDecisions.Shared.ParameterDiscreteValue
        crParameterDiscreteValue1 = New CrystalDecisions.Shared.ParameterDiscreteValue
        crParameterDiscreteValue = New CrystalDecisions.Shared.ParameterDiscreteValue
        crParameterDiscreteValue6 = New CrystalDecisions.Shared.ParameterDiscreteValue
        crParameterDiscreteValue8 = New CrystalDecisions.Shared.ParameterDiscreteValue
        MyTableLogonInfos = New CrystalDecisions.Shared.TableLogOnInfos
        MyTableLogonInfo = New CrystalDecisions.Shared.TableLogOnInfo
        MyConnectionInfo = New CrystalDecisions.Shared.ConnectionInfo
        ' A new ReportDocument is built on every request, including postbacks. Page_Unload closes
        ' and disposes it once the page has rendered.
        MyReportDocument = New CrystalDecisions.CrystalReports.Engine.ReportDocument

        ' With no report chosen yet, the default file is used. IncidentsByAgent_Click and
        ' IncidentsbyGroup_Click overwrite this key to switch reports.
        If IsNothing(Session("LargeMonitorReportFileName")) Then
            Session.Add("LargeMonitorReportFileName", "LargeMonitor.rpt")
        End If

        ' Page_Load runs before any click handler on a postback, so PrintReport_Click always finds
        ' this key absent. InStr on a missing value returns 0.
        Session.Remove("ReportParameters")
        ' Adds a trailing backslash so the file name can be appended. For example, "C:\Reports"
        ' becomes "C:\Reports\", and a path already ending in "\" is kept. A missing setting
        ' yields just "\".
        If Right(Session("ReportsURL"), 1) <> "\" Then
            ReportsURL = Session("ReportsURL") & "\"
        Else
            ReportsURL = Session("ReportsURL")
        End If

        ' If the file is not in the configured folder, the code falls back to a folder under the
        ' current directory named after Session("Version"). A Version of "MSSQL" gives <current
        ' dir>\MSSQL\.
        If Not System.IO.File.Exists(ReportsURL & Session("LargeMonitorReportFileName")) Then
            Dim ReportDir As String
            ReportDir = Server.MapPath(".") & "\" & Session("Version") & "\"
            ReportsURL = ReportDir
        End If

        ' If neither location has the file, a client-side message box is written and the method
        ' exits. The viewer stays hidden as Page_Init left it.
        If Not System.IO.File.Exists(ReportsURL & Session("LargeMonitorReportFileName")) Then
            Response.Write("<script language=""vbscript"">MsgBox(""The Report File could not be located. " & _
                    "Please check your Report Configuration, or contact your EasyAccessHelpDesk " & _
                    "Administrator."")</script>")
            Exit Sub
        End If

        MyReportDocument.Load(ReportsURL & Session("LargeMonitorReportFileName"))
        ' The viewer becomes visible only once a file has been found and loaded.
        CrystalReportViewer1.Visible = True

        'Add Server Name and DB Name to Report Connection Properties
        MyConnectionInfo.Password = Session("ReportDBLoginIDPassword")
        ' These values replace the logon stored in the report file. Without applying them to each
        ' table, the report would connect with whatever logon the file carries.
        MyConnectionInfo.DatabaseName = Session("ReportDatabase")
        MyConnectionInfo.ServerName = Session("ReportServerName")
        MyConnectionInfo.UserID = Session("ReportDBLoginID")


        MyTables = MyReportDocument.Database.Tables
        ' Crystal keeps logon details per table. The logon is read, changed and applied back for
        ' every table, so no table is left on the stored connection.
        For Each MyTable In MyTables
            MyTableLogonInfo = MyTable.LogOnInfo
            MyTableLogonInfo.ConnectionInfo = MyConnectionInfo
            MyTable.ApplyLogOnInfo(MyTableLogonInfo)
        Next

        ' This assignment is what Page_Unload later detects and disposes.
        CrystalReportViewer1.ReportSource = MyReportDocument

        ' Only the default report gets parameters here, a fixed range from 2000-01-01 to
        ' 2100-01-01. Any other file is shown with no ParameterFieldInfo set on the viewer.
        If Session("LargeMonitorReportFileName")="LargeMonitor.rpt" Then
            ' Add Parameters to the Report
            crParameterField.ParameterFieldName = "ReportStartDate"
            crParameterDiscreteValue.Value = "2000-01-01"
            crParameterField.CurrentValues.Add(crParameterDiscreteValue)
            crParameterFieldDefinitions.Add(crParameterField)

            crParameterField1.ParameterFieldName = "ReportEndDate"
            crParameterDiscreteValue1.Value = "2100-01-01"
            crParameterField1.CurrentValues.Add(crParameterDiscreteValue1)
            crParameterFieldDefinitions.Add(crParameterField1)
            CrystalReportViewer1.ParameterFieldInfo = crParameterFieldDefinitions
        End If

        ' Makes the viewer re-run the report with the logon and parameters just applied.
        CrystalReportViewer1.RefreshReport()

        ' The report page number resets to 1 only on a fresh GET. A postback keeps the page the
        ' user had reached.
        If Page.IsPostBack = False Then
            Session.Remove("ReportPage")
            Session.Add("ReportPage", 1)
        End If

        ' The COM object is late bound, so EAGet's signature is not checked at compile time. Its
        ' arguments are the table, the field, the where clause, the row limit, the sort order and
        ' then the caller's login type, login id and session id.
        Obj = CreateObject("EasyAccess.biz")
        ' Counts incidents started today. Month and day are not zero-padded, so single-digit parts
        ' appear as one digit. The window runs from 00:00:00 up to (not including) the next midnight. At most 99999 rows are returned, which caps the count.
        Dim dtNow As Date = Now
        ' The upper bound comes from dtNow.AddDays(1), so month and year rollover is handled. On
        ' the last day of a month, the bound becomes day 1 of the next month. dtNow is read once,
        ' so both bounds and the label use the same instant even if the request crosses midnight.
        Rs = Obj.EAGet("Incident", _
                                "IncidentID", _
                                "StartDate >= '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " 00:00:00' and StartDate < '" & Year(dtNow.AddDays(1)) & "-" & Month(dtNow.AddDays(1)) & "-" & Day(dtNow.AddDays(1)) & " 00:00:00'", _
                                99999, _
                                "IncidentID" & " Asc", _
                                Session("LoginType"), _
                Session("LoginID"), Session.SessionID)
        ' The count shown is the number of rows the query returned, up to the row limit passed to
        ' EAGet.
        TotalNewIncidents.Text = "Total new Incidents for " & Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " : " & Rs.RecordCount
        rs.Close
        Obj = nothing

        Obj = CreateObject("EasyAccess.biz")
        ' The same one-day window is applied to ResolutionDate to count the incidents closed
        ' today.
        Rs = Obj.EAGet("Incident", _
                                "IncidentID", _
                                "ResolutionDate >= '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " 00:00:00' and ResolutionDate < '" & Year(dtNow.AddDays(1)) & "-" & Month(dtNow.AddDays(1)) & "-" & Day(dtNow.AddDays(1)) & " 00:00:00'", _
                                99999, _
                                "IncidentID" & " Asc", _
                                Session("LoginType"), _
                Session("LoginID"), Session.SessionID)
        TotalClosedIncidents.Text = "Total Closed Incidents for " & Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " : " & Rs.RecordCount
        rs.Close
        Obj = nothing

' Normal completion falls through to this label too. Err.Number is 0 then, and nothing is written.
Err_Handler:
	If Err.Number = 0 then
	Else
		' A message appears only when Tracing is "True". Under "False" the error is swallowed and
		' the page renders with whatever state it had reached.
		If Session("Tracing") = "True" Then
			Response.Write("<script language=""vbscript"">MsgBox(""The report could not be Previewed. The error was " & Err.Description & ". " & _
				"Please check your Report Configuration settings, or contact your EasyAccessHelpDesk " & _
				"Administrator."")</script>")
		End If
        End If
    End Sub

    ''' <summary>
    ''' Releases the report document once rendering is done. The TypeOf test skips requests where
    ''' Page_Load never set a ReportDocument.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        If TypeOf CrystalReportViewer1.ReportSource Is CrystalDecisions.CrystalReports.Engine.ReportDocument Then
            Dim myLoadedReport As CrystalDecisions.CrystalReports.Engine.ReportDocument = CType(CrystalReportViewer1.ReportSource, CrystalDecisions.CrystalReports.Engine.ReportDocument)
            myLoadedReport.Close()
            myLoadedReport.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Asks the COM object for the admin permission of the current login and converts the returned
    ''' string to Boolean on assignment. "True" gives True, and a string that cannot convert raises
    ''' an error. Any error jumps to Err_Handler, and the function returns its default, False.
    ''' </summary>
    Public Function IsAdmin() As Boolean
On ERROR GOTO Err_Handler:
        Dim userid, Result As String
        Dim Obj As Object

        userid = Session("LoginID")

        Obj = CreateObject("EasyAccess.biz")
        Result = Obj.CheckAdminPermission(userid, Session("LoginType"), Session("LoginID"), Session.SessionID)
        IsAdmin = Result
        Obj = Nothing
Err_Handler:

    End Function

    ''' <summary>
    ''' Marks the agent as logged out through the COM object, then ends the session and returns to
    ''' the login page. With Tracing "False", errors are skipped line by line, so a failed status
    ''' save still logs the user out.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
If Session("Tracing") = "False" Then
On Error Resume Next
End If
Dim Z, Obj As Object

' Doubling single quotes keeps the id a literal inside SQL quoting. For example, ab'c becomes
' ab''c.
Dim MyAgentID As String=Replace(Session("LoginID"),"'","''")

		Obj=CreateObject("EasyAccess.biz")
		Z=Obj.SaveAgentStatus(MyAgentID,"Logged Out", Session("LoginType"), Session("LoginID"), Session.SessionID)
		Obj=Nothing

        ' Abandon comes after the status call, because that call reads LoginType, LoginID and
        ' SessionID from the session.
        Session.Abandon()
        Response.Redirect("Login.aspx")
Err_Handler:
    End Sub

    ''' <summary>
    ''' Reads the Status of the current login. Agents is checked first, and LDAPLogin only when
    ''' there is no Agents row. No row, or a status of "Logged Out", gives False. Any other status
    ''' gives True. With Tracing "False", an error returns the default, False.
    ''' </summary>
    Public Function StillLoggedIn() As Boolean
If Session("Tracing") = "False" Then
On Error GoTo Err_Handler
End If
        Dim ID As String
Dim Rs As ADODB.Recordset
Dim Obj As Object

	' The same quote doubling as Logout_Click, since the id is embedded in a single-quoted where
	' clause.
	ID=Replace(Session("LoginID"),"'","''")
		Obj=CreateObject("EasyAccess.biz")
		' The row limit of 1 is enough, because only the first match's Status is read.
		Rs=Obj.EAGet("Agents", _
			"Status", _
			"AgentID ='" & ID & "'", _
			1, _
			"AgentID Asc", _
                 Session("LoginType"), _
                Session("LoginID"), Session.SessionID)

                ' EOF means no Agents row for this id. The first recordset is closed and the
                ' LDAPLogin table is queried instead.
                If rs.EOF Then
                    StillLoggedIn = False
                    rs.Close
                    Obj = nothing

		Obj=CreateObject("EasyAccess.biz")
		Rs=Obj.EAGet("LDAPLogin", _
			"Status", _
			"LDAPLoginID ='" & ID & "'", _
			1, _
			"LDAPLoginID Asc", _
                 Session("LoginType"), _
                Session("LoginID"), Session.SessionID)
            ' No LDAPLogin row either means the user is treated as not logged in.
            If rs.EOF Then
                StillLoggedIn = False
            ElseIf Not IsDBNull(rs.Fields("Status").Value) AndAlso rs.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
		End If
                Else
                    ' A null Status is treated as logged out in the Agents branch. The LDAPLogin
                    ' branch does not treat a null Status as logged out.
                    rs.MoveFirst
                    If IsDBNull(Rs.Fields("Status").Value) Then
                        StillLoggedIn = False
                    ElseIf rs.Fields("Status").Value = "Logged Out" Then
                        StillLoggedIn = False
                    Else
                        StillLoggedIn = True
                    End If
		End If
                ' Closes whichever recordset the taken branch left open, either the Agents one or
                ' the LDAPLogin one.
                Rs.Close
                Obj = Nothing
Err_Handler:
    End Function

    Private Sub ChangeProfile_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Has no Handles clause here, so it runs only if something else attaches it to an event.
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub ImageButton1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        Response.Redirect("Search.aspx")
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        Response.Redirect("ChangePassword.aspx")
    End Sub

    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        ' Remove then Add replaces any earlier value, so the flag is always "True" when
        ' Search.aspx loads.
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Response.Redirect("Search.aspx")
    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        ' Uses the same replace-then-redirect pattern as the other Search.aspx flag, but with a
        ' different key.
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Response.Redirect("Search.aspx")
    End Sub

    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        Session.Remove("StartNewIncident")
        ' Sets the flag to "True" before moving to Incident.aspx.
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
    End Sub

    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Company.aspx")
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        ' The target comes from Session, the same key used to send contact logins away in
        ' Page_Load.
        Response.Redirect(Session("ConsolePage"))
    End Sub

    ''' <summary>
    ''' Exports the selected report to a temporary file in the format chosen in ExportToApplication,
    ''' writes that file as the whole response, then deletes it. This handler builds its own
    ''' ReportDocument, separate from the one Page_Load attached to the viewer.
    ''' </summary>
    Private Sub PrintReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintReport.Click
        Dim MyParameterField As CrystalDecisions.Shared.ParameterField
        Dim MyParameterDiscreteValue As CrystalDecisions.Shared.ParameterDiscreteValue
        Dim MyParameterField1 As CrystalDecisions.Shared.ParameterField
        Dim MyParameterDiscreteValue1 As CrystalDecisions.Shared.ParameterDiscreteValue
        Dim MyParameterField2 As CrystalDecisions.Shared.ParameterField
        Dim MyParameterDiscreteValue2 As CrystalDecisions.Shared.ParameterDiscreteValue
        Dim MyParameterField3 As CrystalDecisions.Shared.ParameterField
        Dim MyParameterDiscreteValue3 As CrystalDecisions.Shared.ParameterDiscreteValue
        Dim MyParameterField4 As CrystalDecisions.Shared.ParameterField
        Dim MyParameterDiscreteValue4 As CrystalDecisions.Shared.ParameterDiscreteValue
        Dim MyReportDocument As CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim MyConnectionInfo As CrystalDecisions.Shared.ConnectionInfo
        Dim MyTable As CrystalDecisions.CrystalReports.Engine.Table
        Dim MyTableLogonInfo As CrystalDecisions.Shared.TableLogOnInfo
        Dim MyTables As CrystalDecisions.CrystalReports.Engine.Tables
        Dim MyTableLogonInfos As CrystalDecisions.Shared.TableLogOnInfos
        Dim MyParameterField5 As CrystalDecisions.Shared.ParameterField
        Dim MyParameterDiscreteValue5 As CrystalDecisions.Shared.ParameterDiscreteValue
        Dim MyParameterField7 As CrystalDecisions.Shared.ParameterField
        Dim MyParameterDiscreteValue7 As CrystalDecisions.Shared.ParameterDiscreteValue
        Dim MyDiskFileDestinationOption As CrystalDecisions.Shared.DiskFileDestinationOptions
        Dim TempFileName As String
        Dim oExportOptions As CrystalDecisions.Shared.ExportOptions
        Dim MyParameterFields As New CrystalDecisions.Shared.ParameterFields
        Dim crParameterFieldDefinition As CrystalDecisions.Shared.ParameterField
        Dim crParameterDiscreteValue As CrystalDecisions.Shared.ParameterDiscreteValue
        Dim ReportURL As String
        Dim crParameterField As New CrystalDecisions.Shared.ParameterField()

        MyParameterField5 = New CrystalDecisions.Shared.ParameterField
        MyParameterDiscreteValue4 = New CrystalDecisions.Shared.ParameterDiscreteValue
        MyParameterField4 = New CrystalDecisions.Shared.ParameterField
        Dim crParameterDiscreteValue3 As New CrystalDecisions.Shared.ParameterDiscreteValue
        MyParameterDiscreteValue5 = New CrystalDecisions.Shared.ParameterDiscreteValue
        MyParameterDiscreteValue = New CrystalDecisions.Shared.ParameterDiscreteValue
        MyParameterDiscreteValue7 = New CrystalDecisions.Shared.ParameterDiscreteValue
        Dim MyParameterField6 As New CrystalDecisions.Shared.ParameterField
        Dim crParameterDiscreteValue6 As New CrystalDecisions.Shared.ParameterDiscreteValue
        crParameterFieldDefinition = New CrystalDecisions.Shared.ParameterField
        crParameterDiscreteValue = New CrystalDecisions.Shared.ParameterDiscreteValue
        MyParameterField1 = New CrystalDecisions.Shared.ParameterField
        MyParameterDiscreteValue1 = New CrystalDecisions.Shared.ParameterDiscreteValue
        MyParameterDiscreteValue3 = New CrystalDecisions.Shared.ParameterDiscreteValue
        MyParameterField3 = New CrystalDecisions.Shared.ParameterField
        MyParameterDiscreteValue2 = New CrystalDecisions.Shared.ParameterDiscreteValue
        MyParameterField2 = New CrystalDecisions.Shared.ParameterField
        MyParameterField = New CrystalDecisions.Shared.ParameterField
        MyParameterField7 = New CrystalDecisions.Shared.ParameterField
        MyTableLogonInfos = New CrystalDecisions.Shared.TableLogOnInfos
        MyTableLogonInfo = New CrystalDecisions.Shared.TableLogOnInfo
        MyConnectionInfo = New CrystalDecisions.Shared.ConnectionInfo
        MyReportDocument = New CrystalDecisions.CrystalReports.Engine.ReportDocument

        ' Without a chosen report file there is nothing to export, so the click does nothing.
        If IsNothing(Session("LargeMonitorReportFileName")) = True Then
            Exit Sub
        End If

        ' MS Word is not installed on this server. Do not export this report to word.
        If ExportToApplication.SelectedItem.Text = "Microsoft Word" And Session("Demo") = True Then
            Response.Write("<script language=""vbscript"">MsgBox(""Microsoft Word is not installed on this Web Server. Please view the report using Adobe Acrobat."")</script>")
            Exit Sub
        End If

        ' Only the configured reports folder is used here. The Version folder fallback from
        ' Page_Load is not repeated.
        If Right(Session("ReportsURL"), 1) <> "\" Then
            ReportURL = Session("ReportsURL") & "\"
        Else
            ReportURL = Session("ReportsURL")
        End If

        MyReportDocument.Load(ReportURL & Session("LargeMonitorReportFileName"))

        'Add Server Name and DB Name to Report Connection Properties
        If Session("Version") = "MSSQL" Then
            ' Logon values are applied only when Version is "MSSQL". For other versions, the
            ' tables keep the logon stored in the loaded file.
            MyConnectionInfo.Password = Session("ReportDBLoginIDPassword")
            MyConnectionInfo.DatabaseName = Session("ReportDatabase")
            MyConnectionInfo.ServerName = Session("ReportServerName")
            MyConnectionInfo.UserID = Session("ReportDBLoginID")

            MyTables = MyReportDocument.Database.Tables
            For Each MyTable In MyTables
                MyTableLogonInfo = MyTable.LogOnInfo
                MyTableLogonInfo.ConnectionInfo = MyConnectionInfo
                MyTable.ApplyLogOnInfo(MyTableLogonInfo)
            Next
        End If

        If ExportToApplication.SelectedItem.Text = "Adobe Acrobat (v5+)" Then
            ' A GUID in "N" format adds 32 hex digits with no hyphens, so exports running at the
            ' same time write to different files.
            TempFileName = Environ("Temp") & "\CrystalReportTempFile" & Guid.NewGuid().ToString("N") & ".pdf"
        End If

        If ExportToApplication.SelectedItem.Text = "Microsoft Word" Then
            TempFileName = Environ("Temp") & "\CrystalReportTempFile" & Guid.NewGuid().ToString("N") & ".doc"
        End If

        MyDiskFileDestinationOption = New CrystalDecisions.Shared.DiskFileDestinationOptions
        MyDiskFileDestinationOption.DiskFileName = TempFileName

        ' These are the document's own export options, so setting them here decides where Export
        ' writes and in which format.
        oExportOptions = MyReportDocument.ExportOptions
        With oExportOptions
            .DestinationOptions = MyDiskFileDestinationOption
            .ExportDestinationType = CrystalDecisions.[Shared].ExportDestinationType.DiskFile

            If ExportToApplication.SelectedItem.Text = "Adobe Acrobat (v5+)" Then
                .ExportFormatType = CrystalDecisions.[Shared].ExportFormatType.PortableDocFormat
            End If

            If ExportToApplication.SelectedItem.Text = "Microsoft Word" Then
                .ExportFormatType = CrystalDecisions.[Shared].ExportFormatType.WordForWindows
            End If
        End With

        ' Each report parameter is set only if its name occurs in the ReportParameters string. The
        ' value comes from the session key of the same name.
        If Session("ReportParameters") <> "None" Then
            If InStr(Session("ReportParameters"), "ReportStartDate") > 0 Then
                MyReportDocument.SetParameterValue("ReportStartDate", Session("ReportStartDate"))
            End If

            If InStr(Session("ReportParameters"), "ReportEndDate") > 0 Then
                MyReportDocument.SetParameterValue("ReportEndDate", Session("ReportEndDate"))
            End If

            If InStr(Session("ReportParameters"), "ReportAssetID") > 0 Then
                MyReportDocument.SetParameterValue("ReportAssetID", Session("ReportAssetID"))
            End If

            If InStr(Session("ReportParameters"), "ReportComponentID") > 0 Then
                MyReportDocument.SetParameterValue("ReportComponentID", Session("ReportComponentID"))
            End If

            If InStr(Session("ReportParameters"), "ReportContactID") > 0 Then
                MyReportDocument.SetParameterValue("ReportContactID", Session("ReportContactID"))
            End If

            If InStr(Session("ReportParameters"), "ReportCompanyID") > 0 Then
                MyReportDocument.SetParameterValue("ReportCompanyID", Session("ReportCompanyID"))
            End If

            If InStr(Session("ReportParameters"), "ReportAgentID") > 0 Then
                MyReportDocument.SetParameterValue("ReportAgentID", Session("ReportAgentID"))
            End If

            If InStr(Session("ReportParameters"), "ReportGroupID") > 0 Then
                MyReportDocument.SetParameterValue("ReportGroupID", Session("ReportGroupID"))
            End If

            If InStr(Session("ReportParameters"), "ReportPriority") > 0 Then
                MyReportDocument.SetParameterValue("ReportPriority", Session("ReportPriority"))
            End If

            If InStr(Session("ReportParameters"), "ReportStatus") > 0 Then
                MyReportDocument.SetParameterValue("ReportStatus", Session("ReportStatus"))
            End If
        End If

        ' Export writes the temp file. Close and Dispose release the document before its file is
        ' streamed.
        MyReportDocument.Export()
        MyReportDocument.Close()
        MyReportDocument.Dispose()

        ' Clearing the content and headers removes any page output, so the response body is only
        ' the exported file, typed by the chosen format.
        Response.ClearContent()
        Response.ClearHeaders()
        If ExportToApplication.SelectedItem.Text = "Adobe Acrobat (v5+)" Then
            Response.ContentType = "application/pdf"
        End If

        If ExportToApplication.SelectedItem.Text = "Microsoft Word" Then
            Response.ContentType = "application/msword"
        End If

        ' Flush sends the file before the response is closed, and only then is the temp file
        ' deleted below.
        Response.WriteFile(TempFileName)
        Response.Flush()
        Response.Close()

        System.IO.File.Delete(TempFileName)
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        ' Leads to the same page as ChangeProfile_Click.
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' The target stays the same whatever caption Page_Load gave this button.
        Response.Redirect("AlternateManagementConsole.aspx")
    End Sub

    Private Sub IncidentsbyGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentsbyGroup.Click
        ' Picks the default report and reloads through a redirect. The new GET runs Page_Load with
        ' IsPostBack False, so ReportPage is reset to 1.
        Session.Remove("LargeMonitorReportFileName")
        Session.Add("LargeMonitorReportFileName", "LargeMonitor.rpt")
        Response.Redirect("LargeMonitor.aspx")
    End Sub

    Private Sub IncidentsByAgent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentsByAgent.Click
        Session.Remove("LargeMonitorReportFileName")
        ' Switches to the agent report. Page_Load sets no date parameters for this file.
        Session.Add("LargeMonitorReportFileName", "AgentIncidentCount.rpt")
        Response.Redirect("LargeMonitor.aspx")
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        ' A plain redirect with no session changes.
        Response.Redirect("HelpConsole.aspx")
    End Sub
End Class
