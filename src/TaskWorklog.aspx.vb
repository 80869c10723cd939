Option Strict Off
Option Explicit On
Imports System.Drawing
Imports System.Web.UI.WebControls
#Const cMethodTrace = True

''' <summary>
''' Code-behind for the worklog page of the task whose ID is in Session("RecordLockTaskID"). It
''' lists that task's worklog entries in DataGrid1 and lets the user add, edit or delete one through
''' a business object made with CreateObject. State between requests lives in session keys: the
''' selected row (Highlighted*), the grid page, and unsaved field text (TaskWorklog*). The
''' navigation handlers stash that text with SaveDirtyData before redirecting, and Page_Load puts it
''' back with RestoreDirtyData.
''' </summary>
Public Class TaskWorklog
    Inherits System.Web.UI.Page

    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Order matters here. It first handles contact logins, the locale and the captions, then exits
    ''' if no task is selected. It next loads the selected worklog record on a first load, restores
    ''' the grid page and binds it, and highlights the selected row. It then copies the highlighted
    ''' row's values, applies the task lock, and finally restores stashed text. Each later step
    ''' overwrites fields set by an earlier one.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' When Session("Tracing") is exactly "False", any error jumps to the empty handler at the
        ' end, so the page renders whatever was set so far. A missing or other value compares
        ' unequal, and then errors surface.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' Contact logins, including LDAP contacts, may not use this page and are sent to their
        ' console page. Redirect ends the request, so none of the later steps run for them.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If


        ' Put user code to initialize the page here
        ErrorMessage.Text = ""
        'Locale
        If Not IsNothing(Session("LCID")) Then
            ' An LCID of 0 is skipped. Only a nonzero value replaces the session culture, which
            ' then governs how dates and numbers are parsed and printed below.
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If
        'Tool Tip
        If Not Page.IsPostBack Then Call LoadToolTip()
        'Language
        If Session("Language") <> "English" And Not Page.IsPostBack Then
            ' Captions are translated only on a non-English first request. Postbacks keep the
            ' translated text, so it is not looked up again.
            Call Translate()
        End If

        Dim RSView As ADODB.Recordset

        Session.Remove("WorklogTimeEntryRedirect")

        'Lock Task Record
        Dim ChangeID As Object = Session("RecordLockTaskID")
        ' With no task selected the page stops here, before any record read or grid binding.
        If ChangeID Is Nothing Then Exit Sub
        ' A value of -1 in the task ID is treated as an expired-licence marker: the user gets a
        ' message box and nothing else loads.
        If ChangeID = -1 Then
            ' Message boxes are shown by putting a client-side VBScript block into the
            ' ErrorMessage label. The text comes from the Application table under the key
            ' "<Language> <English text>".
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Your current server license has expired. Please contact BeldaLia sales at 800-555-0100 or 905-555-0199 or visit our web site at http://www.vendor.example .") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf Not IsNothing(Session("RecordLockTaskWorkLogID")) Then
            ' The Application table serves as the translation dictionary. For example, with
            ' Language "French" the first lookup key is "French WorkLog"; a missing key yields
            ' Nothing, which adds nothing to the string.
            WorklogLabel.Text = Application(Session("Language") & " WorkLog") & " " & Session("RecordLockTaskWorkLogID") & Application(Session("Language") & " for Task") & " " & Session("RecordLockTaskID")
        End If
        ' Stashed text is restored twice on a first load: here, and again at the end of Page_Load.
        ' Only the second restore is sure to win over the record and row values loaded in between.
        If Not Page.IsPostBack Then
            Call RestoreDirtyData()

            'Save Last Page
            Session.Remove("LastPage")
            ' The referring URL is saved as LastPage when present. With no referrer, the key
            ' simply stays removed.
            If Not Request.UrlReferrer Is Nothing Then
                Session.Add("LastPage", Request.UrlReferrer.ToString)
            End If

        End If
        'Fill Fields with Data from last selected Worklog
        Dim RSWorklog As ADODB.Recordset
        ' ASP.NET session keys ignore case, so this reads the same entry that DataGrid1_Click
        ' writes as "RecordLockTaskWorklogID".
        Dim RecordLockTaskWorklogID As String = Session("RecordLockTaskWorkLogID")
        If RecordLockTaskWorklogID IsNot Nothing And Not Page.IsPostBack Then
            RSWorklog = New ADODB.Recordset

            WorklogLabel.Text = Application(Session("Language") & " WorkLog") & " " & RecordLockTaskWorklogID & Application(Session("Language") & " For Task") & " " & Session("RecordLockTaskID")
            ' The business object returns at most one row whose TaskWorkLogID matches. Reading
            ' Fields from an empty ADO recordset raises an error, which under the handler ends
            ' Page_Load before the grid is bound.
            Dim Lock As Object = CreateObject("BeldaLia.biz")
            ' The worklog ID is joined into the criterion unquoted. The row is therefore found
            ' only when the session holds a numeric ID, as DataGrid1_Click stores it from the
            ' grid's data keys.
            RSWorklog = Lock.EAGet("TaskWorkLog", "*", "TaskWorkLogID = " & RecordLockTaskWorklogID, 1, "TaskWorkLogID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            'Comments
            If Not IsDBNull(RSWorklog.Fields("Comments").Value) Then WorklogEntry.Text = RSWorklog.Fields("Comments").Value
            'HoursWorked
            If Not IsDBNull(RSWorklog.Fields("HoursWorked").Value) Then WorklogDuration.Text = RSWorklog.Fields("HoursWorked").Value
            'WorkLogDate
            If Not IsDBNull(RSWorklog.Fields("WorkLogDate").Value) Then WorklogDate.Text = RSWorklog.Fields("WorkLogDate").Value
            'Submitter
            If Not IsDBNull(RSWorklog.Fields("Submitter").Value) Then Submitter.Text = RSWorklog.Fields("Submitter").Value
            'LastModifiedDate
            If Not IsDBNull(RSWorklog.Fields("LastModifiedDate").Value) Then LastModifiedDate.Text = RSWorklog.Fields("LastModifiedDate").Value
            'CreateDate
            If Not IsDBNull(RSWorklog.Fields("CreateDate").Value) Then CreateDate.Text = RSWorklog.Fields("CreateDate").Value
            'LastModifiedBy
            If Not IsDBNull(RSWorklog.Fields("LastModifiedBy").Value) Then LastModifiedBy.Text = RSWorklog.Fields("LastModifiedBy").Value
            'Worklog ID
            WorklogID.Text = RecordLockTaskWorklogID
            ' This only changes the caption. AddWorklog_Click chooses between insert and update by
            ' whether WorklogID.Text is empty, not by this text.
            AddWorklog.Text = "Modify WorkLog"
            DeleteWorklog.Enabled = True
        End If
        'Page
        If Not IsNothing(Session("TaskWorklogSelectionPageIndex")) Then
            ' The page index comes from DataGrid1_Paged. It must be set before BindData so the
            ' binding shows that page.
            DataGrid1.CurrentPageIndex = Session("TaskWorklogSelectionPageIndex")
        End If
        'Refresh DataGrid
        If Not ChangeID Is Nothing Then
            ' The early exit above guarantees a task ID here, so the grid is bound on every
            ' request that gets this far.
            Call BindData()
        End If

        'Highlight Selected Worklog record
        If Not IsNothing(Session("HighlightedTaskWorklog")) Then
            ' HighlightedTaskWorklog is an item index on the page that was current when the row
            ' was clicked; paging and deleting remove it. If the index is beyond the bound items,
            ' SelectedItem is Nothing and the colour assignments raise an error, which the handler
            ' swallows.
            DataGrid1.SelectedIndex = Session("HighlightedTaskWorklog")
            DataGrid1.SelectedItem.BackColor = Color.Gray
            DataGrid1.SelectedItem.ForeColor = Color.White
        Else
            ' With no highlighted row there is nothing to delete, so only Clear stays usable.
            ClearWorklog.Enabled = True
            DeleteWorklog.Enabled = False
        End If

        ' On a first load, the values DataGrid1_Click copied from the grid cells replace those
        ' just read from the record. The comment text was HTML-decoded when it was stored.
        If Not IsNothing(Session("RecordLockTaskWorklogID")) And Not Page.IsPostBack Then
            WorklogID.Text = Session("RecordLockTaskWorklogID")
            DeleteWorklog.Enabled = True
            DeleteWorklog.Text = "Delete Worklog"
            WorklogEntry.Text = Session("HighlightedTaskWorklogEntry")
            WorklogDate.Text = Session("HighlightedTaskWorklogDate")
            WorklogDuration.Text = Session("HighlightedTaskWorklogDuration")

        End If
        ' A locked task makes the form read-only. Clear stays enabled so the user can still drop
        ' the selection.
        If Not IsNothing(Session("TaskLocked")) Then
            If Session("TaskLocked") = "True" Then
                WorklogEntry.Enabled = False
                AddWorklog.Enabled = False
                DeleteWorklog.Enabled = False
                ClearWorklog.Enabled = True
                WorklogDate.Enabled = False
                WorklogDuration.Enabled = False

            End If
        End If
        If Not Page.IsPostBack Then
            ' This second restore runs after the lock check, so stashed text reappears even in
            ' disabled fields.
            Call RestoreDirtyData()
        End If
        Exit Sub
' This handler is empty: a swallowed error leaves the page half-initialised but still rendered.
ErrorHandler:
    End Sub
    ''' <summary>
    ''' Sets each caption from the Application table under "&lt;Language&gt; &lt;English text&gt;".
    ''' A missing entry leaves that caption empty. Page_Load may later replace the WorklogLabel text
    ''' set here with a worklog-specific heading.
    ''' </summary>
    Private Sub Translate()
        WorklogLabel.Text = Application(Session("Language") & " Task Worklog")
        SearchButton.Text = Application(Session("Language") & " Search")
        ChangeButton.Text = Application(Session("Language") & " Change")
        TasksButton.Text = Application(Session("Language") & " Task")
        AttachmentsButton.Text = Application(Session("Language") & " Attachments")
        Associations.Text = Application(Session("Language") & " Associations")
        AuditButton.Text = Application(Session("Language") & " Audit")
        Worklogs.Text = Application(Session("Language") & " Worklogs")
        CommentLabel.Text = Application(Session("Language") & " Comments")
        DurationLabel1.Text = Application(Session("Language") & " Duration")
        WorkLogDateLabel.Text = Application(Session("Language") & " Date")
        MainConsole.Text = Application(Session("Language") & " Main Console")
        ChangeConsole.Text = Application(Session("Language") & " Change Console")
        HelpLink.Text = Application(Session("Language") & " Help")

        ChangeSettings.Text = Application(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application(Session("Language") & " Change My Password")
        NewChangeRequest.Text = Application(Session("Language") & " New Change Request")
        MyChangeRequests.Text = Application(Session("Language") & " My Change Requests")

        Logout.Text = Application(Session("Language") & " Logout")
        AddWorklog.Text = Application(Session("Language") & " Save")
        ClearWorklog.Text = Application(Session("Language") & " Clear")
        DeleteWorklog.Text = Application(Session("Language") & " Delete")
        Yes.Text = Application(Session("Language") & " Yes")
        No.Text = Application(Session("Language") & " No")

    End Sub


    ''' <summary>
    ''' Only English sessions get tooltips and this heading. Other languages get their heading from
    ''' Translate instead.
    ''' </summary>
    Private Sub LoadToolTip()
        If Session("Language") = "English" Then
            WorklogDuration.ToolTip = "Please enter the time spent performing the work described in the Worklog"
            WorklogDate.ToolTip = "Please enter the date the work was performed"
            WorklogLabel.Text = "Worklogs for Task " & Session("RecordLockTaskID")
        End If

    End Sub

    ''' <summary>
    ''' Validates the form and builds the Criteria array of "Field = value" strings. It then calls
    ''' EASave when WorklogID.Text is empty, or EAUpdate for that ID otherwise. After that it runs
    ''' the notification check, clears the form, the selection and the stash, and rebinds the grid.
    ''' </summary>
    Private Sub AddWorklog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddWorklog.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim bizObject As Object
        Dim Lock As Object
        Dim Success As Object
        Dim RSChangeWorklog As ADODB.Recordset
        Dim ChangeWorklogID As String
        Dim ChangeID As Object
        Dim ParsedWorklogID As Long

        'Validate input
        If Not IsDate(WorklogDate.Text) And WorklogDate.Text <> "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " The Worklog Date is not a proper Date format. Please select using the Calendar.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Not IsDate(WorklogDate.Text) And WorklogDate.Text <> "" And Not IsNothing(WorklogDate.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " The Worklog Date is not a proper Date format. Please select using the Calendar.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' An empty duration is allowed and is saved as 0. IsNumeric follows the session culture,
        ' so "1,5" passes where the comma is the decimal separator.
        If Not IsNumeric(WorklogDuration.Text) And WorklogDuration.Text <> "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " The Duration is not the correct format. Please enter a number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If IsNothing(WorklogDuration.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " The Duration is not the correct format. Please enter a number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Not IsNothing(WorklogDuration.Text) And WorklogDuration.Text <> "" Then
            If Not IsNumeric(WorklogDuration.Text) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " The Worklog Duration must be Numeric. Please enter the number of hours you have worked on this entry, example 30 Minutes = 0.5 hours.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If

        ' A comment is required, and whitespace alone counts as empty. Since a blank comment exits
        ' here, the save block below always runs.
        If Trim(WorklogEntry.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please enter the Worklog Comment.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' A non-empty worklog ID must parse as a Long, or the click ends without any message. Only
        ' an integer form can then reach the TaskWorkLogID criterion used for an update.
        If WorklogID.Text <> "" And Not Long.TryParse(WorklogID.Text, ParsedWorklogID) Then
            Exit Sub
        End If

        ' The array has 256 slots, and only indexes 0 to 8 are filled here. On an update, slots 5
        ' and 6 stay Nothing, so CreateDate and Submitter are not part of that call.
        Dim Criteria(255) As Object
        Dim ChangesincidentID As String
        Dim active As Object
        Dim WorklogMemo As String
        Dim COlumnQuantity, Counter As Integer
        Dim ChangeDateField As Object
        Dim NewWorklogDate As Date
        Dim WorklogDateString As String
        Dim submitCreateDate As String

        'Handle Comments with single quotes
        If WorklogEntry.Text <> "" Then
            Criteria(0) = "TaskID = '" & Session("RecordLockTaskID") & "'"
            ' Single quotes are doubled for the SQL string literal. For example, O'Brien becomes
            ' 'O''Brien'.
            Criteria(1) = "Comments = '" & Replace(Replace(WorklogEntry.Text, "'", "''") & "'", ";", ";")
            If WorklogDuration.Text = "" Then
                Criteria(2) = "HoursWorked = 0"
            Else
                ' A comma decimal separator is turned into a period. For example, "1,5" becomes
                ' "HoursWorked = 1.5".
                Criteria(2) = "HoursWorked = " & Replace(WorklogDuration.Text, ",", ".")
            End If
            ' A blank date takes the business object's clock when ServerTime is "Enabled", and
            ' otherwise the web server's clock.
            If WorklogDate.Text = "" Then
                If Session("ServerTime") = "Enabled" Then
                    NewWorklogDate = GetServerTime()
                Else
                    NewWorklogDate = Now
                End If
            Else
                NewWorklogDate = CDate(WorklogDate.Text)
            End If
            ' The parts are joined without zero padding and without seconds. For example, day 5 of
            ' month 3 of year Y at 9:07 becomes "Y-3-5 9:7", so saved worklog times always have
            ' zero seconds.
            WorklogDateString = (CStr(Year(NewWorklogDate)) & "-" & CStr(Month(NewWorklogDate)) & "-" & CStr(Day(NewWorklogDate)) & " " & CStr(Hour(NewWorklogDate)) & ":" & CStr(Minute(NewWorklogDate)))
            Criteria(3) = "WorkLogDate = '" & WorklogDateString & "'"

            ' Agent is always the current login, so editing an existing entry also makes the
            ' editor its agent.
            Criteria(4) = "Agent = '" & Replace(Session("LoginID"), "'", "''") & "'"
            'Update LastModifiedDate and Submitter when Adding a Worklog
            If WorklogID.Text = "" Then
                Dim dtNow As Date = DateTime.Now
                If Trim(CStr(DateTime.Now)).Length <> 0 And IsDate(DateTime.Now) Then
                    submitCreateDate = ""
                    submitCreateDate = CStr(Year(dtNow)) & "-" & CStr(Month(dtNow)) & "-" & CStr(Day(dtNow)) & " " & CStr(Hour(dtNow)) & ":" & CStr(Minute(dtNow)) & ":" & CStr(Second(dtNow))
                    Criteria(5) = "CreateDate = '" & Trim(submitCreateDate) & "'"
                End If
                submitCreateDate = ""
                submitCreateDate = CStr(Year(dtNow)) & "-" & CStr(Month(dtNow)) & "-" & CStr(Day(dtNow)) & " " & CStr(Hour(dtNow)) & ":" & CStr(Minute(dtNow)) & ":" & CStr(Second(dtNow))
                Criteria(6) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
                Criteria(7) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
                Criteria(8) = "LastModifiedDate = '" & Trim(submitCreateDate) & "'"
            Else
                submitCreateDate = ""
                Dim dtNow As Date = DateTime.Now
                submitCreateDate = CStr(Year(dtNow)) & "-" & CStr(Month(dtNow)) & "-" & CStr(Day(dtNow)) & " " & CStr(Hour(dtNow)) & ":" & CStr(Minute(dtNow)) & ":" & CStr(Second(dtNow))
                Criteria(7) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
                Criteria(8) = "LastModifiedDate = '" & Trim(submitCreateDate) & "'"
            End If
            'Save Worklog
            If WorklogID.Text = "" Then     ' New worklog
                bizObject = CreateObject("BeldaLia.biz")
                ' The return value of EASave is kept in Success and passed to
                ' CheckNotificationCriteria below.
                Success = bizObject.EASave("TaskWorkLog", "TaskWorkLogID", Criteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
                bizObject = Nothing
            Else                            ' Existing worklog
                ChangeWorklogID = Session("LoginID")
                ChangesincidentID = "TaskWorkLogID = " & WorklogID.Text
                ChangeDateField = WorklogID.Text
                bizObject = CreateObject("BeldaLia.biz")
                ' The return value of EAUpdate is not used. Success is then set to the worklog ID,
                ' so the notification check gets the ID on the update path.
                Success = bizObject.EAUpdate(ChangeDateField, "TaskWorkLog", ChangesincidentID, ChangeWorklogID, Criteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
                bizObject = Nothing
                Success = ChangeDateField
            End If
        End If

        Dim Lockbiz As Object
        Lockbiz = CreateObject("BeldaLia.biz")
        ' The notification check runs after both insert and update, with "TaskWorklog" as the
        ' module name.
        active = Lockbiz.CheckNotificationCriteria(Success, Session("LoginID"), "TaskWorklog", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Lockbiz = Nothing

        'Clear Fields
        WorklogEntry.Text = ""
        ' Emptying WorklogID makes the next Save create a new entry rather than update this one.
        WorklogDuration.Text = ""
        WorklogDate.Text = ""
        WorklogID.Text = ""
        Submitter.Text = ""
        LastModifiedBy.Text = ""
        LastModifiedDate.Text = ""
        CreateDate.Text = ""
        DeleteWorklog.Enabled = False
        DeleteWorklog.Text = Application(Session("Language") & " Delete")
        Yes.Enabled = False
        No.Enabled = False

        WorklogLabel.Text = Application(Session("Language") & " Worklogs for Task") & " " & Session("RecordLockTaskID")
        AddWorklog.Text = Application(Session("Language") & " Save")

        ' The stash is cleared so a later first load does not bring back the text that was just
        ' saved.
        Call ClearDirtyData()
        'Refresh DataGrid
        If Session("RecordLockTaskID") <> "" And Not Session("RecordLockTaskID") Then
            ChangeID = Session("RecordLockTaskID")
            Call BindData()
        End If

        Exit Sub
ErrorHandler:
        ' Double quotes in the error text become single quotes, and CR and LF become spaces. This
        ' keeps the text inside one VBScript string literal on one line.
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Replace(Replace(Replace(Err.Description, """", "'"), vbCr, " "), vbLf, " ") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' The session is abandoned before redirecting, so every session key this page relies on is
        ' gone.
        Session.Abandon()
        Response.Redirect("Login.aspx")


        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Asks the business object for the current time. When errors are trapped and the call fails,
    ''' the web server's Now is returned instead.
    ''' </summary>
    Public Function GetServerTime() As DateTime

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim Lock As Object
        Lock = CreateObject("BeldaLia.biz")
        GetServerTime = Lock.GetServerTime()

        Lock = Nothing
        Exit Function
ErrorHandler:
        Return Now
    End Function


    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' Each navigation handler stashes the form with SaveDirtyData before redirecting, so a
        ' return to this page can restore unsaved text.
        Call SaveDirtyData()
        Response.Redirect(Session("ConsolePage"))

        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Call SaveDirtyData()
        Response.Redirect("TaskAssociations.aspx")

        Exit Sub
ErrorHandler:
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Call SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")

        Exit Sub
ErrorHandler:
    End Sub

    'Datagrid Functions
    Private Sub DataGrid1_Paged(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        ' The new page index is applied, and every selection and stash key is removed because the
        ' saved row index belongs to the old page. The index is kept in session for Page_Load, and
        ' the grid is rebound because Page_Load already bound the old page.
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("HighlightedTaskWorklog")
        Session.Remove("RecordLockTaskWorklogID")
        Session.Remove("HighlightedTaskWorklogDate")
        Session.Remove("HighlightedTaskWorklogDuration")
        Session.Remove("HighlightedTaskWorklogEntry")
        Session.Remove("TaskWorklogEntry")
        Session.Remove("TaskWorklogDuration")
        Session.Remove("TaskWorklogDate")
        Session.Remove("TaskWorklogSelectionPageIndex")
        Session.Add("TaskWorklogSelectionPageIndex", DataGrid1.CurrentPageIndex)
        Call BindData()
    End Sub

    ''' <summary>
    ''' Handles commands from the ID ButtonColumn, whose CommandName is "WorklogDate_Click". The
    ''' cell indexes follow the column order set in BindData: 1 is the date, 3 the duration and 4
    ''' the comments. The row's values go into session, then a redirect turns the click into a fresh
    ''' first load.
    ''' </summary>
    Public Sub DataGrid1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        Dim i As Integer
        Dim ChangeID As String
        Dim AccountID As String
        Dim ProductCategoryCode As String
        If e.CommandName = "WorklogDate_Click" Then
            ' The row's data key is stored as the worklog ID that Page_Load uses to read the
            ' record.
            ChangeID = DataGrid1.DataKeys(e.Item.ItemIndex)

            Session.Remove("HighlightedTaskWorklog")
            Session.Add("HighlightedTaskWorklog", e.Item.ItemIndex)
            Session.Remove("RecordLockTaskWorklogID")
            Session.Add("RecordLockTaskWorklogID", ChangeID)
            Session.Remove("TaskWorklogWorklogID")
            Session.Remove("HighlightedTaskWorklogDate")
            Session.Add("HighlightedTaskWorklogDate", e.Item.Cells(1).Text)
            Session.Remove("HighlightedTaskWorklogDuration")
            Session.Add("HighlightedTaskWorklogDuration", e.Item.Cells(3).Text)
            Session.Remove("HighlightedTaskWorklogEntry")
            ' BindData HTML-encoded the comments before binding, so decoding gives back the stored
            ' text.
            Session.Add("HighlightedTaskWorklogEntry", Server.HtmlDecode(e.Item.Cells(4).Text))

            Session.Remove("TaskWorklogEntry")
            Session.Add("TaskWorklogEntry", Server.HtmlDecode(e.Item.Cells(4).Text))
            Session.Remove("TaskWorklogDuration")
            Session.Add("TaskWorklogDuration", e.Item.Cells(3).Text)
            Session.Remove("TaskWorklogDate")
            Session.Add("TaskWorklogDate", e.Item.Cells(1).Text)

            ' Redirecting to this same page makes the next request a first load, so the record
            ' read and the restore steps in Page_Load run.
            Response.Redirect("TaskWorklog.aspx")

        End If
    End Sub

    ''' <summary>
    ''' Reads up to 999 worklogs of the current task, newest first. The ADO recordset is copied into
    ''' a DataSet through OleDbDataAdapter.Fill, and the comments are HTML-encoded. The grid's five
    ''' columns are then rebuilt and bound, and the page and count labels are updated.
    ''' </summary>
    Public Sub BindData()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim Success As New ADODB.Recordset
        Dim DGCommand As ADODB.Command
        Dim DataGridName As System.Web.UI.WebControls.DataGrid
        Dim objDataReader As System.Data.SqlClient.SqlDataReader
        Dim objDataAdapter As System.Data.OleDb.OleDbDataAdapter
        Dim objDataSet As System.Data.DataSet
        Dim TickSpan As Integer
        Dim NumFound As Object
        Dim MaxRows, ChangeID As Object
        Dim searchstring As String
        Dim sqlstring As String
        Dim Lock As Object
        Dim PageCriteria, gbl_SortByField, gbl_SortByOrder As Object
        ChangeID = Session("RecordLockTaskID")
        ' With no task selected, the grid and labels are left as they are.
        If ChangeID Is Nothing Then Exit Sub
        searchstring = "TaskID = " & ChangeID
        MaxRows = Session("MaxRows")
        gbl_SortByField = Session("gbl_SortByField")
        gbl_SortByOrder = Session("gbl_SortByOrder")

        Lock = CreateObject("BeldaLia.biz")
        Success = Lock.EAGet("TaskWorkLog", "*", searchstring, 999, "WorkLogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' This record count is the total shown in "Displaying x-y Of n", while the grid shows only
        ' the current page.
        NumFound = Success.RecordCount
        objDataAdapter = New System.Data.OleDb.OleDbDataAdapter
        objDataSet = New System.Data.DataSet
        objDataAdapter.Fill(objDataSet, Success, "Results")

        ' Comments are encoded so markup typed into a comment shows as text in the grid.
        For Each CommentRow As System.Data.DataRow In objDataSet.Tables(0).Rows
            If Not IsDBNull(CommentRow("Comments")) Then
                CommentRow("Comments") = Server.HtmlEncode(CStr(CommentRow("Comments")))
            End If
        Next

        ' The columns are rebuilt on every bind. Their order fixes the cell indexes that
        ' DataGrid1_Click reads, so adding or moving a column must be matched there.
        DataGrid1.Columns.Clear()

        Dim Link As System.Web.UI.WebControls.ButtonColumn
        Link = New ButtonColumn()
        Link.HeaderText = Application(Session("Language") & " ID")
        Link.DataTextField = "TaskWorkLogID"
        ' This name must match the CommandName that DataGrid1_Click tests for.
        Link.CommandName = "WorklogDate_Click"
        Link.ItemStyle.ForeColor = Drawing.Color.Blue
        Link.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(14)
        DataGrid1.Columns.Add(Link)

        Dim WorklogDate As System.Web.UI.WebControls.BoundColumn
        WorklogDate = New BoundColumn()
        WorklogDate.HeaderText = Application(Session("Language") & " Date")
        WorklogDate.DataField = "WorkLogDate"
        WorklogDate.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(140)
        DataGrid1.Columns.Add(WorklogDate)

        Dim Agent As System.Web.UI.WebControls.BoundColumn
        Agent = New BoundColumn()
        Agent.HeaderText = Application(Session("Language") & " Agent")
        Agent.DataField = "Agent"
        Agent.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(60)
        DataGrid1.Columns.Add(Agent)

        Dim Duration As System.Web.UI.WebControls.BoundColumn
        Duration = New BoundColumn()
        Duration.HeaderText = Application(Session("Language") & " Duration")
        Duration.DataField = "HoursWorked"
        Duration.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(50)
        DataGrid1.Columns.Add(Duration)

        Dim Comments As System.Web.UI.WebControls.BoundColumn
        Comments = New BoundColumn()
        Comments.HeaderText = Application(Session("Language") & " Comments")
        Comments.DataField = "Comments"
        Comments.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(400)
        DataGrid1.Columns.Add(Comments)

        DataGrid1.DataSource = objDataSet.Tables(0)

        DataGrid1.DataBind()

        ' When no rows are found the grid is hidden. If the search criteria start with "1=2", the
        ' count label is left empty instead of showing the no-worklogs text.
        If DataGrid1.Items.Count = 0 Then       'handle matching no records
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application(Session("Language") & " No Worklogs for Task")
                NumFoundLabel.ForeColor = Drawing.Color.White
            End If
        Else   'resultset has records in it
            ' CurrentPageIndex is zero-based, hence the +1. For example, index 2 shows "Viewing
            ' Page 3 Of" followed by PageCount.
            PageLabel1.Text = Application(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = Drawing.Color.White
            DataGrid1.Visible = True
            Dim CurPageRecBegin, CurPageRecEnd As Integer
            ' The formula takes ten rows per page. For example, index 2 gives 3*10-9 = 21, and
            ' with 4 items on that page the range shown is 21-24.
            CurPageRecBegin = (DataGrid1.CurrentPageIndex + 1) * 10 - 9
            CurPageRecEnd = CurPageRecBegin + (DataGrid1.Items.Count - 1)

            NumFoundLabel.Text = Application(Session("Language") & " Displaying") & " " & CurPageRecBegin & "-" & CurPageRecEnd & " " & Application(Session("Language") & " Of") & " " & NumFound
            NumFoundLabel.ForeColor = Drawing.Color.White
        End If

        objDataAdapter.Dispose()
        Lock = Nothing
        Exit Sub
ErrorHandler:
    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Call SaveDirtyData()
        Response.Redirect("TaskSearch.aspx")
        Exit Sub
ErrorHandler:
    End Sub


    ''' <summary>
    ''' Deleting takes two steps. This click only asks for confirmation by changing the caption and
    ''' enabling Yes and No; Yes_Click performs the delete.
    ''' </summary>
    Private Sub DeleteWorklog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteWorklog.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' Ask user if they are sure
        DeleteWorklog.Text = Application(Session("Language") & " Are you sure?")
        DeleteWorklog.Enabled = False
        Yes.Enabled = True
        No.Enabled = True

        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Checks that the login has the Delete permission for the Change module, then deletes the
    ''' entry named in WorklogID.Text. It then resets the selection, the form and the stash, returns
    ''' to grid page 0, and rebinds.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim DeleteResult As Object
        Dim Lock As Object
        Dim Success As New ADODB.Recordset
        Dim TaskSegID As Object
        Dim Comments As String
        Dim ParsedWorklogID As Long
        'Check Permissions
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Change") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You do not have permission to Delete a Worklog.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub ' Deny user
        End If
        ' As in AddWorklog_Click, non-empty text that is not an integer ends the click without a
        ' message.
        If WorklogID.Text <> "" And Not Long.TryParse(WorklogID.Text, ParsedWorklogID) Then
            Exit Sub
        End If
        'Delete worklog
        TaskSegID = WorklogID.Text
        Lock = CreateObject("BeldaLia.biz")
        DeleteResult = Lock.EADelete("TaskWorkLog", "TaskWorkLogID= " & TaskSegID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        Lock = Nothing
        ' The selection and stash are cleared and the grid goes back to page 0, since the deleted
        ' row may have been the last one on its page.
        Session.Remove("RecordLockTaskWorklogID")
        DeleteWorklog.Enabled = False
        DeleteWorklog.Text = Application(Session("Language") & " Delete")
        Session.Remove("HighlightedTaskWorklogEntry")
        WorklogEntry.Text = ""
        Session.Remove("HighlightedTaskWorklogDate")
        WorklogDate.Text = ""
        Session.Remove("HighlightedTaskWorklogDuration")
        WorklogDuration.Text = ""
        Session.Remove("HighlightedTaskWorklog")
        WorklogID.Text = ""
        CreateDate.Text = ""
        Submitter.Text = ""
        LastModifiedDate.Text = ""
        LastModifiedBy.Text = ""
        Session.Remove("TaskWorklogSelectionPageIndex")
        Session.Remove("HighlightedTaskWorklog")
        DataGrid1.CurrentPageIndex = 0
        Call ClearDirtyData()
        AddWorklog.Text = Application(Session("Language") & " Save")
        DeleteWorklog.Text = Application(Session("Language") & " Delete")
        DeleteWorklog.Enabled = False
        Yes.Enabled = False
        No.Enabled = False
        WorklogLabel.Text = Application(Session("Language") & " Worklogs for Task") & " " & Session("RecordLockTaskID")
        Call BindData()


        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Cancels the confirmation: the Delete caption comes back and the Yes and No buttons are
    ''' disabled again.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        DeleteWorklog.Text = Application(Session("Language") & " Delete")
        DeleteWorklog.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
    End Sub

    ''' <summary>
    ''' Drops the selected worklog, the grid page and the stash, then redirects to this page so
    ''' Page_Load starts from an empty form.
    ''' </summary>
    Private Sub ClearWorklog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearWorklog.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Session.Remove("RecordLockTaskWorklogID")
        DeleteWorklog.Enabled = False
        DeleteWorklog.Text = Application(Session("Language") & " Delete")
        Session.Remove("HighlightedTaskWorklogEntry")
        WorklogEntry.Text = ""
        Session.Remove("HighlightedTaskWorklogDate")
        WorklogDate.Text = ""
        Session.Remove("HighlightedTaskWorklogDuration")
        WorklogDuration.Text = ""
        Session.Remove("HighlightedTaskWorklog")
        WorklogID.Text = ""
        Session.Remove("TaskWorklogSelectionPageIndex")
        Session.Remove("RecordLockTaskWorkLogID")
        CreateDate.Text = ""
        Submitter.Text = ""
        LastModifiedDate.Text = ""
        LastModifiedBy.Text = ""
        AddWorklog.Text = Application(Session("Language") & " Save")
        WorklogLabel.Text = Application(Session("Language") & " Worklogs for Task") & " " & Session("RecordLockTaskID")
        Call ClearDirtyData()
        Call BindData()
        ' The redirect ends the request. The controls reset above matter only if the redirect does
        ' not take place.
        Response.Redirect("TaskWorklog.aspx")

        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Validates like AddWorklog_Click, then updates the ChangeWorkLog row named by
    ''' Session("RecordLockTaskWorklogID") through EAUpdate. Unlike AddWorklog_Click, it keeps a
    ''' comma in the duration as typed and includes seconds in the date.
    ''' </summary>
    Private Sub ModifyWorklog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim CurrentWorklogID As Object
        Dim NewWorklogId As Object
        Dim chk, Success As Object
        Dim RSChangeWorklog As ADODB.Recordset
        Dim ChangeWorklogID As Object
        Dim lock As Object
        Dim NewWorklogDate As Date
        Dim WorklogDateString As String
        Dim ChangeID As Object

        If Not IsDate(WorklogDate.Text) And WorklogDate.Text <> "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " The Worklog Date is not the correct format.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Not IsDate(WorklogDate.Text) And WorklogDate.Text <> "" And Not IsNothing(WorklogDate.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " The Worklog Date is not the correct format.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Not IsNumeric(WorklogDuration.Text) And WorklogDuration.Text <> "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " The Duration is not the correct format. Please enter a Number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Not IsNothing(WorklogDuration.Text) And WorklogDuration.Text <> "" Then
            If Not IsNumeric(WorklogDuration.Text) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " The Duration is not the correct format. Please enter a Number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If

        Dim Criteria(255) As Object
        Dim Changesincident As String
        Dim active As Boolean
        Dim WorklogMemo As String

        'Handle Comments with single quotes
        If WorklogEntry.Text <> "" Then
            ' Criterion 0 takes its ID from RecordLockChangeID, not from the task ID used
            ' elsewhere on this page.
            Criteria(0) = "ChangeID = " & Session("RecordLockChangeID")
            CurrentWorklogID = Session("RecordLockTaskWorklogID")
            Criteria(1) = "Comments = '" & Replace(WorklogEntry.Text, "'", "''") & "'"
            Criteria(1) = Replace(Criteria(1), ";", ";")
            If WorklogDuration.Text = "" Then
                Criteria(2) = "HoursWorked =  0"
            Else
                Criteria(2) = "HoursWorked = " & WorklogDuration.Text
            End If

            If WorklogDate.Text = "" Then
                If Session("ServerTime") = "Enabled" Then
                    NewWorklogDate = GetServerTime()
                Else
                    NewWorklogDate = Now
                End If
            Else
                NewWorklogDate = CDate(WorklogDate.Text)
            End If
            WorklogDateString = (CStr(Year(NewWorklogDate)) & "-" & CStr(Month(NewWorklogDate)) & "-" & CStr(Day(NewWorklogDate)) & " " & CStr(Hour(NewWorklogDate)) & ":" & CStr(Minute(NewWorklogDate)) & ":" & CStr(Second(NewWorklogDate)))
            Criteria(3) = "WorkLogDate = '" & WorklogDateString & "'"
            Criteria(4) = "Agent = '" & Replace(Session("LoginID"), "'", "''") & "'"

            'Save Worklog
            lock = CreateObject("BeldaLia.biz")
            Success = lock.EAUpdate(CurrentWorklogID, "ChangeWorkLog", "WorklogID = " & CurrentWorklogID, Session("LoginID"), Criteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If
        Session.Remove("RecordLockTaskWorklogID")
        DeleteWorklog.Enabled = False
        ClearWorklog.Enabled = True
        DeleteWorklog.Text = Application(Session("Language") & " Delete")
        Session.Remove("HighlightedTaskWorklogEntry")
        WorklogEntry.Text = ""
        Session.Remove("HighlightedTaskWorklogDate")
        WorklogDate.Text = ""
        Session.Remove("HighlightedTaskWorklogDuration")
        WorklogDuration.Text = ""
        Session.Remove("HighlightedTaskWorklog")
        WorklogID.Text = ""

        Call ClearDirtyData()
        'Refresh DataGrid
        If Session("RecordLockChangeID") <> "" And Not IsNothing(Session("RecordLockChangeID")) Then
            ChangeID = Session("RecordLockChangeID")
            Call BindData()
        End If

        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Sets the StartNewChange flag before opening Change.aspx. The flag is removed first so the
    ''' value is always replaced with "True".
    ''' </summary>
    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Session.Remove("StartNewChange")
        Session.Add("StartNewChange", "True")
        Response.Redirect("Change.aspx")

        Exit Sub

ErrorHandler:
    End Sub

#If cMethodTrace Then
    ''' <summary>
    ''' The cMethodTrace constant is True at the top of the file, so this function is compiled. For
    ''' LDAP logins the agent ID is replaced by the login type name, so the business object checks
    ''' that shared name instead of the person.
    ''' </summary>
    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim AccessOK As Object
        Dim PreviousError As VariantType
        Dim Lock As Object

        If Session("LoginType") = "LDAP-Agent" Then AgentID = "LDAP-Agent"
        If Session("LoginType") = "LDAP-Contact" Then AgentID = "LDAP-Contact"
        Lock = CreateObject("BeldaLia.biz")
        CheckPermissions = Lock.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        Lock = Nothing
        Exit Function
ErrorHandler:
    End Function
#End If

    ''' <summary>
    ''' Copies each form field into its TaskWorklog* session key, removing any old value first.
    ''' RestoreDirtyData reads these back on the next first load.
    ''' </summary>
    Public Sub SaveDirtyData()


        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Not IsNothing(WorklogEntry.Text) Then
            Session.Remove("TaskWorklogEntry")
            Session.Add("TaskWorklogEntry", WorklogEntry.Text)
        End If
        If Not IsNothing(WorklogDuration.Text) Then
            Session.Remove("TaskWorklogDuration")
            Session.Add("TaskWorklogDuration", WorklogDuration.Text)
        End If
        If Not IsNothing(WorklogDate.Text) Then
            Session.Remove("TaskWorklogDate")
            Session.Add("TaskWorklogDate", WorklogDate.Text)
        End If
        If Not IsNothing(Submitter.Text) Then
            Session.Remove("TaskWorklogSubmitter")
            Session.Add("TaskWorklogSubmitter", Submitter.Text)
        End If
        If Not IsNothing(CreateDate.Text) Then
            Session.Remove("TaskWorklogCreateDate")
            Session.Add("TaskWorklogCreateDate", CreateDate.Text)
        End If
        If Not IsNothing(LastModifiedBy.Text) Then
            Session.Remove("TaskWorklogLastModifiedBy")
            Session.Add("TaskWorklogLastModifiedBy", LastModifiedBy.Text)
        End If
        If Not IsNothing(LastModifiedDate.Text) Then
            Session.Remove("TaskWorklogLastModifiedDate")
            Session.Add("TaskWorklogLastModifiedDate", LastModifiedDate.Text)
        End If
        If Not IsNothing(WorklogID.Text) Then
            Session.Remove("TaskWorklogWorklogID")
            Session.Add("TaskWorklogWorklogID", WorklogID.Text)
        End If

        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Writes back only the keys that exist. A field with no stashed value keeps whatever Page_Load
    ''' already put in it.
    ''' </summary>
    Public Sub RestoreDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Not IsNothing(Session("TaskWorklogEntry")) Then WorklogEntry.Text = Session("TaskWorklogEntry")
        If Not IsNothing(Session("TaskWorklogDuration")) Then WorklogDuration.Text = Session("TaskWorklogDuration")
        If Not IsNothing(Session("TaskWorklogDate")) Then WorklogDate.Text = Session("TaskWorklogDate")
        If Not IsNothing(Session("TaskWorklogSubmitter")) Then Submitter.Text = Session("TaskWorklogSubmitter")
        If Not IsNothing(Session("TaskWorklogCreateDate")) Then CreateDate.Text = Session("TaskWorklogCreateDate")
        If Not IsNothing(Session("TaskWorklogLastModifiedDate")) Then LastModifiedDate.Text = Session("TaskWorklogLastModifiedDate")
        If Not IsNothing(Session("TaskWorklogLastModifiedBy")) Then LastModifiedBy.Text = Session("TaskWorklogLastModifiedBy")
        If Not IsNothing(Session("TaskWorklogWorklogID")) Then WorklogID.Text = Session("TaskWorklogWorklogID")

        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Removes the stash and highlight keys, but not RecordLockTaskWorklogID or the grid page
    ''' index. The callers that need those removed do it themselves.
    ''' </summary>
    Public Sub ClearDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Session.Remove("TaskWorklogEntry")
        Session.Remove("TaskWorklogDuration")
        Session.Remove("TaskWorklogDate")
        Session.Remove("TaskWorklogSubmitter")
        Session.Remove("TaskWorklogCreateDate")
        Session.Remove("TaskWorklogLastModifiedDate")
        Session.Remove("TaskWorklogLastModifiedBy")
        ' Session keys ignore case, so this removes the "TaskWorklogWorklogID" entry written by
        ' SaveDirtyData.
        Session.Remove("TaskWorklogWorkLogID")
        Session.Remove("HighlightedTaskWorklogEntry")
        Session.Remove("HighlightedTaskWorklogDate")
        Session.Remove("HighlightedTaskWorklogDuration")
        Session.Remove("HighlightedTaskWorklog")

        Exit Sub
ErrorHandler:
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Call SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")

        Exit Sub
ErrorHandler:
    End Sub

    Private Sub ChangeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeButton.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Call SaveDirtyData()
        Response.Redirect("TaskChange.aspx")

        Exit Sub
ErrorHandler:
    End Sub

    Private Sub ApprovalsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Call SaveDirtyData()
        Response.Redirect("ChangeApprovals.aspx")

        Exit Sub
ErrorHandler:
    End Sub

    Private Sub TasksButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TasksButton.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler


        Call SaveDirtyData()
        Response.Redirect("Task.aspx")

        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Finances_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Call SaveDirtyData()
        Response.Redirect("ChangeFinance.aspx")

        Exit Sub
ErrorHandler:
    End Sub

    Private Sub ChangeConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeConsole.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Call SaveDirtyData()
        Response.Redirect("ChangeConsole.aspx")

        Exit Sub
ErrorHandler:
    End Sub
    Private Sub ImpactedAreas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Call SaveDirtyData()
        Response.Redirect("ChangeImpactedAreas.aspx")

        Exit Sub
ErrorHandler:
    End Sub

    Private Sub AttachmentsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AttachmentsButton.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Call SaveDirtyData()
        Response.Redirect("TaskAttachments.aspx")

        Exit Sub
ErrorHandler:
    End Sub


    Private Sub AuditButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AuditButton.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Call SaveDirtyData()
        Response.Redirect("TaskAudit.aspx")

        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Before the change search opens, the OpenChangeRedirect flag is set and the saved task-search
    ''' grid page is cleared.
    ''' </summary>
    Private Sub MyChangeRequests_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyChangeRequests.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Call SaveDirtyData()
        Session.Remove("OpenChangeRedirect")
        Session.Add("OpenChangeRedirect", "True")
        Session.Remove("TaskSearchDatagridPage")
        Response.Redirect("ChangeSearch.aspx")

        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Unlike the other navigation handlers, this one clears the stash instead of saving it, so
    ''' unsaved worklog text is discarded.
    ''' </summary>
    Private Sub NewChangeRequest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewChangeRequest.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Call ClearDirtyData()
        Session.Remove("StartNewChange")
        Session.Add("StartNewChange", "True")
        Response.Redirect("Change.aspx")

        Exit Sub
ErrorHandler:
    End Sub
    ''' <summary>
    ''' No stash is taken here, so unsaved text is lost when the help page is opened.
    ''' </summary>
    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
