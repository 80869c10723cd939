' Provides a search screen over survey responses, with a paged grid that lists the matches.
' Page_Load blocks contact logins, applies the session locale, fills the filter drop-downs from
' the business object when they are empty, and binds the grid. The search, preset and clear
' handlers each write a criteria string to Session("SearchSurveySearchCriteria") and reset
' Session("SurveyConsoleDatagridPage") to zero, then call BindData. BindData reads those two
' session values to query and page the grid, so they are the state every handler shares. Clicking
' an ID in the grid puts it in the session and moves to the response page.
Imports System.Drawing
Imports System.Web.UI.WebControls

Public Class SurveySearch
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Controls declared WithEvents so the Handles clauses below can bind their events; several
    ''' buttons get their visible text only from Translate.
    ''' </summary>
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents PageLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents NumFoundLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Clear As System.Web.UI.WebControls.Button
    Protected WithEvents SurveySearch As System.Web.UI.WebControls.Button
    Protected WithEvents Search As System.Web.UI.WebControls.Button
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Button2 As System.Web.UI.WebControls.Button
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button
    Protected WithEvents Linkbutton1 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Button3 As System.Web.UI.WebControls.Button
    Protected WithEvents Button4 As System.Web.UI.WebControls.Button
    Protected WithEvents Status As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents Submitter As System.Web.UI.WebControls.DropDownList
    Protected WithEvents SubmitterLabel As System.Web.UI.WebControls.Label
    Protected WithEvents AssignedTo As System.Web.UI.WebControls.DropDownList
    Protected WithEvents AssignedToGroupLabel As System.Web.UI.WebControls.Label
    Protected WithEvents AssignedToGroup As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents ResponseScoreLabel As System.Web.UI.WebControls.Label
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ResponseScore As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents StartDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents EndDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    '**********************************************************************
    '
    ' SurveyConsole.aspx
    '
    ' This form displays all survey responses with criteria to search for
    ' a specified response or responses
    '
    '*********************************************************************

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' When tracing is off, any runtime error jumps to the label at the end of the method and
        ' the page renders as far as it got; otherwise errors surface normally.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandlerExit

        'We do not want Survey Agents viewing this page
        If Session("LoginType") = ("Contact") Or Session("LoginType") = ("LDAP-Contact") Then
            ' Contact-type logins (plain or LDAP) are sent to the console page stored in their
            ' session before any lookups run.
            Response.Redirect(Session("ConsolePage"))
        End If

        If (Not IsNothing(Session("LCID"))) Then
            ' A stored LCID of zero means no override, so the session keeps its default culture; a
            ' nonzero value changes how dates are parsed and shown for this session.
            If Session("LCID") <> 0 Then
                'change LCID as read from the database....
                Session.LCID = Session("LCID")
            End If
        End If

        ' One recordset variable is reused by every lookup block below; each block closes it
        ' before the next one assigns a new recordset.
        Dim lookupRows As ADODB.Recordset = New ADODB.Recordset

        ' Cleared on every request so a date error message from an earlier postback does not show
        ' again.
        ErrorMessage.Text = ""

        'only fill the lists if they are empty
        If ResponseScore.Items.Count < 1 Then
            ' The blank first entry means "no score filter": Search_Click skips any list whose
            ' selected text trims to empty, and Clear_Click relies on index 0 being this blank
            ' entry.
            ResponseScore.Items.Add("")
            ResponseScore.Items.Add("10")
            ResponseScore.Items.Add("20")
            ResponseScore.Items.Add("30")
            ResponseScore.Items.Add("40")
            ResponseScore.Items.Add("50")
            ResponseScore.Items.Add("60")
            ResponseScore.Items.Add("70")
            ResponseScore.Items.Add("80")
            ResponseScore.Items.Add("90")
            ResponseScore.Items.Add("100")
        End If

        ' Each list is filled only when it has no items, so once the items carry over on postback
        ' the business object is not called again.
        If AssignedTo.Items.Count < 1 Then
            Dim bizObject

            bizObject = CreateObject("EasyAccess.biz")
            lookupRows = bizObject.getAgents(Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' Sorting is applied to the returned recordset, so the drop-down shows agents in
            ' ascending ID order whatever order the lookup returned.
            lookupRows.Sort = "AgentID Asc"

            AssignedTo.Items.Add("")

            ' MoveFirst is guarded because it is not valid on an empty recordset; with no rows the
            ' loop is skipped and only the blank entry remains.
            If (Not lookupRows.EOF) Then lookupRows.MoveFirst()

            While (Not lookupRows.EOF)
                ' Null agent IDs are skipped so that no empty entry is added after the blank "no
                ' filter" item.
                If Not IsDBNull(lookupRows.Fields("AgentID").Value) Then
                    AssignedTo.Items.Add(lookupRows.Fields("AgentID").Value)
                End If
                lookupRows.MoveNext()
            End While

            lookupRows.Close()
            bizObject = Nothing
        End If


        If AssignedToGroup.Items.Count < 1 Then
            Dim bizObject

            bizObject = CreateObject("EasyAccess.biz")

            ' Group names come from their own lookup and are sorted by name before the list is
            ' filled.
            lookupRows = bizObject.getGroupNameList(Session("LoginType"), Session("LoginID"), Session.SessionID)

            lookupRows.Sort = "GroupName Asc"

            AssignedToGroup.Items.Add("")

            If (Not lookupRows.EOF) Then lookupRows.MoveFirst()

            While (Not lookupRows.EOF)
                If Not IsDBNull(lookupRows.Fields("GroupName").Value) Then
                    AssignedToGroup.Items.Add(lookupRows.Fields("GroupName").Value)
                End If
                lookupRows.MoveNext()
            End While

            lookupRows.Close()
            bizObject = Nothing
        End If

        If Status.Items.Count < 1 Then

            Dim bizObject

            bizObject = CreateObject("EasyAccess.biz")

            ' The status list is requested for the "Survey" type and is added in the order the
            ' lookup returns it, with no sort.
            lookupRows = bizObject.getStatusList("Survey", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' A single space, not an empty string, is used here; Search_Click trims the text, so
            ' it still counts as "no status filter".
            Status.Items.Add(" ")

            If (Not lookupRows.EOF) Then lookupRows.MoveFirst()

            While (Not lookupRows.EOF)
                If Not IsDBNull(lookupRows.Fields("Status").Value) Then
                    Status.Items.Add(lookupRows.Fields("Status").Value)
                End If
                lookupRows.MoveNext()
            End While

            lookupRows.Close()
            bizObject = Nothing

        End If

        If Submitter.Items.Count < 1 Then

            Dim bizObject

            bizObject = CreateObject("EasyAccess.biz")

            ' The submitter list is built from the responses themselves: the always-true condition
            ' with Group By yields one row per distinct submitter, sorted ascending and limited by
            ' the session's MaxRows value.
            lookupRows = bizObject.EAGet("SurveyResponse", "Submitter", "1=1 Group By Submitter ", Session("MaxRows"), "Submitter Asc", Session("LoginType"), _
                    Session("LoginID"), Session.SessionID)

            Submitter.Items.Add("")

            If (Not lookupRows.EOF) Then lookupRows.MoveFirst()

            While (Not lookupRows.EOF)
                If Not IsDBNull(lookupRows.Fields("Submitter").Value) Then
                    Submitter.Items.Add(lookupRows.Fields("Submitter").Value)
                End If
                lookupRows.MoveNext()
            End While

            lookupRows.Close()
            bizObject = Nothing
        End If


        'language translation
        If (Not Session("Language") = "English") And (Not Page.IsPostBack) Then
            ' Translation runs only on the first request; after that the translated control text
            ' is carried across postbacks, and English pages keep their designer text.
            Translate()
        End If

        ' The grid is bound on every request, postbacks included, using whatever criteria the
        ' session holds; button handlers run after this and bind again with their new criteria.
        BindData()

ErrorHandlerExit:
    End Sub

    ''' <summary>
    ''' Builds each lookup key as the language name, a space and the English text (for example
    ''' "French Submitter") and reads the result from the application-wide "Item" collection.
    ''' </summary>
    Private Sub Translate()
        'Page and error messages need to be shown in chosen language
        MainConsole.Text = Application("Item")(Session("Language") & " Main Console")
        HelpLink.Text = Application("Item")(Session("Language") & " Help")
        ChangeSettings.Text = Application("Item")(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application("Item")(Session("Language") & " Change My Password")
        Logout.Text = Application("Item")(Session("Language") & " Logout")
        Linkbutton1.Text = Application("Item")(Session("Language") & " Survey Console")
        Search.Text = Application("Item")(Session("Language") & " Search Survey")
        Clear.Text = Application("Item")(Session("Language") & " Clear")
        Button1.Text = Application("Item")(Session("Language") & " Survey Response Search")
        Button2.Text = Application("Item")(Session("Language") & " Survey Response")
        Button3.Text = Application("Item")(Session("Language") & " Show Low Score Surveys (<50%)")
        Button4.Text = Application("Item")(Session("Language") & " Show Active Surveys")
        Label2.Text = Application("Item")(Session("Language") & " Survey Status")
        ResponseScoreLabel.Text = Application("Item")(Session("Language") & " Response % <")
        SubmitterLabel.Text = Application("Item")(Session("Language") & " Submitter")
        AssignedToGroupLabel.Text = Application("Item")(Session("Language") & " Assigned To Group")
        Label3.Text = Application("Item")(Session("Language") & " Assigned To")
        Label4.Text = Application("Item")(Session("Language") & " Start")
        Label5.Text = Application("Item")(Session("Language") & " End")
        Label1.Text = Application("Item")(Session("Language") & " Survey Search")
        ' ResponseScoreLabel is assigned again here from a key without the space before "<", so
        ' this second lookup is the text that remains.
        ResponseScoreLabel.Text = Application("Item")(Session("Language") & " Response %<")
    End Sub

    ''' <summary>
    ''' Handles the grid's pager; the new index must go into the session before BindData, because
    ''' BindData sets CurrentPageIndex from that session value and would otherwise put back the old
    ''' page.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, _
     ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) _
     Handles DataGrid1.PageIndexChanged

        'change page number to desired new page number.
        'This event fires automatically when a user clicks paging buttons.  You determine
        'when it is bound.  It passes e.NewPageIndex, which is the page index value
        'determined by the user clicking < > or <<1 2 3>>.  

        'Remember CurrentPageIndex is zero-based
        DataGrid1.CurrentPageIndex = e.NewPageIndex

        Session.Remove("SurveyConsoleDatagridPage")
        Session.Add("SurveyConsoleDatagridPage", DataGrid1.CurrentPageIndex)

        'fill the datagrid
        BindData()
    End Sub

    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        Dim ResID As String

        'here is how to get the item and pass it to the Survey Response page.
        If e.CommandName = "SurveyResponseID_Click" Then

            ' DataKeys is indexed by the row's position on the current page and holds
            ' SurveyResponseID, because BindData sets that as the DataKeyField.
            ResID = DataGrid1.DataKeys(e.Item.ItemIndex)

            Session.Remove("RecordLockSurveyResponseID")
            ' The chosen ID is passed to the response page through the session rather than the
            ' query string; Remove then Add replaces any ID left from an earlier selection.
            Session.Add("RecordLockSurveyResponseID", ResID)

            Response.Redirect("SurveyResponse.aspx")
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from scratch: queries responses with the session criteria, recreates all
    ''' six columns, restores the saved page, binds, then sets the page and count labels or hides
    ''' the grid when nothing matched.
    ''' </summary>
    Public Sub BindData()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandlerExit

        Dim BizCL
        Dim DS As DataSet = New DataSet
        Dim RowCount
        Dim SurveyID As BoundColumn
        Dim SurveyDate As BoundColumn
        Dim ResponsePercentage As BoundColumn
        Dim WhatLink As ButtonColumn
        ' These locals named Status and Submitter hide the page's drop-down fields of the same
        ' names for the rest of this method, so within BindData those names refer to grid columns.
        Dim Status As BoundColumn
        Dim Submitter As BoundColumn

        'Populate the Datagrid Using a DataSet

        'set the criteria so it does not fail
        If IsNothing(Session("SearchSurveySearchCriteria")) Then Session.Add("SearchSurveySearchCriteria", "1=2")

        ' The grid query uses a different business object from the lookups above; this one returns
        ' a DataSet, whose first table is the grid's data source.
        BizCL = CreateObject("BizClass.NET")
        DS = BizCL.EAGet("SurveyResponse", "*", _
                Session("SearchSurveySearchCriteria"), Session("MaxRows"), _
                "SurveyResponseID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' RowCount is the total number of rows returned across all pages, later shown as the "Of"
        ' figure, while Items.Count only counts rows on the current page.
        RowCount = DS.Tables(0).Rows.Count

        ' Columns are cleared first because each call adds the full set again; without this every
        ' postback would add another six columns.
        DataGrid1.Columns.Clear()

        'ID
        DataGrid1.DataKeyField = "SurveyResponseID"
        WhatLink = New ButtonColumn
        WhatLink.HeaderText = Application("Item")(Session("Language") & " Survey ID")
        WhatLink.DataTextField = "SurveyResponseID"
        ' This command name is the one DataGrid1_Click checks before it reads the row's key and
        ' redirects.
        WhatLink.CommandName = "SurveyResponseID_Click"
        WhatLink.ItemStyle.ForeColor = Color.Blue
        DataGrid1.Columns.Add(WhatLink)

        'Survey Date
        SurveyDate = New BoundColumn
        SurveyDate.HeaderText = Application("Item")(Session("Language") & " Survey Date")
        SurveyDate.DataField = "SurveyDate"
        DataGrid1.Columns.Add(SurveyDate)

        'Submitter
        Submitter = New BoundColumn
        Submitter.HeaderText = Application("Item")(Session("Language") & " Submitter")
        Submitter.DataField = "Submitter"
        DataGrid1.Columns.Add(Submitter)

        'Response Score
        ResponsePercentage = New BoundColumn
        ResponsePercentage.HeaderText = Application("Item")(Session("Language") & " Response Score")
        ResponsePercentage.DataField = "ResponseScore"
        DataGrid1.Columns.Add(ResponsePercentage)

        'Percentage
        SurveyID = New BoundColumn
        SurveyID.HeaderText = Application("Item")(Session("Language") & " Percentage")
        SurveyID.DataField = "ResponsePercentage"
        DataGrid1.Columns.Add(SurveyID)

        'Survey Status
        Status = New BoundColumn
        Status.HeaderText = Application("Item")(Session("Language") & " Survey Status")
        Status.DataField = "SurveyStatus"
        DataGrid1.Columns.Add(Status)

        ' The saved page index is restored before DataBind, so this bind shows the saved page.
        If Not IsNothing(Session("SurveyConsoleDatagridPage")) Then
            ' Restored before DataBind so the bind renders the saved page; every new search sets
            ' this back to zero so a new result set starts on page one.
            DataGrid1.CurrentPageIndex = Session("SurveyConsoleDatagridPage")
        End If

        DataGrid1.DataSource = DS.Tables(0)
        DataGrid1.DataBind()

        ' With no rows on this page the grid and page label are hidden and the count text is
        ' blanked.
        If (DataGrid1.Items.Count = 0) Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            NumFoundLabel.Text = ""
            NumFoundLabel.ForeColor = Color.White
        Else
            Dim FirstItem As Integer
            Dim LastItem As Integer

            ' Because & binds more loosely than +, CurrentPageIndex + 1 is computed first, turning
            ' the zero-based index into a page number: index 2 of 5 pages shows "Viewing Page 3 Of
            ' 5".
            PageLabel1.Text = Application("Item")(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application("Item")(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = Color.White
            DataGrid1.Visible = True
            ' The first row number is worked out as if each page holds ten rows: page index 2
            ' gives (3 * 10) - 9 = 21, and with 7 rows on that page LastItem is 21 + 7 - 1 = 27,
            ' showing "21-27 Of" the total.
            FirstItem = (DataGrid1.CurrentPageIndex + 1) * 10 - 9
            LastItem = FirstItem + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application("Item")(Session("Language") & " Displaying") & " " & FirstItem & "-" & LastItem & " " & Application("Item")(Session("Language") & " Of") & " " & RowCount
            NumFoundLabel.ForeColor = Color.White
        End If

        DS.Dispose()
        BizCL = Nothing


ErrorHandlerExit:
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandlerExit

        ' The session is abandoned before redirecting, so the login page starts with none of this
        ' user's session values.
        Session.Abandon()

        Response.Redirect("Login.aspx")
ErrorHandlerExit:
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        Response.Redirect("ChangePassword.aspx")
    End Sub

    ''' <summary>
    ''' Returns the business object's answer on whether the agent has the given permission for the
    ''' module; if it fails while tracing is off the function returns False, since its result was
    ''' never assigned.
    ''' </summary>
    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        Dim bizObject
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandlerExit

        ' LDAP logins are checked under the login type name instead of the passed agent ID.
        If Session("LoginType") = "LDAP-Agent" Then AgentID = "LDAP-Agent"
        If Session("LoginType") = "LDAP-Contact" Then AgentID = "LDAP-Contact"

        bizObject = CreateObject("EasyAccess.biz")
        CheckPermissions = bizObject.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

ErrorHandlerExit:
    End Function

    ''' <summary>
    ''' Builds the criteria string from each non-blank filter, joining them with " And ", stores it
    ''' in the session with the page reset to zero, and rebinds the grid.
    ''' </summary>
    Private Sub Search_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Search.Click
        Dim SearchCriteria As String
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandlerExit


        'build the search criteria

        If Not IsNothing(Status.SelectedItem) Then
            If Trim(Status.SelectedItem.Text) <> "" Then
                ' Single quotes in the chosen text are doubled so a value such as O'Neil stays
                ' inside its quoted literal.
                SearchCriteria = "SurveyStatus = '" & Replace(Status.SelectedItem.Text, "'", "''") & "'"
            End If
        End If

        If Not IsNothing(AssignedToGroup.SelectedItem) Then
            If Trim(AssignedToGroup.SelectedItem.Text) <> "" Then
                If Trim(SearchCriteria) = "" Then
                    SearchCriteria = "AssignedToGroup = '" & Replace(AssignedToGroup.SelectedItem.Text, "'", "''") & "'"
                Else
                    SearchCriteria = SearchCriteria & " And AssignedToGroup = '" & Replace(AssignedToGroup.SelectedItem.Text, "'", "''") & "'"
                End If
            End If
        End If

        If Not IsNothing(AssignedTo.SelectedItem) Then
            If Trim(AssignedTo.SelectedItem.Text) <> "" Then
                If Trim(SearchCriteria) = "" Then
                    SearchCriteria = "AssignedTo = '" & Replace(AssignedTo.SelectedItem.Text, "'", "''") & "'"
                Else
                    SearchCriteria = SearchCriteria & " And AssignedTo = '" & Replace(AssignedTo.SelectedItem.Text, "'", "''") & "'"
                End If
            End If
        End If

        If Not IsNothing(Submitter.SelectedItem) Then
            If Trim(Submitter.SelectedItem.Text) <> "" Then
                If Trim(SearchCriteria) = "" Then
                    SearchCriteria = "Submitter = '" & Replace(Submitter.SelectedItem.Text, "'", "''") & "'"
                Else
                    SearchCriteria = SearchCriteria & " And Submitter = '" & Replace(Submitter.SelectedItem.Text, "'", "''") & "'"
                End If
            End If
        End If

        If Not IsNothing(ResponseScore.SelectedItem) Then
            Dim ScoreValue As Integer
            ' The score filter is added only when the text parses as an integer; it keeps rows
            ' whose percentage is at or below the chosen value, so choosing 50 gives
            ' "ResponsePercentage <= 50".
            If Trim(ResponseScore.SelectedItem.Text) <> "" AndAlso Integer.TryParse(Trim(ResponseScore.SelectedItem.Text), ScoreValue) Then
                If Trim(SearchCriteria) = "" Then
                    ' Formatting with the invariant culture keeps the number free of
                    ' locale-specific characters whatever LCID the session set.
                    SearchCriteria = "ResponsePercentage <= " & ScoreValue.ToString(System.Globalization.CultureInfo.InvariantCulture)
                Else
                    SearchCriteria = SearchCriteria & " And ResponsePercentage <= " & ScoreValue.ToString(System.Globalization.CultureInfo.InvariantCulture)
                End If
            End If
        End If


        'Now, determine if the search is for a date between two dates.  NOTE!  If a date
        'is entered then if the start date is blank it shows all from the beginning of time
        'to now or if the end date is blank it shows all from start date to the end of time

        If StartDate.Text <> "" Or EndDate.Text <> "" Then
            Dim DateHolder As Date
            Dim StartDateHolder As String
            Dim EndDateHolder As String
            Dim DateString As String


            ' Each non-empty date box must pass IsDate; on failure a client script message box is
            ' written into the ErrorMessage literal and the handler exits, so the session criteria
            ' stay unchanged and the grid keeps what Page_Load bound.
            If Not IsNothing(StartDate) Then
                'if you enter a date into a date field that does not check, it puts the non-parsable date
                'in the HoldStartDate variable.  This could cause a major error, so here is where we trap
                'for it.
                If Not IsDate(StartDate.Text) And StartDate.Text <> "" Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application("Item")(Session("Language") & " The Start Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                    Exit Sub
                End If
            End If

            If Not IsNothing(EndDate) Then
                'if you enter a date into a date field that does not check, it puts the non-parsable date
                'in the ToDate variable.  If the Todate contains a bad date, it causes a major error, so
                'here is where we trap for it.
                If Not IsDate(EndDate.Text) And EndDate.Text <> "" Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application("Item")(Session("Language") & " The End Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                    Exit Sub
                End If
            End If

            'if a field is empty, put in a dummy value for the search
            If IsNothing(EndDate) Then
                ' A blank end date is replaced by a fixed far-future value, so only the start date
                ' limits the range.
                EndDateHolder = "2039-12-31 00:00:01"
            Else
                If EndDate.Text = "" Then
                    EndDateHolder = "2039-12-31 00:00:01"
                Else
                    EndDateHolder = EndDate.Text
                End If
            End If

            If IsNothing(StartDate) Then
                StartDateHolder = "1990-01-01 23:59:59:"
            Else
                If StartDate.Text = "" Then
                    ' A blank start date is replaced by a fixed early value, so only the end date
                    ' limits the range.
                    StartDateHolder = "1990-01-01 23:59:59"
                Else
                    StartDateHolder = StartDate.Text
                End If
            End If

            ' CDate parses using the session culture, so the same typed text can mean different
            ' days under different LCIDs.
            DateHolder = CDate(StartDateHolder)

            ' Only year, month and day are kept, without leading zeros, and the start is moved to
            ' 00:00:01 of that day; any time typed into the box is dropped.
            DateString = Year(DateHolder) & "-" & Month(DateHolder) & "-" & Day(DateHolder) & " 00:00:01"
            StartDateHolder = DateString

            DateHolder = CDate(EndDateHolder)
            ' The end becomes 23:59:59 of its day, so responses from anywhere in the end day are
            ' included.
            DateString = Year(DateHolder) & "-" & Month(DateHolder) & "-" & Day(DateHolder) & " 23:59:59"
            EndDateHolder = DateString

            If Trim(SearchCriteria) = "" Then
                SearchCriteria = SearchCriteria & "SurveyDate >= '" & StartDateHolder & "' And SurveyDate <= '" & EndDateHolder & "'"
            Else
                SearchCriteria = SearchCriteria & " And SurveyDate >= '" & StartDateHolder & "' And SurveyDate <= '" & EndDateHolder & "'"
            End If
        End If

        If Trim(SearchCriteria) = "" Then
            ' With no filters at all the always-true condition is stored, so Search with every
            ' field blank lists all responses up to the row limit.
            SearchCriteria = "1=1"
        End If

        'populate the search criteria
        Session.Remove("SearchSurveySearchCriteria")
        Session.Add("SearchSurveySearchCriteria", SearchCriteria)
        ' Reset to the first page; a stale index from an earlier, larger result could point past
        ' the last page of the new result.
        Session("SurveyConsoleDatagridPage") = 0

        'fill the datagrid
        BindData()

ErrorHandlerExit:
    End Sub

    Private Sub SurveySearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SurveySearch.Click
        Response.Redirect("SurveySurvey.aspx")
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        Response.Redirect("Console.aspx")
    End Sub

    Private Sub Surveys_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Survey.aspx")
    End Sub

    Private Sub SurveyAnswers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("SurveyAnswers.aspx")
    End Sub

    Private Sub SurveyQuestions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("SurveyQuestions.aspx")
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Response.Redirect("SurveyResponse.aspx")
    End Sub

    Private Sub Linkbutton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton1.Click
        Response.Redirect("SurveyConsole.aspx")
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Session.Remove("SearchSurveySearchCriteria")
        ' A preset search that replaces the current criteria with responses below 50 percent; the
        ' filter controls are left as they were.
        Session.Add("SearchSurveySearchCriteria", "ResponsePercentage < 50")
        Session("SurveyConsoleDatagridPage") = 0

        'fill the datagrid
        BindData()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Session.Remove("SearchSurveySearchCriteria")
        ' A preset search for responses whose status is exactly 'Active', again resetting to the
        ' first page.
        Session.Add("SearchSurveySearchCriteria", "SurveyStatus = 'Active'")
        Session("SurveyConsoleDatagridPage") = 0

        'fill the datagrid
        BindData()
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    Private Sub Clear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Clear.Click

        'clear the criteria
        StartDate.Text = ""
        EndDate.Text = ""
        ' Index 0 is the blank entry each list was filled with first, so this returns every filter
        ' to "no filter".
        Status.SelectedIndex = 0
        ResponseScore.SelectedIndex = 0
        Submitter.SelectedIndex = 0
        AssignedToGroup.SelectedIndex = 0
        AssignedTo.SelectedIndex = 0

        Session.Remove("SearchSurveySearchCriteria")
        ' Clearing stores the same always-false condition used before the first search, so the
        ' grid is emptied and hidden rather than showing every response.
        Session.Add("SearchSurveySearchCriteria", "1=2")
        Session("SurveyConsoleDatagridPage") = 0

        'fill the datagrid
        BindData()
    End Sub

End Class
