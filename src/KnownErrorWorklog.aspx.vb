Imports System.Globalization
Imports System.Web.UI.WebControls

''' <summary>
''' Code-behind for the page that lists, adds, edits and deletes worklog entries for the known error
''' whose id is held in Session("RecordLockKnownErrorID"). Selection, paging and unsaved form text
''' are carried in session entries, because a grid click and every navigation link end in
''' Response.Redirect rather than a postback.
''' </summary>
Public Class KnownErrorWorklog
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents IncidentButton As System.Web.UI.WebControls.Button
    Protected WithEvents SearchButton As System.Web.UI.WebControls.Button
    Protected WithEvents AddWorklog As System.Web.UI.WebControls.Button
    Protected WithEvents WorklogDuration As System.Web.UI.WebControls.TextBox
    Protected WithEvents DurationLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents WorklogDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents WorkLogDateLabel As System.Web.UI.WebControls.Label
    Protected WithEvents CommentLabel As System.Web.UI.WebControls.Label
    Protected WithEvents WorklogEntry As System.Web.UI.WebControls.TextBox
    Protected WithEvents About As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents WorklogLabel As System.Web.UI.WebControls.Label
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents WorklogButton As System.Web.UI.WebControls.Button
    Protected WithEvents Attachments As System.Web.UI.WebControls.Button
    Protected WithEvents Audit As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Grid rebuilt column by column in BindData. DataGrid1_Click reads its cells by position, so
    ''' its column order is part of the contract between those two methods.
    ''' </summary>
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents NumFoundLabel As System.Web.UI.WebControls.Label
    Protected WithEvents PageLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents DeleteWorklog As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Yes and No are enabled only while a delete is waiting for confirmation. DeleteWorklog_Click
    ''' turns them on, and every other path turns them off.
    ''' </summary>
    Protected WithEvents Yes As System.Web.UI.WebControls.Button
    Protected WithEvents No As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Holds the id of the worklog being edited. An empty value sends AddWorklog_Click down the
    ''' insert path, and a non-empty value sends it down the update path. Yes_Click also deletes by
    ''' this value.
    ''' </summary>
    Protected WithEvents WorklogID As System.Web.UI.WebControls.TextBox
    Protected WithEvents ClearWorklog As System.Web.UI.WebControls.Button
    Protected WithEvents Panel9 As System.Web.UI.WebControls.Panel
    Protected WithEvents CurrentIncidentID As System.Web.UI.WebControls.Button
    Protected WithEvents Associations As System.Web.UI.WebControls.Button
    Protected WithEvents Worklogs As System.Web.UI.WebControls.Button
    Protected WithEvents AuditButton As System.Web.UI.WebControls.Button
    Protected WithEvents AttachmentsButton As System.Web.UI.WebControls.Button
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents CreateDateLabel As System.Web.UI.WebControls.Label
    Protected WithEvents SubmitterLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Submitter As System.Web.UI.WebControls.TextBox
    Protected WithEvents LastModifiedDateLabel As System.Web.UI.WebControls.Label
    Protected WithEvents LastModifiedByLabel As System.Web.UI.WebControls.Label
    Protected WithEvents LastModifiedDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents LastModifiedBy As System.Web.UI.WebControls.TextBox
    Protected WithEvents DBIDLabel As System.Web.UI.WebControls.Label
    Protected WithEvents CreateDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents ResolutionButton As System.Web.UI.WebControls.Button
    Protected WithEvents IncidentConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents MyOpenIncidents As System.Web.UI.WebControls.LinkButton
    Protected WithEvents KnownErrorButton As System.Web.UI.WebControls.Button
    Protected WithEvents MyKnownErrorRequests As System.Web.UI.WebControls.LinkButton
    Protected WithEvents NewKnownErrorRequest As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' Literal whose text is rendered as-is, so the handlers put a whole client-side VBScript
    ''' MsgBox block into it to show a message once the page loads in the browser.
    ''' </summary>
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Runs before any click handler on each request. It also binds the grid, so a handler that
    ''' changes data must call BindData again for the change to show.
    ''' </summary>
    Private Sub Page_Load(ByVal Sender As System.Object, ByVal E As System.EventArgs) Handles MyBase.Load

        ' Errors jump to the empty ErrorHandler only when the session value is exactly the string
        ' "False". Any other value, including a missing one (Nothing compares equal to ""), lets
        ' errors surface normally. The same guard opens every handler below.
        If Session("Tracing") = "False" Then
            ' Do Not Trace
            On Error GoTo ErrorHandler
        Else
        End If

        ' Contact logins may not use this page and are sent back to their console page.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ' Applying the stored locale id changes how IsDate and the Date conversions later in this
        ' class read typed dates, and how dates are shown. A value of 0 leaves the session's
        ' current locale unchanged.
        If Not IsNothing(Session("LCID")) Then
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If

        ' Button and label texts are stored in view state, so translating on the first load is
        ' enough; later postbacks keep the translated text.
        If Session("Language") <> "English" And Not Page.IsPostBack Then
            Translate()
        End If

        If Not Page.IsPostBack Then
            loadtooltip()
        End If

        ErrorMessage.Text = ""
        ' Set on every request, then replaced further down when a worklog is selected. For a known
        ' error with id 42, the label ends in " 42".
        WorklogLabel.Text = Application("Item")(Session("Language") & " Worklogs for Known Error") & " " & Session("RecordLockKnownErrorID")

        ' Dropped on every load of this page so the flag does not carry over to a later page.
        Session.Remove("WorklogTimeEntryRedirect")

        Dim RecordLockKnownErrorID = Session("RecordLockKnownErrorID")

        ' With no known error chosen there is nothing to list, so the grid is never bound and the
        ' form stays as declared.
        If RecordLockKnownErrorID Is Nothing Then
            Exit Sub
        End If

        ' An id of -1 is the value this page treats as an expired licence. It only shows the
        ' message and skips loading and binding.
        If RecordLockKnownErrorID = -1 Then
            ErrorMessage.Text = "<script language=" & """" & "vbscript" & """" & ">MsgBox " & """" & Application("Item")(Session("Language") & " Your current server license has expired. Please contact your .Biz Administrator.") & """" & ", vbInformation, " & """" & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' Session keys compare without regard to case, so this reads the same entry that
        ' DataGrid1_Click stores under "RecordLockKnownErrorWorklogID".
        If Not IsNothing(Session("RecordLockKnownErrorWorkLogID")) Then
            WorklogLabel.Text = Application("Item")(Session("Language") & " WorkLog") & " " & Session("RecordLockKnownErrorWorkLogID") & " " & Application("Item")(Session("Language") & " for Known Error") & " " & Session("RecordLockKnownErrorID")
        End If

        ' Only on a fresh GET, which includes the self-redirect after a grid click. Unsaved text
        ' parked by SaveDirtyData is put back first, and the referring URL is remembered as
        ' LastPage.
        If Page.IsPostBack = False Then

            RestoreDirtyData()
            Session.Remove("LastPage")
            If Not Request.UrlReferrer Is Nothing Then
                Session.Add("LastPage", Request.UrlReferrer.ToString)
            End If
        End If

        Dim RecordLockKnownErrorWorkLogID As String = Session("RecordLockKnownErrorWorkLogID")

        ' This runs after RestoreDirtyData, so any non-null column read from the database
        ' overwrites the restored text for the same field. Null columns keep whatever was
        ' restored.
        If Not RecordLockKnownErrorWorkLogID Is Nothing And Page.IsPostBack = False Then

            Dim RecordSet As ADODB.Recordset = New ADODB.Recordset
            WorklogLabel.Text = Application("Item")(Session("Language") & " WorkLog") & " " & RecordLockKnownErrorWorkLogID & " " & Application("Item")(Session("Language") & " for Known Error") & " " & Session("RecordLockKnownErrorID")

            'get saved data
            Dim EasyAccessVB3
            EasyAccessVB3 = CreateObject("EasyAccess.biz")

            ' Fetches the single worklog row by its id. The id is concatenated straight into the
            ' criteria text, so it must be numeric.
            RecordSet = EasyAccessVB3.EAGet("KnownErrorWorkLog", "*", "KnownErrorWorkLogID = " & RecordLockKnownErrorWorkLogID, 1, "KnownErrorWorkLogID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If IsDBNull(RecordSet.Fields("Comments").Value) = False Then
                WorklogEntry.Text = RecordSet.Fields("Comments").Value
            End If

            If IsDBNull(RecordSet.Fields("HoursWorked").Value) = False Then
                WorklogDuration.Text = RecordSet.Fields("HoursWorked").Value
            End If

            If IsDBNull(RecordSet.Fields("WorkLogDate").Value) = False Then
                WorklogDate.Text = RecordSet.Fields("WorkLogDate").Value
            End If

            If IsDBNull(RecordSet.Fields("Submitter").Value) = False Then
                Submitter.Text = RecordSet.Fields("Submitter").Value
            End If

            If IsDBNull(RecordSet.Fields("LastModifiedDate").Value) = False Then
                LastModifiedDate.Text = RecordSet.Fields("LastModifiedDate").Value
            End If

            If IsDBNull(RecordSet.Fields("CreateDate").Value) = False Then
                CreateDate.Text = RecordSet.Fields("CreateDate").Value
            End If

            If IsDBNull(RecordSet.Fields("LastModifiedBy").Value) = False Then
                LastModifiedBy.Text = RecordSet.Fields("LastModifiedBy").Value
            End If

            ' Putting the id in the hidden box switches the save button to modify mode and makes
            ' Delete act on this row.
            WorklogID.Text = RecordLockKnownErrorWorkLogID
            AddWorklog.Text = Application("Item")(Session("Language") & " Modify")
            DeleteWorklog.Enabled = True
        End If

        ' The page index must be set before BindData so the grid renders the page the user was on
        ' when they left or clicked.
        If Not IsNothing(Session("KnownErrorWorklogSelectionPageIndex")) Then
            DataGrid1.CurrentPageIndex = Session("KnownErrorWorklogSelectionPageIndex")
        End If

        If Not RecordLockKnownErrorID Is Nothing Then
            BindData()
        End If
        ' The saved value is a row position within the current grid page, not a worklog id. The
        ' colouring has to come after BindData, because binding rebuilds the items and would drop
        ' the selection style.
        If Not IsNothing(Session("KnownErrorHighlightedWorklog")) Then
            DataGrid1.SelectedIndex = Session("KnownErrorHighlightedWorklog")
            DataGrid1.SelectedItem.BackColor = System.Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = System.Drawing.Color.White
        Else
            ' With no highlighted row there is nothing to delete, so only Clear stays usable.
            ClearWorklog.Enabled = True
            DeleteWorklog.Enabled = False
        End If

        ' Fills the form from the cell texts that DataGrid1_Click captured, so an edit starts from
        ' what the grid showed even when the database load above left a field alone.
        If Not IsNothing(Session("RecordLockKnownErrorWorklogID")) And Page.IsPostBack = False Then
            WorklogID.Text = Session("RecordLockKnownErrorWorklogID")
            DeleteWorklog.Enabled = True
            DeleteWorklog.Text = Application("Item")(Session("Language") & " Delete")
            WorklogEntry.Text = Session("KnownErrorHighlightedWorklogEntry")
            WorklogDate.Text = Session("KnownErrorHighlightedWorklogDate")
            WorklogDuration.Text = Session("KnownErrorHighlightedWorklogDuration")
        End If
        ' A locked known error leaves the list readable but blocks saving, deleting and editing
        ' fields. Only Clear remains enabled.
        If Not IsNothing(Session("KnownErrorLocked")) Then
            If Session("KnownErrorLocked") = "True" Then
                WorklogEntry.Enabled = False
                AddWorklog.Enabled = False
                DeleteWorklog.Enabled = False
                ClearWorklog.Enabled = True
                WorklogDate.Enabled = False
                WorklogDuration.Enabled = False
            End If
        End If
        Exit Sub 'this is just here to avoid the error handler at the bottom if there was no error

ErrorHandler:

    End Sub
    ''' <summary>
    ''' Each caption is looked up in the Application("Item") dictionary under the session language,
    ''' a space and the English text. For Language "French" the Search button reads the entry
    ''' "French Search". Page_Load calls this only when the language is not English.
    ''' </summary>
    Private Sub Translate()
        SearchButton.Text = Application("Item")(Session("Language") & " Search")
        KnownErrorButton.Text = Application("Item")(Session("Language") & " Known Error")
        Worklogs.Text = Application("Item")(Session("Language") & " Worklogs")
        ResolutionButton.Text = Application("Item")(Session("Language") & " Resolution")
        AttachmentsButton.Text = Application("Item")(Session("Language") & " Attachments")
        Associations.Text = Application("Item")(Session("Language") & " Associations")
        AuditButton.Text = Application("Item")(Session("Language") & " Audit")
        CommentLabel.Text = Application("Item")(Session("Language") & " Comment")
        WorkLogDateLabel.Text = Application("Item")(Session("Language") & " Date")
        DurationLabel1.Text = Application("Item")(Session("Language") & " Duration")
        MainConsole.Text = Application("Item")(Session("Language") & " Main Console")
        IncidentConsole.Text = Application("Item")(Session("Language") & " Incident Console")
        HelpLink.Text = Application("Item")(Session("Language") & " Help")
        MyOpenIncidents.Text = Application("Item")(Session("Language") & " My Open Incidents")
        ChangeSettings.Text = Application("Item")(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application("Item")(Session("Language") & " Change My Password")
        Logout.Text = Application("Item")(Session("Language") & " Logout")
        MyKnownErrorRequests.Text = Application("Item")(Session("Language") & " My Known Errors")
        NewKnownErrorRequest.Text = Application("Item")(Session("Language") & " New Known Error")
        AddWorklog.Text = Application("Item")(Session("Language") & " Save")
        DeleteWorklog.Text = Application("Item")(Session("Language") & " Delete")
        ClearWorklog.Text = Application("Item")(Session("Language") & " Clear")
        Yes.Text = Application("Item")(Session("Language") & " Yes")
        No.Text = Application("Item")(Session("Language") & " No")
    End Sub


    ''' <summary>
    ''' Tool tips are set only for English sessions. Other languages get none.
    ''' </summary>
    Private Sub loadtooltip()
        If Session("Language") = "English" Then
            WorklogDuration.ToolTip = "Please enter the time spent performing the work described in the Worklog"
            WorklogDate.ToolTip = "Please enter the date the work was performed"
            SearchButton.ToolTip = "Current Page - Search Known Errors"
            KnownErrorButton.ToolTip = "Click here to create and update Known Errors"
            ResolutionButton.ToolTip = "Click here to create and update Known Errors"
            Worklogs.ToolTip = "Click here to create and update Worklogs"
            Associations.ToolTip = "Click here to view and update Associations"
            AttachmentsButton.ToolTip = "Click here to view and update Attachments"
            AuditButton.ToolTip = "Click Here to view Audit"
            WorklogEntry.ToolTip = "Click Here to view the Worklog Entry"
        End If
    End Sub

    ''' <summary>
    ''' Normalises a duration to invariant-culture text for the SQL update. A comma is treated as
    ''' the decimal mark, so "1,5" becomes "1.5" and parses to 1.5, which is written back as "1.5".
    ''' Text with both a comma and a dot, such as "1,234.5", becomes "1.234.5" and fails to parse.
    ''' </summary>
    Private Function FormatDuration(ByVal Duration As String) As String
        Return Double.Parse(Replace(Duration, ",", "."), NumberStyles.Float, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Saves the form as a new worklog, or as an update when WorklogID holds an id. It then runs
    ''' the notification check, resets the form and rebinds the grid. Each validation failure shows
    ''' a message and returns before anything is written.
    ''' </summary>
    Private Sub AddWorklog_Click(ByVal Sender As System.Object, ByVal E As System.EventArgs) Handles AddWorklog.Click

        ' Carries the affected worklog id from the save into the notification check. It is
        ' declared before the error trap so both paths can set it.
        Dim ResultWorklogID

        If Session("Tracing") = "False" Then
            ' Do Not Trace
            On Error GoTo ErrorHandler
        Else
        End If

        ' An empty date is allowed here; it is replaced by the current time further down.
        If IsDate(WorklogDate.Text) = False And WorklogDate.Text <> "" Then
            ErrorMessage.Text = "<script language=" & """" & "vbscript" & """" & ">MsgBox " & """" & Application("Item")(Session("Language") & " The Worklog Date is not a correct Date format. Please select using the Calendar.") & """" & ", vbInformation, " & """" & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        If IsDate(WorklogDate.Text) = False And WorklogDate.Text <> "" And IsNothing(WorklogDate.Text) = False Then
            ErrorMessage.Text = "<script language=" & """" & "vbscript" & """" & ">MsgBox " & """" & Application("Item")(Session("Language") & " The Worklog Date is not a correct Date format. Please select using the Calendar.") & """" & ", vbInformation, " & """" & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' An empty duration is allowed and is saved as 0. Any other text must pass IsNumeric,
        ' which reads it in the session culture.
        If IsNumeric(WorklogDuration.Text) = False And WorklogDuration.Text <> "" Then
            ErrorMessage.Text = "<script language=" & """" & "vbscript" & """" & ">MsgBox " & """" & Application("Item")(Session("Language") & " The Duration is not the correct format. Please enter a Number.") & """" & ", vbInformation, " & """" & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        If IsNothing(WorklogDuration.Text) = False And WorklogDuration.Text <> "" Then
            If IsNumeric(WorklogDuration.Text) = False Then
                ErrorMessage.Text = "<script language=" & """" & "vbscript" & """" & ">MsgBox " & """" & Application("Item")(Session("Language") & " The Duration is not the correct format. Please enter a Number.") & """" & ", vbInformation, " & """" & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            End If
        End If

        ' A comment made only of spaces is rejected, so the If below is always entered once this
        ' check passes.
        If Trim(WorklogEntry.Text) = "" Then
            ErrorMessage.Text = "<script language=" & """" & "vbscript" & """" & ">MsgBox " & """" & Application("Item")(Session("Language") & " Please enter the Worklog Comment.") & """" & ", vbInformation, " & """" & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        If WorklogEntry.Text <> "" Then

            ' Column assignments are handed to the data object as "Column = value" strings in
            ' fixed slots. Slots that are never set stay Nothing; on the update path that includes
            ' slots 5 and 6.
            Dim SaveData(255) As Object
            ' The known error id is quoted as text here, while BindData compares it unquoted.
            SaveData(0) = "KnownErrorID = '" & Session("RecordLockKnownErrorID") & "'"
            ' Single quotes in the comment are doubled so the text stays inside its SQL string
            ' literal.
            SaveData(1) = "Comments = '" & Replace(Replace(WorklogEntry.Text, "'", "''") & "'", ";", ";")

            ' A blank duration becomes 0. Otherwise it goes through FormatDuration, so a comma
            ' decimal from a non-English locale still reaches SQL as a dot.
            If Trim(WorklogDuration.Text) = "" Then
                SaveData(2) = "HoursWorked = 0"
            Else
                SaveData(2) = "HoursWorked = " & FormatDuration(WorklogDuration.Text)
            End If

            Dim ModWorklogDate As Date

            ' With no date typed, the time comes from the data object's server clock when
            ' Session("ServerTime") is "Enabled". Otherwise it comes from this web server's clock.
            If WorklogDate.Text = "" Then
                If Session("ServerTime") = "Enabled" Then
                    ModWorklogDate = GetServerTime()
                Else
                    ModWorklogDate = Now()
                End If
            Else
                ' Converting the text to Date uses the session locale set in Page_Load, so the
                ' same digits can mean a different day for another locale.
                ModWorklogDate = WorklogDate.Text
            End If

            Dim WorklogModDate As String

            ' Builds year-month-day hour:minute with no zero padding and no seconds. For 9:03 AM
            ' on the third day of the fifth month, the part after the year reads "5-3 9:3".
            WorklogModDate = Year(ModWorklogDate) & "-" & Month(ModWorklogDate) & "-" & Day(ModWorklogDate) & " " & Hour(ModWorklogDate) & ":" & Minute(ModWorklogDate)

            SaveData(3) = "WorkLogDate = '" & WorklogModDate & "'"

            SaveData(4) = "Agent = '" & Replace(Session("LoginID"), "'", "''") & "'"

            ' A new record also gets CreateDate and Submitter. An update only refreshes
            ' LastModifiedBy and LastModifiedDate, so the original creator and creation time are
            ' kept.
            If WorklogID.Text = "" Then
                Dim tmpIncidentCreateDate As String
                Dim dtNow As Date = Date.Now
                If Not Trim(Date.Now).Length = 0 And IsDate(Date.Now) Then
                    tmpIncidentCreateDate = ""
                    tmpIncidentCreateDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
                    SaveData(5) = "CreateDate = '" & Trim(tmpIncidentCreateDate) & "'"
                End If

                Dim tmpIncidentModDate As String
                tmpIncidentModDate = ""
                ' Seconds are included in these audit stamps, unlike the WorkLogDate built above.
                ' Both stamps use the web server clock even when ServerTime is enabled.
                tmpIncidentModDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
                SaveData(6) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
                SaveData(7) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
                SaveData(8) = "LastModifiedDate = '" & Trim(tmpIncidentModDate) & "'"
            Else
                Dim tmpIncidentModDate As String
                tmpIncidentModDate = ""
                Dim dtNow As Date = Date.Now
                tmpIncidentModDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

                SaveData(7) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
                SaveData(8) = "LastModifiedDate = '" & Trim(tmpIncidentModDate) & "'"
            End If

            Dim SaveWorklogID As String

            ' EASave inserts the row and returns the new key, which the notification check below
            ' needs.
            If WorklogID.Text = "" Then
                'insert
                Dim EasyAccessVB1
                EasyAccessVB1 = CreateObject("EasyAccess.biz")
                ResultWorklogID = EasyAccessVB1.EASave("KnownErrorWorkLog", "KnownErrorWorkLogID", SaveData, Session("LoginType"), Session("LoginID"), Session.SessionID)
                EasyAccessVB1 = Nothing
            Else
                Dim Criteria As String
                SaveWorklogID = Session("LoginID")

                ' Val reads the leading number of the text, so "12" gives 12 and an empty box
                ' gives 0.
                Criteria = "KnownErrorWorkLogID = " & Val(WorklogID.Text)
                Dim UpdateWorklogID
                UpdateWorklogID = WorklogID.Text

                'save
                Dim EasyAccessVB1
                EasyAccessVB1 = CreateObject("EasyAccess.biz")
                ResultWorklogID = EasyAccessVB1.EAUpdate(UpdateWorklogID, "KnownErrorWorkLog", Criteria, SaveWorklogID, SaveData, Session("LoginType"), Session("LoginID"), Session.SessionID)
                EasyAccessVB1 = Nothing
                ' The notification check always receives the edited worklog's own id, whatever
                ' EAUpdate returned.
                ResultWorklogID = UpdateWorklogID
            End If
        End If

        'check error notification criteria
        Dim ErrorNotificationResult
        Dim EasyAccessVB
        EasyAccessVB = CreateObject("EasyAccess.biz")
        ' Runs only after a successful save. The validation exits above return before reaching it,
        ' and a trapped error jumps past it.
        ErrorNotificationResult = EasyAccessVB.CheckNotificationCriteria(ResultWorklogID, Session("LoginID"), "KnownErrorWorklog", Session("LoginType"), Session("LoginID"), Session.SessionID)
        EasyAccessVB = Nothing

        ' Puts the form back into "new worklog" state and drops the parked form text, so a later
        ' visit does not restore what was just saved.
        WorklogEntry.Text = ""
        WorklogDuration.Text = ""
        WorklogDate.Text = ""
        WorklogID.Text = ""
        Submitter.Text = ""
        LastModifiedBy.Text = ""
        LastModifiedDate.Text = ""
        CreateDate.Text = ""

        WorklogLabel.Text = Application("Item")(Session("Language") & " Worklogs for Known Error") & " " & Session("RecordLockKnownErrorID")
        AddWorklog.Text = Application("Item")(Session("Language") & " Save")
        DeleteWorklog.Enabled = False
        DeleteWorklog.Text = Application("Item")(Session("Language") & " Delete")
        Yes.Enabled = False
        No.Enabled = False
        ClearDirtyData()

        ' Page_Load bound the grid before this click handler ran, so this second BindData is what
        ' makes the saved row appear in the list.
        If CStr(Session("RecordLockKnownErrorID")) <> "" And Not Session("RecordLockKnownErrorID") Then
            Dim TmpRecordLockID = Session("RecordLockKnownErrorID")
            BindData()
        End If

        Exit Sub 'this is just here to avoid the error handler at the bottom if there was no error

' Reached only while error trapping is on. This message is not passed through the translation
' dictionary.
ErrorHandler:
        ErrorMessage.Text = "<script language=" & """" & "vbscript" & """" & ">MsgBox " & """" & "The Worklog could not be saved." & """" & ", vbInformation, " & """" & Session("MsgBoxTitle") & """" & "</script>"

    End Sub
    Private Sub Logout_Click(ByVal Sender As System.Object, ByVal E As System.EventArgs) Handles Logout.Click

        If Session("Tracing") = "False" Then
            ' Do Not Trace
            On Error GoTo ErrorHandler
        Else
        End If

        ' Abandoning the session also discards the selection and any parked form text before
        ' returning to the login page.
        Session.Abandon()
        Response.Redirect("Login.aspx")
        Exit Sub 'this is just here to avoid the error handler at the bottom if there was no error

ErrorHandler:

    End Sub
    ''' <summary>
    ''' Returns the clock of the data object behind CreateObject. When that call fails with trapping
    ''' on, it falls back to this server's Now. With trapping off, the error reaches the caller.
    ''' </summary>
    Public Function GetServerTime() As DateTime

        If Session("Tracing") = "False" Then
            ' Do Not Trace
            On Error GoTo ErrorHandler
        Else
        End If

        Dim EasyAccessVB2
        EasyAccessVB2 = CreateObject("EasyAccess.biz")
        GetServerTime = EasyAccessVB2.GetServerTime
        EasyAccessVB2 = Nothing
        Exit Function  'this is just here to avoid the error handler at the bottom if there was no error

ErrorHandler:
        GetServerTime = Now()

    End Function
    Private Sub MainConsole_Click(ByVal Sender As System.Object, ByVal E As System.EventArgs) Handles MainConsole.Click

        If Session("Tracing") = "False" Then
            ' Do Not Trace
            On Error GoTo ErrorHandler
        Else
        End If
        ' Parks the current form text in the session so RestoreDirtyData can refill it when the
        ' user comes back. The other navigation handlers follow the same save-then-redirect
        ' pattern.
        SaveDirtyData()
        Response.Redirect(Session("ConsolePage"))

        Exit Sub 'this is just here to avoid the error handler at the bottom if there was no error

ErrorHandler:

    End Sub

    Private Sub Associations_Click(ByVal Sender As System.Object, ByVal E As System.EventArgs) Handles Associations.Click

        If Session("Tracing") = "False" Then
            ' Do Not Trace
            On Error GoTo ErrorHandler
        Else
        End If

        SaveDirtyData()
        Response.Redirect("KnownErrorAssociations.aspx")

        Exit Sub 'this is just here to avoid the error handler at the bottom if there was no error

ErrorHandler:

    End Sub

    Private Sub ChangeSettings_Click(ByVal Sender As System.Object, ByVal E As System.EventArgs) Handles ChangeSettings.Click

        If Session("Tracing") = "False" Then
            ' Do Not Trace
            On Error GoTo ErrorHandler
        Else
        End If
        SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")

        Exit Sub 'this is just here to avoid the error handler at the bottom if there was no error

ErrorHandler:

    End Sub

    ''' <summary>
    ''' Page_Load has already bound the old page, so this sets the new index and binds again. The
    ''' highlight and the selected-row values are dropped because a stored row position would point
    ''' at a different row on the new page. The index is saved so the next load reopens this page.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("KnownErrorHighlightedWorklog")
        Session.Remove("RecordLockKnownErrorWorklogID")
        Session.Remove("KnownErrorHighlightedWorklogDate")
        Session.Remove("KnownErrorHighlightedWorklogDuration")
        Session.Remove("KnownErrorHighlightedWorklogEntry")
        Session.Remove("KnownErrorWorklogEntry")
        Session.Remove("KnownErrorWorklogDuration")
        Session.Remove("KnownErrorWorklogDate")
        Session.Remove("KnownErrorWorklogSelectionPageIndex")
        Session.Add("KnownErrorWorklogSelectionPageIndex", DataGrid1.CurrentPageIndex)
        BindData()
    End Sub

    ''' <summary>
    ''' Handles the ID link column created in BindData. It copies the clicked row's key and cells
    ''' into session entries and redirects to this page, so Page_Load's first-load path
    ''' (RestoreDirtyData, the database read and the highlighted-row fill) shows the worklog in the
    ''' form.
    ''' </summary>
    Public Sub DataGrid1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

        If e.CommandName = "WorklogDate_Click" Then
            Dim str As String

            ' DataKeys is indexed by the row position within the current page, the same position
            ' stored as the highlighted row.
            str = DataGrid1.DataKeys(e.Item.ItemIndex)

            Session.Remove("KnownErrorHighlightedWorklog")
            Session.Add("KnownErrorHighlightedWorklog", e.Item.ItemIndex)
            Session.Remove("RecordLockKnownErrorWorklogID")
            Session.Add("RecordLockKnownErrorWorklogID", str)
            Session.Remove("KnownErrorHighlightedWorklogDate")
            ' Cell indexes follow the column order added in BindData: 0 ID, 1 Date, 2 Agent, 3
            ' Duration, 4 Comments. Reordering the columns there changes what lands in these
            ' entries.
            Session.Add("KnownErrorHighlightedWorklogDate", e.Item.Cells(1).Text)
            Session.Remove("KnownErrorHighlightedWorklogDuration")
            Session.Add("KnownErrorHighlightedWorklogDuration", e.Item.Cells(3).Text)
            Session.Remove("KnownErrorHighlightedWorklogEntry")
            ' The comment cell holds the HTML-encoded text made in BindData, so it is decoded back
            ' to what the user typed.
            Session.Add("KnownErrorHighlightedWorklogEntry", Server.HtmlDecode(e.Item.Cells(4).Text))
            Session.Remove("KnownErrorWorklogEntry")
            ' The same values also go into the parked-form entries that RestoreDirtyData reads, so
            ' the form shows the row even if the database read fills nothing.
            Session.Add("KnownErrorWorklogEntry", Server.HtmlDecode(e.Item.Cells(4).Text))
            Session.Remove("KnownErrorWorklogDuration")
            Session.Add("KnownErrorWorklogDuration", e.Item.Cells(3).Text)
            Session.Remove("KnownErrorWorklogDate")
            Session.Add("KnownErrorWorklogDate", e.Item.Cells(1).Text)

            Response.Redirect("KnownErrorWorklog.aspx")

        End If

    End Sub

    ''' <summary>
    ''' Reads every worklog for the current known error, newest WorkLogDate first, copies the ADO
    ''' recordset into a DataSet and rebuilds the grid columns in code. It then fills the paging and
    ''' count labels. Callers rely on it to refresh the list after any change.
    ''' </summary>
    Public Sub BindData()

        If Session("Tracing") = "False" Then
            ' Do Not Trace
            On Error GoTo ErrorHandler
        Else
        End If

        Dim SearchAdo As ADODB.Recordset
        SearchAdo = New ADODB.Recordset

        Dim RecordLockKnownErrorID
        RecordLockKnownErrorID = Session("RecordLockKnownErrorID")

        ' Without a known error id there is no criteria to search by, so the grid keeps whatever
        ' it showed before.
        If RecordLockKnownErrorID Is Nothing Then
            Exit Sub
        End If

        Dim SearchCriteria As String
        SearchCriteria = "KnownErrorID = " & RecordLockKnownErrorID

        Dim MaxRows
        MaxRows = Session("MaxRows")

        Dim gbl_SortByField As Object

        gbl_SortByField = Session("gbl_SortByField")

        Dim gbl_SortByOrder As Object

        gbl_SortByOrder = Session("gbl_SortByOrder")

        Dim EasyAccessVB
        EasyAccessVB = CreateObject("EasyAccess.biz")

        SearchAdo = EasyAccessVB.EAGet("KnownErrorWorkLog", "*", SearchCriteria, 999, "WorkLogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        Dim TheRecordCount As Object

        ' The count is read from the recordset before Fill walks through it.
        TheRecordCount = SearchAdo.RecordCount
        Dim odapThroughputDateRange As New System.Data.OleDb.OleDbDataAdapter
        Dim dstThroughputDateRange As New DataSet

        ' OleDbDataAdapter.Fill accepts an ADO Recordset directly and loads it into a table named
        ' "Results", which is Tables(0) here.
        odapThroughputDateRange.Fill(dstThroughputDateRange, SearchAdo, "Results")

        ' Comments are HTML-encoded before binding, so markup typed into a worklog shows as text
        ' in the plain bound column. DataGrid1_Click decodes them again.
        For Each CommentRow As System.Data.DataRow In dstThroughputDateRange.Tables(0).Rows
            If Not IsDBNull(CommentRow("Comments")) Then
                CommentRow("Comments") = Server.HtmlEncode(CStr(CommentRow("Comments")))
            End If
        Next

        ' Columns are added on every bind, so clearing first keeps each bind from appending a
        ' second set.
        DataGrid1.Columns.Clear()

        ' A button column raises the grid's item command with CommandName "WorklogDate_Click",
        ' which is the only command DataGrid1_Click acts on.
        Dim BoundcolumnIncidentID As New ButtonColumn
        BoundcolumnIncidentID.HeaderText = Application("Item")(Session("Language") & " ID")
        BoundcolumnIncidentID.DataTextField = "KnownErrorWorkLogID"
        BoundcolumnIncidentID.CommandName = "WorklogDate_Click"

        BoundcolumnIncidentID.ItemStyle.ForeColor = System.Drawing.Color.Blue
        BoundcolumnIncidentID.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(14)
        DataGrid1.Columns.Add(BoundcolumnIncidentID)

        Dim Boundcolumn1 As New BoundColumn

        Boundcolumn1.HeaderText = Application("Item")(Session("Language") & " Date")
        Boundcolumn1.DataField = "WorkLogDate"
        Boundcolumn1.ItemStyle.Width = Unit.Pixel(140)
        DataGrid1.Columns.Add(Boundcolumn1)

        Dim Boundcolumn10 As New BoundColumn
        Boundcolumn10.HeaderText = Application("Item")(Session("Language") & " Agent")
        Boundcolumn10.DataField = "Agent"
        Boundcolumn10.ItemStyle.Width = Unit.Pixel(60)
        DataGrid1.Columns.Add(Boundcolumn10)


        Dim Boundcolumn3 As New BoundColumn
        Boundcolumn3.HeaderText = Application("Item")(Session("Language") & " Duration")
        Boundcolumn3.DataField = "HoursWorked"
        Boundcolumn3.ItemStyle.Width = Unit.Pixel(50)
        DataGrid1.Columns.Add(Boundcolumn3)


        Dim Boundcolumn4 As New BoundColumn

        Boundcolumn4.HeaderText = Application("Item")(Session("Language") & " Comments")
        Boundcolumn4.DataField = "Comments"
        Boundcolumn4.ItemStyle.Width = Unit.Pixel(400)
        DataGrid1.Columns.Add(Boundcolumn4)


        DataGrid1.DataSource = dstThroughputDateRange.Tables(0)
        DataGrid1.DataBind()

        ' With no rows, the grid and page label are hidden. The count label is blanked when the
        ' shared search criteria string starts with "1=2", and otherwise shows the translated "No
        ' Search Results".
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application("Item")(Session("Language") & " No Search Results")
                NumFoundLabel.ForeColor = System.Drawing.Color.White
            End If
        Else
            PageLabel1.Text = Application("Item")(Session("Language") & " Viewing Page") & " " & (DataGrid1.CurrentPageIndex + 1) & " " & Application("Item")(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = System.Drawing.Color.White
            DataGrid1.Visible = True
            Dim Start As Integer
            Dim Finish As Integer
            ' Assumes ten rows per page. For page index 2 showing 7 rows, Start is 3*10-9 = 21 and
            ' Finish is 21+7-1 = 27, so the label reads "Displaying 21-27 Of" the total.
            Start = (DataGrid1.CurrentPageIndex + 1) * 10 - 9
            Finish = (Start) + DataGrid1.Items.Count - 1
            'should only get here if a search was done because an empty search returns no data
            NumFoundLabel.Text = Application("Item")(Session("Language") & " Displaying") & " " & Start & "-" & Finish & " " & Application("Item")(Session("Language") & " Of") & " " & TheRecordCount
            NumFoundLabel.ForeColor = System.Drawing.Color.White
        End If

        ' Only the adapter is disposed here. The data object is released by setting its reference
        ' to Nothing.
        odapThroughputDateRange.Dispose()
        EasyAccessVB = Nothing

        Exit Sub 'this is just here to avoid the error handler at the bottom if there was no error

ErrorHandler:

    End Sub
    Private Sub SearchButton_Click(ByVal Sender As System.Object, ByVal E As System.EventArgs) Handles SearchButton.Click

        If Session("Tracing") = "False" Then
            ' Do Not Trace
            On Error GoTo ErrorHandler
        Else
        End If
        SaveDirtyData()
        Response.Redirect("KnownErrorSearch.aspx")

        Exit Sub 'this is just here to avoid the error handler at the bottom if there was no error

ErrorHandler:

    End Sub

    ''' <summary>
    ''' First step of the two-step delete. It only changes the button text to the confirmation
    ''' prompt and enables Yes and No; nothing is removed until Yes_Click.
    ''' </summary>
    Private Sub DeleteWorklog_Click(ByVal Sender As System.Object, ByVal E As System.EventArgs) Handles DeleteWorklog.Click

        If Session("Tracing") = "False" Then
            ' Do Not Trace
            On Error GoTo ErrorHandler
        Else
        End If
        DeleteWorklog.Text = Application("Item")(Session("Language") & " Are you sure?")
        DeleteWorklog.Enabled = False
        Yes.Enabled = True
        No.Enabled = True
        Exit Sub 'this is just here to avoid the error handler at the bottom if there was no error

ErrorHandler:

    End Sub
    ''' <summary>
    ''' Confirms the delete. It checks the "Delete" permission on the "Incident" module, removes the
    ''' row whose id is in WorklogID, clears every selection and parked value, and rebinds from the
    ''' first page.
    ''' </summary>
    Private Sub Yes_Click(ByVal Sender As System.Object, ByVal E As System.EventArgs) Handles Yes.Click

        If Session("Tracing") = "False" Then
            ' Do Not Trace
            On Error GoTo ErrorHandler
        Else
        End If

        Dim RecordSet As New ADODB.Recordset

        ' Single quotes in the login id are doubled before the check. A denied check, or a trapped
        ' error inside CheckPermissions, which then returns the Boolean default False, stops the
        ' delete with a message.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Incident") = False Then 'Custom Function that returns a Boolean(True or False)
            ErrorMessage.Text = "<script language=" & """" & "vbscript" & """" & ">MsgBox " & """" & Application("Item")(Session("Language") & " You do not have permission to Delete a Worklog.") & " """ & ", vbInformation, " & """" & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        'do the deletion here.
        Dim DeleteWorklogID As Object = WorklogID.Text
        Dim EasyAccessVB
        Dim DeleteResult
        EasyAccessVB = CreateObject("EasyAccess.biz")
        ' Deletes by Val of the hidden id. An empty box gives 0.
        DeleteResult = EasyAccessVB.EADelete("KnownErrorWorkLog", "KnownErrorWorkLogID= " & Val(DeleteWorklogID), Session("LoginType"), Session("LoginID"), Session.SessionID)

        EasyAccessVB = Nothing

        Session.Remove("RecordLockKnownErrorWorklogID")

        DeleteWorklog.Enabled = False
        DeleteWorklog.Text = Application("Item")(Session("Language") & " Delete")

        Session.Remove("KnownErrorHighlightedWorklogEntry")

        WorklogEntry.Text = ""

        Session.Remove("KnownErrorHighlightedWorklogDate")

        WorklogDate.Text = ""

        Session.Remove("KnownErrorHighlightedWorklogDuration")

        WorklogDuration.Text = ""

        Session.Remove("KnownErrorHighlightedWorklog")

        WorklogID.Text = ""
        CreateDate.Text = ""
        Submitter.Text = ""
        LastModifiedDate.Text = ""
        LastModifiedBy.Text = ""
        ClearDirtyData()

        AddWorklog.Text = Application("Item")(Session("Language") & " Save")

        DeleteWorklog.Text = Application("Item")(Session("Language") & " Delete")
        DeleteWorklog.Enabled = False
        Yes.Enabled = False
        No.Enabled = False
        WorklogLabel.Text = Application("Item")(Session("Language") & " Worklogs for Known Error") & " " & Session("RecordLockKnownErrorID")

        ' The first page is shown again because the deleted row may have been the last one on the
        ' current page.
        DataGrid1.CurrentPageIndex = 0
        Session.Remove("KnownErrorWorklogSelectionPageIndex")
        Session.Remove("KnownErrorHighlightedWorklog")

        BindData()

        Exit Sub 'this is just here to avoid the error handler at the bottom if there was no error

ErrorHandler:

    End Sub

    ''' <summary>
    ''' Cancels the pending delete and makes Delete available again for the same selected row.
    ''' </summary>
    Private Sub No_Click(ByVal Sender As System.Object, ByVal E As System.EventArgs) Handles No.Click

        If Session("Tracing") = "False" Then
            ' Do Not Trace
            On Error GoTo ErrorHandler
        Else
        End If

        DeleteWorklog.Text = Application("Item")(Session("Language") & " Delete")
        DeleteWorklog.Enabled = True
        Yes.Enabled = False
        No.Enabled = False

        Exit Sub 'this is just here to avoid the error handler at the bottom if there was no error

ErrorHandler:

    End Sub

    ''' <summary>
    ''' Discards the selection and the form contents without saving, including the parked session
    ''' text. It then returns the grid to page one.
    ''' </summary>
    Private Sub ClearWorklog_Click(ByVal Sender As System.Object, ByVal E As System.EventArgs) Handles ClearWorklog.Click

        If Session("Tracing") = "False" Then
            ' Do Not Trace
            On Error GoTo ErrorHandler
        Else
        End If

        Session.Remove("RecordLockKnownErrorWorklogID")

        DeleteWorklog.Enabled = False
        ' This text is replaced a few lines down by the translated "Delete" caption.
        DeleteWorklog.Text = "Delete Worklog"

        Session.Remove("KnownErrorHighlightedWorklogEntry")

        WorklogEntry.Text = ""

        Session.Remove("KnownErrorHighlightedWorklogDate")

        WorklogDate.Text = ""

        Session.Remove("KnownErrorHighlightedWorklogDuration")

        WorklogDuration.Text = ""

        Session.Remove("KnownErrorHighlightedWorklog")

        WorklogID.Text = ""
        CreateDate.Text = ""
        Submitter.Text = ""
        LastModifiedDate.Text = ""
        LastModifiedBy.Text = ""

        AddWorklog.Text = Application("Item")(Session("Language") & " Save")

        WorklogLabel.Text = Application("Item")(Session("Language") & " Worklogs for Known Error") & " " & Session("RecordLockKnownErrorID")

        DeleteWorklog.Text = Application("Item")(Session("Language") & " Delete")
        DeleteWorklog.Enabled = False
        Yes.Enabled = False
        No.Enabled = False

        DataGrid1.CurrentPageIndex = 0
        Session.Remove("KnownErrorWorklogSelectionPageIndex")
        Session.Remove("KnownErrorHighlightedWorklog")

        ClearDirtyData()
        BindData()

        Exit Sub 'this is just here to avoid the error handler at the bottom if there was no error

ErrorHandler:

    End Sub

    ''' <summary>
    ''' Alternative update path that takes the id from Session("RecordLockKnownErrorWorklogID")
    ''' rather than the hidden box. It sends the row to EAUpdate and then clears the form and
    ''' selection as AddWorklog_Click does.
    ''' </summary>
    Private Sub ModifyWorklog_Click(ByVal Sender As System.Object, ByVal E As System.EventArgs)

        If Session("Tracing") = "False" Then
            ' Do Not Trace
            On Error GoTo ErrorHandler
        Else
        End If

        If IsDate(WorklogDate.Text) = False And WorklogDate.Text <> "" Then
            ErrorMessage.Text = "<script language=" & """" & "vbscript" & """" & ">MsgBox " & """" & Application("Item")(Session("Language") & " The Worklog Date is not a correct Date format. Please select using the Calendar.") & """" & ", vbInformation, " & """" & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If


        If IsDate(WorklogDate.Text) = False And WorklogDate.Text <> "" And IsNothing(WorklogDate.Text) = False Then
            ErrorMessage.Text = "<script language=" & """" & "vbscript" & """" & ">MsgBox " & """" & Application("Item")(Session("Language") & " The Worklog Date is not a correct Date format. Please select using the Calendar.") & """" & ", vbInformation, " & """" & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        If IsNumeric(WorklogDuration.Text) = False And WorklogDuration.Text <> "" Then
            ErrorMessage.Text = "<script language=" & """" & "vbscript" & """" & ">MsgBox " & """" & Application("Item")(Session("Language") & " The Duration is not the correct format. Please enter a number.") & " """ & ", vbInformation, " & """" & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        If IsNothing(WorklogDuration.Text) = False And WorklogDuration.Text <> "" Then
            If IsNumeric(WorklogDuration.Text) = False Then
                ErrorMessage.Text = "<script language=" & """" & "vbscript" & """" & ">MsgBox " & """" & Application("Item")(Session("Language") & " The Duration is not the correct format. Please enter a number.") & " """ & ", vbInformation, " & """" & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            End If
        End If

        If WorklogEntry.Text <> "" Then

            Dim SaveData(255) As Object

            ' Here the known error id is written without quotes, and the comment has its single
            ' quotes doubled in a separate step.
            SaveData(0) = "KnownErrorID = " & Session("RecordLockKnownErrorID")
            Dim RecordLockKnownErrorWorklogID = Session("RecordLockKnownErrorWorklogID")
            SaveData(1) = "Comments = '" & Replace(WorklogEntry.Text, "'", "''") & "'"
            SaveData(1) = Replace(SaveData(1), ";", ";")

            If WorklogDuration.Text = "" Then
                SaveData(2) = "HoursWorked =  0"
            Else
                SaveData(2) = "HoursWorked = " & FormatDuration(WorklogDuration.Text)
            End If

            Dim ModWorklogDate As Date

            If WorklogDate.Text = "" Then
                If Session("ServerTime") = "Enabled" Then
                    ModWorklogDate = GetServerTime()
                Else
                    ModWorklogDate = Now()
                End If
            Else
                ModWorklogDate = WorklogDate.Text
            End If


            Dim WorklogModDate As String

            ' Unlike AddWorklog_Click, this format includes seconds, for example "...9:3:7" for
            ' 9:03:07.
            WorklogModDate = Year(ModWorklogDate) & "-" & Month(ModWorklogDate) & "-" & Day(ModWorklogDate) & " " & Hour(ModWorklogDate) & ":" & Minute(ModWorklogDate) & ":" & Second(ModWorklogDate)

            SaveData(3) = "WorkLogDate = '" & WorklogModDate & "'"

            SaveData(4) = "Agent = '" & Replace(Session("LoginID"), "'", "''") & "'"

            Dim EasyAccessVB1
            EasyAccessVB1 = CreateObject("EasyAccess.biz")
            Dim EasyAccessResult
            ' The criteria names the column WorklogID, whereas the other paths in this class
            ' filter on KnownErrorWorkLogID.
            EasyAccessResult = EasyAccessVB1.EAUpdate(RecordLockKnownErrorWorklogID, "KnownErrorWorkLog", "WorklogID = " & RecordLockKnownErrorWorklogID, Session("LoginID"), SaveData, Session("LoginType"), Session("LoginID"), Session.SessionID)

        End If

        Session.Remove("RecordLockKnownErrorWorklogID")

        DeleteWorklog.Enabled = False

        ClearWorklog.Enabled = True

        DeleteWorklog.Text = Application("Item")(Session("Language") & " Delete Worklog")

        Session.Remove("KnownErrorHighlightedWorklogEntry")

        WorklogEntry.Text = ""

        Session.Remove("KnownErrorHighlightedWorklogDate")

        WorklogDate.Text = ""

        Session.Remove("KnownErrorHighlightedWorklogDuration")

        WorklogDuration.Text = ""

        Session.Remove("KnownErrorHighlightedWorklog")

        WorklogID.Text = ""

        ClearDirtyData()

        ' Rebinds so the edited row shows. Page_Load bound the grid before this handler ran.
        If CStr(Session("RecordLockKnownErrorID")) <> "" And Not IsNothing(Session("RecordLockKnownErrorID")) Then
            Dim tmpIncidentID
            tmpIncidentID = Session("RecordLockKnownErrorID")
            BindData()
        End If

        Exit Sub 'this is just here to avoid the error handler at the bottom if there was no error

ErrorHandler:

    End Sub

    ''' <summary>
    ''' Marks the session so the known error page starts a blank record, then opens it.
    ''' </summary>
    Private Sub LinkButton3_Click(ByVal Sender As System.Object, ByVal E As System.EventArgs)

        If Session("Tracing") = "False" Then
            ' Do Not Trace
            On Error GoTo ErrorHandler
        Else
        End If
        Session.Remove("StartNewKnownError")
        Session.Add("StartNewKnownError", "True")
        Response.Redirect("KnownError.aspx")

        Exit Sub 'this is just here to avoid the error handler at the bottom if there was no error

ErrorHandler:

    End Sub

    ''' <summary>
    ''' Asks the data object whether the agent has a permission type on a module. LDAP logins are
    ''' checked under their login type name instead of the agent id. With trapping on, a failure
    ''' returns False, the default for a Boolean function.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean

        If Session("Tracing") = "False" Then
            ' Do Not Trace
            On Error GoTo ErrorHandler
        Else
        End If

        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        Dim EasyAccessVB
        EasyAccessVB = CreateObject("EasyAccess.biz")
        CheckPermissions = EasyAccessVB.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        EasyAccessVB = Nothing
        Exit Function

ErrorHandler:

    End Function
    ''' <summary>
    ''' Copies every editable and audit field into session entries named "KnownErrorWorklog" plus
    ''' the field name. RestoreDirtyData reads the same keys on the next first load, and
    ''' ClearDirtyData removes them.
    ''' </summary>
    Sub SaveDirtyData()

        If Session("Tracing") = "False" Then
            ' Do Not Trace
            On Error GoTo ErrorHandler
        Else
        End If
        ' Remove followed by Add replaces any earlier parked value, so only the latest text is
        ' kept.
        If IsNothing(WorklogEntry.Text) = False Then
            Session.Remove("KnownErrorWorklogEntry")
            Session.Add("KnownErrorWorklogEntry", WorklogEntry.Text)
        End If

        If IsNothing(WorklogDuration.Text) = False Then
            Session.Remove("KnownErrorWorklogDuration")
            Session.Add("KnownErrorWorklogDuration", WorklogDuration.Text)
        End If
        If IsNothing(WorklogDate.Text) = False Then
            Session.Remove("KnownErrorWorklogDate")
            Session.Add("KnownErrorWorklogDate", WorklogDate.Text)
        End If

        If IsNothing(Submitter.Text) = False Then
            Session.Remove("KnownErrorWorklogSubmitter")
            Session.Add("KnownErrorWorklogSubmitter", Submitter.Text)
        End If
        If IsNothing(CreateDate.Text) = False Then
            Session.Remove("KnownErrorWorklogCreateDate")
            Session.Add("KnownErrorWorklogCreateDate", CreateDate.Text)
        End If
        If IsNothing(LastModifiedBy.Text) = False Then
            Session.Remove("KnownErrorWorklogLastModifiedBy")
            Session.Add("KnownErrorWorklogLastModifiedBy", LastModifiedBy.Text)
        End If
        If IsNothing(LastModifiedDate.Text) = False Then
            Session.Remove("KnownErrorWorklogLastModifiedDate")
            Session.Add("KnownErrorWorklogLastModifiedDate", LastModifiedDate.Text)
        End If
        If IsNothing(WorklogID.Text) = False Then
            Session.Remove("KnownErrorWorklogWorklogID")
            Session.Add("KnownErrorWorklogWorklogID", WorklogID.Text)
        End If

        Exit Sub

ErrorHandler:

    End Sub

    ''' <summary>
    ''' Mirror of SaveDirtyData. Each restored field is set only when its entry exists, so untouched
    ''' fields keep their declared values. Page_Load may overwrite these with database values
    ''' straight after.
    ''' </summary>
    Sub RestoreDirtyData()

        If Session("Tracing") = "False" Then
            ' Do Not Trace
            On Error GoTo ErrorHandler
        Else
        End If
        '
        ' restore screen contents with any previously entered
        ' text. This is required when another page was viewed after making
        ' changes, but before saving on this screen
        '
        If Not IsNothing(Session("KnownErrorWorklogEntry")) Then
            WorklogEntry.Text = Session("KnownErrorWorklogEntry")
        End If

        If Not IsNothing(Session("KnownErrorWorklogDuration")) Then
            WorklogDuration.Text = Session("KnownErrorWorklogDuration")
        End If
        If Not IsNothing(Session("KnownErrorWorklogDate")) Then
            WorklogDate.Text = Session("KnownErrorWorklogDate")
        End If

        If Not IsNothing(Session("KnownErrorWorklogSubmitter")) Then
            Submitter.Text = Session("KnownErrorWorklogSubmitter")
        End If

        If Not IsNothing(Session("KnownErrorWorklogCreateDate")) Then
            CreateDate.Text = Session("KnownErrorWorklogCreateDate")
        End If
        If Not IsNothing(Session("KnownErrorWorklogLastModifiedDate")) Then
            LastModifiedDate.Text = Session("KnownErrorWorklogLastModifiedDate")
        End If
        If Not IsNothing(Session("KnownErrorWorklogLastModifiedBy")) Then
            LastModifiedBy.Text = Session("KnownErrorWorklogLastModifiedBy")
        End If
        If Not IsNothing(Session("KnownErrorWorklogWorklogID")) Then
            WorklogID.Text = Session("KnownErrorWorklogWorklogID")
        End If

        Exit Sub

ErrorHandler:

    End Sub

    ''' <summary>
    ''' Drops all parked form entries. It is called after a save, a delete or a clear so the next
    ''' visit starts from an empty form.
    ''' </summary>
    Sub ClearDirtyData()

        If Session("Tracing") = "False" Then
            ' Do Not Trace
            On Error GoTo ErrorHandler
        Else
        End If
        Session.Remove("KnownErrorWorklogEntry")
        Session.Remove("KnownErrorWorklogDuration")
        Session.Remove("KnownErrorWorklogDate")
        Session.Remove("KnownErrorWorklogSubmitter")
        Session.Remove("KnownErrorWorklogCreateDate")
        Session.Remove("KnownErrorWorklogLastModifiedDate")
        Session.Remove("KnownErrorWorklogLastModifiedBy")
        ' Spelled with "WorkLog", but session keys ignore case, so this removes the
        ' "KnownErrorWorklogWorklogID" entry written by SaveDirtyData.
        Session.Remove("KnownErrorWorklogWorkLogID")

        Exit Sub

ErrorHandler:

    End Sub
    ''' <summary>
    ''' Parks the form text before leaving, so it is restored if the user returns without saving.
    ''' </summary>
    Private Sub ChangePassword_Click(ByVal Sender As System.Object, ByVal E As System.EventArgs) Handles ChangePassword.Click

        If Session("Tracing") = "False" Then
            ' Do Not Trace
            On Error GoTo ErrorHandler
        Else
        End If

        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")

        Exit Sub

ErrorHandler:

    End Sub
    ''' <summary>
    ''' Parks the form text, then opens the problem page.
    ''' </summary>
    Private Sub ProblemButton_Click(ByVal Sender As System.Object, ByVal E As System.EventArgs)

        If Session("Tracing") = "False" Then
            ' Do Not Trace
            On Error GoTo ErrorHandler
        Else
        End If
        SaveDirtyData()
        Response.Redirect("Problem.aspx")

        Exit Sub 'this is just here to avoid the error handler at the bottom if there was no error

ErrorHandler:

    End Sub
    ''' <summary>
    ''' Parks the form text, then opens the attachments page for the same known error.
    ''' </summary>
    Private Sub AttachmentsButton_Click(ByVal Sender As System.Object, ByVal E As System.EventArgs) Handles AttachmentsButton.Click

        If Session("Tracing") = "False" Then
            ' Do Not Trace
            On Error GoTo ErrorHandler
        Else
        End If
        SaveDirtyData()
        Response.Redirect("KnownErrorAttachments.aspx")

        Exit Sub 'this is just here to avoid the error handler at the bottom if there was no error

ErrorHandler:

    End Sub
    ''' <summary>
    ''' Parks the form text, then opens the audit page for the same known error.
    ''' </summary>
    Private Sub AuditButton_Click(ByVal Sender As System.Object, ByVal E As System.EventArgs) Handles AuditButton.Click

        If Session("Tracing") = "False" Then
            ' Do Not Trace
            On Error GoTo ErrorHandler
        Else
        End If
        SaveDirtyData()
        Response.Redirect("KnownErrorAudit.aspx")

        Exit Sub ' this is just here to avoid the error handler at the bottom if there was no error

ErrorHandler:

    End Sub

    ''' <summary>
    ''' Parks the form text, then opens the known error search. MyPendingApprovals_Click below does
    ''' exactly the same.
    ''' </summary>
    Private Sub MyChangeRequests_Click(ByVal Sender As System.Object, ByVal E As System.EventArgs)

        If Session("Tracing") = "False" Then
            ' Do Not Trace
            On Error GoTo ErrorHandler
        Else
        End If
        SaveDirtyData()
        Response.Redirect("KnownErrorSearch.aspx")

        Exit Sub 'this is just here to avoid the error handler at the bottom if there was no error

ErrorHandler:
    End Sub

    Private Sub MyPendingApprovals_Click(ByVal Sender As System.Object, ByVal E As System.EventArgs)

        If Session("Tracing") = "False" Then
            ' Do Not Trace
            On Error GoTo ErrorHandler
        Else
        End If
        SaveDirtyData()
        Response.Redirect("KnownErrorSearch.aspx")

        Exit Sub 'this is just here to avoid the error handler at the bottom if there was no error

ErrorHandler:

    End Sub

    ''' <summary>
    ''' Parked worklog text is discarded here, not saved, because the user is starting a new known
    ''' error.
    ''' </summary>
    Private Sub NewChangeRequest_Click(ByVal Sender As System.Object, ByVal E As System.EventArgs)

        If Session("Tracing") = "False" Then
            ' Do Not Trace
            On Error GoTo ErrorHandler
        Else
        End If
        ClearDirtyData()
        Session.Remove("StartNewKnownError")
        Session.Add("StartNewKnownError", "True")
        Response.Redirect("KnownError.aspx")

        Exit Sub 'this is just here to avoid the error handler at the bottom if there was no error

ErrorHandler:

    End Sub
    ''' <summary>
    ''' Unlike most navigation handlers, this one discards the parked worklog text instead of saving
    ''' it, so unsaved entries are lost when moving to the resolution page.
    ''' </summary>
    Private Sub ResolutionButton_Click(ByVal Sender As System.Object, ByVal E As System.EventArgs) Handles ResolutionButton.Click

        If Session("Tracing") = "False" Then
            ' Do Not Trace
            On Error GoTo ErrorHandler
        Else

        End If
        ClearDirtyData()
        Response.Redirect("KnownErrorResolution.aspx")

        Exit Sub 'this is just here to avoid the error handler at the bottom if there was no error

ErrorHandler:
    End Sub
    Private Sub IncidentConsole_Click(ByVal Sender As System.Object, ByVal E As System.EventArgs) Handles IncidentConsole.Click

        If Session("Tracing") = "False" Then
            ' Do Not Trace
            On Error GoTo ErrorHandler
        Else
        End If
        SaveDirtyData()
        Response.Redirect("IncidentConsole.aspx")

        Exit Sub 'this is just here to avoid the error handler at the bottom if there was no error

ErrorHandler:

    End Sub

    ''' <summary>
    ''' Parks the form text and sets flags that the problem search page reads to list open problems
    ''' without the priority-one filter.
    ''' </summary>
    Private Sub MyProblemRequests_Click(ByVal Sender As System.Object, ByVal E As System.EventArgs)

        If Session("Tracing") = "False" Then
            ' Do Not Trace
            On Error GoTo ErrorHandler
        Else
        End If
        SaveDirtyData()
        Session.Remove("OpenProblemRedirect")
        Session.Add("OpenProblemRedirect", "True")
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "False")
        Response.Redirect("ProblemSearch.aspx")

        Exit Sub 'this is just here to avoid the error handler at the bottom if there was no error

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Parks the form text and sets flags for the incident search to list open incidents without
    ''' the priority-one filter. It also forgets the known error search page position.
    ''' </summary>
    Private Sub MyOpenIncidents_Click(ByVal Sender As System.Object, ByVal E As System.EventArgs) Handles MyOpenIncidents.Click

        If Session("Tracing") = "False" Then
            ' Do Not Trace
            On Error GoTo ErrorHandler
        Else
        End If
        SaveDirtyData()
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "False")
        Session.Remove("KnownErrorSearchDatagridPage")
        Response.Redirect("Search.aspx")

        Exit Sub 'this is just here to avoid the error handler at the bottom if there was no error

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Sets the flag that asks the problem page for a blank record. The form text is not parked
    ''' first.
    ''' </summary>
    Private Sub NewProblemRequest_Click(ByVal Sender As System.Object, ByVal E As System.EventArgs)

        If Session("Tracing") = "False" Then
            ' Do Not Trace
            On Error GoTo ErrorHandler
        Else
        End If
        Session.Remove("StartNewProblem")
        Session.Add("StartNewProblem", "True")
        Response.Redirect("Problem.aspx")

        Exit Sub 'this is just here to avoid the error handler at the bottom if there was no error

ErrorHandler:
    End Sub
    ''' <summary>
    ''' Parks the form text, then returns to the known error record itself.
    ''' </summary>
    Private Sub KnownErrorButton_Click(ByVal Sender As System.Object, ByVal E As System.EventArgs) Handles KnownErrorButton.Click

        If Session("Tracing") = "False" Then
            ' Do Not Trace
            On Error GoTo ErrorHandler
        Else
        End If
        SaveDirtyData()
        Response.Redirect("KnownError.aspx")

        Exit Sub 'this is just here to avoid the error handler at the bottom if there was no error

ErrorHandler:
    End Sub
    ''' <summary>
    ''' Parks the form text, sets the flag the known error search reads to list open known errors,
    ''' and resets its stored grid page.
    ''' </summary>
    Private Sub MyKnownErrorRequests_Click(ByVal Sender As System.Object, ByVal E As System.EventArgs) Handles MyKnownErrorRequests.Click

        If Session("Tracing") = "False" Then
            ' Do Not Trace
            On Error GoTo ErrorHandler
        Else
        End If

        SaveDirtyData()
        Session.Remove("OpenKnownErrorRedirect")
        Session.Add("OpenKnownErrorRedirect", "True")

        Session.Remove("KnownErrorSearchDatagridPage")
        Response.Redirect("KnownErrorSearch.aspx")

        Exit Sub 'this is just here to avoid the error handler at the bottom if there was no error

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Starts a new known error without parking or clearing the worklog form text.
    ''' </summary>
    Private Sub NewKnownErrorRequest_Click(ByVal Sender As System.Object, ByVal E As System.EventArgs) Handles NewKnownErrorRequest.Click

        If Session("Tracing") = "False" Then
            ' Do Not Trace
            On Error GoTo ErrorHandler
        Else
        End If
        Session.Remove("StartNewKnownError")
        Session.Add("StartNewKnownError", "True")
        Response.Redirect("KnownError.aspx")

        Exit Sub 'this is just here to avoid the error handler at the bottom if there was no error

ErrorHandler:
    End Sub

    ''' <summary>
    ''' The only navigation handler that neither parks nor clears the form text, and it has no error
    ''' trap.
    ''' </summary>
    Private Sub HelpLink_Click(ByVal Sender As System.Object, ByVal E As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub
End Class
