Imports System.IO
Imports System.Web.Security
Imports System.Security.Cryptography
Imports System.Web
Imports ADODB

''' <summary>
''' Lets an administrator view and change the single configuration row (ConfigurationID = 1) and the
''' single report-settings row (ReportSettingsID = 1), all read and written through a late-bound COM
''' data-access object created with CreateObject. On first load Page_Load checks login type, session
''' presence, the IsAdmin flag and StillLoggedIn, then fills the form; each dropdown gets a blank
''' first item whose text is replaced by the stored value. ModifySettings_Click validates the form,
''' builds "column = value" strings and issues three EAUpdate calls. It then calls GetSettings to
''' copy the saved values into Session before redirecting back here. Session is the shared state:
''' Tracing decides whether handlers trap errors, and a cached report password is reused when the
''' password box is left blank. The remaining handlers mostly redirect to other pages, some after
''' setting a Session flag.
''' </summary>
Public Class settings
    Inherits System.Web.UI.Page


    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Runs InitializeComponent on the Init event, before Page_Load; the designer method has an
    ''' empty body here.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The order matters. Contacts are sent away, the locale is set and version labels are filled,
    ''' then the session, admin and status checks run before any configuration is read. Fields are
    ''' filled only on the first request, so on a postback the user's edits survive for
    ''' ModifySettings_Click to read.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Errors are trapped only when Session("Tracing") is exactly the text "False"; any other
        ' value, including a missing key, lets exceptions surface. With the trap on, a failure
        ' jumps to ErrorHandler at the end and the method just stops, leaving the page as far as
        ' it got.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' Contact logins, plain or LDAP, never see this page; they go to the page stored in
        ' Session("ConsolePage").
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then Response.Redirect(Session("ConsolePage"))


        ' Applies a stored locale id so date and number formatting follow it; a stored 0 leaves
        ' the session's current LCID unchanged.
        If (Not IsNothing(Session("LCID"))) Then
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If


        ErrorMessage.Text = ""
        WebAppVersion.Text = ".Biz v2 - August 19th, 2011"
        Label23.ToolTip = ".Biz v2 - August 19th, 2011"

        ' Each late-bound COM object reports its own version string and is released right after
        ' the call. These calls run before the login check, so a COM failure with trapping on ends
        ' the load before any redirect happens.
        Dim versionObject
        versionObject = CreateObject("EasyAccess.biz")
        COMDLLVersion.Text = versionObject.GetCOMDLLVersion
        versionObject = Nothing

        versionObject = CreateObject("BizClass.NET")
        BizClassVersion.Text = versionObject.GetBizClassVersion
        versionObject = Nothing

        ' No LoggedIn key means the session expired or was never started; the query string tells
        ' Login.aspx the cause was a timeout.
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

        'stop page if not logged in as Administrator
        If Session("IsAdmin") = False Then
            ' Messages are shown by putting a client-side VBScript MsgBox block into the
            ' ErrorMessage label, titled with Session("MsgBoxTitle"); every validation message
            ' below uses the same pattern. Non-admins get the message and an unfilled form.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You must be an Administrator to view this page. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If


        ' Even with a live session, the stored status for this login must not be "Logged Out"; see
        ' StillLoggedIn.
        If StillLoggedIn() = False Then Response.Redirect("Login.aspx")


        If Page.IsPostBack = False Then

            ForcedCategorizations.Items.Add(" ")
            ForcedCategorizations.Items.Add("Enabled")
            ForcedCategorizations.Items.Add("Disabled")
            GroupAssignment.Items.Add(" ")
            GroupAssignment.Items.Add("Enabled")
            GroupAssignment.Items.Add("Disabled")
            AgentAssignment.Items.Add(" ")
            AgentAssignment.Items.Add("Enabled")
            AgentAssignment.Items.Add("Disabled")
            Audit.Items.Add(" ")
            Audit.Items.Add("Enabled")
            Audit.Items.Add("Disabled")
            UseServerTime.Items.Add(" ")
            UseServerTime.Items.Add("Enabled")
            UseServerTime.Items.Add("Disabled")
            LDAPAuthentication.Items.Add(" ")
            LDAPAuthentication.Items.Add("Enabled")
            LDAPAuthentication.Items.Add("Disabled")
            LDAPContact.Items.Add(" ")
            LDAPContact.Items.Add("Enabled")
            LDAPContact.Items.Add("Disabled")
            LDAPLoginType.Items.Add(" ")
            LDAPLoginType.Items.Add("Agent")
            LDAPLoginType.Items.Add("Contact")
            WebSubmission.Items.Add(" ")
            WebSubmission.Items.Add("Enabled")
            WebSubmission.Items.Add("Disabled")

            Dim myAccess
            myAccess = CreateObject("EasyAccess.biz")

            'populate fields
            Dim objRST As ADODB.Recordset
            ' Asks for every column of configuration row 1; the last three arguments pass the
            ' caller's login type, login ID and session ID to the data-access object.
            objRST = myAccess.EAGet("EAConfiguration", "*", "ConfigurationID = 1", 1, "ConfigurationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' An empty result means configuration row 1 does not exist; the user is told the
            ' server is unlicensed and the form stays unfilled.
            If objRST.EOF = True Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The .Biz Server has not been licensed. Please contact .Biz support."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
            objRST.MoveFirst()

            ' Each assignment is skipped for NULL columns, so the control keeps its blank or
            ' designer value. Column names do not all match the controls: PurgeCriteria feeds
            ' AttachmentURL, Purging feeds LDAPNamingContext, ReservedField1 feeds WebSubmission,
            ' and ReservedField2 and ReservedField3 feed the help fields. ModifySettings_Click
            ' writes each one back to the same column.
            If IsDBNull(objRST.Fields("Version").Value) = False Then Version.Text = objRST.Fields("Version").Value
            If IsDBNull(objRST.Fields("MaxRecords").Value) = False Then MaximumRecordsReturned.Text = objRST.Fields("MaxRecords").Value
            If IsDBNull(objRST.Fields("ForceCategorizations").Value) = False Then ForcedCategorizations.Items.Item(0).Text = objRST.Fields("ForceCategorizations").Value
            If IsDBNull(objRST.Fields("GroupAssignments").Value) = False Then GroupAssignment.Items.Item(0).Text = objRST.Fields("GroupAssignments").Value
            If IsDBNull(objRST.Fields("AgentAssignments").Value) = False Then AgentAssignment.Items.Item(0).Text = objRST.Fields("AgentAssignments").Value
            If IsDBNull(objRST.Fields("Auditing").Value) = False Then Audit.Items.Item(0).Text = objRST.Fields("Auditing").Value
            If IsDBNull(objRST.Fields("ServerTime").Value) = False Then UseServerTime.Items.Item(0).Text = objRST.Fields("ServerTime").Value
            If IsDBNull(objRST.Fields("AttachmentUNC").Value) = False Then AttachmentUNCPath.Text = objRST.Fields("AttachmentUNC").Value
            If IsDBNull(objRST.Fields("PurgeCriteria").Value) = False Then AttachmentURL.Text = objRST.Fields("PurgeCriteria").Value
            If IsDBNull(objRST.Fields("LDAP").Value) = False Then LDAPAuthentication.Items.Item(0).Text = objRST.Fields("LDAP").Value
            ' PurgeCallsAfter is stored as a number. A value of 1 shows as "Enabled", and any
            ' other value or NULL shows as "Disabled", so unlike the other dropdowns this one
            ' never starts blank. The save maps "Enabled" back to 1 and everything else to 0.
            If IsDBNull(objRST.Fields("PurgeCallsAfter").Value) = False Then
                If objRST.Fields("PurgeCallsAfter").Value = 1 Then
                    LDAPContact.Items.Item(0).Text = "Enabled"
                Else
                    LDAPContact.Items.Item(0).Text = "Disabled"
                End If
            Else
                LDAPContact.Items.Item(0).Text = "Disabled"
            End If
            If IsDBNull(objRST.Fields("LDAPType").Value) = False Then LDAPLoginType.Items.Item(0).Text = objRST.Fields("LDAPType").Value
            If IsDBNull(objRST.Fields("ReservedField1").Value) = False Then WebSubmission.Items.Item(0).Text = objRST.Fields("ReservedField1").Value
            If IsDBNull(objRST.Fields("SessionTimeout").Value) = False Then SessionTimeout.Text = objRST.Fields("SessionTimeout").Value
            If IsDBNull(objRST.Fields("ReservedField2").Value) = False Then HelpDocumenationURL.Text = objRST.Fields("ReservedField2").Value
            If IsDBNull(objRST.Fields("ReservedField3").Value) = False Then HelpDocumentationPath.Text = objRST.Fields("ReservedField3").Value
            If IsDBNull(objRST.Fields("Purging").Value) = False Then LDAPNamingContext.Text = objRST.Fields("Purging").Value
            ' PurgeTime holds the tracing flag as text: "True" selects item 0 of Tracing and any
            ' other value selects item 1, while NULL leaves the current selection. The save writes
            ' Tracing.SelectedItem.Text back to PurgeTime, and GetSettings copies that into
            ' Session("Tracing"), so the item order matters.
            If IsDBNull(objRST.Fields("PurgeTime").Value) = False Then
                If objRST.Fields("PurgeTime").Value = "True" Then
                    Tracing.SelectedIndex = 0
                Else
                    Tracing.SelectedIndex = 1
                End If
            End If
            objRST.Close()
            myAccess = Nothing

            ' Report settings are optional; with no row, the report fields stay empty and the
            ' password cache below is not touched.
            myAccess = CreateObject("EasyAccess.biz")
            objRST = myAccess.EAGet("ReportSettings", "*", "ReportSettingsID = 1", 1, "ReportSettingsID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If objRST.EOF = False Then

                If IsDBNull(objRST.Fields("ReportServerName").Value) = False Then ReportServerName.Text = objRST.Fields("ReportServerName").Value
                If IsDBNull(objRST.Fields("ReportDBLoginID").Value) = False Then ReportDBLoginID.Text = objRST.Fields("ReportDBLoginID").Value

                ' The stored password is cached in Session so that a save with an empty password
                ' box can write the previous value back. A NULL password is cached as an empty
                ' string.
                If IsDBNull(objRST.Fields("ReportDBLoginIDPassword").Value) = False Then
                    Session.Remove("ReportDBLoginIDPassword")
                    Session.Add("ReportDBLoginIDPassword", objRST.Fields("ReportDBLoginIDPassword").Value)
                    ReportDBLoginIDPassword.Text = objRST.Fields("ReportDBLoginIDPassword").Value
                Else
                    Session.Remove("ReportDBLoginIDPassword")
                    Session.Add("ReportDBLoginIDPassword", "")
                End If

                If IsDBNull(objRST.Fields("ReportPath").Value) = False Then ReportsURL.Text = objRST.Fields("ReportPath").Value

            End If
            objRST.Close()
            myAccess = Nothing
        End If
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Validates in a fixed order and stops at the first problem, showing one MsgBox. Only when
    ''' every check passes does it update configuration row 1, then report-settings row 1, then
    ''' ReservedField1 of configuration row 1 in a separate call. After that it refreshes Session
    ''' through GetSettings and reloads the page.
    ''' </summary>
    Private Sub ModifySettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModifySettings.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' Without a session this redirects to login without the timeout flag that Page_Load adds.
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx")

        If IsNothing(Version.Text) Or Version.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Version is missing. Please contact .Biz support.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' Group Assignments is checked with Trim, while the other dropdowns are compared to a
        ' single space; both tests reject the blank first item added on first load.
        If Trim(GroupAssignment.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please specify a value for the Group Assignments."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' MaxRecords and SessionTimeout are written unquoted below, so both must pass IsNumeric
        ' first; an empty box is caught by its own test with its own message.
        If MaximumRecordsReturned.Text = "" Or (Not IsNumeric(MaximumRecordsReturned.Text)) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please specify a value for the Maximum Records Returned.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If ForcedCategorizations.SelectedItem.Text = " " Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox "" Please specify a value for the Forced Categorizations."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If AgentAssignment.SelectedItem.Text = " " Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please specify a value for the Agent Assignments.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Audit.SelectedItem.Text = " " Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please specify a value for the Auditing. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If UseServerTime.SelectedItem.Text = " " Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please specify a value for the Server Time. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If LDAPAuthentication.SelectedItem.Text = " " Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please specify a value for the LDAP Authentication.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If LDAPContact.SelectedItem.Text = " " Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please specify a value for the Contact via LDAP.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If LDAPLoginType.SelectedItem.Text = " " Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please specify a value for the LDAP Login Type. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If SessionTimeout.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please specify a value for the Session Timeout.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Not IsNumeric(SessionTimeout.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please specify the Session Timeout Minutes as a whole integer. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' The Reports URL may not be empty, but a single space passes and is saved as ' '.
        If ReportsURL.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please specify a Reports URL. If you do not have one, just enter a space. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'MODIFY DETAILS

        Dim strCriteria As String
        ' intID and strLoginID are passed to EAUpdate along with the criteria; intID is 1 for both
        ' rows.
        Dim intID
        Dim strLoginID As String

        Dim k, l
        ' Each element holds one "column = value" assignment for EAUpdate; only slots 0 to 17 are
        ' filled and the rest stay Nothing. Free text has single quotes doubled before being
        ' wrapped in quotes, e.g. "\\files\it's" becomes AttachmentUNC = '\\files\it''s'. Dropdown
        ' texts go in as they are, and numbers go in bare: MaximumRecordsReturned "500" gives
        ' MaxRecords = 500.
        Dim m(255)

        'construct the query string

        strCriteria = "ConfigurationID = 1"
        intID = 1
        strLoginID = Session("LoginID")

        m(0) = "ConfigurationID = 1"
        m(1) = "GroupAssignments = '" & GroupAssignment.SelectedItem.Text & "'"
        m(2) = "MaxRecords = " & MaximumRecordsReturned.Text
        m(3) = "ForceCategorizations = '" & ForcedCategorizations.SelectedItem.Text & "'"
        m(4) = "AgentAssignments = '" & AgentAssignment.SelectedItem.Text & "'"
        m(5) = "Auditing = '" & Audit.SelectedItem.Text & "'"
        m(6) = "ServerTime = '" & UseServerTime.SelectedItem.Text & "'"
        m(7) = "AttachmentUNC = '" & Replace(AttachmentUNCPath.Text, "'", "''") & "'"
        m(8) = "PurgeCriteria = '" & Replace(AttachmentURL.Text, "'", "''") & "'"
        m(9) = "LDAP = '" & LDAPAuthentication.SelectedItem.Text & "'"
        m(10) = "LDAPType = '" & LDAPLoginType.SelectedItem.Text & "'"
        m(11) = "SessionTimeout = " & SessionTimeout.Text
        ' The Reports URL is written here to PurgeDateField and again below to ReportPath of the
        ' report-settings row.
        m(12) = "PurgeDateField = '" & Replace(ReportsURL.Text, "'", "''") & "'"
        m(13) = "Purging = '" & Replace(LDAPNamingContext.Text, "'", "''") & "'"
        m(14) = "PurgeTime = '" & Tracing.SelectedItem.Text & "'"
        ' Reverses the load mapping: only "Enabled" stores 1.
        If LDAPContact.SelectedItem.Text = "Enabled" Then
            m(15) = "PurgeCallsAfter = 1"
        Else
            m(15) = "PurgeCallsAfter = 0"
        End If


        m(16) = "ReservedField2 = '" & Replace(HelpDocumenationURL.Text, "'", "''") & "'"
        m(17) = "ReservedField3 = '" & Replace(HelpDocumentationPath.Text, "'", "''") & "'"

        k = CreateObject("EasyAccess.biz")
        ' Updates configuration row 1 with the assignments in m; strCriteria selects the row.
        l = k.EAUpdate(intID, "EAConfiguration", strCriteria, strLoginID, m, Session("LoginType"), Session("LoginID"), Session.SessionID)
        k = Nothing

        Dim o(255)

        'set the ReportSettings row
        strCriteria = "ReportSettingsID = 1"
        o(0) = "ReportSettingsID = 1"
        o(1) = "ReportServerName = '" & Replace(ReportServerName.Text, "'", "''") & "'"
        o(2) = "ReportDBLoginID = '" & Replace(ReportDBLoginID.Text, "'", "''") & "'"


        ' Chooses the password to save. A blank box with a non-empty cached password keeps the
        ' cached value, and a non-blank box saves its trimmed text with quotes doubled. Otherwise
        ' the cached value is saved, which is empty when the stored password was NULL. Example:
        ' box "" and cache "pw1" writes ReportDBLoginIDPassword = 'pw1'.
        If ReportDBLoginIDPassword.Text = "" And Session("ReportDBLoginIDPassword") <> "" Then

            o(3) = "ReportDBLoginIDPassword = '" & Session("ReportDBLoginIDPassword") & "'"

        ElseIf ReportDBLoginIDPassword.Text <> "" Then

            o(3) = "ReportDBLoginIDPassword = '" & Replace(Trim(ReportDBLoginIDPassword.Text), "'", "''") & "'"

        Else

            o(3) = "ReportDBLoginIDPassword = '" & Session("ReportDBLoginIDPassword") & "'"

        End If

        o(4) = "ReportPath = '" & Replace(ReportsURL.Text, "'", "''") & "'"

        k = CreateObject("EasyAccess.biz")
        l = k.EAUpdate(intID, "ReportSettings", strCriteria, strLoginID, o, Session("LoginType"), Session("LoginID"), Session.SessionID)
        k = Nothing

        ' The Session copies are set straight from the form; GetSettings then reloads them from
        ' the database along with the other keys.
        Session.Remove("ReportsURL")
        Session.Add("ReportsURL", ReportsURL.Text)

        Session.Remove("AttachmentURL")
        Session.Add("AttachmentURL", AttachmentURL.Text)

        Session.Remove("AttachmentUNC")
        Session.Add("AttachmentUNC", AttachmentUNCPath.Text)

        ' WebSubmission (ReservedField1) is saved in its own update of the same configuration row,
        ' using a one-assignment array.
        Dim q(255)
        strCriteria = "ConfigurationID = 1"
        intID = 1
        strLoginID = Session("LoginID")
        q(0) = "ReservedField1 = '" & WebSubmission.SelectedItem.Text & "'"

        k = CreateObject("EasyAccess.biz")
        l = k.EAUpdate(intID, "EAConfiguration", strCriteria, strLoginID, q, Session("LoginType"), Session("LoginID"), Session.SessionID)
        k = Nothing

        'Call the read method
        GetSettings()

        'reload page
        Response.Redirect("Settings.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Plain navigation: this handler and the similar ones below only redirect to the named page.
    ''' </summary>
    Private Sub Agents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Agents.aspx")
    End Sub

    Private Sub Groups_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Groups.aspx")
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
    Private Sub Settings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("settings.aspx")
    End Sub

    Private Sub Auditing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("auditing.aspx")
    End Sub

    Private Sub Email_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Email.Click
        Response.Redirect("email.aspx")
    End Sub

    Private Sub Categorizations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Categorization.aspx")
    End Sub

    ''' <summary>
    ''' Abandoning the session drops LoggedIn and every other key, so this page's checks would send
    ''' a later request back to login.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Session.Abandon()
        Response.Redirect("Login.aspx")
ErrorHandler:
    End Sub

    ''' <summary>
    ''' A NULL Status counts as logged out for an Agents row but as logged in for an LDAPLogin row.
    ''' If an error is trapped before a result is assigned, the function returns its default False.
    ''' </summary>
    Public Function StillLoggedIn() As Boolean
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        '***************************************************************************************
        '* Purpose: Checks if the Administrator is still logged in. This is done by checking if
        '* the Administrator's login ID exists in the Agents table and by confirming if the Administrator's
        '* status is "Logged Out". If the Administrator is not found in the Agents table, the system looks in
        '* the LDAPLogin table for the login ID. If found, the status is checked.
        '* If the status is "Logged Out" or if the Administrator cannot be found, the Administrator is 
        '* required to log in.
        '*
        '* Users: This function is called by all screens. 
        '***************************************************************************************

        Dim objRST As ADODB.Recordset
        Dim myAccess
        Dim LoginID As String

        'Patch SQL injection characters
        LoginID = Replace(Session("LoginID"), "'", "''")
        'Begin logic for Agents
        myAccess = CreateObject("EasyAccess.biz")
        ' Only the Status column is requested; the login ID sits inside a quoted criteria string.
        objRST = myAccess.EAGet("Agents", "Status", "AgentID ='" & LoginID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' With no Agents row, the result is set to False first, then the LDAPLogin table decides.
        If objRST.EOF = True Then
            StillLoggedIn = False

            objRST.Close()
            myAccess = Nothing

            ' *** BEGIN CHECK FOR LDAPLogin *****************************************
            'Begin logic for LDAPLogin            
            myAccess = CreateObject("EasyAccess.biz")
            objRST = myAccess.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & LoginID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If objRST.EOF = True Then
                StillLoggedIn = False
            Else
                If Not IsDBNull(objRST.Fields("Status").Value) AndAlso objRST.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        Else
            ' An Agents row exists: a NULL or "Logged Out" status gives False, and any other
            ' status gives True.
            objRST.MoveFirst()
            If IsDBNull(objRST.Fields("Status").Value) = True Then
                StillLoggedIn = False
            Else
                If objRST.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        End If

        ' Both branches leave objRST holding an open recordset, so one Close here serves either
        ' path.
        objRST.Close()
        myAccess = Nothing
ErrorHandler:

    End Function

    ''' <summary>
    ''' Despite the handler name, this goes to the profile page.
    ''' </summary>
    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click

        Response.Redirect("ChangeProfile.aspx")


    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Response.Redirect("ChangePassword.aspx")


ErrorHandler:

    End Sub

    ''' <summary>
    ''' LinkButton2, LinkButton1 and StartNewIncident each store "True" under their own Session key
    ''' before redirecting, so the target page learns the request type through Session rather than
    ''' the query string.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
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

    ''' <summary>
    ''' Writes a script block into the response that opens Session("ReportsURL") in a new browser
    ''' window while this page stays put. That key is set by GetSettings and by
    ''' ModifySettings_Click.
    ''' </summary>
    Private Sub ReportButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

        'This subroutine opens a new window that displays 
        'the Reports and redirects the current window to the correct page on timeout.

        Dim Report As String

        'base path to the reports
        Report = Session("ReportsURL")

        Response.Write("<script language='JavaScript'>" + vbLf)
        Response.Write("window.open('" & Report & "')" + vbLf)
        Response.Write("</script>" + vbLf)


        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Uses the same Session("ConsolePage") target that Page_Load uses for contact logins.
    ''' </summary>
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        Response.Redirect(Session("ConsolePage"))
    End Sub

    Private Sub AgentLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AgentLogin.Click
        Response.Redirect("AgentLogins.aspx")
    End Sub

    Private Sub SystemMessages_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SystemMessages.Click
        Response.Redirect("SystemMessages.aspx")
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Translation.aspx")
    End Sub


    ''' <summary>
    ''' Copies the configuration, report and LDAP settings from the database into Session keys.
    ''' Unlike the handlers, its error trap is unconditional, so any failure ends the refresh
    ''' quietly, with only the keys set so far updated. ModifySettings_Click calls it after a save
    ''' so the new values apply to the current session.
    ''' </summary>
    Private Sub GetSettings()

        On Error GoTo ErrorHandler


        Dim objRST As ADODB.Recordset
        Dim myAccess
        ' This new recordset is replaced by the one EAGet returns.
        objRST = New ADODB.Recordset

        'Phase1
        myAccess = CreateObject("EasyAccess.biz")
        ' Several session keys differ from their column names: MaxRecords goes to MaxRows,
        ' ForceCategorizations to ForceCategorization, and ReservedField2 and ReservedField3 to
        ' HelpDocumentationURL and HelpDocumentationUNC. A NULL column leaves any earlier session
        ' value in place.
        objRST = myAccess.EAGet("EAConfiguration", "*", "ConfigurationID = 1", 1, "ConfigurationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If IsDBNull(objRST.Fields("ForceCategorizations").Value) = False Then
            Session.Remove("ForceCategorization")
            Session.Add("ForceCategorization", objRST.Fields("ForceCategorizations").Value)
        End If

        If IsDBNull(objRST.Fields("GroupAssignments").Value) = False Then
            Session.Remove("GroupAssignments")
            Session.Add("GroupAssignments", objRST.Fields("GroupAssignments").Value)
        End If

        If IsDBNull(objRST.Fields("Auditing").Value) = False Then
            Session.Remove("Auditing")
            Session.Add("Auditing", objRST.Fields("Auditing").Value)
        End If

        If IsDBNull(objRST.Fields("ServerTime").Value) = False Then
            Session.Remove("ServerTime")
            Session.Add("ServerTime", objRST.Fields("ServerTime").Value)
        End If

        If IsDBNull(objRST.Fields("AgentAssignments").Value) = False Then
            Session.Remove("AgentAssignments")
            Session.Add("AgentAssignments", objRST.Fields("AgentAssignments").Value)
        End If

        If IsDBNull(objRST.Fields("AttachmentUNC").Value) = False Then
            Session.Remove("AttachmentUNC")
            Session.Add("AttachmentUNC", objRST.Fields("AttachmentUNC").Value)
        End If

        If IsDBNull(objRST.Fields("MaxRecords").Value) = False Then
            Session.Remove("MaxRows")
            Session.Add("MaxRows", objRST.Fields("MaxRecords").Value)
        End If

        If IsDBNull(objRST.Fields("ReservedField2").Value) = False Then
            Session.Remove("HelpDocumentationURL")
            Session.Add("HelpDocumentationURL", objRST.Fields("ReservedField2").Value)
        End If

        If IsDBNull(objRST.Fields("ReservedField3").Value) = False Then
            Session.Remove("HelpDocumentationUNC")
            Session.Add("HelpDocumentationUNC", objRST.Fields("ReservedField3").Value)
        End If

        ' Session.Timeout is in minutes and takes effect for this session at once; a NULL column
        ' falls back to 30.
        If IsDBNull(objRST.Fields("SessionTimeout").Value) = False Then
            Session.Timeout = objRST.Fields("SessionTimeout").Value
        Else
            Session.Timeout = 30
        End If

        ' The key is removed first and always added back; an empty value or the exact text
        ' Status='Closed' stores the placeholder "_ERROR_No_Attachment_URL_Defined_" instead.
        Session.Remove("AttachmentURL")
        If IsDBNull(objRST.Fields("PurgeCriteria").Value) = False And objRST.Fields("PurgeCriteria").Value <> "" And objRST.Fields("PurgeCriteria").Value <> "Status='Closed'" Then
            Session.Add("AttachmentURL", objRST.Fields("PurgeCriteria").Value)
        Else
            Session.Add("AttachmentURL", "_ERROR_No_Attachment_URL_Defined_")
        End If

        ' Version is always set to "MSSQL", whatever the database row holds.
        Session.Add("Version", "MSSQL")

        ' Session("Tracing") comes from PurgeTime and defaults to "False" when NULL; that text
        ' turns on the error traps in this page's handlers on later requests.
        Session.Remove("Tracing")
        If IsDBNull(objRST.Fields("PurgeTime").Value) = False Then
            Session.Add("Tracing", objRST.Fields("PurgeTime").Value)
        Else
            Session.Add("Tracing", "False")
        End If

        Session.Remove("LDAPAuthenticationServer")
        If IsDBNull(objRST.Fields("Purging").Value) = False Then
            Session.Add("LDAPAuthenticationServer", objRST.Fields("Purging").Value)
        Else
            Session.Add("LDAPAuthenticationServer", "")
        End If

        ' The key is removed first and added back only for a non-NULL value, so a NULL column
        ' leaves ContactViaLDAP absent. A value of 1 maps to "Enabled" and anything else to
        ' "Disabled".
        Session.Remove("ContactViaLDAP")
        If IsDBNull(objRST.Fields("PurgeCallsAfter").Value) = False Then
            If objRST.Fields("PurgeCallsAfter").Value = 1 Then
                Session.Add("ContactViaLDAP", "Enabled")
            Else
                Session.Add("ContactViaLDAP", "Disabled")
            End If
        End If

        objRST.Close()
        myAccess = Nothing

        myAccess = CreateObject("EasyAccess.biz")
        objRST = myAccess.EAGet("ReportSettings", "*", "ReportSettingsID = 1", 1, "ReportSettingsID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If objRST.EOF = True Then
            objRST.Close()
            myAccess = Nothing
        Else

            objRST.MoveFirst()

            ' Report values are copied without NULL checks, so a NULL column is stored as DBNull.
            ' ReportDatabase, which this page never edits, is also refreshed here.
            Session.Remove("ReportServerName")
            Session.Add("ReportServerName", objRST.Fields("ReportServerName").Value)

            Session.Remove("ReportDBLoginID")
            Session.Add("ReportDBLoginID", objRST.Fields("ReportDBLoginID").Value)

            Session.Remove("ReportDBLoginIDPassword")
            Session.Add("ReportDBLoginIDPassword", objRST.Fields("ReportDBLoginIDPassword").Value)

            Session.Remove("ReportDatabase")
            Session.Add("ReportDatabase", objRST.Fields("ReportDatabase").Value)

            Session.Remove("ReportsURL")
            Session.Add("ReportsURL", objRST.Fields("ReportPath").Value)

            objRST.Close()
            myAccess = Nothing
        End If

        'retrieve LDAP from Settings tbl

        myAccess = CreateObject("EasyAccess.biz")
        ' Takes the first LDAPSettings row ordered by LDAPTarget, since the criteria "1=1" matches
        ' every row. Values are trimmed, and LDAPTarget is stored under both LDAPDescription and
        ' LDAPTarget.
        objRST = myAccess.EAGet("LDAPSettings", "*", "1=1", 1, "LDAPTarget Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If objRST.EOF = True Then
            objRST.Close()
            myAccess = Nothing
        Else
            objRST.MoveFirst()
            Session.Remove("LDAPServer")
            Session.Add("LDAPServer", Trim(objRST.Fields("LDAPServer").Value))
            Session.Remove("LDAPUser")
            Session.Add("LDAPUser", Trim(objRST.Fields("LDAPUser").Value))
            Session.Remove("LDAPPassword")
            Session.Add("LDAPPassword", Trim(objRST.Fields("LDAPPassword").Value))
            Session.Remove("LDAPDescription")
            Session.Add("LDAPDescription", Trim(objRST.Fields("LDAPTarget").Value))
            Session.Remove("LDAPTarget")
            Session.Add("LDAPTarget", Trim(objRST.Fields("LDAPTarget").Value))

            objRST.Close()
            myAccess = Nothing
        End If

ErrorHandler:
    End Sub

    Private Sub AdministratorConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdministratorConsole.Click
        Response.Redirect("AdministratorConsole.aspx")
    End Sub

    Protected Sub HelpLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpLink.Click

        Response.Redirect("HelpConsole.aspx")

    End Sub

End Class
