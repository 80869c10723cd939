Imports System.Web.Mail
Imports system.Configuration
Imports System.Web
Partial Public Class KnownErrorResolution
    Inherits System.Web.UI.Page

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Only runs the designer initialisation, and InitializeComponent below is empty.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#Region " Web Form Designer Generated Code "
    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
#End Region

    ''' <summary>
    ''' Builds the resolution form for the known error whose ID is in
    ''' Session("RecordLockKnownErrorID"). It fills the two drop-downs, applies language text, reads
    ''' the record on first load and then lays unsaved session edits over it. A session with no such
    ''' ID gets only the lists and labels. The value -1 stops the load with a licence message.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        If Session("Tracing") = "False" Then
            ' With Tracing set to "False", any runtime error jumps to the end of the method and
            ' leaves the page half built. With any other value the error propagates normally.
            On Error GoTo EndofMethod
        End If
        ' Contact logins, including LDAP contacts, are sent to their console page and never see
        ' this form.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then

            Response.Redirect(Session("ConsolePage"))
        End If

        ' A stored non-zero LCID becomes the session locale. This changes how IsDate, CDate and
        ' IsNumeric read user input later in this request, so it must run before any parsing. A
        ' missing or zero value keeps the default locale.
        If Not IsNothing(Session("LCID")) Then
            If Not Session("LCID") = 0 Then
                Session.LCID = Session("LCID")
            End If
        End If
        ' Cleared on every request so a script message from an earlier postback is not shown
        ' again.
        ErrorMessage.Text = ""

        Dim Instance As Object
        Dim rstClosure As New ADODB.Recordset
        Dim rstRootCause As New ADODB.Recordset
        ' The list is filled only while it has no items. Index 0 is always a blank " " entry that
        ' other methods reuse to hold the record's or session's value, so it must be added before
        ' the fetched rows.
        If ClosureSource.Items.Count < 1 Then
            ClosureSource.Items.Add(" ")

            ' Creates the business object late-bound. It asks for closure sources filtered by
            ' EAModule='KnownError', at most 9999 rows, ordered by ClosureSourceID, and passes the
            ' caller's login type, login ID and session ID.
            Instance = CreateObject("EasyAccess.biz")
            rstClosure = Instance.eaget("ClosureSource", "ClosureSource", "EAModule='KnownError'", 9999, "ClosureSourceID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' MoveFirst is called only when rows exist, so an empty result leaves the list with
            ' just the blank entry.
            If rstClosure.EOF = False Then
                rstClosure.MoveFirst()
            End If


            ' Each row's ClosureSource value becomes both the text and the value of a new list
            ' item, in the order returned.
            Do While rstClosure.EOF = False
                ClosureSource.Items.Add(New System.Web.UI.WebControls.ListItem(rstClosure.Fields.Item("ClosureSource").Value))
                rstClosure.MoveNext()

            Loop
            rstClosure.Close()
            Instance = Nothing
        End If

        ' Same fill pattern as the closure sources, for root causes, with the blank entry again at
        ' index 0.
        If RootCause.Items.Count < 1 Then
            RootCause.Items.Add(" ")

            Instance = CreateObject("EasyAccess.biz")
            rstRootCause = Instance.eaget("RootCause", "RootCause", "EAModule='KnownError'", 9999, "RootCauseID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If rstRootCause.EOF = False Then
                rstRootCause.MoveFirst()
            End If


            Do While rstRootCause.EOF = False
                RootCause.Items.Add(New System.Web.UI.WebControls.ListItem(rstRootCause.Fields.Item("RootCause").Value))
                rstRootCause.MoveNext()

            Loop
            rstRootCause.Close()
            Instance = Nothing
        End If



        ' English tooltips and the label are set only on first load. Postbacks keep whatever the
        ' controls already hold.
        If Not (Page.IsPostBack) Then
            loadtooltip()
        End If


        ' Every language other than English gets its control text from Application items.
        If Not Session("Language") = "English" Then
            Translate()
        End If

        ' The first of up to three restores on a first load. A later restore after the database
        ' read decides what the user finally sees.
        If Not (Page.IsPostBack) Then
            RestoreDirtyData()
        End If

        ' Cleared on every load of this page, whatever path follows.
        Session.Remove("WorklogTimeEntryRedirect")

        'CHECK RECORD LOCKS
        Dim RecordLockKnownErrorID As Object
        ' Without this session ID nothing below runs. The form then shows only the empty lists and
        ' labels.
        RecordLockKnownErrorID = Session("RecordLockKnownErrorID")
        If RecordLockKnownErrorID Is Nothing Then
            'Do Nothing
        Else
            ' The value -1 is handled as an expired licence. The method exits before any record is
            ' read or any button is enabled.
            If RecordLockKnownErrorID = -1 Then
                ' The message is a client-side VBScript MsgBox placed in the ErrorMessage label.
                ' Its text is the Application item keyed by language plus the English sentence,
                ' and the box title comes from Session("MsgBoxTitle").
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & _
                Application.Item(Session("Language") & " Your Current Server License has expired. Please contact your .Biz Administrator.") _
               & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If

            ' When a worklog ID is also in session, the label gets the translated heading followed
            ' by the known error ID.
            If Not IsNothing(Session("RecordLockKnownErrorWorkLogID")) Then
                WorklogLabel.Text = Application.Item( _
                        Session("Language") & " Resolution for Known Error") & " " & Session("RecordLockKnownErrorID")
            End If


            ' On first load, unsaved edits are restored and the referring URL is kept in
            ' Session("LastPage"). Requests without a referrer simply leave LastPage removed.
            If Not Page.IsPostBack Then
                RestoreDirtyData()
                Session.Remove("LastPage")
                If Not Request.UrlReferrer Is Nothing Then Session.Add("LastPage", Request.UrlReferrer.ToString)
            End If
            'First Time Load or Navigated to Screen
            If Not RecordLockKnownErrorID Is Nothing And Not Page.IsPostBack Then
                WorklogLabel.Text = Application.Item( _
                        Session("Language") & " Resolution for Known Error") & " " & Session("RecordLockKnownErrorID")

                ' Only first loads reach the record query. The ID is already known to be set here,
                ' so postbacks keep the values already on the controls.
                Dim rst As ADODB.Recordset
                Instance = CreateObject("EasyAccess.biz")
                ' Asks for a single row (count 1) whose KnownErrorID equals the session ID. The ID
                ' is concatenated straight into the filter text.
                rst = Instance.EAGet("KnownError", "*", "KnownErrorID = " & RecordLockKnownErrorID, 1, "KnownErrorID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not rst.EOF Then
                ' Each column is copied only when it is not DBNull, so a null column leaves the
                ' control as it was. When no row matches, every control stays untouched.
                If Not IsDBNull(rst.Fields.Item("WorkAround").Value()) Then
                    WorkAround.Text = rst.Fields.Item("WorkAround").Value()
                End If
                If Not IsDBNull(rst.Fields.Item("WorkAroundDate").Value()) Then
                    WorkAroundDate.Text = rst.Fields.Item("WorkAroundDate").Value()
                End If

                If Not IsDBNull(rst.Fields.Item("ResolutionSummary").Value()) Then
                    ResolutionDescription.Text = rst.Fields.Item("ResolutionSummary").Value()
                End If
                If Not IsDBNull(rst.Fields.Item("CallDuration").Value()) Then
                    KnownErrorDuration.Text = rst.Fields.Item("CallDuration").Value()
                End If
                If Not IsDBNull(rst.Fields.Item("ResolutionDate").Value()) Then
                    ResolutionDate.Text = rst.Fields.Item("ResolutionDate").Value()
                End If
                If Not IsDBNull(rst.Fields.Item("RootCause").Value()) Then
                    ' The stored root cause overwrites the text of the blank item at index 0
                    ' rather than selecting a matching item. The list can therefore show the same
                    ' text twice: once at index 0 and once at its own position.
                    RootCause.Items(0).Text = rst.Fields.Item("RootCause").Value()
                End If
                If Not IsDBNull(rst.Fields.Item("ClosureSource").Value()) Then
                    ClosureSource.Items(0).Text = rst.Fields.Item("ClosureSource").Value()
                End If
                If Not IsDBNull(rst.Fields.Item("KnownError").Value()) Then
                    KnownErrorCreated.Text = rst.Fields.Item("KnownError").Value()
                End If
                If Not IsDBNull(rst.Fields.Item("KBID").Value()) Then
                    KnowledgebaseEntry.Text = rst.Fields.Item("KBID").Value()
                End If
                If Not IsDBNull(rst.Fields.Item("Submitter").Value()) Then
                    Submitter.Text = rst.Fields.Item("Submitter").Value()
                End If
                If Not IsDBNull(rst.Fields.Item("LastModifiedDate").Value()) Then
                    LastModifiedDate.Text = rst.Fields.Item("LastModifiedDate").Value()
                End If
                If Not IsDBNull(rst.Fields.Item("CreateDate").Value()) Then
                    CreateDate.Text = rst.Fields.Item("CreateDate").Value()
                End If
                If Not IsDBNull(rst.Fields.Item("LastModifiedBy").Value()) Then
                    LastModifiedBy.Text = rst.Fields.Item("LastModifiedBy").Value()
                End If
                End If
                ' The recordset is closed even when no row matched, and DBID then gets the ID that
                ' Yes_Click and AddResolution_Click use for their updates.
                rst.Close()
                DBID.Text = RecordLockKnownErrorID
                DeleteWorklog.Enabled = True
                ' This second restore runs after the database fill, so any edits saved in session
                ' before the user left the page win over the stored record.
                RestoreDirtyData()
            End If

            ' On first load the Delete button is enabled and given its translated caption.
            If Not IsNothing(Session("RecordLockKnownErrorID")) And Not Page.IsPostBack Then
                DBID.Text = Session("RecordLockKnownErrorID")
                DeleteWorklog.Enabled = True
                DeleteWorklog.Text = Application.Item(Session("Language") & " Delete")

            End If
            ' A locked record keeps Clear usable but turns off Delete and the resolution date. It
            ' is tested on every load, postbacks included.
            If Not IsNothing(Session("KnownErrorLocked")) AndAlso (Session("KnownErrorLocked") = "True") Then
                DeleteWorklog.Enabled = False
                ClearWorklog.Enabled = True
                ResolutionDate.Enabled = False
            End If
        End If

EndofMethod:
    End Sub
    ''' <summary>
    ''' Sets the English tooltip and heading directly, without Application lookups. For other
    ''' languages the heading comes from Page_Load instead.
    ''' </summary>
    Private Sub loadtooltip()

        ' Any language other than exactly "English" leaves the tooltip unset.
        If Session("Language") = "English" Then
            ResolutionDate.ToolTip = "Please enter the date the work was performed"
            WorklogLabel.Text = "Resolution for Known Error " & Session("RecordLockKnownErrorID")
        End If

    End Sub

    ''' <summary>
    ''' Every caption is the Application item named by the session language, a space and the English
    ''' caption. With Language "French", for example, the Search button reads the item "French
    ''' Search". A missing item yields Nothing, and the control's text then comes out empty.
    ''' </summary>
    Private Sub Translate()


        SearchButton.Text = Application.Item(Session("Language") & " Search")
        KnownErrorButton.Text = Application.Item(Session("Language") & " Known Error")
        Worklogs.Text = Application.Item(Session("Language") & " Worklogs")
        ResolutionButton.Text = Application.Item(Session("Language") & " Resolution")
        AttachmentsButton.Text = Application.Item(Session("Language") & " Attachments")
        Associations.Text = Application.Item(Session("Language") & " Associations")

        AuditButton.Text = Application.Item(Session("Language") & " Audit")


        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        IncidentConsole.Text = Application.Item(Session("Language") & " Incident Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        MyKnownErrorRequests.Text = Application.Item(Session("Language") & " My Known Errors")
        MyOpenIncidents.Text = Application.Item(Session("Language") & " My Open Incidents")
        NewKnownErrorRequest.Text = Application.Item(Session("Language") & " New Known Error")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        Logout.Text = Application.Item(Session("Language") & " Logout")

        WorkAroundLabel.Text = Application.Item(Session("Language") & " Workaround")
        WorkaroundDeterminedLabel.Text = Application.Item(Session("Language") & " Workaround Date")

        CommentLabel.Text = Application.Item(Session("Language") & " Resolution")
        ResolutionDateLabel.Text = Application.Item(Session("Language") & " Resolution Date")
        ResolutionDetailsLabel.Text = Application.Item(Session("Language") & " Resolution Details")
        RootCauseLabel.Text = Application.Item(Session("Language") & " Root Cause")
        ClosureSourceLabel.Text = Application.Item(Session("Language") & " Closure Source")
        KnownErrorCreatedLabel.Text = Application.Item(Session("Language") & " Known Error Created")
        KnowledgebaseEntryLabel.Text = Application.Item(Session("Language") & " Knowledgebase")

        DurationLabel1.Text = Application.Item(Session("Language") & " Duration")
        AddResolution.Text = Application.Item(Session("Language") & " Save")
        ClearWorklog.Text = Application.Item(Session("Language") & " Clear")
        DeleteWorklog.Text = Application.Item(Session("Language") & " Delete")
        Yes.Text = Application.Item(Session("Language") & " Yes")
        No.Text = Application.Item(Session("Language") & " No")

    End Sub

    ''' <summary>
    ''' Ends the whole session, so any saved unsaved edits and record IDs are dropped, then sends
    ''' the user to the login page.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then
            On Error GoTo EndofMethod
        End If
        Session.Abandon()
        Response.Redirect("Login.aspx")
EndofMethod:
    End Sub
    ''' <summary>
    ''' Returns the time reported by the business object. When Tracing is "False" and the call
    ''' fails, control jumps to the label and the web server's local Now is returned instead.
    ''' </summary>
    Public Function GetServerTime() As DateTime

        If Session("Tracing") = "False" Then
            On Error GoTo EndofMethod
        End If
        Dim bizObject As Object
        bizObject = CreateObject("EasyAccess.biz")
        GetServerTime = bizObject.GetServerTime
        bizObject = Nothing
        ' Stops the fallback below from overwriting a successful result.
        Exit Function
EndofMethod:
        Return Now

    End Function
    ''' <summary>
    ''' Each navigation handler in this class first saves the form's unsaved values into session,
    ''' then redirects. Coming back to this page restores them through RestoreDirtyData.
    ''' </summary>
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session("Tracing") = "False" Then
            On Error GoTo EndofMethod
        End If
        SaveDirtyData()
        Response.Redirect(Session("ConsolePage"))
EndofMethod:
    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        If Session("Tracing") = "False" Then
            On Error GoTo EndofMethod
        End If
        SaveDirtyData()
        Response.Redirect("KnownErrorAssociations.aspx")
EndofMethod:
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session("Tracing") = "False" Then
            On Error GoTo EndofMethod
        End If
        SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")
EndofMethod:
    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        If Session("Tracing") = "False" Then
            On Error GoTo EndofMethod
        End If
        SaveDirtyData()
        Response.Redirect("KnownErrorSearch.aspx")
EndofMethod:
    End Sub

    ''' <summary>
    ''' First half of a two-step delete. The button becomes a disabled "Are you sure?" prompt and
    ''' Yes and No are enabled. Nothing is written until Yes is clicked.
    ''' </summary>
    Private Sub DeleteWorklog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteWorklog.Click
        If Session("Tracing") = "False" Then
            On Error GoTo EndofMethod
        End If
        DeleteWorklog.Text = Application.Item(Session("Language") & " Are you sure?")
        DeleteWorklog.Enabled = False
        Yes.Enabled = True
        No.Enabled = True

EndofMethod:
    End Sub

    ''' <summary>
    ''' Carries out the confirmed delete by updating the known error row. The resolution,
    ''' workaround, known error and root-cause columns are blanked or set to NULL. The record itself
    ''' is not removed.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        If Session("Tracing") = "False" Then
            On Error GoTo EndofMethod
        End If
        Dim PKValue As String
        ' EAUpdate receives a 256-slot array. Only slots 0 to 10 are filled; the rest stay
        ' Nothing.
        Dim strFields(255) As Object

        ' Text columns are set to empty strings, while KBID, the duration and both dates are set
        ' to NULL.
        strFields(0) = "ResolutionSummary = ''"
        strFields(1) = "WorkAround = ''"
        strFields(2) = "KnownError = ''"
        strFields(3) = "KBID = NULL"
        strFields(4) = "CallDuration = NULL"
        strFields(5) = "RootCause = ''"
        strFields(6) = "ClosureSource = ''"
        strFields(7) = "ResolutionDate = NULL"
        strFields(8) = "WorkAroundDate = NULL"

        ' Server time is used only when the session asks for it. Otherwise the web server's clock
        ' stamps the change.
        Dim ServerTime As DateTime
        If Session("ServerTime") = "Enabled" Then
            ServerTime = GetServerTime()
        Else
            ServerTime = Now
        End If

        Dim LastModifiedDateString As String
        ' Parts are joined without zero padding and without seconds, so a time of 9:07 becomes
        ' "9:7". Year, month and day are likewise written as plain numbers separated by dashes.
        LastModifiedDateString = Year(ServerTime) & "-" & Month(ServerTime) & "-" & Day(ServerTime) & " " & Hour(ServerTime) & ":" & Minute(ServerTime)
        strFields(9) = "LastModifiedDate = '" & LastModifiedDateString & "'"
        ' Single quotes in the login ID are doubled so the value stays inside its quoted SQL
        ' literal, for example O'Neil becomes O''Neil.
        strFields(10) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"

        Dim bizObject As Object
        Dim Result As Object
        Dim UserName As String
        UserName = Session("LoginID")
        ' This check runs after the field list is built. A non-numeric DBID, such as the empty
        ' text before a record is loaded, leaves without any update.
        If Not IsNumeric(DBID.Text) Then
            Exit Sub
        End If
        Dim FieldName As String
        ' Invariant culture keeps a plain digit form in the filter whatever Session.LCID was set
        ' to. For example, "42" gives "KnownErrorID = 42".
        FieldName = "KnownErrorID = " & CDec(DBID.Text).ToString(System.Globalization.CultureInfo.InvariantCulture)
        Dim ReturnValue As Object
        ReturnValue = DBID.Text

        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.EAUpdate(ReturnValue, "KnownError", FieldName, UserName, strFields, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        ' Session copies of the old edits are dropped so the reload below cannot restore the
        ' values just deleted.
        ClearDirtyData()


        DeleteWorklog.Text = Application.Item(Session("Language") & " Delete")
        DeleteWorklog.Enabled = False
        Yes.Enabled = False
        No.Enabled = False
        WorklogLabel.Text = Application.Item(Session("Language") & " Resolution for Known Error") & " " & Session("RecordLockKnownErrorID")

        ' Redirecting to this same page makes Page_Load run as a first load and read the now-blank
        ' record from the database.
        Response.Redirect("KnownErrorResolution.aspx")
EndofMethod:

    End Sub

    ''' <summary>
    ''' Cancels the delete prompt: the Delete caption comes back, Delete is enabled again and Yes
    ''' and No are disabled.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        If Session("Tracing") = "False" Then
            On Error GoTo EndofMethod
        End If
        DeleteWorklog.Text = Application.Item(Session("Language") & " Delete")
        DeleteWorklog.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
EndofMethod:

    End Sub

    ''' <summary>
    ''' Empties the form controls only and sends nothing to the database. Clearing the session
    ''' copies means that returning to the page shows the stored record again.
    ''' </summary>
    Private Sub ClearWorklog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearWorklog.Click
        If Session("Tracing") = "False" Then
            On Error GoTo EndofMethod
        End If
        DeleteWorklog.Enabled = False
        DeleteWorklog.Text = Application.Item(Session("Language") & " Delete")
        WorkAround.Text = ""
        ResolutionDate.Text = ""
        KnownErrorDuration.Text = ""
        WorkAroundDate.Text = ""
        ResolutionDescription.Text = ""
        KnownErrorCreated.Text = ""
        KnowledgebaseEntry.Text = ""
        ' The blank entry at index 0 gets its " " text back and is selected, undoing any value
        ' written into it by a load or restore.
        RootCause.Items(0).Text = " "
        RootCause.SelectedIndex = 0
        ClosureSource.Items(0).Text = " "
        ClosureSource.SelectedIndex = 0

        WorklogLabel.Text = Application.Item(Session("Language") & " Resolution for Known Error") & " " & Session("RecordLockKnownErrorID")
        ClearDirtyData()
EndofMethod:

    End Sub


    ''' <summary>
    ''' Has no Handles clause, so nothing in this class attaches it to an event. It sets the
    ''' StartNewKnownError flag and opens KnownError.aspx without saving edits.
    ''' </summary>
    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo EndofMethod
        End If
        Session.Remove("StartNewKnownError")
        Session.Add("StartNewKnownError", "True")
        Response.Redirect("KnownError.aspx")
EndofMethod:

    End Sub

    ''' <summary>
    ''' Asks the business object whether the agent has the given permission type for a module. If an
    ''' error occurs with Tracing "False", the function ends before assignment and returns False.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then
            On Error GoTo EndofMethod
        End If
        ' LDAP logins are checked under the login type name instead of the agent ID passed in.
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        Dim bizObject As Object
        Dim Result As Boolean
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        CheckPermissions = Result
        bizObject = Nothing


EndofMethod:

    End Function

    ''' <summary>
    ''' Copies each editable field into its own session key, removing the old entry first so Add
    ''' cannot collide. RestoreDirtyData reads the same keys back and ClearDirtyData removes them.
    ''' </summary>
    Public Sub SaveDirtyData()
        '  When users click away from the page, preserve data that 
        '  might not be saved back to the database.
        If Session("Tracing") = "False" Then
            On Error GoTo EndofMethod
        End If

        If Not IsNothing(ResolutionDescription.Text) Then
            Session.Remove("KnownErrorResolutionDescription")
            Session.Add("KnownErrorResolutionDescription", ResolutionDescription.Text)
        End If
        If Not IsNothing(KnownErrorDuration.Text) Then
            Session.Remove("KnownErrorKnownErrorDuration")
            Session.Add("KnownErrorKnownErrorDuration", KnownErrorDuration.Text)
        End If

        If Not IsNothing(ResolutionDate.Text) Then
            Session.Remove("KnownErrorResolutionDate")
            Session.Add("KnownErrorResolutionDate", ResolutionDate.Text)
        End If

        If Not IsNothing(WorkAround.Text) Then
            Session.Remove("KnownErrorWorkAround")
            Session.Add("KnownErrorWorkAround", WorkAround.Text)
        End If
        If Not IsNothing(WorkAroundDate.Text) Then
            Session.Remove("KnownErrorWorkAroundDate")
            Session.Add("KnownErrorWorkAroundDate", WorkAroundDate.Text)
        End If

        ' Only the selected item's text is saved, not its index. A selection of "Hardware" at
        ' index 3 is therefore later restored as the text of index 0.
        If Not IsNothing(RootCause.SelectedItem) Then
            Session.Remove("KnownErrorRootCause")
            Session.Add("KnownErrorRootCause", RootCause.SelectedItem.Text)
        End If

        If Not IsNothing(ClosureSource.SelectedItem) Then
            Session.Remove("KnownErrorClosureSource")
            Session.Add("KnownErrorClosureSource", ClosureSource.SelectedItem.Text)
        End If


        If Not IsNothing(KnowledgebaseEntry.Text) Then
            Session.Remove("KnownErrorKnowledgebaseEntry")
            Session.Add("KnownErrorKnowledgebaseEntry", KnowledgebaseEntry.Text)
        End If


        If Not IsNothing(KnownErrorCreated.Text) Then
            Session.Remove("KnownErrorKnownErrorCreated")
            Session.Add("KnownErrorKnownErrorCreated", KnownErrorCreated.Text)

        End If

EndofMethod:

    End Sub

    ''' <summary>
    ''' Writes each saved session value back into its control. Keys that are absent leave the
    ''' control unchanged, so it can be called several times in one load, as Page_Load does.
    ''' </summary>
    Public Sub RestoreDirtyData()
        If Session("Tracing") = "False" Then
            On Error GoTo EndofMethod
        End If

        If Not IsNothing(Session("KnownErrorResolutionDescription")) Then
            ResolutionDescription.Text = Session("KnownErrorResolutionDescription")
        End If
        If Not IsNothing(Session("KnownErrorKnownErrorDuration")) Then
            KnownErrorDuration.Text = Session("KnownErrorKnownErrorDuration")
        End If

        If Not IsNothing(Session("KnownErrorResolutionDate")) Then
            ResolutionDate.Text = Session("KnownErrorResolutionDate")
        End If


        If Not IsNothing(Session("KnownErrorKnownErrorCreated")) Then
            KnownErrorCreated.Text = Session("KnownErrorKnownErrorCreated")
        End If
        If Not IsNothing(Session("KnownErrorKnowledgebaseEntry")) Then
            KnowledgebaseEntry.Text = Session("KnownErrorKnowledgebaseEntry")
        End If
        ' The list may still be empty here, so a blank entry is added first. Selecting index 0 and
        ' setting its text needs at least one item.
        If Not IsNothing(Session("KnownErrorRootCause")) Then
            If RootCause.Items.Count < 1 Then
                RootCause.Items.Add(" ")
            End If
            ' The saved text is placed into index 0 and selected. This matches how Page_Load shows
            ' the stored root cause and how AddResolution_Click reads SelectedItem.
            RootCause.SelectedIndex = 0
            RootCause.SelectedItem.Text = Session("KnownErrorRootCause")
        End If
        If Not IsNothing(Session("KnownErrorClosureSource")) Then
            If ClosureSource.Items.Count < 1 Then
                ClosureSource.Items.Add(" ")
            End If
            ClosureSource.SelectedIndex = 0
            ClosureSource.SelectedItem.Text = Session("KnownErrorClosureSource")
        End If

        If Not IsNothing(Session("KnownErrorWorkAroundDate")) Then
            WorkAroundDate.Text = Session("KnownErrorWorkAroundDate")
        End If

        If Not IsNothing(Session("KnownErrorWorkAround")) Then
            WorkAround.Text = Session("KnownErrorWorkAround")
        End If


EndofMethod:

    End Sub

    ''' <summary>
    ''' Removes every session key this page's save and restore use. Removing a key that is not
    ''' present does nothing.
    ''' </summary>
    Sub ClearDirtyData()
        If Session("Tracing") = "False" Then
            On Error GoTo EndofMethod
        End If


        Session.Remove("KnownErrorResolutionDescription")
        Session.Remove("KnownErrorWorkAround")
        Session.Remove("KnownErrorDuration")
        Session.Remove("KnownErrorKnownErrorDuration")
        Session.Remove("KnownErrorResolutionDate")
        Session.Remove("KnownErrorRootCause")
        Session.Remove("KnownErrorClosureSource")
        Session.Remove("KnownErrorKnownErrorCreated")
        Session.Remove("KnownErrorKnowledgebase")
        Session.Remove("KnownErrorKnowledgebaseEntry")
        Session.Remove("KnownErrorWorkAroundDate")
EndofMethod:


    End Sub

    ''' <summary>
    ''' Saves edits before leaving for the password page so they can be restored on return.
    ''' </summary>
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then
            On Error GoTo EndofMethod
        End If

        'Return to Password Change Screen
        'Return to same status
        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")
EndofMethod:

    End Sub

    ''' <summary>
    ''' No Handles clause, so nothing here attaches it to an event. Like the other navigation
    ''' handlers, it saves edits and opens KnownError.aspx.
    ''' </summary>
    Private Sub ProblemButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo EndofMethod
        End If
        SaveDirtyData()
        Response.Redirect("KnownError.aspx")
EndofMethod:

    End Sub


    ''' <summary>
    ''' No Handles clause, so nothing in this class attaches it. It saves edits and opens the
    ''' approvals page.
    ''' </summary>
    Private Sub ApprovalsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo EndofMethod
        End If
        SaveDirtyData()
        Response.Redirect("KnownErrorApprovals.aspx")
EndofMethod:

    End Sub

    Private Sub TasksButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo EndofMethod
        End If
        SaveDirtyData()
        Response.Redirect("KnownErrorTasks.aspx")
EndofMethod:

    End Sub


    Private Sub Finances_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo EndofMethod
        End If
        SaveDirtyData()
        Response.Redirect("KnownErrorFinance.aspx")
EndofMethod:

    End Sub

    ''' <summary>
    ''' No Handles clause; if invoked it saves edits and opens the change console.
    ''' </summary>
    Private Sub ChangeConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo EndofMethod
        End If
        ' Used to navigate to the CHANGE Console
        SaveDirtyData()
        Response.Redirect("ChangeConsole.aspx")
EndofMethod:

    End Sub

    Private Sub ImpactedAreas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo EndofMethod
        End If
        SaveDirtyData()
        Response.Redirect("KnownErrorImpactedAreas.aspx")
EndofMethod:

    End Sub


    ''' <summary>
    ''' Saves edits, then opens the attachments page.
    ''' </summary>
    Private Sub AttachmentsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AttachmentsButton.Click
        If Session("Tracing") = "False" Then
            On Error GoTo EndofMethod
        End If
        SaveDirtyData()
        Response.Redirect("KnownErrorAttachments.aspx")
EndofMethod:

    End Sub
    Private Sub AuditButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AuditButton.Click
        If Session("Tracing") = "False" Then
            On Error GoTo EndofMethod
        End If
        SaveDirtyData()
        Response.Redirect("KnownErrorAudit.aspx")
EndofMethod:

    End Sub

    Private Sub MyChangeRequests_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo EndofMethod
        End If
        SaveDirtyData()
        Response.Redirect("KnownErrorSearch.aspx")
EndofMethod:

    End Sub

    Private Sub MyPendingApprovals_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo EndofMethod
        End If
        SaveDirtyData()
        Response.Redirect("KnownErrorSearch.aspx")
EndofMethod:

    End Sub

    ''' <summary>
    ''' No Handles clause. Unlike the other "new" handlers, it clears saved edits before flagging
    ''' StartNewKnownError, so nothing from this form is restored later.
    ''' </summary>
    Private Sub NewChangeRequest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo EndofMethod
        End If
        ClearDirtyData()
        Session.Remove("StartNewKnownError")
        Session.Add("StartNewKnownError", "True")
        Response.Redirect("KnownError.aspx")
EndofMethod:

    End Sub

    ''' <summary>
    ''' Drops saved edits and reloads this page, so it shows the record exactly as stored.
    ''' </summary>
    Private Sub ResolutionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResolutionButton.Click
        If Session("Tracing") = "False" Then
            On Error GoTo EndofMethod
        End If
        ClearDirtyData()
        Response.Redirect("KnownErrorResolution.aspx")
EndofMethod:

    End Sub

    Private Sub IncidentConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentConsole.Click
        If Session("Tracing") = "False" Then
            On Error GoTo EndofMethod
        End If
        SaveDirtyData()
        Response.Redirect("IncidentConsole.aspx")
EndofMethod:

    End Sub


    ''' <summary>
    ''' No Handles clause. It saves edits, then sets the open-problem flag to "True" and the
    ''' priority-1 flag to "False" before opening the problem search.
    ''' </summary>
    Private Sub MyProblemRequests_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo EndofMethod
        End If
        SaveDirtyData()

        Session.Remove("OpenProblemRedirect")
        Session.Add("OpenProblemRedirect", "True")

        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "False")
        Response.Redirect("ProblemSearch.aspx")
EndofMethod:

    End Sub


    ''' <summary>
    ''' Saves edits, sets OpenIncidentRedirect to "True" and Priority1Redirect to "False", and
    ''' removes the stored grid page before opening the incident search.
    ''' </summary>
    Private Sub MyOpenIncidents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyOpenIncidents.Click
        If Session("Tracing") = "False" Then
            On Error GoTo EndofMethod
        End If

        SaveDirtyData()

        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")

        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "False")
        Session.Remove("SearchDatagridPage")
        Response.Redirect("Search.aspx")
EndofMethod:

    End Sub

    ''' <summary>
    ''' No Handles clause. It flags StartNewKnownError without saving or clearing this form's edits.
    ''' </summary>
    Private Sub NewProblemRequest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo EndofMethod
        End If
        Session.Remove("StartNewKnownError")
        Session.Add("StartNewKnownError", "True")
        Response.Redirect("KnownError.aspx")
EndofMethod:

    End Sub
    ''' <summary>
    ''' Checks the inputs, builds SET clauses for columns 0 to 10 and sends them through EAUpdate
    ''' for the record in DBID. It then clears saved edits and reloads the page so the stored values
    ''' are shown. Any failed check shows a MsgBox and writes nothing.
    ''' </summary>
    Private Sub AddResolution_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddResolution.Click

        If Session("Tracing") = "False" Then
            On Error GoTo EndofMethod
        End If

        ' An empty resolution date is allowed and later stored as NULL. Any other text must parse
        ' as a date under the session locale.
        If IsDate(ResolutionDate.Text) = False And ResolutionDate.Text <> "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & _
            Application.Item(Session("Language") & " The Resolution Date is not a correct Date format. Please select using the Calendar.") _
           & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If IsDate(ResolutionDate.Text) = False And ResolutionDate.Text <> "" And Not IsNothing(ResolutionDate.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & _
            Application.Item(Session("Language") & " The Resolution Date is not a correct Date format. Please select using the Calendar.") _
           & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' The duration may be empty, which becomes NULL below. Otherwise it must be numeric under
        ' the current locale.
        If IsNumeric(KnownErrorDuration.Text) = False And KnownErrorDuration.Text <> "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & _
            Application.Item(Session("Language") & " The Duration is not the correct format. Please enter a number.") _
           & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' Whitespace alone counts as empty here, but the untrimmed text is what gets sent as KBID.
        If IsNumeric(KnowledgebaseEntry.Text) = False And (Trim(KnowledgebaseEntry.Text) <> "") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & _
            Application.Item(Session("Language") & " The Knowledgebase Entry must be a number.") _
           & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' The same 256-slot layout as Yes_Click. Slot order matches there so both updates touch
        ' the same columns.
        Dim strFields(255) As Object


        ' Single quotes are doubled inside each quoted literal, so a description containing it's
        ' is sent as it''s.
        strFields(0) = "ResolutionSummary = '" & Replace(Replace(ResolutionDescription.Text, "'", "''") & "'", ";", ";")
        strFields(1) = "WorkAround = '" & Replace(WorkAround.Text, "'", "''") & "'"
        strFields(2) = "KnownError = '" & Replace(KnownErrorCreated.Text, "'", "''") & "'"
        ' KBID is sent as a quoted string. An empty entry becomes KBID = '' here, whereas
        ' Yes_Click sets NULL.
        strFields(3) = "KBID = '" & Replace(KnowledgebaseEntry.Text, "'", "''") & "'"

        If KnownErrorDuration.Text = "" Then
            strFields(4) = "CallDuration = NULL"
        Else
            ' CDec reads the text under the session locale and the invariant ToString writes it
            ' with a decimal point. For example, under a comma-decimal locale "1,5" becomes
            ' CallDuration = 1.5.
            strFields(4) = "CallDuration = " & CDec(KnownErrorDuration.Text).ToString(System.Globalization.CultureInfo.InvariantCulture)
        End If
        ' With no selected item, slot 5 stays Nothing and is left out of the update's fields.
        If Not IsNothing(RootCause.SelectedItem) Then

            ' The blank placeholder " " is stored as an empty string rather than a space.
            If RootCause.SelectedItem.Text <> " " Then
                strFields(5) = "RootCause = '" & Replace(RootCause.SelectedItem.Text, "'", "''") & "'"
            Else
                strFields(5) = "RootCause = ''"
            End If
        End If
        If Not IsNothing(ClosureSource.SelectedItem) Then
            If ClosureSource.SelectedItem.Text <> " " Then
                strFields(6) = "ClosureSource = '" & Replace(ClosureSource.SelectedItem.Text, "'", "''") & "'"
            Else
                strFields(6) = "ClosureSource = ''"
            End If
        End If
        ' A parsable date is rewritten as year-month-day hour:minute:second without zero padding,
        ' after parsing under the session locale. For example, 14:05:09 becomes "14:5:9". Blank or
        ' unparsable text becomes NULL.
        If Trim(ResolutionDate.Text).Length <> 0 And IsDate(ResolutionDate.Text) = True Then
            Dim DateString As String
            DateString = ""
            DateString = Year(CDate(ResolutionDate.Text)) & "-" & Month(CDate(ResolutionDate.Text)) & "-" & Microsoft.VisualBasic.Day(CDate(ResolutionDate.Text)) & " " & Hour(CDate(ResolutionDate.Text)) & ":" & Minute(CDate(ResolutionDate.Text)) & ":" & Second(CDate(ResolutionDate.Text))
            strFields(7) = "ResolutionDate = '" & Trim(DateString) & "'"
        Else
            strFields(7) = "ResolutionDate = NULL"
        End If
        If Trim(WorkAroundDate.Text).Length <> 0 And IsDate(WorkAroundDate.Text) = True Then
            Dim DateString As String
            DateString = ""
            DateString = Year(CDate(WorkAroundDate.Text)) & "-" & Month(CDate(WorkAroundDate.Text)) & "-" & Microsoft.VisualBasic.Day(CDate(WorkAroundDate.Text)) & " " & Hour(CDate(WorkAroundDate.Text)) & ":" & Minute(CDate(WorkAroundDate.Text)) & ":" & Second(CDate(WorkAroundDate.Text))
            strFields(8) = "WorkAroundDate = '" & Trim(DateString) & "'"

        Else
            strFields(8) = "WorkAroundDate = NULL"
        End If

        ' Same timestamp rule as Yes_Click: server time only when enabled, with seconds left out
        ' of the string.
        Dim ServerTime As DateTime
        If Session("ServerTime") = "Enabled" Then
            ServerTime = GetServerTime()
        Else
            ServerTime = Now
        End If

        Dim LastModifiedDateString As String
        LastModifiedDateString = Year(ServerTime) & "-" & Month(ServerTime) & "-" & Microsoft.VisualBasic.Day(ServerTime) & " " & Hour(ServerTime) & ":" & Minute(ServerTime)
        strFields(9) = "LastModifiedDate = '" & LastModifiedDateString & "'"
        strFields(10) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"

        Dim bizObject As Object
        Dim Result As Object
        Dim UserName As String
        UserName = Session("LoginID")
        ' A non-numeric DBID, for example before any record was loaded, exits after validation
        ' without updating or clearing anything.
        If Not IsNumeric(DBID.Text) Then
            Exit Sub
        End If
        Dim FieldName As String
        FieldName = "KnownErrorID = " & CDec(DBID.Text).ToString(System.Globalization.CultureInfo.InvariantCulture)
        Dim ReturnValue As Object
        ReturnValue = DBID.Text

        bizObject = CreateObject("EasyAccess.biz")
        ' The ID filter uses the invariant digit form, while DBID.Text is passed unchanged as the
        ' first argument.
        Result = bizObject.EAUpdate(ReturnValue, "KnownError", FieldName, UserName, strFields, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        ' Saved edits are dropped only after the update call, so failed validation earlier keeps
        ' them.
        Call ClearDirtyData()


        WorklogLabel.Text = Application.Item(Session("Language") & " Resolution for Known Error") & " " & Session("RecordLockKnownErrorID")


        Dim RecordLockWorklogID As Object
        If CStr(Session("RecordLockKnownErrorID")) <> "" And Not Session("RecordLockKnownErrorID") Then
            RecordLockWorklogID = Session("RecordLockKnownErrorID")
        End If
        ' Reloading as a first load makes Page_Load read back the saved record.
        Response.Redirect("KnownErrorResolution.aspx")
EndofMethod:

    End Sub

    ''' <summary>
    ''' Saves edits, then opens the worklog page.
    ''' </summary>
    Private Sub Worklogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Worklogs.Click
        If Session("Tracing") = "False" Then
            On Error GoTo EndofMethod
        End If
        SaveDirtyData()
        Response.Redirect("KnownErrorWorklog.aspx")
EndofMethod:

    End Sub

    Private Sub KnownErrorButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KnownErrorButton.Click
        If Session("Tracing") = "False" Then
            On Error GoTo EndofMethod
        End If
        SaveDirtyData()
        Response.Redirect("KnownError.aspx")
EndofMethod:

    End Sub
    ''' <summary>
    ''' Saves edits, sets OpenKnownErrorRedirect to "True" and removes the stored grid page before
    ''' opening the known error search.
    ''' </summary>
    Private Sub MyKnownErrorRequests_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyKnownErrorRequests.Click
        If Session("Tracing") = "False" Then
            On Error GoTo EndofMethod
        End If
        SaveDirtyData()
        Session.Remove("OpenKnownErrorRedirect")
        Session.Add("OpenKnownErrorRedirect", "True")
        Session.Remove("KnownErrorSearchDatagridPage")
        Response.Redirect("KnownErrorSearch.aspx")
EndofMethod:

    End Sub

    ''' <summary>
    ''' Flags StartNewKnownError and opens KnownError.aspx without saving this form's edits.
    ''' </summary>
    Private Sub NewKnownErrorRequest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewKnownErrorRequest.Click
        If Session("Tracing") = "False" Then
            On Error GoTo EndofMethod
        End If
        Session.Remove("StartNewKnownError")
        Session.Add("StartNewKnownError", "True")
        Response.Redirect("KnownError.aspx")
EndofMethod:

    End Sub

    ''' <summary>
    ''' Unlike the other navigation handlers, it has no Tracing guard and saves no edits before
    ''' leaving, so unsaved changes are not kept in session.
    ''' </summary>
    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub
End Class
