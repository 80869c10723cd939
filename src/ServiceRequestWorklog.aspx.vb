Imports System.IO
Imports Microsoft.VisualBasic
Imports System.Web.Mail
Imports System.Convert
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.sqlclient
Imports System.Data.OleDb
Imports System.Drawing
Imports ADODB
Imports FreeTextBoxControls

Public Class ServiceRequestWorklog
Inherits System.Web.UI.Page
    ''' <summary>
    ''' Each control is declared WithEvents so that the Handles clauses on the event procedures
    ''' below can bind to it; the Text values of several of these controls are overwritten on every
    ''' request by Translate and Page_Load.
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
    Protected WithEvents SiteFeedback As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton3 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton2 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents FrequentlyAsked As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents WorklogLabel As System.Web.UI.WebControls.Label
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents WorklogButton As System.Web.UI.WebControls.Button
    Protected WithEvents Attachments As System.Web.UI.WebControls.Button
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents NumFoundLabel As System.Web.UI.WebControls.Label
    Protected WithEvents PageLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents ModifyWorklog As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteWorklog As System.Web.UI.WebControls.Button
    Protected WithEvents Yes As System.Web.UI.WebControls.Button
    Protected WithEvents No As System.Web.UI.WebControls.Button
    Protected WithEvents ClearWorklog As System.Web.UI.WebControls.Button
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' The Text of this editor supplies the Comments value saved by AddWorklog_Click; it is cleared
    ''' after a save and by ClearWorklog_Click.
    ''' </summary>
    Protected WithEvents FreeTextBox1 As FreeTextBoxControls.FreeTextBox

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' Init runs before Load on every request, so designer setup is finished before Page_Load reads
    ''' or changes any control.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#Region " Code Behind Created Web Form "

    ''' <summary>
    ''' Sets up the page on every request. It applies the user's locale and translated captions,
    ''' restores the grid page, and requires a service request ID held in session. It then binds the
    ''' worklog grid, re-highlights a previously clicked row, and disables input when the incident
    ''' is locked. Last, it counts existing worklogs to label the Worklog button. Click handlers run
    ''' after this method, so anything a handler saves is not yet reflected in what Load bound.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Errors are trapped only when Tracing is exactly the string "False". In every other case
        ' a runtime error propagates unhandled. When trapped, PROC_ERR shows the HTML-encoded
        ' error text in ErrorMessage and leaves the procedure.
        If Session("Tracing") = "False" Then
            On Error GoTo PROC_ERR
        End If

        ' A stored LCID of zero leaves the locale unchanged. Any other value becomes the session
        ' locale, so later date and number checks such as IsDate and IsNumeric in AddWorklog_Click
        ' follow the user's regional format.
        If IsNothing(Session("LCID")) = False Then
            If Session("LCID") <> 0 Then Session.LCID = Session("LCID")
        End If

        ' Tooltips are set only on the first request; on postbacks the tooltip values are carried
        ' in view state.
        If Page.IsPostBack = False Then
            LoadTooltip()
        End If

        'If the user is not set to english, call the translate procedure.
        If Session("Language") <> "English" Then
            ' Translation runs on every request, including postbacks, because captions are
            ' assigned in code and not kept from the markup.
            Translate()
        End If

        ' The page index saved by DataGrid1_Paged is restored before BindData runs, so the grid
        ' binds the same page the user last chose.
        If IsNothing(Session("ContactWorklogSelectionPageIndex")) = False Then
            DataGrid1.CurrentPageIndex = Session("ContactWorklogSelectionPageIndex")
        End If

        'clear the redirection bypass used to skip the option of receiving updates about this incident.
        Session.Remove("WorklogTimeEntryRedirect")


        ' Without a locked service request ID there is nothing to show. The method writes a
        ' client-side VBScript message box straight into the response and returns before any
        ' binding.
        Dim rsID As Object = Session("RecordLockServiceRequestID")
        If IsNothing(rsID) = True Then
            Response.Write("<script language=""vbscript"">MsgBox(""You are not currently updating an Incident. Please go to the Search tab to update an Incident, or the Incident tab to create a new one. "")</script>")
            Exit Sub
        End If

        Dim objDC, objLoginDetails As Object

        '-1 is set if the system license is expired
        If rsID = -1 Then
            ' Translated text is looked up in the Application collection under a key made of the
            ' language name, a space and the English phrase. The result is placed inside a
            ' client-side VBScript MsgBox call, titled with the session's MsgBoxTitle.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Your current Server License has expired. Please contact your .Biz Administrator.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If IsNothing(rsID) = False Then
            WorklogLabel.Text = Application.Item(Session("Language") & " Worklogs for Service Request") & " " & rsID
            ' The grid must be bound before the highlight step below, because SelectedItem only
            ' refers to a row after binding.
            BindData()
        End If


        ' The stored value is a row position within the current grid page, set by DataGrid1_Click.
        ' DataGrid1_Paged removes it when the page changes, so it never points into a different
        ' page.
        If IsNothing(Session("HighlightedContactWorklog")) = False Then
            'Highlight the selected row.
            DataGrid1.SelectedIndex = Session("HighlightedContactWorklog")
            DataGrid1.SelectedItem.BackColor = Color.Gray
            DataGrid1.SelectedItem.ForeColor = Color.White
        End If


        'If the incident is locked, disable the buttons to add a worklog 
        If IsNothing(Session("IncidentLocked")) = False Then
            ' Only the exact string "True" locks the page. In that case the comment, date and
            ' duration inputs and the Save and Clear buttons are disabled, but the grid stays
            ' readable.
            If Session("IncidentLocked") = "True" Then
                WorklogEntry.Enabled = False
                AddWorklog.Enabled = False
                ClearWorklog.Enabled = False
                WorklogDate.Enabled = False
                WorklogDuration.Enabled = False
            End If
        End If

        ' The heading is rebuilt from the raw session ID on every request, after the earlier
        ' assignments in LoadTooltip and above.
        WorklogLabel.Text = Application.Item(Session("Language") & " Worklogs for Service Request") & " " & Session("RecordLockServiceRequestID")

        Dim objRecordSet As New ADODB.Recordset
        ' The worklog count is recomputed here to decorate the Worklog button. This runs after
        ' Translate, so when worklogs exist the count text replaces the plain translated caption.
        ' For example, 1 row gives "1 Worklog" and 3 rows give "3 Worklogs".
        If IsNothing(Session("RecordLockServiceRequestID")) = False Then
            If IsNumeric(Session("RecordLockServiceRequestID")) = True Then
                Dim objRecordSet2 As New ADODB.Recordset
                objDC = CreateObject("EasyAccess.biz")
                ' Incident worklogs are counted only when their WorklogID is negative. This
                ' matches AddWorklog_Click, which negates the ID of each new incident worklog
                ' after saving it, and BindData, which uses the same filter.
                If Session("RecordLockPreDefinedServiceRequestType") = "Incident Request" Then objRecordSet2 = objDC.EAGet("IncidentWorkLog", "IncidentID", "WorklogID < 0 and IncidentID = " & Session("RecordLockServiceRequestID"), 999, "WorkLogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Session("RecordLockPreDefinedServiceRequestType") = "Change Request" Then objRecordSet2 = objDC.EAGet("ChangeWorkLog", "ChangeID", "ChangeID = " & Session("RecordLockServiceRequestID"), 999, "WorkLogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Session("RecordLockPreDefinedServiceRequestType") = "Requisition Request" Then objRecordSet2 = objDC.EAGet("RequisitionWorkLog", "RequisitionID", "RequisitionID = " & Session("RecordLockServiceRequestID"), 999, "WorkLogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If objRecordSet2.RecordCount > 0 Then
                    WorklogButton.ForeColor = Color.DarkBlue
                    WorklogButton.Font.Bold = True
                    If objRecordSet2.RecordCount = 1 Then
                        WorklogButton.Text = objRecordSet2.RecordCount & " " & Application.Item(Session("Language") & " Worklog")
                    Else
                        WorklogButton.Text = objRecordSet2.RecordCount & " " & Application.Item(Session("Language") & " Worklogs")
                    End If
                End If

                ' The recordset is closed and the data object reference released once the count
                ' has been read.
                objRecordSet2.Close()
                objDC = Nothing
            End If
        End If

PROC_EXIT:
        Exit Sub

PROC_ERR:
        ' The error text is HTML-encoded before being placed in the Literal, so it displays as
        ' plain text rather than markup.
        ErrorMessage.Text = Server.HtmlEncode(Err.Description)
        GoTo PROC_EXIT
    End Sub
#End Region


    ''' <summary>
    ''' Each caption is fetched from the Application collection with the key "&lt;language&gt;
    ''' &lt;English phrase&gt;". The WorklogButton caption set here is later replaced by the worklog
    ''' count in Page_Load whenever at least one worklog exists.
    ''' </summary>
    Private Sub Translate()
        'This is where you can place the variable name for the item you want to traslate
        'It is set to retrieve the value from the application item collection.
        'The language in the collection is set by the session variable, which is set by the user
        SearchButton.Text = Application.Item(Session("Language") & " Search")
        IncidentButton.Text = Application.Item(Session("Language") & " Incident")
        WorklogButton.Text = Application.Item(Session("Language") & " Worklogs")
        Attachments.Text = Application.Item(Session("Language") & " Attachments")
        WorkLogDateLabel.Text = Application.Item(Session("Language") & " WorkLog Date")
        DurationLabel1.Text = Application.Item(Session("Language") & " Duration")
        CommentLabel.Text = Application.Item(Session("Language") & " Comments")
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        Me.ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        LinkButton3.Text = Application.Item(Session("Language") & " Start New Incident")
        Logout.Text = Application.Item(Session("Language") & " Logout")
        AddWorklog.Text = Application.Item(Session("Language") & " Save")
        ClearWorklog.Text = Application.Item(Session("Language") & " Clear")
    End Sub

    ''' <summary>
    ''' Tooltips exist only in English, so other languages get none. The heading set here is
    ''' assigned again later in Page_Load.
    ''' </summary>
    Private Sub LoadTooltip()
        If Session("Language") = "English" Then
            WorklogDuration.ToolTip = "Please enter the time spent performing the work described in the Worklog"
            WorklogDate.ToolTip = "Please enter the date the work was performed"
            WorklogLabel.Text = Application.Item(Session("Language") & " Worklogs for Service Request") & " " & Session("RecordLockServiceRequestID")
        End If
    End Sub

    ''' <summary>
    ''' Saves a new worklog for the locked service request, with one branch for each request type:
    ''' Incident, Change and Requisition. Each branch validates the date and duration, builds an
    ''' array of "Column = value" fragments, and saves it through the data object. It then asks the
    ''' data object to check notification criteria for the new row. Afterwards the inputs are
    ''' cleared, and the worklog count and grid are refreshed, because Page_Load bound them before
    ''' this handler ran.
    ''' </summary>
    Private Sub AddWorklog_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddWorklog.Click
        If Session("Tracing") = "False" Then
            On Error GoTo PROC_ERR
        End If

        If Session("RecordLockPreDefinedServiceRequestType") = "Incident Request" Then
            Dim objSave As Integer
            Dim objDC, objReturn As Object

            ' An empty date is allowed and later falls back to the current time. Any other text
            ' must parse as a date under the session locale, or a message box is shown and nothing
            ' is saved.
            If IsDate(WorklogDate.Text) = False And WorklogDate.Text <> "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Worklog Date is not a correct Date format. Please select using the Calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
            If IsDate(WorklogDate.Text) = False And WorklogDate.Text <> "" And IsNothing(WorklogDate.Text) = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Worklog Date is not a correct Date format. Please select using the Calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
            ' An empty or blank duration is allowed and is stored as 0. Anything else must be
            ' numeric under the session locale.
            If IsNumeric(WorklogDuration.Text) = False And Trim(WorklogDuration.Text) <> "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Duration is not the correct format. Please enter a Number.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
            If IsNothing(WorklogDuration.Text) = False And Trim(WorklogDuration.Text) <> "" Then
                If IsNumeric(WorklogDuration.Text) = False Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Duration is not the correct format. Please enter a Number.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If

            ' A new row is written only when no existing worklog is held in RecordLockWorklogID.
            ' ClearWorklog_Click removes that key, so that the next save inserts a row.
            If IsNumeric(Session("RecordLockWorklogID")) = False Then
                ' The array has room for 256 entries, of which entries 0 to 8 are filled. Each
                ' entry is a "Column = value" fragment, with text values in single quotes.
                Dim sValues(255) As Object
                Dim tmpWorkLogDate, tmpDate, tmpCreateDate As String
                sValues(0) = "IncidentID = '" & Session("RecordLockServiceRequestID") & "'"
                ' Single quotes in the comment are doubled so that the quoted value keeps them;
                ' for example, O'Neil is stored through the text O''Neil.
                sValues(1) = "Comments = '" & Replace(Replace(FreeTextBox1.Text, "'", "''") & "'", ";", ";")
                If Trim(WorklogDuration.Text) = "" Then
                    sValues(2) = "HoursWorked = 0"
                Else
                    ' A comma is turned into a dot, so a duration typed as 1,5 under a
                    ' comma-decimal locale becomes the numeric fragment "HoursWorked = 1.5".
                    sValues(2) = "HoursWorked = " & Replace(WorklogDuration.Text, ",", ".")
                End If
                ' When no date is typed, the current time is used. GetServerTime and Now both read
                ' the web server's clock.
                If WorklogDate.Text = "" Then
                    If Session("ServerTime") = "Enabled" Then
                        tmpWorkLogDate = GetServerTime()
                    Else
                        tmpWorkLogDate = Now
                    End If
                Else
                    tmpWorkLogDate = WorklogDate.Text
                End If
                ' The date is rebuilt as year-month-day hour:minute:second without zero padding,
                ' so month 3 and minute 7 appear as 3 and 7 rather than 03 and 07. Here
                ' tmpWorkLogDate is a String, so each of Year, Month and the other parts re-parses
                ' it under the session locale.
                tmpDate = Year(tmpWorkLogDate) & "-" & Month(tmpWorkLogDate) & "-" & Day(tmpWorkLogDate) & " " & Hour(tmpWorkLogDate) & ":" & Minute(tmpWorkLogDate) & ":" & Second(tmpWorkLogDate)
                sValues(3) = "WorkLogDate = '" & tmpDate & "'"
                sValues(4) = "Agent = '" & Replace(Session("LoginID"), "'", "''") & "'"
                ' A single snapshot of the clock feeds both CreateDate and LastModifiedDate, so a
                ' new row gets identical values for the two.
                Dim dtNow As Date = DateAndTime.Now
                If Not Trim(Date.Now.ToString).Length = 0 And IsDate(Date.Now) Then
                    tmpCreateDate = ""
                    tmpCreateDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
                    sValues(5) = "CreateDate = '" & Trim(tmpCreateDate) & "'"
                End If

                tmpDate = ""
                tmpDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
                ' The login ID is written as Agent, Submitter and LastModifiedBy, each with its
                ' single quotes doubled.
                sValues(6) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
                sValues(7) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
                sValues(8) = "LastModifiedDate = '" & Trim(tmpDate) & "'"

                objDC = CreateObject("EasyAccess.biz")
                ' The value EASave returns is kept in objSave. The next statement uses it as the
                ' WorkLogID of the row just written.
                objSave = objDC.EASave("IncidentWorkLog", "WorkLogID", sValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
                objDC = Nothing

            End If

            Dim objExec As Object
            objDC = CreateObject("EasyAccess.biz")
            ' The new row's WorkLogID is negated, limited to this incident; for example, a
            ' returned 42 becomes -42. Incident grid and count queries filter on WorklogID < 0, so
            ' a row appears only after this update. objSave is then negated too, so the
            ' notification check receives -42, the ID now stored.
            objExec = objDC.EASQL("Update IncidentWorkLog Set WorkLogID = -" & objSave & " Where WorkLogID = " & objSave & " And IncidentID = " & Session("RecordLockServiceRequestID"), Session("LoginType"), Session("LoginID"), Session.SessionID)
            objDC = Nothing
            'get the worklog id so we can send notificiations
            objSave = -objSave

            'Check and send notification if needed
            objDC = CreateObject("EasyAccess.biz")
            ' The notification check gets the stored worklog ID, the login ID and the type tag
            ' "IncidentWorklog", followed by the usual login-type, login and session arguments.
            objReturn = objDC.CheckNotificationCriteria(objSave, Session("LoginID"), "IncidentWorklog", Session("LoginType"), Session("LoginID"), Session.SessionID)
            objDC = Nothing

        End If

        ' The Change branch differs from the other two. It requires a non-blank comment and does
        ' not look at RecordLockWorklogID. It does not negate the saved ID, and it clears the
        ' inputs and retitles the heading itself.
        If Session("RecordLockPreDefinedServiceRequestType") = "Change Request" Then
            Dim objSave, objDC, objReturn As Object

            If IsDate(WorklogDate.Text) = False And WorklogDate.Text <> "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Worklog Date is not the correct format.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
            If IsDate(WorklogDate.Text) = False And WorklogDate.Text <> "" And IsNothing(WorklogDate.Text) = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Worklog Date is not a proper Date format.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
            If IsNumeric(WorklogDuration.Text) = False And WorklogDuration.Text <> "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Duration is not the correct format. Please enter a number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
            If IsNothing(WorklogDuration.Text) = True Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Worklog Duration is required. Please enter the number of hours you have worked on this entry, example 30 Minutes = 0.5 hours.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
            If IsNothing(WorklogDuration.Text) = False And WorklogDuration.Text <> "" Then
                If IsNumeric(WorklogDuration.Text) = False Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Worklog Duration is required. Please enter the number of hours you have worked on this entry, example 30 Minutes = 0.5 hours.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If
            ' A blank or whitespace-only comment stops the save here. The Incident and Requisition
            ' branches accept an empty comment.
            If Trim(FreeTextBox1.Text) = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Worklog Comment.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub

            End If


            If FreeTextBox1.Text <> "" Then
                Dim sValues(255) As Object
                ' In this branch tmpWorkLogDate is a Date, so typed text is converted once, at
                ' assignment, under the session locale.
                Dim tmpWorkLogDate As Date
                Dim tmpDate, tmpCreateDate As String
                sValues(0) = "ChangeID = '" & Session("RecordLockServiceRequestID") & "'"
                sValues(1) = "Comments = '" & Replace(Replace(FreeTextBox1.Text, "'", "''") & "'", ";", ";")
                If Trim(WorklogDuration.Text) = "" Then
                    sValues(2) = "HoursWorked = 0"
                Else
                    sValues(2) = "HoursWorked = " & Replace(WorklogDuration.Text, ",", ".")
                End If
                If WorklogDate.Text = "" Then
                    If Session("ServerTime") = "Enabled" Then
                        tmpWorkLogDate = GetServerTime()
                    Else
                        tmpWorkLogDate = Now
                    End If
                Else
                    tmpWorkLogDate = WorklogDate.Text
                End If
                tmpDate = Year(tmpWorkLogDate) & "-" & Month(tmpWorkLogDate) & "-" & Day(tmpWorkLogDate) & " " & Hour(tmpWorkLogDate) & ":" & Minute(tmpWorkLogDate) & ":" & Second(tmpWorkLogDate)
                sValues(3) = "WorkLogDate = '" & tmpDate & "'"
                sValues(4) = "Agent = '" & Replace(Session("LoginID"), "'", "''") & "'"
                Dim dtNow As Date = DateAndTime.Now
                If Not Trim(Date.Now.ToString).Length = 0 And IsDate(Date.Now) Then
                    tmpCreateDate = ""
                    tmpCreateDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
                    sValues(5) = "CreateDate = '" & Trim(tmpCreateDate) & "'"
                End If

                tmpDate = ""
                tmpDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
                sValues(6) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
                sValues(7) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
                sValues(8) = "LastModifiedDate = '" & Trim(tmpDate) & "'"

                objDC = CreateObject("EasyAccess.biz")
                ' Change worklogs use ChangeWorkLogID as their key column, and the ID EASave
                ' returns is passed to the notification check unchanged.
                objSave = objDC.EASave("ChangeWorkLog", "ChangeWorkLogID", sValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
                objDC = Nothing

            End If

            'Check and send notification if needed
            objDC = CreateObject("EasyAccess.biz")
            ' Reaching this point means the comment was non-blank, so the save block above has run
            ' and objSave holds its result.
            objReturn = objDC.CheckNotificationCriteria(objSave, Session("LoginID"), "ChangeWorklog", Session("LoginType"), Session("LoginID"), Session.SessionID)
            objDC = Nothing


            FreeTextBox1.Text = ""
            WorklogDuration.Text = ""
            WorklogDate.Text = ""

            ' The heading switches to the "Worklogs for Change" phrase, followed by the
            ' RecordLockChangeID value from session rather than the service request ID.
            WorklogLabel.Text = Application.Item(Session("Language") & " Worklogs for Change") & " " & Session("RecordLockChangeID")
            AddWorklog.Text = Application.Item(Session("Language") & " Save")
        End If

        ' The Requisition branch uses the same validation and RecordLockWorklogID guard as the
        ' Incident branch. It saves to RequisitionWorkLog under the key RequisitionWorkLogID, with
        ' no ID negation. The notification check is tagged "RequisitionWorklog".
        If Session("RecordLockPreDefinedServiceRequestType") = "Requisition Request" Then
            Dim objSave, objDC, objReturn As Object

            If IsDate(WorklogDate.Text) = False And WorklogDate.Text <> "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Worklog Date is not a correct Date format. Please select using the Calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
            If IsDate(WorklogDate.Text) = False And WorklogDate.Text <> "" And IsNothing(WorklogDate.Text) = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Worklog Date is not a correct Date format. Please select using the Calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
            If IsNumeric(WorklogDuration.Text) = False And Trim(WorklogDuration.Text) <> "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Duration is not the correct format. Please enter a Number.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
            If IsNothing(WorklogDuration.Text) = False And Trim(WorklogDuration.Text) <> "" Then
                If IsNumeric(WorklogDuration.Text) = False Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Duration is not the correct format. Please enter a Number.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If

            If IsNumeric(Session("RecordLockWorklogID")) = False Then
                Dim sValues(255) As Object
                Dim tmpWorkLogDate, tmpDate, tmpCreateDate As String
                sValues(0) = "RequisitionID = '" & Session("RecordLockServiceRequestID") & "'"
                sValues(1) = "Comments = '" & Replace(Replace(FreeTextBox1.Text, "'", "''") & "'", ";", ";")
                If Trim(WorklogDuration.Text) = "" Then
                    sValues(2) = "HoursWorked = 0"
                Else
                    sValues(2) = "HoursWorked = " & Replace(WorklogDuration.Text, ",", ".")
                End If
                If WorklogDate.Text = "" Then
                    If Session("ServerTime") = "Enabled" Then
                        tmpWorkLogDate = GetServerTime()
                    Else
                        tmpWorkLogDate = Now
                    End If
                Else
                    tmpWorkLogDate = WorklogDate.Text
                End If
                tmpDate = Year(tmpWorkLogDate) & "-" & Month(tmpWorkLogDate) & "-" & Day(tmpWorkLogDate) & " " & Hour(tmpWorkLogDate) & ":" & Minute(tmpWorkLogDate) & ":" & Second(tmpWorkLogDate)
                sValues(3) = "WorkLogDate = '" & tmpDate & "'"
                sValues(4) = "Agent = '" & Replace(Session("LoginID"), "'", "''") & "'"
                Dim dtNow As Date = DateAndTime.Now
                If Not Trim(Date.Now.ToString).Length = 0 And IsDate(Date.Now) Then
                    tmpCreateDate = ""
                    tmpCreateDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
                    sValues(5) = "CreateDate = '" & Trim(tmpCreateDate) & "'"
                End If

                tmpDate = ""
                tmpDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
                sValues(6) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
                sValues(7) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
                sValues(8) = "LastModifiedDate = '" & Trim(tmpDate) & "'"

                objDC = CreateObject("EasyAccess.biz")
                objSave = objDC.EASave("RequisitionWorkLog", "RequisitionWorkLogID", sValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
                objDC = Nothing

            End If

            'Check and send notification if needed
            objDC = CreateObject("EasyAccess.biz")
            objReturn = objDC.CheckNotificationCriteria(objSave, Session("LoginID"), "RequisitionWorklog", Session("LoginType"), Session("LoginID"), Session.SessionID)
            objDC = Nothing

        End If

        ' The inputs are cleared only when no branch exited early. A failed validation returns
        ' before this point, so the user's entries stay on screen to be corrected.
        FreeTextBox1.Text = ""
        WorklogDuration.Text = ""
        WorklogDate.Text = ""

        ' The count is repeated here because Page_Load computed it before this save. Without this,
        ' the button would show the count from before the new row was added.
        If IsNothing(Session("RecordLockServiceRequestID")) = False Then
            If IsNumeric(Session("RecordLockServiceRequestID")) = True Then
                Dim objRecordSet2 As New ADODB.Recordset
                Dim objDC As Object
                objDC = CreateObject("EasyAccess.biz")
                If Session("RecordLockPreDefinedServiceRequestType") = "Incident Request" Then objRecordSet2 = objDC.EAGet("IncidentWorkLog", "IncidentID", "WorklogID < 0 and IncidentID = " & Session("RecordLockServiceRequestID"), 999, "WorkLogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Session("RecordLockPreDefinedServiceRequestType") = "Change Request" Then objRecordSet2 = objDC.EAGet("ChangeWorkLog", "ChangeID", "ChangeID = " & Session("RecordLockServiceRequestID"), 999, "WorkLogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Session("RecordLockPreDefinedServiceRequestType") = "Requisition Request" Then objRecordSet2 = objDC.EAGet("RequisitionWorkLog", "RequisitionID", "RequisitionID = " & Session("RecordLockServiceRequestID"), 999, "WorkLogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If objRecordSet2.RecordCount > 0 Then
                    WorklogButton.ForeColor = Color.DarkBlue
                    WorklogButton.Font.Bold = True
                    If objRecordSet2.RecordCount = 1 Then
                        WorklogButton.Text = objRecordSet2.RecordCount & " " & Application.Item(Session("Language") & " Worklog")
                    Else
                        WorklogButton.Text = objRecordSet2.RecordCount & " " & Application.Item(Session("Language") & " Worklogs")
                    End If
                End If

                objRecordSet2.Close()
                objDC = Nothing
            End If
        End If

        'redraw page with newly entered worklog.
        If IsNothing(Session("RecordLockServiceRequestID")) = False Then
            If IsNumeric(Session("RecordLockServiceRequestID")) = True Then
                BindData()
            End If
        End If
PROC_EXIT:
        Exit Sub
PROC_ERR:
        ErrorMessage.Text = Server.HtmlEncode(Err.Description)
        GoTo PROC_EXIT
    End Sub

    ''' <summary>
    ''' Abandoning the session drops every record-lock and selection key before the user is sent to
    ''' the login page.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Logout.Click

        If Session("Tracing") = "False" Then
            On Error GoTo PROC_ERR
        End If

        Session.Abandon()
        Response.Redirect("Login.aspx")

PROC_EXIT:
        Exit Sub

PROC_ERR:
        GoTo PROC_EXIT

    End Sub

    ''' <summary>
    ''' Returns the web server's local clock. It is used when the ServerTime session setting is
    ''' "Enabled", and it yields the same value as the plain Now fallback.
    ''' </summary>
    Function GetServerTime() As Date

        If Session("Tracing") = "False" Then
            On Error GoTo PROC_ERR
        End If

        Return Now

PROC_EXIT:
        Exit Function

PROC_ERR:
        GoTo PROC_EXIT
    End Function

    Private Sub MainConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        ' The destination comes from the ConsolePage session value, so each login can have its own
        ' console page.
        Response.Redirect(Session("ConsolePage"))
    End Sub

    Private Sub Attachments_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Attachments.Click
        Response.Redirect("ServiceRequestAttachments.aspx")
    End Sub

    Private Sub IncidentButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles IncidentButton.Click
        Response.Redirect("ServiceRequest.aspx")
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ChangeSettings.Click
        ' Logins of type "Contact" or "LDAP-Contact" go to the contact profile page; all other
        ' login types go to the standard profile page.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ChangeContactProfile.aspx")
        Else
            Response.Redirect("ChangeProfile.aspx")
        End If
    End Sub

    ''' <summary>
    ''' A new page invalidates any row highlight, because the stored index refers to a position on
    ''' the old page. The highlight and selection keys are therefore removed. The new page index is
    ''' saved for Page_Load, and the grid is rebound at once.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("HighlightedContactWorklog")
        Session.Remove("RecordLockContactWorklogID")
        Session.Remove("HighlightedContactWorklogDate")
        Session.Remove("HighlightedContactWorklogDuration")
        Session.Remove("HighlightedContactWorklogEntry")
        Session.Remove("IncidentContactWorklogEntry")
        Session.Remove("IncidentContactWorklogDuration")
        Session.Remove("IncidentContactWorklogDate")

        Session.Remove("ContactWorklogSelectionPageIndex")
        Session.Add("ContactWorklogSelectionPageIndex", DataGrid1.CurrentPageIndex)
        BindData()
    End Sub

    ''' <summary>
    ''' Responds to the button column that BindData creates with CommandName "WorklogDate_Click".
    ''' The clicked row's position on the current page is stored in session. The page then redirects
    ''' to itself, so Page_Load rebinds and highlights that row.
    ''' </summary>
    Sub DataGrid1_Click(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)
        If e.CommandName = "WorklogDate_Click" Then
            Dim tmpKeyID As String = DataGrid1.DataKeys(e.Item.ItemIndex)

            Session.Remove("HighlightedContactWorklog")
            Session.Add("HighlightedContactWorklog", e.Item.ItemIndex)

            Response.Redirect("ServiceRequestWorklog.aspx")

        End If
    End Sub

    ''' <summary>
    ''' Loads the worklogs of the locked service request into DataGrid1 and updates the paging and
    ''' count labels. Columns are aliased C1 to C5, so the same grid layout serves all three worklog
    ''' tables. Without a service request ID in session it returns and changes nothing. With error
    ''' trapping on, failures end the method silently.
    ''' </summary>
    Sub BindData()

        If Session("Tracing") = "False" Then
            On Error GoTo PROC_ERR
        End If

        Dim objRecordSet As New ADODB.Recordset
        Dim rsID As Object = Session("RecordLockServiceRequestID")
        If IsNothing(rsID) = True Then
            Exit Sub
        End If

        Dim SearchCriteria As String
        ' For incidents, only rows with a negative WorklogID are shown, which matches the negation
        ' done after each save in AddWorklog_Click.
        If Session("RecordLockPreDefinedServiceRequestType") = "Incident Request" Then SearchCriteria = "IncidentID = " & CStr(rsID) & " And WorklogID < 0"
        If Session("RecordLockPreDefinedServiceRequestType") = "Change Request" Then SearchCriteria = "ChangeID = " & CStr(rsID)
        If Session("RecordLockPreDefinedServiceRequestType") = "Requisition Request" Then SearchCriteria = "RequisitionID = " & CStr(rsID)

        Dim MaxRows As Object = Session("MaxRows")
        Dim SortByField As Object = Session("gbl_SortByField")
        Dim SortBYOrder As Object = Session("gbl_SortByOrder")

        Dim bizObject, objLoginDetails As Object
        bizObject = CreateObject("EasyAccess.biz")
        ' The aliases C1 to C5 let one set of grid columns serve the Incident, Change and
        ' Requisition tables; C1 and C4 are fetched but not displayed.
        If Session("RecordLockPreDefinedServiceRequestType") = "Incident Request" Then objRecordSet = bizObject.EAGet("IncidentWorklog", "IncidentID as C1, WorklogDate as C2, Agent as C3, HoursWorked as C4, Comments as C5", SearchCriteria, 999, "WorklogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Session("RecordLockPreDefinedServiceRequestType") = "Change Request" Then objRecordSet = bizObject.EAGet("ChangeWorklog", "ChangeID as C1, WorklogDate as C2, Agent as C3, HoursWorked as C4, Comments as C5", SearchCriteria, 999, "WorklogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Session("RecordLockPreDefinedServiceRequestType") = "Requisition Request" Then objRecordSet = bizObject.EAGet("RequisitionWorklog", "RequisitionID as C1, WorklogDate as C2, Agent as C3, HoursWorked as C4, Comments as C5", SearchCriteria, 999, "WorklogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' The recordset's total row count is kept for the "Of N" part of the count label, while
        ' the grid itself shows only one page of rows.
        Dim PageNum As Object = objRecordSet.RecordCount
        Dim adapter As New OleDbDataAdapter
        Dim DS As New DataSet


        ' This OleDbDataAdapter.Fill overload copies the rows of an ADO Recordset into a DataSet
        ' table named "Results".
        adapter.Fill(DS, objRecordSet, "Results")
        'Create Bound Columns for each field in the dataset
        'This allows recognition of the viewstate's data
        'add another bound column for each field in the select statement
        DataGrid1.Columns.Clear()

        'create a clickable column for the worklog date
        Dim BC1 As New ButtonColumn
        BC1.HeaderText = Application.Item(Session("Language") & " ID")
        ' This clickable column shows the worklog date (C2). Its CommandName must match the string
        ' DataGrid1_Click tests for, or clicks are ignored.
        BC1.DataTextField = "C2"
        BC1.CommandName = "WorklogDate_Click"
        BC1.ItemStyle.ForeColor = Color.Blue
        DataGrid1.Columns.Add(BC1)

        Dim BC2 As New BoundColumn
        BC2.HeaderText = Application.Item(Session("Language") & " Agent")
        BC2.DataField = "C3"
        DataGrid1.Columns.Add(BC2)

        Dim BC3 As New BoundColumn
        BC3.HeaderText = Application.Item(Session("Language") & " Comments")
        BC3.DataField = "C5"
        DataGrid1.Columns.Add(BC3)

        ' Comments are HTML-encoded before binding, so markup saved from the editor displays as
        ' text in the grid. Null comments are skipped, because CStr cannot convert DBNull.
        For Each CommentRow As DataRow In DS.Tables(0).Rows
            If Not IsDBNull(CommentRow("C5")) Then CommentRow("C5") = Server.HtmlEncode(CStr(CommentRow("C5")))
        Next

        DataGrid1.DataSource = DS.Tables(0)
        DataGrid1.DataBind()


        ' With no rows, the grid and page label are hidden. If the global search criteria string
        ' starts with "1=2", the count label is left blank; otherwise it shows the translated
        ' no-results phrase.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application.Item(Session("Language") & " No Search Results")
                NumFoundLabel.ForeColor = Color.White
            End If
        Else
            ' The page label shows the page number counted from 1, out of the grid's total page
            ' count.
            PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = Color.White
            DataGrid1.Visible = True

            Dim MinAllowed, MaxAllowed As Integer

            ' The range assumes 10 rows per page, which has to match the grid's page size. On page
            ' index 2, MinAllowed is 3*10-9 = 21, and with 4 rows on that page MaxAllowed is
            ' 21+4-1 = 24. The label then reads "Displaying 21-24 Of" the total count.
            MinAllowed = ((DataGrid1.CurrentPageIndex + 1) * 10) - 9
            MaxAllowed = MinAllowed + DataGrid1.Items.Count - 1

            NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & MinAllowed & "-" & MaxAllowed & " " & Application.Item(Session("Language") & " Of") & " " & PageNum
            NumFoundLabel.ForeColor = Color.White
        End If

        'close the file and dispose of the variables
        adapter.Dispose()
        ' The adapter is disposed and the data object reference released once the grid is bound.
        bizObject = Nothing

PROC_EXIT:
        Exit Sub

PROC_ERR:
        GoTo PROC_EXIT
    End Sub

    Private Sub SearchButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SearchButton.Click
        Response.Redirect("ServiceRequestSearch.aspx")
    End Sub

    Private Sub LinkButton2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LinkButton2.Click
        'clear these ids to avoid unintended record lock issues.
        Session.Remove("OpenIncidentRedirect")
        ' The flag is removed and then added again, so that exactly one OpenIncidentRedirect entry
        ' with the value "True" exists before the redirect.
        Session.Add("OpenIncidentRedirect", "True")
        Response.Redirect("ServiceRequestSearch.aspx")

    End Sub

    Private Sub LinkButton3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LinkButton3.Click
        'clear these ids to avoid unintended record lock issues.
        Session.Remove("StartNewIncident")
        ' StartNewIncident is set to "True" the same way before moving to the service request
        ' page.
        Session.Add("StartNewIncident", "True")
        Response.Redirect("ServiceRequest.aspx")
    End Sub

    ''' <summary>
    ''' Removing RecordLockWorklogID makes the next save in the Incident and Requisition branches
    ''' insert a new row. The input fields and the session copies of a highlighted worklog are
    ''' cleared together.
    ''' </summary>
    Private Sub ClearWorklog_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ClearWorklog.Click
        'clear these ids to avoid unintended record lock issues.
        Session.Remove("RecordLockWorklogID")

        'reset worklog field to blank
        Session.Remove("HighlightedWorklogEntry")
        FreeTextBox1.Text = ""
        Session.Remove("HighlightedWorklogDate")
        WorklogDate.Text = ""
        Session.Remove("HighlightedWorklogDuration")
        WorklogDuration.Text = ""
        Session.Remove("HighlightedWorklog")
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ChangePassword.Click

        If Session("Tracing") = "False" Then
            On Error GoTo PROC_ERR
        End If

        ' The redirect sits inside the error trap, so a failure ends the handler silently when
        ' Tracing is "False".
        Response.Redirect("ChangePassword.aspx")

PROC_EXIT:
        Exit Sub
PROC_ERR:
        GoTo PROC_EXIT
    End Sub

    Private Sub HelpLink_Click(ByVal sender As Object, ByVal e As EventArgs) Handles HelpLink.Click
        ' The Help link always goes to the shared help console page, whichever request type is
        ' locked.
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
