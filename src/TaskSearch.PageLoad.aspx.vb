Option Strict Off
Option Explicit On
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic

Partial Class TaskSearch
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Builds the task search page on every request. It checks the session, fills each empty
    ''' drop-down list from the business object, and saves or restores the search fields through the
    ''' EASrchInfo cookie or the session. It then turns the chosen fields into a SQL filter, resets
    ''' the grid when the filter or sort has changed, and binds the results.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        'Put user code to initialize the page here
        Dim LoginObj As Object
        Dim IncidentRst As ADODB.Recordset
        Dim WhereClause As String
        Dim CurrentDt As Date
        Dim NewDateString As String
        Dim SDateString As String
        Dim EDateString As String
        Dim FullEDateString As String
        Dim CookieItem As HttpCookie
        Dim AdvancedSearchString As String

        ' When Tracing is "False", any runtime error jumps to NoError at the end and the page
        ' stops without a message. Otherwise errors are raised.
        If Session("Tracing") = "False" Then
            On Error GoTo NoError
        End If

        ' Contact and LDAP-Contact logins never use this page and are sent to their console page
        ' at once.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ErrorMessage.Text = ""

        ' Request(name) also searches cookies, so this picks up the ASP.NET_SessionID cookie value
        ' when no query or form field has that name.
        CurrentSession = Request("ASP.NET_SessionID")

        ' These checks run in order: session timeout first, then the live login check, then Read
        ' permission on the Change module. Each failure redirects before any list is loaded.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        If Not StillLoggedIn() Then
            Response.Redirect("Login.aspx")
        End If

        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change") Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ' A stored LCID of zero or Nothing keeps the current session culture, so date parsing
        ' below uses whichever culture is in effect.
        If Not IsNothing(Session("LCID")) And Session("LCID") <> 0 Then
            Session.LCID = Session("LCID")
        End If

        ' The label text is looked up by language plus a fixed suffix, so English reads
        ' Application("English Task Search").
        QuickSearchLabel.Text = Application(Session("Language") & " Task Search")

        ' Tooltips and translation are applied only on the first load, because control properties
        ' survive postbacks in view state.
        If Not Page.IsPostBack Then
            LoadToolTip()
        End If


        If Session("Language") <> "English" And Not Page.IsPostBack Then
            Translate()
        End If

        ' This empty recordset is only a starting value. Each lookup below replaces it with the
        ' recordset the business object returns.
        IncidentRst = New ADODB.Recordset
        Status.ToolTip = "Please select the Status"

        ' On postback the lists come back from view state with their items, so each lookup runs
        ' only while its list is empty. Each list starts with a single blank entry, which means
        ' "no filter".
        If Status.Items.Count < 1 Then
            LoginObj = CreateObject("EasyAccess.biz")
            ' EAGet is called with a table name, a field, a filter limited to the Task module, a
            ' 9999 row limit, an order, and the caller's login details.
            IncidentRst = LoginObj.EAGet("Status", "Status", "EAModule='Task'", 9999, "Status Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Status.Items.Add(" ")
            If Not IncidentRst.EOF Then
                IncidentRst.MoveFirst()
            End If

            While Not IncidentRst.EOF
                ' DBNull values are skipped so no empty item is added after the leading blank.
                If Not IsDBNull(IncidentRst.Fields("Status").Value) Then
                    Status.Items.Add(IncidentRst.Fields("Status").Value)
                End If
                IncidentRst.MoveNext()
            End While
            IncidentRst.Close()
            LoginObj = Nothing
        End If

        If Priority.Items.Count < 1 Then
            LoginObj = CreateObject("EasyAccess.biz")
            IncidentRst = LoginObj.getPriorityList("Task", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Priority.Items.Add(" ")
            ' The priority, agent and group recordsets are sorted client side by their key field
            ' before they are read.
            IncidentRst.Sort = "PriorityID Asc"
            If Not IncidentRst.EOF Then
                IncidentRst.MoveFirst()
            End If

            While Not IncidentRst.EOF
                If Not IsDBNull(IncidentRst.Fields("PriorityID").Value) Then
                    Priority.Items.Add(IncidentRst.Fields("PriorityID").Value)
                End If
                IncidentRst.MoveNext()
            End While
            IncidentRst.Close()
            LoginObj = Nothing
        End If

        If Implementor.Items.Count < 1 Then
            LoginObj = CreateObject("EasyAccess.biz")
            ' Implementor and ImplementorManager are both filled from the same agent list, each
            ' with its own blank entry first.
            IncidentRst = LoginObj.getAgents(Session("LoginType"), Session("LoginID"), Session.SessionID)
            Implementor.Items.Add(" ")
            IncidentRst.Sort = "AgentID Asc"
            If Not IncidentRst.EOF Then
                IncidentRst.MoveFirst()
            End If

            While Not IncidentRst.EOF
                If Not IsDBNull(IncidentRst.Fields("AgentID").Value) Then
                    Implementor.Items.Add(IncidentRst.Fields("AgentID").Value)
                End If
                IncidentRst.MoveNext()
            End While
            IncidentRst.Close()
            LoginObj = Nothing
        End If

        If ImplementorManager.Items.Count < 1 Then
            LoginObj = CreateObject("EasyAccess.biz")
            IncidentRst = LoginObj.getAgents(Session("LoginType"), Session("LoginID"), Session.SessionID)
            ImplementorManager.Items.Add(" ")
            IncidentRst.Sort = "AgentID Asc"
            If Not IncidentRst.EOF Then
                IncidentRst.MoveFirst()
            End If

            While Not IncidentRst.EOF
                If Not IsDBNull(IncidentRst.Fields("AgentID").Value) Then
                    ImplementorManager.Items.Add(IncidentRst.Fields("AgentID").Value)
                End If
                IncidentRst.MoveNext()
            End While
            IncidentRst.Close()
            LoginObj = Nothing
        End If

        If ImplementorGroup.Items.Count < 1 Then
            LoginObj = CreateObject("EasyAccess.biz")
            IncidentRst = LoginObj.getGroupNameList(Session("LoginType"), Session("LoginID"), Session.SessionID)
            ImplementorGroup.Items.Add(" ")
            IncidentRst.Sort = "GroupName Asc"
            If Not IncidentRst.EOF Then
                IncidentRst.MoveFirst()
            End If

            While Not IncidentRst.EOF
                If Not IsDBNull(IncidentRst.Fields("GroupName").Value) Then
                    ImplementorGroup.Items.Add(IncidentRst.Fields("GroupName").Value)
                End If
                IncidentRst.MoveNext()
            End While
            IncidentRst.Close()
            LoginObj = Nothing
        End If

        If Risk.Items.Count < 1 Then
            Risk.Items.Add(" ")
            LoginObj = CreateObject("EasyAccess.biz")
            IncidentRst = LoginObj.eaget("Risk", "Risk", "EAModule='Task'", 9999, "Risk Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not IncidentRst.EOF Then
                IncidentRst.MoveFirst()
            End If

            While Not IncidentRst.EOF
                Risk.Items.Add(New ListItem(IncidentRst.Fields("Risk").Value))
                IncidentRst.MoveNext()
            End While
            IncidentRst.Close()
            LoginObj = Nothing
        End If

        If Product.Items.Count < 1 Then
            Product.Items.Add(" ")
            LoginObj = CreateObject("EasyAccess.biz")
            ' Products are limited to the Change module (or to rows with no module) and to rows
            ' with no company or with a company whose group the login belongs to. The login's
            ' quotes are doubled, so o'neil becomes o''neil. The trailing Group by lists each
            ' product once.
            IncidentRst = LoginObj.EAGet("Categorizations", "Product", "(EAModule = 'Change' or EAModule = '' or EAModule is Null) and ((Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))  Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not IncidentRst.EOF Then
                IncidentRst.MoveFirst()
            End If

            While Not IncidentRst.EOF
                Product.Items.Add(IncidentRst.Fields("Product").Value)
                IncidentRst.MoveNext()
            End While
            IncidentRst.Close()
            LoginObj = Nothing
        End If

        If Impact.Items.Count < 1 Then
            Impact.Items.Add(" ")
            LoginObj = CreateObject("EasyAccess.biz")
            IncidentRst = LoginObj.eaget("Impact", "Impact", "EAModule='Task'", 9999, "Impact Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not IncidentRst.EOF Then
                IncidentRst.MoveFirst()
            End If

            While Not IncidentRst.EOF
                Impact.Items.Add(New ListItem(IncidentRst.Fields("Impact").Value))
                IncidentRst.MoveNext()
            End While
            IncidentRst.Close()
            LoginObj = Nothing
        End If

        ' SortBy and SortOrder are filled in code once. Index 5 selects TaskID and index 0 selects
        ' Descending as the defaults.
        If SortBy.Items.Count < 1 Then
            SortBy.Items.Add("Implementor")
            SortBy.Items.Add("ImplementorGroup")
            SortBy.Items.Add("ContactID")
            SortBy.Items.Add("ContactPhone")
            SortBy.Items.Add("CompanyName")
            SortBy.Items.Add("TaskID")
            SortBy.Items.Add("Priority")
            SortBy.Items.Add("StartDate")
            SortBy.Items.Add("Status")
            SortBy.SelectedIndex = 5
            SortOrder.Items.Add("Descending")
            SortOrder.Items.Add("Ascending")
            SortOrder.SelectedIndex = 0
        End If

        ' There are three paths. A postback writes the fields to the cookie or expires it. A
        ' return from another page (GoneOut) restores the fields from the session. A fresh load
        ' restores them from the cookie.
        If IsPostBack Then
            CookieItem = Request.Cookies("EASrchInfo")
            If SaveSrchCheckBox.Checked Then
                If CookieItem Is Nothing Then
                    ' A new cookie gets only the fields that are not blank. The sort indexes are
                    ' always stored.
                    CookieItem = New HttpCookie("EASrchInfo")

                    If Not IsNothing(Priority.SelectedItem.Value) And Not Trim(Priority.SelectedItem.Value) = "" Then
                        CookieItem.Values.Add("Priority", Priority.SelectedItem.Value)
                    End If

                    If Not IsNothing(Implementor.SelectedItem.Value) And Not Trim(Implementor.SelectedItem.Value) = "" Then
                        CookieItem.Values.Add("AssignedTo", Implementor.SelectedItem.Value)
                    End If

                    If Not IsNothing(SDate.Text) And Not Trim(SDate.Text) = "" Then
                        CookieItem.Values.Add("SDate", SDate.Text)
                    End If

                    If Not IsNothing(EDate.Text) And Not Trim(EDate.Text) = "" Then
                        CookieItem.Values.Add("EDate", EDate.Text)
                    End If

                    If Not IsNothing(AdvancedSearchCriteria.Text) And Not Trim(AdvancedSearchCriteria.Text) = "" Then
                        CookieItem.Values.Add("TaskAdvCriteria", AdvancedSearchCriteria.Text)
                    End If

                    CookieItem.Values.Add("SortBy", SortBy.SelectedIndex)
                    CookieItem.Values.Add("SortOrder", SortOrder.SelectedIndex)

                    ' Date.MaxValue makes the cookie persistent, so saved criteria outlive the
                    ' browser session.
                    CookieItem.Expires = Date.MaxValue
                    Response.Cookies.Add(CookieItem)
                Else

                    ' An existing cookie is updated in place. A field that is now blank has its
                    ' key removed rather than stored empty.
                    If IsNothing(Priority.SelectedItem.Value) Or Trim(Priority.SelectedItem.Value) = "" Then
                        CookieItem.Values.Remove("Priority")
                    Else
                        CookieItem.Values.Set("Priority", Priority.SelectedItem.Value)
                    End If

                    If IsNothing(Implementor.SelectedItem.Value) Or Trim(Implementor.SelectedItem.Value) = "" Then
                        CookieItem.Values.Remove("AssignedTo")
                    Else
                        CookieItem.Values.Set("AssignedTo", Implementor.SelectedItem.Value)
                    End If

                    If IsNothing(SDate.Text) Or Trim(SDate.Text) = "" Then
                        CookieItem.Values.Remove("SDate")
                    Else
                        CookieItem.Values.Set("SDate", SDate.Text)
                    End If

                    If IsNothing(EDate.Text) Or Trim(EDate.Text) = "" Then
                        CookieItem.Values.Remove("EDate")
                    Else
                        CookieItem.Values.Set("EDate", EDate.Text)
                    End If

                    If IsNothing(AdvancedSearchCriteria.Text) Or Trim(AdvancedSearchCriteria.Text) = "" Then
                        CookieItem.Values.Remove("TaskAdvCriteria")
                    Else
                        CookieItem.Values.Set("TaskAdvCriteria", AdvancedSearchCriteria.Text)
                    End If

                    CookieItem.Values.Set("SortBy", SortBy.SelectedIndex)
                    CookieItem.Values.Set("SortOrder", SortOrder.SelectedIndex)

                    CookieItem.Expires = Date.MaxValue
                    Response.Cookies.Set(CookieItem)
                End If
            ElseIf Not CookieItem Is Nothing Then
                ' Unticking the save box with a cookie present expires the cookie now, so the
                ' browser drops the saved search.
                CookieItem.Expires = Now()
                Response.Cookies.Set(CookieItem)
            End If
        ElseIf Session("GoneOut") = "True" Then
            ' FindByValue returns Nothing when the value is not in the list, and IndexOf then
            ' gives -1, which leaves nothing selected.
            Priority.SelectedIndex = Priority.Items.IndexOf(Priority.Items.FindByValue(Session("Priority")))
            Implementor.SelectedIndex = Implementor.Items.IndexOf(Implementor.Items.FindByValue(Session("AssignedTo")))
            SDate.Text = Session("SDate")
            EDate.Text = Session("EDate")
            AdvancedSearchCriteria.Text = Session("Advanced")
        Else
            CookieItem = Request.Cookies("EASrchInfo")
            If Not CookieItem Is Nothing Then
                ' The cookie's presence alone ticks the save box, so the next postback keeps
                ' updating the cookie.
                SaveSrchCheckBox.Checked = True

                If Not CookieItem.Values("Priority") Is Nothing And Not Trim(CookieItem.Values("Priority")) = "" Then
                    Priority.SelectedIndex = Priority.Items.IndexOf(Priority.Items.FindByValue(CookieItem.Values("Priority")))
                End If

                If Not CookieItem.Values("AssignedTo") Is Nothing And Not Trim(CookieItem.Values("AssignedTo")) = "" Then
                    Implementor.SelectedIndex = Implementor.Items.IndexOf(Implementor.Items.FindByValue(CookieItem.Values("AssignedTo")))
                End If

                If Not CookieItem.Values("SDate") Is Nothing And Not Trim(CookieItem.Values("SDate")) = "" Then
                    SDate.Text = CookieItem.Values("SDate")
                End If

                If Not CookieItem.Values("EDate") Is Nothing And Not Trim(CookieItem.Values("EDate")) = "" Then
                    EDate.Text = CookieItem.Values("EDate")
                End If

                If Not CookieItem.Values("TaskAdvCriteria") Is Nothing And Not Trim(CookieItem.Values("TaskAdvCriteria")) = "" Then
                    AdvancedSearchCriteria.Text = CookieItem.Values("TaskAdvCriteria")
                End If

                ' The sort indexes come back as strings and are converted by late binding under
                ' Option Strict Off.
                SortBy.SelectedIndex = CookieItem.Values("SortBy")
                SortOrder.SelectedIndex = CookieItem.Values("SortOrder")
            Else
                SaveSrchCheckBox.Checked = False
            End If
        End If

        ' Each selected field adds one condition, joined with And. The first condition has no
        ' leading And.
        WhereClause = ""
        If Trim(Priority.SelectedItem.Value) <> "" Then
            If WhereClause = "" Then
                ' Val turns the priority text into a number, so "2" gives "Priority = 2" and text
                ' that is not numeric gives 0.
                WhereClause = "Priority = " & Val(Priority.SelectedItem.Value)
            Else
                WhereClause = WhereClause & " And Priority = " & Val(Priority.SelectedItem.Value)
            End If
        End If

        If Trim(Implementor.SelectedItem.Value) <> "" Then
            If WhereClause = "" Then
                WhereClause = "Implementor = '" & Replace(Implementor.SelectedItem.Value, "'", "''") & "'"
            Else
                WhereClause = WhereClause & " And Implementor = '" & Replace(Implementor.SelectedItem.Value, "'", "''") & "'"
            End If
        End If

        ' The date filter is built only when at least one date box has text. If either box holds
        ' text that is not a valid date, no date condition is added at all.
        If SDate.Text <> "" Or EDate.Text <> "" Then
            If Not IsNothing(SDate) Then
                If Not IsDate(SDate.Text) And SDate.Text <> "" Then
                End If
            End If

            If Not IsNothing(EDate) Then
                If Not IsDate(EDate.Text) And EDate.Text <> "" Then
                End If
            End If

            If IsNothing(EDate) Then
                ' An empty end date falls back to the end of 2039 and an empty start date to the
                ' start of 1990. This makes a one-sided range open at the other end.
                FullEDateString = "2039-12-31" & " 00:00:01"
            Else
                If EDate.Text = "" Then
                    FullEDateString = "2039-12-31" & " 00:00:01"
                Else
                    FullEDateString = EDate.Text
                End If
            End If

            If IsNothing(SDate) Then
                NewDateString = "1990-01-01" & " 23:59:59:"
            Else
                If SDate.Text = "" Then
                    NewDateString = "1990-01-01" & " 23:59:59"
                Else
                    NewDateString = SDate.Text
                End If
            End If

            'If the User entered a valid Start and/or End date (ie: July 17 and July 18) Then  
            '   override the time selection.  The start date will begin at 12:00am and the end
            '   date will end at 11:59:59pm of that day.  If the start and end date are the
            '   same value, then these values represent the time range between 12:00:00 am -
            '   11:59:59pm of that day.
            If ((IsDate(SDate.Text) Or SDate.Text = "") And (IsDate(EDate.Text) Or EDate.Text = "")) Then
                ' Only the date part of each value is kept. The start becomes year-month-day
                ' 00:00:01 and the end becomes year-month-day 23:59:59, with months and days
                ' written without zero padding.
                CurrentDt = CDate(NewDateString)

                SDateString = CStr(DateAndTime.Year(CurrentDt)) & "-" & CStr(DateAndTime.Month(CurrentDt)) & "-" & CStr(DateAndTime.Day(CurrentDt)) & " 00:00:01"
                NewDateString = SDateString

                CurrentDt = CDate(FullEDateString)
                EDateString = CStr(DateAndTime.Year(CurrentDt)) & "-" & CStr(DateAndTime.Month(CurrentDt)) & "-" & CStr(DateAndTime.Day(CurrentDt)) & " 23:59:59"
                FullEDateString = EDateString
                ' The boundaries are quoted strings compared against StartDate, so the database
                ' must accept the unpadded year-month-day format.
                If WhereClause = "" Then
                    WhereClause = "StartDate >= '" & NewDateString & "' And StartDate <= '" & FullEDateString & "'"
                Else
                    WhereClause = WhereClause & " And StartDate >= '" & NewDateString & "' And StartDate <= '" & FullEDateString & "'"
                End If
            End If
        End If

        ' The advanced text is appended exactly as typed, wrapped in an And, after all the field
        ' conditions.
        If Not IsNothing(AdvancedSearchCriteria.Text) And Trim(AdvancedSearchCriteria.Text) <> "" Then
            If Len(WhereClause) < 1 Then
                WhereClause = AdvancedSearchCriteria.Text
            Else
                WhereClause = WhereClause & " And " & AdvancedSearchCriteria.Text
            End If
        End If

        ' Right after login, an empty filter becomes "1=2", which matches no rows, so the grid
        ' starts empty instead of listing every task.
        If Session("JustLoggedIn") = "True" Then
            ' This was a page forward or a Case was commited.  we want to default the Advance
            ' if there is no where clause entered.  If the user has set a SRC.
            If WhereClause = "" Then
                If Session("GoneOut") = "True" Then
                    WhereClause = "1=2"
                Else
                    WhereClause = "1=2"
                End If
            End If

            Session.Remove("JustLoggedIn")
            Session.Add("JustLoggedIn", "False")

            ' The stored criteria are set to "1=2" with an empty sort, so the comparison below
            ' treats the next real search as a change.
            Session.Remove("gbl_TaskSearchCriteriaString")
            Session.Add("gbl_TaskSearchCriteriaString", "1=2")
            Session.Remove("gbl_TaskSortByField")
            Session.Add("gbl_TaskSortByField", "")
            Session.Remove("gbl_TaskSortByOrder")
            Session.Add("gbl_taskSortByOrder", "")
        End If

        ' Contact logins are also limited to rows carrying their own contact ID.
        If Session("LoginType") = "Contact" Then
            If Len(WhereClause) < 1 Then
                WhereClause = "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'"
            Else
                WhereClause = WhereClause & " And ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'"
            End If
        End If

        ' The grid is emptied and hidden when the user did not come back from another page and the
        ' filter or sort differs from the stored values. A change of sort field away from
        ' CompanyName, or to Department, does not count. Sort order compares only three letters,
        ' so "Descending" matches "Desc".
        If Session("GoneOut") <> "True" And (Session("gbl_TaskSearchCriteriaString") <> WhereClause Or (Session("gbl_TaskSortByField") <> SortBy.SelectedItem.Text And (Session("gbl_TaskSortByField") <> "CompanyName" And SortBy.SelectedItem.Text <> "Department")) Or Left(CType(Session("gbl_TaskSortByOrder"), String), 3) <> Left(SortOrder.SelectedItem.Text, 3)) Then
            DataGrid1.DataSource = Nothing
            ' The saved page index is applied before the empty bind, so paging resumes where the
            ' user left off.
            DataGrid1.CurrentPageIndex = Session("TaskSearchDatagridPage")
            DataGrid1.DataBind()
            PageLabel1.Text = ""
            PageLabel1.Visible = False
            DataGrid1.Visible = False
        End If

        If Session("OpenTaskRedirect") = "True" Then
            If Session("LoginType") = "Agent" Then
                ' This redirect replaces the whole filter. Agents see open tasks they implement,
                ' and everyone else sees open tasks for their contact ID. Closed and Resolved
                ' count as not open.
                WhereClause = "Implementor = '" & Replace(Session("LoginID"), "'", "''") & "' And (Status <> 'Closed' and Status <> 'Resolved')"
            Else
                WhereClause = "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "' And (Status <> 'Closed' and Status <> 'Resolved')"
            End If

            DataGrid1.DataSource = Nothing
            ' The index is set to 0 first so the empty bind cannot fail on an out-of-range page,
            ' and then the saved page is restored.
            DataGrid1.CurrentPageIndex = 0
            DataGrid1.DataBind()

            If Not IsNothing(Session("TaskSearchDatagridPage")) Then
                DataGrid1.CurrentPageIndex = Session("TaskSearchDatagridPage")
            End If

            Session.Remove("gbl_TaskSearchCriteriaString")
            ' The stored criteria and sort are updated here so the next request does not see this
            ' redirect's filter as a change.
            Session.Add("gbl_TaskSearchCriteriaString", WhereClause)
            Session.Remove("gbl_TaskSortByField")
            Session.Add("gbl_TaskSortByField", "IncidentID")
            Session.Remove("gbl_TaskSortByOrder")
            Session.Add("gbl_TaskSortByOrder", "Desc")
        End If

        If Session("Priority1Redirect") = "True" Then
            If Session("LoginType") = "Agent" Then
                WhereClause = "Priority = 1 And (Status <> 'Closed' and Status <> 'Resolved')"
            Else
                WhereClause = "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "' And (Status <> 'Closed' and Status <> 'Resolved') And Priority = 1"
            End If

            ' The flag is reset to "False" after use, so the priority 1 filter applies on only one
            ' request.
            Session.Remove("Priority1Redirect")
            Session.Add("Priority1Redirect", "False")
        End If

        ' The current sort is stored for the change check on the next request.
        Session.Remove("gbl_TaskSortByField")
        Session.Add("gbl_TaskSortByField", SortBy.SelectedItem.Text)
        Session.Remove("gbl_TaskSortByOrder")
        Session.Add("gbl_TaskSortByOrder", SortOrder.SelectedItem.Text)

        ' GoneOut is cleared so the next load follows the normal cookie or postback path.
        Session.Remove("GoneOut")
        Session.Add("GoneOut", "False")

        If Not IsNothing(AdvancedSearchCriteria.Text) And Trim(AdvancedSearchCriteria.Text) <> "" Then

            ' Check the Advanced Criteria
            AdvancedSearchString = AdvancedSearchCriteria.Text & " and 1=2"

            LoginObj = CreateObject("EasyAccess.biz")

            ' The text must pass both the local check and the business object's check. OrElse
            ' skips the remote call when the local check already fails.
            If Not IsPlainCriteria(AdvancedSearchCriteria.Text) OrElse Not LoginObj.CheckCriteria("Task", AdvancedSearchString, Session("LoginType"), Session("LoginID"), Session.SessionID) Then
                ' The error is sent as a VBScript MsgBox inside the label, with a translated
                ' message and the session's box title. The method then exits before binding, so
                ' the grid is not refreshed.
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " The Advanced Search Criteria is invalid. Please specify valid SQL Where clause syntax.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If

        Session.Remove("InitialLoad")
        Session.Add("InitialLoad", "False")

        SetLoginView()

        ' The referring page is recorded only on the first load, so postbacks to this page do not
        ' overwrite it.
        If Not Page.IsPostBack And Not Request.UrlReferrer Is Nothing Then
            Session.Remove("LastPage")
            Session.Add("LastPage", Request.UrlReferrer.ToString())
        End If

        BindData()

        ' The results timestamp is reset only on a fresh load, not on postbacks.
        If Not Page.IsPostBack Then
            Session.Remove("TaskSearchResultsTimestamp")
            Session.Add("TaskSearchResultsTimestamp", Now)
        End If

        ' The jump skips the NoError label. Both labels sit at the end, so success and a trapped
        ' error leave the method the same way.
        GoTo AllDone
NoError:
AllDone:
    End Sub

End Class
