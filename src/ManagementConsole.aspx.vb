Imports System.Web.UI.WebControls
''' <summary>
''' Serves the management console page: each load checks the login, can finish a single sign-on
''' handoff, writes a scrolling banner of broadcast messages, fills the group and agent filter lists
''' and binds a paged grid of open incidents. Session state carries everything between requests:
''' login identity and type, the chosen search criteria, the saved grid page and a timestamp that
''' DataGrid1_Click compares with an application-wide incident timestamp before opening a record.
''' The navigation buttons redirect to other pages, several only after CheckPermissions passes for a
''' module. Business calls go through late-bound objects that are created for one call and released
''' right after it. When Session("Tracing") is "False", most methods trap errors and fall through to
''' an empty handler, so a failed Boolean check returns False.
''' </summary>
Public Class ManagementAdminConsole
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
    End Sub

#End Region

    ''' <summary>
    ''' Holds the value of the request's "ASP.NET_SessionID" item, set on every load.
    ''' DataGrid1_Click compares it with Application("IncidentSubmitterSessionID"), which it can do
    ''' because Page_Load runs before postback event handlers.
    ''' </summary>
    Private CurrentSession As String

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Errors are trapped only when tracing is off. With tracing on, any error is raised as an
        ' exception instead of jumping to ErrorHandler.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If


        ' Contact logins are sent straight to the console page stored for them, so they never see
        ' this page.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        Dim rsLogin As New ADODB.Recordset

        ' Single sign-on handoff. The LDAPLogin row for this session ID supplies the login type
        ' and ID, the session is filled as if the user had just logged in, and a console page is
        ' picked by role.
        If Request.QueryString("SSOLoginID") = "True" Then

            Dim oLoginBiz As Object
            oLoginBiz = CreateObject("EasyAccess.biz")

            rsLogin = oLoginBiz.EAGet("LDAPLogin", "LoginType, LDAPLoginID", "SessionID = '" & Session.SessionID & "'", 1, "SessionID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If rsLogin.EOF = False Then

                rsLogin.MoveFirst()

                Session.Add("LoginType", rsLogin.Fields("LoginType").Value)
                Session.Add("LoginID", rsLogin.Fields("LDAPLoginID").Value)
                Session.Add("JustLoggedIn", "True")
                Session.Add("LoggedIn", True)
                Session.Add("InitialLoad", "True")

                Dim oBizClass As New Biz.bizClass
                oBizClass.GetSettings()
                oBizClass.GetLastLoginTime()
                oBizClass.GetLanguage(Session("LoginType"))
                oBizClass = Nothing



                ' Picks the console by role: administrators get Console.aspx, management members
                ' get AlternateManagementConsole.aspx, contacts get ServiceRequestConsole.aspx and
                ' everyone else gets AgentConsole.aspx.
                If IsAdmin() = True Then
                    Session.Add("IsAdmin", True)
                    Session.Add("ConsolePage", "Console.aspx")
                Else

                    Session.Add("IsAdmin", False)
                    If IsManagement() = True Then
                        Session.Add("IsAdmin", False)
                        Session.Add("ConsolePage", "AlternateManagementConsole.aspx")
                    ElseIf Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
                        Session.Add("ConsolePage", "ServiceRequestConsole.aspx")
                    Else
                        Session.Add("ConsolePage", "AgentConsole.aspx")
                    End If

                End If

            End If

            rsLogin.Close()
            oLoginBiz = Nothing
            ' Reloads the page without the SSOLoginID query value, so the handoff runs only once.
            ' The redirect happens even when no LDAPLogin row was found; the LoggedIn check
            ' further down then handles that request.
            Response.Redirect("ManagementConsole.aspx")
        End If

        CurrentSession = Request("ASP.NET_SessionID")
        ErrorMessage.Text = ""
        ' The session culture is set only when a non-zero LCID was stored. It controls formats
        ' such as the long date written into TimeLabel.
        If Not IsNothing(Session("LCID")) Then
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If

        TimeLabel.Text = DateTime.Now().ToLongDateString

        Dim rs As ADODB.Recordset
        Dim oBiz As Object
        oBiz = CreateObject("EasyAccess.biz")
        ' Reads up to 999 whiteboard entries with status 'Broadcast Message', newest first, and
        ' joins their text for the banner.
        rs = oBiz.EAGet("Whiteboard", "*", "Status = 'Broadcast Message'", 999, "PostingDate Desc", _
        Session("LoginType"), Session("LoginID"), Session.SessionID)

        Dim str As String

        If rs.EOF = False Then
            rs.MoveFirst()
        Else
            ' With no messages the banner gets a single space so the marquee is never empty. When
            ' there are rows, str starts as Nothing, whose Len is 0, so the first message gets no
            ' leading separator.
            str = " "
        End If

        Do Until rs.EOF = True
            If Len(str) < 1 Then
                str = Server.HtmlEncode("" & rs.Fields("Message").Value)
            Else
                ' Each message is HTML-encoded and joined with a run of dots. For example,
                ' messages "A" and "B" give "A...............B".
                str = str & "..............." & Server.HtmlEncode("" & rs.Fields("Message").Value)
            End If
            rs.MoveNext()
        Loop
        rs.Close()
        oBiz = Nothing

        Dim strCode As String
        ' Writes the marquee markup directly into the response ahead of the page's own markup. It
        ' scrolls at speed 1, stops on mouse-over (scrollAmount 0) and resumes at 4 on mouse-out.
        strCode = "<html><MARQUEE onMouseover=""this.scrollAmount=0"" onMouseout=""this.scrollAmount=4"" "

        ' font formatting for IE and Netscape compatibility
        strCode = strCode & "style=""FONT-SIZE: 8pt; Z-INDEX: 165; TOP: 340px;  LEFT: 40px; WIDTH: 722px; COLOR: darkblue; "
        strCode = strCode & "FONT-FAMILY: Microsoft Sans Serif; POSITION: absolute; HEIGHT: 10px;"" scrollAmount=""1"" "
        strCode = strCode & "scrollDelay=""150"" direction=""left"" behavior=""scroll"" loop=""1"" "
        strCode = strCode & "height=""10""><b>" & str & "</b></MARQUEE></html>"
        Response.Write(strCode)


        ' A missing LoggedIn flag means the session expired or never logged in, so the user is
        ' sent to the login page with the timeout notice.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' GoToPage is a one-shot redirect target. It is removed before redirecting, so it fires
        ' only once.
        If Not IsNothing(Session("GoToPage")) Then
            Dim strURL As String = Session("GoToPage")
            Session.Remove("GoToPage")
            Response.Redirect(strURL)
        Else
            Session.Remove("GoToPage")
        End If

        ' StillLoggedIn checks the stored Agents or LDAPLogin status, so a user marked "Logged
        ' Out" elsewhere is sent back to the login page.
        If Not StillLoggedIn() Then
            Response.Redirect("Login.aspx")
        End If

        ' Records the referring page only on a first GET, so postbacks to this page do not
        ' overwrite it with this page's own URL.
        If Page.IsPostBack = False And Not IsNothing(Request.UrlReferrer) Then
            Session.Remove("LastPage")
            Session.Add("LastPage", Request.UrlReferrer.ToString())
        End If

        Session.Remove("InitialLoad")
        Session.Add("InitialLoad", "False")

        Label1.Text = "Management Console for " & Session("LoginID")

        ' A first GET always starts from all open incidents. Postbacks keep whatever
        ' IncidentRadioButton stored.
        If Page.IsPostBack = False Then
            Session.Remove("ConsoleSearchCriteria")
            Session.Add("ConsoleSearchCriteria", "Incidents")
        End If


        If Not IsNothing(Session("GoToPage")) Then
            Dim strURL As String = Session("GoToPage")
            Session.Remove("GoToPage")
            Response.Redirect(strURL)
        Else
            Session.Remove("GoToPage")
        End If

        ' The group list is rebuilt only while it has fewer than two entries, meaning empty or
        ' only the blank. The leading blank entry lets no group be selected.
        If AssignedToGroup.Items.Count < 2 Then

            AssignedToGroup.Items.Clear()
            AssignedToGroup.Items.Add(" ")

            oBiz = CreateObject("EasyAccess.biz")

            rs = oBiz.getGroupNameList(Session("LoginType"), Session("LoginID"), Session.SessionID)

            If rs.EOF = False Then
                rs.MoveFirst()
            End If

            Do Until rs.EOF = True
                AssignedToGroup.Items.Add(rs.Fields("GroupName").Value)
                rs.MoveNext()
            Loop
            rs.Close()
            oBiz = Nothing
        End If

        ' The agent list is rebuilt only while completely empty. For example, a list holding just
        ' the blank entry (count 1) is not reloaded, unlike the group list.
        If AssignedTo.Items.Count < 1 Then
            AssignedTo.Items.Clear()
            AssignedTo.Items.Add(" ")
            oBiz = CreateObject("EasyAccess.biz")
            rs = oBiz.getAgentList(Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs.EOF = False Then
                rs.MoveFirst()
                Do Until rs.EOF = True
                    AssignedTo.Items.Add(rs.Fields("AgentID").Value)
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            oBiz = Nothing
        End If

        ' Binds the grid using the criteria stored in the session. A radio-button change on this
        ' postback only takes effect at a later bind.
        BindData()

        ' Stamps when the grid results were built. DataGrid1_Click compares this with
        ' Application("IncidentDBTimestamp") to detect stale rows.
        If Page.IsPostBack = False Then
            Session.Remove("IncidentSearchResultsTimestamp")
            Session.Add("IncidentSearchResultsTimestamp", Now())
        End If

' Also reached by normal fall-through, when Err.Number is 0 and nothing happens.
ErrorHandler:
        ' Response.Redirect ends the request by raising ThreadAbortException, so those errors are
        ' ignored. Any other trapped error re-checks the login and redirects when it has lapsed.
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            If IsNothing(Session("LoggedIn")) Then Response.Redirect("Login.aspx?SessionTimeout=True")
            If StillLoggedIn() = False Then Response.Redirect("Login.aspx")
        End If

    End Sub


    ''' <summary>
    ''' Non-administrators get a client-side VBScript message box written into the response instead
    ''' of the redirect.
    ''' </summary>
    Private Sub Administrator_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If IsAdmin() = False Then
            Response.Write("<script language=""vbscript"">MsgBox(""You must be an Administrator to view this page."")</script>")
            Exit Sub
        End If

        Response.Redirect("AgentLogins.aspx")

    End Sub

    Private Sub HelpDesk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpDesk.Click

        ' Single quotes in the login ID are doubled before the permission check. A failure puts a
        ' VBScript message box script into ErrorMessage, using the session's message box title.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You do not have permission to view the Incident Management module."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If


        Response.Redirect("IncidentConsole.aspx")

    End Sub

    ''' <summary>
    ''' Asks the business object whether the current login has admin rights. A trapped error jumps
    ''' to the empty handler and returns the default False.
    ''' </summary>
    Function IsAdmin() As Boolean
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim LoginID As String = Session("LoginID")

        Dim oBiz As Object
        oBiz = CreateObject("EasyAccess.biz")
        IsAdmin = oBiz.CheckAdminPermission(LoginID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        oBiz = Nothing
        Exit Function
ErrorHandler:
    End Function

    Private Sub Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Response.Redirect("ComponentSearch.aspx")

    End Sub

    ''' <summary>
    ''' Abandoning the session before redirecting clears every session value, so Login.aspx starts
    ''' fresh.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Session.Abandon()
        Response.Redirect("Login.aspx")

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Looks the login ID up in Agents first and only if no row exists there, in LDAPLogin. A Null
    ''' or "Logged Out" status in Agents returns False. In LDAPLogin only "Logged Out" returns
    ''' False, so a Null status there returns True. No row in either table returns False.
    ''' </summary>
    Function StillLoggedIn() As Boolean

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim AgentID As String = Replace(Session("LoginID"), "'", "''")
        Dim oBiz As Object
        Dim rs As ADODB.Recordset
        oBiz = CreateObject("EasyAccess.biz")
        rs = oBiz.EAGet("Agents", "Status", "AgentID ='" & AgentID & "'", 1, "AgentID Asc", _
        Session("LoginType"), Session("LoginID"), Session.SessionID)

        If rs.EOF Then
            StillLoggedIn = False
            rs.Close()
            oBiz = Nothing
            ' A new business object is created for the second lookup after the first recordset is
            ' closed.
            oBiz = CreateObject("EasyAccess.biz")
            rs = oBiz.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & AgentID & "'", 1, "LDAPLoginID Asc", _
            Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs.EOF Then
                StillLoggedIn = False
            ElseIf Not IsDBNull(rs.Fields("Status").Value) AndAlso rs.Fields("Status").Value = "Logged Out" Then
                StillLoggedIn = False
            Else
                StillLoggedIn = True
            End If

        Else
            rs.MoveFirst()
            If IsDBNull(rs.Fields("Status").Value) Then
                StillLoggedIn = False
            ElseIf rs.Fields("Status").Value = "Logged Out" Then
                StillLoggedIn = False
            Else
                StillLoggedIn = True
            End If
        End If

        rs.Close()
        oBiz = Nothing
        Exit Function
ErrorHandler:
    End Function

    Private Sub Assets_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("AssetSearch.aspx")
    End Sub

    ''' <summary>
    ''' Despite its name, this button opens the Change Management console after a Read permission
    ''' check on the "Change" module.
    ''' </summary>
    Private Sub Contacts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Contacts.Click

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You do not have permission to view the Change Management module."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        Response.Redirect("ChangeConsole.aspx")

    End Sub

    Private Sub SLA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SLA.Click
        Response.Redirect("SLA.aspx")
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

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        Response.Redirect("ChangePassword.aspx")
    End Sub

    ''' <summary>
    ''' Despite its name, this button opens the Project Management console, gated on Read permission
    ''' for "Project".
    ''' </summary>
    Private Sub Whiteboard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Whiteboard.Click

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Project") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You do not have permission to view the Project Management module."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        Response.Redirect("ProjectConsole.aspx")

    End Sub

    ''' <summary>
    ''' Sets a flag in the session for Search.aspx before redirecting there. LinkButton1 does the
    ''' same with Priority1Redirect.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Response.Redirect("Search.aspx")
    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Response.Redirect("Search.aspx")
    End Sub

    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
    End Sub
    ''' <summary>
    ''' Saves the new page index in the session so BindData, which restores it on every bind, keeps
    ''' the page across later loads.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("ManagementConsolePageIndex")
        Session.Add("ManagementConsolePageIndex", DataGrid1.CurrentPageIndex)
        BindData()
    End Sub

    ''' <summary>
    ''' Handles the grid's row commands. C1_Click opens an incident and ChangeID_Click opens a
    ''' change.
    ''' </summary>
    Sub DataGrid1_Click(ByVal Sender As Object, ByVal E As DataGridCommandEventArgs)

        ' If the application value was never set, converting it gives Date's minimum value, so the
        ' results never count as stale.
        Dim IncidentDBTimestamp As Date = Application("IncidentDBTimestamp")

        Select Case E.CommandName
            Case "C1_Click"
                '***************************************************************
                'Check data are not out of date
                '***************************************************************
                If DateDiff(DateInterval.Second, IncidentDBTimestamp, Session("IncidentSearchResultsTimestamp")) < 0 Then
                    ' The session that submitted the latest change is exempt, so its own save does
                    ' not force a refresh.
                    If Not CurrentSession.Equals(Application("IncidentSubmitterSessionID")) Then
                        BindData()
                        Session.Remove("IncidentSearchResultsTimestamp")
                        Session.Add("IncidentSearchResultsTimestamp", Now())
                        NumFoundLabel.Text = "Sorry, the Search Results were out of date and have been refreshed. Please re-select your entry."
                        Exit Sub
                    End If
                End If

                    ' The row's key is read from DataKeys by the item's index on the current page.
                    Dim IncidentID As String = DataGrid1.DataKeys(E.Item.ItemIndex)

                    ' The nine-character prefix "Incidents" matches all three criteria values,
                    ' including "IncidentsForGroup" and "IncidentsForAgent".
                    If Left(Session("ConsoleSearchCriteria"), 9) = "Incidents" Then

                        ' Incident.aspx reads this session key to know which incident to open and
                        ' try to lock.
                        Session.Remove("RecordLockIncidentIDTryAndGetLock")
                        Session.Add("RecordLockIncidentIDTryAndGetLock", IncidentID)
                        Session.Remove("RecordLockIncidentIDTryAndGetLock")
                        Session.Add("RecordLockIncidentIDTryAndGetLock", IncidentID)


                        ' Clears lock and highlighted-worklog state from any incident opened
                        ' earlier in this session.
                        Session.Remove("IncidentLocked")
                        Session.Remove("HighlightedWorklogEntry")
                        Session.Remove("HighlightedWorklogDate")
                        Session.Remove("HighlightedWorklogDuration")
                        Session.Remove("HighlightedWorklog")
                        Session.Remove("RecordLockWorklogID")

                        ' Removes any incident field values cached in the session so the form does
                        ' not show data from another incident.
                        ClearDirtyData()

                        Response.Redirect("Incident.aspx")

                    End If

            Case "ChangeID_Click"

                ' Stores the change key from Datagrid2 in RecordLockChangeID, which Change.aspx
                ' reads after the redirect.
                Dim ChangeID As String = Datagrid2.DataKeys(E.Item.ItemIndex)
                Session.Remove("RecordLockChangeID")
                Session.Add("RecordLockChangeID", ChangeID)
                Response.Redirect("Change.aspx")

        End Select

    End Sub


    ''' <summary>
    ''' Queries open incidents for the current criteria and rebuilds the grid columns, page position
    ''' and count labels. The data comes as a DataSet from a different business object than the
    ''' other calls use.
    ''' </summary>
    Sub BindData()

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If


        Dim ds As New System.Data.DataSet
        Dim SQLSelect As String
        Dim SearchCriteriaString As String
        Dim MaxRows As Object
        MaxRows = Session("MaxRows")
        Dim Col1Heading As String
        Dim Col2Heading As String
        Dim Col3Heading As String
        Dim Col4Heading As String
        Dim Col5Heading As String
        Dim Col6Heading As String
        Dim Col7Heading As String
        Dim sortString As Object
        sortString = Session("gbl_SortByField")
        Dim sortOrderString As Object
        sortOrderString = Session("gbl_SortByOrder")

        Dim oBiz As Object
        oBiz = CreateObject("BizClass.NET")


        ' All three criteria select the same seven fields, aliased C1 to C7 so the grid columns
        ' bind to fixed names. Each excludes Closed and Resolved incidents and non-positive IDs,
        ' and returns up to 9999 rows with the highest ID first.
        If Session("ConsoleSearchCriteria") = "Incidents" Then

            SQLSelect = "IncidentID as C1, ContactID as C2, Priority as C3, StartDate as C4, " & _
                                              "ContactPhone as C5, AssignedToGroup as C6, AssignedTo as C7 "

            Col1Heading = "IncidentID"
            Col2Heading = "ContactID"
            Col3Heading = "Priority"
            Col4Heading = "Start Date"
            Col5Heading = "Phone"
            Col6Heading = "Assigned To Group"
            Col7Heading = "Assigned To"

            SearchCriteriaString = "Status <> 'Closed' And Status <> 'Resolved' "

            ds = oBiz.EAGet("Incident", SQLSelect, SearchCriteriaString & " And IncidentID > 0" _
            , 9999, "IncidentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        End If

        If Session("ConsoleSearchCriteria") = "IncidentsForGroup" Then

            SQLSelect = "IncidentID as C1, ContactID as C2, Priority as C3, StartDate as C4, " & _
                                              "ContactPhone as C5, AssignedToGroup as C6, AssignedTo as C7 "

            Col1Heading = "IncidentID"
            Col2Heading = "ContactID"
            Col3Heading = "Priority"
            Col4Heading = "Start Date"
            Col5Heading = "Phone"
            Col6Heading = "Assigned To Group"
            Col7Heading = "Assigned To"

            ' Filters by the selected group's text with its quotes doubled. With the blank first
            ' entry selected, the filter compares AssignedToGroup with a single space.
            SearchCriteriaString = "Status <> 'Closed' And Status <> 'Resolved' and AssignedToGroup = '" & _
                                    Replace(AssignedToGroup.SelectedItem.Text, "'", "''") & "'"

            ds = oBiz.EAGet("Incident", SQLSelect, SearchCriteriaString & " And IncidentID > 0" _
            , 9999, "IncidentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        End If

        If Session("ConsoleSearchCriteria") = "IncidentsForAgent" Then

            SQLSelect = "IncidentID as C1, ContactID as C2, Priority as C3, StartDate as C4, " & _
                                              "ContactPhone as C5, AssignedToGroup as C6, AssignedTo as C7 "

            Col1Heading = "IncidentID"
            Col2Heading = "ContactID"
            Col3Heading = "Priority"
            Col4Heading = "Start Date"
            Col5Heading = "Phone"
            Col6Heading = "Assigned To Group"
            Col7Heading = "Assigned To"

            ' Filters by the selected agent's text in the same way as the group filter.
            SearchCriteriaString = "Status <> 'Closed' And Status <> 'Resolved' And AssignedTo = '" & _
                                    Replace(AssignedTo.SelectedItem.Text, "'", "''") & "'"

            ds = oBiz.EAGet("Incident", SQLSelect, SearchCriteriaString & " And IncidentID > 0" _
            , 9999, "IncidentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        End If

        Dim cnt As Object

        cnt = ds.Tables(0).Rows.Count

        ' Columns are cleared and re-added on every bind, so repeated calls do not pile up
        ' duplicate columns.
        DataGrid1.Columns.Clear()

        'Column1
        Dim column1 As New ButtonColumn()
        column1.HeaderText = Col1Heading
        column1.DataTextField = "C1"
        ' DataGrid1_Click matches this command name to open the clicked incident.
        column1.CommandName = "C1_Click"
        column1.ItemStyle.ForeColor = System.Drawing.Color.Blue
        column1.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(8)
        DataGrid1.Columns.Add(column1)

        'Column2
        Dim column2 As New BoundColumn()
        column2.HeaderText = Col2Heading
        column2.DataField = "C2"
        DataGrid1.Columns.Add(column2)

        'Column3
        Dim column3 As New BoundColumn()
        column3.HeaderText = Col3Heading
        column3.DataField = "C3"
        DataGrid1.Columns.Add(column3)

        'Column4
        Dim column4 As New BoundColumn()
        column4.HeaderText = Col4Heading
        column4.DataField = "C4"
        column4.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(125)
        DataGrid1.Columns.Add(column4)

        'Column5
        Dim column5 As New BoundColumn()
        column5.HeaderText = Col5Heading
        column5.DataField = "C5"
        DataGrid1.Columns.Add(column5)

        'Column6
        Dim column6 As New BoundColumn()
        column6.HeaderText = Col6Heading
        column6.DataField = "C6"
        DataGrid1.Columns.Add(column6)

        'Column7
        Dim column7 As New BoundColumn()
        column7.HeaderText = Col7Heading
        column7.DataField = "C7"
        DataGrid1.Columns.Add(column7)

        If Not IsNothing(Session("ManagementConsolePageIndex")) Then
            DataGrid1.CurrentPageIndex = Session("ManagementConsolePageIndex")
        End If
        ' A stored page index past the last page moves the grid to the last page that has rows.
        If DataGrid1.CurrentPageIndex * DataGrid1.PageSize >= CInt(cnt) Then
            ' For example, with 45 rows, a page size of 20 and a stored index of 5, 100 >= 45, so
            ' the index becomes 44 \ 20 = 2. With no rows, -1 \ 20 truncates to 0.
            DataGrid1.CurrentPageIndex = Math.Max(0, (CInt(cnt) - 1) \ DataGrid1.PageSize)
        End If
        DataGrid1.DataSource = ds.Tables(0)
        DataGrid1.DataBind()

        If DataGrid1.Items.Count() = 0 Then

            PageLabel1.Visible = False
            DataGrid1.Visible = False

            ' A search string starting with "1=2" leaves the message blank instead of reporting
            ' that nothing was found.
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = "No " & Session("ConsoleSearchCriteria") & " found that meet this criteria"
                NumFoundLabel.ForeColor = System.Drawing.Color.White
            End If


        Else
            PageLabel1.Text = "Viewing Page " & DataGrid1.CurrentPageIndex + 1 & " of " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = System.Drawing.Color.White
            DataGrid1.Visible = True

            Dim intBegin As Integer
            Dim intEnd As Integer
            ' Counts 20 rows per page. For example, page index 2 showing 5 items gives "Displaying
            ' 41-45".
            intBegin = DataGrid1.CurrentPageIndex * 20 + 1
            intEnd = intBegin + DataGrid1.Items.Count - 1

            NumFoundLabel.Text = "Displaying " & intBegin & "-" & intEnd & " of " & cnt & " " & Session("ConsoleSearchCriteria") & " Found"
            NumFoundLabel.ForeColor = System.Drawing.Color.White

        End If

        ds.Dispose()
        oBiz = Nothing
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Any change of view goes back to the first page. Only "Show All Open Incidents" rebinds
    ''' immediately. The group and agent views take effect at the next bind, such as when a group or
    ''' agent is chosen.
    ''' </summary>
    Private Sub IncidentRadioButton_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentRadioButton.SelectedIndexChanged
        Session.Remove("ManagementConsolePageIndex")
        DataGrid1.CurrentPageIndex = 0


        If IncidentRadioButton.SelectedItem.Text = "Show All Open Incidents" Then
            Session.Remove("ConsoleSearchCriteria")
            Session.Add("ConsoleSearchCriteria", "Incidents")
            BindData()
        End If

        If IncidentRadioButton.SelectedItem.Text = "Show Open Incidents for Group" Then
            Session.Remove("ConsoleSearchCriteria")
            Session.Add("ConsoleSearchCriteria", "IncidentsForGroup")
        End If

        If IncidentRadioButton.SelectedItem.Text = "Show Open Incidents for Agent" Then
            Session.Remove("ConsoleSearchCriteria")
            Session.Add("ConsoleSearchCriteria", "IncidentsForAgent")
        End If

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

    ''' <summary>
    ''' Opens the Contact Management console, gated on Read permission for "Contact".
    ''' </summary>
    Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button16.Click

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You do not have permission to view the Contact Management module."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        Response.Redirect("ContactManagementConsole.aspx")

    End Sub

    ''' <summary>
    ''' Opens the Asset Management console, gated on Read permission for "Asset".
    ''' </summary>
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You do not have permission to view the Asset Management module."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        Response.Redirect("AssetConsole.aspx")

    End Sub

    Private Sub Linkbutton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ChangeSearch.aspx")
    End Sub
    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Whiteboard") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You do not have permission to view the Whiteboard module."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        Response.Redirect("Whiteboard.aspx")

    End Sub

    Private Sub LinkButton6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Reminder.aspx")
    End Sub
    Private Sub LinkButton7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Notepad.aspx")
    End Sub

    ''' <summary>
    ''' Opens report selection, gated on Read permission for "Reporting".
    ''' </summary>
    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Reporting") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You do not have permission to view the Reporting module."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        Response.Redirect("ReportSelection.aspx")

    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click

        Response.Redirect("ChangeProfile.aspx")

    End Sub

    Private Sub Configuration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Agents.aspx")
    End Sub


    ''' <summary>
    ''' Removes every cached incident form field from the session. On Error Resume Next lets each
    ''' removal run even if one fails.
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
        Session.Remove("IncidentWorklogEntry")
        Session.Remove("IncidentWorklogDuration")
        Session.Remove("IncidentWorklogDate")

    End Sub

    Private Sub Asset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Asset.aspx")
    End Sub

    Private Sub TimeTracking_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimeTracking.Click
        Response.Redirect("TimeSearch.aspx")
    End Sub

    ''' <summary>
    ''' A fresh GET rather than a postback, so Page_Load resets the criteria to all incidents and
    ''' renews the results timestamp.
    ''' </summary>
    Private Sub Refresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Refresh.Click
        Response.Redirect("ManagementConsole.aspx")
    End Sub

    ''' <summary>
    ''' Rebinds with the newly selected group. The agent list handler below does the same for
    ''' agents.
    ''' </summary>
    Private Sub AssignedToGroup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssignedToGroup.SelectedIndexChanged
        BindData()
    End Sub

    Private Sub AssignedTo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssignedTo.SelectedIndexChanged
        BindData()
    End Sub

    Private Sub Monitoring_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Monitoring.Click
        Response.Redirect("Monitor.aspx")
    End Sub

    ''' <summary>
    ''' Checks whether the login may use the given module. LDAP logins are checked under their login
    ''' type, "LDAP-Agent" or "LDAP-Contact", in place of the individual ID. A trapped error returns
    ''' the default False.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If


        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If

        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        Dim oBiz As Object
        oBiz = CreateObject("EasyAccess.biz")
        Dim blnOK As Boolean
        blnOK = oBiz.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        oBiz = Nothing
        Return blnOK

ErrorHandler:
    End Function

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        Response.Redirect("Console.aspx")
    End Sub

    Private Sub AlternateConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AlternateConsole.Click
        Response.Redirect("AlternateManagementConsole.aspx")
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    ''' <summary>
    ''' Membership in group ID 2 counts as management. The result is also cached in
    ''' Session("IsManagement"). Errors are always trapped here regardless of tracing, so any
    ''' failure returns False.
    ''' </summary>
    Function IsManagement() As Boolean

        On Error GoTo ErrorHandler

        Dim AgentID As String = Session("LoginID")
        Dim oBiz As Object
        Dim rs As ADODB.Recordset
        oBiz = CreateObject("EasyAccess.biz")
        ' Asks for at most two matching rows. Only whether any row exists matters.
        rs = oBiz.EAGet("GroupMembers", "AgentID", "GroupID = 2 and AgentID = '" & Replace(AgentID, "'", "''") & "'", 2, "AgentID Asc", _
        Session("LoginType"), Session("LoginID"), Session.SessionID)

        If rs.EOF = False Then
            IsManagement = True
        Else
            IsManagement = False
        End If

        Session.Remove("IsManagement")
        Session.Add("IsManagement", IsManagement)

        rs.Close()
        rs.ActiveConnection = Nothing
        oBiz = Nothing
        Exit Function

ErrorHandler:
    End Function
End Class
