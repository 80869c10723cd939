Option Strict Off
Option Explicit On

Imports System.data
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Web.UI.Page
Imports System.Web.UI.WebControls


Partial Public Class ProblemWorklog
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
    ''' Runs on every request. On the first GET it fills the form from the selected worklog and any
    ''' saved draft. On every request it rebinds the worklog grid and reapplies the highlight and
    ''' lock state. Most of this is skipped when no problem is held in session.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ' When the session's Tracing value is "False", a runtime error jumps to ErrorHandler,
        ' which exits quietly and leaves the page partly built. With any other value, errors
        ' propagate normally. The handlers in this class use the same switch.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' Contact and LDAP-Contact logins never reach the form; they are redirected to the console
        ' page stored in session.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If


        If Not IsNothing(Session("LCID")) Then
            ' A stored LCID of zero is skipped. Any other value sets the session locale, which
            ' governs how IsDate, CDate and IsNumeric read the user's date and duration text later
            ' in the request.
            If Session("LCID") <> 0 Then Session.LCID = Session("LCID")
        End If
        ' ErrorMessage carries a one-shot client script message box, so it is emptied each request
        ' to keep an old message from showing again.
        ErrorMessage.Text = ""

        'Add a tooltip to the Worklog date entry field
        If Not Page.IsPostBack Then
            ' Tooltips are set on the first load only; ViewState carries them across postbacks.
            LoadToolTip()
        End If

        If Session("Language") <> "English" Then
            ' Translate overwrites the control captions from the Application text table for the
            ' session language.
            Translate()
        End If

        ' Captions come from Application entries keyed by the language name, a space and the
        ' English phrase. For example, language French looks up the key "French Worklog".
        WorklogLabel.Text = Application.Item(Session("Language") & " Worklog") & " " & Session("RecordLockProblemWorkLogID") & " " & Application.Item(Session("Language") & " for Problem") & " " & Session("RecordLockProblemID")

        Session.Remove("WorklogTimeEntryRedirect")

        ' Kept as Object because it is compared both with Nothing and with -1 below.
        Dim Problem As Object = Session("RecordLockProblemID")

        ' With no problem in session the page stops here, leaving the grid unbound and the form as
        ' it was.
        If Problem Is Nothing Then
            Exit Sub
        ElseIf Problem = -1 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Your current server license has expired. Please contact your .Biz Administrator.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        Else
            If Not IsNothing(Session("RecordLockProblemWorkLogID")) Then
                WorklogLabel.Text = Application.Item(Session("Language") & " Worklog") & " " & Session("RecordLockProblemWorkLogID") & " " & Application.Item(Session("Language") & " for Problem") & " " & Session("RecordLockProblemID")
            End If

            If Not Page.IsPostBack Then
                ' This is the first of two draft restores. The one at the end of this block runs
                ' after the database and highlighted values are applied, so a saved draft wins
                ' over both.
                RestoreDirtyData()

                Session.Remove("LastPage")
                ' LastPage is reset on each first load and set to the referring URL only when the
                ' browser sent one.
                If Not Request.UrlReferrer Is Nothing Then Session.Add("LastPage", Request.UrlReferrer.ToString)
            End If

            'SESSION PARAMETERS
            Dim ProblemWorkLogID As String
            ' Session keys are case-insensitive, so this is the same entry as
            ' RecordLockProblemWorklogID. DataGrid1_Click writes it, and the clear, delete, modify
            ' and paging handlers remove it.
            ProblemWorkLogID = Session("RecordLockProblemWorkLogID")

            'IF WORKLOG THEN LOAD WORKLOG FOR MODIFICATION
            If Not ProblemWorkLogID Is Nothing And Not Page.IsPostBack Then
                Dim rst As New ADODB.Recordset
                WorklogLabel.Text = Application.Item(Session("Language") & " Worklog") & " " & Session("RecordLockProblemWorkLogID") & " " & Application.Item(Session("Language") & " for Problem") & " " & Session("RecordLockProblemID")

                'BUILD SEARCH CRITERIA
                Dim EAObj As Object = CreateObject("EasyAccess.biz")
                ' Asks the data object for the ProblemWorkLog row with this ID. Fields are read
                ' from the recordset's current row, and a DBNull field leaves its text box as it
                ' was.
                rst = EAObj.EAGet("ProblemWorkLog", "*", "ProblemWorkLogID = " & ProblemWorkLogID, 1, "ProblemWorkLogID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

                'LOAD DATAFIELDS INTO WIDGETS
                If Not IsDBNull(rst.Fields.Item("Comments").Value) Then WorklogEntry.Text = rst.Fields.Item("Comments").Value
                If Not IsDBNull(rst.Fields.Item("HoursWorked").Value) Then WorklogDuration.Text = rst.Fields.Item("HoursWorked").Value
                If Not IsDBNull(rst.Fields.Item("WorkLogDate").Value) Then WorklogDate.Text = rst.Fields.Item("WorkLogDate").Value
                If Not IsDBNull(rst.Fields.Item("Submitter").Value) Then Submitter.Text = rst.Fields.Item("Submitter").Value
                If Not IsDBNull(rst.Fields.Item("LastModifiedDate").Value) Then LastModifiedDate.Text = rst.Fields.Item("LastModifiedDate").Value
                If Not IsDBNull(rst.Fields.Item("CreateDate").Value) Then CreateDate.Text = rst.Fields.Item("CreateDate").Value
                If Not IsDBNull(rst.Fields.Item("LastModifiedBy").Value) Then LastModifiedBy.Text = rst.Fields.Item("LastModifiedBy").Value
                ' WorklogID keeps the record key across postbacks. AddWorklog_Click updates the
                ' record when this is non-empty and inserts a new one when it is empty.
                WorklogID.Text = ProblemWorkLogID

                ' The Save button reads Modify while an existing worklog is loaded. Save, Clear
                ' and Delete set it back to Save.
                AddWorklog.Text = Application.Item(Session("Language") & " Modify")
                DeleteWorklog.Enabled = True
            End If

            'REMEMBER PREVIOUS PAGE NUMBER
            If Not IsNothing(Session("ProblemWorklogSelectionPageIndex")) Then
                ' The page index must be set before BindData so that DataBind renders the page the
                ' user last viewed.
                DataGrid1.CurrentPageIndex = Session("ProblemWorklogSelectionPageIndex")
            End If

            'RUN SEARCH TO DISPLAY PROBLEM WORKLOGS
            If Not Problem Is Nothing Then
                BindData()
            End If

            'REMEMBER CLICKED VALUE
            If Not IsNothing(Session("ProblemHighlightedWorklog")) Then
                ' The stored value is a row position within the current grid page, as written by
                ' DataGrid1_Click, not a worklog ID. For this reason paging removes it.
                DataGrid1.SelectedIndex = Session("ProblemHighlightedWorklog")
                DataGrid1.SelectedItem.BackColor = Color.Gray
                DataGrid1.SelectedItem.ForeColor = Color.White
            Else
                ' With no highlighted row there is nothing to delete, so Delete is disabled and
                ' Clear is enabled.
                ClearWorklog.Enabled = True
                DeleteWorklog.Enabled = False
            End If

            'FOR RECORDLOCKING POSTBACK
            If Not (IsNothing(Session("RecordLockProblemWorklogID"))) And Not (Page.IsPostBack) Then
                ' On the first GET after a grid click, the form is filled from the row values
                ' DataGrid1_Click copied into session, overwriting what was read from the database
                ' above.
                WorklogID.Text = Session("RecordLockProblemWorklogID")
                DeleteWorklog.Enabled = True
                DeleteWorklog.Text = Application.Item(Session("Language") & " Delete")
                WorklogEntry.Text = Session("ProblemHighlightedWorklogEntry")
                WorklogDate.Text = Session("ProblemHighlightedWorklogDate")
                WorklogDuration.Text = Session("ProblemHighlightedWorklogDuration")

            End If

            If Not IsNothing(Session("ProblemLocked")) Then
                ' A locked problem disables every editing control and leaves only Clear usable.
                ' This runs after the earlier Delete enabling, so it overrides it.
                If (Session("ProblemLocked") = "True") Then

                    WorklogEntry.Enabled = False
                    AddWorklog.Enabled = False
                    DeleteWorklog.Enabled = False
                    ClearWorklog.Enabled = True
                    WorklogDate.Enabled = False
                    WorklogDuration.Enabled = False
                End If
            End If

            If Not Page.IsPostBack Then
                ' Runs last, so a draft saved by SaveDirtyData before leaving the page, or copied
                ' by DataGrid1_Click, is what the user sees.
                RestoreDirtyData()
            End If

        End If

        Exit Sub
ErrorHandler:
        ' Errors caught here end the load quietly; each control keeps whatever state it had
        ' reached.
        Exit Sub

    End Sub
    ''' <summary>
    ''' Each caption is looked up as the language name, a space and the English caption. If an entry
    ''' is missing, the caption shows as empty.
    ''' </summary>
    Private Sub Translate()
        SearchButton.Text = Application.Item(Session("Language") & " Search")
        ProblemButton.Text = Application.Item(Session("Language") & " Problem")
        ImpactedAreas.Text = Application.Item(Session("Language") & " Impacted Areas")
        Worklogs.Text = Application.Item(Session("Language") & " Worklogs")
        Finances.Text = Application.Item(Session("Language") & " Finances")
        ResolutionButton.Text = Application.Item(Session("Language") & " Resolution")
        AttachmentsButton.Text = Application.Item(Session("Language") & " Attachments")
        Associations.Text = Application.Item(Session("Language") & " Associations")
        AuditButton.Text = Application.Item(Session("Language") & " Audit")

        CommentLabel.Text = Application.Item(Session("Language") & " Comment")
        WorkLogDateLabel.Text = Application.Item(Session("Language") & " Date")
        DurationLabel1.Text = Application.Item(Session("Language") & " Duration")

        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        IncidentConsole.Text = Application.Item(Session("Language") & " Incident Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        MyProblemRequests.Text = Application.Item(Session("Language") & " My Problem Requests")
        NewProblemRequest.Text = Application.Item(Session("Language") & " Start New Problem")
        MyOpenIncidents.Text = Application.Item(Session("Language") & " My Open Incidents")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        Logout.Text = Application.Item(Session("Language") & " Logout")

        'BUTTONS & TOOLBARS
        AddWorklog.Text = Application.Item(Session("Language") & " Save")
        DeleteWorklog.Text = Application.Item(Session("Language") & " Delete")
        ClearWorklog.Text = Application.Item(Session("Language") & " Clear")
        Yes.Text = Application.Item(Session("Language") & " Yes")
        No.Text = Application.Item(Session("Language") & " No")

    End Sub

    'Add a tooltip to the Worklog date entry field
    Private Sub LoadToolTip()


        ' Only English gets tooltips; in other languages the fields have none.
        If Session("Language") = "English" Then
            WorklogDuration.ToolTip = "Please enter the time spent performing the work described in the Worklog"
            WorklogDate.ToolTip = "Please enter the date the work was performed"
        End If

    End Sub


    ''' <summary>
    ''' Validates the form, then inserts a new worklog when WorklogID is empty or updates the loaded
    ''' one. It then runs the notification check, resets the form to a blank entry and rebinds the
    ''' grid.
    ''' </summary>
    Private Sub AddWorklog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddWorklog.Click

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler


        Dim myNewLastID As Object
        Dim myWorklogID As Object
        Dim rst As Object
        Dim LoginID As String

        Dim WorklogQuery As String

        'GET DATE INFO FOR LASTMODIFIEDDATE FIELD
        Dim DateString As String
        Dim TheDate As Date

        ' An empty date and an empty duration both pass validation; below they are filled with a
        ' default time and 0 hours.
        If Not IsDate(WorklogDate.Text) And WorklogDate.Text <> "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Worklog Date is not a correct Date format. Please select using the Calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf Not IsDate(WorklogDate.Text) And WorklogDate.Text <> "" And Not IsNothing(WorklogDate.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Worklog Date is not a correct Date format. Please select using the Calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf Not IsNumeric(WorklogDuration.Text) And WorklogDuration.Text <> "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Duration is not the correct format. Please enter a Number.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' The comment is the one required field; text made only of whitespace is rejected.
        If Trim(WorklogEntry.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please enter the Worklog Comment.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If


        If WorklogEntry.Text <> "" Then
            ' Column assignments are passed as an array of "Column = value" strings. Only slots 0
            ' to 8 are filled; the unused slots stay Nothing.
            Dim NewSearchString(255) As Object

            NewSearchString(0) = "ProblemID = '" & Session("RecordLockProblemID") & "'"
            ' Single quotes are doubled for the SQL literal. For example, a comment reading it's
            ' done becomes Comments = 'it''s done'.
            NewSearchString(1) = "Comments = '" & Replace(Replace(WorklogEntry.Text, "'", "''") & "'", ";", ";")

            'Commas in Hrs Worked field
            If Trim(WorklogDuration.Text) = "" Then
                NewSearchString(2) = "HoursWorked = 0"
            Else
                ' Decimal commas become points so the number reads in SQL. For example, 1,5 is
                ' sent as HoursWorked = 1.5.
                NewSearchString(2) = "HoursWorked = " & Replace(WorklogDuration.Text, ",", ".")
            End If


            'GET CURRENT DATE
            If WorklogDate.Text = "" Then

                ' With ServerTime enabled, the time comes from the data object through
                ' GetServerTime. When tracing is off and that call fails, it falls back to the web
                ' server's clock.
                If Session("ServerTime") = "Enabled" Then
                    TheDate = GetServerTime()
                Else
                    TheDate = Now
                End If

            Else
                ' CDate parses with the session locale set in Page_Load, so the same text can mean
                ' different days under different LCIDs.
                TheDate = CDate(WorklogDate.Text)
            End If
            ' Parts are not zero-padded, so nine hours, seven minutes and three seconds is written
            ' as 9:7:3. The year-month-day order makes the string independent of the locale the
            ' date was parsed with.
            DateString = Year(TheDate) & "-" & Month(TheDate) & "-" & Day(TheDate) & " " & Hour(TheDate) & ":" & Minute(TheDate) & ":" & Second(TheDate)
            NewSearchString(3) = "WorkLogDate = '" & DateString & "'"

            NewSearchString(4) = "Agent = '" & Replace(Session("LoginID"), "'", "''") & "'"

            ' A new record also gets CreateDate and Submitter. An update sends only LastModifiedBy
            ' and LastModifiedDate, and slots 5 and 6 stay Nothing, so no creation fields are
            ' sent.
            If WorklogID.Text = "" Then
                ' Audit timestamps use the web server clock even when ServerTime is enabled; only
                ' the worklog date follows that setting.
                Dim dtNow As Date = DateTime.Now
                If Not Trim(DateTime.Now).Length = 0 And IsDate(DateTime.Now) Then
                    Dim TheDateString As String = ""
                    TheDateString = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
                    NewSearchString(5) = "CreateDate = '" & Trim(TheDateString) & "'"
                End If

                Dim myDateString As String = ""
                myDateString = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

                NewSearchString(6) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
                NewSearchString(7) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
                NewSearchString(8) = "LastModifiedDate = '" & Trim(myDateString) & "'"
            Else
                Dim myDateString As String = ""
                Dim dtNow As Date = DateTime.Now
                myDateString = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

                NewSearchString(7) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
                NewSearchString(8) = "LastModifiedDate = '" & Trim(myDateString) & "'"
            End If

            If WorklogID.Text = "" Then
                Dim EAObj As Object = CreateObject("EasyAccess.biz")
                ' The return value is kept as the ID handed to the notification check below.
                myNewLastID = EAObj.EASave("ProblemWorkLog", "ProblemWorkLogID", NewSearchString, Session("LoginType"), Session("LoginID"), Session.SessionID)
                EAObj = Nothing
            Else
                LoginID = Session("LoginID")
                ' Val reads the leading number from the hidden ID text. For example, 42 gives 42,
                ' and non-numeric text gives 0.
                WorklogQuery = "ProblemWorkLogID = " & Val(WorklogID.Text) 'session not cast str
                myWorklogID = WorklogID.Text
                Dim EAObj As Object = CreateObject("EasyAccess.biz")
                myNewLastID = EAObj.EAUpdate(myWorklogID, "ProblemWorkLog", WorklogQuery, LoginID, NewSearchString, Session("LoginType"), Session("LoginID"), Session.SessionID)
                EAObj = Nothing
                ' The EAUpdate result is discarded and replaced with the edited record's ID, which
                ' the notification check then receives.
                myNewLastID = myWorklogID
            End If

        End If

        'CALL NOTIFICATION CHECK/SEND
        Dim EAObj2 As Object = CreateObject("EasyAccess.biz")
        ' Runs after each save or update, passing the record ID, the login and the ProblemWorklog
        ' category.
        rst = EAObj2.CheckNotificationCriteria(myNewLastID, Session("LoginID"), "ProblemWorklog", Session("LoginType"), Session("LoginID"), Session.SessionID)
        EAObj2 = Nothing

        'RESET DISPLAYS
        WorklogEntry.Text = ""
        WorklogDuration.Text = ""
        WorklogDate.Text = ""
        WorklogID.Text = ""
        Submitter.Text = ""
        LastModifiedBy.Text = ""
        LastModifiedDate.Text = ""
        CreateDate.Text = ""

        WorklogLabel.Text = Application.Item(Session("Language") & " Worklogs for Problem") & " " & Session("RecordLockProblemID")
        AddWorklog.Text = Application.Item(Session("Language") & " Save")

        DeleteWorklog.Enabled = False
        DeleteWorklog.Text = Application.Item(Session("Language") & " Delete")
        Yes.Enabled = False
        No.Enabled = False
        ' Dropping the saved draft keeps Page_Load from restoring the just-saved text on the next
        ' visit.
        ClearDirtyData()

        'AVOID ERROR ON FIRST PAGE LOAD.
        If Not IsNothing(Session("RecordLockProblemID")) Then
            Dim ProblemID As Object
            ' The grid is rebound only for a numeric problem ID; BindData itself checks only for
            ' Nothing.
            If IsNumeric(Session("RecordLockProblemID")) Then
                ProblemID = Session("RecordLockProblemID")
                BindData()
            End If
        End If

        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' The session is abandoned before the redirect, so all drafts, selections and page indexes
        ' are lost.
        Session.Abandon()
        Response.Redirect("Login.aspx")

        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub
    ''' <summary>
    ''' Returns the data object's time. With tracing off, a failure returns the web server's Now
    ''' instead of raising an error.
    ''' </summary>
    Function GetServerTime() As DateTime


        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim EAObj As Object = CreateObject("EasyAccess.biz")
        Dim TheDateTime As DateTime = EAObj.GetServerTime()
        EAObj = Nothing
        Return (TheDateTime)

        Exit Function
ErrorHandler:
        Return Now
    End Function
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' The draft is saved before leaving so that RestoreDirtyData refills the form on return.
        ' The navigation handlers below that call SaveDirtyData rely on the same pair.
        SaveDirtyData()
        Response.Redirect(Session("ConsolePage"))
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub
    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect("ProblemAssociations.aspx")
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub
    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub
    ''' <summary>
    ''' Highlight and draft keys are dropped on paging because the highlight is a row position
    ''' within a page and would point at a different worklog on the new page. The new index is
    ''' stored so that Page_Load restores it.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("ProblemHighlightedWorklog")
        Session.Remove("RecordLockProblemWorklogID")
        Session.Remove("ProblemHighlightedWorklogDate")
        Session.Remove("ProblemHighlightedWorklogDuration")
        Session.Remove("ProblemHighlightedWorklogEntry")

        Session.Remove("ProblemWorklogEntry")
        Session.Remove("ProblemWorklogDuration")
        Session.Remove("ProblemWorklogDate")

        Session.Remove("ProblemWorklogSelectionPageIndex")
        Session.Add("ProblemWorklogSelectionPageIndex", DataGrid1.CurrentPageIndex)
        BindData()
    End Sub
    ''' <summary>
    ''' Handles commands from the ID link column built in BindData. It copies the clicked row into
    ''' session and redirects to this page, so the next load is a fresh GET that reloads the record.
    ''' </summary>
    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        'HANDLER FOR DATAGRID LINK COLUMNS
        If e.CommandName = "WorklogDate_Click" Then
            ' The record ID comes from DataKeys at the clicked row's index, not from the cell
            ' text.
            Dim id As String = CStr(DataGrid1.DataKeys.Item(e.Item.ItemIndex))

            'REMEMBER CLICKED VALUE
            Session.Remove("ProblemHighlightedWorklog")
            Session.Add("ProblemHighlightedWorklog", e.Item.ItemIndex)
            Session.Remove("RecordLockProblemWorklogID")
            Session.Add("RecordLockProblemWorklogID", id)
            Session.Remove("ProblemWorklogWorklogID")

            Session.Remove("ProblemHighlightedWorklogDate")
            ' Cell positions follow the column order built in BindData: 0 is the ID, 1 the date, 2
            ' the agent, 3 the duration and 4 the comments.
            Session.Add("ProblemHighlightedWorklogDate", e.Item.Cells(1).Text)
            Session.Remove("ProblemHighlightedWorklogDuration")
            Session.Add("ProblemHighlightedWorklogDuration", e.Item.Cells(3).Text)
            Session.Remove("ProblemHighlightedWorklogEntry")
            ' BindData HTML-encoded the comments for display. Decoding restores the original text
            ' so it is not stored encoded on the next save.
            Session.Add("ProblemHighlightedWorklogEntry", Server.HtmlDecode(e.Item.Cells(4).Text))

            Session.Remove("ProblemWorklogEntry")
            ' The same values are written to the draft keys, so Page_Load's final RestoreDirtyData
            ' shows them.
            Session.Add("ProblemWorklogEntry", Server.HtmlDecode(e.Item.Cells(4).Text))

            Session.Remove("ProblemWorklogDuration")
            Session.Add("ProblemWorklogDuration", e.Item.Cells(3).Text)

            Session.Remove("ProblemWorklogDate")
            Session.Add("ProblemWorklogDate", e.Item.Cells(1).Text)


            ' Redirecting, rather than filling the controls here, makes Page_Load's non-postback
            ' branch run. That branch loads the record and relabels the buttons.
            Response.Redirect("ProblemWorklog.aspx")

        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the worklog grid for the problem in session. It fetches rows newest first, copies
    ''' them into a DataSet, recreates the columns, binds them and sets the paging and count labels.
    ''' Page_Load calls it, and so does every change handler.
    ''' </summary>
    Public Sub BindData()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim LastName_col As BoundColumn
        Dim StatusCol As BoundColumn
        Dim TypeCol As BoundColumn
        Dim DateCol As BoundColumn
        Dim rst As New ADODB.Recordset
        Dim ProblemID As Object

        Dim results As Object
        Dim TotalRecords As Object
        Dim SearchString As String
        Dim EAObj As Object
        Dim old_ds As Object
        Dim CurStartRow, CurEndRow As Integer
        Dim IDCol As ButtonColumn

        ProblemID = Session("RecordLockProblemID")

        If ProblemID Is Nothing Then
            Exit Sub
        End If

        ' The problem ID is inserted unquoted into the filter, so a numeric value is expected
        ' here.
        SearchString = "ProblemID = " & ProblemID
        old_ds = Session("MaxRows")
        results = Session("gbl_SortByField")
        TotalRecords = Session("gbl_SortByOrder")

        'BUILD SEARCH CRITERIA	
        EAObj = CreateObject("EasyAccess.biz")
        ' 999 sits in the argument where the single-record load in Page_Load passes 1. The sort
        ' puts the newest worklog date first.
        rst = EAObj.EAGet("ProblemWorkLog", "*", SearchString, 999, "WorkLogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' RecordCount becomes the total in the count label, independent of which page is shown.
        TotalRecords = rst.RecordCount
        Dim MyDataAdapter As New OleDbDataAdapter()
        Dim new_ds As New DataSet


        ' OleDbDataAdapter.Fill accepts an ADO recordset and copies its rows into the table
        ' Results of new_ds.
        MyDataAdapter.Fill(new_ds, rst, "Results")

        ' BoundColumn renders text as is, so comments are HTML-encoded first to show markup
        ' characters literally. DataGrid1_Click decodes them back.
        For Each CommentRow As System.Data.DataRow In new_ds.Tables(0).Rows
            If Not IsDBNull(CommentRow("Comments")) Then
                CommentRow("Comments") = Server.HtmlEncode(CStr(CommentRow("Comments")))
            End If
        Next

        ' Columns are cleared and rebuilt on every bind, which keeps their order, and so the cell
        ' indexes DataGrid1_Click reads, fixed.
        DataGrid1.Columns.Clear()

        IDCol = New ButtonColumn
        IDCol.HeaderText = Application.Item(Session("Language") & " ID")
        IDCol.DataTextField = "ProblemWorkLogID"
        ' This CommandName routes clicks in this column to DataGrid1_Click.
        IDCol.CommandName = "WorklogDate_Click"
        IDCol.ItemStyle.ForeColor = System.Drawing.Color.Blue
        IDCol.ItemStyle.Width = Unit.Pixel(14)
        DataGrid1.Columns.Add(IDCol)

        DateCol = New BoundColumn
        DateCol.HeaderText = Application.Item(Session("Language") & " Date")
        DateCol.DataField = "WorkLogDate"
        DateCol.ItemStyle.Width = Unit.Pixel(140)
        DataGrid1.Columns.Add(DateCol)

        StatusCol = New BoundColumn
        StatusCol.HeaderText = Application.Item(Session("Language") & " Agent")
        StatusCol.DataField = "Agent"
        StatusCol.ItemStyle.Width = Unit.Pixel(60)
        DataGrid1.Columns.Add(StatusCol)

        TypeCol = New BoundColumn
        TypeCol.HeaderText = Application.Item(Session("Language") & " Duration")
        TypeCol.DataField = "HoursWorked"
        TypeCol.ItemStyle.Width = Unit.Pixel(50)
        DataGrid1.Columns.Add(TypeCol)

        LastName_col = New BoundColumn
        LastName_col.HeaderText = Application.Item(Session("Language") & " Comments")
        LastName_col.DataField = "Comments"
        LastName_col.ItemStyle.Width = Unit.Pixel(400)
        DataGrid1.Columns.Add(LastName_col)

        DataGrid1.DataSource = new_ds.Tables(0)
        DataGrid1.DataBind()

        ' With no rows, the grid and the page label are hidden.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            ' A saved search criteria beginning with 1=2 leaves the count label blank instead of
            ' showing the no-worklogs message.
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application.Item(Session("Language") & " No worklogs for Problem") & " " & Session("RecordLockProblemID")
                NumFoundLabel.ForeColor = Color.White
            End If
        Else
            PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & (DataGrid1.CurrentPageIndex + 1) & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = Color.White
            DataGrid1.Visible = True
            ' Row numbers assume ten rows per page. For example, on the third page (index 2) with
            ' four rows, the start is 3*10-9 = 21 and the end is 21+4-1 = 24.
            CurStartRow = (DataGrid1.CurrentPageIndex + 1) * 10 - 9
            CurEndRow = CurStartRow + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & CurStartRow & "-" & CurEndRow & " " & Application.Item(Session("Language") & " Of") & " " & TotalRecords
            NumFoundLabel.ForeColor = Color.White
        End If

        MyDataAdapter.Dispose()
        EAObj = Nothing

        Exit Sub
ErrorHandler:
        ' A failed bind ends quietly, leaving the grid as it was before the call.
        Exit Sub
    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect("ProblemSearch.aspx")

        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' First step of a two-step delete: the button turns into a question, and only Yes or No can
    ''' continue.
    ''' </summary>
    Private Sub DeleteWorklog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteWorklog.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        DeleteWorklog.Text = Application.Item(Session("Language") & " Are you sure?")
        DeleteWorklog.Enabled = False
        Yes.Enabled = True
        No.Enabled = True
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub
    ''' <summary>
    ''' Second step of the delete. It checks the Delete permission, deletes the worklog in
    ''' WorklogID, clears the form and the session selection, returns to page one and rebinds.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler


        Dim myNewLastID As Object
        Dim rst As New ADODB.Recordset
        Dim myWorklogID As Object


        'CHECK PERMISSIONS FOR DELETE
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Incident") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to Delete a Worklog.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        myWorklogID = WorklogID.Text
        Dim EAObj As Object = CreateObject("EasyAccess.biz")
        ' Val turns the hidden ID into a number; empty text gives 0.
        myNewLastID = EAObj.EADelete("ProblemWorkLog", "ProblemWorkLogID= " & Val(myWorklogID), Session("LoginType"), Session("LoginID"), Session.SessionID)
        EAObj = Nothing


        Session.Remove("RecordLockProblemWorklogID")

        DeleteWorklog.Enabled = False
        DeleteWorklog.Text = Application.Item(Session("Language") & " Delete")
        Session.Remove("ProblemHighlightedWorklogEntry")
        WorklogEntry.Text = ""
        Session.Remove("ProblemHighlightedWorklogDate")
        WorklogDate.Text = ""
        Session.Remove("ProblemHighlightedWorklogDuration")
        WorklogDuration.Text = ""
        Session.Remove("ProblemHighlightedWorklog")
        WorklogID.Text = ""
        CreateDate.Text = ""
        Submitter.Text = ""
        LastModifiedDate.Text = ""
        LastModifiedBy.Text = ""
        ClearDirtyData()
        AddWorklog.Text = Application.Item(Session("Language") & " Save")
        DeleteWorklog.Text = Application.Item(Session("Language") & " Delete")
        DeleteWorklog.Enabled = False
        Yes.Enabled = False
        No.Enabled = False

        WorklogLabel.Text = Application.Item(Session("Language") & " Worklogs for Problem ") & " " & Session("RecordLockProblemID")

        'RESET PAGE NUMBER
        DataGrid1.CurrentPageIndex = 0
        Session.Remove("ProblemWorklogSelectionPageIndex")
        Session.Remove("ProblemHighlightedWorklog")
        BindData()

        Exit Sub
ErrorHandler:
        Exit Sub

    End Sub
    ''' <summary>
    ''' Cancels the confirmation and re-enables Delete; the loaded worklog stays in the form.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        DeleteWorklog.Text = Application.Item(Session("Language") & " Delete")
        DeleteWorklog.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Discards the current selection and draft, empties every field, returns to page one and
    ''' rebinds. The next Save therefore inserts a new worklog.
    ''' </summary>
    Private Sub ClearWorklog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearWorklog.Click

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler


        Session.Remove("RecordLockProblemWorklogID")
        DeleteWorklog.Enabled = False
        DeleteWorklog.Text = Application.Item(Session("Language") & " Delete")
        Session.Remove("ProblemHighlightedWorklogEntry")
        WorklogEntry.Text = ""
        Session.Remove("ProblemHighlightedWorklogDate")
        WorklogDate.Text = ""
        Session.Remove("ProblemHighlightedWorklogDuration")
        WorklogDuration.Text = ""
        Session.Remove("ProblemHighlightedWorklog")
        WorklogID.Text = ""
        CreateDate.Text = ""
        Submitter.Text = ""
        LastModifiedDate.Text = ""
        LastModifiedBy.Text = ""
        AddWorklog.Text = Application.Item(Session("Language") & " Save")

        WorklogLabel.Text = Application.Item(Session("Language") & " Worklogs for Problem ") & " " & Session("RecordLockProblemID")

        DeleteWorklog.Text = Application.Item(Session("Language") & " Delete")
        DeleteWorklog.Enabled = False
        Yes.Enabled = False
        No.Enabled = False
        'RESET PAGE NUMBER
        DataGrid1.CurrentPageIndex = 0
        Session.Remove("ProblemWorklogSelectionPageIndex")
        Session.Remove("ProblemHighlightedWorklog")


        ClearDirtyData()
        BindData()

        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub
    ''' <summary>
    ''' Updates the worklog named by the session's RecordLockProblemWorklogID with the form values,
    ''' then clears the form and the selection and rebinds. Unlike AddWorklog_Click, it sends no
    ''' audit fields, leaves decimal commas as typed and runs no notification check.
    ''' </summary>
    Private Sub ModifyWorklog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler


        Dim myNewLastID As Object

        'GET DATE INFO FOR LASTMODIFIEDDATE FIELD
        Dim DateString As String
        Dim TheDate As Date

        If Not IsDate(WorklogDate.Text) And WorklogDate.Text <> "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Worklog Date is not a correct Date format. Please select using the Calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf Not IsDate(WorklogDate.Text) And WorklogDate.Text <> "" And Not IsNothing(WorklogDate.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Worklog Date is not a correct Date format. Please select using the Calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf Not IsNumeric(WorklogDuration.Text) And WorklogDuration.Text <> "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Duration is not the correct format. Please enter a number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf Not IsNothing(WorklogDuration.Text) And WorklogDuration.Text <> "" Then
            If Not IsNumeric(WorklogDuration.Text) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Worklog Duration must be Numeric.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If


        If WorklogEntry.Text <> "" Then

            Dim NewSearchString(255) As Object

            NewSearchString(0) = "ProblemID = " & Session("RecordLockProblemID")
            ' This local WorklogID shadows the WorklogID control only inside this If block; the
            ' reset below refers to the control again.
            Dim WorklogID As Object = Session("RecordLockProblemWorklogID")
            NewSearchString(1) = "Comments = '" & Replace(WorklogEntry.Text, "'", "''") & "'"
            NewSearchString(1) = Replace(NewSearchString(1), ";", ";")

            If WorklogDuration.Text = "" Then
                NewSearchString(2) = "HoursWorked =  0"
            Else
                ' The duration text is sent as typed, so a decimal comma reaches the update
                ' unchanged.
                NewSearchString(2) = "HoursWorked = " & WorklogDuration.Text
            End If

            'GET CURRENT DATE
            If WorklogDate.Text = "" Then

                If Session("ServerTime") = "Enabled" Then
                    TheDate = GetServerTime()
                Else
                    TheDate = Now
                End If

            Else
                TheDate = CDate(WorklogDate.Text)
            End If
            DateString = Year(TheDate) & "-" & Month(TheDate) & "-" & Day(TheDate) & " " & Hour(TheDate) & ":" & Minute(TheDate) & ":" & Second(TheDate)

            NewSearchString(3) = "WorkLogDate = '" & DateString & "'"

            NewSearchString(4) = "Agent = '" & Replace(Session("LoginID"), "'", "''") & "'"


            'MODIFY WORKLOG
            Dim EAObj As Object = CreateObject("EasyAccess.biz")
            myNewLastID = EAObj.EAUpdate(WorklogID, "ProblemWorkLog", "WorklogID = " & WorklogID, Session("LoginID"), NewSearchString, Session("LoginType"), Session("LoginID"), Session.SessionID)

        End If

        'RESET DISPLAYS
        Session.Remove("RecordLockProblemWorklogID")

        DeleteWorklog.Enabled = False
        ClearWorklog.Enabled = True
        DeleteWorklog.Text = Application.Item(Session("Language") & " Delete")
        Session.Remove("ProblemHighlightedWorklogEntry")
        WorklogEntry.Text = ""
        Session.Remove("ProblemHighlightedWorklogDate")
        WorklogDate.Text = ""
        Session.Remove("ProblemHighlightedWorklogDuration")
        WorklogDuration.Text = ""
        Session.Remove("ProblemHighlightedWorklog")
        WorklogID.Text = ""
        ClearDirtyData()
        ' Rebinds only when a non-empty problem ID is in session.
        If Session("RecordLockProblemID") <> "" And Not IsNothing(Session("RecordLockProblemID")) Then
            Dim myProblemID As Object = Session("RecordLockProblemID")
            BindData()
        End If


        Exit Sub
ErrorHandler:
        Exit Sub

    End Sub

    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        'SAVE SESSION PARAMETER
        Session.Remove("StartNewProblem")
        Session.Add("StartNewProblem", "True")
        Response.Redirect("Problem.aspx")

        Exit Sub
ErrorHandler:
        Exit Sub

    End Sub
    ''' <summary>
    ''' Asks the data object whether AgentID holds PermissionType on EAModule. LDAP logins are
    ''' checked under their login type name instead of their own ID. With tracing off, any error
    ''' returns the Boolean default of False.
    ''' </summary>
    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler


        If Session("LoginType") = "LDAP-Agent" Then AgentID = "LDAP-Agent"
        If Session("LoginType") = "LDAP-Contact" Then AgentID = "LDAP-Contact"

        Dim ret As Boolean

        Dim EAObj As Object = CreateObject("EasyAccess.biz")
        ret = EAObj.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        CheckPermissions = ret
        EAObj = Nothing

        Exit Function
ErrorHandler:
        Exit Function
    End Function

    ''' <summary>
    ''' Copies the eight form fields into ProblemWorklog session keys so that unsaved input survives
    ''' navigation. RestoreDirtyData reads them back and ClearDirtyData removes them. Removing
    ''' before adding replaces any earlier value.
    ''' </summary>
    Public Sub SaveDirtyData()

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler


        If Not IsNothing(WorklogEntry.Text) Then
            Session.Remove("ProblemWorklogEntry")
            Session.Add("ProblemWorklogEntry", WorklogEntry.Text)
        End If

        If Not IsNothing(WorklogDuration.Text) Then
            Session.Remove("ProblemWorklogDuration")
            Session.Add("ProblemWorklogDuration", WorklogDuration.Text)

        End If

        If Not IsNothing(WorklogDate.Text) Then
            Session.Remove("ProblemWorklogDate")
            Session.Add("ProblemWorklogDate", WorklogDate.Text)
        End If

        If Not IsNothing(Submitter.Text) Then
            Session.Remove("ProblemWorklogSubmitter")
            Session.Add("ProblemWorklogSubmitter", Submitter.Text)
        End If

        If Not IsNothing(CreateDate.Text) Then
            Session.Remove("ProblemWorklogCreateDate")
            Session.Add("ProblemWorklogCreateDate", CreateDate.Text)
        End If

        If Not IsNothing(LastModifiedBy.Text) Then
            Session.Remove("ProblemWorklogLastModifiedBy")
            Session.Add("ProblemWorklogLastModifiedBy", LastModifiedBy.Text)
        End If

        If Not IsNothing(LastModifiedDate.Text) Then
            Session.Remove("ProblemWorklogLastModifiedDate")
            Session.Add("ProblemWorklogLastModifiedDate", LastModifiedDate.Text)
        End If

        If Not IsNothing(WorklogID.Text) Then
            Session.Remove("ProblemWorklogWorklogID")
            Session.Add("ProblemWorklogWorklogID", WorklogID.Text)
        End If


        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub
    ''' <summary>
    ''' Fills each form field whose session key exists; a field without a saved value keeps its
    ''' current text.
    ''' </summary>
    Public Sub RestoreDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Not IsNothing(Session("ProblemWorklogEntry")) Then
            WorklogEntry.Text = Session("ProblemWorklogEntry")
        End If

        If Not IsNothing(Session("ProblemWorklogDuration")) Then
            WorklogDuration.Text = Session("ProblemWorklogDuration")
        End If

        If Not IsNothing(Session("ProblemWorklogDate")) Then
            WorklogDate.Text = Session("ProblemWorklogDate")
        End If

        If Not IsNothing(Session("ProblemWorklogSubmitter")) Then
            Submitter.Text = Session("ProblemWorklogSubmitter")
        End If

        If Not IsNothing(Session("ProblemWorklogCreateDate")) Then
            CreateDate.Text = Session("ProblemWorklogCreateDate")
        End If

        If Not IsNothing(Session("ProblemWorklogLastModifiedDate")) Then
            LastModifiedDate.Text = Session("ProblemWorklogLastModifiedDate")
        End If

        If Not IsNothing(Session("ProblemWorklogLastModifiedBy")) Then
            LastModifiedBy.Text = Session("ProblemWorklogLastModifiedBy")
        End If

        If Not IsNothing(Session("ProblemWorklogWorklogID")) Then
            WorklogID.Text = Session("ProblemWorklogWorklogID")
        End If
        Exit Sub
ErrorHandler:
        Exit Sub

    End Sub
    ''' <summary>
    ''' Drops all eight draft keys. The last key differs in letter case from the one SaveDirtyData
    ''' writes, but it names the same entry because session keys are case-insensitive.
    ''' </summary>
    Public Sub ClearDirtyData()

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler


        Session.Remove("ProblemWorklogEntry")
        Session.Remove("ProblemWorklogDuration")
        Session.Remove("ProblemWorklogDate")
        Session.Remove("ProblemWorklogSubmitter")
        Session.Remove("ProblemWorklogCreateDate")
        Session.Remove("ProblemWorklogLastModifiedDate")
        Session.Remove("ProblemWorklogLastModifiedBy")
        Session.Remove("ProblemWorklogWorkLogID")

        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    Private Sub ProblemButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProblemButton.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect("Problem.aspx")
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub
    Private Sub Finances_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finances.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler


        SaveDirtyData()
        Response.Redirect("ProblemFinance.aspx")
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub
    Private Sub ImpactedAreas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImpactedAreas.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect("ProblemImpactedAreas.aspx")
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub
    Private Sub AttachmentsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AttachmentsButton.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect("ProblemAttachments.aspx")
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub
    Private Sub AuditButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AuditButton.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect("ProblemAudit.aspx")
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub
    ''' <summary>
    ''' Saves the draft, then opens the problem search.
    ''' </summary>
    Private Sub MyChangeRequests_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        Response.Redirect("ProblemSearch.aspx")
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    Private Sub MyPendingApprovals_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        Response.Redirect("ProblemSearch.aspx")
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    Private Sub NewChangeRequest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' Starting a new problem discards the worklog draft and sets StartNewProblem to True
        ' before opening Problem.aspx.
        ClearDirtyData()
        Session.Remove("StartNewProblem")
        Session.Add("StartNewProblem", "True")
        Response.Redirect("Problem.aspx")
        Exit Sub
ErrorHandler:
        Exit Sub

    End Sub
    ''' <summary>
    ''' Unlike the other tab buttons, Resolution discards the draft instead of saving it.
    ''' </summary>
    Private Sub ResolutionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResolutionButton.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ClearDirtyData()
        Response.Redirect("ProblemResolution.aspx")

        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    Private Sub IncidentConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentConsole.Click


        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect("IncidentConsole.aspx")

        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub
    ''' <summary>
    ''' Sets OpenProblemRedirect to True and Priority1Redirect to False, and clears the stored
    ''' search grid page, before opening the problem search.
    ''' </summary>
    Private Sub MyProblemRequests_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyProblemRequests.Click

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Session.Remove("OpenProblemRedirect")
        Session.Add("OpenProblemRedirect", "True")
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "False")

        'SAVE SESSION PAREMETERS TO RETURN TO PREVIOUS PAGE
        Session.Remove("ProblemSearchDatagridPage")

        Response.Redirect("ProblemSearch.aspx")

        Exit Sub
ErrorHandler:
        Exit Sub

    End Sub
    ''' <summary>
    ''' Sets OpenIncidentRedirect to True and Priority1Redirect to False, and clears the stored
    ''' search grid page, before opening the incident search.
    ''' </summary>
    Private Sub MyOpenIncidents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyOpenIncidents.Click


        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler


        SaveDirtyData()
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "False")

        'SAVE SESSION PAREMETERS TO RETURN TO PREVIOUS PAGE
        Session.Remove("SearchDatagridPage")

        Response.Redirect("Search.aspx")


        Exit Sub
ErrorHandler:
        Exit Sub

    End Sub


    Private Sub NewProblemRequest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewProblemRequest.Click

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler


        'CLEAR SESSION PARAMETERS FOR NEW PAGE
        ClearDirtyData()
        Session.Remove("StartNewProblem")
        Session.Add("StartNewProblem", "True")
        Response.Redirect("Problem.aspx")

        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Opens help without saving the draft and without the tracing error switch.
    ''' </summary>
    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub
End Class
