' Runs the survey console page. On each load it checks the login type and session, writes a
' scrolling news marquee built from whiteboard messages, and follows any pending one-shot
' redirect. When the low-score flag is set in session, it fills the grid with active survey
' responses scoring under 50 percent. Most buttons and links only redirect, some after setting a
' session flag. Grid paging keeps its page index in session, and both Page_Load and BindData
' reapply it. Data and permission calls go through a late-bound COM business object that always
' receives the login type, login ID and session ID.
Option Explicit On

Imports Biz.Common
Imports System.ComponentModel
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.Page
Imports System.Web.UI.WebControls
Imports System.Drawing
Imports System.Data.OleDb
Imports Biz.Utilities
Imports ADODB

Public Class SurveyConsole
    Inherits System.Web.UI.Page

    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents HelpDesk As System.Web.UI.WebControls.Button
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents Label6 As System.Web.UI.WebControls.Label
    Protected WithEvents StartNewIncident As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton2 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton1 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Label9 As System.Web.UI.WebControls.Label
    Protected WithEvents QuickTicket As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ManagementConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Linkbutton6 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Problems As System.Web.UI.WebControls.Button
    Protected WithEvents KnownErrors As System.Web.UI.WebControls.Button
    Protected WithEvents Panel21 As System.Web.UI.WebControls.Panel
    Protected WithEvents ImageButton4 As System.Web.UI.WebControls.ImageButton
    Protected WithEvents ImageButton1 As System.Web.UI.WebControls.ImageButton
    Protected WithEvents ImageButton2 As System.Web.UI.WebControls.ImageButton
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents NumFoundLabel As System.Web.UI.WebControls.Label
    Protected WithEvents PageLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    Protected WithEvents SurveyImageButton As System.Web.UI.WebControls.ImageButton
    Protected WithEvents Survey As System.Web.UI.WebControls.Button
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton

    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Only calls the empty designer InitializeComponent during Init.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The order of steps matters: contacts are sent away before anything is written, the marquee
    ''' goes out before the session checks, and redirects end the request before the grid, tooltips
    ''' or translation run.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim TextMessage As String
        Dim Marquee As String
        Dim URL As String
        Dim LastLoginDateString As String
        Dim ea As Object
        Dim v432Recordset As Recordset

        ' The local error handler is switched on only when Tracing is "False". Otherwise errors
        ' propagate to ASP.NET unhandled.
        If Session("Tracing") = "False" Then On Error GoTo Error_Handler

        ' Contact and LDAP contact logins go to their own console page. Response.Redirect ends the
        ' request by throwing ThreadAbortException, which is why the handler below skips that
        ' exception.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ErrorMessage.Text = ""

        ' Applies the user's locale to the session so dates and numbers format for it. A stored
        ' LCID of 0 leaves the default locale in place.
        If Not IsNothing(Session("LCID")) Then
            If Session("LCID") <> 0 Then
                Session.LCID = CInt(Session("LCID"))
            End If
        End If

        If IsNothing(Session("CurrentGroupNumber")) = True Then
            Session.Add("CurrentGroupNumber", 0)
        End If


        ' Builds a date string without zero padding for the query below. For example, 9:07 on day
        ' 5 of month 3 yields the year followed by "-3-5 9:7".
        LastLoginDateString = Year(Session("LastLoginTime")) & "-" & Month(Session("LastLoginTime")) & "-" & Day(Session("LastLoginTime")) & " " & Hour(Session("LastLoginTime")) & ":" & Minute(Session("LastLoginTime"))

        ea = CreateObject("EasyAccess.biz")
        ' Fetches up to 999 whiteboard rows, newest first. These are broadcast messages plus
        ' messages addressed to this login ID that were posted after the last login. Single quotes
        ' in the ID are doubled so the ID stays inside the SQL literal.
        v432Recordset = ea.EAGet("WhiteBoard", "*", "Status = 'Broadcast Message' Or (Status = '" & Replace(Session("LoginID"), "'", "''") & "' And PostingDate >'" & LastLoginDateString & "')", 999, "PostingDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' With no rows the message becomes a single space and the loop below does not run.
        If Not v432Recordset.EOF Then
            v432Recordset.MoveFirst()
        Else
            TextMessage = " "
        End If

        Do While Not v432Recordset.EOF
            ' The first non-empty message is taken as is and later ones are joined with a dotted
            ' separator. Messages A, B and C give "A...............B...............C". An empty
            ' first message makes the next one count as the first.
            If Len(TextMessage) < 1 Then
                TextMessage = "" & v432Recordset.Fields("Message").Value
            Else
                TextMessage = TextMessage & "..............." & v432Recordset.Fields("Message").Value
            End If
            v432Recordset.MoveNext()
        Loop

        v432Recordset.Close()

        ea = Nothing

        ' The text is HTML-encoded before it is embedded. Written straight to the response, the
        ' marquee precedes the page markup and relies on absolute positioning for its place on
        ' screen.
        Marquee = "<html><MARQUEE onMouseover=""this.scrollAmount=0"" onMouseout=""this.scrollAmount=4"" style=""FONT-SIZE: 8pt; Z-INDEX: 165; TOP: 303px;  LEFT: 40px; WIDTH: 720px; COLOR: darkblue; FONT-FAMILY: Microsoft Sans Serif; POSITION: absolute; HEIGHT: 10px;"" scrollAmount=""1"" scrollDelay=""150"" direction=""left"" behavior=""scroll"" loop=""1"" height=""10""><b>" & HttpUtility.HtmlEncode(TextMessage) & "</b></MARQUEE></html>"

        Response.Write(Marquee)

        ' A missing LoggedIn value means the session has expired, so the user goes back to login
        ' with the timeout flag.
        If IsNothing(Session("LoggedIn")) Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' GoToPage is a one-shot target: it is removed before redirecting so it fires only once.
        If Not IsNothing(Session("GoToPage")) Then
            URL = Session("GoToPage")
            Session.Remove("GoToPage")
            Response.Redirect(URL)
        Else
            Session.Remove("GoToPage")
        End If

        ' On a first visit the referring URL is remembered as LastPage. Postbacks keep the earlier
        ' value.
        If Not Page.IsPostBack And Not IsNothing(Request.UrlReferrer) Then
            Session.Remove("LastPage")
            Session.Add("LastPage", Request.UrlReferrer.ToString())
        End If

        Session.Remove("InitialLoad")
        Session.Add("InitialLoad", "False")

        If Not Page.IsPostBack Then
            Session.Remove("ConsoleSearchCriteria")
            Session.Add("ConsoleSearchCriteria", "Incidents")
        End If


        If Not IsNothing(Session("GoToPage")) Then
            URL = Session("GoToPage")
            Session.Remove("GoToPage")
            Response.Redirect(URL)
        Else
            Session.Remove("GoToPage")
        End If

        ' The grid binds only once the low-score flag is in session. Nothing here removes the
        ' flag, so later loads keep showing the list.
        If Session("SurveyConsoleLowScore") = True Then
            BindData()
        End If

        ' This runs after any bind above. BindData uses the index already on the grid when it
        ' binds and reapplies the stored index at its end.
        If Not IsNothing(Session("SurveyConsoleDatagridPage")) Then
            DataGrid1.CurrentPageIndex = CInt(Session("SurveyConsoleDatagridPage"))
        End If

        If Not Page.IsPostBack Then
            LoadToolTips()
        End If

        ' Translation runs only on the first non-English load. The translated control texts then
        ' persist through view state on postbacks.
        If Session("Language") <> "English" And Not Page.IsPostBack Then
            Translate()
        End If

        Exit Sub

Error_Handler:
        ' ThreadAbortException from a redirect is ignored. Any other error redirects only when the
        ' session has been lost and is otherwise swallowed.
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            If IsNothing(Session("LoggedIn")) Then Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

    End Sub

    ''' <summary>
    ''' Each text is looked up in application state under the language name, a space and the English
    ''' text, for example "French Help". A missing key leaves the control with empty text.
    ''' </summary>
    Private Sub Translate()
        Label9.Text = Application.Item(Session("Language") & " Late Breaking News...")
        ManagementConsole.Text = Application.Item(Session("Language") & " Main Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        Logout.Text = Application.Item(Session("Language") & " Logout")
        Survey.Text = Application.Item(Session("Language") & " Submit a Survey")
        HelpDesk.Text = Application.Item(Session("Language") & " Customize the Survey")
        Problems.Text = Application.Item(Session("Language") & " Manage Survey Responses")
        KnownErrors.Text = Application.Item(Session("Language") & " Current Low-Score Surveys")
        Label1.Text = Application.Item(Session("Language") & " Survey Console")
    End Sub

    ''' <summary>
    ''' Tooltips are set only for English. Other languages get none here.
    ''' </summary>
    Private Sub LoadToolTips()
        If Session("Language") = "English" Then
            HelpDesk.ToolTip = "Click here to modify the Survey"
            ImageButton2.ToolTip = "Click here to modify the Survey"
            Problems.ToolTip = "Click here to see how your Survey is performing"
            ImageButton1.ToolTip = "Click here to see how your Survey is performing"
            KnownErrors.ToolTip = "Click here to view all Active Surveys with a Low Score"
            ImageButton4.ToolTip = "Click here to view all Active Surveys with a Low Score"
        End If
    End Sub

    Private Sub HelpDesk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpDesk.Click
        Response.Redirect("SurveyTemplate.aspx")
    End Sub

    ''' <summary>
    ''' Checks admin rights for the current login ID. When tracing is off, any error returns False,
    ''' the Boolean default.
    ''' </summary>
    Public Function IsAdmin() As Boolean
        If Session("Tracing") = "False" Then On Error GoTo Error_Handler

        Dim lcAgentID As String


        lcAgentID = CStr(Session("LoginID"))

        Dim ea As Object
        ea = CreateObject("EasyAccess.biz")
        IsAdmin = ea.CheckAdminPermission(lcAgentID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        ea = Nothing

        Exit Function

Error_Handler:

        Exit Function

    End Function

    ''' <summary>
    ''' Abandons the session before redirecting so the login page starts a fresh session.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then On Error GoTo Error_Handler

        Session.Abandon()
        Response.Redirect("Login.aspx")

Error_Handler:

        Exit Sub

    End Sub

    Private Sub ChangeProfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        Response.Redirect("ChangePassword.aspx")
    End Sub

    ''' <summary>
    ''' Sets OpenIncidentRedirect to True in session, then redirects to the search page.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Response.Redirect("Search.aspx")
    End Sub

    ''' <summary>
    ''' Same pattern as LinkButton2, with the Priority1Redirect flag.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Response.Redirect("Search.aspx")
    End Sub

    ''' <summary>
    ''' Flags a new incident in session before opening the incident page.
    ''' </summary>
    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")

    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub


    Private Sub ManagementConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManagementConsole.Click
        Response.Redirect(Session("ConsolePage"))
    End Sub


    ''' <summary>
    ''' Stores the new page index in session so later loads and binds restore it. It also clears
    ''' HighlightedSLAConsoleID.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged

        '// Set CurrentPageIndex to the page the user clicked.
        DataGrid1.CurrentPageIndex = e.NewPageIndex

        '// Rebind the data to the grid.
        Session.Remove("HighlightedSLAConsoleID")
        Session.Remove("SurveyConsoleDatagridPage")
        Session.Add("SurveyConsoleDatagridPage", DataGrid1.CurrentPageIndex)
        BindData()

    End Sub

    ''' <summary>
    ''' Row commands named SurveyResponseID_Click come from the button column that BindData builds.
    ''' </summary>
    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

        Dim SurveyResponseID As String

        If e.CommandName = "SurveyResponseID_Click" Then

            ' DataKeys is indexed by row position on the current page. It holds SurveyResponseID
            ' values because BindData sets DataKeyField.
            SurveyResponseID = CStr(DataGrid1.DataKeys(e.Item.ItemIndex))


            'Open the Survey Response form
            Session.Remove("RecordLockSurveyResponseID")
            ' The chosen ID is passed to the response form through session.
            Session.Add("RecordLockSurveyResponseID", SurveyResponseID)
            Response.Redirect("SurveyResponse.aspx")

        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the low-score grid from scratch on every call. Any error with tracing off exits
    ''' silently and leaves the grid as it was.
    ''' </summary>
    Public Sub BindData()
        If Session("Tracing") = "False" Then On Error GoTo Error_Handler

        Dim bcResponseScore As BoundColumn
        Dim bcPercentage As BoundColumn
        Dim bcSurveyDate As BoundColumn
        Dim bcSubmitter As BoundColumn
        Dim bcTest As BoundColumn
        Dim Recordset1 As Recordset
        Dim IncidentList As Object
        Dim bcContact As ButtonColumn

        Dim RS As System.Data.OleDb.OleDbDataAdapter
        Dim DS As DataSet

        Recordset1 = New ADODB.Recordset()

        Dim ea As Object
        ea = CreateObject("EasyAccess.biz")
        ' Gets up to 99999 active responses under 50 percent, highest SurveyResponseID first.
        Recordset1 = ea.EAGet("SurveyResponse", "*", "ResponsePercentage < 50 and SurveyStatus = 'Active'", 99999, "SurveyResponseID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' The full record count is kept for the "of N" part of the label. Items.Count later gives
        ' only the current page's rows.
        IncidentList = Recordset1.RecordCount

        RS = New OleDb.OleDbDataAdapter()
        DS = New DataSet()

        ' OleDbDataAdapter.Fill copies the ADO recordset into a DataTable named Results.
        RS.Fill(DS, Recordset1, "Results")

        ' Submitter text is HTML-encoded here because the bound column renders cell text as is.
        For Each SubmitterRow As System.Data.DataRow In DS.Tables(0).Rows
            If Not IsDBNull(SubmitterRow("Submitter")) Then
                SubmitterRow("Submitter") = HttpUtility.HtmlEncode(CStr(SubmitterRow("Submitter")))
            End If
        Next

        ' Clearing the columns first stops repeated binds from adding duplicate columns.
        DataGrid1.Columns.Clear()

        ' DataKeyField lets DataGrid1_Click map a clicked row back to its SurveyResponseID.
        DataGrid1.DataKeyField = "SurveyResponseID"

        bcContact = New ButtonColumn
        bcContact.HeaderText = "Survey ResponseID"
        bcContact.DataTextField = "SurveyResponseID"
        bcContact.CommandName = "SurveyResponseID_Click"
        bcContact.ItemStyle.ForeColor = Drawing.Color.Blue
        DataGrid1.Columns.Add(bcContact)

        bcSurveyDate = New BoundColumn()
        bcSurveyDate.HeaderText = "Survey Date"
        bcSurveyDate.DataField = "SurveyDate"
        DataGrid1.Columns.Add(bcSurveyDate)

        bcSubmitter = New BoundColumn()
        bcSubmitter.HeaderText = "Submitter"
        bcSubmitter.DataField = "Submitter"
        DataGrid1.Columns.Add(bcSubmitter)


        bcResponseScore = New BoundColumn()
        bcResponseScore.HeaderText = "Response Score"
        bcResponseScore.DataField = "ResponseScore"
        DataGrid1.Columns.Add(bcResponseScore)

        bcPercentage = New BoundColumn()
        bcPercentage.HeaderText = "Percentage"
        bcPercentage.DataField = "ResponsePercentage"
        DataGrid1.Columns.Add(bcPercentage)

        bcTest = New BoundColumn()
        bcTest.HeaderText = "Survey Status"
        bcTest.DataField = "SurveyStatus"
        DataGrid1.Columns.Add(bcTest)

        DataGrid1.DataSource = DS.Tables(0)
        DataGrid1.DataBind()

        ' Zero items hides the grid and page label and shows a plain message instead.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            NumFoundLabel.Text = "Currently no Low Scoring Surveys"
            NumFoundLabel.ForeColor = Drawing.Color.White
        Else
            ' The page number is shown 1-based. Index 0 of 3 pages reads "Viewing Page 1 Of 3" in
            ' English.
            PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = Drawing.Color.White
            DataGrid1.Visible = True
            Dim StartPosition As Integer
            Dim EndPosition As Integer

            ' The range assumes ten rows per page. For page index 2 with 4 rows, the start is
            ' 3*10-9 = 21 and the end is 21+4-1 = 24.
            StartPosition = (DataGrid1.CurrentPageIndex + 1) * 10 - 9
            EndPosition = StartPosition + DataGrid1.Items.Count - 1

            NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & StartPosition & "-" & EndPosition & " " & Application.Item(Session("Language") & " Of") & " " & IncidentList
            NumFoundLabel.ForeColor = Drawing.Color.White
        End If

        RS.Dispose()
        ea = Nothing

        ' Reapplies the stored page index after binding so the next bind uses it.
        If Not IsNothing(Session("SurveyConsoleDatagridPage")) Then
            DataGrid1.CurrentPageIndex = CInt(Session("SurveyConsoleDatagridPage"))
        End If

        Exit Sub

Error_Handler:

        Exit Sub

    End Sub

    ''' <summary>
    ''' For LDAP agent and LDAP contact logins, the login type replaces the agent ID, so permissions
    ''' are checked for that role as a whole. With tracing off, any error returns False.
    ''' </summary>
    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then On Error GoTo Error_Handler

        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If

        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        Dim ea As Object
        ea = CreateObject("EasyAccess.biz")
        CheckPermissions = ea.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        ea = Nothing

Error_Handler:

        Exit Function

    End Function


    ''' <summary>
    ''' Turns on the low-score flag for this and later loads, then binds the grid at once.
    ''' KnownErrors does the same.
    ''' </summary>
    Private Sub ImageButton4_Click(sender As Object, e As ImageClickEventArgs) Handles ImageButton4.Click
        Session.Add("SurveyConsoleLowScore", True)
        BindData()
    End Sub

    Private Sub KnownErrors_Click(sender As Object, e As EventArgs) Handles KnownErrors.Click
        Session.Add("SurveyConsoleLowScore", True)
        BindData()
    End Sub

    ''' <summary>
    ''' ImageButton1 and Problems both open the survey search page. ImageButton2 and HelpDesk both
    ''' open the survey template page.
    ''' </summary>
    Private Sub ImageButton1_Click(sender As Object, e As ImageClickEventArgs) Handles ImageButton1.Click
        Response.Redirect("SurveySearch.aspx")

    End Sub

    Private Sub Problems_Click(sender As Object, e As EventArgs) Handles Problems.Click
        Response.Redirect("SurveySearch.aspx")
    End Sub

    Private Sub ImageButton2_Click(sender As Object, e As ImageClickEventArgs) Handles ImageButton2.Click
        Response.Redirect("SurveyTemplate.aspx")

    End Sub

    Private Sub Survey_Click(sender As Object, e As EventArgs) Handles Survey.Click
        Response.Redirect("Survey.aspx")

    End Sub

    Private Sub SurveyImageButton_Click(sender As Object, e As ImageClickEventArgs) Handles SurveyImageButton.Click
        Response.Redirect("Survey.aspx")

    End Sub

    Private Sub HelpLink_Click(sender As Object, e As EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub
End Class
