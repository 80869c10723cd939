''' <summary>
''' The hours behind the calendar's day totals and the time search's rows: for the agent in
''' Session("TimeSearchAgent") and the day in Session("RecordLockTimeEntryDate"), each time entry
''' and work log with its date, module, record, hours and description, in a paged grid, with their
''' total. With no day (the "Reported Hours" buttons) it lists the agent's entries from a month ago on.
''' </summary>
Public Class TimeReportedHours
    Inherits System.Web.UI.Page

    Protected WithEvents TitleLabel As System.Web.UI.WebControls.Label
    Protected WithEvents TotalHoursLabel As System.Web.UI.WebControls.Label
    Protected WithEvents NumFoundLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Shows one page of the rows found. Its current page comes from
    ''' Session("TimeReportedHoursPageIndex"), which DataGrid1_Paged writes and BindData reads back
    ''' and range-checks.
    ''' </summary>
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents TimeScheduling As System.Web.UI.WebControls.Button
    Protected WithEvents DayTimer As System.Web.UI.WebControls.Button
    Protected WithEvents SearchButton As System.Web.UI.WebControls.Button
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' With Session("Tracing") equal to "False", any error jumps to the empty label at the end,
        ' so the rest of the load is skipped and no message is shown. With any other value the
        ' error propagates.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ErrorMessage.Text = ""
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        If Not IsNothing(Session("LCID")) Then
            ' An LCID of 0 is skipped. Otherwise the session culture is set before BindData runs,
            ' so the day in the title and the total hours are formatted for that locale.
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If
        ' StillLoggedIn returns False when the agent row is missing, when its status is null or
        ' "Logged Out", or when the check itself fails with tracing off.
        If StillLoggedIn() = False Then
            Response.Redirect("Login.aspx")
        End If
        ' Paging posts back without passing through here. It rebinds from the agent and day kept
        ' in ViewState, so the session keys removed below are not needed again.
        If Page.IsPostBack = False Then
            If Session("Language") <> "English" Then
                Translate()
            End If
            ' The agent and the day are read once and kept with the page: the "Reported Hours" buttons
            ' name no day (the day planner's no agent either), so an older day or agent left in the
            ' session would otherwise come back with them. With no agent the hours are the login's own.
            If IsNothing(Session("TimeSearchAgent")) Then
                ViewState("Agent") = CStr(Session("LoginID"))
            Else
                ViewState("Agent") = CStr(Session("TimeSearchAgent"))
            End If
            If Not IsNothing(Session("RecordLockTimeEntryDate")) Then
                ' Date drops the time part, so BindData's range starts at midnight of that day.
                ViewState("Day") = CDate(Session("RecordLockTimeEntryDate")).Date
            End If
            Session.Remove("TimeSearchAgent")
            Session.Remove("RecordLockTimeEntryDate")
            BindData()
        End If
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Each caption is looked up in Application state under the language name plus the English
    ''' phrase, for example "French Search". The column indexes 0 to 4 assume the grid's columns are
    ''' Date, Module, ID, Hours and Description, in that order.
    ''' </summary>
    Private Sub Translate()
        TimeScheduling.Text = Application.Item(Session("Language") & " Calendar")
        DayTimer.Text = Application.Item(Session("Language") & " Day Timer")
        SearchButton.Text = Application.Item(Session("Language") & " Search")
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        Logout.Text = Application.Item(Session("Language") & " Logout")
        DataGrid1.Columns(0).HeaderText = Application.Item(Session("Language") & " Date")
        DataGrid1.Columns(1).HeaderText = Application.Item(Session("Language") & " Module")
        DataGrid1.Columns(2).HeaderText = Application.Item(Session("Language") & " ID")
        DataGrid1.Columns(3).HeaderText = Application.Item(Session("Language") & " Hours")
        DataGrid1.Columns(4).HeaderText = Application.Item(Session("Language") & " Description")
    End Sub

    ''' <summary>
    ''' Fetches the agent's rows for the date range from the business object and copies them into a
    ''' DataSet. It sums the Hours column, then fills the title, total and count labels and binds
    ''' one page. Page_Load calls it once on the first request, and DataGrid1_Paged calls it on
    ''' every page change.
    ''' </summary>
    Sub BindData()
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Dim FromDate, ToDate As Date
        If IsNothing(ViewState("Day")) Then
            ' The time search's own range when it is given no dates: a month ago on.
            FromDate = DateAdd(DateInterval.Month, -1, Today)
            ' A fixed far-future end leaves the range open on that side.
            ToDate = #12/31/2039 11:59:59 PM#
        Else
            ' The calendar's day: 00:00:00 to 23:59:59.
            FromDate = ViewState("Day")
            ' 86399 seconds is one day less one second: for a day D at 00:00:00, ToDate is D at
            ' 23:59:59.
            ToDate = DateAdd(DateInterval.Second, 86399, FromDate)
        End If
        Dim DBObject
        DBObject = CreateObject("EasyAccess.biz")
        ' Besides the agent and the range, the caller's login type, login ID and session ID are
        ' passed to the business object.
        Dim MyRecordset As ADODB.Recordset = DBObject.getReportedHours(ViewState("Agent"), FromDate, ToDate, Session("LoginType"), Session("LoginID"), Session.SessionID)
        Dim objCommand As System.Data.OleDb.OleDbDataAdapter = New System.Data.OleDb.OleDbDataAdapter()
        Dim objDataSet As System.Data.DataSet = New System.Data.DataSet
        ' The adapter copies the ADO recordset's rows into a new table named "Results". As the
        ' DataSet is new, Tables(0) below is that table.
        objCommand.Fill(objDataSet, MyRecordset, "Results")
        Dim RecordCount As Integer = objDataSet.Tables(0).Rows.Count
        Dim TotalHours As Decimal = 0
        For Each Row As System.Data.DataRow In objDataSet.Tables(0).Rows
            ' Null hours are skipped rather than failing the sum: rows of 1.5, null and 2 give a
            ' total of 3.5.
            If Not IsDBNull(Row("Hours")) Then TotalHours = TotalHours + Row("Hours")
        Next

        TitleLabel.Text = Application.Item(Session("Language") & " Reported Hours") & ": " & ViewState("Agent")
        If Not IsNothing(ViewState("Day")) Then
            TitleLabel.Text = TitleLabel.Text & ", " & FormatDateTime(FromDate, DateFormat.ShortDate)
        End If
        ' The total covers every row found, not only the page shown.
        TotalHoursLabel.Text = Application.Item(Session("Language") & " Total Hours") & ": " & TotalHours
        ' A page index left from a longer list starts the grid again at its first page.
        DataGrid1.CurrentPageIndex = CInt(Session("TimeReportedHoursPageIndex"))
        ' CInt of a missing session value is 0. With a page size of 10, a stored index of 3 and 25
        ' rows, 30 is at least 25, so the grid goes back to page 0. With no rows, any index resets
        ' to 0.
        If DataGrid1.CurrentPageIndex * DataGrid1.PageSize >= RecordCount Then
            DataGrid1.CurrentPageIndex = 0
        End If
        DataGrid1.DataSource = objDataSet.Tables(0)
        DataGrid1.DataBind()
        ' Items counts only the rows of the current page.
        If DataGrid1.Items.Count = 0 Then
            DataGrid1.Visible = False
            NumFoundLabel.Text = Application.Item(Session("Language") & " No Time Entries found that meet this criteria")
        Else
            DataGrid1.Visible = True
            ' For page index 2, page size 10 and 7 rows on that page, the label reads 21-27,
            ' followed by the full count.
            Dim StartPage As Integer = DataGrid1.CurrentPageIndex * DataGrid1.PageSize + 1
            Dim EndPage As Integer = StartPage + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & StartPage & "-" & EndPage & " " & Application.Item(Session("Language") & " Of") & " " & RecordCount
        End If
        ' The recordset is closed only after its rows have been copied into the DataSet.
        MyRecordset.Close()
        objCommand.Dispose()
        DBObject = Nothing
ErrorHandler:
    End Sub

    ''' <summary>
    ''' The index is stored before rebinding because BindData takes the page from the session, not
    ''' from the event.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        Session.Remove("TimeReportedHoursPageIndex")
        Session.Add("TimeReportedHoursPageIndex", e.NewPageIndex)
        BindData()
    End Sub

    Public Function StillLoggedIn() As Boolean
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' Single quotes are doubled because the ID is placed inside a quoted filter value.
        Dim cc As String = Replace(Session("LoginID"), "'", "''")
        Dim DBObject
        DBObject = CreateObject("EasyAccess.biz")
        Dim MyRecordSet As ADODB.Recordset
        MyRecordSet = DBObject.EAGet("Agents", "Status", "AgentID ='" & cc & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' An empty result means no matching agent, which counts as logged out.
        If MyRecordSet.EOF Then
            StillLoggedIn = False
        Else
            MyRecordSet.MoveFirst()
            If IsDBNull(MyRecordSet.Fields("Status").Value) Then
                StillLoggedIn = False
            Else
                ' Only the exact text "Logged Out" counts as logged out. Any other non-null status
                ' counts as logged in.
                If MyRecordSet.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        End If
        MyRecordSet.Close()
        DBObject = Nothing
' If the handler is taken, the function returns False, its default, and Page_Load then redirects
' to the login page.
ErrorHandler:
    End Function

    Private Sub TimeScheduling_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimeScheduling.Click
        Response.Redirect("TimeCalendar.aspx")
    End Sub

    Private Sub DayTimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DayTimer.Click
        Response.Redirect("TimeDayTimer.aspx")
    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        Response.Redirect("TimeSearch.aspx")
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        Response.Redirect(CType(Session("ConsolePage"), String))
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' Abandon discards every session value, including LoggedIn and LoginID, before the
        ' redirect.
        Session.Abandon()
        Response.Redirect("Login.aspx")
ErrorHandler:
    End Sub

End Class
