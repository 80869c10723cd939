''' <summary>
''' Runs the project console page: each load shows a scrolling marquee of whiteboard messages,
''' confirms the user is still logged in, translates labels, and redraws the results grid for
''' whichever filter is saved in Session("ProjectConsoleSearchCriteria"). Three filters (late
''' projects, late project items, projects awaiting approval) are picked by buttons that store the
''' key and call BindData, which queries through a late-bound "EasyAccess.biz" object, copies the
''' ADO recordset into a DataSet and builds the grid's seven columns at runtime. Clicking a row's ID
''' clears cached project fields, records the row, page and project ID in session, and redirects to
''' Project.aspx. All state between requests lives in session keys, and when Session("Tracing") is
''' "False" the querying routines install an On Error handler so failures end the routine instead of
''' surfacing.
''' </summary>
Public Class ProjectConsole
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region


    ''' <summary>
    ''' Order matters here: contact logins leave first, the marquee is written, then the session
    ''' checks run, and only after them are labels translated and the grid rebound. On a postback
    ''' the saved filter is bound here and the clicked button's handler then binds again.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sTempString, strHTML As String

        ' With tracing on, no handler is installed and errors propagate normally; with tracing
        ' "False" they jump to ErrorHandler below.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' Both plain and LDAP contact logins are sent to their own console page, so only
        ' agent-type logins stay on this page.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ' A stored locale of 0 is treated as unset, leaving the session's default culture in
        ' place.
        If Not IsNothing(Session("LCID")) AndAlso Session("LCID") <> 0 Then
            Session.LCID = Session("LCID")
        End If

        ErrorMessage.Text = ""

        ' Seeds the group number to 0 on first visit so later readers of this key never see
        ' Nothing.
        If IsNothing(Session("CurrentGroupNumber")) Then
            Session.Add("CurrentGroupNumber", 0)
        End If

        'SHOWS ANNOUNCEMENTS
        Dim rsAnnounce As ADODB.Recordset, objBiz As Object

        Dim LastLogin As String
        ' Builds a "year-month-day hour:minute" text for the SQL comparison; the parts are not
        ' zero-padded, so minute 7 appears as "7" rather than "07".
        LastLogin = Year(Session("LastLoginTime")) & "-" & Month(Session("LastLoginTime")) & "-" & Day(Session("LastLoginTime")) & " " & Hour(Session("LastLoginTime")) & ":" & Minute(Session("LastLoginTime"))
        objBiz = CreateObject("EasyAccess.biz")
        With objBiz

            ' Returns broadcast messages plus messages whose status equals this user's ID and were
            ' posted after the last login, newest first, capped at 999 rows; apostrophes in the ID
            ' are doubled to keep the SQL literal intact.
            rsAnnounce = .EAGet("WhiteBoard", "*", "Status = 'Broadcast Message' Or (Status = '" & Replace(Session("LoginID"), "'", "''") & "' And PostingDate >'" & LastLogin & "')", 999, "PostingDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rsAnnounce.EOF Then
                rsAnnounce.MoveFirst()
            Else
                ' With no messages the marquee text becomes a single space; when rows exist
                ' sTempString starts as Nothing, whose length is 0, so the first message is taken
                ' without a separator.
                sTempString = " "
            End If
            While Not rsAnnounce.EOF
                ' Messages are HTML-encoded and joined with a row of dots, e.g. two messages give
                ' "A...............B".
                If Len(sTempString) < 1 Then
                    sTempString = Server.HtmlEncode(Convert.ToString(rsAnnounce.Fields("Message").Value))
                Else
                    sTempString = sTempString & "..............." & Server.HtmlEncode(Convert.ToString(rsAnnounce.Fields("Message").Value))
                End If
                rsAnnounce.MoveNext()
            End While
            rsAnnounce.Close()
        End With

        objBiz = Nothing

        ' Scroll speed drops to 0 while the mouse is over the marquee and returns to 4 when it
        ' leaves; this markup is written into the response ahead of the page's own rendered
        ' output.
        strHTML = "<html><MARQUEE onMouseover=""this.scrollAmount=0"" onMouseout=""this.scrollAmount=4"" style=""FONT-SIZE: 8pt; Z-INDEX: 165; TOP: 302px;  LEFT: 40px; WIDTH: 720px; COLOR: darkblue; FONT-FAMILY: Microsoft Sans Serif; POSITION: absolute; HEIGHT: 10px;"" scrollAmount=""1"" scrollDelay=""150"" direction=""left"" behavior=""scroll"" loop=""1"" height=""10""><b>" & sTempString & "</b></MARQUEE></html>"
        Response.Write(strHTML)

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' Response.Redirect ends the request, so the code below only runs for a live login.
        If Not StillLoggedIn() Then
            Response.Redirect("Login.aspx")
        End If

        Session.Remove("InitialLoad")
        Session.Add("InitialLoad", "False")

        ' Translation runs only on the first, non-postback load; after that the controls keep
        ' their translated text through view state.
        If Session("Language") <> "English" And Not Me.Page.IsPostBack Then
            Translate()
        End If

        ' Application strings are keyed as "<Language> <English text>", e.g. "French Help", and
        ' the title is set on every load, postbacks included.
        Label1.Text = Application.Item(Session("Language") & " Project Management Console")

        If Not IsNothing(Session("ProjectConsoleSearchCriteria")) Then
            BindData()
        End If
ErrorHandler:
        ' Response.Redirect ends the request by raising ThreadAbortException, so that exception is
        ' ignored here; when no error occurred execution falls through this label with Err.Number
        ' 0 and nothing happens.
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            If IsNothing(Session("LoggedIn")) Then Response.Redirect("Login.aspx?SessionTimeout=True")
            If StillLoggedIn() = False Then Response.Redirect("Login.aspx")
        End If
    End Sub

    ''' <summary>
    ''' Looks up each caption with the same "&lt;Language&gt; &lt;English text&gt;" key pattern used
    ''' throughout this page.
    ''' </summary>
    Private Sub Translate()

        Label1.Text = Application.Item(Session("Language") & " Project Management Console")
        Button4.Text = Application.Item(Session("Language") & " Create a New Project")
        Project.Text = Application.Item(Session("Language") & " Search for Projects")
        Button1.Text = Application.Item(Session("Language") & " Late Projects")
        Button3.Text = Application.Item(Session("Language") & " Projects Awaiting Approval")
        ManagementConsole.Text = Application.Item(Session("Language") & " Main Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        Label9.Text = Application.Item(Session("Language") & " Late Breaking News")
        Logout.Text = Application.Item(Session("Language") & " Logout")

    End Sub

    ''' <summary>
    ''' Abandoning the session drops every key this page relies on, so the next request starts from
    ''' Login.aspx.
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
    ''' Returns True only when the login's Status row exists and is not "Logged Out"; on any error
    ''' caught by the handler it returns the default False.
    ''' </summary>
    Function StillLoggedIn() As Boolean
        Dim objBiz As Object, rsResult As ADODB.Recordset, sTempString As String
        Dim bLoggedIn As Boolean

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' The ID is quoted once here and reused in both queries below.
        sTempString = Replace(Session("LoginID"), "'", "''")
        objBiz = CreateObject("EasyAccess.biz")
        With objBiz
            'first check normal agents
            rsResult = .EAGet("Agents", "Status", "AgentID ='" & sTempString & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' No row in Agents means the ID may be an LDAP login, so the LDAPLogin table is
            ' checked next.
            If rsResult.EOF Then
                bLoggedIn = False
                rsResult.Close()
                objBiz = Nothing

                objBiz = CreateObject("EasyAccess.biz")
                'check LDAP Agent logins
                rsResult = .EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & sTempString & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

                If rsResult.EOF Then
                    bLoggedIn = False
                Else
                    ' In the LDAPLogin table a null Status counts as logged in, whereas a null
                    ' Status in Agents counts as logged out.
                    If Not IsDBNull(rsResult.Fields("Status").Value) AndAlso rsResult.Fields("Status").Value = "Logged Out" Then
                        bLoggedIn = False
                    Else
                        bLoggedIn = True
                    End If
                End If

            Else
                rsResult.MoveFirst()
                If IsDBNull(rsResult.Fields("Status").Value) = True Then
                    bLoggedIn = False
                Else
                    If rsResult.Fields("Status").Value = "Logged Out" Then
                        bLoggedIn = False
                    Else
                        bLoggedIn = True
                    End If
                End If
            End If

            rsResult.Close()
        End With

        objBiz = Nothing

ErrorHandler:
        ' Both the normal path and the error path reach this Return, so a failure yields whatever
        ' bLoggedIn held, False by default.
        Return bLoggedIn
    End Function

    Private Sub ChangeProfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ChangeProfile.aspx")

    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        Response.Redirect("ChangePassword.aspx")

    End Sub

    ''' <summary>
    ''' Flags the search page to open a project on selection and clears its saved grid page so it
    ''' starts at the first page.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        Session.Remove("OpenProjectRedirect")
        Session.Add("OpenProjectRedirect", "True")
        Session.Remove("ProjectSearchDatagridPage")
        Response.Redirect("ProjectSearch.aspx")
    End Sub

    ''' <summary>
    ''' Clears this grid's saved page and sets the new-project flag read by Project.aspx.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Session.Remove("ProjectConsoleDatagridPage")
        Session.Remove("StartNewProject")
        Session.Add("StartNewProject", "True")
        Response.Redirect("Project.aspx")
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click

        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub ManagementConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManagementConsole.Click
        Response.Redirect(Session("ConsolePage"))
    End Sub

    ''' <summary>
    ''' Dropping the saved page makes the grid start on its first page when the user returns to the
    ''' console.
    ''' </summary>
    Private Sub Project_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Project.Click
        Session.Remove("ProjectConsoleDatagridPage")

        Response.Redirect("ProjectSearch.aspx")
    End Sub


    Private Sub Problems_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ProjectItems.aspx")
    End Sub

    ''' <summary>
    ''' When no project search criterion exists yet it seeds "1=2", a condition no row satisfies, so
    ''' a search built from it starts with no results.
    ''' </summary>
    Private Sub ImageButton2_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton2.Click
        Session.Remove("ProjectConsoleDatagridPage")
        If IsNothing(Session("ProjectSearchCriteria")) Then
            Session.Add("ProjectSearchCriteria", "1=2")
        End If

        Response.Redirect("ProjectSearch.aspx")
    End Sub

    ''' <summary>
    ''' Saves the new page index in session before rebinding, because BindData reads the page from
    ''' session rather than from the grid.
    ''' </summary>
    Private Sub Datagrid4_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles Datagrid4.PageIndexChanged
        Datagrid4.CurrentPageIndex = e.NewPageIndex

        Session.Remove("ProjectConsoleDatagridPage")
        Session.Add("ProjectConsoleDatagridPage", Datagrid4.CurrentPageIndex)
        BindData()
    End Sub

    ''' <summary>
    ''' Only the ID button column raises "C1_Click"; other commands are ignored.
    ''' </summary>
    Public Sub Datagrid4_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        Dim RowID As String

        If e.CommandName = "C1_Click" Then
            ' DataKeys is indexed by the row's position on the current page, not across the whole
            ' result.
            RowID = Datagrid4.DataKeys(e.Item.ItemIndex)

            If Session("ProjectConsoleSearchCriteria") = "LateProjects" Or Session("ProjectConsoleSearchCriteria") = "LateProjectItems" Then
                ClearDirtyData()
                Session.Remove("HighlightedProjectID")
                ' HighlightedProjectID holds the row index within the page and ProjectPageIndex
                ' the page, so together they locate the row; the redirect ends the request, so the
                ' second criteria check is never reached after a match.
                Session.Add("HighlightedProjectID", e.Item.ItemIndex)
                Session.Remove("RecordLockProjectID")
                Session.Add("RecordLockProjectID", RowID)

                Session.Remove("ProjectPageIndex")
                Session.Add("ProjectPageIndex", Datagrid4.CurrentPageIndex)
                Response.Redirect("Project.aspx")
            End If
            If Session("ProjectConsoleSearchCriteria") = "ProjectsAwaitingApproval" Then
                ClearDirtyData()
                Session.Remove("HighlightedProjectID")
                Session.Add("HighlightedProjectID", e.Item.ItemIndex)
                Session.Remove("RecordLockProjectID")
                Session.Add("RecordLockProjectID", RowID)

                Session.Remove("ProjectPageIndex")
                Session.Add("ProjectPageIndex", Datagrid4.CurrentPageIndex)
                Response.Redirect("Project.aspx")

            End If
        End If
    End Sub
    ''' <summary>
    ''' Each filter aliases its columns as C1 to C7, letting one grid layout show projects or items;
    ''' only the captions and the query change between filters.
    ''' </summary>
    Public Sub BindData()
        Dim objBiz As Object
        Dim SearchCriteria, SQLString As String
        Dim C1, C2, C3, C4, C5, C6, C7 As String

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim rsResult As New ADODB.Recordset
        Dim RowsReturned As Integer

        Dim C2Column, C3Column, C4Column, C5Column, C6Column, C7Column As System.Web.UI.WebControls.BoundColumn
        Dim C1ButtonColumn As System.Web.UI.WebControls.ButtonColumn

        Dim iStartRow, iEndRow As Integer
        Dim iMaxRows As Object

        iMaxRows = Session("MaxRows")

        Dim sSortByField, sSortByOrder As Object

        sSortByField = Session("gbl_SortByField")
        sSortByOrder = Session("gbl_SortByOrder")

        objBiz = CreateObject("EasyAccess.biz")

        ' A late project is one not rejected, completed or cancelled, with no actual end and a
        ' proposed end before now.
        If Session("ProjectConsoleSearchCriteria") = "LateProjects" Then
            SearchCriteria = "ProjectID as C1, ProjectName as C2, Status as C3, Manager as C4, Owner as C5, ActualStart as C6, ProposedEnd as C7 "

            C1 = (Application.Item(Session("Language") & " ProjectID"))
            C2 = (Application.Item(Session("Language") & " Name"))
            C3 = (Application.Item(Session("Language") & " Status"))
            C4 = (Application.Item(Session("Language") & " Manager"))
            C5 = (Application.Item(Session("Language") & " Owner"))
            C6 = (Application.Item(Session("Language") & " Actual Start"))
            C7 = (Application.Item(Session("Language") & " Proposed End"))
            Dim sTempTime As String

            ' The cutoff comes from the web server's clock, formatted without zero padding like
            ' the login time above.
            Dim dtNow As Date = Now()
            sTempTime = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
            SQLString = "Status <> 'Rejected' And Status <> 'Completed' And Status <> 'Cancelled' and ActualEnd is NULL and ProposedEnd < '" & sTempTime & "'"

            With objBiz
                rsResult = .EAGet("Project", SearchCriteria, SQLString, 9999, "ProjectID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End With
        End If

        ' Late items open their project, as the late projects do.
        If Session("ProjectConsoleSearchCriteria") = "LateProjectItems" Then
            SearchCriteria = "ProjectID as C1, ItemName as C2, Status as C3, AssignedTo as C4, ProjectPhase as C5, ActualStartDate as C6, ProposedEndDate as C7 "

            C1 = (Application.Item(Session("Language") & " ProjectID"))
            C2 = (Application.Item(Session("Language") & " Item Name"))
            C3 = (Application.Item(Session("Language") & " Status"))
            C4 = (Application.Item(Session("Language") & " Assigned To"))
            C5 = (Application.Item(Session("Language") & " Phase"))
            C6 = (Application.Item(Session("Language") & " Actual Start"))
            C7 = (Application.Item(Session("Language") & " Proposed End"))

            ' Unlike late projects, this cutoff uses the database's getdate(), so it follows the
            ' database server's clock.
            SQLString = "Status <> 'Rejected' And Status <> 'Completed' And Status <> 'Cancelled' and ActualEndDate is NULL and ProposedEndDate < getdate()"

            With objBiz
                rsResult = .EAGet("ProjectItem", SearchCriteria, SQLString, 9999, "ProjectID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End With
        End If

        ' Awaiting approval means exactly Status 'Proposed'; results are capped at 9999 rows and
        ' ordered by descending ProjectID like the other filters.
        If Session("ProjectConsoleSearchCriteria") = "ProjectsAwaitingApproval" Then
            SearchCriteria = "ProjectID as C1, ProjectName as C2, Status as C3, Manager as C4, Owner as C5, ActualStart as C6, ProposedEnd as C7 "

            C1 = (Application.Item(Session("Language") & " ProjectID"))
            C2 = (Application.Item(Session("Language") & " Name"))
            C3 = (Application.Item(Session("Language") & " Status"))
            C4 = (Application.Item(Session("Language") & " Manager"))
            C5 = (Application.Item(Session("Language") & " Owner"))
            C6 = (Application.Item(Session("Language") & " Actual Start"))
            C7 = (Application.Item(Session("Language") & " Proposed End"))

            SQLString = "Status = 'Proposed'"

            With objBiz
                rsResult = .EAGet("Project", SearchCriteria, SQLString, 9999, "ProjectID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            End With

        End If

        ' RowsReturned feeds the "Displaying x-y Of n" label below.
        RowsReturned = rsResult.RecordCount


        'Set up and bind the datagrid

        Dim DA As New System.Data.OleDb.OleDbDataAdapter()
        Dim DS As New System.Data.DataSet()
        ' OleDbDataAdapter.Fill copies the ADO recordset's rows into a DataTable named "Results",
        ' which becomes DS.Tables(0).
        DA.Fill(DS, rsResult, "Results")
        ' Columns are rebuilt on every bind, so the captions always match the current filter and
        ' language.
        Datagrid4.Columns.Clear()


        'Set up the know columns
        ' Button column.

        C1ButtonColumn = New System.Web.UI.WebControls.ButtonColumn()
        ' C1 is a button column so the ID can be clicked; its command name is the one
        ' Datagrid4_Click tests.
        C1ButtonColumn.HeaderText = C1
        C1ButtonColumn.DataTextField = "C1"
        C1ButtonColumn.CommandName = "C1_Click"

        C1ButtonColumn.ItemStyle.ForeColor = System.Drawing.Color.Blue
        C1ButtonColumn.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(8)
        Datagrid4.Columns.Add(C1ButtonColumn)

        ' Bound column.

        C2Column = New System.Web.UI.WebControls.BoundColumn()
        C2Column.HeaderText = C2
        C2Column.DataField = "C2"
        Datagrid4.Columns.Add(C2Column)

        ' Bound column.

        C3Column = New System.Web.UI.WebControls.BoundColumn()
        C3Column.HeaderText = C3
        C3Column.DataField = "C3"
        Datagrid4.Columns.Add(C3Column)

        C4Column = New System.Web.UI.WebControls.BoundColumn()
        C4Column.HeaderText = C4
        C4Column.DataField = "C4"
        C4Column.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(125)
        Datagrid4.Columns.Add(C4Column)

        ' Bound column.

        C5Column = New System.Web.UI.WebControls.BoundColumn()
        C5Column.HeaderText = C5
        C5Column.DataField = "C5"
        Datagrid4.Columns.Add(C5Column)

        ' Bound column.

        C6Column = New System.Web.UI.WebControls.BoundColumn()
        C6Column.HeaderText = C6
        C6Column.DataField = "C6"
        Datagrid4.Columns.Add(C6Column)
        C7Column = New System.Web.UI.WebControls.BoundColumn()
        C7Column.HeaderText = C7
        C7Column.DataField = "C7"
        Datagrid4.Columns.Add(C7Column)

        ' A filter just chosen (its page cleared) starts on the first page; a saved page is
        ' restored before the bind when the result still reaches it.
        If IsNothing(Session("ProjectConsoleDatagridPage")) OrElse Session("ProjectConsoleDatagridPage") * Datagrid4.PageSize >= DS.Tables(0).Rows.Count Then
            Datagrid4.CurrentPageIndex = 0
        Else
            Datagrid4.CurrentPageIndex = Session("ProjectConsoleDatagridPage")
        End If
        Datagrid4.DataSource = DS.Tables(0)
        Datagrid4.DataBind()

        ' An empty result hides the grid and page label and shows the translated "no records"
        ' message instead.
        If Datagrid4.Items.Count = 0 Then
            PageLabel1.Visible = False
            Datagrid4.Visible = False

            NumLabel.Text = Application.Item(Session("Language") & " No Records found that meet this criteria.")
            NumLabel.Visible = True
            NumLabel.ForeColor = System.Drawing.Color.White
        Else
            PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & (Datagrid4.CurrentPageIndex + 1) & " " & Application.Item(Session("Language") & " Of") & " " & Datagrid4.PageCount

            PageLabel1.Visible = True
            PageLabel1.ForeColor = System.Drawing.Color.White

            Datagrid4.Visible = True

            ' Row numbers count ten rows per page: page index 2 gives (3*10)-9 = 21, and with 5
            ' items on it iEndRow = 21+5-1 = 25.
            iStartRow = ((Datagrid4.CurrentPageIndex + 1) * 10) - 9
            iEndRow = iStartRow + Datagrid4.Items.Count - 1

            NumLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & iStartRow & "-" & iEndRow & " " & Application.Item(Session("Language") & " Of") & " " & RowsReturned
            NumLabel.ForeColor = System.Drawing.Color.White
        End If
        DA.Dispose()

        objBiz = Nothing

ErrorHandler:
    End Sub

    Private Sub Imagebutton5_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles Imagebutton5.Click
        Session.Remove("ProjectConsoleDatagridPage")
        Session.Remove("StartNewProject")
        Session.Add("StartNewProject", "True")
        Response.Redirect("Project.aspx")

    End Sub
    ''' <summary>
    ''' Clears both the business object's cached project data and every Project* session field, so
    ''' no value from a previously opened project is carried into the next one.
    ''' </summary>
    Private Sub ClearDirtyData()

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' Uses the bizClass type directly, unlike the late-bound "EasyAccess.biz" objects used
        ' elsewhere on this page.
        Dim objBiz As New bizClass()
        With objBiz
            .ClearProjectDirtyData()
        End With
        objBiz = Nothing

        Session.Remove("ProjectID")
        Session.Remove("ProjectDBID")
        Session.Remove("ProjectName")
        Session.Remove("ProjectStatus")
        Session.Remove("ProjectPriority")
        Session.Remove("ProjectLocation")
        Session.Remove("ProjectImpact")
        Session.Remove("ProjectSLA")
        Session.Remove("ProjectComment")
        Session.Remove("ProjectOwner")
        Session.Remove("ProjectManager")
        Session.Remove("ProjectSteeringCommitteeList")
        Session.Remove("ProjectProjectPlayerList")
        Session.Remove("ProjectCommittee")
        Session.Remove("ProjectProjectPlayer")
        Session.Remove("ProjectProposedStart")
        Session.Remove("ProjectActualStart")
        Session.Remove("ProjectProposedEnd")
        Session.Remove("ProjectActualEnd")
        Session.Remove("ProjectDeadline")
        Session.Remove("ProjectAuditDate")
        Session.Remove("ProjectCompany")
        Session.Remove("ProjectBusinessUnit")
        Session.Remove("ProjectSiteDropDown")
        Session.Remove("ProjectOrganization")
        Session.Remove("ProjectDepartment")
        Session.Remove("ProjectAssignedTo")
        Session.Remove("ProjectTier1")
        Session.Remove("ProjectTier2")
        Session.Remove("ProjectTier3")
        Session.Remove("ProjectTier4")
ErrorHandler:
    End Sub

    ''' <summary>
    ''' This and Button3 set the same filter, as Button1 and Imagebutton4 do for late projects; each
    ''' clears the saved page first so the new result opens on page 0.
    ''' </summary>
    Private Sub Imagebutton1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles Imagebutton1.Click
        Session.Remove("ProjectConsoleDatagridPage")
        Session.Remove("ProjectConsoleSearchCriteria")
        Session.Add("ProjectConsoleSearchCriteria", "ProjectsAwaitingApproval")
        BindData()
    End Sub


    ''' <summary>
    ''' The only control that selects late project items.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Session.Remove("ProjectConsoleDatagridPage")
        Session.Remove("ProjectConsoleSearchCriteria")
        Session.Add("ProjectConsoleSearchCriteria", "LateProjectItems")
        BindData()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Session.Remove("ProjectConsoleDatagridPage")
        Session.Remove("ProjectConsoleSearchCriteria")
        Session.Add("ProjectConsoleSearchCriteria", "ProjectsAwaitingApproval")
        BindData()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Session.Remove("ProjectConsoleDatagridPage")
        Session.Remove("ProjectConsoleSearchCriteria")
        Session.Add("ProjectConsoleSearchCriteria", "LateProjects")
        BindData()
    End Sub

    Private Sub Imagebutton4_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles Imagebutton4.Click
        Session.Remove("ProjectConsoleDatagridPage")
        Session.Remove("ProjectConsoleSearchCriteria")
        Session.Add("ProjectConsoleSearchCriteria", "LateProjects")
        BindData()
    End Sub
    ''' <summary>
    ''' Returns the business object's permission verdict; on a caught error it returns False, the
    ''' Boolean default.
    ''' </summary>
    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        Dim objbiz As Object
        Dim bPermission As Boolean

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' LDAP logins are checked under their login type instead of the individual ID, so all LDAP
        ' agents, or all LDAP contacts, share one permission set.
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If
        objbiz = CreateObject("EasyAccess.biz")
        With objbiz
            bPermission = .CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With
        ' Assigning the function name sets the return value, so the fall-through to ErrorHandler
        ' still returns it.
        CheckPermissions = bPermission
        objbiz = Nothing
ErrorHandler:
    End Function

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub
End Class
