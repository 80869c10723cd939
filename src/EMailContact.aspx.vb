''' <summary>
''' Serves a form that lets a user who is not a contact e-mail the contact of the incident held in
''' session, with files attached, and then records the message in the incident's work log. Page_Load
''' fills the form from session values and the agent's stored address. BindData lists this
''' incident's pending attachment rows. AddAttachment saves uploads to disk and registers them, and
''' DataGrid1_Click displays, downloads or deletes them. SendFeedback_Click attaches the pending
''' rows, sends through SMTP, writes the work log entry and clears the pending marker. The grid, the
''' send step and the upload step all use Comments = 'EMail Contact Attachment' and the folder
''' AttachmentUNC\i&lt;incident ID&gt;\ to find the same files.
''' </summary>
Public Class EMailContact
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

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'BEGIN INCLUDE: CODE_TO_TRACE_PAGE
        Dim ErrorSource As String
        'If the code is running live turn on error handling.
        If Session("Tracing") = "False" Then
            ' When Tracing is exactly "False", any runtime error jumps to Err_Handler at the end
            ' of the method, which ends it silently. With any other value, errors propagate
            ' normally so they can be seen.
            On Error GoTo Err_Handler
        End If

        'END INCLUDE: CODE_TO_TRACE_PAGE

        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            ' Users who logged in as "Contact" or "LDAP-Contact" never see this form. Redirect
            ' ends the response, so nothing below runs for them.
            Response.Redirect(Session("ConsolePage"))
        End If

        'BEGIN INCLUDE: CODE_TO_SET_LCID
        'Read the LCID from the session object and assign it to the current thread
        If (Not IsNothing(Session("LCID"))) AndAlso (Session("LCID") <> 0) Then
            ' A missing or zero LCID keeps the default culture. Otherwise the stored value drives
            ' how dates and numbers are formatted for the rest of the request.
            Session.LCID = Session("LCID")
        End If
        'END INCLUDE: CODE_TO_SET_LCID

        ErrorMessage.Text = ""

        Dim LoginID As String
        Dim Recordset As New ADODB.Recordset
        Dim EMailComp As Object

        LoginID = Session("LoginID")
        If Not (LoginID Is Nothing) Then
            If Not Page.IsPostBack Then

                Dim AgentCriteriaString As String
                ' Single quotes are doubled so an ID such as O'Neil yields AgentID = 'O''Neil' and
                ' stays one string literal inside the criteria.
                AgentCriteriaString = "AgentID = '" & Replace(LoginID, "'", "''") & "'"

                EMailComp = CreateObject("EasyAccess.biz")
                ' The arguments are the table, the columns, the criteria, a row limit of 200 and
                ' the sort field, followed by the caller's login type, login ID and session ID,
                ' which every EAGet, EASave and EASQL call on this page also passes.
                Recordset = EMailComp.EAGet("Agents", "*", AgentCriteriaString, 200, "AgentID", Session("LoginType"), Session("LoginID"), Session.SessionID)

                ' If no agent row matches, the method returns here. The form fields below are not
                ' filled and BindData is not called on that request.
                If Recordset.EOF Then
                    Recordset.Close()
                    EMailComp = Nothing
                    Exit Sub
                End If

                ' A NULL EmailAddress leaves the From box as it was, so the user must type an
                ' address before SendFeedback_Click accepts the form.
                If Not (IsDBNull(Recordset.Fields("EmailAddress").Value)) Then Name.Text = Recordset.Fields("EmailAddress").Value
                Recordset.Close()
                EMailComp = Nothing
            End If
        End If

        ' Values come only from session on the first load. On postbacks the fields keep what the
        ' user typed.
        If Not Page.IsPostBack Then
            EMailAddress.Text = Session("IncidentEMail")
            Subject.Text = "Request #" & Session("RecordLockIncidentID")
            FreeTextBox1.Text = Session("IncidentSummary")
            EMailContactLabel.Text = "E-Mail Contact " & Session("IncidentFirstName") & " " & Session("IncidentLastName")
        End If

        ' The Back button shows the incident number whenever one is held in session. Translate may
        ' later replace this text with the translated "Go Back".
        If Not IsNothing(Session("RecordLockIncidentID")) Then
            GoBack.Text = "Back to Request " & Session("RecordLockIncidentID")
        End If

        'BEGIN TRANSLATION CODE
        If (Session("Language") <> "English") And (Not Page.IsPostBack) Then Call Translate()
        'END TRANSLATION CODE

        'Bind the data to the datagrid
        Call BindData()

' Target of On Error GoTo. Reaching it by falling through or by an error ends the method with no
' message.
Err_Handler:
    End Sub

#Region "Translate"
    ''' <summary>
    ''' Each Application key is the session language, a space and the English phrase. For example,
    ''' language "French" reads the key "French From". A missing key gives Nothing and the control's
    ''' text becomes empty.
    ''' </summary>
    Private Sub Translate()
        'Set the label
        EMailContactLabel.Text = Application(Session("Language") & " E-Mail Contact")
        YourNameLabel.Text = Application(Session("Language") & " From")
        EMailAddressLabel.Text = Application(Session("Language") & " To")
        Label1.Text = Application(Session("Language") & " CC")
        Label2.Text = Application(Session("Language") & " BCC")
        YourPhoneNumberLabel.Text = Application(Session("Language") & " Subject")
        FeedbackTextLabel.Text = Application(Session("Language") & " Body")

        MainConsole.Text = Application(Session("Language") & " Main Console")
        HelpLink.Text = Application(Session("Language") & " Help")
        LinkButton2.Text = Application(Session("Language") & " My Open Incidents")
        LinkButton1.Text = Application(Session("Language") & " Priority 1 Incidents")
        LinkButton3.Text = Application(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application(Session("Language") & " Change My Password")
        StartNewIncident.Text = Application(Session("Language") & " Start New Incident")
        GoBack.Text = Application(Session("Language") & " Go Back")
        Logout.Text = Application(Session("Language") & " Logout")

        'Set the button 
        SendFeedback.Text = Application(Session("Language") & " Send E-mail")
    End Sub
#End Region

#Region "Navigation"
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        'BEGIN INCLUDE: CODE_TO_TRACE_PAGE
        Dim ErrorSource As String
        'If the code is running live turn on error handling.
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        'END INCLUDE: CODE_TO_TRACE_PAGE

        Response.Redirect("ChangePassword.aspx")
Err_Handler:
    End Sub

    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        ' Search.aspx is sent to the open-incidents view with the Priority 1 flag forced off. Each
        ' flag is removed before it is added so only one value is held.
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")

        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "False")

        'Clear the session variables for the pager.
        'If this is not done, you end up on the last page of the datagrid.
        'The pager will start at page 0 when this variable is not populated.
        Session.Remove("SearchDatagridPage")

        Response.Redirect("Search.aspx")
    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        ' Only the Priority 1 flag is set here. OpenIncidentRedirect and the saved grid page keep
        ' whatever earlier pages stored.
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Response.Redirect("Search.aspx")
    End Sub

    ''' <summary>
    ''' Incident.aspx reads the "True" flag to start a blank incident rather than reload the one in
    ''' session.
    ''' </summary>
    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        'Remove the variable in session if it exists
        Session.Remove("StartNewIncident")
        'Flag that a new incident is being started
        Session.Add("StartNewIncident", "True")

        Response.Redirect("Incident.aspx")
    End Sub

    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
        ' Only the exact login type "Contact" gets the message box. Other types, including
        ' "LDAP-Contact", go on to ChangeProfile.aspx.
        If Session("LoginType") = "Contact" Then
            Response.Write("<script language=""vbscript"">" & "MsgBox(""Only Agents can change their profile."")" & "</script>")
            Exit Sub
        End If
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub GoBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GoBack.Click
        ' The three request modules map to page names whose casing differs from the module name.
        ' Any other module goes to <module>.aspx. Because each Redirect ends the response, the
        ' first match wins.
        If Session("EMailContactEAModule") = "FaxRequest" Then Response.Redirect("FaxRequest.aspx")
        If Session("EMailContactEAModule") = "EmailRequest" Then Response.Redirect("EMailRequest.aspx")
        If Session("EMailContactEAModule") = "PhoneRequest" Then Response.Redirect("PhoneRequest.aspx")
        Response.Redirect(Session("EMailContactEAModule") & ".aspx")
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        'BEGIN INCLUDE: CODE_TO_TRACE_PAGE
        Dim ErrorSource As String
        'If the code is running live turn on error handling.
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        'END INCLUDE: CODE_TO_TRACE_PAGE


        Session.Abandon()
        ' The session is abandoned before the redirect, so Login.aspx starts without any of this
        ' user's session values.
        Response.Redirect("Login.aspx")
Err_Handler:
    End Sub
#End Region

#Region "Add/Update"
    ''' <summary>
    ''' The steps run in order: check the form, build the message, add attachments, read the SMTP
    ''' server, send, log to the work log, clear the attachment markers and redirect. An error at
    ''' any step jumps to Err_Handler, and the steps after it are skipped.
    ''' </summary>
    Private Sub SendFeedback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SendFeedback.Click
        'BEGIN INCLUDE: CODE_TO_TRACE_PAGE
        Dim ErrorSource As String
        'If the code is running live turn on error handling.
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        'END INCLUDE: CODE_TO_TRACE_PAGE


        Dim Recordset As ADODB.Recordset
        Dim ReturnValue As Object
        Dim CurrentDateTime As Date
        Dim FormattedDateTime, FormattedTodaysDate As String

        Dim i As Integer
        Dim strEmail, strSubject, strBody, strCC, strBCC As String
        Dim strAttachments(255) As Object
        Dim olApp As Object

        Dim EMailComp As Object
        Dim strSQL As String

        Dim WorkLogDataset As DataSet

        Dim EMailMessage As New System.Web.Mail.MailMessage

        ' Whitespace-only addresses count as empty. A VBScript message box is written into the
        ' response and nothing is sent.
        If Trim(Name.Text) = "" Then
            Response.Write("<script language=""vbscript"">" & "MsgBox(""Please enter the from E-Mail Address."")" & "</script>")
            Exit Sub
        End If
        If Trim(EMailAddress.Text) = "" Then
            Response.Write("<script language=""vbscript"">" & "MsgBox(""Please enter the To E-Mail Address."")" & "</script>")
            Exit Sub
        End If

        strEmail = EMailAddress.Text
        ' The To field is passed as typed, so any separators the user entered go straight to the
        ' mail component.
        EMailMessage.To = strEmail

        If Name.Text = "" Then
            EMailMessage.From = ""
            Name.Enabled = True
        Else
            EMailMessage.From = Name.Text
        End If

        EMailMessage.Subject = Subject.Text
        ' The editor's HTML is wrapped in html and body tags, and BodyFormat is set to Html below
        ' so the markup is rendered rather than shown as text.
        EMailMessage.Body = "<html><body>" & FreeTextBox1.Text & "</body></html>"

        EMailMessage.Cc = CC.Text
        EMailMessage.Bcc = BCC.Text
        EMailMessage.BodyFormat = Web.Mail.MailFormat.Html

        EMailComp = CreateObject("BizClass.NET")
        ' This finds the rows that AddAttachment registered for this incident and that are still
        ' marked as pending. FileName holds the full disk path AttachmentUNC\i<id>\<name>, so each
        ' value can be given straight to MailAttachment.
        WorkLogDataset = EMailComp.EAGet("Attachments", "FileName", "EAModule='Incident' and Comments = 'EMail Contact Attachment' and EAModuleID = " & Session("RecordLockIncidentID"), 9999, "FileName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Dim wRow As DataRow
        For Each wRow In WorkLogDataset.Tables(0).Rows
            'Attach each file that was added for this e-mail
            EMailMessage.Attachments.Add(New Web.Mail.MailAttachment(wRow("FileName").ToString))
        Next
        WorkLogDataset.Dispose()
        EMailComp = Nothing

        EMailComp = CreateObject("EasyAccess.biz")
        Recordset = EMailComp.EAGet("EMailSettings", "*", "EMailSettingsID = 1", 1, "EMailSettingsID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' Without the settings row with ID 1, the method returns here and the message is never
        ' sent.
        If Recordset.EOF Then Recordset.Close() : Exit Sub
        Recordset.MoveFirst()
        ' SmtpServer is a shared setting for the whole application, so this value applies to every
        ' later send in the process. A NULL column leaves the previous value in place.
        If Not (IsDBNull(Recordset.Fields("SMTPServer").Value)) Then System.Web.Mail.SmtpMail.SmtpServer = Recordset.Fields("SMTPServer").Value
        Recordset.Close()
        EMailComp = Nothing

        ' Send runs before any database write. A failed send therefore leaves the attachment
        ' markers and the work log untouched, and the user can retry.
        System.Web.Mail.SmtpMail.Send(EMailMessage)

        ' A work log entry is written only when the calling module is "Incident" and the incident
        ' ID in session is numeric.
        If Session("EMailContactEAModule") = "Incident" Then
            If (Not IsNothing(Session("RecordLockIncidentID"))) Then
                If IsNumeric(Session("RecordLockIncidentID")) Then
                    ' EASave takes an array of "Field = value" strings. Text values are quoted,
                    ' and quotes inside user text are doubled. Indexes 0 to 8 are filled and the
                    ' rest of the 256 slots stay empty.
                    strAttachments(0) = "IncidentID = '" & Session("RecordLockIncidentID") & "'"
                    strAttachments(1) = "Comments = 'E-Mail sent to " & Replace(EMailAddress.Text, "'", "''") & " by " & Replace(Session("LoginID"), "'", "''") & ":" & vbLf & vbCr & "<html><body>" & Replace(FreeTextBox1.Text, "'", "''") & "</body></html>'"
                    strAttachments(2) = "HoursWorked = " & "0"
                    '2009-11-14 11:02:09.060
                    CurrentDateTime = Now()
                    ' Parts are joined without zero padding, so nine past nine in the morning
                    ' gives "9:9" rather than "09:09". WorkLogDate stops at minutes, while
                    ' CreateDate below also carries seconds.
                    FormattedDateTime = Year(CurrentDateTime) & "-" & Month(CurrentDateTime) & "-" & Day(CurrentDateTime) & " " & Hour(CurrentDateTime) & ":" & Minute(CurrentDateTime)
                    strAttachments(3) = "WorkLogDate = '" & FormattedDateTime & "'"
                    strAttachments(4) = "Agent = '" & Replace(Session("LoginID"), "'", "''") & "'"

                    FormattedTodaysDate = ""
                    Dim dtNow As Date = Date.Now
                    FormattedTodaysDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

                    strAttachments(5) = "CreateDate = '" & Trim(FormattedTodaysDate) & "'"
                    strAttachments(6) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
                    strAttachments(7) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
                    strAttachments(8) = "LastModifiedDate = '" & Trim(FormattedTodaysDate) & "'"

                    EMailComp = CreateObject("EasyAccess.biz")
                    ' WorkLogID is the key column. The return value is not checked, so a failed
                    ' save is not reported.
                    ReturnValue = EMailComp.EASave("IncidentWorkLog", "WorkLogID", strAttachments, Session("LoginType"), Session("LoginID"), Session.SessionID)

                    EMailComp = Nothing
                End If
            End If
        End If

        ' Blanking Comments removes these rows from the 'EMail Contact Attachment' filter. The
        ' grid stops listing them, and a later e-mail will not attach them again. The files and
        ' rows themselves stay.
        strSQL = "Update Attachments set Comments = '' where EAModuleID = " & Session("RecordLockIncidentID") & " And EAModule = 'Incident' and Comments = 'EMail Contact Attachment'"

        EMailComp = CreateObject("EasyAccess.Biz")
        ReturnValue = EMailComp.EASQL(strSQL, Session("LoginType"), Session("LoginID"), Session.SessionID)
        EMailComp = Nothing


        'Redirect the user to the appropriate page depending on the
        'value in Session.
        'e.g. <ModuleType> Contact will go to <ModuleType>Contact.aspx
        Response.Redirect(Session("EMailContactEAModule") & ".aspx")

        'BEGIN INCLUDE: CODE_TO_TRACE_PAGE
        Exit Sub
' Response.Redirect above ends the request with a ThreadAbortException, which also lands here. The
' type test keeps that normal exit from showing the failure message.
Err_Handler:
        'END INCLUDE: CODE_TO_TRACE_PAGE
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">" & "MsgBox "" The e-mail could not be sent. "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
    End Sub

#End Region

#Region "Linkbuttons"
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        Response.Redirect(Session("ConsolePage"))
    End Sub

    Private Sub SiteFeedback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SiteFeedback.Click
        Response.Redirect("Feedback.aspx")
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub
#End Region

#Region "Datagrid Sorting and Paging"
    ''' <summary>
    ''' Clicking the column already in session flips its order between Asc and Desc. Clicking a
    ''' different column keeps the current order and only changes the column.
    ''' </summary>
    Sub SortResults(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs)
        'BEGIN INCLUDE: CODE_TO_TRACE_PAGE
        Dim ErrorSource As String
        'If the code is running live turn on error handling.
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        'END INCLUDE: CODE_TO_TRACE_PAGE

        'If the field clicked on the datagrid header is
        'the one in session, this field has been clicked on before.
        If Session("SearchSortColumn") = e.SortExpression Then
            ' Any stored value other than "Desc", including "Asc", becomes "Desc".
            If Session("SearchSortOrder") = "Desc" Then
                'If the sort order is currently DESC, change it to ASC
                Session.Remove("SearchSortOrder")
                Session.Add("SearchSortOrder", "Asc")
            Else
                'Otherwise change it to DESC
                Session.Remove("SearchSortOrder")
                Session.Add("SearchSortOrder", "Desc")
            End If
        End If

        'Reload the session variables
        Session.Remove("SearchSortColumn")
        ' The column is stored after the comparison above, because that comparison must see the
        ' previous click's column.
        Session.Add("SearchSortColumn", e.SortExpression)

        'Reset the Column Number variable if necessary
        Session.Remove("SearchSortColumnNumber")
        ' The column number is kept only for IncidentID, and set to 0. For any other column it is
        ' left removed until BindData puts back the default 0.
        If Session("SearchSortColumn") = "IncidentID" Then
            Session.Add("SearchSortColumnNumber", 0)
        End If

        'Call the BindData method again with the updated session variables
        'to sort the results.
        BindData()

Err_Handler:
        'END INCLUDE: CODE_TO_TRACE_PAGE
    End Sub
#End Region

#Region "DataGrid_Click"
    ''' <summary>
    ''' Cell indexes follow the column order built in BindData: 0 AttachmentID (hidden), 1 file
    ''' name, 2 hidden file name, 3 Display, 4 Save, 5 Delete, 6 Yes, 7 No. Each branch tests its
    ''' own CommandName.
    ''' </summary>
    Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        Dim ErrorSource As String

        'When the datagrid is clicked, find out which column is clicked
        'and also which ID it is on.

        Dim ColumnNumber, RowNumber As Integer
        Dim AttachmentPath, AttachmentSelected, AttachmentUNC, ValueToDelete, Status, AttachmentID_Selected As String
        Dim EMailComp As Object
        Dim ReturnValue, ID_Selected As String
        Dim CurrentDBTimestamp As Date
        Dim Content As Object
        Dim FullFileName As String


        'Store the user's DBtimestamp before we overwrite it in the IncidentSave.asp page.
        CurrentDBTimestamp = Application("IncidentDBTimestamp")

        'Based on what field and what row the user clicked,
        'you can now display the appropriate record or update it,
        'or delete it.
        If e.CommandName = "Display_Click" Then
            ' Cell 1 holds the bare file name, because BindData strips the folder prefix from that
            ' cell after binding.
            AttachmentID_Selected = Datagrid1.DataKeys(e.Item.ItemIndex)
            AttachmentSelected = e.Item.Cells(1).Text
            If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

            If Len(AttachmentSelected) = 0 Then
                ErrorMessage.Text = "<script language=""vbscript"">" & "MsgBox """ & Application(Session("Language") & " Please select an Attachment to display.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            End If

            ID_Selected = Session("AttachmentSelected")
            ' The browser URL is AttachmentURL/i<incident ID>/<name>, which mirrors the disk
            ' folder that AddAttachment writes to.
            AttachmentPath = Session("AttachmentURL") & "/i" & Session("RecordLockIncidentID") & "/" & AttachmentSelected
            Response.Write("<script language='JavaScript'>" & vbLf)
            ' Backslashes, single quotes and "<" are escaped so the path stays inside the
            ' JavaScript string literal and cannot close the script block.
            Response.Write("window.open('" & Replace(Replace(Replace(AttachmentPath, "\", "\\"), "'", "\'"), "<", "\x3C") & "')" & vbLf)
            Response.Write("</script>" & vbLf)

        End If

        ' Rebinding disables the Yes and No cells again, which cancels a pending delete.
        If e.CommandName = "No_Click" Then
            Call BindData()
        End If

        If e.CommandName = "Delete_Click" Then

            ' Delete only arms the confirmation: Yes and No become clickable and Delete is
            ' disabled. Nothing is removed until Yes_Click.
            Datagrid1.Items(e.Item.ItemIndex).Cells(6).Enabled = True
            Datagrid1.Items(e.Item.ItemIndex).Cells(7).Enabled = True
            Datagrid1.Items(e.Item.ItemIndex).Cells(5).Enabled = False

        End If

        'If the user clicked on yes on the delete file, then
        'run the delete attachment event.
        If e.CommandName = "Yes_Click" Then
            AttachmentID_Selected = Datagrid1.DataKeys(e.Item.ItemIndex)
            AttachmentSelected = e.Item.Cells(1).Text
            ID_Selected = Session("RecordLockIncidentID")
            ' The name must be one plain file name, so it cannot point outside the incident
            ' folder.
            If Not IsPlainFileName(AttachmentSelected) Then
                ErrorMessage.Text = "<script language=""vbscript"">" & "MsgBox """ & Application(Session("Language") & " Please select an Attachment to delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            End If
            ' The criteria match the full stored path, built the same way AddAttachment builds it,
            ' so only this incident's row for this name is deleted.
            ValueToDelete = "EAModule = 'Incident' And EAModuleID = " & ID_Selected & " and Filename = '" & Replace(Session("AttachmentUNC") & "\i" & Session("RecordLockIncidentID") & "\" & AttachmentSelected, "'", "''") & "'"
            Try
                ' A missing folder is ignored so the database row is still removed. Any other
                ' failure shows the message and keeps the row, so the grid stays in line with the
                ' disk.
                System.IO.File.Delete(Session("AttachmentUNC") & "\i" & Session("RecordLockIncidentID") & "\" & AttachmentSelected)
            Catch ex As System.IO.DirectoryNotFoundException
            Catch ex As System.Exception
                ErrorMessage.Text = "<script language=""vbscript"">" & "MsgBox """ & Application(Session("Language") & " Please select an Attachment to delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            End Try
            EMailComp = CreateObject("BizClass.NET")
            ' EADelete runs on the BizClass.NET object, the same component that lists and saves
            ' attachment rows.
            Status = EMailComp.EADelete("Attachments", ValueToDelete, Session("LoginType"), Session("LoginID"), Session.SessionID)
            EMailComp = Nothing
            Call BindData()

        End If

        'Save the file to the user's disk
        If e.CommandName = "Save_Click" Then
            AttachmentID_Selected = Datagrid1.DataKeys(e.Item.ItemIndex)
            AttachmentSelected = e.Item.Cells(1).Text
            ' Names that fail the plain-name check end the click silently, with no message.
            If Not IsPlainFileName(AttachmentSelected) Then Exit Sub

            AttachmentPath = Session("AttachmentUNC") & "/i" & Session("RecordLockIncidentID") & "/" & AttachmentSelected

            'always try to treat this as an HTML file first
            If UCase(Microsoft.VisualBasic.Right(AttachmentSelected, 4)) = "HTML" Then
                ' The test compares the last four characters without regard to case, so
                ' "page.html" is sent as text/plain while "page.htm" and "a.pdf" are sent as
                ' application/octet-stream.
                Response.ContentType = "text/plain"
            Else
                Response.ContentType = "application/octet-stream"
            End If
            Response.AddHeader("Content-Disposition", "attachment; filename=""" & AttachmentSelected & """")

            'flush content
            Response.ClearHeaders()
            ' ClearHeaders removes the Content-Disposition header set just above, which is why the
            ' content type and header are set again below.
            Response.ClearContent()
            Response.Clear()

            'always try to treat this as an HTML file first
            If UCase(Microsoft.VisualBasic.Right(AttachmentSelected, 4)) = "HTML" Then
                Response.ContentType = "text/plain"
            Else
                Response.ContentType = "application/octet-stream"
            End If
            Response.AddHeader("Content-Disposition", "attachment; filename=""" & AttachmentSelected & """")

            Response.Flush()
            ' The file is read from the disk path under AttachmentUNC, not from the browser URL
            ' used by Display.
            Response.WriteFile(AttachmentPath)
            ' End stops the request after the file, so no page markup is appended to the download.
            Response.End()
        End If

    End Sub

    ''' <summary>
    ''' Returns False for Nothing, empty, "." and "..", and for any name containing a character that
    ''' is invalid in file names. That set includes the directory separators, so "..\x" or "a/b"
    ''' fails.
    ''' </summary>
    Private Function IsPlainFileName(ByVal FileName As String) As Boolean
        If FileName Is Nothing OrElse FileName.Length = 0 Then Return False
        If FileName = "." OrElse FileName = ".." Then Return False
        Return FileName.IndexOfAny(System.IO.Path.GetInvalidFileNameChars()) < 0
    End Function
#End Region

#Region "BindData"
    ''' <summary>
    ''' BindData rebuilds all grid columns and rebinds them on each call, so the column order here
    ''' is what the cell indexes in DataGrid1_Click depend on.
    ''' </summary>
    Sub BindData()
        'BEGIN INCLUDE: CODE_TO_TRACE_PAGE
        Dim ErrorSource As String
        'If the code is running live turn on error handling.
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        'END INCLUDE: CODE_TO_TRACE_PAGE


        Dim Dataset As DataSet
        Dim CriteriaString As String
        Dim RowsNumber, MaxRows As Object
        Dim SortByField, SortByOrder As Object
        Dim bcDelete As New System.Web.UI.WebControls.ButtonColumn
        Dim bcYes As New System.Web.UI.WebControls.ButtonColumn
        Dim bcDisplay As New System.Web.UI.WebControls.ButtonColumn
        Dim bcSave As New System.Web.UI.WebControls.ButtonColumn
        Dim bcNo As New System.Web.UI.WebControls.ButtonColumn
        Dim EMailComp As Object
        Dim FirstBoundColumn, AttachmentFolder As String
        Dim ReturnValue As Object

        'Set the default criteria on the recordset

        CriteriaString = Session("gbl_IncidentSearchCriteriaString")
        'Set Max rows in the recordset from the web config
        MaxRows = Session("MaxRows")
        '   Generate the data
        SortByField = Session("gbl_IncidentSortByField")
        SortByOrder = Session("gbl_IncidentSortByOrder")

        If Len(Trim(SortByField)) = 0 Then SortByField = "Incident "
        If Len(Trim(SortByOrder)) = 0 Then SortByField = "Desc "
        ' These defaults are for the sort handler. They are added only when missing, so a choice
        ' made earlier survives.
        If IsNothing(Session("SearchSortOrder")) Then Session.Add("SearchSortOrder", "Desc")
        If IsNothing(Session("SearchSortColumn")) Then Session.Add("SearchSortColumn", "ItemID")
        If IsNothing(Session("SearchSortColumnNumber")) Then Session.Add("SearchSortColumnNumber", 0)

        Dim Counter As Integer
        Dim Counter2 As Integer
        Dim i As Integer
        Dim ReturnedValue, [Type] As String
        Const StandardDisplayText As String = "Select and Save the file to your Disk or click on Display to open the file."

        ' The listing uses the same incident and marker filter as the send step, so the grid shows
        ' exactly what SendFeedback_Click would attach.
        CriteriaString = " EAModule = 'Incident' and EAModuleID = " & Session("RecordLockIncidentID") _
            & " And Comments = 'EMail Contact Attachment'"

        ' This is the 1-based position just after the folder prefix. For an AttachmentUNC of 10
        ' characters and incident 42, the prefix "\i42\" adds 5, so the position is 16. The SQL
        ' substring from 16 then yields only the file name in "Display <name>?".
        Dim startsIdx As Integer = Len(Session("AttachmentUNC") & "\i" & Session("RecordLockIncidentID") & "\") + 1

        EMailComp = CreateObject("BizClass.NET")
        ' The label columns ('Delete?', 'Save?', 'Yes', 'No') are constants in the query, so each
        ' row gets its own button text. MaxRows from session limits the row count.
        Dataset = EMailComp.EAGet("Attachments", "AttachmentID, FileName, " _
            & "'Display ' + substring(Filename, " & startsIdx & ", 255) + '?' as DisplayAttachment, " _
            & "'Delete?' as DeleteFile, 'Save?' as SaveFile, 'Yes' as Yes, 'No' as No", CriteriaString, _
             MaxRows, "AttachmentID", Session("LoginType"), Session("LoginID"), Session.SessionID)

        'BEGIN INCLUDE: CODE_TO_BIND_DATAGRID

        Datagrid1.Columns.Clear()

        ' Create the button column.
        Dim AttachmentID As New System.Web.UI.WebControls.ButtonColumn
        ' Columns are cleared and added back in this fixed order. Moving or inserting a column
        ' shifts the cell indexes that DataGrid1_Click and the loop below use.
        AttachmentID.HeaderText = "AttachmentID "
        AttachmentID.DataTextField = "AttachmentID"
        AttachmentID.CommandName = "IncidentID_Click"
        AttachmentID.Visible = False
        AttachmentID.ItemStyle.ForeColor = System.Drawing.Color.Blue
        Datagrid1.Columns.Add(AttachmentID)

        Dim FileName As New System.Web.UI.WebControls.BoundColumn
        FileName.HeaderText = "Financial Statement(s)"
        FileName.DataField = "FileName"
        Datagrid1.Columns.Add(FileName)

        Dim FileNameHidden As New System.Web.UI.WebControls.BoundColumn
        FileNameHidden.HeaderText = "filename"
        FileNameHidden.DataField = "FileName"
        FileNameHidden.Visible = False
        Datagrid1.Columns.Add(FileNameHidden)

        bcDisplay.HeaderText = "Display?"
        bcDisplay.DataTextField = "DisplayAttachment"
        bcDisplay.CommandName = "Display_Click"
        bcDisplay.ItemStyle.ForeColor = System.Drawing.Color.Blue
        Datagrid1.Columns.Add(bcDisplay)

        bcSave.HeaderText = "Save?"
        bcSave.DataTextField = "SaveFile"
        bcSave.CommandName = "Save_Click"
        bcSave.ItemStyle.ForeColor = System.Drawing.Color.Blue
        Datagrid1.Columns.Add(bcSave)

        bcDelete.HeaderText = "Delete?"
        bcDelete.DataTextField = "DeleteFile"
        bcDelete.CommandName = "Delete_Click"
        bcDelete.ItemStyle.ForeColor = System.Drawing.Color.Blue
        Datagrid1.Columns.Add(bcDelete)


        bcYes.HeaderText = "Yes"
        bcYes.DataTextField = "Yes"
        bcYes.CommandName = "Yes_Click"
        bcYes.ItemStyle.ForeColor = System.Drawing.Color.Blue
        Datagrid1.Columns.Add(bcYes)

        bcNo.HeaderText = "No"
        bcNo.DataTextField = "No"
        bcNo.CommandName = "No_Click"
        bcNo.ItemStyle.ForeColor = System.Drawing.Color.Blue
        Datagrid1.Columns.Add(bcNo)

        Datagrid1.DataSource = Dataset.Tables(0)
        ' DataBind creates the grid items, and the cell edits below need those items to exist.
        Datagrid1.DataBind()

        ReturnValue = Dataset.Tables(0).Rows.Count
        ' An empty result resets the stored grid page to 0, so a stale page index is never applied
        ' to an empty list.
        If ReturnValue = 0 Then
            'If rowsreturned = 0 and If this is the first time loading the datagrid
            'clear the order by fields and the datagrid pager page variable.
            Session.Remove("SearchDatagridPage")
            Session.Add("SearchDatagridPage", 0)
        End If

        'I do this check so I can come back to my saved page in the datagrid.
        If Not IsNothing(Session("SearchDatagridPage")) Then
            'Assign the datagrid's page to the one from the session variable.
            Datagrid1.CurrentPageIndex = Session("SearchDatagridPage")
        End If


        ' An empty grid is hidden rather than shown with only headers.
        If Datagrid1.Items.Count = 0 Then
            Datagrid1.Visible = False
        Else
            Datagrid1.Visible = True
            Dim dgPageIndex As Integer = Datagrid1.CurrentPageIndex
            Dim dgRecordCount As Integer = Datagrid1.Items.Count
            Dim intStart As Integer = ((dgPageIndex + 1) * 20) - 19
            Dim intEnd As Integer = intStart + (dgRecordCount - 1)
        End If

        EMailComp = Nothing
        Dataset.Dispose()

        'Remove the attachment folder from the grid.
        For Counter = 0 To Datagrid1.Items.Count - 1
            AttachmentFolder = Session("RecordLockIncidentID")
            ' Removing the prefix AttachmentUNC\i<id>\ leaves the bare name, for example just
            ' "a.pdf". DataGrid1_Click reads cell 1 later as that name.
            Datagrid1.Items(Counter).Cells(1).Text = Replace(Datagrid1.Items(Counter).Cells(1).Text, Session("AttachmentUNC") & "\i" & AttachmentFolder & "\", "")
            ' Yes and No stay disabled until Delete_Click enables them for a single row.
            Datagrid1.Items(Counter).Cells(6).Enabled = False
            Datagrid1.Items(Counter).Cells(7).Enabled = False
        Next

Err_Handler:
        'END INCLUDE: CODE_TO_TRACE_PAGE
    End Sub
#End Region

#Region "Add Attachment"

    ''' <summary>
    ''' Saves the upload to AttachmentUNC\i&lt;incident ID&gt;\&lt;name&gt; and registers it with
    ''' the pending-e-mail marker. It then refreshes the grid and writes an audit row when auditing
    ''' is enabled.
    ''' </summary>
    Protected Sub AddAttachment_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddAttachment.Click
        'BEGIN INCLUDE: CODE_TO_TRACE_PAGE
        Dim ErrorSource, ThumbnailAttachmentPath As String
        'If the code is running live turn on error handling.
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        'END INCLUDE: CODE_TO_TRACE_PAGE

        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

        Dim ReturnValue, AttachmentFolder As String
        Dim EMailComp As Object
        Dim FullFileName As String
        Dim AuditComp As Object
        Dim ReplaceMe As Integer

        Dim String1, String2, String3 As String

        ' Without an incident in session there is no folder ID or EAModuleID, so the upload is
        ' refused.
        If IsNothing(Session("RecordLockIncidentID")) Then
            ErrorMessage.Text = "<script language=""vbscript"">" & "MsgBox """ & Application(Session("Language") & " You must be updating an Incident to save an Attachment. Please save this Incident first.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' An empty posted name means no file was chosen in the browse box.
        If FileInput.PostedFile.FileName = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">" & "MsgBox """ & Application(Session("Language") & " Please select a file to attach by clicking the Browse button.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        String1 = FileInput.PostedFile.FileName

        'Remove everything up to the last backslash in the posted file name
        String2 = Replace(String1, "/", "\")
        ' Each pass cuts everything up to the first backslash. For "C:\docs\a.txt" this gives
        ' "docs\a.txt" and then "a.txt". The last pass finds no backslash, so InStr gives 0, Mid
        ' from 1 keeps "a.txt" and the loop ends.
        ReplaceMe = 1
        Do Until ReplaceMe = 0
            ReplaceMe = InStr(String2, "\")
            String2 = Mid(String2, ReplaceMe + 1)
        Loop
        ' The check runs on the bare name, before any file or folder is touched.
        If IsBlockedAttachment(String2) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""This type of file cannot be attached."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        String3 = Server.MapPath(".")

        AttachmentFolder = Session("RecordLockIncidentID")
        ' This path is both where the file is written and the FileName value stored in the row.
        ' Later deletes and sends depend on that exact form.
        String1 = Session("AttachmentUNC") & "\i" & AttachmentFolder & "\" & String2

        ' An existing file blocks the upload so a stored attachment is never overwritten. The user
        ' must delete it first.
        If System.IO.File.Exists(String1) Then
            ErrorMessage.Text = "<script language=""vbscript"">" & "MsgBox "" A file by this name is already attached to the Request. Please delete the original before adding this new file of the same name. "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' The per-incident folder is created on first use, so the SaveAs below has a folder to
        ' write into.
        If System.IO.Directory.Exists(Session("AttachmentUNC") & "\i" & AttachmentFolder) Then
            'Continue before, if the directory exists.
        Else
            'Create the directory and then continue.
            'Directory not found. Creates it.
            System.IO.Directory.CreateDirectory(Session("AttachmentUNC") & "\i" & AttachmentFolder)
        End If

        ' The file is written to disk before its row is saved. If the save fails after this step,
        ' the file stays on disk without a row.
        FileInput.PostedFile.SaveAs(String1)

        Dim strAttachments(255)

        Dim FormattedTodaysDate As String

        Dim dtNow As Date = Now
        FormattedTodaysDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

        strAttachments(0) = "EAModule = 'Incident'"
        strAttachments(1) = "EAModuleID = " & Session("RecordLockIncidentID")
        strAttachments(2) = "FIleName = '" & Replace(String1, "'", "''") & "'"
        strAttachments(3) = "FileDate = '" & FormattedTodaysDate & "'"
        ' This marker makes the new row visible to BindData and to the send step until
        ' SendFeedback_Click blanks it.
        strAttachments(4) = "Comments = 'EMail Contact Attachment'"

        EMailComp = CreateObject("BizClass.NET")
        ReturnValue = EMailComp.EASave("Attachments", "AttachmentID", strAttachments, Session("LoginType"), Session("LoginID"), Session.SessionID)
        EMailComp = Nothing

        ' Rebinding here shows the new file at once, before the optional audit write.
        BindData()

        ' Auditing runs only for the exact value "Enabled". The audit row's BeforeValue holds the
        ' saved path and its AfterValue is empty.
        If Session("Auditing") = "Enabled" Then
            Dim ArrayCounter As Integer
            'Redim the Audit Array every time you want to write information into it.
            Dim AuditArray(255)
            AuditArray(0) = "ID = " & Session("RecordLockIncidentID")
            AuditArray(1) = "AuditField = 'Incident Attachment'"
            AuditArray(2) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
            AuditArray(3) = "Action = 'Add Attachment'"
            AuditArray(4) = "EAModule = 'Item'"
            AuditArray(5) = "AuditDate = '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow) & "'"
            AuditArray(6) = "BeforeValue = '" & Replace(String1, "'", "''") & "'"
            AuditArray(7) = "AfterValue = ''"

            AuditComp = CreateObject("BizClass.NET")
            ReturnValue = AuditComp.EASave("Audit", "AuditID", AuditArray, Session("LoginType"), Session("LoginID"), Session.SessionID)
            AuditComp = Nothing
        End If

        'END INCLUDE: CODE_TO_TRACE_PAGE
        Exit Sub

Err_Handler:
        ' Any exception other than a ThreadAbortException shows a generic failure message. The
        ' file may already be on disk at that point if the error came after SaveAs.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">" & "MsgBox "" The attachment could not be saved. "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
    End Sub
#End Region

End Class
