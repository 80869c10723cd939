Imports System.Web.UI.WebControls
Imports System.Data
Imports System.Security.Cryptography
Imports System.Drawing.Color

''' <summary>
''' Serves the worklog tab of an incident record: it lists the incident's worklog entries in a paged
''' grid, loads one into the editor when its ID is clicked, and saves, modifies or deletes entries
''' through a late-bound business object. The open incident and the selected worklog come from
''' session keys. A grid click stores the chosen row in session and reloads this page, so Page_Load
''' fills the editor on a fresh request. A worklog's visibility is kept in the sign of its ID:
''' negative for the first radio option, positive for the second. Unsaved form values are copied to
''' session before most navigation redirects, put back on the next first load, and removed after a
''' save, delete or clear.
''' </summary>
Public Class Worklog
    Inherits System.Web.UI.Page
#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' Runs before Load on each request, so designer initialization is done before any handler
    ''' touches the controls.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below can wire their click events to the controls
    ''' of the same name in the page markup.
    ''' </summary>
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
    ''' Grid of the incident's worklogs. BindData rebuilds its five columns on every bind, and
    ''' DataGrid1_Click reads cells by position, so the column order is fixed.
    ''' </summary>
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents NumFoundLabel As System.Web.UI.WebControls.Label
    Protected WithEvents PageLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents DeleteWorklog As System.Web.UI.WebControls.Button
    Protected WithEvents Yes As System.Web.UI.WebControls.Button
    Protected WithEvents No As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Text of the worklog ID being edited. When it is empty, AddWorklog_Click inserts a new row;
    ''' otherwise it updates the row with this ID.
    ''' </summary>
    Protected WithEvents WorklogID As System.Web.UI.WebControls.TextBox
    Protected WithEvents ClearWorklog As System.Web.UI.WebControls.Button
    Protected WithEvents Panel9 As System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' Page_Load declares a local of the same name, which hides this button inside that method.
    ''' </summary>
    Protected WithEvents CurrentIncidentID As System.Web.UI.WebControls.Button
    Protected WithEvents Associations As System.Web.UI.WebControls.Button
    Protected WithEvents ImpactedAreas As System.Web.UI.WebControls.Button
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
    Protected WithEvents Incident As System.Web.UI.WebControls.Button
    Protected WithEvents Priority1Incidents As System.Web.UI.WebControls.LinkButton
    Protected WithEvents MyOpenIncidents As System.Web.UI.WebControls.LinkButton
    Protected WithEvents StartNewIncident As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' Receives a client-side VBScript block that shows a message box. Page_Load empties it at the
    ''' start of every request, so a message shows only once.
    ''' </summary>
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    Protected WithEvents IncidentApprovals As System.Web.UI.WebControls.Button
    Protected WithEvents Attributes As System.Web.UI.WebControls.Button
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Index 0 is labelled contacts and agents, index 1 agents only. The choice is persisted by
    ''' making the WorkLogID negative for index 0 and positive for index 1.
    ''' </summary>
    Protected WithEvents WorklogType As System.Web.UI.WebControls.RadioButtonList
    ''' <summary>
    ''' Rich-text editor holding the worklog comment that is saved, restored and loaded from the
    ''' database; WorklogEntry is only touched by the lock and the draft guard.
    ''' </summary>
    Protected WithEvents FreeTextBox1 As FreeTextBoxControls.FreeTextBox

#End Region

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Builds the page from session state in a fixed order: access and locale, labels, the selected
    ''' worklog on first load, counts for the related tabs, the grid, highlight, lock state, and
    ''' finally restored draft values.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Errors are trapped and silently dropped only when Tracing is exactly "False". When the
        ' key is missing or holds anything else, the comparison fails and errors surface normally;
        ' most handlers below repeat this pattern.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' Contact logins, plain or LDAP, are sent straight to the console page named in session
        ' and never see this form.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ' A stored LCID of zero is skipped, so the session keeps its current culture. Any other
        ' value changes date and number parsing for the request, including IsDate, IsNumeric and
        ' CDbl further down.
        If Not IsNothing(Session("LCID")) Then
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If


        ErrorMessage.Text = ""

        ' Translation runs only on the first load in a non-English session; on postbacks the
        ' translated control texts come back through view state.
        If Session("Language") <> "English" And Page.IsPostBack = False Then
            Translate()
        End If

        ' Application state maps keys made of the session language, a space and the English text
        ' to translated strings; with Language "Spanish" this reads "Spanish Worklog".
        WorklogLabel.Text = Application(Session("Language") & " Worklog")

        If Not Page.IsPostBack Then
            ' LoadToolTip also sets WorklogLabel, but the heading is overwritten a few statements
            ' later.
            LoadToolTip()
        End If

        ' Drops the WorklogTimeEntryRedirect flag on every request, so it never survives a visit
        ' to this page.
        Session.Remove("WorklogTimeEntryRedirect")
        ' Object local holding the open incident's ID from session; it is used for the heading and
        ' to decide whether the grid is bound.
        Dim CurrentIncidentID = Session("RecordLockIncidentID")

        WorklogLabel.Text = Application(Session("Language") & " Worklog for Incident") & " " & CurrentIncidentID

        ' Without an open incident nothing else is loaded and the grid stays unbound.
        If CurrentIncidentID Is Nothing Then
            Exit Sub
        End If

        ' An incident ID of -1 is answered with the expired-license message instead of any data.
        If CurrentIncidentID = -1 Then
            ' The translated text and the session's message-box title are placed into a VBScript
            ' MsgBox call; the closing script tag is built from two string pieces that join into
            ' an ordinary tag.
            Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Your current server license has expired. Please contact your .Biz Administrator.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</" & "script>"
            Exit Sub
        End If

        ' When a worklog is selected, the heading names both the worklog and the incident.
        If IsNothing(Session("RecordLockIncidentWorklogID")) = False Then
            WorklogLabel.Text = Application(Session("Language") & " Worklog") & " " & Session("RecordLockIncidentWorklogID") & Application(Session("Language") & " for Incident") & " " & Session("RecordLockIncidentID")
        End If

        ' On the first load, draft values saved before leaving are put back, and the referring URL
        ' replaces any earlier LastPage value.
        If Not Page.IsPostBack Then
            RestoreDirtyData()
            Session.Remove("LastPage")
            If Not Request.UrlReferrer Is Nothing Then
                Session.Add("LastPage", Request.UrlReferrer.ToString())
            End If
        End If

        Dim RecordLockIncidentWorklogID As String = Session("RecordLockIncidentWorklogID")
        ' And evaluates both sides here. The record is read from the database only on the first
        ' load, so postbacks keep what the user has typed.
        If Not RecordLockIncidentWorklogID Is Nothing And Page.IsPostBack = False Then
            WorklogLabel.Text = Application(Session("Language") & " Worklog") & " " & RecordLockIncidentWorklogID & " " & Application(Session("Language") & " for Incident") & " " & Session("RecordLockIncidentID")
            Dim obj = CreateObject("BizClass.NET")
            ' Fetches all columns of the worklog whose WorkLogID equals the selected ID; the ID
            ' text is concatenated straight into the criteria.
            Dim ds As DataSet = obj.EAGet("IncidentWorkLog", "*", "WorkLogID = " & RecordLockIncidentWorklogID, 1, "WorkLogID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Dim dr As DataRow
            ' Copies each column into its field and switches the editor to modify mode: the save
            ' button reads Modify Worklog and deletion is enabled. If no row comes back, the
            ' fields keep their restored values.
            For Each dr In ds.Tables(0).Rows
                If Not IsDBNull(dr("Comments").ToString) Then
                    FreeTextBox1.Text = dr("Comments").ToString
                End If

                If Not IsDBNull(dr("HoursWorked").ToString) Then
                    WorklogDuration.Text = dr("HoursWorked").ToString
                End If

                If Not IsDBNull(dr("WorkLogDate").ToString) Then
                    WorklogDate.Text = dr("WorkLogDate").ToString
                End If

                If Not IsDBNull(dr("Submitter").ToString) Then
                    Submitter.Text = dr("Submitter").ToString
                End If

                If Not IsDBNull(dr("LastModifiedDate").ToString) Then
                    LastModifiedDate.Text = dr("LastModifiedDate").ToString
                End If

                If Not IsDBNull(dr("CreateDate").ToString) Then
                    CreateDate.Text = dr("CreateDate").ToString
                End If

                If Not IsDBNull(dr("LastModifiedBy").ToString) Then
                    LastModifiedBy.Text = dr("LastModifiedBy").ToString
                End If

                ' The ID string is compared numerically. A negative ID selects the first radio
                ' option; a positive one leaves the radio list as it was.
                If RecordLockIncidentWorklogID < 0 Then
                    WorklogType.SelectedIndex = 0
                End If

                WorklogID.Text = RecordLockIncidentWorklogID
                AddWorklog.Text = Application(Session("Language") & " Modify Worklog")
                DeleteWorklog.Enabled = True
            Next
            ds.Dispose()
        End If

        ' Whenever the selected worklog ID in session is numeric, it is echoed into WorklogID, so
        ' a later save updates that row.
        If IsNumeric(Session("RecordLockIncidentWorklogID")) Then
            WorklogID.Text = Session("RecordLockIncidentWorklogID")
        End If

        ' For an open numeric incident, each related list is counted and its tab button shows the
        ' count in bold dark blue. With no rows, the button keeps its translated label.
        If Not IsNothing(Session("RecordLockIncidentID")) AndAlso IsNumeric(Session("RecordLockIncidentID")) Then
            Dim obj = CreateObject("BizClass.NET")
            ' Counts this incident's worklogs. One row gives "1 " plus the singular Worklog text;
            ' three rows give "3 " plus the plural Worklogs text.
            Dim ds As DataSet = obj.EAGet("IncidentWorkLog", "IncidentID", "IncidentID = " & Session("RecordLockIncidentID"), 999, "WorkLogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                Worklogs.ForeColor = DarkBlue
                Worklogs.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Worklogs.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Worklog")
                Else
                    Worklogs.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Worklogs")
                End If
            End If
            ds.Dispose()
            ' Each count uses a fresh business object, and the previous one is released by
            ' clearing the reference.
            obj = Nothing

            'Check for Attachments
            obj = CreateObject("BizClass.NET")
            ' Attachments are matched by the module name Incident together with the incident ID;
            ' approvals, attributes and impacted areas below use the same filter.
            ds = obj.EAGet("Attachments", "EAModuleID", "EAModule = 'Incident' and EAModuleID = " & Session("RecordLockIncidentID"), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                AttachmentsButton.ForeColor = DarkBlue
                AttachmentsButton.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    AttachmentsButton.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Attachment")
                Else
                    AttachmentsButton.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Attachments")
                End If
            End If
            ds.Dispose()
            obj = Nothing
            'Check for Approvals
            obj = CreateObject("BizClass.NET")
            ds = obj.EAGet("Approval", "ApprovalID", "EAModule = 'Incident' and EAModuleID = " & Session("RecordLockIncidentID"), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                IncidentApprovals.ForeColor = DarkBlue
                IncidentApprovals.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    IncidentApprovals.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Approval")
                Else
                    IncidentApprovals.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Approvals")
                End If
            End If
            ds.Dispose()
            obj = Nothing
            'Check for Attributes
            obj = CreateObject("BizClass.NET")
            ' Attribute rows are shown on the tab button under the Request Field and Request
            ' Fields texts.
            ds = obj.EAGet("Attribute", "AttributeID", "EAModule = 'Incident' and EAModuleID = " & Session("RecordLockIncidentID"), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                Attributes.ForeColor = DarkBlue
                Attributes.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Attributes.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Request Field")
                Else
                    Attributes.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Request Fields")
                End If
            End If
            ds.Dispose()
            obj = Nothing

            'Check for Impacted Areas
            obj = CreateObject("BizClass.NET")
            ds = obj.EAGet("ImpactedArea", "ImpactedAreaID", "EAModule = 'Incident' and EAModuleID = " & Session("RecordLockIncidentID"), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                ImpactedAreas.ForeColor = DarkBlue
                ImpactedAreas.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    ImpactedAreas.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Impacted Area")
                Else
                    ImpactedAreas.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Impacted Areas")
                End If
            End If
            ds.Dispose()
            obj = Nothing
            'Check for  Associations
            obj = CreateObject("BizClass.NET")
            ' Associations count in both directions: rows where this incident is the source, and
            ' rows where it is the associated record.
            ds = obj.EAGet("Association", "AssociationID", "(EAModule = 'Incident' and EAModuleID = " & Session("RecordLockIncidentID") & ") Or (AssociatedEAModule = 'Incident' and AssociatedEAModuleID = " & Session("RecordLockIncidentID") & ")", 999, "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                Associations.ForeColor = DarkBlue
                Associations.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Associations.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Association")
                Else
                    Associations.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Associations")
                End If
            End If
            ds.Dispose()
            obj = Nothing
        End If

        ' The stored grid page is applied before BindData, so DataBind renders that page; paging,
        ' deleting and clearing write this key.
        If Not IsNothing(Session("WorklogSelectionPageIndex")) Then
            DataGrid1.CurrentPageIndex = Session("WorklogSelectionPageIndex")
        End If

        If Not CurrentIncidentID Is Nothing Then
            BindData()
        End If

        ' A row index stored by the last grid click is reselected and drawn with a grey background
        ' and white text. With no highlight, Clear stays available and Delete is disabled.
        If Not IsNothing(Session("HighlightedWorklog")) Then
            DataGrid1.SelectedIndex = Session("HighlightedWorklog")
            DataGrid1.SelectedItem.BackColor = Gray
            DataGrid1.SelectedItem.ForeColor = White
        Else
            ClearWorklog.Enabled = True
            DeleteWorklog.Enabled = False
        End If

        ' RecordLockWorklogID is a separate key from RecordLockIncidentWorklogID. When it is set,
        ' the first load fills the editor from the highlighted row's session copies and offers
        ' deletion.
        If IsNothing(Session("RecordLockWorklogID")) = False And Page.IsPostBack = False Then
            WorklogID.Text = Session("RecordLockWorklogID")
            DeleteWorklog.Enabled = True
            DeleteWorklog.Text = Application(Session("Language") & " Delete Worklog")

            FreeTextBox1.Text = Session("HighlightedWorklogEntry")

            WorklogDate.Text = Session("HighlightedWorklogDate")
            WorklogDuration.Text = Session("HighlightedWorklogDuration")
        End If

        ' A locked incident disables entry, saving, deleting and the date and duration fields;
        ' only Clear stays enabled.
        If IsNothing(Session("IncidentLocked")) = False Then
            If Session("IncidentLocked") = "True" Then
                WorklogEntry.Enabled = False
                AddWorklog.Enabled = False
                DeleteWorklog.Enabled = False
                ClearWorklog.Enabled = True
                WorklogDate.Enabled = False
                WorklogDuration.Enabled = False
            End If
        End If

        ' The radio list follows the sign of RecordLockWorklogID: below zero picks the first
        ' option, anything else the second.
        If Not Page.IsPostBack AndAlso Not IsNothing(Session("RecordLockWorklogID")) Then
            If Session("RecordLockWorklogID") < 0 Then
                WorklogType.Items(0).Selected = True
                WorklogType.Items(1).Selected = False
            Else
                WorklogType.Items(0).Selected = False
                WorklogType.Items(1).Selected = True
            End If
        End If

        ' A second restore runs last, so draft values stored in session win over anything loaded
        ' from the database or the highlighted row above.
        If Not Page.IsPostBack Then
            RestoreDirtyData()

        End If

        Exit Sub
' Errors trapped here end the load silently, leaving the page partly filled.
ErrorHandler:

    End Sub

    ''' <summary>
    ''' Validates the form, then inserts a new worklog or updates the one in WorklogID. It sets the
    ''' visibility through the ID's sign, runs notification checks, resets the editor and rebinds
    ''' the grid.
    ''' </summary>
    Private Sub AddWorklog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddWorklog.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' Date and duration may be left empty; only non-empty text that does not parse is
        ' rejected. IsDate follows the culture set from the session LCID.
        If Not IsDate(WorklogDate.Text) And WorklogDate.Text <> "" Then
            Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Worklog Date is not a correct Date format. Please select using the Calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</" & "script>"
            Exit Sub
        End If

        If Not IsDate(WorklogDate.Text) And WorklogDate.Text <> "" And Not IsNothing(WorklogDate.Text) Then
            Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Worklog Date is not a correct Date format. Please select using the Calendar.") & " " & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</" & "script>"
            Exit Sub
        End If

        If Not IsNumeric(WorklogDuration.Text) And WorklogDuration.Text <> "" Then
            Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Duration is not the correct format. Please enter a Number.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</" & "script>"
            Exit Sub
        End If

        If Not IsNothing(WorklogDuration.Text) And WorklogDuration.Text <> "" Then
            If Not IsNumeric(WorklogDuration.Text) Then
                Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Worklog Duration must be Numeric. Please enter the number of hours you have worked on this entry, example 30 minutes = 0.5 hours.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</" & "script>"
                Exit Sub
            End If
        End If

        ' The comment is the only required field, and whitespace alone counts as empty.
        If Trim(FreeTextBox1.Text) = "" Then
            Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please enter the Worklog Comment.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</" & "script>"
            Exit Sub
        End If

        ' updateString holds "Column = value" fragments by slot: 0 incident, 1 comments, 2 hours,
        ' 3 date, 4 agent, 5 create date, 6 submitter, 7 last modifier, 8 last modified date.
        ' Unused slots stay Nothing.
        Dim updateString(255) As Object, NewWorklogID As Integer
        Dim WorklogDateTime As Date
        Dim dateString As String

        ' The insert or update runs only when RecordLockWorklogID holds no number. Otherwise the
        ' block is skipped and NewWorklogID stays 0 for the notification checks below.
        If Not IsNumeric(Session("RecordLockWorklogID")) Then
            ' Values are written as SQL literals, so apostrophes in the comment and login ID are
            ' doubled: it's becomes it''s.
            updateString(0) = "IncidentID = '" & Session("RecordLockIncidentID") & "'"

            updateString(1) = "Comments = '" & Replace(Replace(FreeTextBox1.Text, "'", "''") & "'", ";", ";")

            ' An empty duration stores 0 hours. Otherwise FormatHoursWorked normalises the number,
            ' so "1,5" is stored as 1.5.
            If Trim(WorklogDuration.Text) = "" Then
                updateString(2) = "HoursWorked = 0"
            Else
                updateString(2) = "HoursWorked = " & FormatHoursWorked(WorklogDuration.Text)
            End If

            ' An empty date means the entry is dated now; otherwise the text is converted with the
            ' session culture.
            If Trim(WorklogDate.Text) = "" Then
                WorklogDateTime = Now()
            Else
                WorklogDateTime = WorklogDate.Text
            End If
            ' Builds year-month-day hour:minute:second from the date without zero padding, so five
            ' past nine comes out as "9:5:0". The string goes into the SQL literal as is.
            dateString = Year(WorklogDateTime) & "-" & Month(WorklogDateTime) & "-" & Day(WorklogDateTime) & " " & Hour(WorklogDateTime) & ":" & Minute(WorklogDateTime) & ":" & Second(WorklogDateTime)

            updateString(3) = "WorkLogDate = '" & dateString & "'"

            updateString(4) = "Agent = '" & Replace(Session("LoginID"), "'", "''") & "'"

            ' New rows also get create date, submitter, last modifier and last modified date, all
            ' from one captured time. Updates only refresh the last-modified pair in slots 7 and
            ' 8.
            If WorklogID.Text = "" Then
                Dim dtNow As Date = Now
                If Not Trim(Date.Now).Length = 0 And IsDate(Date.Now) Then
                    Dim CreateDateString As String = ""
                    CreateDateString = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

                    updateString(5) = "CreateDate = '" & Trim(CreateDateString) & "'"
                End If

                Dim LastModifiedDateString As String = ""
                LastModifiedDateString = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

                updateString(6) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"

                updateString(7) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"

                updateString(8) = "LastModifiedDate = '" & Trim(LastModifiedDateString) & "'"
            Else
                Dim LastModifiedDateString As String = ""
                Dim dtNow As Date = Now
                LastModifiedDateString = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

                updateString(7) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"

                updateString(8) = "LastModifiedDate = '" & Trim(LastModifiedDateString) & "'"
            End If

            If WorklogID.Text = "" Then
                Dim EAObject = CreateObject("BizClass.NET")
                ' EASave inserts the fragments into IncidentWorkLog and returns the new WorkLogID.
                NewWorklogID = EAObject.EASave("IncidentWorkLog", "WorkLogID", updateString, Session("LoginType"), Session("LoginID"), Session.SessionID)
                EAObject = Nothing
                ' For the contacts-and-agents option, the new key is negated in place: a returned
                ' ID of 42 becomes -42. NewWorklogID follows, so notifications see the stored key.
                ' A return of zero or less skips this.
                If WorklogType.SelectedIndex = 0 And NewWorklogID > 0 Then
                    Dim obj As Object = CreateObject("BizClass.NET")
                    Dim dataset As Object
                    dataset = obj.EASQL("Update IncidentWorkLog Set WorkLogID = -" & NewWorklogID & " Where WorkLogID = " & NewWorklogID & " And IncidentID = " & Session("RecordLockIncidentID"), Session("LoginType"), Session("LoginID"), Session.SessionID)
                    obj = Nothing
                    NewWorklogID = 0 - NewWorklogID
                End If
            Else
                Dim ParsedWorklogID As Integer
                ' The update only goes ahead when WorklogID parses as an integer; the text is then
                ' concatenated into the criteria.
                If Not Integer.TryParse(WorklogID.Text, ParsedWorklogID) Then
                    Exit Sub
                End If
                Dim ModifyWorklogID As String = Session("LoginID")
                Dim EAObject = CreateObject("BizClass.NET")
                Dim updateCriteria As String = "WorkLogID = " & WorklogID.Text
                Dim UpdateSourceSystem As Object = WorklogID.Text
                ' EAUpdate gets the worklog ID text as its first argument and the criteria
                ' WorkLogID = ID. NewWorklogID is then read back from that first-argument
                ' variable, not from the return value.
                NewWorklogID = EAObject.EAUpdate(UpdateSourceSystem, "IncidentWorkLog", updateCriteria, ModifyWorklogID, updateString, Session("LoginType"), Session("LoginID"), Session.SessionID)
                EAObject = Nothing
                NewWorklogID = UpdateSourceSystem

                ' Adjusts the sign to match the radio choice. With the first option, a positive ID
                ' is negated (42 to -42). With the second, the minus is stripped, so -42 becomes
                ' 42 and a positive ID is rewritten unchanged. NewWorklogID then holds EASQL's
                ' return.
                If WorklogType.SelectedIndex = 0 Then
                    If WorklogID.Text > 0 Then
                        Dim obj As Object = CreateObject("BizClass.NET")
                        NewWorklogID = obj.EASQL("Update IncidentWorkLog Set WorkLogID = -" & WorklogID.Text & " Where WorkLogID = " & WorklogID.Text & " And IncidentID = " & Session("RecordLockIncidentID"), Session("LoginType"), Session("LoginID"), Session.SessionID)
                        obj = Nothing
                    End If
                Else
                    Dim obj As Object = CreateObject("BizClass.NET")
                    NewWorklogID = obj.EASQL("Update IncidentWorkLog Set WorkLogID = " & Replace(WorklogID.Text, "-", "") & " Where WorkLogID = " & WorklogID.Text & " And IncidentID = " & Session("RecordLockIncidentID"), Session("LoginType"), Session("LoginID"), Session.SessionID)
                    obj = Nothing
                End If

            End If

        End If

        'Submit notification if it meets the criteria

        Dim obj2 As Object = CreateObject("EasyAccess.biz")
        ' Notification criteria are checked twice for the same worklog: once for IncidentWorklog
        ' alone, and once for IncidentWorklog together with Incident. The results are not read.
        Dim NotificationResult As Object = obj2.CheckNotificationCriteria(NewWorklogID, Session("LoginID"), "IncidentWorklog", Session("LoginType"), Session("LoginID"), Session.SessionID)
        obj2 = Nothing

        obj2 = CreateObject("EasyAccess.biz")
        NotificationResult = obj2.CheckNotificationCriteria(NewWorklogID, Session("LoginID"), "IncidentWorklog, Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
        obj2 = Nothing

        ' The editor returns to a blank new-entry state: fields, audit fields, heading, button
        ' texts and the confirmation pair.
        FreeTextBox1.Text = ""
        WorklogDuration.Text = ""
        WorklogDate.Text = ""
        WorklogID.Text = ""

        Submitter.Text = ""
        LastModifiedBy.Text = ""
        LastModifiedDate.Text = ""
        CreateDate.Text = ""

        WorklogLabel.Text = Application(Session("Language") & " Worklog") & " " & Application(Session("Language") & " for Incident") & " " & Session("RecordLockIncidentID")
        AddWorklog.Text = Application(Session("Language") & " Save Worklog")
        DeleteWorklog.Enabled = False
        DeleteWorklog.Text = Application(Session("Language") & " Delete Worklog")
        Yes.Enabled = False
        No.Enabled = False

        ' Dropping the selection keys and the draft stops the next first load from refilling the
        ' editor with the entry just saved.
        Session.Remove("RecordLockIncidentWorklogID")
        Session.Remove("HighlightedWorklog")

        ClearDirtyData()

        If Not IsNothing(Session("RecordLockIncidentID")) Then
            Dim ObjectID As Object = Session("RecordLockIncidentID")
            BindData()
        End If

        Exit Sub
ErrorHandler:
        ' The error text becomes a VBScript string literal, so double quotes turn into apostrophes
        ' and CR and LF into spaces, keeping it on one valid line.
        Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", "'"), vbCr, " "), vbLf, " ") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</" & "script>"
    End Sub

    ''' <summary>
    ''' Abandoning the session discards every key this page relies on, including the draft, before
    ''' going to the login page.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Session.Abandon()
        Response.Redirect("Login.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Saves the draft before leaving, so returning here restores it, then goes to the console page
    ''' named in session.
    ''' </summary>
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        SaveDirtyData()

        Response.Redirect(Session("ConsolePage"))
        Exit Sub


ErrorHandler:


    End Sub


    ''' <summary>
    ''' Like the other tab buttons, keeps the draft in session and moves to the incident's
    ''' associations page.
    ''' </summary>
    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        SaveDirtyData()

        Response.Redirect("IncidentAssociations.aspx")
        Exit Sub

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Keeps the draft and opens the profile page.
    ''' </summary>
    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        SaveDirtyData()

        Response.Redirect("ChangeProfile.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Changing page clears the highlighted row and every draft and selection key, because a row
    ''' index from one page would point at a different row on another. The new index is stored so
    ''' Page_Load applies it on later requests.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged

        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("HighlightedWorklog")
        Session.Remove("RecordLockWorklogID")
        Session.Remove("HighlightedWorklogDate")
        Session.Remove("HighlightedWorklogDuration")
        Session.Remove("HighlightedWorklogEntry")
        Session.Remove("IncidentWorklogEntry")
        Session.Remove("IncidentWorklogDuration")
        Session.Remove("IncidentWorklogDate")

        Session.Remove("WorklogSelectionPageIndex")
        Session.Add("WorklogSelectionPageIndex", DataGrid1.CurrentPageIndex)

        BindData()
    End Sub

    ''' <summary>
    ''' Handles grid commands; only the ID button column's command name selects a row.
    ''' </summary>
    Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

        If e.CommandName = "WorklogDate_Click" Then
            ' The row's data key becomes the selected worklog ID. Cells are read by column
            ' position: 1 date, 3 duration, 4 comment.
            Dim ds As String = Me.DataGrid1.DataKeys(e.Item.ItemIndex)
            Session.Remove("HighlightedWorklog")
            Session.Add("HighlightedWorklog", e.Item.ItemIndex)
            Session.Remove("RecordLockIncidentWorklogID")
            Session.Add("RecordLockIncidentWorklogID", ds)
            Session.Remove("HighlightedWorklogDate")
            Session.Add("HighlightedWorklogDate", e.Item.Cells(1).Text)
            Session.Remove("HighlightedWorklogDuration")
            Session.Add("HighlightedWorklogDuration", e.Item.Cells(3).Text)
            Session.Remove("HighlightedWorklogEntry")
            ' BindData HTML-encoded the comment before binding, so the cell text is decoded back
            ' to the original before it goes to session.
            Session.Add("HighlightedWorklogEntry", Server.HtmlDecode(e.Item.Cells(4).Text))
            ' The same values also go into the draft keys, which the final restore in Page_Load
            ' reads, so the clicked row fills the editor.
            Session.Remove("IncidentWorklogEntry")
            Session.Add("IncidentWorklogEntry", Server.HtmlDecode(e.Item.Cells(4).Text))
            Session.Remove("IncidentWorklogDuration")
            Session.Add("IncidentWorklogDuration", e.Item.Cells(3).Text)
            Session.Remove("IncidentWorklogDate")
            Session.Add("IncidentWorklogDate", e.Item.Cells(1).Text)
            ' Redirecting to this page starts a fresh first load, where Page_Load reads the
            ' selected row from the database and highlights it.
            Response.Redirect("Worklog.aspx")
        End If

    End Sub

    ''' <summary>
    ''' Reloads every worklog of the open incident, newest date first, rebuilds the grid's columns
    ''' and binds. The grid pages the result itself.
    ''' </summary>
    Sub BindData()
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Dim ds As DataSet
        Dim KeyField As String
        Dim IncidentID, MaxRows, SortField, SortOrder, TotRows As Object
        Dim Rowstart, RowEnd As Integer

        IncidentID = Session("RecordLockIncidentID")

        If IncidentID Is Nothing Then
            Exit Sub
        End If
        KeyField = "IncidentID = " & IncidentID
        ' set search results
        MaxRows = Session("MaxRows")
        SortField = Session("gbl_SortByField")
        SortOrder = Session("gbl_SortByOrder")

        Dim obj As Object = CreateObject("BizClass.NET")
        ds = obj.EAGet("IncidentWorkLog", "*", KeyField, 999, "WorkLogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' TotRows is the full row count, shown as the total in the "Displaying x-y of n" label.
        TotRows = ds.Tables(0).Rows.Count
        'Setup the Data grid
        Dim datagridcolumn As BoundColumn
        Dim datagridtextcolumn As BoundColumn
        Dim datagridtextcolumn2 As BoundColumn
        Dim datagridbuttoncolumn As ButtonColumn

        ' Columns are added in code on every bind, so they are cleared first to avoid repeating
        ' them.
        DataGrid1.Columns.Clear()

        ' The ID column is a button column whose command name DataGrid1_Click tests for.
        datagridbuttoncolumn = New ButtonColumn
        datagridbuttoncolumn.HeaderText = "ID"
        datagridbuttoncolumn.DataTextField = "WorkLogID"
        datagridbuttoncolumn.CommandName = "WorklogDate_Click"
        datagridbuttoncolumn.ItemStyle.ForeColor = System.Drawing.Color.Blue
        datagridbuttoncolumn.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(50)
        DataGrid1.Columns.Add(datagridbuttoncolumn)

        datagridcolumn = New BoundColumn
        datagridcolumn.HeaderText = Application(Session("Language") & " Date")
        datagridcolumn.DataField = "WorkLogDate"
        datagridcolumn.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(140)
        DataGrid1.Columns.Add(datagridcolumn)

        datagridtextcolumn2 = New BoundColumn
        datagridtextcolumn2.HeaderText = Application(Session("Language") & " Agent")
        datagridtextcolumn2.DataField = "Agent"
        datagridtextcolumn2.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(60)
        DataGrid1.Columns.Add(datagridtextcolumn2)

        datagridtextcolumn = New BoundColumn
        datagridtextcolumn.HeaderText = Application(Session("Language") & " Duration")
        datagridtextcolumn.DataField = "HoursWorked"
        datagridtextcolumn.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(50)
        DataGrid1.Columns.Add(datagridtextcolumn)

        datagridtextcolumn = New BoundColumn
        datagridtextcolumn.HeaderText = Application(Session("Language") & " Worklog")
        datagridtextcolumn.DataField = "Comments"
        datagridtextcolumn.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(400)
        DataGrid1.Columns.Add(datagridtextcolumn)

        ' Comments and agent names are HTML-encoded in the table before binding, so their markup
        ' shows as text in the grid; DataGrid1_Click decodes the comment again.
        For Each CommentRow As DataRow In ds.Tables(0).Rows
            If Not IsDBNull(CommentRow("Comments")) Then CommentRow("Comments") = Server.HtmlEncode(CStr(CommentRow("Comments")))
            If Not IsDBNull(CommentRow("Agent")) Then CommentRow("Agent") = Server.HtmlEncode(CStr(CommentRow("Agent")))
        Next

        DataGrid1.DataSource = ds.Tables(0)
        DataGrid1.DataBind()

        ' An empty result hides the grid and the page label. The "No Search Results" text is
        ' suppressed when the session search criteria string starts with "1=2".
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application(Session("Language") & " No Search Results")
                NumFoundLabel.ForeColor = White
            End If
        Else
            PageLabel1.Text = Application(Session("Language") & " Viewing Page") & " " & CStr(DataGrid1.CurrentPageIndex + 1) & " " & Application(Session("Language") & " Of") & " " & CStr(DataGrid1.PageCount)
            PageLabel1.Visible = True
            PageLabel1.ForeColor = White
            DataGrid1.Visible = True
            ' The row range assumes ten rows per page: page index 2 showing 7 rows gives 21-27,
            ' followed by the total.
            Rowstart = DataGrid1.CurrentPageIndex * 10 + 1
            RowEnd = Rowstart + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application(Session("Language") & " Displaying") & " " & Rowstart & "-" & RowEnd & " " & Application(Session("Language") & " Of") & " " & TotRows
            NumFoundLabel.ForeColor = White
        End If

        ds.Dispose()
        obj = Nothing

        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Keeps the draft and opens the search page.
    ''' </summary>
    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        SaveDirtyData()

        Response.Redirect("Search.aspx")


        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' First step of deletion only: asks for confirmation by relabelling and disabling this button
    ''' and enabling Yes and No. Nothing is deleted here.
    ''' </summary>
    Private Sub DeleteWorklog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteWorklog.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        DeleteWorklog.Text = Application(Session("Language") & " Are you sure?")
        DeleteWorklog.Enabled = False
        Yes.Enabled = True
        No.Enabled = True

        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Second step of deletion: checks the delete permission on incidents, deletes the worklog in
    ''' WorklogID, and resets the editor, selection, page index and radio choice to a new
    ''' agents-only entry.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim ok As Boolean
        ' When the permission check fails or hits a trapped error, it yields False and a message
        ' is shown instead of deleting.
        ok = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Incident")
        If ok = False Then
            Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to Delete a Worklog.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</" & "script>"
            Exit Sub
        End If


        Dim SelectedWorklogID, NewWorklogID As Object
        Dim obj As Object

        Dim ParsedWorklogID As Integer
        ' A WorklogID that is not an integer, including an empty one, ends the handler with
        ' nothing deleted.
        If Not Integer.TryParse(WorklogID.Text, ParsedWorklogID) Then
            Exit Sub
        End If

        SelectedWorklogID = WorklogID.Text
        obj = CreateObject("BizClass.NET")
        ' EADelete removes the row matching WorkLogID = ID; its return value is not used further.
        NewWorklogID = obj.EADelete("IncidentWorkLog", "WorkLogID= " & SelectedWorklogID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        obj = Nothing

        Session.Remove("RecordLockIncidentWorklogID")

        DeleteWorklog.Enabled = False
        DeleteWorklog.Text = Application(Session("Language") & " Delete Worklog")

        Session.Remove("HighlightedWorklogEntry")
        FreeTextBox1.Text = ""
        Session.Remove("HighlightedWorklogDate")
        WorklogDate.Text = ""
        Session.Remove("HighlightedWorklogDuration")
        WorklogDuration.Text = ""
        Session.Remove("HighlightedWorklog")
        WorklogID.Text = ""

        CreateDate.Text = ""
        Submitter.Text = ""
        LastModifiedDate.Text = ""
        LastModifiedBy.Text = ""


        ' The grid goes back to its first page, and that choice is stored in session for later
        ' loads.
        Session.Remove("WorklogSelectionPageIndex")
        Session.Add("WorklogSelectionPageIndex", 0)
        DataGrid1.CurrentPageIndex = 0
        WorklogType.Items(0).Selected = False
        WorklogType.Items(1).Selected = True

        ClearDirtyData()

        AddWorklog.Text = Application(Session("Language") & " Save Worklog")
        DeleteWorklog.Text = Application(Session("Language") & " Delete Worklog")
        DeleteWorklog.Enabled = False
        Yes.Enabled = False
        No.Enabled = False

        WorklogLabel.Text = Application(Session("Language") & " Worklog") & " " & Application(Session("Language") & " for Incident") & " " & Session("RecordLockIncidentID")

        BindData()

        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Cancels the confirmation: restores the Delete button and disables Yes and No.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        DeleteWorklog.Text = Application(Session("Language") & " Delete Worklog")
        DeleteWorklog.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Discards the selection and the draft, resets the grid to page 0 and the radio to agents
    ''' only, then reloads the page so Page_Load starts from an empty editor.
    ''' </summary>
    Private Sub ClearWorklog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearWorklog.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Session.Remove("RecordLockIncidentWorklogID")

        DeleteWorklog.Enabled = False
        DeleteWorklog.Text = Application(Session("Language") & " Delete Worklog")

        Session.Remove("HighlightedWorklogEntry")
        FreeTextBox1.Text = ""
        Session.Remove("HighlightedWorklogDate")
        WorklogDate.Text = ""
        Session.Remove("HighlightedWorklogDuration")
        WorklogDuration.Text = ""
        Session.Remove("HighlightedWorklog")
        WorklogID.Text = ""

        Session.Remove("WorklogSelectionPageIndex")
        Session.Add("WorklogSelectionPageIndex", 0)

        Session.Remove("HighlightedWorklog")
        CreateDate.Text = ""
        Submitter.Text = ""
        LastModifiedDate.Text = ""
        LastModifiedBy.Text = ""

        AddWorklog.Text = Application(Session("Language") & " Save Worklog")

        WorklogLabel.Text = Application(Session("Language") & " Worklog") & " " & Application(Session("Language") & " for Incident") & " " & Session("RecordLockIncidentID")
        Yes.Enabled = False
        No.Enabled = False
        DeleteWorklog.Text = Application(Session("Language") & " Delete Worklog")

        WorklogType.Items(0).Selected = False
        WorklogType.Items(1).Selected = True

        ClearDirtyData()

        ' After the redirect, the page is rebuilt from the cleared session; the control changes
        ' above are not rendered.
        Response.Redirect("Worklog.aspx")

        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Validates like AddWorklog_Click and, when a comment is present, updates the worklog named by
    ''' RecordLockWorklogID. It carries no Handles clause.
    ''' </summary>
    Private Sub ModifyWorklog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If


        Dim dateString As String
        If Not IsDate(WorklogDate.Text) And WorklogDate.Text <> "" Then
            Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Worklog Date is not a correct Date format. Please select using the Calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</" & "script>"
            Exit Sub
        End If

        If Not IsDate(WorklogDate.Text) And WorklogDate.Text <> "" And Not IsNothing(WorklogDate.Text) Then
            Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Worklog Date is not a correct Date format. Please select using the Calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</" & "script>"
            Exit Sub
        End If

        If Not IsNumeric(WorklogDuration.Text) And WorklogDuration.Text <> "" Then
            Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Duration is not the correct format. Please enter a number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</" & "script>"
            Exit Sub
        End If

        If Not IsNothing(WorklogDuration.Text) And WorklogDuration.Text <> "" Then
            If Not IsNumeric(WorklogDuration.Text) Then
                Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Worklog Duration must be Numeric.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</" & "script>"
                Exit Sub
            End If
        End If

        Dim updateString(255), SelectedWorklogID As Object
        Dim WorklogDateTime As Date
        Dim NewWorklogID As Object
        ' With an empty comment nothing is written, but the editor, selection and draft are still
        ' cleared.
        If Trim(FreeTextBox1.Text) <> "" Then
            updateString(0) = "IncidentID = " & Session("RecordLockIncidentID")

            SelectedWorklogID = Session("RecordLockWorklogID")

            updateString(1) = "Comments = '" & Replace(FreeTextBox1.Text, "'", "''") & "'"
            updateString(1) = Replace(updateString(1), ";", ";")

            If WorklogDuration.Text = "" Then
                updateString(2) = "HoursWorked =  0"
            Else
                updateString(2) = "HoursWorked = " & FormatHoursWorked(WorklogDuration.Text)
            End If

            If WorklogDate.Text = "" Then
                WorklogDateTime = Now()
            Else
                WorklogDateTime = WorklogDate.Text
            End If
            dateString = Year(WorklogDateTime) & "-" & Month(WorklogDateTime) & "-" & Day(WorklogDateTime) & " " & Hour(WorklogDateTime) & ":" & Minute(WorklogDateTime) & ":" & Second(WorklogDateTime)

            updateString(3) = "WorkLogDate = '" & dateString & "'"

            updateString(4) = "Agent = '" & Replace(Session("LoginID"), "'", "''") & "'"

            Dim obj = CreateObject("BizClass.NET")
            ' The criteria and the first argument both come from RecordLockWorklogID; the
            ' visibility sign is not touched here.
            NewWorklogID = obj.EAUpdate(SelectedWorklogID, "IncidentWorkLog", "WorklogID = " & SelectedWorklogID, Session("LoginID"), updateString, Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If

        Session.Remove("RecordLockWorklogID")

        DeleteWorklog.Enabled = False
        ClearWorklog.Enabled = True
        DeleteWorklog.Text = Application(Session("Language") & " Delete Worklog")

        Session.Remove("HighlightedWorklogEntry")
        FreeTextBox1.Text = ""
        Session.Remove("HighlightedWorklogDate")
        WorklogDate.Text = ""
        Session.Remove("HighlightedWorklogDuration")
        WorklogDuration.Text = ""
        Session.Remove("HighlightedWorklog")
        WorklogID.Text = ""

        ClearDirtyData()

        ' Comparing a missing key with "" counts as equal, so a missing incident ID also skips the
        ' rebind.
        If Session("RecordLockIncidentID") <> "" And Not IsNothing(Session("RecordLockIncidentID")) Then
            Dim ObjectID As Object
            ObjectID = Session("RecordLockIncidentID")

            BindData()
        End If

        Exit Sub


ErrorHandler:
    End Sub

    ''' <summary>
    ''' Turns a duration into invariant text for SQL. Commas become dots, so "1,5" and "1.5" both
    ''' give "1.5". Text that still fails to parse falls back to CDbl in the session culture, which
    ''' raises an error if that fails too.
    ''' </summary>
    Private Function FormatHoursWorked(ByVal value As String) As String
        Dim hours As Double
        If Not Double.TryParse(Replace(Trim(value), ",", "."), System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, hours) Then
            hours = CDbl(value)
        End If
        ' The invariant culture keeps a dot as the decimal separator, whatever LCID the session
        ' set.
        Return hours.ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Flags a new incident in session and opens the incident page without saving the draft; it
    ''' carries no Handles clause.
    ''' </summary>
    Private Sub LinkButton3_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")

        Response.Redirect("Incident.aspx")

        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Asks the business object whether the agent holds a permission on a module. For LDAP logins,
    ''' the login type itself is checked instead of the user's ID.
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
        Dim obj = CreateObject("BizClass.NET")
        CheckPermissions = obj.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        obj = Nothing
        Exit Function
' Errors trapped here leave the function result at its default, False.
ErrorHandler:
    End Function

    ''' <summary>
    ''' Copies the editor fields into Incident-prefixed session keys so they survive a trip to
    ''' another page. RestoreDirtyData reads the same keys back, and ClearDirtyData removes them.
    ''' </summary>
    Public Sub SaveDirtyData()
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        If Not IsNothing(WorklogEntry.Text) Then
            Session.Remove("IncidentWorklogEntry")
            Session.Add("IncidentWorklogEntry", FreeTextBox1.Text)
        End If
        If Not IsNothing(WorklogDuration.Text) Then
            Session.Remove("IncidentWorklogDuration")
            Session.Add("IncidentWorklogDuration", WorklogDuration.Text)
        End If
        If Not IsNothing(WorklogDate.Text) Then
            Session.Remove("IncidentWorklogDate")
            Session.Add("IncidentWorklogDate", WorklogDate.Text)
        End If

        If Not IsNothing(Submitter.Text) Then
            Session.Remove("IncidentWorklogSubmitter")
            Session.Add("IncidentWorklogSubmitter", Submitter.Text)
        End If
        If Not IsNothing(CreateDate.Text) Then
            Session.Remove("IncidentWorklogCreateDate")
            Session.Add("IncidentWorklogCreateDate", CreateDate.Text)
        End If
        If Not IsNothing(LastModifiedBy.Text) Then
            Session.Remove("IncidentWorklogLastModifiedBy")
            Session.Add("IncidentWorklogLastModifiedBy", LastModifiedBy.Text)
        End If
        If Not IsNothing(LastModifiedDate.Text) Then
            Session.Remove("IncidentWorklogLastModifiedDate")
            Session.Add("IncidentWorklogLastModifiedDate", LastModifiedDate.Text)
        End If

        ' The worklog ID is kept too, so a save from the restored draft updates the same row.
        If Not IsNothing(WorklogID.Text) Then
            Session.Remove("IncidentWorklogWorklogID")
            Session.Add("IncidentWorklogWorklogID", WorklogID.Text)
        End If

        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Puts each saved draft value back into its field, key by key. A missing key leaves its field
    ''' as it is, so only values actually saved are overridden.
    ''' </summary>
    Public Sub RestoreDirtyData()

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If Not IsNothing(Session("IncidentWorklogEntry")) Then
            FreeTextBox1.Text = Session("IncidentWorklogEntry")
        End If


        If Not IsNothing(Session("IncidentWorklogDuration")) Then
            WorklogDuration.Text = Session("IncidentWorklogDuration")
        End If
        If Not IsNothing(Session("IncidentWorklogDate")) Then
            WorklogDate.Text = Session("IncidentWorklogDate")
        End If

        If Not IsNothing(Session("IncidentWorklogSubmitter")) Then
            Submitter.Text = Session("IncidentWorklogSubmitter")
        End If
        If Not IsNothing(Session("IncidentWorklogCreateDate")) Then
            CreateDate.Text = Session("IncidentWorklogCreateDate")
        End If
        If Not IsNothing(Session("IncidentWorklogLastModifiedDate")) Then
            LastModifiedDate.Text = Session("IncidentWorklogLastModifiedDate")
        End If
        If Not IsNothing(Session("IncidentWorklogLastModifiedBy")) Then
            LastModifiedBy.Text = Session("IncidentWorklogLastModifiedBy")
        End If

        If Not IsNothing(Session("IncidentWorklogWorklogID")) Then
            WorklogID.Text = Session("IncidentWorklogWorklogID")
        End If

        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Removes every draft key, so the next first load shows no restored values.
    ''' </summary>
    Public Sub ClearDirtyData()
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Session.Remove("IncidentWorklogEntry")
        Session.Remove("IncidentWorklogDuration")
        Session.Remove("IncidentWorklogDate")

        Session.Remove("IncidentWorklogSubmitter")
        Session.Remove("IncidentWorklogCreateDate")
        Session.Remove("IncidentWorklogLastModifiedDate")
        Session.Remove("IncidentWorklogLastModifiedBy")

        ' Session keys are matched without regard to case, so this removes the ID key
        ' SaveDirtyData writes with different casing.
        Session.Remove("IncidentWorklogWorkLogID")
        Exit Sub
ErrorHandler:
    End Sub
    ''' <summary>
    ''' Keeps the draft and opens the password page.
    ''' </summary>
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        SaveDirtyData()

        Response.Redirect("ChangePassword.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Keeps the draft and opens the problem page; it carries no Handles clause.
    ''' </summary>
    Private Sub ProblemButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        SaveDirtyData()

        Response.Redirect("Problem.aspx")

        Exit Sub

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Keeps the draft and opens the impacted-areas page.
    ''' </summary>
    Private Sub ImpactedAreas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImpactedAreas.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        SaveDirtyData()

        Response.Redirect("IncidentImpactedAreas.aspx")
        Exit Sub


ErrorHandler:

    End Sub

    ''' <summary>
    ''' Keeps the draft and opens the attachments page.
    ''' </summary>
    Private Sub AttachmentsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AttachmentsButton.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        SaveDirtyData()

        Response.Redirect("Attachments.aspx")
        Exit Sub

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Keeps the draft and opens the audit page.
    ''' </summary>
    Private Sub AuditButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AuditButton.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        SaveDirtyData()

        Response.Redirect("Audit.aspx")

        Exit Sub

ErrorHandler:

    End Sub

    ''' <summary>
    ''' Keeps the draft and opens the problem search page; it carries no Handles clause, and
    ''' MyPendingApprovals_Click below does the same.
    ''' </summary>
    Private Sub MyChangeRequests_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        SaveDirtyData()

        Response.Redirect("ProblemSearch.aspx")
        Exit Sub

ErrorHandler:

    End Sub

    Private Sub MyPendingApprovals_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        SaveDirtyData()

        Response.Redirect("ProblemSearch.aspx")
        Exit Sub

ErrorHandler:

    End Sub

    ''' <summary>
    ''' Discards the draft rather than saving it, flags a new incident and opens the incident page.
    ''' </summary>
    Private Sub NewChangeRequest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ClearDirtyData()

        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")

        Response.Redirect("Incident.aspx")

        Exit Sub

ErrorHandler:

    End Sub

    ''' <summary>
    ''' Discards the draft before opening the resolution page, so a later return here starts without
    ''' it.
    ''' </summary>
    Private Sub ResolutionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResolutionButton.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ClearDirtyData()

        Response.Redirect("IncidentResolution.aspx")

        Exit Sub

ErrorHandler:

    End Sub

    ''' <summary>
    ''' Keeps the draft and opens the incident console.
    ''' </summary>
    Private Sub IncidentConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentConsole.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        SaveDirtyData()

        Response.Redirect("IncidentConsole.aspx")
        Exit Sub

ErrorHandler:

    End Sub

    ''' <summary>
    ''' Sets the search flags for open incidents, sets Priority1Redirect to "False", and drops the
    ''' stored search grid page so results start on the first page.
    ''' </summary>
    Private Sub MyOpenIncidents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyOpenIncidents.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        SaveDirtyData()

        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "False")
        Session.Remove("SearchDatagridPage")
        Response.Redirect("Search.aspx")
        Exit Sub

ErrorHandler:
    End Sub

    Private Sub NewProblemRequest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Session.Remove("StartNewProblem")
        Session.Add("StartNewProblem", "True")

        Response.Redirect("Problem.aspx")

        Exit Sub

ErrorHandler:
    End Sub

    Private Sub Incident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Incident.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        SaveDirtyData()
        Response.Redirect("Incident.aspx")
        Exit Sub


ErrorHandler:

    End Sub

    ''' <summary>
    ''' Mirror of MyOpenIncidents_Click: Priority1Redirect becomes "True" and OpenIncidentRedirect
    ''' "False" before opening the search page.
    ''' </summary>
    Private Sub Priority1Incidents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Priority1Incidents.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        SaveDirtyData()


        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "False")

        Session.Remove("SearchDatagridPage")

        Response.Redirect("Search.aspx")
        Exit Sub

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Discards the draft, flags a new incident and opens the incident page.
    ''' </summary>
    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ClearDirtyData()

        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")

        Response.Redirect("Incident.aspx")
        Exit Sub


ErrorHandler:
    End Sub

    ''' <summary>
    ''' Replaces button, label and radio item texts with the Application strings for the session
    ''' language. Page_Load calls it only on first loads in a non-English session.
    ''' </summary>
    Public Sub Translate()

        SearchButton.Text = Application(Session("Language") & " Search")

        Incident.Text = Application(Session("Language") & " Incident")

        ImpactedAreas.Text = Application(Session("Language") & " Impacted Areas")

        Worklogs.Text = Application(Session("Language") & " Worklogs")
        ResolutionButton.Text = Application(Session("Language") & " Resolution")
        AttachmentsButton.Text = Application(Session("Language") & " Attachments")
        Associations.Text = Application(Session("Language") & " Associations")
        AuditButton.Text = Application(Session("Language") & " Audit")

        CommentLabel.Text = Application(Session("Language") & " Comment")
        WorkLogDateLabel.Text = Application(Session("Language") & " Date")
        DurationLabel1.Text = Application(Session("Language") & " Duration")

        MainConsole.Text = Application(Session("Language") & " Main Console")
        IncidentConsole.Text = Application(Session("Language") & " Incident Console")
        HelpLink.Text = Application(Session("Language") & " Help")
        Priority1Incidents.Text = Application(Session("Language") & " Priority 1 Incidents")
        StartNewIncident.Text = Application(Session("Language") & " Start New Incident")
        MyOpenIncidents.Text = Application(Session("Language") & " My Open Incidents")
        ChangeSettings.Text = Application(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application(Session("Language") & " Change My Password")
        Logout.Text = Application(Session("Language") & " Logout")

        AddWorklog.Text = Application(Session("Language") & " Save Worklog")
        DeleteWorklog.Text = Application(Session("Language") & " Delete Worklog")

        ClearWorklog.Text = Application(Session("Language") & " Clear Worklog")

        Yes.Text = Application(Session("Language") & " Yes")
        No.Text = Application(Session("Language") & " No")

        ' The radio item order matters: saving negates the ID for item 0 and keeps it positive for
        ' item 1.
        Label1.Text = Application(Session("Language") & " Make Worklog Available to...")
        WorklogType.Items(0).Text = Application(Session("Language") & " Contacts and Agents")
        WorklogType.Items(1).Text = Application(Session("Language") & " Agents Only")

        ' These tab labels are replaced by counts in Page_Load when related rows exist, because
        ' counting runs after translation.
        IncidentApprovals.Text = Application(Session("Language") & " Approvals")
        Attributes.Text = Application(Session("Language") & " Request Fields")

    End Sub

    ''' <summary>
    ''' English sessions only: sets hard-coded English tooltips for duration and date. Other
    ''' languages get no tooltips.
    ''' </summary>
    Public Sub LoadToolTip()
        If Session("Language") = "English" Then
            WorklogDuration.ToolTip = "Please enter the time spent performing the work described in the Worklog"
            WorklogDate.ToolTip = "Please enter the date the work was performed"

            WorklogLabel.Text = "Worklog for Incident " & Session("RecordLockIncidentID")
        End If
    End Sub

    ''' <summary>
    ''' Opens the request fields page directly, without saving the draft and without the error trap
    ''' the other handlers use.
    ''' </summary>
    Private Sub Attributes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attributes.Click
        Response.Redirect("IncidentAttributes.aspx")
    End Sub

    ''' <summary>
    ''' Opens the approvals page directly, without saving the draft.
    ''' </summary>
    Private Sub IncidentApprovals_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentApprovals.Click
        Response.Redirect("IncidentApprovals.aspx")
    End Sub

    ''' <summary>
    ''' Opens the help console directly, without saving the draft.
    ''' </summary>
    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
