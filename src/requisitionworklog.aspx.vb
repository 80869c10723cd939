Imports System.Web.UI.WebControls

''' <summary>
''' Code-behind for a page that lists, adds, edits and deletes worklog entries for the requisition
''' whose ID is held in session under RecordLockRequisitionID. State between requests lives mostly
''' in session: the selected worklog ID, the highlighted grid row, the grid page index and unsaved
''' form text. Navigation handlers save that text with SaveDirtyData, and Page_Load puts it back
''' with RestoreDirtyData. All reads and writes go through late-bound components made with
''' CreateObject, whose EAGet, EASave, EAUpdate and EADelete calls take a table name, a filter or
''' field list, and the caller's login type, login ID and session ID.
''' </summary>
Public Class RequisitionWorklog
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
    ''' Builds the page on every request in a fixed order. It sets the locale and headings, fills
    ''' the form from the selected worklog on first load and labels each related-record button with
    ''' its count. It then binds the grid and finally reapplies the row highlight, the lock state
    ''' and unsaved edits. Later steps overwrite earlier ones, so reordering them changes what the
    ''' user sees.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ds As DataSet
        Dim rowcount As Integer
        Dim tempobject As String
        Dim IncidentID As Object
        Dim IncidentRS As ADODB.Recordset
        Dim GetComponent As Object

        ' When the session's Tracing value is "False", any runtime error jumps to the handler at
        ' the end and the method quietly stops where it was. With any other value, errors are
        ' raised normally and shown. Every method in this class opens with the same pattern.
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' A nonzero LCID from session sets the session locale. The locale decides how dates and
        ' numbers are parsed and shown, including the IsDate, IsNumeric and CDate checks in the
        ' save handlers.
        If Not IsNothing(Session.Item("LCID")) Then
            If Session.Item("LCID") <> 0 Then
                Session.LCID = Session.Item("LCID")
            End If
        End If

        WorklogDuration.ToolTip = "Please enter the time spent performing the work described in the Worklog"
        WorklogDate.ToolTip = "Please enter the date the work was performed"

        ' Display strings come from Application items keyed by the session language, a space and
        ' an English phrase. For language "English" this reads the item "English Worklogs for
        ' Requisition" and then appends the requisition ID.
        WorklogLabel.Text = Application.Item(Session.Item("Language") & " Worklogs for Requisition") & " " & Session.Item("RecordLockRequisitionID")

        Session.Remove("WorklogTimeEntryRedirect")

        IncidentID = Session.Item("RecordLockRequisitionID")
        ' A requisition ID of -1 makes the page show a license-expired message and skip the rest
        ' of the load, including the grid.
        If IncidentID = -1 Then
            ' Messages reach the user as a client-side VBScript MsgBox block written into the
            ' ErrorMessage control, so the browser shows the box when the response renders. The
            ' box title comes from the session value MsgBoxTitle.
            ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox  " & Chr(34) & " " & Application.Item(Session.Item("Language") & " Your current server license has expired. Please contact BeldaLiaHelpDesk sales at 555-0100 or 555-0199, or visit our web site at http://www.BeldaLiaHelpDesk.example") & " " & Chr(34) & ", vbInformation, " & Chr(34) & Session.Item("MsgBoxTitle") & Chr(34) & "</script>"
            Exit Sub
        End If
        ' When a worklog is selected, the heading names both the worklog and its requisition.
        If Not IsNothing(Session.Item("RecordLockRequisitionWorkLogID")) Then
            WorklogLabel.Text = Application.Item(Session.Item("Language") & " WorkLog") & " " & Session.Item("RecordLockRequisitionWorkLogID") & " " & Application.Item(Session.Item("Language") & " for Requisition") & " " & Session.Item("RecordLockRequisitionID")
        End If

        ' Translation runs only on the first GET, because view state carries the translated
        ' captions across postbacks. English pages keep the captions from the markup.
        If Session.Item("Language") <> "English" And Not Page.IsPostBack Then
            Translate()
        End If
        ' On first load, unsaved form text kept by SaveDirtyData before the user left for another
        ' page is restored. The referring URL is also stored in session as LastPage.
        If Not Page.IsPostBack Then
            RestoreDirtyData()
            Session.Remove("LastPage")
            If Not Request.UrlReferrer Is Nothing Then Session.Add("LastPage", Request.UrlReferrer.ToString)

        End If

        tempobject = Session.Item("RecordLockRequisitionWorkLogID")

        ' On first load with a selected worklog, one row is fetched by its ID and each non-null
        ' column is copied into its control. Setting WorklogID.Text puts the form into update
        ' mode, because AddWorklog_Click updates whenever that text is not empty.
        If tempobject Is Nothing = False And Not Page.IsPostBack Then
            IncidentRS = New ADODB.Recordset
            WorklogLabel.Text = Application.Item(Session.Item("Language") & " WorkLog") & " " & tempobject & " " & Application.Item(Session.Item("Language") & " For Requisition") & " " & Session.Item("RecordLockRequisitionID")
            GetComponent = CreateObject("BeldaLia.biz")
            ' The arguments are the table, the column list, the where clause, a row limit of 1 and
            ' a sort order, followed by the caller's login type, login ID and session ID. Only the
            ' first row of the result is read.
            IncidentRS = GetComponent.EAGet("RequisitionWorkLog", "*", "RequisitionWorkLogID = " & tempobject, 1, "RequisitionWorkLogID Desc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            If IsDBNull(IncidentRS.Fields("Comments").Value) = False Then
                WorklogEntry.Text = IncidentRS.Fields("Comments").Value
            End If
            If IsDBNull(IncidentRS.Fields("HoursWorked").Value) = False Then
                WorklogDuration.Text = IncidentRS.Fields("HoursWorked").Value
            End If
            If IsDBNull(IncidentRS.Fields("WorkLogDate").Value) = False Then
                WorklogDate.Text = IncidentRS.Fields("WorkLogDate").Value
            End If
            If IsDBNull(IncidentRS.Fields("Submitter").Value) = False Then
                Submitter.Text = IncidentRS.Fields("Submitter").Value
            End If
            If IsDBNull(IncidentRS.Fields("LastModifiedDate").Value) = False Then
                LastModifiedDate.Text = IncidentRS.Fields("LastModifiedDate").Value
            End If
            If IsDBNull(IncidentRS.Fields("CreateDate").Value) = False Then
                CreateDate.Text = IncidentRS.Fields("CreateDate").Value
            End If
            If IsDBNull(IncidentRS.Fields("LastModifiedBy").Value) = False Then
                LastModifiedBy.Text = IncidentRS.Fields("LastModifiedBy").Value
            End If
            WorklogID.Text = tempobject
            ' Only the caption changes here; AddWorklog_Click handles both inserting and
            ' modifying.
            AddWorklog.Text = Application.Item(Session.Item("Language") & " Modify Worklog")
            DeleteWorklog.Enabled = True
        End If

        ' Restores the grid page stored by DataGrid1_Paged, so a fresh request such as the
        ' redirect from DataGrid1_Click reopens the same page instead of the first.
        If Not IsNothing(Session.Item("RequisitionWorklogPageIndex")) Then
            DataGrid1.CurrentPageIndex = Session.Item("RequisitionWorklogPageIndex")
        End If
        ds = New DataSet

        ' This component returns a DataSet rather than a recordset, and only its row count is
        ' used. Each of the five lookups below fetches up to 999 rows of one related table for
        ' this requisition. When rows exist, the matching navigation button turns dark blue and
        ' bold and shows the count; with no rows it keeps its translated or markup caption. These
        ' lookups run after Translate, so the count captions win.
        GetComponent = CreateObject("BizClass.NET")
        ds = GetComponent.EAGet("RequisitionWorkLog", "RequisitionID", "RequisitionID = " & Session.Item("RecordLockRequisitionID"), 999, "RequisitionID Desc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

        rowcount = ds.Tables(0).Rows.Count

        If ds.Tables(0).Rows.Count > 0 Then
            Worklogs.ForeColor = Drawing.Color.DarkBlue
            Worklogs.Font.Bold = True

            ' One row picks the singular phrase. For example, 3 rows give "3" followed by a space
            ' and the localized "Worklogs" text.
            If ds.Tables(0).Rows.Count = 1 Then
                Worklogs.Text = CStr(ds.Tables(0).Rows.Count) & " " & Application.Item(Session.Item("Language") & " Worklog")
            Else
                Worklogs.Text = CStr(ds.Tables(0).Rows.Count) & " " & Application.Item(Session.Item("Language") & " Worklogs")
            End If
        End If

        ' The DataSet is disposed and the component reference dropped before the next lookup
        ' reuses both variables.
        ds.Dispose()
        GetComponent = Nothing
        GetComponent = CreateObject("BizClass.NET")
        ' Attachments are linked by a module name and a module ID, so the filter pairs the literal
        ' 'Requisition' with this requisition's ID.
        ds = GetComponent.EAGet("Attachments", "EAModuleID", "EAModule = " & "'" & "Requisition" & "'" & " and " & "EAModuleID = " & Session.Item("RecordLockRequisitionID"), 999, "EAModuleID Desc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

        If ds.Tables(0).Rows.Count > 0 Then
            AttachmentsButton.ForeColor = Drawing.Color.DarkBlue
            AttachmentsButton.Font.Bold = True

            If ds.Tables(0).Rows.Count = 1 Then
                AttachmentsButton.Text = CStr(ds.Tables(0).Rows.Count) & " " & Application.Item(Session.Item("Language") & " Attachment")
            Else
                AttachmentsButton.Text = CStr(ds.Tables(0).Rows.Count) & " " & Application.Item(Session.Item("Language") & " Attachments")
            End If
        End If
        ds.Dispose()
        GetComponent = Nothing
        GetComponent = CreateObject("BizClass.NET")
        ' Approvals use the same module name and module ID pairing, and their count appears on
        ' ResolutionButton.
        ds = GetComponent.EAGet("Approval", "ApprovalID", "EAModule = " & "'" & "Requisition" & "'" & " and " & "EAModuleID = " & Session.Item("RecordLockRequisitionID"), 999, "ApprovalID Desc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        If ds.Tables(0).Rows.Count > 0 Then
            ResolutionButton.ForeColor = Drawing.Color.DarkBlue
            ResolutionButton.Font.Bold = True

            If ds.Tables(0).Rows.Count = 1 Then
                ResolutionButton.Text = CStr(ds.Tables(0).Rows.Count) & " " & Application.Item(Session.Item("Language") & " Approval")
            Else
                ResolutionButton.Text = CStr(ds.Tables(0).Rows.Count) & " " & Application.Item(Session.Item("Language") & " Approvals")
            End If
        End If
        ds.Dispose()
        GetComponent = Nothing
        GetComponent = CreateObject("BizClass.NET")
        ' Purchase orders are matched on RequisitionID rather than EAModuleID, and their count
        ' appears on the ImpactedAreas button.
        ds = GetComponent.EAGet("PurchaseOrder", "PurchaseOrderID", "EAModule = " & "'" & "Requisition" & "'" & " and " & "RequisitionID = " & Session.Item("RecordLockRequisitionID"), 999, "PurchaseOrderID Desc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        If ds.Tables(0).Rows.Count > 0 Then
            ImpactedAreas.ForeColor = Drawing.Color.DarkBlue
            ImpactedAreas.Font.Bold = True

            If ds.Tables(0).Rows.Count = 1 Then
                ImpactedAreas.Text = CStr(ds.Tables(0).Rows.Count) & " " & Application.Item(Session.Item("Language") & " P.O.")
            Else
                ImpactedAreas.Text = CStr(ds.Tables(0).Rows.Count) & " " & Application.Item(Session.Item("Language") & " P.O.'s")
            End If
        End If
        ds.Dispose()
        GetComponent = Nothing
        GetComponent = CreateObject("BizClass.NET")
        ' Associations can point either way, so the filter counts rows where this requisition is
        ' either the source record or the associated record.
        ds = GetComponent.EAGet("Association", "AssociationID", "(EAModule = " & "'" & "Requisition" & "'" & " and " & "EAModuleID = " & Session.Item("RecordLockRequisitionID") & ")" & " or " & "(AssociatedEAModule = " & "'" & "Requisition" & "'" & " and " & "AssociatedEAModuleID = " & Session.Item("RecordLockRequisitionID") & ")", 999, "AssociationID Desc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        If ds.Tables(0).Rows.Count > 0 Then
            Associations.ForeColor = Drawing.Color.DarkBlue
            Associations.Font.Bold = True

            If ds.Tables(0).Rows.Count = 1 Then
                Associations.Text = CStr(ds.Tables(0).Rows.Count) & " " & Application.Item(Session.Item("Language") & " Association")
            Else
                Associations.Text = CStr(ds.Tables(0).Rows.Count) & " " & Application.Item(Session.Item("Language") & " Associations")
            End If
        End If
        ds.Dispose()
        GetComponent = Nothing

        ' The grid is bound after the counts and before the highlight below, because row selection
        ' needs bound items.
        If Not IncidentID Is Nothing Then
            BindData()
        End If

        ' HighlightedWorklog holds the grid item index stored by DataGrid1_Click, and SelectedItem
        ' exists only once BindData has created the items. Without a highlight the form is in
        ' new-entry mode, so Clear is enabled and Delete is disabled.
        If Not IsNothing(Session.Item("HighlightedWorklog")) Then
            DataGrid1.SelectedIndex = Session.Item("HighlightedWorklog")
            DataGrid1.SelectedItem.BackColor = Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = Drawing.Color.White
        Else
            ClearWorklog.Enabled = True
            DeleteWorklog.Enabled = False
        End If

        ' When the session marks the requisition as locked, every editing control is disabled and
        ' only Clear stays usable. This runs late so it overrides the enabled states set above.
        If IsNothing(Session.Item("IncidentLocked")) = False Then
            If Session.Item("IncidentLocked") = "True" Then
                WorklogEntry.Enabled = False
                AddWorklog.Enabled = False
                DeleteWorklog.Enabled = False
                ClearWorklog.Enabled = True
                WorklogDate.Enabled = False
                WorklogDuration.Enabled = False
            End If
        End If
        ' Restoring a second time lets unsaved edits kept in session take precedence over the
        ' values just loaded from the database for the selected worklog.
        If Not Page.IsPostBack Then
            RestoreDirtyData()
        End If

        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Sets the caption of each fixed label and button from the Application phrase table. For
    ''' language "French", the Search button reads the item "French Search". An item that is not
    ''' present yields Nothing, which shows as an empty caption.
    ''' </summary>
    Private Sub Translate()
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        SearchButton.Text = Application.Item(Session.Item("Language") & " Search")
        Incident.Text = Application.Item(Session.Item("Language") & " Requisition")
        ImpactedAreas.Text = Application.Item(Session.Item("Language") & " Purchase Orders")
        Worklogs.Text = Application.Item(Session.Item("Language") & " Worklogs")
        ResolutionButton.Text = Application.Item(Session.Item("Language") & " Approvals")
        AttachmentsButton.Text = Application.Item(Session.Item("Language") & " Attachments")
        Associations.Text = Application.Item(Session.Item("Language") & " Associations")
        WorkLogDateLabel.Text = Application.Item(Session.Item("Language") & " Date")
        DurationLabel1.Text = Application.Item(Session.Item("Language") & " Duration")
        CommentLabel.Text = Application.Item(Session.Item("Language") & " Comments")
        MainConsole.Text = Application.Item(Session.Item("Language") & " Main Console")
        IncidentConsole.Text = Application.Item(Session.Item("Language") & " Requisition Console")
        MyOpenIncidents.Text = Application.Item(Session.Item("Language") & " My Requisitions")
        Priority1Incidents.Text = Application.Item(Session.Item("Language") & " My Pending Requisitions")
        ChangeSettings.Text = Application.Item(Session.Item("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session.Item("Language") & " Change My Password")
        StartNewIncident.Text = Application.Item(Session.Item("Language") & " Start New Requisition")

        AddWorklog.Text = Application.Item(Session.Item("Language") & " Save Worklog")
        ClearWorklog.Text = Application.Item(Session.Item("Language") & " Clear")
        DeleteWorklog.Text = Application.Item(Session.Item("Language") & " Delete Worklog")
        Yes.Text = Application.Item(Session.Item("Language") & " Yes")
        No.Text = Application.Item(Session.Item("Language") & " No")
        Logout.Text = Application.Item(Session.Item("Language") & " Logout")

        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Saves the form as a new worklog or, when WorklogID.Text holds an ID, updates that worklog.
    ''' It then runs the notification check, clears the form and rebinds the grid. A failed
    ''' validation shows a message and returns before anything is written.
    ''' </summary>
    Private Sub AddWorklog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddWorklog.Click
        Dim ReturnValue As Object
        Dim WorklogIDTemp As Object
        Dim LoginID As String
        Dim WorklogDateValue As DateTime
        Dim TempObject As Object
        Dim NotifyComponent As Object
        Dim EmailComponent As Object
        Dim NotifyReturnCode As Object
        Dim FieldString As String
        Dim CurrentDate As String
        Dim FieldStringArray() As Object
        Dim WorklogDateString As String

        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' An empty date is allowed and replaced below by the current time. Only non-empty text
        ' that the session locale cannot read as a date is rejected.
        If IsDate(WorklogDate.Text) = False And WorklogDate.Text <> "" Then
            ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox  " & Chr(34) & " " & Application.Item(Session.Item("Language") & " The Worklog Date is not the correct format.") & " " & Chr(34) & ", vbInformation, " & Chr(34) & Session.Item("MsgBoxTitle") & Chr(34) & "</script>"
            Exit Sub
        End If
        If IsDate(WorklogDate.Text) = False And WorklogDate.Text <> "" And IsNothing(WorklogDate.Text) = False Then
            ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox  " & Chr(34) & " " & Application.Item(Session.Item("Language") & " The Worklog Date is not a proper Date format. Please specify MM/DD/YY HH:MM:SS format.") & " " & Chr(34) & ", vbInformation, " & Chr(34) & Session.Item("MsgBoxTitle") & Chr(34) & "</script>"
            Exit Sub
        End If
        ' Duration may be empty, in which case it is stored as NULL below. Any other text must
        ' pass IsNumeric under the session locale; for example, "0.5" passes where the decimal
        ' separator is a point.
        If IsNumeric(WorklogDuration.Text) = False And WorklogDuration.Text <> "" Then
            ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox  " & Chr(34) & " " & Application.Item(Session.Item("Language") & " The Duration is not the correct format. Please enter a number.") & " " & Chr(34) & ", vbInformation, " & Chr(34) & Session.Item("MsgBoxTitle") & Chr(34) & "</script>"
            Exit Sub
        End If
        If IsNothing(WorklogDuration.Text) = True Then
            ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox  " & Chr(34) & " " & Application.Item(Session.Item("Language") & " The Worklog Duration is required. Please enter the number of hours you have worked on this entry, example 30 Minutes = 0.5 hours.") & " " & Chr(34) & ", vbInformation, " & Chr(34) & Session.Item("MsgBoxTitle") & Chr(34) & "</script>"
            Exit Sub
        End If
        If IsNothing(WorklogDuration.Text) = False And WorklogDuration.Text <> "" Then
            If IsNumeric(WorklogDuration.Text) = False Then
                ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox  " & Chr(34) & " " & Application.Item(Session.Item("Language") & " The Worklog Duration must be Numeric.  Please enter the number of hours you have worked on this entry, example 30 Minutes = 0.5 hours") & " " & Chr(34) & ", vbInformation, " & Chr(34) & Session.Item("MsgBoxTitle") & Chr(34) & "</script>"
                Exit Sub
            End If
        End If
        ' Comments made only of whitespace are rejected, so once this check passes the block below
        ' always runs.
        If Trim(WorklogEntry.Text) = "" Then
            ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox  " & Chr(34) & " " & Application.Item(Session.Item("Language") & " Please enter the Worklog Comment.") & " " & Chr(34) & ", vbInformation, " & Chr(34) & Session.Item("MsgBoxTitle") & Chr(34) & "</script>"
            Exit Sub
        End If
        If WorklogEntry.Text <> "" Then

            ' Fields go to the component as an array of "Column = value" strings with 256 slots,
            ' of which only slots 0 to 8 are filled here. On update, slots 5 and 6 stay empty,
            ' which leaves CreateDate and Submitter out of the list.
            ReDim FieldStringArray(255)

            FieldStringArray(0) = "RequisitionID = '" & Session.Item("RecordLockRequisitionID") & "'"
            ' Apostrophes in the comment are doubled so the text stays inside its quoted literal;
            ' for example, it's becomes it''s.
            FieldStringArray(1) = "Comments = '" & Replace(Replace(WorklogEntry.Text, "'", "''") & "'", ";", ";")
            If WorklogDuration.Text = "" Then
                FieldStringArray(2) = "HoursWorked = NULL"
            Else
                FieldStringArray(2) = "HoursWorked = '" & WorklogDuration.Text & "'"
            End If
            ' With no date typed, the work date is the time from GetServerTime when the session's
            ' ServerTime is "Enabled", and this web server's clock otherwise.
            If WorklogDate.Text = "" Then
                If Session.Item("ServerTime") = "Enabled" Then
                    WorklogDateValue = GetServerTime()

                Else
                    WorklogDateValue = Now()
                End If
            Else
                ' CDate reads the typed text under the session locale, so the same text can give
                ' different dates for different LCID values.
                WorklogDateValue = CDate(WorklogDate.Text)
            End If

            ' The date is written as year-month-day hour:minute with no zero padding and no
            ' seconds, so nine minutes past nine appears as 9:9. CreateDate and LastModifiedDate
            ' below do include seconds.
            WorklogDateString = Year(WorklogDateValue) & "-" & Month(WorklogDateValue) & "-" & Day(WorklogDateValue) & " " & Hour(WorklogDateValue) & ":" & Minute(WorklogDateValue)
            FieldStringArray(3) = "WorkLogDate = '" & WorklogDateString & "'"

            FieldStringArray(4) = "Agent = '" & Replace(Session.Item("LoginID"), "'", "''") & "'"
            ' A new worklog records the web server's current time as both CreateDate and
            ' LastModifiedDate, and the login ID as both Submitter and LastModifiedBy. An existing
            ' worklog only refreshes the LastModified pair.
            If WorklogID.Text = "" Then
                Dim dtNow As Date = Date.Now
                If Trim(Date.Now).Length <> 0 And IsDate(Date.Now) = True Then
                    CurrentDate = ""
                    CurrentDate = CStr(Year(dtNow)) & "-" & CStr(Month(dtNow)) & "-" & CStr(Day(dtNow)) & " " & CStr(Hour(dtNow)) & ":" & CStr(Minute(dtNow)) & ":" & CStr(Second(dtNow))
                    FieldStringArray(5) = "CreateDate = '" & Trim(CurrentDate) & "'"
                End If

                CurrentDate = ""
                CurrentDate = CStr(Year(dtNow)) & "-" & CStr(Month(dtNow)) & "-" & CStr(Day(dtNow)) & " " & CStr(Hour(dtNow)) & ":" & CStr(Minute(dtNow)) & ":" & CStr(Second(dtNow))
                FieldStringArray(6) = "Submitter = '" & Replace(Session.Item("LoginID"), "'", "''") & "'"
                FieldStringArray(7) = "LastModifiedBy = '" & Replace(Session.Item("LoginID"), "'", "''") & "'"
                FieldStringArray(8) = "LastModifiedDate = '" & Trim(CurrentDate) & "'"
            Else
                CurrentDate = ""
                Dim dtNow As Date = Date.Now
                CurrentDate = CStr(Year(dtNow)) & "-" & CStr(Month(dtNow)) & "-" & CStr(Day(dtNow)) & " " & CStr(Hour(dtNow)) & ":" & CStr(Minute(dtNow)) & ":" & CStr(Second(dtNow))

                FieldStringArray(7) = "LastModifiedBy = '" & Replace(Session.Item("LoginID"), "'", "''") & "'"
                FieldStringArray(8) = "LastModifiedDate = '" & Trim(CurrentDate) & "'"
            End If
            ' EASave inserts the row, and its return value is passed to the notification check as
            ' the saved worklog.
            If WorklogID.Text = "" Then
                EmailComponent = CreateObject("BeldaLia.biz")
                ReturnValue = EmailComponent.EASave("RequisitionWorkLog", "RequisitionWorkLogID", FieldStringArray, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                EmailComponent = Nothing
            Else
                LoginID = Session.Item("LoginID")
                ' The update targets the row whose RequisitionWorkLogID equals Val of the ID text,
                ' so "12" and "12 " both select 12.
                FieldString = "RequisitionWorkLogID = " & Val(WorklogID.Text)
                WorklogIDTemp = WorklogID.Text
                EmailComponent = CreateObject("BeldaLia.biz")
                ReturnValue = EmailComponent.EAUpdate(WorklogIDTemp, "RequisitionWorkLog", FieldString, LoginID, FieldStringArray, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                EmailComponent = Nothing
                ' ReturnValue is replaced with the ID text so the notification check receives a
                ' worklog ID on the update path too.
                ReturnValue = WorklogIDTemp
            End If
        End If
        ' Notification criteria are checked for the saved worklog under the "Requisition" module
        ' after each insert or update.
        NotifyComponent = CreateObject("BeldaLia.biz")
        NotifyReturnCode = NotifyComponent.CheckNotificationCriteria(ReturnValue, Session.Item("LoginID"), "Requisition", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        NotifyComponent = Nothing

        ' Emptying every form field, including WorklogID, returns the form to new-entry mode, so
        ' the next click inserts rather than updates.
        WorklogEntry.Text = ""
        WorklogDuration.Text = ""
        WorklogDate.Text = ""
        WorklogID.Text = ""
        Submitter.Text = ""
        LastModifiedBy.Text = ""
        LastModifiedDate.Text = ""
        CreateDate.Text = ""

        WorklogLabel.Text = Application.Item(Session.Item("Language") & " Worklogs for Requisition") & " " & Session.Item("RecordLockRequisitionID")
        AddWorklog.Text = Application.Item(Session.Item("Language") & " Save Worklog")

        ' The session copy of the form is dropped as well; otherwise RestoreDirtyData would bring
        ' the saved text back on the next first load.
        ClearDirtyData()
        If Session.Item("RecordLockRequisitionID") <> "" And Not Session.Item("RecordLockRequisitionID") Then
            TempObject = Session.Item("RecordLockRequisitionID")
            BindData()
        End If
        Exit Sub
ErrorHandler:
        ' The error text sits inside a quoted VBScript string. Double quotes therefore become
        ' apostrophes, and carriage returns and line feeds become spaces so the literal stays on
        ' one line.
        ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox  " & Chr(34) & " " & Replace(Replace(Replace(Err.Description, Chr(34), "'"), vbCr, " "), vbLf, " ") & " " & Chr(34) & ", vbInformation, " & Chr(34) & Session.Item("MsgBoxTitle") & Chr(34) & "</script>"
        Exit Sub
    End Sub

    ''' <summary>
    ''' Abandoning the session drops every session value this page relies on before the user is sent
    ''' to the login page.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Session.Abandon()
        Response.Redirect("Login.aspx")
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Asks the component for its clock. When tracing is off and the call fails, the web server's
    ''' Now is returned instead, so callers still get a usable time.
    ''' </summary>
    Function GetServerTime() As DateTime
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim EmailComponent As Object

        EmailComponent = CreateObject("BeldaLia.biz")
        GetServerTime = EmailComponent.GetServerTime()
        EmailComponent = Nothing

        Exit Function
ErrorHandler:
        Return Now
    End Function

    ''' <summary>
    ''' Copies unsaved form text to session before leaving. The destination is the console page path
    ''' held in session.
    ''' </summary>
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect(Session.Item("ConsolePage"))
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Keeps unsaved form text in session, then opens the associations page.
    ''' </summary>
    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("RequisitionAssociations.aspx")
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Keeps unsaved form text in session, then opens the profile page.
    ''' </summary>
    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Page_Load has already bound the grid with the old index when this event runs, so the new
    ''' index is set and the grid is rebound here. Changing page drops the highlighted row, the
    ''' selected worklog and the saved form text, because the stored item index would point at a
    ''' different worklog on the new page. The new index is stored in session so later requests
    ''' reopen this page.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("HighlightedWorklog")
        Session.Remove("RecordLockRequisitionWorklogID")
        Session.Remove("HighlightedWorklogDate")
        Session.Remove("HighlightedWorklogDuration")
        Session.Remove("HighlightedWorklogEntry")
        Session.Remove("RequisitionWorklogEntry")
        Session.Remove("RequisitionWorklogDuration")
        Session.Remove("RequisitionWorklogDate")
        Session.Remove("RequisitionWorklogPageIndex")
        Session.Add("RequisitionWorklogPageIndex", DataGrid1.CurrentPageIndex)

        BindData()
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Acts only on the command named by the ID button column built in BindData; any other command
    ''' does nothing.
    ''' </summary>
    Sub DataGrid1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If


        If e.CommandName = "WorklogDate_Click" Then
            ' Reads the row's data key by item index and stores it along with the index itself.
            ' Redirecting to this page starts a fresh GET, so Page_Load's first-load branch fills
            ' the form from that worklog and highlights the row.
            Dim sess_productId As String = CStr(DataGrid1.DataKeys(e.Item.ItemIndex))
            Session.Remove("HighlightedWorklog")
            Session.Add("HighlightedWorklog", e.Item.ItemIndex)
            Session.Remove("RecordLockRequisitionWorklogID")
            Session.Add("RecordLockRequisitionWorklogID", sess_productId)
            Response.Redirect("RequisitionWorklog.aspx")
        End If

        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Rebuilds and binds the worklog grid for the current requisition, newest work date first, and
    ''' updates the paging and count labels. The columns are cleared and recreated on every call, so
    ''' the grid layout comes entirely from this method.
    ''' </summary>
    Sub BindData()
        Dim ds As System.Data.DataSet
        Dim tempobject As Object
        Dim storedprocstring As String
        Dim tempstring As Object
        Dim myDA As System.Data.OleDb.OleDbDataAdapter
        Dim RowCount As Object
        Dim FirstDisplayRow As Integer
        Dim LastDisplayRow As Integer
        Dim maxrows As Object
        Dim temporderby As Object
        Dim GetComponent As Object

        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim ADODBRecordset As ADODB.Recordset
        ADODBRecordset = New ADODB.Recordset

        tempobject = Session.Item("RecordLockRequisitionID")
        ' With no requisition in session there is nothing to list, and the grid keeps whatever it
        ' already showed.
        If tempobject Is Nothing = True Then
            Exit Sub
        End If

        storedprocstring = "RequisitionID = " & tempobject

        maxrows = Session.Item("MaxRows")

        temporderby = Session.Item("gbl_SortByField")
        tempstring = Session.Item("gbl_SortByOrder")

        GetComponent = CreateObject("BeldaLia.biz")
        ' Up to 999 worklogs are requested, so the grid pages through at most that many.
        ADODBRecordset = GetComponent.EAGet("RequisitionWorkLog", "*", storedprocstring, 999, "WorkLogDate Desc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        RowCount = ADODBRecordset.RecordCount
        myDA = New System.Data.OleDb.OleDbDataAdapter
        ds = New System.Data.DataSet

        ' OleDbDataAdapter.Fill has an overload that copies an ADO Recordset into a DataTable,
        ' named "Results" here, which the DataGrid can then bind to.
        myDA.Fill(ds, ADODBRecordset, "Results")

        ' Comments are HTML-encoded in the table before binding, so markup typed into a comment
        ' shows as text in the grid. The stored value is unchanged.
        For Each CommentRow As System.Data.DataRow In ds.Tables(0).Rows
            If Not IsDBNull(CommentRow("Comments")) Then
                CommentRow("Comments") = Server.HtmlEncode(CStr(CommentRow("Comments")))
            End If
        Next

        ' The first column is a button showing the worklog ID. Its CommandName must match the
        ' string DataGrid1_Click checks, or clicking a row will not select the worklog.
        DataGrid1.Columns.Clear()
        Dim buttonColumn As New ButtonColumn
        buttonColumn.HeaderText = Application.Item(Session.Item("Language") & " ID")
        buttonColumn.DataTextField = "RequisitionWorkLogID"
        buttonColumn.CommandName = "WorklogDate_Click"
        buttonColumn.ItemStyle.ForeColor = Drawing.Color.Blue
        DataGrid1.Columns.Add(buttonColumn)

        Dim vColumn3 As New BoundColumn
        vColumn3.HeaderText = Application.Item(Session.Item("Language") & " Date")
        vColumn3.DataField = "WorkLogDate"
        DataGrid1.Columns.Add(vColumn3)

        Dim vColumn5 As New BoundColumn
        vColumn5.HeaderText = Application.Item(Session.Item("Language") & " Agent")
        vColumn5.DataField = "Agent"
        DataGrid1.Columns.Add(vColumn5)

        Dim vColumn2 As New BoundColumn
        vColumn2.HeaderText = Application.Item(Session.Item("Language") & " Duration")
        vColumn2.DataField = "HoursWorked"
        DataGrid1.Columns.Add(vColumn2)

        Dim vColumn4 As New BoundColumn
        vColumn4.HeaderText = Application.Item(Session.Item("Language") & " Comments")
        vColumn4.DataField = "Comments"
        DataGrid1.Columns.Add(vColumn4)

        ' If the saved page index points past the last row, paging restarts at the first page.
        ' With a page size of 10 and 25 rows, index 3 gives 30, which is at least 25, so the index
        ' becomes 0. This also covers lists that shrink after a delete.
        If DataGrid1.CurrentPageIndex * DataGrid1.PageSize >= ds.Tables(0).Rows.Count Then DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataSource = ds.Tables(0)
        DataGrid1.DataBind()

        ' With no rows, the grid and page label are hidden. The count label stays blank when the
        ' session search criteria begin with "1=2"; otherwise it says the requisition has no
        ' worklogs.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = 0
            DataGrid1.Visible = 0

            If Left(Session.Item("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application.Item(Session.Item("Language") & " No worklogs for Requisition") & " " & Session.Item("RecordLockRequisitionID")
                NumFoundLabel.ForeColor = Drawing.Color.White
            End If

        Else
            ' Page numbers are shown one-based.
            PageLabel1.Text = Application.Item(Session.Item("Language") & " Viewing Page") & " " & (DataGrid1.CurrentPageIndex + 1) & " " & Application.Item(Session.Item("Language") & " of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = Drawing.Color.White
            DataGrid1.Visible = True

            ' The row range assumes ten rows per page. Page index 2 gives 30 - 9 = 21, and with 5
            ' items on that page the last row shown is 25.
            FirstDisplayRow = ((DataGrid1.CurrentPageIndex + 1) * 10) - 9
            LastDisplayRow = FirstDisplayRow + DataGrid1.Items.Count - 1
            ' The total comes from the recordset's RecordCount, not from the grid's items.
            NumFoundLabel.Text = Application.Item(Session.Item("Language") & " Displaying") & " " & FirstDisplayRow & "- " & LastDisplayRow & " " & Application.Item(Session.Item("Language") & " of") & " " & RowCount & " " & Application.Item(Session.Item("Language") & " Worklogs Found")
            NumFoundLabel.ForeColor = Drawing.Color.White
        End If
        myDA.Dispose()
        GetComponent = Nothing
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Keeps unsaved form text in session, then opens the requisition search page.
    ''' </summary>
    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("RequisitionSearch.aspx")
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Deleting takes two clicks. This first click only swaps the caption to the confirmation text,
    ''' disables itself and enables Yes and No. Yes_Click performs the delete and No_Click cancels.
    ''' </summary>
    Private Sub DeleteWorklog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteWorklog.Click
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        DeleteWorklog.Text = Application.Item(Session.Item("Language") & " Are you sure?")
        DeleteWorklog.Enabled = False
        Yes.Enabled = True
        No.Enabled = True
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Deletes the worklog whose ID is in WorklogID.Text after a permission check. It then resets
    ''' the form, selection and paging to a new-entry state and rebinds the grid.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        Dim TempRS As Object
        Dim TempComponent As Object
        Dim WorklogIDString As Object

        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim ADODBRecordSet As ADODB.Recordset = New ADODB.Recordset

        ' CheckPermissions returns False when an error is handled inside it, so a failed check
        ' blocks the delete just as a refused one does.
        If CheckPermissions(Replace(Session.Item("LoginID"), "'", "''"), "Delete", "Requisition") = False Then
            ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox  " & Chr(34) & " " & Application.Item(Session.Item("Language") & " You do not have permission to Delete a Worklog.") & " " & Chr(34) & ", vbInformation, " & Chr(34) & Session.Item("MsgBoxTitle") & Chr(34) & "</script>"
            Exit Sub
        End If

        ' Val turns the ID text into a number for the where clause; empty text gives 0.
        WorklogIDString = Val(WorklogID.Text)
        TempComponent = CreateObject("BeldaLia.biz")

        TempRS = TempComponent.EADelete("RequisitionWorkLog", "RequisitionWorkLogID= " & WorklogIDString, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        TempComponent = Nothing

        ' Selection, highlight and saved form text are cleared because the deleted row no longer
        ' exists. The page index goes back to 0 in both the grid and session.
        Session.Remove("RecordLockRequisitionWorklogID")
        DeleteWorklog.Enabled = False
        DeleteWorklog.Text = Application.Item(Session.Item("Language") & " Delete Worklog")

        Session.Remove("HighlightedWorklogEntry")
        WorklogEntry.Text = ""
        Session.Remove("HighlightedWorklogDate")
        WorklogDate.Text = ""
        Session.Remove("HighlightedWorklogDuration")
        WorklogDuration.Text = ""
        Session.Remove("HighlightedWorklog")
        Session.Remove("RequisitionWorklogPageIndex")
        Session.Add("RequisitionWorklogPageIndex", 0)
        DataGrid1.CurrentPageIndex = 0

        WorklogID.Text = ""
        CreateDate.Text = ""
        Submitter.Text = ""
        LastModifiedDate.Text = ""
        LastModifiedBy.Text = ""
        ClearDirtyData()
        AddWorklog.Text = Application.Item(Session.Item("Language") & " Save Worklog")
        DeleteWorklog.Text = Application.Item(Session.Item("Language") & " Delete Worklog")
        DeleteWorklog.Enabled = False
        Yes.Enabled = False
        No.Enabled = False

        WorklogLabel.Text = Application.Item(Session.Item("Language") & " Worklogs for Requisition") & " " & Session.Item("RecordLockRequisitionID")
        BindData()
        Exit Sub
ErrorHandler:
        ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox  " & Chr(34) & " " & Replace(Replace(Replace(Err.Description, Chr(34), "'"), vbCr, " "), vbLf, " ") & " " & Chr(34) & ", vbInformation, " & Chr(34) & Session.Item("MsgBoxTitle") & Chr(34) & "</script>"
        Exit Sub
    End Sub

    ''' <summary>
    ''' Cancels the confirmation: restores the Delete caption, re-enables that button and disables
    ''' Yes and No again.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        DeleteWorklog.Text = Application.Item(Session.Item("Language") & " Delete Worklog")
        DeleteWorklog.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Returns the form to new-entry mode without touching the database. It clears the selection,
    ''' highlight, form fields and saved text, resets paging to the first page and rebinds the grid.
    ''' </summary>
    Private Sub ClearWorklog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearWorklog.Click
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Session.Remove("RecordLockRequisitionWorklogID")
        DeleteWorklog.Enabled = False
        DeleteWorklog.Text = Application.Item(Session.Item("Language") & " Delete Worklog")
        Session.Remove("HighlightedWorklogEntry")
        WorklogEntry.Text = ""
        Session.Remove("HighlightedWorklogDate")
        WorklogDate.Text = ""
        Session.Remove("HighlightedWorklogDuration")
        WorklogDuration.Text = ""
        Session.Remove("HighlightedWorklog")

        WorklogID.Text = ""
        Session.Remove("RequisitionWorklogPageIndex")
        Session.Add("RequisitionWorklogPageIndex", 0)
        DataGrid1.CurrentPageIndex = 0
        CreateDate.Text = ""
        Submitter.Text = ""
        LastModifiedDate.Text = ""
        LastModifiedBy.Text = ""

        AddWorklog.Text = Application.Item(Session.Item("Language") & " Save Worklog")
        WorklogLabel.Text = Application.Item(Session.Item("Language") & " Worklogs for Requisition") & " " & Session.Item("RecordLockRequisitionID")

        ClearDirtyData()
        BindData()
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Builds a field list for the worklog whose ID is in session and passes it to EAUpdate. Unlike
    ''' AddWorklog_Click, it writes HoursWorked as an unquoted number, stores 0 when the duration is
    ''' empty and keeps seconds in WorkLogDate. When the comment is empty, the component is not
    ''' called.
    ''' </summary>
    Private Sub ModifyWorklog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim tempobject As Object
        Dim FieldStringArray() As Object
        Dim TempComponent As Object
        Dim TempRS As Object
        Dim WorklogDateValue As DateTime
        Dim CurrentDate As String

        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If IsDate(WorklogDate.Text) = False And WorklogDate.Text <> "" Then
            ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox  " & Chr(34) & " " & Application.Item(Session.Item("Language") & " The Worklog Date is not the correct format.") & " " & Chr(34) & ", vbInformation, " & Chr(34) & Session.Item("MsgBoxTitle") & Chr(34) & "</script>"
            Exit Sub
        End If
        If IsDate(WorklogDate.Text) = False And WorklogDate.Text <> "" And IsNothing(WorklogDate.Text) = False Then
            ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox  " & Chr(34) & " " & Application.Item(Session.Item("Language") & " The Worklog Date is not a proper Date format. Please specify MM/DD/YY HH:MM:SS format.") & " " & Chr(34) & ", vbInformation, " & Chr(34) & Session.Item("MsgBoxTitle") & Chr(34) & "</script>"
            Exit Sub
        End If
        If IsNumeric(WorklogDuration.Text) = False And WorklogDuration.Text <> "" Then
            ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox  " & Chr(34) & " " & Application.Item(Session.Item("Language") & " The Duration is not the correct format. Please enter a number.") & " " & Chr(34) & ", vbInformation, " & Chr(34) & Session.Item("MsgBoxTitle") & Chr(34) & "</script>"
            Exit Sub
        End If
        If IsNothing(WorklogDuration.Text) = False And WorklogDuration.Text <> "" Then
            If IsNumeric(WorklogDuration.Text) = False Then
                ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox  " & Chr(34) & " " & Application.Item(Session.Item("Language") & " The Worklog Duration must be Numeric.") & " " & Chr(34) & ", vbInformation, " & Chr(34) & Session.Item("MsgBoxTitle") & Chr(34) & "</script>"
                Exit Sub
            End If
        End If

        If WorklogEntry.Text <> "" Then

            ReDim FieldStringArray(255)
            FieldStringArray(0) = "RequisitionID = " & Session.Item("RecordLockRequisitionID")

            tempobject = Session.Item("RecordLockRequisitionWorklogID")
            FieldStringArray(1) = "Comments = '" & Replace(WorklogEntry.Text, "'", "''") & "'"
            FieldStringArray(1) = Replace(FieldStringArray(1), ";", ";")
            If WorklogDuration.Text = "" Then
                FieldStringArray(2) = "HoursWorked =  0"
            Else
                FieldStringArray(2) = "HoursWorked = " & WorklogDuration.Text
            End If
            If WorklogDate.Text = "" Then
                If Session.Item("ServerTime") = "Enabled" Then
                    WorklogDateValue = GetServerTime()
                Else
                    WorklogDateValue = Now()
                End If
            Else
                WorklogDateValue = CDate(WorklogDate.Text)
            End If

            CurrentDate = Year(WorklogDateValue) & "-" & Month(WorklogDateValue) & "-" & Day(WorklogDateValue) & " " & Hour(WorklogDateValue) & ":" & Minute(WorklogDateValue) & ":" & Second(WorklogDateValue)
            FieldStringArray(3) = "WorkLogDate = '" & CurrentDate & "'"

            FieldStringArray(4) = "Agent = '" & Replace(Session.Item("LoginID"), "'", "''") & "'"
            TempComponent = CreateObject("BeldaLia.biz")
            TempRS = TempComponent.EAUpdate(tempobject, "RequisitionWorkLog", "WorklogID = " & tempobject, Session.Item("LoginID"), FieldStringArray, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        End If


        Session.Remove("RecordLockWorklogID")

        DeleteWorklog.Enabled = False
        ClearWorklog.Enabled = True
        DeleteWorklog.Text = Application.Item(Session.Item("Language") & " Delete Worklog")
        Session.Remove("HighlightedWorklogEntry")
        WorklogEntry.Text = ""
        Session.Remove("HighlightedWorklogDate")
        WorklogDate.Text = ""
        Session.Remove("HighlightedWorklogDuration")
        WorklogDuration.Text = ""
        Session.Remove("HighlightedWorklog")
        WorklogID.Text = ""

        ClearDirtyData()
        If Session.Item("RecordLockRequisitionID") <> "" And IsNothing(Session.Item("RecordLockRequisitionID")) = False Then
            tempobject = Session.Item("RecordLockRequisitionID")
            BindData()
        End If
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Sets the StartNewIncident flag in session, then opens Incident.aspx.
    ''' </summary>
    Private Sub LinkButton3_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Asks the component whether AgentID holds PermissionType on EAModule. LDAP logins are checked
    ''' under the fixed names "LDAP-Agent" or "LDAP-Contact" instead of the user's own ID. If an
    ''' error occurs while tracing is off, the function exits without setting its result and so
    ''' returns False.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If Session.Item("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session.Item("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        Dim ReturnCode As Boolean
        Dim EmailComponent As Object

        EmailComponent = CreateObject("BeldaLia.biz")
        ReturnCode = EmailComponent.CheckPermissions(AgentID, PermissionType, EAModule, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        CheckPermissions = ReturnCode
        EmailComponent = Nothing
ErrorHandler:
        Exit Function
    End Function


    ''' <summary>
    ''' Copies each form field into session under keys prefixed RequisitionWorklog, so
    ''' RestoreDirtyData can refill the form when the user returns. The navigation handlers that
    ''' call it do so just before redirecting.
    ''' </summary>
    Public Sub SaveDirtyData()
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If IsNothing(WorklogEntry.Text) = False Then
            Session.Remove("RequisitionWorklogEntry")
            Session.Add("RequisitionWorklogEntry", WorklogEntry.Text)
        End If
        If IsNothing(WorklogDuration.Text) = False Then
            Session.Remove("RequisitionWorklogDuration")
            Session.Add("RequisitionWorklogDuration", WorklogDuration.Text)
        End If
        If IsNothing(WorklogDate.Text) = False Then
            Session.Remove("RequisitionWorklogDate")
            Session.Add("RequisitionWorklogDate", WorklogDate.Text)
        End If
        If IsNothing(Submitter.Text) = False Then
            Session.Remove("RequisitionWorklogSubmitter")
            Session.Add("RequisitionWorklogSubmitter", Submitter.Text)
        End If
        If IsNothing(CreateDate.Text) = False Then
            Session.Remove("RequisitionWorklogCreateDate")
            Session.Add("RequisitionWorklogCreateDate", CreateDate.Text)
        End If
        If IsNothing(LastModifiedBy.Text) = False Then
            Session.Remove("RequisitionWorklogLastModifiedBy")
            Session.Add("RequisitionWorklogLastModifiedBy", LastModifiedBy.Text)
        End If
        If IsNothing(LastModifiedDate.Text) = False Then
            Session.Remove("RequisitionWorklogLastModifiedDate")
            Session.Add("RequisitionWorklogLastModifiedDate", LastModifiedDate.Text)
        End If
        If IsNothing(WorklogID.Text) = False Then
            Session.Remove("RequisitionWorklogWorklogID")
            Session.Add("RequisitionWorklogWorklogID", WorklogID.Text)
        End If
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Refills each control from its session key only when that key exists, so controls with no
    ''' saved value keep what they had. Page_Load calls it on first loads only, both before and
    ''' after loading the selected worklog.
    ''' </summary>
    Sub RestoreDirtyData()
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If IsNothing(Session.Item("RequisitionWorklogEntry")) = False Then
            WorklogEntry.Text = Session.Item("RequisitionWorklogEntry")
        End If
        If IsNothing(Session.Item("RequisitionWorklogDuration")) = False Then
            WorklogDuration.Text = Session.Item("RequisitionWorklogDuration")
        End If
        If IsNothing(Session.Item("RequisitionWorklogDate")) = False Then
            WorklogDate.Text = Session.Item("RequisitionWorklogDate")
        End If
        If IsNothing(Session.Item("RequisitionWorklogSubmitter")) = False Then
            Submitter.Text = Session.Item("RequisitionWorklogSubmitter")
        End If
        If IsNothing(Session.Item("RequisitionWorklogCreateDate")) = False Then
            CreateDate.Text = Session.Item("RequisitionWorklogCreateDate")
        End If
        If IsNothing(Session.Item("RequisitionWorklogLastModifiedDate")) = False Then
            LastModifiedDate.Text = Session.Item("RequisitionWorklogLastModifiedDate")
        End If
        If IsNothing(Session.Item("RequisitionWorklogLastModifiedBy")) = False Then
            LastModifiedBy.Text = Session.Item("RequisitionWorklogLastModifiedBy")
        End If
        If IsNothing(Session.Item("RequisitionWorklogWorklogID")) = False Then
            WorklogID.Text = Session.Item("RequisitionWorklogWorklogID")
        End If
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Removes the saved form keys, so the next first load does not bring back text that was just
    ''' saved, deleted or cleared.
    ''' </summary>
    Sub ClearDirtyData()
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Session.Remove("RequisitionWorklogEntry")
        Session.Remove("RequisitionWorklogDuration")
        Session.Remove("RequisitionWorklogDate")
        Session.Remove("RequisitionWorklogSubmitter")
        Session.Remove("RequisitionWorklogCreateDate")
        Session.Remove("RequisitionWorklogLastModifiedDate")
        Session.Remove("RequisitionWorklogLastModifiedBy")
        Session.Remove("RequisitionWorklogWorkLogID")

        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Keeps unsaved form text in session, then opens the password page.
    ''' </summary>
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Keeps unsaved form text in session, then opens the purchase orders page for this
    ''' requisition.
    ''' </summary>
    Private Sub ImpactedAreas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImpactedAreas.Click
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("RequisitionPurchaseOrders.aspx")
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Keeps unsaved form text in session, then opens the attachments page.
    ''' </summary>
    Private Sub AttachmentsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AttachmentsButton.Click
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("RequisitionAttachments.aspx")
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Unlike most navigation buttons here, this one leaves without saving the form text to
    ''' session.
    ''' </summary>
    Private Sub ResolutionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResolutionButton.Click
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Response.Redirect("RequisitionApprovals.aspx")
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Keeps unsaved form text in session, then opens the requisition console.
    ''' </summary>
    Private Sub IncidentConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentConsole.Click
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("RequisitionConsole.aspx")
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Sets the two search-mode flags in opposite states, My Requisitions on and pending off,
    ''' before opening the search page. Priority1Incidents_Click sets them the other way round, and
    ''' neither handler keeps unsaved text.
    ''' </summary>
    Private Sub MyOpenIncidents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyOpenIncidents.Click
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Session.Remove("MyRequisitionsRedirect")
        Session.Add("MyRequisitionsRedirect", "True")
        Session.Remove("MyPendingRequisitionsRedirect")
        Session.Add("MyPendingRequisitionsRedirect", "False")
        Response.Redirect("RequisitionSearch.aspx")
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Returns to the requisition's main page after keeping unsaved worklog text in session.
    ''' </summary>
    Private Sub Incident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Incident.Click
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("Requisition.aspx")
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    Private Sub Priority1Incidents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Priority1Incidents.Click
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Session.Remove("MyPendingRequisitionsRedirect")
        Session.Add("MyPendingRequisitionsRedirect", "True")
        Session.Remove("MyRequisitionsRedirect")
        Session.Add("MyRequisitionsRedirect", "False")
        Response.Redirect("RequisitionSearch.aspx")
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Sets StartNewRequisition in session so the requisition page can read it, then opens
    ''' Requisition.aspx without keeping unsaved text.
    ''' </summary>
    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Session.Remove("StartNewRequisition")
        Session.Add("StartNewRequisition", "True")
        Response.Redirect("Requisition.aspx")
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub
End Class
