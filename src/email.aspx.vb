Imports System.data
Imports System.data.sqltypes
Imports System.Web.UI.WebControls
''' <summary>
''' The page lets administrators list, load, save and delete e-mail delivery settings records. State
''' between requests is kept in session keys: RecordLockEMailSettingsID holds the record being
''' edited, HighlightedEMailSettingsID holds a row index on the current grid page, and
''' EMailSettingsPageIndex holds the grid page. Most actions end with a redirect back here, so
''' Page_Load rebuilds the form from that state.
''' </summary>
Public Class email
    Inherits System.Web.UI.Page


#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub


#End Region

    ''' <summary>
    ''' The steps run in a fixed order. Access checks come first. On the first request only, the
    ''' lists are filled and the locked record is loaded. The grid is bound and the row highlighted
    ''' on every request.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to Initialize the page here
        If Session("Tracing") = "False" Then
            ' While Session("Tracing") is "False", any runtime error jumps to L0 and the rest of
            ' the load is skipped without a message; otherwise errors surface normally.
            On Error GoTo L0
        End If
        ' Contact logins are sent back to their console page; only other login types continue.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ' A stored LCID of 0 is ignored, so the session keeps its current culture.
        If Not IsNothing(Session("LCID")) Then
            If Not Session("LCID") = 0 Then
                Session.LCID = Session("LCID")
            End If
        End If

        ' Cleared on every request so a message script only appears in the response that set it.
        ErrorMessage.Text = ""
        ' A missing LoggedIn key sends the user to the login page with SessionTimeout=True in the
        ' query string.
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout= True")
        If Session("IsAdmin") = False Then
            ' ErrorMessage renders raw markup, so the message reaches the browser as a client-side
            ' VBScript MsgBox titled with the session's MsgBoxTitle. Exit Sub leaves the grid
            ' unbound for non-admins.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You must be an Administrator to view this page. "", vbInformation, """ _
            & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' The lists are filled only on the first request, so postbacks do not add the same options
        ' again.
        If Not Me.IsPostBack Then
            ' OperatingSystem gets one option and no blank entry, unlike the other two lists.
            Me.OperatingSystem.Items.Add("NT 2000")
            ' The single-space item is what the save validation treats as "nothing chosen".
            Me.DeliveryMethod.Items.Add(" ")
            Me.DeliveryMethod.Items.Add("SMTP-Port25")
            Me.DeliveryMethod.Items.Add("SMTP-Pickup")
            Me.EmailSubmission.Items.Add(" ")
            Me.EmailSubmission.Items.Add("Enabled")
            Me.EmailSubmission.Items.Add("Disabled")

            ' A record is loaded only when a numeric ID was stored by a grid click or a save. The
            ' numeric check also keeps non-numbers out of the filter text built below.
            If Not IsNothing(Session("RecordLockEMailSettingsID")) Then
                If IsNumeric(Session("RecordLockEMailSettingsID")) Then
                    'populate from the RecordLockID - if the session and the data is good.
                    Dim EVFrs As ADODB.Recordset
                    Dim bizObject As Object = CreateObject("EasyAccess.biz")
                    ' Fetches the one row whose ID matches; the fourth argument is 1 here, while
                    ' BindData passes 999 for the full list.
                    EVFrs = bizObject.EAGet("EMailSettings", "*", "EMailSettingsID = " & Session("RecordLockEMailSettingsID"), 1, "EMailSettingsID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If EVFrs.EOF = False Then
                        EVFrs.MoveFirst()
                        ' Saved choices overwrite the text of item 0 rather than selecting a
                        ' matching option. Since item 0 is selected by default, the stored value
                        ' shows as the current choice. Example: a stored "SMTP-Pickup" turns the
                        ' list into SMTP-Pickup, SMTP-Port25, SMTP-Pickup.
                        If IsDBNull(EVFrs.Fields("DeliveryMethod").Value) = False Then DeliveryMethod.Items(0).Text = EVFrs.Fields("DeliveryMethod").Value
                        If IsDBNull(EVFrs.Fields("OperatingSystem").Value) = False Then OperatingSystem.Items(0).Text = EVFrs.Fields("OperatingSystem").Value
                        If IsDBNull(EVFrs.Fields("EMailSubmission").Value) = False Then EmailSubmission.Items(0).Text = EVFrs.Fields("EMailSubmission").Value
                        If IsDBNull(EVFrs.Fields("SMTPServer").Value) = False Then SMTPServer.Text = EVFrs.Fields("SMTPServer").Value
                        If IsDBNull(EVFrs.Fields("PickupDirectory").Value) = False Then PickupDirectory.Text = EVFrs.Fields("PickupDirectory").Value
                        If IsDBNull(EVFrs.Fields("FromEMailAddress").Value) = False Then FromEmailAddress.Text = EVFrs.Fields("FromEMailAddress").Value
                        If IsDBNull(EVFrs.Fields("AdminEMailAddress").Value) = False Then AdminEMail.Text = EVFrs.Fields("AdminEMailAddress").Value
                        If IsDBNull(EVFrs.Fields("PollingInterval").Value) = False Then PollingInterval.Text = EVFrs.Fields("PollingInterval").Value
                        ' A non-empty dbid is what makes ModifyEmailSettings_Click update instead
                        ' of insert.
                        If IsDBNull(EVFrs.Fields("EMailSettingsID").Value) = False Then Me.dbid.Text = EVFrs.Fields("EMailSettingsID").Value
                        ' Deleting is offered only once a record has been loaded into the form.
                        DeleteEMailSetting.Enabled = True
                    End If
                    EVFrs.Close()
                    bizObject = Nothing
                End If
            End If
        End If

        ' The page index must be restored before BindData so the grid binds the same page the user
        ' last viewed.
        If Not IsNothing(Session("EMailSettingsPageIndex")) Then DataGrid1.CurrentPageIndex = Session("EMailSettingsPageIndex")

        Call BindData()

        ' The stored value is a row position within the current page, not a record ID.
        If Not IsNothing(Session("HighlightedEMailSettingsID")) Then
            Me.DataGrid1.SelectedIndex = Session("HighlightedEMailSettingsID")
            ' SelectedItem only exists after DataBind, which is why highlighting follows BindData.
            Me.DataGrid1.SelectedItem.BackColor = System.Drawing.Color.Gray
            Me.DataGrid1.SelectedItem.ForeColor = System.Drawing.Color.White
        End If
L0:
    End Sub

    ''' <summary>
    ''' Each navigation handler here only redirects; Response.Redirect ends the current request, so
    ''' nothing after it runs.
    ''' </summary>
    Private Sub Agents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Agents.aspx")
    End Sub

    Private Sub Groups_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Categorization.aspx")
    End Sub

    Private Sub AgentAssignments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("agentassignments.aspx")
    End Sub

    Private Sub Notifications_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("notifications.aspx")
    End Sub

    Private Sub ServiceLevelAgreements_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("sla.aspx")
    End Sub

    Private Sub RecordLocking_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RecordLocking.Click
        Response.Redirect("recordlocking.aspx")
    End Sub

    Private Sub Licensing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Licensing.Click
        Response.Redirect("licensing.aspx")
    End Sub

    Private Sub Settings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Settings.Click
        Response.Redirect("settings.aspx")
    End Sub

    Private Sub Auditing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("auditing.aspx")
    End Sub

    Private Sub Email_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("email.aspx")
    End Sub

    Private Sub Categorizations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Categorization.aspx")
    End Sub

    ''' <summary>
    ''' Saves the form in three stages. It first validates the input. It then updates the record
    ''' loaded into the form, or inserts a new one with the next ID. Finally it redirects so
    ''' Page_Load reloads the saved record.
    ''' </summary>
    Private Sub ModifyEmailSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModifyEmailSettings.Click
        Dim ID As Integer
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx")
        End If
        ' Non-admins are turned away silently here, unlike Page_Load, which shows a message.
        If Session("IsAdmin") = False Then
            Exit Sub
        End If
        'If there are 2 or more, then only allow updates to the existing records.
        If DataGrid1.Items.Count >= 2 And dbid.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The E-Mail Server only recognizes the Primary and Secondary E-Mail configurations. Please modify an existing entry."", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        ' Compares visible text, so a blank choice is detected through the single-space item added
        ' in Page_Load.
        If OperatingSystem.SelectedItem.Text = " " Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please specify an Operating System.  "", vbInformation, """ _
            & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        If DeliveryMethod.SelectedItem.Text = " " Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please specify a Delivery Method.  "", vbInformation, """ _
            & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' IsNumeric alone accepts values such as "12.5" or "-3". The regex on the trimmed text
        ' then requires digits only, so "12.5" is rejected and the field is reset to 65.
        If IsNumeric(PollingInterval.Text) = False OrElse System.Text.RegularExpressions.Regex.IsMatch(Trim(PollingInterval.Text), "^[0-9]+$") = False Then
            PollingInterval.Text = "65"
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Polling Interval  must be a whole number and can be a maximum of 65 seconds. "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' The text is compared with the number 65 through late-bound conversion. For "70" the
        ' comparison is true, so the field is reset to 65 and the save stops; "65" passes.
        If PollingInterval.Text > 65 Then
            PollingInterval.Text = "65"
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Polling Interval can be a maximum of 65 seconds. "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        ' ValueList holds "Column = value" assignment strings for EAUpdate. Only the first seven
        ' or eight slots are filled and the rest stay Nothing. Free-text fields have single quotes
        ' doubled so they stay inside their SQL string literals.
        Dim ValueList(255) As Object
        ValueList(0) = "DeliveryMethod = '" & Me.DeliveryMethod.SelectedItem.Text & "'"
        ValueList(1) = "SMTPServer = '" & Replace(Me.SMTPServer.Text, "'", "''") & "'"
        ValueList(2) = "PickupDirectory = '" & Replace(Me.PickupDirectory.Text, "'", "''") & "'"
        ValueList(3) = "FromEMailAddress = '" & Replace(Me.FromEmailAddress.Text, "'", "''") & "'"
        ' PollingInterval is written unquoted because the checks above allow only digits.
        ValueList(4) = "PollingInterval = " & Me.PollingInterval.Text
        ValueList(5) = "OperatingSystem = '" & Me.OperatingSystem.SelectedItem.Text & "'"
        ValueList(6) = "AdminEMailAddress = '" & Replace(Me.AdminEMail.Text, "'", "''") & "'"
        ' With a blank submission choice, slot 7 stays Nothing and no EMailSubmission assignment
        ' is passed.
        If Not Me.EmailSubmission.SelectedItem.Text = " " Then ValueList(7) = "EMailSubmission = '" & Me.EmailSubmission.SelectedItem.Text & "'"
        Dim SessionID As Object
        Dim LoginID As String
        Dim dbaction As Object
        If Not Trim(dbid.Text) = "" Then
            ' The update targets the ID held in Session("RecordLockEMailSettingsID"), not the text
            ' of dbid. Page_Load fills dbid from the record fetched with that same session ID.
            Dim Criteria As String = "EMailSettingsID = " & Session("RecordLockEMailSettingsID")
            SessionID = Session("RecordLockEMailSessionID")
            LoginID = Session("LoginID")
            Dim EMU As Object = CreateObject("EasyAccess.biz")
            dbaction = EMU.EAUpdate(SessionID, "EMailSettings", Criteria, LoginID, ValueList, Session("LoginType"), Session("LoginID"), Session.SessionID)
            EMU = Nothing
        Else 'add a new record
            Dim NextID As ADODB.Recordset = New ADODB.Recordset
            Dim EVGc As Object = CreateObject("EasyAccess.biz")
            ' Sorting IDs descending and taking one row yields the highest ID plus one; with IDs 1
            ' and 2 this gives 3. On an empty table or a null result, ID keeps its default of 0.
            NextID = EVGc.EAGet("EMailSettings", "EMailSettingsID + 1 as NextID", "1=1", 1, "EMailSettingsID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If NextID.EOF = False Then
                If IsDBNull(NextID.Fields("NextID").Value) = False Then ID = NextID.Fields("NextID").Value
            End If
            NextID.Close()
            EVGc = Nothing
            Dim EVSQLc As Object = CreateObject("EasyAccess.biz")
            ' The last two columns receive empty strings, and EMailSubmission is stored as
            ' "Disabled" when no choice was made.
            dbaction = EVSQLc.EASQL("Insert into EMailSettings (EMailSettingsID, DeliveryMethod, SMTPServer, PickupDirectory, FromEMailAddress, AdminEMailAddress, OperatingSystem, PollingInterval, EMailSubmission, LotusNotesMailDatabase, LotusNotesServer) values (" & ID & ", '" _
                                    & Me.DeliveryMethod.SelectedItem.Text & "', '" & Replace(Me.SMTPServer.Text, "'", "''") & "', '" & Replace(Me.PickupDirectory.Text, "'", "''") & "', '" & Replace(Me.FromEmailAddress.Text, "'", "''") & "', '" & Replace(Me.AdminEMail.Text, "'", "''") & "', '" & Me.OperatingSystem.SelectedItem.Text & "', " & Me.PollingInterval.Text & ", '" & IIf(Me.EmailSubmission.SelectedItem.Text = " ", "Disabled", Me.EmailSubmission.SelectedItem.Text) & "', '" & "" & "', '" & "" & "')", Session("LoginType"), Session("LoginID"), Session.SessionID)
            EVSQLc = Nothing
            ' Storing the new ID makes the following redirect load the inserted record into the
            ' form, so a second save updates it rather than inserting again.
            Session.Remove("RecordLockEMailSettingsID")
            Session.Add("RecordLockEMailSettingsID", ID)
        End If

        ' Redirecting turns the postback into a fresh request, so Page_Load runs with IsPostBack
        ' False and refills the form from session.
        Response.Redirect("EMail.aspx")
L0:
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        ' Abandon discards all session keys, so a later request to this page fails the LoggedIn
        ' check and goes to the login page.
        Session.Abandon()
        Response.Redirect("Login.aspx")
    End Sub
    ''' <summary>
    ''' Reports whether the current login is still active. It reads the Status of the login ID from
    ''' Agents and falls back to LDAPLogin when no agent row exists; "Logged Out" gives False. If an
    ''' error is trapped while Tracing is "False", the function returns its default, False.
    ''' </summary>
    Public Function StillLoggedIn() As Boolean
        Dim AgentID As String
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        ' Single quotes are doubled because the ID is embedded in a quoted filter.
        AgentID = Replace(Session("LoginID"), "'", "''")
        Dim Results As ADODB.Recordset
        Dim bizObject As Object = CreateObject("EasyAccess.biz")
        Results = bizObject.EAGet("Agents", "Status", "AgentID ='" & AgentID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Results.EOF = True Then
            StillLoggedIn = False
            Results.Close()
            bizObject = Nothing
            bizObject = CreateObject("EasyAccess.biz")
            Results = bizObject.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & AgentID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Results.EOF = True Then
                StillLoggedIn = False
            Else
                ' In this branch a null status counts as logged in, whereas a null status on an
                ' agent row counts as logged out.
                If Not IsDBNull(Results.Fields("Status").Value) AndAlso Results.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        Else
            Results.MoveFirst()
            If IsDBNull(Results.Fields("Status").Value) = True Then
                StillLoggedIn = False
            Else
                If Results.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        End If
        ' Both branches reach this point, so the recordset from whichever lookup ran last is
        ' closed here.
        Results.Close()
        bizObject = Nothing
L0:
    End Function

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        Response.Redirect("ChangePassword.aspx")
    End Sub

    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Remove followed by Add replaces any earlier value of the flag before the redirect.
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Response.Redirect("Search.aspx")
    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Response.Redirect("Search.aspx")
    End Sub

    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        ' The destination is the console URL kept in session for this login.
        Response.Redirect(Session("ConsolePage"))
    End Sub

    Private Sub AgentLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AgentLogin.Click
        Response.Redirect("Agentlogins.aspx")
    End Sub

    Private Sub SystemMessages_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SystemMessages.Click
        Response.Redirect("SystemMessages.aspx")
    End Sub

    Private Sub AdministratorConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdministratorConsole.Click
        Response.Redirect("AdministratorConsole.aspx")
    End Sub

    ''' <summary>
    ''' The new page index goes into session so Page_Load restores it on later requests. The
    ''' highlight is dropped because the saved row position belongs to the old page.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        Me.DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("EMailSettingsPageIndex")
        Session.Add("EMailSettingsPageIndex", DataGrid1.CurrentPageIndex)
        Session.Remove("HighlightedEMailSettingsID")
        Call BindData()
    End Sub
    ''' <summary>
    ''' Only the ID link column raises EMailSettingsID_Click. The handler saves the row's key and
    ''' its position on the page, then reloads. Page_Load then loads that record into the form and
    ''' highlights the row.
    ''' </summary>
    Public Sub DataGrid1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        If e.CommandName = "EMailSettingsID_Click" Then
            ' DataKeys is indexed by position on the current page, matching e.Item.ItemIndex.
            Dim SelectedID As String = DataGrid1.DataKeys(e.Item.ItemIndex)
            Session.Remove("HighlightedEMailSettingsID")
            Session.Add("HighlightedEMailSettingsID", e.Item.ItemIndex)
            Session.Remove("RecordLockEMailSettingsID")
            Session.Add("RecordLockEMailSettingsID", SelectedID)
            Response.Redirect("EMail.aspx")
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the grid from every settings row on each call. Columns are created in code, so they
    ''' are cleared first to avoid adding a second set on each bind.
    ''' </summary>
    Public Sub BindData()
        Dim MyRecordset As New ADODB.Recordset
        Dim FirstRec As Integer
        Dim LastRec As Integer
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If

        'Populate the datagrid based on the return of information in MyRecordset
        Dim bizObject As Object = CreateObject("EasyAccess.biz")
        ' 999 is passed here, where single-record lookups pass 1.
        MyRecordset = bizObject.EAGet("EMailSettings", "*", "1=1", 999, "EMailSettingsID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Dim ResultCount As Object = MyRecordset.RecordCount
        Dim DataAdapter As New OleDb.OleDbDataAdapter
        Dim DataSet As New Dataset
        ' This OleDbDataAdapter.Fill overload copies the ADODB recordset's rows into a DataTable
        ' named "Results", which the grid binds to.
        DataAdapter.Fill(DataSet, MyRecordset, "Results")

        DataGrid1.Columns.Clear()

        ' The ID is shown as a link whose command name DataGrid1_Click checks.
        Dim linkcol As New ButtonColumn
        linkcol.HeaderText = "EMail Settings ID"
        linkcol.DataTextField = "EMailSettingsID"
        linkcol.CommandName = "EMailSettingsID_Click"
        linkcol.ItemStyle.ForeColor = Drawing.Color.Blue
        DataGrid1.Columns.Add(linkcol)

        Dim DM As New BoundColumn
        DM.HeaderText = "Delivery Method"
        DM.DataField = "DeliveryMethod"
        DataGrid1.Columns.Add(DM)

        Dim sC As New BoundColumn
        sC.HeaderText = "SMTP Server"
        sC.DataField = "SMTPServer"
        DataGrid1.Columns.Add(sC)

        DataGrid1.DataSource = DataSet.Tables(0)
        DataGrid1.DataBind()
        ' With no rows the grid is hidden rather than shown empty.
        If DataGrid1.Items.Count = 0 Then
            DataGrid1.Visible = False
        Else
            DataGrid1.Visible = True
            ' Assumes 20 rows per page. Page index 1 gives FirstRec 21, and 5 rows on that page
            ' give LastRec 25.
            FirstRec = (DataGrid1.CurrentPageIndex + 1) * 20 - 19
            LastRec = FirstRec + DataGrid1.Items.Count - 1
        End If
        DataAdapter.Dispose()
        bizObject = Nothing
L0:

    End Sub
    ''' <summary>
    ''' First step of a two-step delete: the button becomes a prompt and Yes/No are enabled.
    ''' Yes_Click deletes the record, while No_Click restores the button.
    ''' </summary>
    Private Sub DeleteEMailSetting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteEMailSetting.Click
        DeleteEMailSetting.Enabled = False
        DeleteEMailSetting.Text = "Are you sure?"
        No.Enabled = True
        Yes.Enabled = True
    End Sub

    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        If Session("IsAdmin") = False Then
            Exit Sub
        End If


        ' The delete uses the ID held in session. If none is held, nothing is deleted and a
        ' message script is written straight into the response.
        If IsNothing(Session("RecordLockEMailSettingsID")) Then
            Response.Write("<script language=""vbscript"">MsgBox(""Please select a LDAP Setting to Delete."")</script>")
            Exit Sub
        Else
            Dim dbAction As Object
            Dim bizObject As Object = CreateObject("EasyAccess.biz")
            dbAction = bizObject.EASQL("Delete from EMailSettings where EMailSettingsID = " & Session("RecordLockEMailSettingsID"), Session("LoginType"), Session("LoginID"), Session.SessionID)
            bizObject = Nothing
        End If
        ' After deleting, the form and the paging, selection and record keys in session are reset,
        ' so the reloaded page shows no record and starts at page one.
        OperatingSystem.SelectedIndex = 0
        DeliveryMethod.SelectedIndex = 0
        SMTPServer.Text = ""
        PickupDirectory.Text = ""
        FromEmailAddress.Text = ""
        PollingInterval.Text = ""
        AdminEMail.Text = ""
        dbid.Text = ""
        DeleteEMailSetting.Text = "Delete EMail Setting"
        DeleteEMailSetting.Enabled = False
        Yes.Enabled = False
        No.Enabled = False
        SaveSettings.Text = "Save Settings"
        Session.Remove("EMailSettingsPageIndex")
        Session.Remove("RecordLockEMailSettingsID")
        Session.Remove("HighlightedEMailSettingsID")
        DataGrid1.CurrentPageIndex = 0
        BindData()
        Response.Redirect("EMail.aspx")
L0:
    End Sub

    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        ' Cancels the confirmation and re-enables the delete button, since a record is still
        ' loaded.
        DeleteEMailSetting.Enabled = True
        DeleteEMailSetting.Text = "Delete EMail Setting"
        No.Enabled = False
        Yes.Enabled = False
    End Sub

    ''' <summary>
    ''' Returns the page to the new-record state; with dbid blank and the record key removed, the
    ''' next save inserts rather than updates.
    ''' </summary>
    Private Sub Clear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Clear.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        OperatingSystem.SelectedIndex = 0
        DeliveryMethod.SelectedIndex = 0
        SMTPServer.Text = ""
        PickupDirectory.Text = ""
        FromEmailAddress.Text = ""
        PollingInterval.Text = ""
        AdminEMail.Text = ""
        dbid.Text = ""
        DeleteEMailSetting.Text = "Delete EMail Setting"
        DeleteEMailSetting.Enabled = False
        Yes.Enabled = False
        No.Enabled = False
        ModifyEmailSettings.Text = "Save Settings"
        Session.Remove("EMailSettingsPageIndex")
        Session.Remove("RecordLockEMailSettingsID")
        Session.Remove("HighlightedEMailSettingsID")
        DataGrid1.CurrentPageIndex = 0
        BindData()
        Response.Redirect("EMail.aspx")
L0:
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub
End Class
