Imports System.Data.OleDb
Imports System.Drawing
Imports System.Web.UI.WebControls

Public Class Monitor
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents StartNewIncident As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton2 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton1 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents FrequentlyAsked As System.Web.UI.WebControls.LinkButton
    Protected WithEvents SiteFeedback As System.Web.UI.WebControls.LinkButton
    Protected WithEvents AgentReport As System.Web.UI.WebControls.Button
    Protected WithEvents PrintReport As System.Web.UI.WebControls.Button
    Protected WithEvents Panel4 As System.Web.UI.WebControls.Panel
    Protected WithEvents ExportToApplication As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents ReportConfiguration As System.Web.UI.WebControls.Button
    Protected WithEvents ReportAdministration As System.Web.UI.WebControls.Button
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button
    Protected WithEvents ReportSelect As System.Web.UI.WebControls.Button
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents ShowNextPage As System.Web.UI.WebControls.Button
    Protected WithEvents ShowPreviousPage As System.Web.UI.WebControls.Button
    Protected WithEvents PageLabel As System.Web.UI.WebControls.Label
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents NumFoundLabel As System.Web.UI.WebControls.Label
    Protected WithEvents PageLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents Datagrid2 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents TotalNewIncidents As System.Web.UI.WebControls.Label
    Protected WithEvents TotalClosedIncidents As System.Web.UI.WebControls.Label
    Protected WithEvents Datagrid3 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents Linkbutton3 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents CrystalReportViewer1 As CrystalDecisions.Web.CrystalReportViewer
    Protected WithEvents HelpLink As LinkButton

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

#End Region

    ''' <summary>
    ''' Filled in Page_Load from the request item "ASP.NET_SessionID", which the Request indexer
    ''' looks up across query string, form, cookies and server variables. DataGrid1_Click compares
    ''' it with Application("IncidentSubmitterSessionID") so that the session that made the last
    ''' database change is not told its own results are out of date.
    ''' </summary>
    Dim CurrentSession As String

    ''' <summary>
    ''' Runs before Page_Load, so the viewer starts every request with no report source and hidden.
    ''' Page_Load or AgentReport_Click then attaches and shows the report.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()

        Dim MyURLTemp1 As String

        If Right(Session("ReportsURL"), 1) <> "\" Then
            MyURLTemp1 = Session("ReportsURL") & "\"
        Else
            MyURLTemp1 = Session("ReportsURL")
        End If

        ' Clearing the source and binding the empty viewer means a request that fails before
        ' Page_Load loads a report renders no report. Page_Unload then finds no ReportDocument to
        ' close.
        CrystalReportViewer1.ReportSource = Nothing

        CrystalReportViewer1.DataBind()

        CrystalReportViewer1.Visible = False

    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' With Session("Tracing") equal to "False", any runtime error jumps to the GoHome label at
        ' the end, and the rest of the load is skipped without a message. With any other value,
        ' errors surface normally.
        If Session("Tracing") = "False" Then
            On Error GoTo GoHome
        End If

        ' Contact logins, both plain and LDAP, never see this page. They are sent to the page
        ' stored in Session("ConsolePage").
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
            Exit Sub
        End If

        CurrentSession = Request("ASP.NET_SessionID")

        Dim MyReportsConnectString As String

        ' A stored LCID of 0 leaves the session culture unchanged. Any other value switches date
        ' and number handling for this session, which also affects the date strings built below
        ' with Year, Month and Day.
        If Not IsNothing(Session("LCID")) Then
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If

        Dim MyTimeStamp As String

        ' Response.Redirect with only a URL ends the request, so nothing after it runs once the
        ' session has lost its "LoggedIn" marker.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim GoToPage As String

        ' GoToPage is a one-shot redirect target. The key is removed before redirecting, so the
        ' next visit to this page is not bounced again. Removing a missing key in the Else branch
        ' does nothing.
        If Not IsNothing(Session("GoToPage")) Then
            GoToPage = Session("GoToPage")
            Session.Remove("GoToPage")
            Response.Redirect(GoToPage)
            Exit Sub
        Else
            Session.Remove("GoToPage")
        End If

        ' And, unlike AndAlso, evaluates both sides. StillLoggedIn and its database lookups run
        ' for every login type, and only the redirect is skipped for LDAP-Agent logins.
        If Not StillLoggedIn() And Session("LoginType") <> "LDAP-Agent" Then
            Response.Redirect("Login.aspx")
            Exit Sub
        End If

        ' Only a first GET with a referrer records LastPage. Postbacks keep the page that led
        ' here.
        If Not Page.IsPostBack And Not IsNothing(Request.UrlReferrer) Then
            Session.Remove("LastPage")
            Session.Add("LastPage", Request.UrlReferrer.ToString)
        End If

        Dim GoToPage1 As String

        Session.Remove("InitialLoad")
        Session.Add("InitialLoad", "False")

        ' Checked again after login validation, with the same one-shot removal before redirecting.
        If Not IsNothing(Session("GoToPage")) Then
            GoToPage1 = Session("GoToPage")
            Session.Remove("GoToPage")
            Response.Redirect(GoToPage1)
            Exit Sub
        Else
            Session.Remove("GoToPage")
        End If

        Dim myPFields As New CrystalDecisions.Shared.ParameterFields
        Dim MyParameterField1 As New CrystalDecisions.Shared.ParameterField
        Dim MyParameterField2 As New CrystalDecisions.Shared.ParameterField
        Dim MyParameterField3 As New CrystalDecisions.Shared.ParameterField
        Dim MyParameterField4 As New CrystalDecisions.Shared.ParameterField
        Dim MyParameterField5 As New CrystalDecisions.Shared.ParameterField
        Dim MyParameterField6 As New CrystalDecisions.Shared.ParameterField
        Dim MyParameterField7 As New CrystalDecisions.Shared.ParameterField
        Dim MyParameterField8 As New CrystalDecisions.Shared.ParameterField
        Dim MyParameterField9 As New CrystalDecisions.Shared.ParameterField
        Dim MyParameterField10 As New CrystalDecisions.Shared.ParameterField
        Dim MyDiscreteValue1 As New CrystalDecisions.Shared.ParameterDiscreteValue
        Dim MydiscreteValue2 As New CrystalDecisions.Shared.ParameterDiscreteValue
        Dim MyDiscreteValue3 As New CrystalDecisions.Shared.ParameterDiscreteValue
        Dim MyDiscreteValue4 As New CrystalDecisions.Shared.ParameterDiscreteValue
        Dim MyDiscreteValue5 As New CrystalDecisions.Shared.ParameterDiscreteValue
        Dim MyDiscreteValue6 As New CrystalDecisions.Shared.ParameterDiscreteValue
        Dim MyDiscreteValue7 As New CrystalDecisions.Shared.ParameterDiscreteValue
        Dim MydiscreteValue8 As New CrystalDecisions.Shared.ParameterDiscreteValue
        Dim MydiscreteValue9 As New CrystalDecisions.Shared.ParameterDiscreteValue
        Dim MyDiscreteValue10 As New CrystalDecisions.Shared.ParameterDiscreteValue
        Dim MyTableLogOnInfos As New CrystalDecisions.Shared.TableLogOnInfos
        Dim MyTableLogOnInfo As New CrystalDecisions.Shared.TableLogOnInfo
        Dim MyConnectionInfo As New CrystalDecisions.Shared.ConnectionInfo
        Dim myReportDocument As New CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim MyURLTemp As String

        ' Monitor.rpt is chosen only on the first GET. On postbacks the stored name is kept, so
        ' after AgentReport_Click stores AgentIncidentCount.rpt, later postbacks such as page
        ' turns reload that report instead.
        If Not Page.IsPostBack Then
            Session.Remove("ReportFileName")
            Session.Add("ReportFileName", "Monitor.rpt")
        End If
        ' Removed on every request. In PrintReport_Click, Nothing compared with "None" acts as an
        ' empty string, so the test there passes. InStr on Nothing then returns 0, so no report
        ' parameters are set for exports from this page.
        Session.Remove("ReportParameters")

        ' Ensures a trailing backslash. For example, "D:\Reports" becomes "D:\Reports\" and
        ' "D:\Reports\" stays as it is, so the file name can be appended directly.
        If Right(Session("ReportsURL"), 1) <> "\" Then
            MyURLTemp = Session("ReportsURL") & "\"
        Else
            MyURLTemp = Session("ReportsURL")
        End If

        ' When the report is not in the configured folder, it is loaded from a folder under the
        ' application root named after Session("Version"). For example, a Version of "MSSQL" gives
        ' "<app root>\MSSQL\Monitor.rpt".
        If Not System.IO.File.Exists(MyURLTemp & Session("ReportFileName")) Then
            MyURLTemp = Server.MapPath(".") & "\" & Session("Version") & "\"
        End If

        myReportDocument.Load(MyURLTemp & Session("ReportFileName"))

        CrystalReportViewer1.Visible = True

        ' The report's tables are pointed at the server, database and login kept in the session,
        ' replacing whatever connection the .rpt file carries. Every table in the report gets the
        ' same ConnectionInfo.
        MyConnectionInfo.Password = Session("ReportDBLoginIDPassword")
        MyConnectionInfo.DatabaseName = Session("ReportDatabase")
        MyConnectionInfo.ServerName = Session("ReportServerName")
        MyConnectionInfo.UserID = Session("ReportDBLoginID")

        Dim myTables As CrystalDecisions.CrystalReports.Engine.Tables = myReportDocument.Database.Tables
        Dim myTable As CrystalDecisions.CrystalReports.Engine.Table
        ' ApplyLogOnInfo must run per table. Setting the LogOnInfo object alone does not change
        ' the table's connection.
        For Each myTable In myTables
            MyTableLogOnInfo = myTable.LogOnInfo
            MyTableLogOnInfo.ConnectionInfo = MyConnectionInfo
            myTable.ApplyLogOnInfo(MyTableLogOnInfo)
        Next

        ' The report is attached and refreshed on every request, postbacks included, because
        ' Page_Init clears the source each time.
        CrystalReportViewer1.ReportSource = myReportDocument
        CrystalReportViewer1.RefreshReport()

        ' ShowNextPage_Click and ShowPreviousPage_Click step this stored number. It restarts at 1
        ' only on a first GET.
        If Not Page.IsPostBack Then
            Session.Remove("ReportPage")
            Session.Add("ReportPage", 1)
        End If

        ' All three grids are rebound on every request. Each bind clears and rebuilds its columns
        ' in code, so column definitions never accumulate.
        BindData()

        BindData2()

        BindData3()

        ' Records when the grid results were loaded. DataGrid1_Click compares it with
        ' Application("IncidentDBTimestamp") to decide whether a clicked row may be out of date.
        If Not Page.IsPostBack Then
            Session.Remove("IncidentSearchResultsTimestamp")
            Session.Add("IncidentSearchResultsTimestamp", Now)
        End If

        Dim myBroadcast As Object
        Dim MyMessage As String
        Dim MyRecordset As ADODB.Recordset

        myBroadcast = CreateObject("EasyAccess.biz")

        Dim MyObject1 As Object

        ' Broadcast messages are read newest PostingDate first, with a row cap of 999. The
        ' returned object is used as an ADODB recordset.
        MyObject1 = myBroadcast.EAGet("Whiteboard", "*", "Status = 'Broadcast Message'", 999, "PostingDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        MyRecordset = MyObject1

        ' An empty result sets the placeholder text, and the loop below does not run.
        If MyRecordset.EOF = False Then
            MyRecordset.MoveFirst()
        Else
            MyMessage = "No current Broadcast Messages.............."
        End If

        Do While MyRecordset.EOF = False
            ' MyMessage starts as Nothing, and Len(Nothing) is 0, so the first row starts the
            ' text. Each later row is appended after a run of dots; for example, rows "A" and "B"
            ' give "A", then the dots, then "B". Prefixing "" turns a DBNull message into an empty
            ' string before HTML encoding.
            If Len(MyMessage) < 1 Then
                MyMessage = Server.HtmlEncode("" & MyRecordset.Fields("Message").Value)
            Else
                MyMessage = MyMessage & "..............." & Server.HtmlEncode("" & MyRecordset.Fields("Message").Value)
            End If
            MyRecordset.MoveNext()
        Loop

        MyRecordset.Close()

        myBroadcast = Nothing

        Dim ZZTemp As String

        ' The marquee is written straight to the response before the page renders, so it appears
        ' ahead of the form markup. It is placed absolutely at 40px left and 333px top. Hovering
        ' sets scrollAmount to 0 to stop it, and leaving sets it to 4.
        ZZTemp = "<html>" & _
                 "<MARQUEE onMouseover=""this.scrollAmount=0"" " & _
                 "onMouseout=""this.scrollAmount=4"" style=""" & _
                 "FONT-SIZE: 8pt; " & _
                 "Z-INDEX: 165; " & _
                 "TOP: 333px;  " & _
                 "LEFT: 40px; " & _
                 "WIDTH: 650px; " & _
                 "COLOR: darkblue; " & _
                 "FONT-FAMILY: Microsoft Sans Serif; " & _
                 "POSITION: absolute; " & _
                 "HEIGHT: 10px;"" " & _
                 "scrollAmount=""1"" " & _
                 "scrollDelay=""150"" " & _
                 "direction=""left"" " & _
                 "behavior=""scroll"" " & _
                 "loop=""1"" " & _
                 "height=""10"">" & _
                 "<b>" & MyMessage & "</b></MARQUEE>" & _
                 "</html>"

        Response.Write(ZZTemp)

        Dim bizObject As Object

        bizObject = CreateObject("EasyAccess.biz")

        ' The time is captured once, so both incident counts and both labels use the same day even
        ' if the request crosses midnight.
        Dim dtNow As Date = Now
        ' The window runs from midnight today up to, but not including, midnight tomorrow.
        ' AddDays(1) carries month and year rollovers, so a last-of-month day correctly ends at
        ' the first of the next month. Month and day are not zero-padded; a month of 3 is written
        ' as 3, not 03.
        MyObject1 = bizObject.EAGet("Incident", "IncidentID", "StartDate >= '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " 00:00:00' and StartDate < '" & Year(dtNow.AddDays(1)) & "-" & Month(dtNow.AddDays(1)) & "-" & Day(dtNow.AddDays(1)) & " 00:00:00' and IncidentID > 0", 99999, "IncidentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        MyRecordset = MyObject1

        ' RecordCount of the returned recordset gives the total, capped by the 99999 row limit
        ' passed in.
        TotalNewIncidents.Text = "Total new Incidents for " & Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " : " & MyRecordset.RecordCount

        MyRecordset.Close()

        bizObject = Nothing

        bizObject = CreateObject("EasyAccess.biz")

        ' Same one-day window as above, applied to ResolutionDate instead of StartDate.
        MyObject1 = bizObject.EAGet("Incident", "IncidentID", "ResolutionDate >= '" & _
                                          Year(dtNow) & "-" & _
                                          Month(dtNow) & "-" & _
                                          Day(dtNow) & " 00:00:00' and ResolutionDate < '" & _
                                          Year(dtNow.AddDays(1)) & "-" & _
                                          Month(dtNow.AddDays(1)) & "-" & _
                                          Day(dtNow.AddDays(1)) & " 00:00:00' and IncidentID > 0", 99999, "IncidentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        MyRecordset = MyObject1

        TotalClosedIncidents.Text = "Total Closed Incidents for " _
            & Year(dtNow) & "-" _
            & Month(dtNow) & "-" _
            & Day(dtNow) & " : " & MyRecordset.RecordCount

        MyRecordset.Close()

        bizObject = Nothing

' Error target for the Tracing="False" mode. Execution that jumps here simply ends the load.
GoHome:

    End Sub

    ''' <summary>
    ''' Releases the Crystal report engine resources of the ReportDocument attached to the viewer at
    ''' the end of every request. The TypeOf test skips the cleanup when no report is attached, for
    ''' example after Page_Init cleared it and Page_Load exited early.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        If TypeOf CrystalReportViewer1.ReportSource Is CrystalDecisions.CrystalReports.Engine.ReportDocument Then
            Dim myLoadedReport As CrystalDecisions.CrystalReports.Engine.ReportDocument = CType(CrystalReportViewer1.ReportSource, CrystalDecisions.CrystalReports.Engine.ReportDocument)
            myLoadedReport.Close()
            myLoadedReport.Dispose()
        End If
    End Sub

    Private Sub HelpDesk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Search.aspx")
    End Sub

    ''' <summary>
    ''' Returns the result of CheckAdminPermission for the current login ID. With Tracing "False",
    ''' On Error Resume Next lets a failed COM call fall through to the assignment, where MyAdminp
    ''' still holds its default False, so errors read as "not an admin".
    ''' </summary>
    Function IsAdmin() As Boolean
        Dim MyLogin As String
        Dim MyAdminp As Boolean

        If Session("Tracing") = "False" Then
            On Error Resume Next
        End If

        MyLogin = Session("LoginID")

        Dim myAdminCheck As Object

        myAdminCheck = CreateObject("EasyAccess.biz")

        MyAdminp = myAdminCheck.CheckAdminPermission(MyLogin, Session("LoginType"), Session("LoginID"), Session.SessionID)

        IsAdmin = MyAdminp

        myAdminCheck = Nothing

    End Function

    Private Sub Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ComponentSearch.aspx")
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then
            On Error GoTo GoHome
        End If

        Session.Abandon()
        Response.Redirect("Login.aspx")

GoHome:

    End Sub

    ''' <summary>
    ''' Returns False unless the agent or LDAP login row reports a status other than "Logged Out".
    ''' With Tracing "False", an error jumps to GoHome before the result is assigned, so the
    ''' function returns the default False. Page_Load then redirects to Login.aspx, except for
    ''' LDAP-Agent logins.
    ''' </summary>
    Function StillLoggedIn() As Boolean
        If Session("Tracing") = "False" Then
            On Error GoTo GoHome
        End If

        Dim MyLoginID As String

        ' Single quotes are doubled so the ID can sit inside the quoted filter literal. For
        ' example, O'Neil becomes O''Neil.
        MyLoginID = Replace(Session("LoginID"), "'", "''")

        Dim myLoginStatus As Object

        myLoginStatus = CreateObject("EasyAccess.biz")

        Dim myRecordset As ADODB.Recordset
        Dim myReturnValue As Boolean
        Dim MyObject1 As Object

        ' The Agents table is checked first, with a one-row cap. The LDAPLogin table is consulted
        ' only when no agent row matches.
        MyObject1 = myLoginStatus.EAGet("Agents", "Status", "AgentID ='" & MyLoginID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        myRecordset = MyObject1

        If myRecordset.EOF = True Then
            myReturnValue = False
            myRecordset.Close()

            myLoginStatus = Nothing
            myLoginStatus = CreateObject("EasyAccess.biz")

            MyObject1 = myLoginStatus.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & MyLoginID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            myRecordset = MyObject1

            ' For LDAP logins, a NULL status counts as logged in, because AndAlso stops at the
            ' IsDBNull test and the Else branch returns True. Only a missing row or the exact text
            ' "Logged Out" returns False.
            If myRecordset.EOF = True Then
                myReturnValue = False
            ElseIf Not IsDBNull(myRecordset.Fields("Status").Value) AndAlso myRecordset.Fields("Status").Value = "Logged Out" Then
                myReturnValue = False
            Else
                myReturnValue = True
            End If
        Else
            myRecordset.MoveFirst()

            ' For agent rows, a NULL status counts as logged out, unlike the LDAP branch above.
            If IsDBNull(myRecordset.Fields("Status").Value) Then
                myReturnValue = False
            ElseIf myRecordset.Fields("Status").Value = "Logged Out" Then
                myReturnValue = False
            Else
                myReturnValue = True
            End If
        End If

        myRecordset.Close()

        myLoginStatus = Nothing

        StillLoggedIn = myReturnValue

GoHome:

    End Function

    Private Sub Assets_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("AssetSearch.aspx")
    End Sub

    Private Sub Contacts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ContactSearch.aspx")
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("AgentLogins.aspx")
    End Sub

    Private Sub Change_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ChangeSearch.aspx")
    End Sub

    Private Sub IncidentConfiguration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Agents.aspx")
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("PredefinedApprovals.aspx")
    End Sub

    Private Sub ChangeProfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub ImageButton1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        Response.Redirect("Search.aspx")
    End Sub

    Private Sub Configuration_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        Response.Redirect("Whiteboard.aspx")
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        Response.Redirect("ChangePassword.aspx")
    End Sub

    Private Sub Whiteboard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Whiteboard.aspx")
    End Sub

    ''' <summary>
    ''' Sets the open-incident flag and clears the priority-1 flag before going to Search.aspx. The
    ''' two handlers here always leave these flags opposite to each other.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        If Session("Tracing") = "False" Then
            On Error GoTo GoHome
        End If
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "False")
        Response.Redirect("Search.aspx")
GoHome:

    End Sub

    ''' <summary>
    ''' Mirror of LinkButton2_Click: the priority-1 flag is set to "True" and the open-incident flag
    ''' to "False".
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        If Session("Tracing") = "False" Then
            On Error GoTo GoHome
        End If
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "False")
        Response.Redirect("Search.aspx")
GoHome:

    End Sub

    ''' <summary>
    ''' The "StartNewIncident" session flag travels with the redirect, so Incident.aspx receives it
    ''' on its next request.
    ''' </summary>
    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click

        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")

    End Sub

    Private Sub Tasks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("TaskSearch.aspx")
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("PurchaseOrderSearch.aspx")
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("TopologySearch.aspx")
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ContractSearch.aspx")
    End Sub

    Private Sub Surveys_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("SurveySearch.aspx")
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("TimeSearch.aspx")
    End Sub

    Private Sub LinkButton7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Notepad.aspx")
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        Response.Redirect(Session("ConsolePage"))
    End Sub

    ''' <summary>
    ''' Runs after Page_Load has already attached the report named in the session. This handler
    ''' replaces the viewer's source with AgentIncidentCount.rpt, and its session entry keeps that
    ''' report selected on later postbacks.
    ''' </summary>
    Private Sub AgentReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AgentReport.Click

        Dim myPFields As New CrystalDecisions.Shared.ParameterFields
        Dim MyParameterField1 As New CrystalDecisions.Shared.ParameterField
        Dim MyParameterField2 As New CrystalDecisions.Shared.ParameterField
        Dim MyDiscreteValue1 As New CrystalDecisions.Shared.ParameterDiscreteValue
        Dim MydiscreteValue2 As New CrystalDecisions.Shared.ParameterDiscreteValue
        Dim MyTableLogOnInfos As New CrystalDecisions.Shared.TableLogOnInfos
        Dim MyTableLogOnInfo As New CrystalDecisions.Shared.TableLogOnInfo
        Dim MyConnectionInfo As New CrystalDecisions.Shared.ConnectionInfo
        Dim myReportDocument As New CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim MyURLTemp As String

        If Right(Session("ReportsURL"), 1) <> "\" Then
            MyURLTemp = Session("ReportsURL") & "\"
        Else
            MyURLTemp = Session("ReportsURL")
        End If

        ' The agents' report (the one LargeMonitor shows by agent) is loaded into the viewer.
        Session.Remove("ReportFileName")
        Session.Add("ReportFileName", "AgentIncidentCount.rpt")
        ' Uses the same fallback as Page_Load: if the file is missing from the reports folder, it
        ' is loaded from the Version-named folder under the application root.
        If Not System.IO.File.Exists(MyURLTemp & Session("ReportFileName")) Then
            MyURLTemp = Server.MapPath(".") & "\" & Session("Version") & "\"
        End If
        myReportDocument.Load(MyURLTemp & Session("ReportFileName"))

        CrystalReportViewer1.Visible = True

        MyConnectionInfo.Password = Session("ReportDBLoginIDPassword")
        MyConnectionInfo.DatabaseName = Session("ReportDatabase")
        MyConnectionInfo.ServerName = Session("ReportServerName")
        MyConnectionInfo.UserID = Session("ReportDBLoginID")

        Dim myTables As CrystalDecisions.CrystalReports.Engine.Tables = myReportDocument.Database.Tables
        Dim myTable As CrystalDecisions.CrystalReports.Engine.Table
        For Each myTable In myTables
            MyTableLogOnInfo = myTable.LogOnInfo
            MyTableLogOnInfo.ConnectionInfo = MyConnectionInfo
            myTable.ApplyLogOnInfo(MyTableLogOnInfo)
        Next

        CrystalReportViewer1.ReportSource = myReportDocument
        ' An empty ParameterFields collection is passed, so no parameter values are supplied from
        ' here.
        CrystalReportViewer1.ParameterFieldInfo = myPFields
        CrystalReportViewer1.RefreshReport()


    End Sub

    Private Sub PrintReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintReport.Click
        Dim MyParameterField1 As New CrystalDecisions.Shared.ParameterField
        Dim MyDiscreteValue1 As New CrystalDecisions.Shared.ParameterDiscreteValue
        Dim MyParameterField2 As New CrystalDecisions.Shared.ParameterField
        Dim MyDiscreteValue2 As New CrystalDecisions.Shared.ParameterDiscreteValue
        Dim MyParameterField3 As New CrystalDecisions.Shared.ParameterField
        Dim MyDiscreteValue3 As New CrystalDecisions.Shared.ParameterDiscreteValue
        Dim MyParameterField4 As New CrystalDecisions.Shared.ParameterField
        Dim MyDiscreteValue4 As New CrystalDecisions.Shared.ParameterDiscreteValue
        Dim MyParameterField5 As New CrystalDecisions.Shared.ParameterField
        Dim MyDiscreteValue5 As New CrystalDecisions.Shared.ParameterDiscreteValue
        Dim MyReportDocument As New CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim MyConnectionInfo As New CrystalDecisions.Shared.ConnectionInfo
        Dim MyTable As CrystalDecisions.CrystalReports.Engine.Table
        Dim MyTableLogOnInfo As New CrystalDecisions.Shared.TableLogOnInfo
        Dim MyTables As CrystalDecisions.CrystalReports.Engine.Tables
        Dim MyTableLogOnInfos As New CrystalDecisions.Shared.TableLogOnInfos
        Dim MyParameterField6 As New CrystalDecisions.Shared.ParameterField
        Dim MyDiscreteValue6 As New CrystalDecisions.Shared.ParameterDiscreteValue
        Dim MyParameterField7 As New CrystalDecisions.Shared.ParameterField
        Dim MyDiscreteValue7 As New CrystalDecisions.Shared.ParameterDiscreteValue
        Dim FileName As String
        Dim myDiskOptions As CrystalDecisions.Shared.DiskFileDestinationOptions
        Dim MyExportOptions As CrystalDecisions.Shared.ExportOptions
        Dim myPFields As New CrystalDecisions.Shared.ParameterFields
        Dim MyParameterField8 As New CrystalDecisions.Shared.ParameterField
        Dim MyDiscreteValue8 As New CrystalDecisions.Shared.ParameterDiscreteValue
        Dim MyParameterField9 As New CrystalDecisions.Shared.ParameterField
        Dim MyDiscreteValue9 As New CrystalDecisions.Shared.ParameterDiscreteValue
        Dim MyParameterField10 As New CrystalDecisions.Shared.ParameterField
        Dim MyDiscreteValue10 As New CrystalDecisions.Shared.ParameterDiscreteValue

        ' Nothing to export until a report has been chosen. Page_Load stores Monitor.rpt on the
        ' first GET.
        If IsNothing(Session("ReportFileName")) Then
            Exit Sub
        End If

        ' In demo mode, a Word export is refused with a client-side VBScript message box, and no
        ' file is produced.
        If ExportToApplication.SelectedItem.Text = "Microsoft Word" And Session("Demo") = True Then
            Response.Write("<script language=""vbscript"">MsgBox(""Microsoft Word is not installed on this Web Server. Please view the report using Adobe Acrobat."")</script>")
            Exit Sub
        End If

        Dim MyURLTemp As String

        If Right(Session("ReportsURL"), 1) <> "\" Then
            MyURLTemp = Session("ReportsURL") & "\"
        Else
            MyURLTemp = Session("ReportsURL")
        End If
        If Not System.IO.File.Exists(MyURLTemp & Session("ReportFileName")) Then
            MyURLTemp = Server.MapPath(".") & "\" & Session("Version") & "\"
        End If

        MyReportDocument.Load(MyURLTemp & Session("ReportFileName"))

        ' Database logon is applied only when Version is "MSSQL". For other versions, the report
        ' keeps the connection stored in the .rpt file.
        If Session("Version") = "MSSQL" Then
            MyConnectionInfo.Password = Session("ReportDBLoginIDPassword")
            MyConnectionInfo.DatabaseName = Session("ReportDatabase")
            MyConnectionInfo.ServerName = Session("ReportServerName")
            MyConnectionInfo.UserID = Session("ReportDBLoginID")
            MyTables = MyReportDocument.Database.Tables
            For Each MyTable In MyTables
                MyTableLogOnInfo = MyTable.LogOnInfo
                MyTableLogOnInfo.ConnectionInfo = MyConnectionInfo
                MyTable.ApplyLogOnInfo(MyTableLogOnInfo)
            Next
        End If

        ' The temp file name gets a GUID in "N" format, which is 32 hex digits with no hyphens, so
        ' concurrent exports never write to the same file. For example,
        ' %Temp%\CrystalReportTempFile followed by the 32 digits and .pdf.
        If ExportToApplication.SelectedItem.Text = "Adobe Acrobat (v5+)" Then
            FileName = Environ("Temp") & "\" & "CrystalReportTempFile" & Guid.NewGuid().ToString("N") & ".pdf"
        End If

        If ExportToApplication.SelectedItem.Text = "Microsoft Word" Then
            FileName = Environ("Temp") & "\" & "CrystalReportTempFile" & Guid.NewGuid().ToString("N") & ".doc"
        End If

        myDiskOptions = New CrystalDecisions.Shared.DiskFileDestinationOptions()
        myDiskOptions.DiskFileName = FileName
        MyExportOptions = MyReportDocument.ExportOptions
        ' The export goes to the disk file named above, and the format follows the same list
        ' selection used for the file extension.
        With MyExportOptions
            .DestinationOptions = myDiskOptions
            .ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
            If ExportToApplication.SelectedItem.Text = "Adobe Acrobat (v5+)" Then
                .ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat
            End If
            If ExportToApplication.SelectedItem.Text = "Microsoft Word" Then
                .ExportFormatType = CrystalDecisions.Shared.ExportFormatType.WordForWindows
            End If
        End With

        ' Each parameter name is searched for as a substring of the stored list. A list such as
        ' "ReportStartDate,ReportAgentID" sets only those two values, each taken from the session
        ' key of the same name.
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

        ' The report is exported and released before streaming, so the file on disk is complete
        ' and no longer held by the report engine when it is sent and deleted.
        MyReportDocument.Export()
        MyReportDocument.Close()
        MyReportDocument.Dispose()

        ' Clearing content and headers drops the page markup and any earlier Response.Write
        ' output, so the response body is only the exported file.
        Response.ClearContent()
        Response.ClearHeaders()

        If ExportToApplication.SelectedItem.Text = "Adobe Acrobat (v5+)" Then
            Response.ContentType = "application/pdf"
        End If

        If ExportToApplication.SelectedItem.Text = "Microsoft Word" Then
            Response.ContentType = "application/msword"
        End If

        ' The file is sent, and the response is flushed and closed before the delete, so the
        ' browser has the whole file before the temp copy is removed.
        Response.WriteFile(FileName)
        Response.Flush()
        Response.Close() ' The user receives the response and can now choose to save the file
        System.IO.File.Delete(FileName)

    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    ''' <summary>
    ''' Steps the stored page number up by one; for example, 1 becomes 2, page 2 is shown and
    ''' Previous is enabled. If no number is stored, page 1 is shown and the key is created.
    ''' </summary>
    Private Sub ShowNextPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowNextPage.Click
        If Session("Tracing") = "False" Then
            On Error GoTo GoHome
        End If
        Dim CurrentPage As Integer

        If Not IsNothing(Session("ReportPage")) Then
            CurrentPage = Session("ReportPage")
            CurrentPage = CurrentPage + 1
            Session.Remove("ReportPage")
            Session.Add("ReportPage", CurrentPage)
        Else
            CurrentPage = 1
            Session.Add("ReportPage", CurrentPage)
        End If

        CrystalReportViewer1.ShowNthPage(CurrentPage)
        PageLabel.Text = "Page " & CurrentPage

        If CurrentPage > 1 Then
            ShowPreviousPage.Enabled = True
        End If

GoHome:

    End Sub

    ''' <summary>
    ''' Steps the stored page number down by one; for example, 2 becomes 1, the label reads "Page 1"
    ''' and Previous is disabled. The stored value is not clamped: from 1 it becomes 0, while the
    ''' label still shows "Page 1".
    ''' </summary>
    Private Sub ShowPreviousPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowPreviousPage.Click
        If Session("Tracing") = "False" Then
            On Error GoTo GoHome
        End If

        Dim CurrentPage As Integer

        If Not IsNothing(Session("ReportPage")) Then
            CurrentPage = Session("ReportPage")
            CurrentPage = CurrentPage - 1
            Session.Remove("ReportPage")
            Session.Add("ReportPage", CurrentPage)
        Else
            CurrentPage = 1
            Session.Add("ReportPage", CurrentPage)
        End If

        CrystalReportViewer1.ShowNthPage(CurrentPage)

        If CurrentPage > 1 Then
            PageLabel.Text = "Page " & CurrentPage
        Else
            PageLabel.Text = "Page 1"
            ShowPreviousPage.Enabled = False
        End If

GoHome:

    End Sub

    ''' <summary>
    ''' Changing pages clears the highlighted agent row, since the row index stored in that key
    ''' refers to the previous page.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("HighlightedAgentLoginID")
        BindData()
    End Sub

    ''' <summary>
    ''' Serves the command names of all three grids. AgentID_Click comes from the column built in
    ''' BindData, IncidentID_Click from BindData2, and OpenIncidentID_Click from BindData3. Each
    ''' branch reads the row key from the DataKeys of the grid that owns that command.
    ''' </summary>
    Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        Dim MyDBTimestamp As Date = Application("IncidentDBTimestamp")

        If e.CommandName = "AgentID_Click" Then
            ' The row index is stored as the highlight and the key as the selected agent. The
            ' agent ID also goes in the query string to AgentLogins.aspx.
            Dim MyLoginID As String = DataGrid1.DataKeys(e.Item.ItemIndex)

            Session.Remove("HighlightedAgentLoginID")
            Session.Add("HighlightedAgentLoginID", e.Item.ItemIndex)

            Session.Remove("SelectedAgentID")
            Session.Add("SelectedAgentID", MyLoginID)

            Response.Redirect("AgentLogins.aspx?AgentID=" & MyLoginID)
            Exit Sub
        End If

        If e.CommandName = "IncidentID_Click" Then
            ' DateDiff in seconds from the database timestamp to the results timestamp is negative
            ' when the database changed after the results were loaded. For example, results loaded
            ' at 10:00:00 and a change at 10:00:05 give -5, which counts as stale. The session
            ' that made the change is exempt and proceeds.
            If DateDiff(DateInterval.Second, CDate(MyDBTimestamp), CDate(Session("IncidentSearchResultsTimestamp"))) < 0 Then
                If Not CurrentSession.Equals(Application("IncidentSubmitterSessionID")) Then
                    ' On a stale click, BindData runs and the results timestamp is renewed, so the
                    ' next click by the user passes this check.
                    BindData()

                    Session.Remove("IncidentSearchResultsTimestamp")
                    Session.Add("IncidentSearchResultsTimestamp", Now)
                    NumFoundLabel.Text = "Sorry, the Search Results were out of date and have been refreshed. Please re-select your entry."
                    Exit Sub
                Else
                End If
            End If
            ' The chosen incident ID is passed on through the session under
            ' "RecordLockIncidentIDTryAndGetLock" before the redirect to Incident.aspx.
            Dim MyIncidentID As String = Datagrid2.DataKeys(e.Item.ItemIndex)

            Session.Remove("RecordLockIncidentIDTryAndGetLock")
            Session.Add("RecordLockIncidentIDTryAndGetLock", MyIncidentID)

            ' Worklog highlights, the lock state and both Search redirect flags are dropped, so
            ' nothing from an earlier incident or search carries over into the incident being
            ' opened.
            Session.Remove("IncidentLocked")
            Session.Remove("HighlightedWorklogEntry")
            Session.Remove("HighlightedWorklogDate")
            Session.Remove("HighlightedWorklogDuration")
            Session.Remove("HighlightedWorklog")
            Session.Remove("RecordLockWorklogID")
            Session.Remove("Priority1Redirect")
            Session.Remove("OpenIncidentRedirect")

            ClearDirtyData()

            Response.Redirect("Incident.aspx")
        End If

        If e.CommandName = "OpenIncidentID_Click" Then
            ' Same staleness test as the IncidentID branch. Here the notice is a client-side
            ' VBScript message box instead of the NumFoundLabel text.
            If DateDiff(DateInterval.Second, CDate(MyDBTimestamp), CDate(Session("IncidentSearchResultsTimestamp"))) < 0 Then
                If Not CurrentSession.Equals(Application("IncidentSubmitterSessionID")) Then
                    BindData()

                    Session.Remove("IncidentSearchResultsTimestamp")
                    Session.Add("IncidentSearchResultsTimestamp", Now)
                    Response.Write("<script language=""vbscript"">MsgBox(""We are sorry, the Search results are out of date as someone else has updated the database since you did a Search. The Search results have been refreshed. Please re-select your entry."")</script>")
                    Exit Sub
                Else
                End If
            End If
            ' The key comes from Datagrid3, the grid of unassigned open incidents whose button
            ' column uses this command name.
            Dim MyIncidentID As String = Datagrid3.DataKeys(e.Item.ItemIndex)

            Session.Remove("RecordLockIncidentIDTryAndGetLock")
            Session.Add("RecordLockIncidentIDTryAndGetLock", MyIncidentID)

            Session.Remove("IncidentLocked")
            Session.Remove("HighlightedWorklogEntry")
            Session.Remove("HighlightedWorklogDate")
            Session.Remove("HighlightedWorklogDuration")
            Session.Remove("HighlightedWorklog")
            Session.Remove("RecordLockWorklogID")
            Session.Remove("Priority1Redirect")
            Session.Remove("OpenIncidentRedirect")

            ClearDirtyData()

            Response.Redirect("Incident.aspx")
        End If
    End Sub

    ''' <summary>
    ''' Fills DataGrid1 with every agent whose status is "Logged In", sorted by AgentID, and sets
    ''' NumFoundLabel. With Tracing "False", an error jumps to GoHome and leaves the grid as it was.
    ''' </summary>
    Sub BindData()
        If Session("Tracing") = "False" Then
            On Error GoTo GoHome
        End If
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx")
        End If

        Dim myRecordset As New ADODB.Recordset()
        Dim myTotalCount As Object

        Dim myMemberSearch As Object
        myMemberSearch = CreateObject("EasyAccess.biz")
        Dim MyObject As Object
        ' The row cap of 99999 also limits RecordCount, which is used below as the number of
        ' agents logged in.
        MyObject = myMemberSearch.EAGet("Agents", "AgentID, Status, SessionTime", "Status = 'Logged In'", 99999, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        myRecordset = MyObject

        myTotalCount = myRecordset.RecordCount

        Dim adoAdapter1 As OleDbDataAdapter
        Dim adoDS As DataSet
        Dim startRecord As Integer
        Dim endRecord As Integer

        adoAdapter1 = New OleDbDataAdapter
        adoDS = New DataSet

        ' This OleDbDataAdapter.Fill overload copies an ADO Recordset into a table named "Results"
        ' in the DataSet, which then becomes Tables(0) for binding.
        adoAdapter1.Fill(adoDS, myRecordset, "Results")
        ' Columns are built in code, so they are cleared first. Otherwise every rebind on a
        ' postback would add another AgentID column.
        DataGrid1.Columns.Clear()
        Dim buttonColumn As ButtonColumn = New ButtonColumn
        buttonColumn.HeaderText = "AgentID"
        buttonColumn.DataTextField = "AgentID"
        buttonColumn.CommandName = "AgentID_Click"
        buttonColumn.ItemStyle.ForeColor = Color.Blue
        DataGrid1.Columns.Add(buttonColumn)

        DataGrid1.DataSource = adoDS.Tables(0)
        DataGrid1.DataBind()

        ' With no agents logged in, the grid and page label are hidden and the count text is
        ' blanked.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            NumFoundLabel.Text = ""
            NumFoundLabel.ForeColor = Color.White
        Else
            DataGrid1.Visible = True
            ' Assumes 20 rows per page. Page index 0 gives records 1 onward, and index 2 gives 41
            ' onward. endRecord adds the rows actually shown, so a last page of 7 rows at index 2
            ' ends at 47.
            startRecord = (DataGrid1.CurrentPageIndex + 1) * 20 - 19
            endRecord = startRecord + DataGrid1.Items.Count - 1

            ' The label shows the total across all pages from RecordCount, not the rows on the
            ' current page.
            NumFoundLabel.Text = myTotalCount & " Agents logged in."
            NumFoundLabel.ForeColor = Color.White
        End If

        adoAdapter1.Dispose()

        myMemberSearch = Nothing

GoHome:

    End Sub

    Private Sub datagrid2_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles Datagrid2.PageIndexChanged
        Datagrid2.CurrentPageIndex = e.NewPageIndex
        Session.Remove("HighlightedAgentLoginID")
        BindData2()
    End Sub

    ''' <summary>
    ''' Only the AgentID_Click command is acted on. Any other command name passes through with no
    ''' effect.
    ''' </summary>
    Sub datagrid2_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        If e.CommandName = "AgentID_Click" Then
            Dim MyLoginID As String = Datagrid2.DataKeys(e.Item.ItemIndex)

            Session.Remove("HighlightedAgentLoginID")
            Session.Add("HighlightedAgentLoginID", e.Item.ItemIndex)

            Session.Remove("SelectedAgentID")
            Session.Add("SelectedAgentID", MyLoginID)

            Response.Redirect("AgentLogins.aspx?AgentID=" & MyLoginID)
            Exit Sub

        End If

    End Sub

    ''' <summary>
    ''' Fills Datagrid2 with open incidents that have no worklog entry dated after today's date, and
    ''' sets Label2 with a singular or plural count.
    ''' </summary>
    Sub BindData2()
        If Session("Tracing") = "False" Then
            On Error GoTo GoHome
        End If
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx")
        End If

        Dim myRecordset As New ADODB.Recordset()
        Dim myTotalCount As Object

        Dim myMemberSearch As Object
        myMemberSearch = CreateObject("EasyAccess.biz")
        Dim MyObject As Object
        Dim dtNow As Date = Now
        ' The subquery compares WorklogDate with today's date written as year-month-day with no
        ' time part, using the same unpadded format as the daily counts in Page_Load. An incident
        ' with any such worklog row is excluded.
        MyObject = myMemberSearch.EAGet("Incident", "*", "IncidentID > 0 and Status = 'Open' and Not IncidentID in (Select IncidentID from Incidentworklog where WorklogDate > '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & "')", 99999, "IncidentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        myRecordset = MyObject

        myTotalCount = myRecordset.RecordCount

        Dim adoAdapter2 As OleDbDataAdapter
        Dim adoDS2 As DataSet

        adoAdapter2 = New OleDbDataAdapter
        adoDS2 = New DataSet

        adoAdapter2.Fill(adoDS2, myRecordset, "Results")
        ' Cleared before the four columns are re-added: an IncidentID button column raising
        ' IncidentID_Click, then Priority, ContactID and Summary.
        Datagrid2.Columns.Clear()

        Dim buttonColumn As ButtonColumn = New ButtonColumn
        buttonColumn.HeaderText = "IncidentID"
        buttonColumn.DataTextField = "IncidentID"
        buttonColumn.CommandName = "IncidentID_Click"
        buttonColumn.ItemStyle.ForeColor = Color.Blue
        Datagrid2.Columns.Add(buttonColumn)

        Dim boundColumn As BoundColumn = New BoundColumn
        boundColumn.HeaderText = "Priority"
        boundColumn.DataField = "Priority"
        Datagrid2.Columns.Add(boundColumn)

        Dim boundColumn1 As BoundColumn = New BoundColumn
        boundColumn1.HeaderText = "ContactID"
        boundColumn1.DataField = "ContactID"
        Datagrid2.Columns.Add(boundColumn1)

        Dim boundColumn2 As BoundColumn = New BoundColumn
        boundColumn2.HeaderText = "Summary"
        boundColumn2.DataField = "Summary"
        Datagrid2.Columns.Add(boundColumn2)

        Datagrid2.DataSource = adoDS2.Tables(0)
        Datagrid2.DataBind()

        ' When nothing is found, the grid is hidden and Label2 keeps whatever text it already had.
        If Datagrid2.Items.Count = 0 Then
            Datagrid2.Visible = False
        Else
            ' One row gives "1 Open Incident NOT updated today". Any other count uses the plural
            ' "Incidents".
            If myTotalCount = 1 Then
                Label2.Text = myTotalCount & " Open Incident NOT updated today"
                Label2.ForeColor = Color.White
            Else
                Label2.Text = myTotalCount & " Open Incidents NOT updated today"
                Label2.ForeColor = Color.White
            End If
            Datagrid2.Visible = True
        End If

        adoAdapter2.Dispose()

        myMemberSearch = Nothing

GoHome:

    End Sub

    ''' <summary>
    ''' Drops the incident form values held in the session, so an incident opened from this page
    ''' starts without data left from an earlier one. Session.Remove on a missing key does nothing,
    ''' so the repeated IncidentSummary removal is harmless.
    ''' </summary>
    Sub ClearDirtyData()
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
        Session.Remove("IncidentAsset")
        Session.Remove("IncidentVendorContact")
        Session.Remove("IncidentVendorID")
        Session.Remove("IncidentVendorPhone")
        Session.Remove("IncidentVendorEMail")
        Session.Remove("IncidentWorklogEntry")
        Session.Remove("IncidentWorklogDuration")
        Session.Remove("IncidentWorklogDate")
    End Sub

    Private Sub datagrid3_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles Datagrid3.PageIndexChanged
        Datagrid3.CurrentPageIndex = e.NewPageIndex
        Session.Remove("HighlightedAgentLoginID")
        BindData3()
    End Sub

    ''' <summary>
    ''' As with datagrid2_Click, only AgentID_Click is acted on, reading the key from Datagrid3.
    ''' </summary>
    Sub datagrid3_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        If e.CommandName = "AgentID_Click" Then
            Dim MyLoginID As String = Datagrid3.DataKeys(e.Item.ItemIndex)

            Session.Remove("HighlightedAgentLoginID")
            Session.Add("HighlightedAgentLoginID", e.Item.ItemIndex)

            Session.Remove("SelectedAgentID")
            Session.Add("SelectedAgentID", MyLoginID)

            Response.Redirect("AgentLogins.aspx?AgentID=" & MyLoginID)
            Exit Sub

        End If
    End Sub

    ''' <summary>
    ''' Fills Datagrid3 with open incidents whose AssignedTo equals the empty string, and sets
    ''' Label4. In SQL, a row whose AssignedTo is NULL does not match = '', so such rows are not
    ''' listed.
    ''' </summary>
    Sub BindData3()
        If Session("Tracing") = "False" Then
            On Error GoTo GoHome
        End If
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx")
        End If

        Dim myRecordset As New ADODB.Recordset()
        Dim myTotalCount As Object

        Dim myMemberSearch As Object
        myMemberSearch = CreateObject("EasyAccess.biz")
        Dim MyObject As Object
        MyObject = myMemberSearch.EAGet("Incident", "*", "IncidentID > 0 and Status = 'Open' and AssignedTo = ''", 99999, "IncidentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        myRecordset = MyObject

        myTotalCount = myRecordset.RecordCount

        Dim adoAdapter3 As OleDbDataAdapter
        Dim adoDS3 As DataSet

        adoAdapter3 = New OleDbDataAdapter
        adoDS3 = New DataSet

        adoAdapter3.Fill(adoDS3, myRecordset, "Results")
        ' Cleared before rebuilding. The button column raises OpenIncidentID_Click, which
        ' DataGrid1_Click handles by reading keys from this grid.
        Datagrid3.Columns.Clear()

        Dim buttonColumn As ButtonColumn = New ButtonColumn
        buttonColumn.HeaderText = "IncidentID"
        buttonColumn.DataTextField = "IncidentID"
        buttonColumn.CommandName = "OpenIncidentID_Click"
        buttonColumn.ItemStyle.ForeColor = Color.Blue
        Datagrid3.Columns.Add(buttonColumn)

        Dim boundColumn As BoundColumn = New BoundColumn
        boundColumn.HeaderText = "Priority"
        boundColumn.DataField = "Priority"
        Datagrid3.Columns.Add(boundColumn)

        Dim boundColumn1 As BoundColumn = New BoundColumn
        boundColumn1.HeaderText = "ContactID"
        boundColumn1.DataField = "ContactID"
        Datagrid3.Columns.Add(boundColumn1)

        Dim boundColumn2 As BoundColumn = New BoundColumn
        boundColumn2.HeaderText = "Summary"
        boundColumn2.DataField = "Summary"
        Datagrid3.Columns.Add(boundColumn2)

        Datagrid3.DataSource = adoDS3.Tables(0)
        Datagrid3.DataBind()

        ' Unlike BindData2, an empty result also rewrites the label, here to say that all
        ' incidents are assigned.
        If Datagrid3.Items.Count = 0 Then
            Datagrid3.Visible = False
            Label4.Text = "All Incidents are Assigned to Agents"
        Else
            ' One row gives the singular "Open Incident"; any other count gives "Open Incidents".
            If myTotalCount = 1 Then
                Label4.Text = myTotalCount & " Open Incident NOT Assigned to an Agent"
                Label4.ForeColor = Color.White
            Else
                Label4.Text = myTotalCount & " Open Incidents NOT Assigned to an Agent"
                Label4.ForeColor = Color.White
            End If
            Datagrid3.Visible = True
        End If

        adoAdapter3.Dispose()

        myMemberSearch = Nothing

GoHome:

    End Sub

    Private Sub Linkbutton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton3.Click
        Response.Redirect("IncidentConsole.aspx")
    End Sub

End Class
