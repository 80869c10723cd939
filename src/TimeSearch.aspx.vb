Option Strict Off
Imports ADODB
Imports System.Data.OleDb
Imports System.IO
Imports System.Drawing
Imports CrystalDecisions.Web
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Math
Imports System.Globalization
Imports System.Threading

Partial Class TimeSearch
    Inherits System.Web.UI.Page

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ErrorMessage.Text = ""
        ' A missing LoggedIn key means the session expired or was never set up. The redirect
        ' passes a flag in the query string and ends this request.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        ' Setting Session.LCID switches the culture for this request before IsDate and CDate read
        ' the date boxes, so typed dates are parsed in the user's locale. A stored zero is skipped
        ' and the server default stays in force.
        If Not IsNothing(Session("LCID")) Then
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If

        ' StillLoggedIn gives False for a missing, null or logged-out agent status. It also gives
        ' False when its own error trap fires, and each of these cases sends the user back to the
        ' login page.
        If StillLoggedIn() = False Then
            Response.Redirect("Login.aspx")
        End If

        If Page.IsPostBack = False Then
            ' Only the first GET records the referring URL, because on a postback the referrer
            ' would be this page itself.
            Session.Remove("LastPage")
            If Not Request.UrlReferrer Is Nothing Then Session.Add("LastPage", Request.UrlReferrer.ToString)
        End If
        If Page.IsPostBack = False Then
            LoadToolTip()
        End If
        ' Captions are translated once, on first load, and the controls' view state keeps them on
        ' postbacks.
        If Session("Language") <> "English" And Not Page.IsPostBack Then
            Translate()
        End If
        Dim MyRecordset As New ADODB.Recordset
        Dim RowsSelected As String
        ' Management users get the full agent list. It is loaded only while the list is empty, so
        ' on postbacks the items and the selection come back from view state. The blank first
        ' entry starts with no agent chosen, and BindData returns early while it is selected
        ' unless show-today mode is on.
        If Session("IsManagement") = True Then
            If Agents.Items.Count < 1 Then
                Agents.Items.Clear()
                Dim BlankEntry As String = " "
                Agents.Items.Add(BlankEntry)
                Dim DBObject
                DBObject = CreateObject("EasyAccess.biz")
                MyRecordset = DBObject.getAgentList(Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not MyRecordset.EOF Then
                    ' Sorting the recordset itself puts the agent IDs in ascending order before
                    ' they are copied into the list.
                    MyRecordset.Sort = "AgentID Asc"
                    MyRecordset.MoveFirst()
                    Do While Not MyRecordset.EOF
                        Agents.Items.Add(MyRecordset.Fields("AgentID").Value)
                        MyRecordset.MoveNext()
                    Loop
                End If
                MyRecordset.Close()
                DBObject = Nothing
            End If
        Else
            ' Other users always get exactly one entry. The blank item is added and its text is
            ' then replaced by the login ID, so their own ID is the selected agent on every
            ' request. This relies on the list reporting its first entry as the selected item when
            ' nothing else has been chosen.
            Agents.Items.Clear()
            Dim BlankEntry As String = " "
            Agents.Items.Add(BlankEntry)
            BlankEntry = Session("LoginID")
            Agents.SelectedItem.Text = CType(BlankEntry, String)
        End If
        RowsSelected = ""
        Dim cn As String
        ' The date boxes are checked only when at least one of them holds text. An empty box
        ' passes. A non-empty box that IsDate rejects puts a message script on the page and
        ' returns before BindData, so the grid is not rebound on this request.
        If SDate.Text <> "" Or EDate.Text <> "" Then
            If Not IsNothing(SDate) Then
                If Not IsDate(SDate.Text) And SDate.Text <> "" Then
                    ' The message key is the session language, a space, then the English sentence.
                    ' For example, a Language of French looks up the Application entry named
                    ' "French The Start date is not a proper Date format...". The result is
                    ' wrapped in a client-side VBScript MsgBox that uses the session's dialog
                    ' title.
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Start date is not a proper Date format. Please select a date using the Calendar.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If
            If Not IsNothing(EDate) Then
                If Not IsDate(EDate.Text) And EDate.Text <> "" Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The End date is not a proper Date format. Please select a date using the Calendar.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If
            Dim ed As String
            Dim sd As String
            If IsNothing(EDate) Then
                ed = "2039-12-31 00:00:01"
            Else
                If EDate.Text = "" Then
                    ed = "2039-12-31 00:00:01"
                Else
                    ed = EDate.Text
                End If

            End If
            If IsNothing(SDate) Then
                sd = "1990-01-01 23:59:59:"
            Else
                If SDate.Text = "" Then
                    sd = "1990-01-01 23:59:59"
                Else
                    sd = SDate.Text
                End If

            End If
            Dim EnteredEndDate As Date
            Dim EnteredStartDate As Date
            Dim DateCriteriaBegin As String
            Dim DateCriteriaEnd As String
            EnteredStartDate = sd
            DateCriteriaBegin = CType(Year(EnteredStartDate), String) & "-" & CType(Month(EnteredStartDate), String) & "-" & CType(Day(EnteredStartDate), String) & " 00:00:01"
            sd = DateCriteriaBegin
            EnteredEndDate = ed
            DateCriteriaEnd = CType(Year(EnteredEndDate), String) & "-" & CType(Month(EnteredEndDate), String) & "-" & CType(Day(EnteredEndDate), String) & " 23:59:59"
            ed = DateCriteriaEnd
            If RowsSelected = "" Then
                cn = "StartDate >= '" & sd & "' And " & "StartDate <= '" & ed & "'"
            Else
                cn = RowsSelected & " And " & "StartDate >= '" & sd & "' And " & "StartDate <= '" & ed & "'"
            End If
        End If
        ' JustLoggedIn marks the first load after login. It is set to False here, and the stored
        ' criteria and sort settings are reset. From then on BindData's empty-result check, which
        ' looks for stored criteria starting with 1=2, sees 1=1 and shows its "not found" text.
        If Session("JustLoggedIn") = "True" Then
            If cn = "" Then
                If Session("GoneOut") = "True" Then
                    cn = "1=1"
                Else
                    cn = "1=2"
                End If
            End If
            Session.Remove("JustLoggedIn")
            Session.Add("JustLoggedIn", "False")
            Session.Remove("gbl_SearchCriteriaString")
            Session.Add("gbl_SearchCriteriaString", "1=1")
            Session.Remove("gbl_SortByField")
            Session.Add("gbl_SortByField", "")
            Session.Remove("gbl_SortByOrder")
            Session.Add("gbl_SortByOrder", "")
        Else
            If cn = "" Then
                cn = "1=1"
            End If
        End If
        If Session("LoginType") = "Contact" Then
            If Len(cn) < 1 Then
                cn = "ContactID = '" & Replace(CStr(Session("LoginID")), "'", "''") & "'"
            Else
                cn = cn & " And ContactID = '" & Replace(CStr(Session("LoginID")), "'", "''") & "'"
            End If
        End If

        SetLoginView()
        If Page.IsPostBack = False Then
            Session.Remove("LastPage")
            If Not Request.UrlReferrer Is Nothing Then Session.Add("LastPage", Request.UrlReferrer.ToString)
        End If
        ' BindData runs on every load, postbacks included. A click handler that also calls
        ' BindData therefore binds the grid a second time in the same request, this time with the
        ' handler's changes applied.
        BindData()
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Each caption is looked up in Application state under the key "&lt;Language&gt; &lt;English
    ''' text&gt;", the same scheme as the error messages. Change is assigned twice, and the later
    ''' Reported Hours lookup is the caption that remains. A key with no entry sets the text to
    ''' Nothing, which displays as empty.
    ''' </summary>
    Private Sub Translate()
        SearchButton.Text = Application.Item(Session("Language") & " Search")
        Change.Text = Application.Item(Session("Language") & " Time Entries")
        Button1.Text = Application.Item(Session("Language") & " Time Codes")
        QuickSearchLabel.Text = Application.Item(Session("Language") & " Time Entry Search")
        Label1.Text = Application.Item(Session("Language") & " Select Agent")
        StartDateLabel.Text = Application.Item(Session("Language") & " Start Date")
        EndDateLabel.Text = Application.Item(Session("Language") & " End Date")
        ShowToday.Text = Application.Item(Session("Language") & " Show My Hours For Today")
        QuickSearch.Text = Application.Item(Session("Language") & " Search")
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        Logout.Text = Application.Item(Session("Language") & " Logout")
        TimeScheduling.Text = Application.Item(Session("Language") & " Calendar")
        Change.Text = Application.Item(Session("Language") & " Reported Hours")
        DayTimer.Text = Application.Item(Session("Language") & " Day Timer")
        PrintTimesheet.Text = Application.Item(Session("Language") & " Print Monthly Timesheet")
        PrintDetailReport.Text = Application.Item(Session("Language") & " Print Detailed Activity Report")
    End Sub

    ''' <summary>
    ''' Tooltips are assigned only when the language is English. Because this runs only on first
    ''' load, view state carries them across postbacks.
    ''' </summary>
    Private Sub LoadToolTip()
        If Session("Language") = "English" Then
            QuickSearch.ToolTip = "Click here to perform the Search"
            SearchButton.ToolTip = "Current Page - Search Time Entries"
            StartDateLabel.ToolTip = "Please select the Start date to search for"
            EndDateLabel.ToolTip = "Please select the End date to search for "
            SDate.ToolTip = "Please select the Start date to search for"
            EDate.ToolTip = "Please select the End date to search for"
            DataGrid1.ToolTip = "Click on a Date to view all Time Entries for that day"
        End If
    End Sub

    ''' <summary>
    ''' This handler runs after Page_Load has already bound the grid once. It rejects a missing or
    ''' blank agent, turns off show-today mode so BindData uses the date boxes again, puts the agent
    ''' in the heading and rebinds.
    ''' </summary>
    Private Sub QuickSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuickSearch.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If IsNothing(Agents.SelectedItem) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select an Agent.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Trim(Agents.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select an Agent.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        Session.Remove("ShowToday")
        QuickSearchLabel.Text = Application.Item(Session("Language") & " Time Entry Search for") & " " & Agents.SelectedItem.Text
        ' The warning is hidden only when both date boxes are filled. If either box is empty, the
        ' warning keeps its current visibility; for example, a start date with no end date leaves
        ' it as it was.
        If EDate.Text = "" Or SDate.Text = "" Then
        Else
            WarningLabel.Visible = False
        End If
        BindData()

ErrorHandler:
    End Sub

    ''' <summary>
    ''' The user must hold Incident read permission, checked with single quotes doubled in the login
    ''' ID. The stored sort words Ascending and Descending are then rewritten as Asc and Desc before
    ''' rebinding. Any other stored value is left unchanged.
    ''' </summary>
    Sub PopulateTable()
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have Incident Read Permission.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Session("gbl_SortByOrder") = "Ascending" Then
            Session.Remove("gbl_SortByOrder")
            Session.Add("gbl_SortByOrder", "Asc")
        End If
        If Session("gbl_SortByOrder") = "Descending" Then
            Session.Remove("gbl_SortByOrder")
            Session.Add("gbl_SortByOrder", "Desc")
        End If
        BindData()
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Empties both date boxes, binds the grid to Nothing so it has no rows, returns it to the
    ''' first page, and hides the paging and count labels.
    ''' </summary>
    Private Sub ClearButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SDate.Text = ""
        EDate.Text = ""
        DataGrid1.DataSource = Nothing
        DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataBind()
        PageLabel1.Text = ""
        PageLabel1.Visible = False
        DataGrid1.Visible = False
        NumFoundLabel.Text = ""
    End Sub

    ''' <summary>
    ''' LDAP logins are checked under a fixed shared name instead of the passed ID, so every LDAP
    ''' agent, or every LDAP contact, gets the same answer. The result comes from the data object.
    ''' If an error is trapped, the function returns the Boolean default False, which denies the
    ''' permission.
    ''' </summary>
    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If
        Dim DBObject
        DBObject = CreateObject("EasyAccess.biz")
        Dim HasPermission As Boolean = DBObject.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        CheckPermissions = HasPermission
        DBObject = Nothing
        Exit Function
ErrorHandler:
    End Function

    Public Function SetLoginView()
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        If Session("LoginType") = "Contact" Then
        Else
        End If
ErrorHandler:
    End Function

    ''' <summary>
    ''' Changing pages only sets the new index. BindData then rebuilds the scratch tables and
    ''' rebinds, so every page change runs all of the queries again.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        BindData()
    End Sub

    ''' <summary>
    ''' Handles the date button column that BindData creates with the command name TimeDate_Click.
    ''' The clicked row's data key is stored for the reported-hours page. In show-today mode the
    ''' agent is not copied from the list, because BindData has already stored the login ID as
    ''' TimeSearchAgent.
    ''' </summary>
    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

        If e.CommandName = "TimeDate_Click" Then

            Dim RecordID As String = DataGrid1.DataKeys(CInt(e.Item.ItemIndex))
            Session.Remove("RecordLockTimeEntryDate")
            Session.Add("RecordLockTimeEntryDate", RecordID)

            If IsNothing(Session("ShowToday")) Then
                Session.Remove("TimeSearchAgent")
                Session.Add("TimeSearchAgent", Agents.SelectedItem.Text)
            End If
            Response.Redirect("TimeReportedHours.aspx")
        End If
    End Sub

    ''' <summary>
    ''' Builds a per-day hours summary in four stages. First it works out the date bounds and agent
    ''' filters. Next it clears this login's rows from the two scratch tables. It then copies one
    ''' row per source record, from the time entries and six worklog tables, into TimeEntryData as
    ''' login ID, day and hours. Finally it totals hours per day into TimeEntryDataSummary and binds
    ''' that table to the grid. Scratch rows are keyed only by login ID.
    ''' </summary>
    Sub BindData()
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim DBObject
        Dim MyRecordset As New ADODB.Recordset
        Dim ed As String
        ' With no end date, the upper bound is a fixed far-future day, so the search has no
        ' practical end.
        If IsNothing(EDate) Then
            ed = "2039-12-31 23:59:59"
        Else
            If EDate.Text = "" Then
                ed = "2039-12-31 23:59:59"
            Else
                ed = EDate.Text
            End If

        End If
        Dim sd As String
        Dim MonthAgo As Date
        ' With no start date, the lower bound is one month before now. DateAdd keeps the day of
        ' the month when it exists and otherwise uses the last day of the earlier month, so a day
        ' 31 following a 30-day month maps to day 30.
        If IsNothing(SDate) Then
            MonthAgo = DateAdd(DateInterval.Month, -1, Now)
            sd = Year(MonthAgo) & "-" & Month(MonthAgo) & "-" & Day(MonthAgo) & " 00:00:01"
        Else
            If SDate.Text = "" Then
                MonthAgo = DateAdd(DateInterval.Month, -1, Now)
                sd = Year(MonthAgo) & "-" & Month(MonthAgo) & "-" & Day(MonthAgo) & " 00:00:01"
            Else
                sd = SDate.Text
            End If

        End If
        Dim EnteredEndDate As Date
        Dim EnteredStartDate As Date
        Dim DateCriteriaBegin As String
        Dim DateCriteriaEnd As String
        ' Both bounds are parsed again and rebuilt as whole days without zero padding. A start
        ' that parses to year Y, month 3, day 5 becomes "Y-3-5 00:00:01", and an end on that day
        ' becomes "Y-3-5 23:59:59". Text that cannot be converted raises an error here, and when
        ' that error is trapped the method simply ends.
        EnteredStartDate = sd
        DateCriteriaBegin = CType(Year(EnteredStartDate), String) & "-" & CType(Month(EnteredStartDate), String) & "-" & CType(Day(EnteredStartDate), String) & " 00:00:01"
        sd = DateCriteriaBegin
        EnteredEndDate = ed
        DateCriteriaEnd = CType(Year(EnteredEndDate), String) & "-" & CType(Month(EnteredEndDate), String) & "-" & CType(Day(EnteredEndDate), String) & " 23:59:59"
        ed = DateCriteriaEnd
        Dim AgentCriteria As String
        Dim AgentCriteria2
        Dim AgentCriteria3 As String
        ' The selected agent is kept in three forms: an Agent filter for the worklog tables, an
        ' AgentID filter for the TimeEntry table, and the bare ID that decides later whether the
        ' summary is queried. Doubling single quotes keeps an ID such as ab'c inside one SQL
        ' literal, written as 'ab''c'.
        If Trim(Agents.SelectedItem.Text).Length > 0 Then
            AgentCriteria = "Agent = '" & Replace(Agents.SelectedItem.Text, "'", "''") & "'"
            AgentCriteria2 = "AgentID = '" & Replace(Agents.SelectedItem.Text, "'", "''") & "'"
            AgentCriteria3 = Replace(Agents.SelectedItem.Text, "'", "''")
        End If
        Dim MaxRows
        MaxRows = Session("MaxRows")
        Dim t1 As String
        t1 = "TimeEntryData"
        ' Show-today mode overrides both bounds with today, from midnight to 23:59:59. It points
        ' the worklog filter, the summary check and the stored TimeSearchAgent at the login ID.
        ' The TimeEntry filter stays on the text of the selected list entry.
        If Not IsNothing(Session("ShowToday")) Then
            Dim dtNow As Date = Now
            sd = CType(Year(dtNow), String) & "-" & CType(Month(dtNow), String) & "-" & CType(Day(dtNow), String) & " 00:00:00"
            ed = CType(Year(dtNow), String) & "-" & CType(Month(dtNow), String) & "-" & CType(Day(dtNow), String) & " 23:59:59"
            AgentCriteria = "Agent = '" & Replace(Session("LoginID"), "'", "''") & "'"
            AgentCriteria2 = "AgentID = '" & Replace(Agents.SelectedItem.Text, "'", "''") & "'"
            Session.Remove("TimeSearchAgent")
            Session.Add("TimeSearchAgent", Session("LoginID"))
            AgentCriteria3 = CType(Session("LoginID"), String)
        End If
        ' AgentCriteria2 is an untyped local. It stays Nothing only when no agent is selected and
        ' show-today mode is off, and then the method returns without touching the scratch tables
        ' or the grid.
        If IsNothing(AgentCriteria2) Then
            Exit Sub
        End If
        DBObject = CreateObject("EasyAccess.biz")
        ' Both scratch tables are emptied for this login before they are refilled. Without this,
        ' the day totals would include rows left over from earlier searches.
        DBObject.EASQL("Delete from TimeEntryData where C1 = '" & Replace(Session("LoginID"), "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
        DBObject.EASQL("Delete from TimeEntryDataSummary where C1 = '" & Replace(Session("LoginID"), "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' Time entries are matched on AgentID and TimeEntryDate, with a row limit of 999999. The
        ' six worklog reads below match on Agent and WorklogDate instead. All seven reads feed the
        ' same scratch table.
        MyRecordset = DBObject.EAGet("TimeEntry", "*", AgentCriteria2 & " And TimeEntryDate >= '" & sd & "' And " & "TimeEntryDate <= '" & ed & "'", 999999, "TimeEntryDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Dim RecordCount As Object = MyRecordset.RecordCount
        If Not MyRecordset.EOF Then
            MyRecordset.MoveFirst()
            Do While Not MyRecordset.EOF
                Dim DBObject1 As Object
                DBObject1 = CreateObject("EasyAccess.biz")
                ' Each record becomes one row: the login ID, the entry's day as "Y-M-D" with the
                ' time dropped, and its Duration. Changing a comma to a dot keeps the number a
                ' valid SQL literal under decimal-comma cultures; for example, a value rendered as
                ' 1,5 is inserted as 1.5. A new data object is created for every insert.
                DBObject1.EASQL("Insert into TimeEntryData values ('" & Replace(Session("LoginID"), "'", "''") & "', '" & Year(CDate(MyRecordset.Fields("TimeEntryDate").Value)) & "-" & Month(CDate(MyRecordset.Fields("TimeEntryDate").Value)) & "-" & Day(CDate(MyRecordset.Fields("TimeEntryDate").Value)) & "', " & Replace(MyRecordset.Fields("Duration").Value, ",", ".") & ")", Session("LoginType"), Session("LoginID"), Session.SessionID)
                DBObject1 = Nothing
                MyRecordset.MoveNext()
            Loop
        End If
        MyRecordset.Close()
        DBObject = Nothing
        DBObject = CreateObject("EasyAccess.biz")
        ' Worklog records carry their hours in HoursWorked but otherwise follow the same day-only
        ' date and comma-to-dot handling. The same block repeats for change, task, project,
        ' problem and known-error worklogs.
        MyRecordset = DBObject.EAGet("IncidentWorklog", "*", AgentCriteria & " And WorklogDate >= '" & sd & "' And " & "WorklogDate <= '" & ed & "'", 999999, "WorklogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        RecordCount = MyRecordset.RecordCount
        If Not MyRecordset.EOF Then
            MyRecordset.MoveFirst()
            Do While Not MyRecordset.EOF
                Dim DBObject1 As Object
                DBObject1 = CreateObject("EasyAccess.biz")
                DBObject1.EASQL("Insert into TimeEntryData values ('" & Replace(Session("LoginID"), "'", "''") & "', '" & Year(CDate(MyRecordset.Fields("WorkLogDate").Value)) & "-" & Month(CDate(MyRecordset.Fields("WorkLogDate").Value)) & "-" & Day(CDate(MyRecordset.Fields("WorkLogDate").Value)) & "', " & Replace(MyRecordset.Fields("HoursWorked").Value, ",", ".") & ")", Session("LoginType"), Session("LoginID"), Session.SessionID)
                DBObject1 = Nothing
                MyRecordset.MoveNext()
            Loop
        End If
        MyRecordset.Close()
        DBObject = Nothing
        DBObject = CreateObject("EasyAccess.biz")
        MyRecordset = DBObject.EAGet("ChangeWorklog", "*", AgentCriteria & " And WorklogDate >= '" & sd & "' And " & "WorklogDate <= '" & ed & "'", 999999, "WorklogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        RecordCount = MyRecordset.RecordCount
        If Not MyRecordset.EOF Then
            MyRecordset.MoveFirst()
            Do While Not MyRecordset.EOF
                Dim DBObject1 As Object
                DBObject1 = CreateObject("EasyAccess.biz")
                DBObject1.EASQL("Insert into TimeEntryData values ('" & Replace(Session("LoginID"), "'", "''") & "', '" & Year(CDate(MyRecordset.Fields("WorkLogDate").Value)) & "-" & Month(CDate(MyRecordset.Fields("WorkLogDate").Value)) & "-" & Day(CDate(MyRecordset.Fields("WorkLogDate").Value)) & "', " & Replace(MyRecordset.Fields("HoursWorked").Value, ",", ".") & ")", Session("LoginType"), Session("LoginID"), Session.SessionID)
                DBObject1 = Nothing
                MyRecordset.MoveNext()
            Loop
        End If
        MyRecordset.Close()
        DBObject = Nothing
        DBObject = CreateObject("EasyAccess.biz")
        MyRecordset = DBObject.EAGet("TaskWorklog", "*", AgentCriteria & " And WorklogDate >= '" & sd & "' And " & "WorklogDate <= '" & ed & "'", 999999, "WorklogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        RecordCount = MyRecordset.RecordCount
        If Not MyRecordset.EOF Then
            MyRecordset.MoveFirst()
            Do While Not MyRecordset.EOF
                Dim DBObject1 As Object
                DBObject1 = CreateObject("EasyAccess.biz")
                DBObject1.EASQL("Insert into TimeEntryData values ('" & Replace(Session("LoginID"), "'", "''") & "', '" & Year(CDate(MyRecordset.Fields("WorkLogDate").Value)) & "-" & Month(CDate(MyRecordset.Fields("WorkLogDate").Value)) & "-" & Day(CDate(MyRecordset.Fields("WorkLogDate").Value)) & "', " & Replace(MyRecordset.Fields("HoursWorked").Value, ",", ".") & ")", Session("LoginType"), Session("LoginID"), Session.SessionID)
                DBObject1 = Nothing
                MyRecordset.MoveNext()
            Loop
        End If
        MyRecordset.Close()
        DBObject = Nothing
        DBObject = CreateObject("EasyAccess.biz")
        MyRecordset = DBObject.EAGet("ProjectWorklog", "*", AgentCriteria & " And WorklogDate >= '" & sd & "' And " & "WorklogDate <= '" & ed & "'", 999999, "WorklogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        RecordCount = MyRecordset.RecordCount
        If Not MyRecordset.EOF Then
            MyRecordset.MoveFirst()
            Do While Not MyRecordset.EOF
                Dim DBObject1 As Object
                DBObject1 = CreateObject("EasyAccess.biz")
                DBObject1.EASQL("Insert into TimeEntryData values ('" & Replace(Session("LoginID"), "'", "''") & "', '" & Year(CDate(MyRecordset.Fields("WorkLogDate").Value)) & "-" & Month(CDate(MyRecordset.Fields("WorkLogDate").Value)) & "-" & Day(CDate(MyRecordset.Fields("WorkLogDate").Value)) & "', " & Replace(MyRecordset.Fields("HoursWorked").Value, ",", ".") & ")", Session("LoginType"), Session("LoginID"), Session.SessionID)
                DBObject1 = Nothing
                MyRecordset.MoveNext()
            Loop
        End If
        MyRecordset.Close()
        DBObject = Nothing
        DBObject = CreateObject("EasyAccess.biz")
        MyRecordset = DBObject.EAGet("ProblemWorklog", "*", AgentCriteria & " And WorklogDate >= '" & sd & "' And " & "WorklogDate <= '" & ed & "'", 999999, "WorklogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        RecordCount = MyRecordset.RecordCount
        If Not MyRecordset.EOF Then
            MyRecordset.MoveFirst()
            Do While Not MyRecordset.EOF
                Dim DBObject1 As Object
                DBObject1 = CreateObject("EasyAccess.biz")
                DBObject1.EASQL("Insert into TimeEntryData values ('" & Replace(Session("LoginID"), "'", "''") & "', '" & Year(CDate(MyRecordset.Fields("WorkLogDate").Value)) & "-" & Month(CDate(MyRecordset.Fields("WorkLogDate").Value)) & "-" & Day(CDate(MyRecordset.Fields("WorkLogDate").Value)) & "', " & Replace(MyRecordset.Fields("HoursWorked").Value, ",", ".") & ")", Session("LoginType"), Session("LoginID"), Session.SessionID)
                DBObject1 = Nothing
                MyRecordset.MoveNext()
            Loop
        End If
        MyRecordset.Close()
        DBObject = Nothing
        DBObject = CreateObject("EasyAccess.biz")
        MyRecordset = DBObject.EAGet("KnownErrorWorklog", "*", AgentCriteria & " And WorklogDate >= '" & sd & "' And " & "WorklogDate <= '" & ed & "'", 999999, "WorklogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        RecordCount = MyRecordset.RecordCount
        If Not MyRecordset.EOF Then
            MyRecordset.MoveFirst()
            Do While Not MyRecordset.EOF
                Dim DBObject1 As Object
                DBObject1 = CreateObject("EasyAccess.biz")
                DBObject1.EASQL("Insert into TimeEntryData values ('" & Replace(Session("LoginID"), "'", "''") & "', '" & Year(CDate(MyRecordset.Fields("WorkLogDate").Value)) & "-" & Month(CDate(MyRecordset.Fields("WorkLogDate").Value)) & "-" & Day(CDate(MyRecordset.Fields("WorkLogDate").Value)) & "', " & Replace(MyRecordset.Fields("HoursWorked").Value, ",", ".") & ")", Session("LoginType"), Session("LoginID"), Session.SessionID)
                DBObject1 = Nothing
                MyRecordset.MoveNext()
            Loop
        End If
        MyRecordset.Close()
        DBObject = Nothing
        DBObject = CreateObject("EasyAccess.biz")
        ' Grouping by login and day sums the hours into one summary row per day. For example,
        ' three rows on one day with 1.5, 2 and 0.5 hours become a single row with 4.
        DBObject.EASQL("Insert into TimeEntryDataSummary (C1, C2, C3) Select Distinct C1, C2, Sum(C3) as C3 from TimeEntryData where C1 = '" & Replace(Session("LoginID"), "'", "''") & "' Group By C1, C2", Session("LoginType"), Session("LoginID"), Session.SessionID)
        DBObject = Nothing
        DBObject = CreateObject("EasyAccess.biz")
        ' Summary rows are read sorted on C2 descending and limited to the session's MaxRows. When
        ' the agent ID is empty, the always-false filter 1=2 returns a result with no rows, which
        ' still fills a table for binding.
        If Trim(AgentCriteria3).Length > 0 Then
            MyRecordset = DBObject.EAGet("TimeEntryDataSummary", "*", "C1 = '" & Replace(Session("LoginID"), "'", "''") & "'", MaxRows, "C2 Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Else
            MyRecordset = DBObject.EAGet("TimeEntryDataSummary", "*", "1=2", MaxRows, "C2 Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If
        RecordCount = MyRecordset.RecordCount
        ' The OleDb adapter fills the DataSet directly from the ADO recordset into a table named
        ' Results. That is the only table in the DataSet, which is why it is read as Tables(0)
        ' below.
        Dim objCommand As System.Data.OleDb.OleDbDataAdapter = New System.Data.OleDb.OleDbDataAdapter()
        Dim objDataSet As System.Data.DataSet = New System.Data.DataSet
        objCommand.Fill(objDataSet, MyRecordset, "Results")
        ' Clearing the columns first stops repeated binds from appending another date column and
        ' another hours column each time.
        DataGrid1.Columns.Clear()

        Dim ButtonColumn1 As New System.Web.UI.WebControls.ButtonColumn
        ButtonColumn1.HeaderText = Application.Item(Session("Language") & " Date")
        ' The date column shows the summary day (C2) as a link whose command name routes clicks to
        ' DataGrid1_Click. The bound column shows that day's summed hours (C3).
        ButtonColumn1.DataTextField = "C2"
        ButtonColumn1.CommandName = "TimeDate_Click"
        ButtonColumn1.ItemStyle.ForeColor = Color.Blue
        ButtonColumn1.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(200)
        DataGrid1.Columns.Add(ButtonColumn1)

        Dim boundColumn1 As New System.Web.UI.WebControls.BoundColumn
        boundColumn1.HeaderText = Application.Item(Session("Language") & " Total Hours")
        boundColumn1.DataField = "C3"
        boundColumn1.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(50)
        DataGrid1.Columns.Add(boundColumn1)

        DataGrid1.DataSource = objDataSet.Tables(0)
        DataGrid1.DataBind()
        ' An empty result hides the grid and the page label. The "no entries found" text is
        ' suppressed only while the stored search criteria starts with 1=2.
        If DataGrid1.Items.Count = 0 Then

            PageLabel1.Visible = False
            DataGrid1.Visible = False
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application.Item(Session("Language") & " No Time Entries found that meet this criteria")
                NumFoundLabel.ForeColor = Color.White
            End If
        Else
            ' CurrentPageIndex is zero-based, so one is added for display, and PageCount is read
            ' after DataBind has run.
            PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = Color.White
            DataGrid1.Visible = True
            ' The range assumes 20 rows per page. Page index 2 gives a start of (3 × 20) − 19 =
            ' 41. With 7 rows on that page, the end is 41 + 7 − 1 = 47, displayed as "Displaying
            ' 41-47 Of" followed by the summary record count.
            Dim StartPage As Integer = (((DataGrid1.CurrentPageIndex + 1) * 20) - 19)
            Dim EndPage As Integer = StartPage + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & StartPage & "-" & EndPage & " " & Application.Item(Session("Language") & " Of") & " " & RecordCount
            NumFoundLabel.ForeColor = Color.White
        End If
        objCommand.Dispose()
        DBObject = Nothing
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Sets the GoneOut flag that Page_Load checks on the first load after login, removes the
    ''' incident-related keys, and saves both date boxes and the grid's page index in session.
    ''' </summary>
    Public Sub GoneOut()
        Session.Remove("GoneOut")
        Session.Add("GoneOut", "True")
        Session.Remove("IncidentId")
        Session.Remove("Company")
        Session.Remove("Contact")
        Session.Remove("AssignToGroup")
        Session.Remove("Status")
        Session.Remove("Sdate")
        Session.Add("Sdate", SDate.Text)
        Session.Remove("Edate")
        Session.Add("Edate", EDate.Text)
        Session.Remove("PageNum")
        Session.Add("PageNum", DataGrid1.CurrentPageIndex)
    End Sub

    ''' <summary>
    ''' Abandoning the session discards all of its keys before the redirect ends the request.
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
    ''' Reads the Status column from at most one Agents row whose AgentID equals the login ID. No
    ''' row, a null status or the exact text "Logged Out" gives False, and any other status gives
    ''' True. A trapped error leaves the return value at its default, False.
    ''' </summary>
    Public Function StillLoggedIn() As Boolean
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Dim cc As String = Replace(Session("LoginID"), "'", "''")
        Dim DBObject
        DBObject = CreateObject("EasyAccess.biz")
        Dim MyRecordSet As ADODB.Recordset
        MyRecordSet = DBObject.EAGet("Agents", "Status", "AgentID ='" & cc & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If MyRecordSet.EOF Then
            StillLoggedIn = False
        Else
            MyRecordSet.MoveFirst()
            If IsDBNull(MyRecordSet.Fields("Status").Value) Then
                StillLoggedIn = False
            Else
                If MyRecordSet.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        End If
        MyRecordSet.Close()
        DBObject = Nothing
ErrorHandler:
    End Function

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Response.Redirect("ChangePassword.aspx")
ErrorHandler:
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ChangeSearch.aspx")
    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Approvals.aspx")
    End Sub

    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
    End Sub

    Private Sub SiteFeedback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Feedback.aspx")
    End Sub

    ''' <summary>
    ''' The destination is whatever console page address the session holds.
    ''' </summary>
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        Response.Redirect(CType(Session("ConsolePage"), String))
    End Sub

    ''' <summary>
    ''' Opens the reported-hours page for the user's own login, not for the agent selected in the
    ''' list, by storing the login ID as TimeSearchAgent first.
    ''' </summary>
    Private Sub Change_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Change.Click
        Session.Remove("TimeSearchAgent")
        Session.Add("TimeSearchAgent", Session("LoginID"))
        Response.Redirect("TimeReportedHours.aspx")
    End Sub

    ''' <summary>
    ''' ShowToday stays in session until a search or print handler removes it, so later postbacks,
    ''' paging included, keep showing today's hours. No agent check is made here: even with the
    ''' blank entry selected, show-today mode builds an AgentID filter, so BindData runs fully.
    ''' </summary>
    Private Sub ShowToday_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowToday.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Session.Add("ShowToday", True)
        QuickSearchLabel.Text = Application.Item(Session("Language") & " Time Entry Search for") & " " & Agents.SelectedItem.Text
        BindData()

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Checks the agent and rebinds the grid the way QuickSearch_Click does. It then renders the
    ''' TimeSheet report for that agent and date range into a temporary PDF and sends the PDF as the
    ''' whole response. The report gets the date box text exactly as typed, or fixed far-past and
    ''' far-future defaults for empty boxes, without the whole-day rebuilding that BindData applies.
    ''' </summary>
    Private Sub PrintTimesheet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintTimesheet.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If IsNothing(Agents.SelectedItem) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select an Agent.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Trim(Agents.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select an Agent.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        Session.Remove("ShowToday")
        QuickSearchLabel.Text = Application.Item(Session("Language") & " Time Entry Search for") & " " & Agents.SelectedItem.Text
        If EDate.Text = "" Or SDate.Text = "" Then
        Else
            WarningLabel.Visible = False
        End If
        BindData()

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Dim MyLogonInfo As New CrystalDecisions.Shared.TableLogOnInfo
        Dim MyLogOnInfos As New CrystalDecisions.Shared.TableLogOnInfos
        Dim myConnectionInfo As New CrystalDecisions.Shared.ConnectionInfo
        Dim objTable As CrystalDecisions.CrystalReports.Engine.Table
        Dim objTables As CrystalDecisions.CrystalReports.Engine.Tables
        Dim myParameterDiscreteValue As New CrystalDecisions.Shared.ParameterDiscreteValue
        Dim myParameterField As New CrystalDecisions.Shared.ParameterField
        Dim myParameterFields As New CrystalDecisions.Shared.ParameterFields
        Dim myParameterField1 As New CrystalDecisions.Shared.ParameterField
        Dim myParameterField2 As New CrystalDecisions.Shared.ParameterField
        Dim myParameterDiscreteValue2 As New CrystalDecisions.Shared.ParameterDiscreteValue
        Dim myParameterDiscreteValue3 As New CrystalDecisions.Shared.ParameterDiscreteValue
        Dim Xp As String
        Dim ReportDocument As New CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim ed As String
        If IsNothing(EDate) Then
            ed = "2039-12-31 00:00:01"
        Else
            If EDate.Text = "" Then
                ed = "2039-12-31 00:00:01"
            Else
                ed = EDate.Text
            End If
        End If
        Dim sd As String
        If IsNothing(SDate) Then
            sd = "1990-01-01 23:59:59:"
        Else
            If SDate.Text = "" Then
                sd = "1990-01-01 23:59:59"
            Else
                sd = SDate.Text
            End If
        End If

        ' ReportsURL is treated as a folder path, so it gives the same file name whether or not it
        ' ends in a backslash. If the report is not there, a folder named after the session
        ' Version under the page's directory is tried. If both lookups fail, a message is shown
        ' and nothing is exported.
        If Not Right(Session("ReportsURL"), 1) = "\" Then
            Xp = Session("ReportsURL") & "\"
        Else
            Xp = Session("ReportsURL")
        End If
        If File.Exists(Xp & "TimeSheet.rpt") = False Then
            Xp = Server.MapPath(".") & "\" & Session("Version") & "\"
        End If
        If File.Exists(Xp & "TimeSheet.rpt") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Report File could not be located. Please check your Report Configuration or contact your .Biz Administrator.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ReportDocument.Load(Xp & "TimeSheet.rpt")
        ' Only the MSSQL version overrides each report table's logon with the report server,
        ' database and credentials held in session. Other versions keep the report's own logon
        ' settings.
        If Session("Version") = "MSSQL" Then
            myConnectionInfo.Password = CType(Session("ReportDBLoginIDPassword"), String)
            myConnectionInfo.DatabaseName = CType(Session("ReportDatabase"), String)
            myConnectionInfo.ServerName = CType(Session("ReportServerName"), String)
            myConnectionInfo.UserID = CType(Session("ReportDBLoginID"), String)
            objTables = ReportDocument.Database.Tables
            For Each objTable In objTables
                MyLogonInfo = objTable.LogOnInfo
                MyLogonInfo.ConnectionInfo = myConnectionInfo
                objTable.ApplyLogOnInfo(MyLogonInfo)
            Next
        End If
        CrystalReportViewer1.DisplayGroupTree = False
        CrystalReportViewer1.DisplayToolbar = False
        ' A GUID in N format (32 hex digits, no hyphens) gives each export its own file in the
        ' Temp folder, so prints running at the same time write separate files.
        Dim Pdf As String = Environ("Temp") & "\CrystalReportTempFile" & Guid.NewGuid().ToString("N") & ".pdf"
        Dim myExportOptions As ExportOptions
        Dim myDiskFileDestinationOptions As New CrystalDecisions.Shared.DiskFileDestinationOptions()
        myDiskFileDestinationOptions.DiskFileName = Pdf
        myExportOptions = ReportDocument.ExportOptions
        With myExportOptions
            .DestinationOptions = myDiskFileDestinationOptions
            .ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
            .ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat
        End With
        myParameterField.ParameterFieldName = "ReportAgentID"
        myParameterDiscreteValue.Value = Agents.SelectedItem.Text
        myParameterField.CurrentValues.Add(myParameterDiscreteValue)
        myParameterFields.Add(myParameterField)
        ' SetParameterValue is the call that hands each value to the report's named parameter. The
        ' agent value is the selected list text.
        ReportDocument.SetParameterValue("ReportAgentID", myParameterDiscreteValue)
        myParameterField1.ParameterFieldName = "ReportStartDate"
        myParameterDiscreteValue2.Value = sd
        myParameterField1.CurrentValues.Add(myParameterDiscreteValue2)
        myParameterFields.Add(myParameterField1)
        ReportDocument.SetParameterValue("ReportStartDate", myParameterDiscreteValue2)
        myParameterField2.ParameterFieldName = "ReportEndDate"
        myParameterDiscreteValue3.Value = ed
        myParameterField2.CurrentValues.Add(myParameterDiscreteValue3)
        myParameterFields.Add(myParameterField2)
        ReportDocument.SetParameterValue("ReportEndDate", myParameterDiscreteValue3)
        ReportDocument.Export()
        ReportDocument.Close()
        ReportDocument.Dispose()
        'The Pdf file is saved on your server where your application is running
        'We will use the Clear() method of the Response object to clear any content
        'that could have been written by previous statements
        Response.Clear()
        ' Response.Buffer is set to true because we want everything to be executed
        ' before sending our content to the client
        Response.Buffer = True
        'It can also be : "application/pdf", "application/msword", "application/rtf", application/vnd.ms-excel", "image/jpeg", "image/gif", etc...
        Response.ContentType = "application/pdf"
        'Now you can send the file to Adobe Acrobat Reader and let it show up in your browser
        'Adobe Acrobat Reader allows to go straight to the browser from within the .aspx page
        Response.WriteFile(Pdf)
        ' Flush sends the buffered PDF before the file is deleted. SuppressContent then stops any
        ' later page output from being added, and End finishes the request.
        Response.Flush()
        Response.SuppressContent = True
        File.Delete(Pdf)
        Response.End()
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Follows the same steps as PrintTimesheet_Click, with DetailedActivity.rpt as the report file
    ''' and the same three parameters: agent, start text and end text.
    ''' </summary>
    Private Sub PrintDetailReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintDetailReport.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If IsNothing(Agents.SelectedItem) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select an Agent.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Trim(Agents.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select an Agent.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        Session.Remove("ShowToday")
        QuickSearchLabel.Text = Application.Item(Session("Language") & " Time Entry Search for") & " " & Agents.SelectedItem.Text
        If EDate.Text = "" Or SDate.Text = "" Then
        Else
            WarningLabel.Visible = False
        End If
        BindData()

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Dim MyLogonInfo As New CrystalDecisions.Shared.TableLogOnInfo
        Dim MyLogOnInfos As New CrystalDecisions.Shared.TableLogOnInfos
        Dim myConnectionInfo As New CrystalDecisions.Shared.ConnectionInfo
        Dim objTable As CrystalDecisions.CrystalReports.Engine.Table
        Dim objTables As CrystalDecisions.CrystalReports.Engine.Tables
        Dim myParameterDiscreteValue As New CrystalDecisions.Shared.ParameterDiscreteValue
        Dim myParameterField As New CrystalDecisions.Shared.ParameterField
        Dim myParameterFields As New CrystalDecisions.Shared.ParameterFields
        Dim myParameterField1 As New CrystalDecisions.Shared.ParameterField
        Dim myParameterField2 As New CrystalDecisions.Shared.ParameterField
        Dim myParameterDiscreteValue2 As New CrystalDecisions.Shared.ParameterDiscreteValue
        Dim myParameterDiscreteValue3 As New CrystalDecisions.Shared.ParameterDiscreteValue
        Dim Xp As String
        Dim ReportDocument As New CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim ed As String
        If IsNothing(EDate) Then
            ed = "2039-12-31 00:00:01"
        Else
            If EDate.Text = "" Then
                ed = "2039-12-31 00:00:01"
            Else
                ed = EDate.Text
            End If
        End If
        Dim sd As String
        If IsNothing(SDate) Then
            sd = "1990-01-01 23:59:59:"
        Else
            If SDate.Text = "" Then
                sd = "1990-01-01 23:59:59"
            Else
                sd = SDate.Text
            End If
        End If

        If Not Right(Session("ReportsURL"), 1) = "\" Then
            Xp = Session("ReportsURL") & "\"
        Else
            Xp = Session("ReportsURL")
        End If
        ' Uses the same two-step folder lookup as the timesheet: the configured reports folder
        ' first, then the Version folder under the page's directory.
        If File.Exists(Xp & "DetailedActivity.rpt") = False Then
            Xp = Server.MapPath(".") & "\" & Session("Version") & "\"
        End If
        If File.Exists(Xp & "DetailedActivity.rpt") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Report File could not be located. Please check your Report Configuration or contact your .Biz Administrator.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ReportDocument.Load(Xp & "DetailedActivity.rpt")

        ' As with the timesheet, only the MSSQL version has every report table pointed at the
        ' session's report database credentials.
        If Session("Version") = "MSSQL" Then
            myConnectionInfo.Password = CType(Session("ReportDBLoginIDPassword"), String)
            myConnectionInfo.DatabaseName = CType(Session("ReportDatabase"), String)
            myConnectionInfo.ServerName = CType(Session("ReportServerName"), String)
            myConnectionInfo.UserID = CType(Session("ReportDBLoginID"), String)
            objTables = ReportDocument.Database.Tables
            For Each objTable In objTables
                MyLogonInfo = objTable.LogOnInfo
                MyLogonInfo.ConnectionInfo = myConnectionInfo
                objTable.ApplyLogOnInfo(MyLogonInfo)
            Next
        End If

        CrystalReportViewer1.DisplayGroupTree = False
        CrystalReportViewer1.DisplayToolbar = False
        ' Each detailed export also gets a temporary file name made unique by a GUID, so it is
        ' deleted after sending without affecting other requests.
        Dim Pdf As String = Environ("Temp") & "\CrystalReportTempFile" & Guid.NewGuid().ToString("N") & ".pdf"


        Dim myExportOptions As ExportOptions
        Dim myDiskFileDestinationOptions As New CrystalDecisions.Shared.DiskFileDestinationOptions()
        myDiskFileDestinationOptions.DiskFileName = Pdf

        myExportOptions = ReportDocument.ExportOptions
        With myExportOptions
            .DestinationOptions = myDiskFileDestinationOptions
            .ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
            .ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat
        End With
        myParameterField.ParameterFieldName = "ReportAgentID"
        myParameterDiscreteValue.Value = Agents.SelectedItem.Text
        myParameterField.CurrentValues.Add(myParameterDiscreteValue)
        myParameterFields.Add(myParameterField)
        ReportDocument.SetParameterValue("ReportAgentID", myParameterDiscreteValue)
        myParameterField1.ParameterFieldName = "ReportStartDate"
        myParameterDiscreteValue2.Value = sd
        myParameterField1.CurrentValues.Add(myParameterDiscreteValue2)
        myParameterFields.Add(myParameterField1)
        ReportDocument.SetParameterValue("ReportStartDate", myParameterDiscreteValue2)
        myParameterField2.ParameterFieldName = "ReportEndDate"
        myParameterDiscreteValue3.Value = ed
        myParameterField2.CurrentValues.Add(myParameterDiscreteValue3)
        myParameterFields.Add(myParameterField2)
        ReportDocument.SetParameterValue("ReportEndDate", myParameterDiscreteValue3)

        ReportDocument.Export()
        ReportDocument.Close()
        ReportDocument.Dispose()

        'The Pdf file is saved on your server where your application is running
        'We will use the Clear() method of the Response object to clear any content
        'that could have been written by previous statements
        Response.Clear()
        ' Response.Buffer is set to true because we want everything to be executed
        ' before sending our content to the client
        Response.Buffer = True
        'It can also be : "application/pdf", "application/msword", "application/rtf", application/vnd.ms-excel", "image/jpeg", "image/gif", etc...
        Response.ContentType = "application/pdf"
        'Now you can send the file to Adobe Acrobat Reader and let it show up in your browser
        'Adobe Acrobat Reader allows to go straight to the browser from within the .aspx page
        Response.WriteFile(Pdf)
        Response.Flush()
        Response.SuppressContent = True
        File.Delete(Pdf)
        Response.End()
ErrorHandler:
    End Sub

    Private Sub TimeScheduling_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimeScheduling.Click
        Response.Redirect("TimeCalendar.aspx")
    End Sub

    Private Sub DayTimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DayTimer.Click
        Response.Redirect("TimeDayTimer.aspx")
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
