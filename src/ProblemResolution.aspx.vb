''' <summary>
''' Edits the resolution fields of one problem record: workaround and its date, resolution summary
''' and date, duration, root cause, closure source, known-error and knowledgebase values. Page_Load
''' fills the two lookup lists and, on the first request, loads the row whose ID is in
''' Session("RecordLockProblemID") through the late-bound EasyAccess.biz component, then lays any
''' session-held unsaved edits over it. AddResolution_Click validates the form and writes it back as
''' an array of SQL assignment strings, while DeleteWorklog, Yes and No form a two-step confirmation
''' that blanks those columns. Navigation handlers call SaveDirtyData before redirecting so
''' RestoreDirtyData can refill the form on return, and the save, delete, clear and Resolution
''' actions call ClearDirtyData instead. Most methods swallow errors in ERR_HANDLER only when
''' Session("Tracing") is the string "False"; otherwise errors propagate.
''' </summary>
Public Class ProblemResolution
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents IncidentButton As System.Web.UI.WebControls.Button
    Protected WithEvents SearchButton As System.Web.UI.WebControls.Button
    Protected WithEvents DurationLabel1 As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Holds the resolution date, whatever its name and tooltip say; it is loaded from and saved to
    ''' the ResolutionDate column.
    ''' </summary>
    Protected WithEvents WorklogDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents CommentLabel As System.Web.UI.WebControls.Label
    Protected WithEvents About As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents WorklogLabel As System.Web.UI.WebControls.Label
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents WorklogButton As System.Web.UI.WebControls.Button
    Protected WithEvents Attachments As System.Web.UI.WebControls.Button
    Protected WithEvents Audit As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteWorklog As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Yes and No stay disabled until DeleteWorklog_Click arms them, so blanking the resolution
    ''' takes two clicks.
    ''' </summary>
    Protected WithEvents Yes As System.Web.UI.WebControls.Button
    Protected WithEvents No As System.Web.UI.WebControls.Button
    Protected WithEvents ClearWorklog As System.Web.UI.WebControls.Button
    Protected WithEvents Panel9 As System.Web.UI.WebControls.Panel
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
    Protected WithEvents Finances As System.Web.UI.WebControls.Button
    Protected WithEvents ProblemButton As System.Web.UI.WebControls.Button
    Protected WithEvents ResolutionButton As System.Web.UI.WebControls.Button
    Protected WithEvents IncidentConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents MyOpenIncidents As System.Web.UI.WebControls.LinkButton
    Protected WithEvents MyProblemRequests As System.Web.UI.WebControls.LinkButton
    Protected WithEvents NewProblemRequest As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ResolutionDateLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Mapped to the CallDuration column, both when loading and when saving.
    ''' </summary>
    Protected WithEvents ProblemDuration As System.Web.UI.WebControls.TextBox
    Protected WithEvents WorkAroundLabel As System.Web.UI.WebControls.Label
    Protected WithEvents WorkAround As System.Web.UI.WebControls.TextBox
    Protected WithEvents RootCauseLabel As System.Web.UI.WebControls.Label
    Protected WithEvents RootCause As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ClosureSourceLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ClosureSource As System.Web.UI.WebControls.DropDownList
    Protected WithEvents WorkaroundDeterminedLabel As System.Web.UI.WebControls.Label
    Protected WithEvents WorkAroundDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents KnownErrorCreatedLabel As System.Web.UI.WebControls.Label
    Protected WithEvents KnownErrorCreated As System.Web.UI.WebControls.TextBox
    Protected WithEvents KnowledgebaseEntryLabel As System.Web.UI.WebControls.Label
    Protected WithEvents KnowledgebaseEntry As System.Web.UI.WebControls.TextBox
    Protected WithEvents ResolutionDetailsLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ResolutionDescription As System.Web.UI.WebControls.TextBox
    Protected WithEvents AddResolution As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Carries the problem ID across postbacks; save and delete build their ProblemID filter from
    ''' it through Val, so text that does not start with a number gives ProblemID = 0.
    ''' </summary>
    Protected WithEvents DBID As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Receives a script block with a client-side VBScript MsgBox for validation and license
    ''' messages; Page_Load empties it on every request, so each message shows only once.
    ''' </summary>
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton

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
        ' The handler is installed only when Session("Tracing") is exactly "False"; any other
        ' value, including a missing one, lets errors surface so they can be seen while tracing.
        If Session("Tracing") = "False" Then On Error GoTo ERR_HANDLER

        ' Contact logins never see this page and are sent back to their console page.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ErrorMessage.Text = ""

        ' Setting Session.LCID changes the culture of the current request, which governs how
        ' IsDate, IsNumeric, CDbl and the date-to-text conversions below read and write values; 0
        ' is treated as not set.
        If Not IsNothing(Session("LCID")) Then
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If

        Dim objRsTemp As New ADODB.Recordset
        Dim objRs As New ADODB.Recordset
        ' EasyAccess is late-bound, so its method names and argument lists are only checked at run
        ' time.
        Dim EasyAccess, RecordLockProblemID

        'Populate the ClosureSource combobox
        If ClosureSource.Items.Count < 1 Then
            ' Item 0 is a blank placeholder; load and restore later overwrite its text to show a
            ' stored value, and AddResolution_Click saves a single-space text as an empty string.
            ClosureSource.Items.Add(" ")
            EasyAccess = CreateObject("EasyAccess.biz")
            ' Asks for the ClosureSource column of rows whose EAModule is 'Problem', at most 9999
            ' of them, ordered by ClosureSourceID.
            objRs = EasyAccess.EAGet("ClosureSource", "ClosureSource", "EAModule='Problem'", 9999, "ClosureSourceID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' Guarding MoveFirst avoids an ADO error when the lookup returns no rows; the list
            ' then holds only the blank entry.
            If Not objRs.EOF Then objRs.MoveFirst()
            While Not objRs.EOF
                ClosureSource.Items.Add(New System.Web.UI.WebControls.ListItem(objRs.Fields("ClosureSource").Value))
                objRs.MoveNext()
            End While
            objRs.Close()
            EasyAccess = Nothing
        End If

        'Populate the RootCause combobox
        If RootCause.Items.Count < 1 Then
            ' Same pattern as ClosureSource: blank item 0 first, then each RootCause value for the
            ' Problem module in RootCauseID order.
            RootCause.Items.Add(" ")
            EasyAccess = CreateObject("EasyAccess.biz")
            objRs = EasyAccess.EAGet("RootCause", "RootCause", "EAModule='Problem'", 9999, "RootCauseID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not objRs.EOF Then objRs.MoveFirst()
            While Not objRs.EOF
                RootCause.Items.Add(New System.Web.UI.WebControls.ListItem(objRs.Fields("RootCause").Value))
                objRs.MoveNext()
            End While
            objRs.Close()
            EasyAccess = Nothing
        End If

        loadtooltip()

        ' Translation runs only on the first request; the translated captions then persist in view
        ' state across postbacks, and English sessions keep the markup texts.
        If Session("Language") <> "English" And Not Page.IsPostBack Then
            Call Translate()
        End If
        ' Captions come from Application items keyed by language name, a space and the English
        ' phrase; for example Language "German" reads the item "German Resolution for Problem".
        ' The problem ID is appended with no separator here.
        WorklogLabel.Text = Application.Item(Session("Language") & " Resolution for Problem") & Session("RecordLockProblemID")


        Session.Remove("WorklogTimeEntryRedirect")
        RecordLockProblemID = Session("RecordLockProblemID")

        ' Without a locked problem in the session nothing is loaded and the form shows only the
        ' filled lists.
        If RecordLockProblemID Is Nothing Then
            Exit Sub
        End If

        '-------------------------------------
        ' Check return for LockProblemRecord
        '-------------------------------------
        If RecordLockProblemID = -1 Then
            ' A RecordLockProblemID of -1 means the server license has expired; the page shows
            ' that message in a box and loads no data.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Your current server license has expired. Please contact your .Biz Administrator.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        Else
            ' When a worklog ID is also in the session the label names it too, though on the first
            ' request the branch below overwrites this label again.
            If Not IsNothing(Session("RecordLockProblemWorkLogID")) Then
                WorklogLabel.Text = Application.Item(Session("Language") & " WorkLog") & " " & Session("RecordLockProblemWorkLogID") & Application.Item(Session("Language") & " for Problem") & Session("RecordLockProblemID")
            End If

            If Not Page.IsPostBack Then
                ' On the first request any saved unsaved edits are restored, and the referring URL
                ' is kept in Session("LastPage").
                Call RestoreDirtyData()
                Session.Remove("LastPage")
                If Not Request.UrlReferrer Is Nothing Then Session.Add("LastPage", Request.UrlReferrer.ToString)
            End If

            ' The problem row is read only on the first request; on postbacks the control values
            ' come from view state and the user's typing.
            If Not RecordLockProblemID Is Nothing And Not Page.IsPostBack Then
                WorklogLabel.Text = Application.Item(Session("Language") & " Resolution For Problem") & " " & Session("RecordLockProblemID")

                EasyAccess = CreateObject("EasyAccess.biz")
                ' Asks for all columns of the single row whose ProblemID equals the locked ID. If
                ' no row matches, reading Fields on the empty recordset raises an ADO error that
                ' ends Page_Load.
                objRsTemp = EasyAccess.EAGet("Problem", "*", "ProblemID = " & RecordLockProblemID, 1, "ProblemID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

                ' Each column is copied only when not DBNull, so a null column leaves whatever the
                ' control already holds, including a value restored from the session just above.
                If Not IsDBNull(objRsTemp.Fields("WorkAround").Value) Then
                    WorkAround.Text = objRsTemp.Fields("WorkAround").Value
                End If
                If Not IsDBNull(objRsTemp.Fields("WorkAroundDate").Value) Then
                    WorkAroundDate.Text = objRsTemp.Fields("WorkAroundDate").Value
                End If
                If Not IsDBNull(objRsTemp.Fields("ResolutionSummary").Value) Then
                    ResolutionDescription.Text = objRsTemp.Fields("ResolutionSummary").Value
                End If
                If Not IsDBNull(objRsTemp.Fields("CallDuration").Value) Then
                    ProblemDuration.Text = objRsTemp.Fields("CallDuration").Value
                End If
                If Not IsDBNull(objRsTemp.Fields("ResolutionDate").Value) Then
                    WorklogDate.Text = objRsTemp.Fields("ResolutionDate").Value
                End If
                If Not IsDBNull(objRsTemp.Fields("RootCause").Value) Then
                    ' The stored root cause is written onto the blank item 0, which is selected by
                    ' default, rather than by selecting a matching list item; ClosureSource below
                    ' works the same way.
                    RootCause.Items(0).Text = objRsTemp.Fields("RootCause").Value
                End If
                If Not IsDBNull(objRsTemp.Fields("ClosureSource").Value) Then
                    ClosureSource.Items(0).Text = objRsTemp.Fields("ClosureSource").Value
                End If
                If Not IsDBNull(objRsTemp.Fields("KnownError").Value) Then
                    KnownErrorCreated.Text = objRsTemp.Fields("KnownError").Value
                End If
                If Not IsDBNull(objRsTemp.Fields("KBID").Value) Then
                    KnowledgebaseEntry.Text = objRsTemp.Fields("KBID").Value
                End If
                If Not IsDBNull(objRsTemp.Fields("Submitter").Value) Then
                    Submitter.Text = objRsTemp.Fields("Submitter").Value
                End If
                If Not IsDBNull(objRsTemp.Fields("LastModifiedDate").Value) Then
                    LastModifiedDate.Text = objRsTemp.Fields("LastModifiedDate").Value
                End If
                If Not IsDBNull(objRsTemp.Fields("CreateDate").Value) Then
                    CreateDate.Text = objRsTemp.Fields("CreateDate").Value
                End If
                If Not IsDBNull(objRsTemp.Fields("LastModifiedBy").Value) Then
                    LastModifiedBy.Text = objRsTemp.Fields("LastModifiedBy").Value
                End If

                ' From here on, save and delete target this ID through DBID rather than reading
                ' the session again.
                DBID.Text = RecordLockProblemID

                DeleteWorklog.Enabled = True
                objRsTemp.Close()
                EasyAccess = Nothing
            End If

            ' Gives the Delete button its caption in the session language on the first request.
            If Not IsNothing(Session("RecordLockProblemID")) And Not Page.IsPostBack Then
                DBID.Text = Session("RecordLockProblemID")
                DeleteWorklog.Enabled = True
                DeleteWorklog.Text = Application.Item(Session("Language") & " Delete")
            End If

            ' For a locked problem the on-screen form can still be cleared, but the stored
            ' resolution cannot be deleted and the resolution date cannot be edited.
            If Not IsNothing(Session("ProblemLocked")) Then
                If Session("ProblemLocked") = "True" Then
                    DeleteWorklog.Enabled = False
                    ClearWorklog.Enabled = True
                    WorklogDate.Enabled = False
                End If
            End If

            ' Restoring a second time, after the database load, makes session-held edits override
            ' the stored values, so a user coming back from another tab sees what they had typed.
            If Not Page.IsPostBack Then Call RestoreDirtyData()

            Exit Sub
        End If

ERR_HANDLER:
    End Sub

    ''' <summary>
    ''' Only English sessions get this tooltip; other languages get none from this method.
    ''' </summary>
    Private Sub loadtooltip()
        If Session("Language") = "English" Then
            WorklogDate.ToolTip = "Please enter the date the work was performed"
        End If
    End Sub

    ''' <summary>
    ''' Called from Page_Load on the first request of non-English sessions; covers navigation
    ''' buttons, field labels and the Save button, while the Delete caption is set in Page_Load and
    ''' the click handlers.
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
        ClearWorklog.Text = Application.Item(Session("Language") & " Clear")
        Yes.Text = Application.Item(Session("Language") & " Yes")
        No.Text = Application.Item(Session("Language") & " No")
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        IncidentConsole.Text = Application.Item(Session("Language") & " Incident Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        MyProblemRequests.Text = Application.Item(Session("Language") & " My Problem Requests")
        NewProblemRequest.Text = Application.Item(Session("Language") & " Start New Problem")
        MyOpenIncidents.Text = Application.Item(Session("Language") & " My Open Incidents")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Me.Application.Item(Session("Language") & " Change My Password")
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
    End Sub

    ''' <summary>
    ''' Session.Abandon discards all session state, including the locked problem ID and any unsaved
    ''' edits, before returning to the login page.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then On Error GoTo ERR_HANDLER

        ' on click clean the session var and return to login page
        Session.Abandon()
        Response.Redirect("Login.aspx")
        Exit Sub

ERR_HANDLER:
    End Sub

    ''' <summary>
    ''' Returns the time reported by EasyAccess.biz; when that call fails and the handler is active,
    ''' the web server's local time from Now is returned instead.
    ''' </summary>
    Function GetServerTime() As DateTime
        Dim objEasyAccess

        If Session("Tracing") = "False" Then On Error GoTo ERR_HANDLER

        objEasyAccess = CreateObject("EasyAccess.biz")
        GetServerTime = objEasyAccess.GetServerTime()
        objEasyAccess = Nothing
        Exit Function

ERR_HANDLER:
        Return Now
    End Function

    ''' <summary>
    ''' Like the other navigation handlers, copies the form into session first so the edits survive
    ''' the trip and come back through RestoreDirtyData.
    ''' </summary>
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session("Tracing") = "False" Then On Error GoTo ERR_HANDLER

        Call SaveDirtyData()
        ' The console page is read from the session, so each login can be sent to its own console.
        Response.Redirect(Session("ConsolePage"))
        Exit Sub

ERR_HANDLER:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Saves the form and opens the associations tab of the same problem.
    ''' </summary>
    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        If Session("Tracing") = "False" Then On Error GoTo ERR_HANDLER

        Call SaveDirtyData()
        Response.Redirect("ProblemAssociations.aspx")
        Exit Sub
ERR_HANDLER:
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session("Tracing") = "False" Then On Error GoTo ERR_HANDLER

        Call SaveDirtyData()

        Response.Redirect("ChangeProfile.aspx")
        Exit Sub
ERR_HANDLER:
    End Sub

    ''' <summary>
    ''' Saves the form and opens the problem search page.
    ''' </summary>
    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        If Session("Tracing") = "False" Then On Error GoTo ERR_HANDLER

        Call SaveDirtyData()

        Response.Redirect("ProblemSearch.aspx")
        Exit Sub
ERR_HANDLER:
    End Sub

    ''' <summary>
    ''' First step of deletion: the caption becomes a confirmation question, the button disables
    ''' itself and Yes and No are armed; nothing is written here.
    ''' </summary>
    Private Sub DeleteWorklog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteWorklog.Click
        If Session("Tracing") = "False" Then On Error GoTo ERR_HANDLER

        DeleteWorklog.Text = Application.Item(Session("Language") & " Are you sure?")
        DeleteWorklog.Enabled = False
        Yes.Enabled = True
        No.Enabled = True
ERR_HANDLER:
    End Sub

    ''' <summary>
    ''' Blanks the resolution of the problem row: text columns become empty strings, KBID,
    ''' CallDuration and both dates become NULL, and LastModifiedDate and LastModifiedBy are
    ''' stamped.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        If Session("Tracing") = "False" Then On Error GoTo ERR_HANDLER

        Dim LastModifiedBy As String
        ' strKeys has room for 256 assignment strings; entries 0 to 10 are filled and the whole
        ' array is passed to EAUpdate.
        Dim strKeys(255), UpdateResult
        Dim ServerTime As Date

        strKeys(0) = "ResolutionSummary = ''"
        strKeys(1) = "WorkAround = ''"
        strKeys(2) = "KnownError = ''"
        strKeys(3) = "KBID = NULL"
        strKeys(4) = "CallDuration = NULL"
        strKeys(5) = "RootCause = ''"
        strKeys(6) = "ClosureSource = ''"
        strKeys(7) = "ResolutionDate = NULL"
        strKeys(8) = "WorkAroundDate = NULL"

        ' Session("ServerTime") = "Enabled" takes the timestamp from EasyAccess.biz instead of the
        ' web server clock.
        If Session("ServerTime") = "Enabled" Then
            ServerTime = GetServerTime()
        Else
            ServerTime = Now
        End If
        ' Builds an unpadded year-month-day hour:minute text with no seconds; 9:05 on month 3, day
        ' 7 appears as -3-7 9:5.
        strKeys(9) = "LastModifiedDate = '" & Year(ServerTime) & "-" & Month(ServerTime) & "-" & Day(ServerTime) & " " & Hour(ServerTime) & ":" & Minute(ServerTime) & "'"

        ' Doubling single quotes keeps a login such as ab'c from ending the SQL string literal
        ' early, giving 'ab''c'.
        strKeys(10) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"


        LastModifiedBy = Session("LoginID")

        Dim ObjectPropertiesString As String, ObjectID, objEasyAccess
        ' The row is chosen by ProblemID taken from DBID through Val, so "42" gives ProblemID = 42
        ' and empty text gives ProblemID = 0.
        ObjectPropertiesString = "ProblemID = " & Val(DBID.Text)
        ObjectID = DBID.Text
        objEasyAccess = CreateObject("EasyAccess.biz")
        UpdateResult = objEasyAccess.EAUpdate(ObjectID, "Problem", ObjectPropertiesString, LastModifiedBy, strKeys, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objEasyAccess = Nothing

        ' The session copies are cleared so the reload below does not put the deleted values back
        ' into the form.
        Call ClearDirtyData()

        DeleteWorklog.Text = Application.Item(Session("Language") & " Delete")

        DeleteWorklog.Enabled = False

        Yes.Enabled = False
        No.Enabled = False

        WorklogLabel.Text = Application.Item(Session("Language") & " Resolution for Problem") & " " & Session("RecordLockProblemID")
        ' Redirecting to this page starts a new, non-postback request, which reloads the now blank
        ' row from the database.
        Response.Redirect("ProblemResolution.aspx")
ERR_HANDLER:
    End Sub

    ''' <summary>
    ''' Cancels the confirmation: Delete is enabled again, with the caption " Delete Worklog" in the
    ''' session language, and Yes and No are disarmed.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        If Session("Tracing") = "False" Then On Error GoTo ERR_HANDLER

        DeleteWorklog.Text = Application.Item(Session("Language") & " Delete Worklog")
        DeleteWorklog.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
ERR_HANDLER:
    End Sub

    ''' <summary>
    ''' Empties the form and its session copies only; the stored row keeps its values until the user
    ''' saves, at which point the empty values are written.
    ''' </summary>
    Private Sub ClearWorklog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearWorklog.Click
        If Session("Tracing") = "False" Then On Error GoTo ERR_HANDLER

        DeleteWorklog.Enabled = False
        DeleteWorklog.Text = Application.Item(Session("Language") & " Delete Worklog")

        WorkAround.Text = ""
        WorklogDate.Text = ""
        ProblemDuration.Text = ""
        WorkAroundDate.Text = ""
        ResolutionDescription.Text = ""
        KnownErrorCreated.Text = ""
        KnowledgebaseEntry.Text = ""
        'RootCause defaulting to the 1st entry seems to solve the problem of the ComboBox not returning a non-empty String when ' ( <blank following single quote> ) is selected by user
        RootCause.Items(0).Text = " "
        ' Resetting item 0's text matters because load and restore may have written a stored value
        ' onto it.
        RootCause.SelectedIndex = 0
        'ClosureSource defaulting to 1st entry
        ClosureSource.Items(0).Text = " "
        ClosureSource.SelectedIndex = 0
        WorklogLabel.Text = Application.Item(Session("Language") & " Resolution for Problem") & " " & Session("RecordLockProblemID")

        DeleteWorklog.Text = Application.Item(Session("Language") & " Delete Worklog")

        DeleteWorklog.Enabled = False
        Yes.Enabled = False
        No.Enabled = False

        Call ClearDirtyData()
ERR_HANDLER:
    End Sub

    ''' <summary>
    ''' Flags Problem.aspx to start a new problem through Session("StartNewProblem"); unlike
    ''' NewChangeRequest_Click it leaves this form's session copies in place.
    ''' </summary>
    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ERR_HANDLER

        Session.Remove("StartNewProblem")
        Session.Add("StartNewProblem", "True")

        Response.Redirect("Problem.aspx")
        Exit Sub
ERR_HANDLER:
    End Sub

    ''' <summary>
    ''' Asks EasyAccess.biz whether the agent holds the given permission for the module. LDAP logins
    ''' are checked under their login type name instead of the passed ID. If the call fails with the
    ''' handler active, the function returns False, the Boolean default.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean

        If Session("Tracing") = "False" Then On Error GoTo ERR_HANDLER

        Dim objEasyAccess, objRs, Permitted
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        objEasyAccess = CreateObject("EasyAccess.biz")
        Permitted = objEasyAccess.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objEasyAccess = Nothing

        CheckPermissions = Permitted

        Exit Function
ERR_HANDLER:
        Exit Function
    End Function

    ''' <summary>
    ''' Copies each field into its own session key; RestoreDirtyData and ClearDirtyData use the same
    ''' key names, so a new field must be added to all three. TextBox.Text is never Nothing, so
    ''' empty boxes are saved as empty strings.
    ''' </summary>
    Sub SaveDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo ERR_HANDLER

        ' save current form data
        If Not IsNothing(ResolutionDescription.Text) Then
            Session.Remove("ProblemResolutionDescription")
            Session.Add("ProblemResolutionDescription", ResolutionDescription.Text)
        End If

        If Not IsNothing(ProblemDuration.Text) Then
            Session.Remove("ProblemProblemDuration")
            Session.Add("ProblemProblemDuration", ProblemDuration.Text)
        End If

        If Not IsNothing(WorklogDate.Text) Then
            Session.Remove("ProblemResolutionDate")
            Session.Add("ProblemResolutionDate", WorklogDate.Text)
        End If

        If Not IsNothing(WorkAround.Text) Then
            Session.Remove("ProblemWorkAround")
            Session.Add("ProblemWorkAround", WorkAround.Text)
        End If

        If Not IsNothing(WorkAroundDate.Text) Then
            Session.Remove("ProblemWorkAroundDate")
            Session.Add("ProblemWorkAroundDate", WorkAroundDate.Text)
        End If

        ' SelectedItem is Nothing only when the list has no items; the item text, not its index,
        ' is stored.
        If Not IsNothing(RootCause.SelectedItem) Then
            Session.Remove("ProblemRootCause")
            Session.Add("ProblemRootCause", RootCause.SelectedItem.Text)
        End If

        If Not IsNothing(ClosureSource.SelectedItem) Then
            Session.Remove("ProblemClosureSource")
            Session.Add("ProblemClosureSource", ClosureSource.SelectedItem.Text)
        End If

        If Not IsNothing(KnowledgebaseEntry.Text) Then
            Session.Remove("ProblemKnowledgebaseEntry")
            Session.Add("ProblemKnowledgebaseEntry", KnowledgebaseEntry.Text)
        End If

        If Not IsNothing(KnownErrorCreated.Text) Then
            Session.Remove("ProblemKnownErrorCreated")
            Session.Add("ProblemKnownErrorCreated", KnownErrorCreated.Text)
        End If

        Exit Sub
ERR_HANDLER:
    End Sub

    ''' <summary>
    ''' Writes each saved value back only when its key exists, so fields that were never saved keep
    ''' their current content.
    ''' </summary>
    Sub RestoreDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo ERR_HANDLER

        If Not IsNothing(Session("ProblemResolutionDescription")) Then
            ResolutionDescription.Text = Session("ProblemResolutionDescription")
        End If

        If Not IsNothing(Session("ProblemProblemDuration")) Then
            ProblemDuration.Text = Session("ProblemProblemDuration")
        End If

        If Not IsNothing(Session("ProblemResolutionDate")) Then
            WorklogDate.Text = Session("ProblemResolutionDate")
        End If

        If Not IsNothing(Session("ProblemKnownErrorCreated")) Then
            KnownErrorCreated.Text = Session("ProblemKnownErrorCreated")
        End If

        If Not IsNothing(Session("ProblemKnowledgebaseEntry")) Then
            KnowledgebaseEntry.Text = Session("ProblemKnowledgebaseEntry")
        End If

        ' The saved root cause is written onto item 0 and selected, so it shows even when it is
        ' not among the loaded choices; the blank item is added first if the list is still empty.
        If Not IsNothing(Session("ProblemRootCause")) Then
            If RootCause.Items.Count < 1 Then
                RootCause.Items.Add(" ")
            End If
            RootCause.SelectedIndex = 0
            RootCause.SelectedItem.Text = Session("ProblemRootCause")
        End If

        If Not IsNothing(Session("ProblemClosureSource")) Then
            If ClosureSource.Items.Count < 1 Then
                ClosureSource.Items.Add(" ")
            End If
            ClosureSource.SelectedIndex = 0
            ClosureSource.SelectedItem.Text = Session("ProblemClosureSource")
        End If

        If Not IsNothing(Session("ProblemWorkAroundDate")) Then
            WorkAroundDate.Text = Session("ProblemWorkAroundDate")
        End If

        If Not IsNothing(Session("ProblemWorkAround")) Then
            WorkAround.Text = Session("ProblemWorkAround")
        End If

        Exit Sub
ERR_HANDLER:
    End Sub

    ''' <summary>
    ''' Removes each key SaveDirtyData writes, so the next RestoreDirtyData finds nothing and the
    ''' form shows the database values; removing a key that is absent has no effect.
    ''' </summary>
    Sub ClearDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo ERR_HANDLER

        Session.Remove("ProblemResolutionDescription")
        Session.Remove("ProblemWorkAround")
        Session.Remove("ProblemResolutionDate")
        Session.Remove("ProblemDuration")
        Session.Remove("ProblemProblemDuration")
        Session.Remove("ProblemRootCause")
        Session.Remove("ProblemClosureSource")
        Session.Remove("ProblemKnownErrorCreated")
        Session.Remove("ProblemKnowledgebase")
        Session.Remove("ProblemKnowledgebaseEntry")
        Session.Remove("ProblemWorkAroundDate")

        Exit Sub
ERR_HANDLER:
    End Sub

    ''' <summary>
    ''' Saves the form and opens the password page.
    ''' </summary>
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then On Error GoTo ERR_HANDLER

        Call SaveDirtyData()

        Response.Redirect("ChangePassword.aspx")
        Exit Sub
ERR_HANDLER:
    End Sub

    ''' <summary>
    ''' Saves the form and opens the main problem tab.
    ''' </summary>
    Private Sub ProblemButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProblemButton.Click
        If Session("Tracing") = "False" Then On Error GoTo ERR_HANDLER

        Call SaveDirtyData()
        Response.Redirect("Problem.aspx")
        Exit Sub
ERR_HANDLER:
    End Sub

    ''' <summary>
    ''' Saves the form and opens the problem approvals page.
    ''' </summary>
    Private Sub ApprovalsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ERR_HANDLER

        Call SaveDirtyData()
        Response.Redirect("ProblemApprovals.aspx")
        Exit Sub
ERR_HANDLER:
    End Sub

    ''' <summary>
    ''' Saves the form and opens the problem tasks page.
    ''' </summary>
    Private Sub TasksButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ERR_HANDLER

        Call SaveDirtyData()
        Response.Redirect("ProblemTasks.aspx")
        Exit Sub
ERR_HANDLER:
    End Sub

    ''' <summary>
    ''' Saves the form and opens the problem finance tab.
    ''' </summary>
    Private Sub Finances_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finances.Click
        If Session("Tracing") = "False" Then On Error GoTo ERR_HANDLER

        Call SaveDirtyData()
        Response.Redirect("ProblemFinance.aspx")
        Exit Sub
ERR_HANDLER:
    End Sub

    ''' <summary>
    ''' Saves the form and opens the change console.
    ''' </summary>
    Private Sub ChangeConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ERR_HANDLER

        Call SaveDirtyData()
        Response.Redirect("ChangeConsole.aspx")
        Exit Sub
ERR_HANDLER:
    End Sub

    ''' <summary>
    ''' Saves the form and opens the impacted areas tab.
    ''' </summary>
    Private Sub ImpactedAreas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImpactedAreas.Click
        If Session("Tracing") = "False" Then On Error GoTo ERR_HANDLER

        Call SaveDirtyData()
        Response.Redirect("ProblemImpactedAreas.aspx")
        Exit Sub
ERR_HANDLER:
    End Sub

    ''' <summary>
    ''' Saves the form and opens the attachments tab.
    ''' </summary>
    Private Sub AttachmentsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AttachmentsButton.Click
        If Session("Tracing") = "False" Then On Error GoTo ERR_HANDLER

        Call SaveDirtyData()
        Response.Redirect("ProblemAttachments.aspx")
        Exit Sub
ERR_HANDLER:
    End Sub

    ''' <summary>
    ''' Saves the form and opens the audit tab.
    ''' </summary>
    Private Sub AuditButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AuditButton.Click
        If Session("Tracing") = "False" Then On Error GoTo ERR_HANDLER

        Call SaveDirtyData()
        Response.Redirect("ProblemAudit.aspx")
        Exit Sub
ERR_HANDLER:
    End Sub

    ''' <summary>
    ''' Despite its name, saves the form and goes to ProblemSearch.aspx, as MyPendingApprovals_Click
    ''' does.
    ''' </summary>
    Private Sub MyChangeRequests_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ERR_HANDLER

        Call SaveDirtyData()
        Response.Redirect("ProblemSearch.aspx")
        Exit Sub
ERR_HANDLER:
    End Sub

    Private Sub MyPendingApprovals_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ERR_HANDLER

        Call SaveDirtyData()
        Response.Redirect("ProblemSearch.aspx")
        Exit Sub
ERR_HANDLER:
    End Sub

    ''' <summary>
    ''' Clears this form's session copies rather than saving them, then flags a new problem for
    ''' Problem.aspx.
    ''' </summary>
    Private Sub NewChangeRequest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ERR_HANDLER

        Call ClearDirtyData()
        Session.Remove("StartNewProblem")
        Session.Add("StartNewProblem", "True")
        Response.Redirect("Problem.aspx")
        Exit Sub
ERR_HANDLER:
    End Sub

    ''' <summary>
    ''' Drops unsaved edits and reloads this page, so the form shows the stored values again.
    ''' </summary>
    Private Sub ResolutionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResolutionButton.Click
        If Session("Tracing") = "False" Then On Error GoTo ERR_HANDLER

        Call ClearDirtyData()
        Response.Redirect("ProblemResolution.aspx")
        Exit Sub
ERR_HANDLER:
    End Sub

    Private Sub IncidentConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentConsole.Click
        If Session("Tracing") = "False" Then On Error GoTo ERR_HANDLER

        Call SaveDirtyData()
        Response.Redirect("IncidentConsole.aspx")
        Exit Sub

ERR_HANDLER:
    End Sub

    ''' <summary>
    ''' Passes its choice to ProblemSearch.aspx only through session keys, replacing any earlier
    ''' values and clearing the stored grid page number.
    ''' </summary>
    Private Sub MyProblemRequests_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyProblemRequests.Click
        If Session("Tracing") = "False" Then On Error GoTo ERR_HANDLER

        Call SaveDirtyData()
        Session.Remove("OpenProblemRedirect")
        Session.Add("OpenProblemRedirect", "True")
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "False")
        Session.Remove("ProblemSearchDatagridPage")
        Response.Redirect("ProblemSearch.aspx")
        Exit Sub
ERR_HANDLER:
    End Sub

    ''' <summary>
    ''' Same pattern for Search.aspx, setting OpenIncidentRedirect instead and also clearing the
    ''' problem search grid page.
    ''' </summary>
    Private Sub MyOpenIncidents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyOpenIncidents.Click
        If Session("Tracing") = "False" Then On Error GoTo ERR_HANDLER

        Call SaveDirtyData()
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "False")
        Session.Remove("ProblemSearchDatagridPage")
        Response.Redirect("Search.aspx")
        Exit Sub
ERR_HANDLER:
    End Sub

    ''' <summary>
    ''' Unlike NewChangeRequest_Click, leaves this form's session copies in place.
    ''' </summary>
    Private Sub NewProblemRequest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewProblemRequest.Click
        If Session("Tracing") = "False" Then On Error GoTo ERR_HANDLER

        Session.Remove("StartNewProblem")
        Session.Add("StartNewProblem", "True")
        Response.Redirect("Problem.aspx")
        Exit Sub
ERR_HANDLER:
    End Sub

    ''' <summary>
    ''' Checks the resolution date, duration and knowledgebase entry in that order, stopping at the
    ''' first failure with a message box and writing nothing. Otherwise it sends eleven column
    ''' assignments to EAUpdate for the current problem, clears the session copies and reloads the
    ''' page.
    ''' </summary>
    Private Sub AddResolution_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddResolution.Click
        If Session("Tracing") = "False" Then On Error GoTo ERR_HANDLER

        Dim LastModifiedBy As String
        Dim strKeys(255), UpdateResult
        Dim ServerTime As Date
        Dim strResolutionDate, strWorkAroundDate, strLastModifiedDate As String
        Dim CurrentProblemID

        ' Empty text passes here and is saved as NULL further down; IsDate follows the session
        ' culture set in Page_Load.
        If Not IsDate(WorklogDate.Text) And WorklogDate.Text <> "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Resolution Date is not a correct Date format. Please select using the Calendar.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf Not IsDate(WorklogDate.Text) And WorklogDate.Text <> "" And Not IsNothing(WorklogDate.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Resolution Date is not a correct Date format. Please select using the Calendar.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' IsNumeric also follows the session culture, so "1,5" passes where the comma is the
        ' decimal separator.
        If Not IsNumeric(ProblemDuration.Text) And ProblemDuration.Text <> "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Duration is not the correct format. Please enter a number.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' Trim makes an entry of only spaces count as empty; KBID is then written as an empty
        ' quoted string.
        If Not IsNumeric(KnowledgebaseEntry.Text) And Trim(KnowledgebaseEntry.Text) <> "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Knowledgebase Entry must be a number.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        strKeys(0) = "ResolutionSummary = '" & Replace(Replace(ResolutionDescription.Text, "'", "''") & "'", ";", ";")
        strKeys(1) = "WorkAround = '" & Replace(WorkAround.Text, "'", "''") & "'"
        strKeys(2) = "KnownError = '" & Replace(KnownErrorCreated.Text, "'", "''") & "'"
        ' KBID is always sent as a quoted string, even when the entry is a number.
        strKeys(3) = "KBID = '" & Replace(KnowledgebaseEntry.Text, "'", "''") & "'"

        If ProblemDuration.Text = "" Then
            strKeys(4) = "CallDuration = NULL"
        Else
            ' CDbl reads the number in the session culture and InvariantCulture writes it with a
            ' dot, so "1,5" under a comma-decimal culture becomes CallDuration = 1.5 in the SQL.
            strKeys(4) = "CallDuration = " & CDbl(ProblemDuration.Text).ToString(System.Globalization.CultureInfo.InvariantCulture)
        End If

        If Not IsNothing(RootCause.SelectedItem) Then
            ' The single-space placeholder is saved as an empty string rather than as a space.
            If RootCause.SelectedItem.Text <> " " Then
                strKeys(5) = "RootCause = '" & Replace(RootCause.SelectedItem.Text, "'", "''") & "'"
            Else
                strKeys(5) = "RootCause = ''"
            End If
        End If

        If Not IsNothing(ClosureSource.SelectedItem) Then
            If ClosureSource.SelectedItem.Text <> " " Then
                strKeys(6) = "ClosureSource = '" & Replace(ClosureSource.SelectedItem.Text, "'", "''") & "'"
            Else
                strKeys(6) = "ClosureSource = ''"
            End If
        End If

        ' Rebuilds the date from its parts without zero padding, so 14:05:09 becomes 14:5:9; a
        ' non-empty text that fails IsDate never reaches this point because validation has already
        ' exited.
        If Trim(WorklogDate.Text).Length <> 0 And IsDate(WorklogDate.Text) Then
            strResolutionDate = ""
            strResolutionDate = Year(WorklogDate.Text) & "-" & Month(WorklogDate.Text) & "-" & Day(WorklogDate.Text) & " " & Hour(WorklogDate.Text) & ":" & Minute(WorklogDate.Text) & ":" & Second(WorklogDate.Text)
            strKeys(7) = "ResolutionDate = '" & Trim(strResolutionDate) & "'"
        Else
            strKeys(7) = "ResolutionDate = NULL"
        End If

        ' strResolutionDate is reused for the workaround date; this date is not validated above,
        ' so text that is not a date is saved as NULL without a message.
        If Trim(WorkAroundDate.Text).Length <> 0 And IsDate(WorkAroundDate.Text) Then
            strResolutionDate = ""
            strResolutionDate = Year(WorkAroundDate.Text) & "-" & Month(WorkAroundDate.Text) & "-" & Day(WorkAroundDate.Text) & " " & Hour(WorkAroundDate.Text) & ":" & Minute(WorkAroundDate.Text) & ":" & Second(WorkAroundDate.Text)
            strKeys(8) = "WorkAroundDate = '" & Trim(strResolutionDate) & "'"
        Else
            strKeys(8) = "WorkAroundDate = NULL"
        End If

        ' Same timestamp choice as in Yes_Click.
        If Session("ServerTime") = "Enabled" Then
            ServerTime = GetServerTime()
        Else
            ServerTime = Now
        End If
        strKeys(9) = "LastModifiedDate = '" & Year(ServerTime) & "-" & Month(ServerTime) & "-" & Day(ServerTime) & " " & Hour(ServerTime) & ":" & Minute(ServerTime) & "'"

        strKeys(10) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"

        LastModifiedBy = Session("LoginID")

        Dim ObjectPropertiesString As String, ObjectID, objEasyAccess
        ' The row is again chosen through Val(DBID.Text), so the ID shown in DBID decides which
        ' problem is updated.
        ObjectPropertiesString = "ProblemID = " & Val(DBID.Text)
        ObjectID = DBID.Text
        objEasyAccess = CreateObject("EasyAccess.biz")
        UpdateResult = objEasyAccess.EAUpdate(ObjectID, "Problem", ObjectPropertiesString, LastModifiedBy, strKeys, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objEasyAccess = Nothing

        ' Cleared only after the update call, so an error before this point leaves any saved
        ' session copies intact.
        Call ClearDirtyData()

        WorklogLabel.Text = Application.Item(Session("Language") & " Resolution for Problem") & " " & Session("RecordLockProblemID")

        If Not IsNothing(Session("RecordLockProblemID")) Then
            If IsNumeric(Session("RecordLockProblemID")) Then
                CurrentProblemID = Session("RecordLockProblemID")
            End If
        End If

        ' The redirect makes a non-postback request, so Page_Load reloads the row and the form
        ' shows what the database now holds.
        Response.Redirect("ProblemResolution.aspx")
        Exit Sub
ERR_HANDLER:
    End Sub

    ''' <summary>
    ''' Saves the form and opens the problem worklog tab.
    ''' </summary>
    Private Sub Worklogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Worklogs.Click
        If Session("Tracing") = "False" Then On Error GoTo ERR_HANDLER

        Call SaveDirtyData()
        Response.Redirect("ProblemWorklog.aspx")
        Exit Sub
ERR_HANDLER:
    End Sub

    ''' <summary>
    ''' Goes to the help page without calling SaveDirtyData, so edits typed on this visit are not
    ''' copied to the session.
    ''' </summary>
    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
