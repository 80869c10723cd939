Imports System.Drawing
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.OleDb

''' <summary>
''' Lists the tasks linked to the change whose ID is in Session("RecordLockChangeID"). From here the
''' user can attach unassigned tasks to the change or detach linked ones, and the navigation buttons
''' show how many records each related module holds for the change. Nearly all state lives in
''' Session, so it survives the redirects and postbacks between handlers: the sort column and order,
''' the page index, the highlighted row, which list is shown and the selected task ID. Data comes
''' through late-bound "BizClass.NET" and "EasyAccess.biz" objects created with CreateObject.
''' </summary>
Public Class ChangeTasks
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
    ''' Runs on every request. It checks access, remembers the referrer on the first load and
    ''' rebinds the grid from session state. It then restores the highlighted row and queries each
    ''' related module for the current change, styling a module's button dark blue and bold with a
    ''' count when that module has rows.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' When Session("Tracing") is exactly "False", any runtime error jumps to err_Renamed at
        ' the end of the method and the rest of the method is skipped with no message. For any
        ' other value, including a missing entry, errors are raised normally. Most methods below
        ' repeat this pattern.
        If Session("Tracing") = "False" Then
            On Error GoTo err_Renamed
        End If

        'See if this is and LoginType of Contact

        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            ' Contact logins, plain or LDAP, never see this page; they are sent back to the
            ' console page stored in session.
            Response.Redirect(Session("ConsolePage"))
        End If

        ' Cleared on every request so a message from an earlier request does not linger.
        ErrorMessage.Text = ""
        'See if they are logged in, if not, send them to the login page
        If IsNothing(Session("LoggedIn")) Then
            ' A missing LoggedIn entry means the session has expired or was never set up, so the
            ' login page is told it was a timeout.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' Even with a live session the agent's stored status is rechecked. StillLoggedIn gives
        ' False when the record says "Logged Out", when no record is found, or when the check
        ' fails with tracing off.
        If StillLoggedIn() = False Then
            Response.Redirect("Login.aspx")
        End If

        'First, lets see where they came from so we can hand it back to them later
        If Page.IsPostBack = False Then
            ' Only set on the first GET, so postbacks on this page do not replace the referrer
            ' with this page itself. Removing the entry first leaves no stale value when the
            ' request has no referrer.
            Session.Remove("LastPage")
            If Not IsNothing(Request.UrlReferrer) Then
                Session.Add("LastPage", Request.UrlReferrer.ToString)
            End If
        End If

        ' Tool tips are kept in view state, so they only need to be set on the first load.
        If Page.IsPostBack = False Then
            'Load ToolTips
            LoadToolTips()
        End If

        ' Translated captions also persist through view state, so translation runs only on the
        ' first load and only for languages other than English.
        If Session("Language") <> "English" And (Not Page.IsPostBack) Then
            Translate()
        End If

        Dim sChangeID As String
        Dim dsAttributes As DataSet
        If Not IsNothing(Session("RecordLockChangeID")) Then
            sChangeID = CStr(Session("RecordLockChangeID"))
        Else
            sChangeID = ""
        End If
        ' Restoring the page index before BindData makes the grid reopen on the page the user last
        ' viewed.
        If Not IsNothing(Session("ChangeTaskPageIndex")) Then
            DataGrid1.CurrentPageIndex = Session("ChangeTaskPageIndex")
        End If

        BindData()

        ' The stored highlight is a row index within the current page. The check against
        ' Items.Count stops SelectedItem from being Nothing when this page has fewer rows; for
        ' example, a stored index of 7 on a page of 5 rows is ignored.
        If Not IsNothing(Session("HighlightedChangeTask")) AndAlso CInt(Session("HighlightedChangeTask")) < DataGrid1.Items.Count Then
            DataGrid1.SelectedIndex = Session("HighlightedChangeTask")
            DataGrid1.SelectedItem.BackColor = Color.Gray
            DataGrid1.SelectedItem.ForeColor = Color.White
        End If

        'First, get the number of Worklogs for this Change
        Dim lWorkLogs As Object
        ' Each block below has the same shape: query one module for the current change, and if any
        ' rows come back, style the button and give it a singular or plural caption. With zero
        ' rows the button keeps whatever text Translate or the markup gave it. The 999 sits in the
        ' argument slot that BindData fills from Session("MaxRows").
        dsAttributes = New DataSet
        'create object
        lWorkLogs = CreateObject("BizClass.NET")
        'call method
        dsAttributes = lWorkLogs.EAGet("ChangeWorkLog", "ChangeID", "ChangeID = " & Session("RecordLockChangeID"), 999, "WorkLogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If dsAttributes.Tables(0).Rows.Count > 0 Then
            Worklogs.ForeColor = Color.DarkBlue
            Worklogs.Font.Bold = True
            ' Exactly one row takes the singular word; a count of zero never reaches this test.
            If dsAttributes.Tables(0).Rows.Count = 1 Then
                Worklogs.Text = dsAttributes.Tables(0).Rows.Count & " Worklog"
            Else
                Worklogs.Text = dsAttributes.Tables(0).Rows.Count & " Worklogs"
            End If
        End If
        dsAttributes.Dispose()
        'destroy object
        lWorkLogs = Nothing

        'See if there are Worklogs
        lWorkLogs = CreateObject("BizClass.NET")
        ' The same worklog query runs again, and this pass overwrites the English caption from the
        ' first pass with words looked up in Application state. The lookup key is the language, a
        ' space and the phrase: for example, 3 rows with language "English" give "3 " followed by
        ' Application("English Worklogs").
        dsAttributes = lWorkLogs.EAGet("ChangeWorkLog", "ChangeID", "ChangeID = " & Session("RecordLockChangeID"), 999, "WorkLogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If dsAttributes.Tables(0).Rows.Count > 0 Then
            Worklogs.ForeColor = Color.DarkBlue
            Worklogs.Font.Bold = True
            If dsAttributes.Tables(0).Rows.Count = 1 Then
                Worklogs.Text = dsAttributes.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Worklog")
            Else
                Worklogs.Text = dsAttributes.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Worklogs")
            End If
        End If
        dsAttributes.Dispose()
        lWorkLogs = Nothing


        'First, get the number of Impacted Areas for this Change
        Dim lImpactedAreas As Object
        'create object
        lImpactedAreas = CreateObject("BizClass.NET")
        'call method
        dsAttributes = lImpactedAreas.EAGet("ImpactedArea", "ImpactedAreaID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "ImpactedAreaID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' Impacted areas, tasks, approvals, finances, attachments and request fields all tie to
        ' the change through the EAModule = 'Change' and EAModuleID pair.
        If dsAttributes.Tables(0).Rows.Count > 0 Then
            ImpactedAreas.ForeColor = Color.DarkBlue
            ImpactedAreas.Font.Bold = True
            If dsAttributes.Tables(0).Rows.Count = 1 Then
                ImpactedAreas.Text = dsAttributes.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Impacted Area")
            Else
                ImpactedAreas.Text = dsAttributes.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Impacted Areas")
            End If
        End If
        dsAttributes.Dispose()
        'destroy object
        lImpactedAreas = Nothing

        'Check to see if there are any access tasks
        Dim lTasks As Object
        'create object
        lTasks = CreateObject("BizClass.NET")
        'call method
        dsAttributes = lTasks.EAGet("Task", "TaskID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "TaskID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If dsAttributes.Tables(0).Rows.Count > 0 Then
            TasksButton.ForeColor = Color.DarkBlue
            TasksButton.Font.Bold = True
            If dsAttributes.Tables(0).Rows.Count = 1 Then
                TasksButton.Text = dsAttributes.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Task")
            Else
                TasksButton.Text = dsAttributes.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Tasks")
            End If
        End If
        dsAttributes.Dispose()
        'destroy object
        lTasks = Nothing

        'Check to see if there are any approval tasks
        Dim lApprovals As Object
        'create object
        lApprovals = CreateObject("BizClass.NET")
        'call method
        dsAttributes = lApprovals.EAGet("Approval", "ApprovalID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "ApprovalID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If dsAttributes.Tables(0).Rows.Count > 0 Then
            ApprovalsButton.ForeColor = Color.DarkBlue
            ApprovalsButton.Font.Bold = True
            If dsAttributes.Tables(0).Rows.Count = 1 Then
                ApprovalsButton.Text = dsAttributes.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Approval")
            Else
                ApprovalsButton.Text = dsAttributes.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Approvals")
            End If
        End If
        dsAttributes.Dispose()
        'destroy object
        lApprovals = Nothing

        'now Check to see if there are any financial tasks
        Dim lFinance As Object
        'create object
        lFinance = CreateObject("BizClass.NET")
        'call method
        dsAttributes = lFinance.EAGet("Finance", "FinanceID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "FinanceID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If dsAttributes.Tables(0).Rows.Count > 0 Then
            Finances.ForeColor = Color.DarkBlue
            Finances.Font.Bold = True
            If dsAttributes.Tables(0).Rows.Count = 1 Then
                Finances.Text = dsAttributes.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Finance")
            Else
                Finances.Text = dsAttributes.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Finances")
            End If
        End If
        dsAttributes.Dispose()
        'destroy object
        lFinance = Nothing

        'See if there are any Associations for this Request
        Dim lAssociations As Object
        'create object
        lAssociations = CreateObject("BizClass.NET")
        'call method
        dsAttributes = lAssociations.EAGet("Association", "AssociationID", "(EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID") & ") or (AssociatedEAModule = 'Change' and AssociatedEAModuleID = " & Session("RecordLockChangeID") & ")", 999, "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' An association counts whether this change is on either side of it, which is why both the
        ' EAModule pair and the AssociatedEAModule pair are matched.
        If dsAttributes.Tables(0).Rows.Count > 0 Then
            Associations.ForeColor = Color.DarkBlue
            Associations.Font.Bold = True
            If dsAttributes.Tables(0).Rows.Count = 1 Then
                Associations.Text = dsAttributes.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Association")
            Else
                Associations.Text = dsAttributes.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Associations")
            End If
        End If
        dsAttributes.Dispose()
        lAssociations = Nothing

        'See if there are any Attachments for this Request
        Dim lAttachments As Object
        'create object
        lAttachments = CreateObject("BizClass.NET")
        'call method
        dsAttributes = lAttachments.EAGet("Attachments", "AttachmentID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "AttachmentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If dsAttributes.Tables(0).Rows.Count > 0 Then
            AttachmentsButton.ForeColor = Color.DarkBlue
            AttachmentsButton.Font.Bold = True
            If dsAttributes.Tables(0).Rows.Count = 1 Then
                AttachmentsButton.Text = dsAttributes.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attachment")
            Else
                AttachmentsButton.Text = dsAttributes.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attachments")
            End If
        End If
        dsAttributes.Dispose()
        lAttachments = Nothing


        'Now Check the Audit Table for this Change ID
        Dim lAudit As Object
        'create object
        lAudit = CreateObject("BizClass.NET")
        'call method
        dsAttributes = lAudit.EAGet("Audit", "AuditID", "EAModule = 'Change' and ID = " & Session("RecordLockChangeID"), 999, "AuditID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' Audit rows identify the change by an ID column rather than by EAModuleID.
        If dsAttributes.Tables(0).Rows.Count > 0 Then
            AuditButton.ForeColor = Color.DarkBlue
            AuditButton.Font.Bold = True
            If dsAttributes.Tables(0).Rows.Count = 1 Then
                AuditButton.Text = dsAttributes.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Audit")
            Else
                AuditButton.Text = dsAttributes.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Audits")
            End If
        End If
        dsAttributes.Dispose()
        'destroy object
        lAudit = Nothing

        'Now Check for Request Fields
        Dim lAttributes As Object
        'create object
        lAttributes = CreateObject("BizClass.NET")
        'call method
        dsAttributes = lAttributes.EAGet("Attribute", "AttributeID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If dsAttributes.Tables(0).Rows.Count > 0 Then
            Attributes.ForeColor = Color.DarkBlue
            Attributes.Font.Bold = True
            If dsAttributes.Tables(0).Rows.Count = 1 Then
                Attributes.Text = dsAttributes.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Request Field")
            Else
                Attributes.Text = dsAttributes.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Request Fields")
            End If
        End If
        dsAttributes.Dispose()
        'destroy object
        lAttributes = Nothing

err_Renamed:

    End Sub

    ''' <summary>
    ''' Sets every caption from Application state, keyed by the session language, a space and the
    ''' English phrase. These are the zero-count captions; Page_Load afterwards overwrites the
    ''' module buttons whose modules have rows.
    ''' </summary>
    Private Sub Translate()

        ChangeTasksLabel.Text = Application.Item(Session("Language") & " Change Tasks")
        SearchButton.Text = Application.Item(Session("Language") & " Search")
        ChangeButton.Text = Application.Item(Session("Language") & " Change")
        ImpactedAreas.Text = Application.Item(Session("Language") & " Impacted Areas")
        TasksButton.Text = Application.Item(Session("Language") & " Tasks")
        ApprovalsButton.Text = Application.Item(Session("Language") & " Approvals")
        AttachmentsButton.Text = Application.Item(Session("Language") & " Attachments")
        Associations.Text = Application.Item(Session("Language") & " Associations")
        AuditButton.Text = Application.Item(Session("Language") & " Audit")
        Worklogs.Text = Application.Item(Session("Language") & " Worklogs")
        Finances.Text = Application.Item(Session("Language") & " Finances")
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        ChangeConsole.Text = Application.Item(Session("Language") & " Change Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        NewTask.Text = Application.Item(Session("Language") & " Create Task")
        LinkButton2.Text = Application.Item(Session("Language") & " My Change Requests")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        LinkButton3.Text = Application.Item(Session("Language") & " New Change Request")
        Logout.Text = Application.Item(Session("Language") & " Logout")
        AddTask.Text = Application.Item(Session("Language") & " Add Task")
        Clear.Text = Application.Item(Session("Language") & " Clear")
        RemoveTask.Text = Application.Item(Session("Language") & " Remove Task")
        Yes.Text = Application.Item(Session("Language") & " Yes")
        No.Text = Application.Item(Session("Language") & " No")
        AvailableTasks.Text = Application.Item(Session("Language") & " Available Tasks")
        Attributes.Text = Application.Item(Session("Language") & " Request Fields")
    End Sub

    Private Sub LoadToolTips()
        ' Tool tips exist only in English, so for any other language these buttons get none.
        If Session("Language") = "English" Then
            SearchButton.ToolTip = "Click here to Search for Changes."
            ChangeButton.ToolTip = "Click here to Create/View/Modify/Delete Changes."
            ImpactedAreas.ToolTip = "Click here to Create/View/Modify/Delete  Impacted Areas."
            TasksButton.ToolTip = "Click here to Create/View/Modify/Delete  Tasks for this Change."
            ApprovalsButton.ToolTip = "Click here to Create/View/Modify/Delete Approvals for this Change."
            Worklogs.ToolTip = "Click here to Create/View/Modify/Delete Worklogs for this Change."
            Finances.ToolTip = "Click here to Create/View/Modify/Delete Finances for this Change."
            Associations.ToolTip = "Click here to Create/View/Modify/Delete Associations for this Change."
            AttachmentsButton.ToolTip = "Click here to Create/View/Modify/Delete  Attachments for this Change."
            AuditButton.ToolTip = "Click here to View the Audit history for this Change."
        End If
    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        If Session("Tracing") = "False" Then
            On Error GoTo err_Renamed
        End If

        ' Sets the JustLoggedIn flag to "True" before leaving for the search page; removing it
        ' first avoids adding a second entry under the same key.
        Session.Remove("JustLoggedIn")
        Session.Add("JustLoggedIn", "True")
        Response.Redirect("ChangeSearch.aspx")
err_Renamed:

    End Sub

    Function SetLoginView()
        If Session("Tracing") = "False" Then
            On Error GoTo err_Renamed
        End If

        If Session("LoginType") = "Contact" Then

        End If

err_Renamed:
    End Function

    ''' <summary>
    ''' Asks the "EasyAccess.biz" object whether the agent holds a permission type for a module,
    ''' passing the session's login type, login ID and session ID with the request.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then
            On Error GoTo err_Renamed
        End If

        Dim retVal As Boolean

        'See if this is an LDAP Agent
        If Session("LoginType") = "LDAP-Agent" Then
            ' For LDAP logins the lookup uses the login type name in place of the individual agent
            ' ID, so every LDAP agent of a type is checked under the same key.
            AgentID = "LDAP-Agent"
        End If

        'See if this is an LDAP Contact
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        Dim lApprovals As Object
        'create object
        lApprovals = CreateObject("EasyAccess.biz")
        'call method
        retVal = lApprovals.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' If the call raises an error while tracing is off, control skips past this assignment and
        ' the function returns False, the Boolean default.
        CheckPermissions = retVal
        'destroy object
        lApprovals = Nothing

err_Renamed:
    End Function

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then
            On Error GoTo err_Renamed
        End If

        ' Abandoning the session drops LoggedIn and every other entry, so a later visit to this
        ' page is sent to the login page.
        Session.Abandon()
        Response.Redirect("Login.aspx")
err_Renamed:
    End Sub

    ''' <summary>
    ''' Reads the login's current status from the Agents table and falls back to the LDAPLogin table
    ''' when no agent row matches. It returns True only when a row is found whose status is anything
    ''' other than "Logged Out".
    ''' </summary>
    Public Function StillLoggedIn() As Boolean
        If Session("Tracing") = "False" Then
            On Error GoTo err_Renamed
        End If

        ' Single quotes are doubled so the login ID can sit inside the quoted literal in the
        ' criteria; for example, O'Neil becomes O''Neil.
        Dim sLoginID As String = Replace(Session("LoginID"), "'", "''")
        Dim objBizClass As Object = CreateObject("EasyAccess.biz")
        Dim dsAgents As ADODB.Recordset
        dsAgents = objBizClass.EAGet("Agents", "Status", "AgentID ='" & sLoginID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' No agent row was found, so the same escaped ID is looked up as an LDAPLoginID instead.
        If dsAgents.EOF = True Then
            StillLoggedIn = False
            dsAgents.Close()
            'Destroy the Object
            objBizClass = Nothing

            'Get LDAP Logins
            objBizClass = CreateObject("EasyAccess.biz")
            dsAgents = objBizClass.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & sLoginID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If dsAgents.EOF = True Then
                StillLoggedIn = False
            Else
                ' For an LDAP login, a status of "Logged Out" means logged out and any other value
                ' means still logged in.
                If dsAgents.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        Else
            dsAgents.MoveFirst()
            ' A NULL status on the agent row counts as logged out.
            If IsDBNull(dsAgents.Fields("Status").Value) Then
                StillLoggedIn = False
            Else
                If dsAgents.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        End If
        ' Closes whichever recordset dsAgents holds at this point; on the LDAP path the first
        ' recordset was already closed above.
        dsAgents.Close()
        'Destroy the Object
        objBizClass = Nothing
err_Renamed:
    End Function

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then
            On Error GoTo err_Renamed
        End If
        Response.Redirect("ChangePassword.aspx")
err_Renamed:

    End Sub

    ''' <summary>
    ''' Goes to the same worklog page as Worklogs_Click.
    ''' </summary>
    Private Sub ShowWorklog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ChangeWorklog.aspx")
    End Sub

    Private Sub SiteFeedback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Feedback.aspx")
    End Sub

    Private Sub FrequentlyAsked_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FrequentlyAsked.Click
        Response.Redirect("FrequentlyAsked.aspx")
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        ' Same console target that Page_Load uses for contact logins.
        Response.Redirect(Session("ConsolePage"))
    End Sub

    Private Sub Approvals_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ChangeApprovals.aspx")
    End Sub

    Private Sub Worklogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Worklogs.Click
        If Session("Tracing") = "False" Then
            On Error GoTo err_Renamed
        End If

        Response.Redirect("ChangeWorklog.aspx")
err_Renamed:

    End Sub

    Private Sub AttachmentsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AttachmentsButton.Click

        If Session("Tracing") = "False" Then
            On Error GoTo err_Renamed
        End If

        Response.Redirect("ChangeAttachments.aspx")

err_Renamed:


    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click

        If Session("Tracing") = "False" Then
            On Error GoTo err_Renamed
        End If

        Response.Redirect("ChangeAssociations.aspx")

err_Renamed:

    End Sub

    ''' <summary>
    ''' Goes to the impacted areas page, the same target as ImpactedAreas_Click.
    ''' </summary>
    Private Sub SchedulingButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ChangeImpactedAreas.aspx")
    End Sub

    Private Sub ChangeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeButton.Click

        If Session("Tracing") = "False" Then
            On Error GoTo err_Renamed
        End If

        Response.Redirect("Change.aspx")
err_Renamed:

    End Sub

    Private Sub Finances_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finances.Click

        If Session("Tracing") = "False" Then
            On Error GoTo err_Renamed
        End If

        Response.Redirect("ChangeFinance.aspx")

err_Renamed:

    End Sub

    Private Sub ApprovalsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApprovalsButton.Click

        If Session("Tracing") = "False" Then
            On Error GoTo err_Renamed
        End If

        Response.Redirect("ChangeApprovals.aspx")

err_Renamed:


    End Sub

    ''' <summary>
    ''' Handles a click on a sortable header. It updates the sort column, the sort order and the
    ''' column position in session, then rebinds the grid so the query comes back in the new order.
    ''' </summary>
    Sub SortResults(ByVal sender As Object, ByVal e As DataGridSortCommandEventArgs)

        If Session("Tracing") = "False" Then
            On Error GoTo err_Renamed
        End If

        'First, find out if you just clicked on the same one, if so, reverse the sort
        If Session("ChangeTaskSortColumn") = e.SortExpression Then
            If Session("ChangeTaskSortOrder") = "Desc" Then
                Session.Remove("ChangeTaskSortOrder")
                Session.Add("ChangeTaskSortOrder", "Asc")
            Else
                Session.Remove("ChangeTaskSortOrder")
                Session.Add("ChangeTaskSortOrder", "Desc")
            End If
        End If
        'Store the sort column so you can find it in the dataview table
        Session.Remove("ChangeTaskSortColumn")
        Session.Add("ChangeTaskSortColumn", e.SortExpression)
        'Store the Column incase you click to another page we can re-sort
        Session.Remove("ChangeTaskSortColumnNumber")
        ' These numbers are positions in the column list that BindData builds, TaskID 0 through
        ' Implementor 6, and BindData uses them to shade the sorted column. They must change
        ' together with the column order there. Summary has no SortExpression, so it never arrives
        ' here.
        If Session("ChangeTaskSortColumn") = "TaskID" Then
            Session.Add("ChangeTaskSortColumnNumber", 0)
        End If
        If Session("ChangeTaskSortColumn") = "Sequence" Then
            Session.Add("ChangeTaskSortColumnNumber", 1)
        End If
        If Session("ChangeTaskSortColumn") = "Status" Then
            Session.Add("ChangeTaskSortColumnNumber", 2)
        End If
        If Session("ChangeTaskSortColumn") = "ContactID" Then
            Session.Add("ChangeTaskSortColumnNumber", 3)
        End If
        If Session("ChangeTaskSortColumn") = "Phone" Then
            Session.Add("ChangeTaskSortColumnNumber", 4)
        End If
        If Session("ChangeTaskSortColumn") = "Priority" Then
            Session.Add("ChangeTaskSortColumnNumber", 5)
        End If
        If Session("ChangeTaskSortColumn") = "Implementor" Then
            Session.Add("ChangeTaskSortColumnNumber", 6)
        End If

        'Now Call the Bind which will resort
        BindData()

err_Renamed:

    End Sub

    ''' <summary>
    ''' The new index is saved so Page_Load can restore this page on later requests. The highlighted
    ''' row index belonged to the previous page, so it is dropped.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("ChangeTaskPageIndex")
        Session.Add("ChangeTaskPageIndex", DataGrid1.CurrentPageIndex)
        Session.Remove("HighlightedChangeTask")
        BindData()
    End Sub

    ''' <summary>
    ''' Handles the grid's button columns. An ID click opens the task, and an Action click
    ''' highlights the row and enables whichever of Add or Remove fits the list being shown.
    ''' </summary>
    Sub DataGrid1_Click(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)

        If Session("Tracing") = "False" Then
            On Error GoTo err_Renamed
        End If

        Dim HighlightedTaskID As String

        If e.CommandName = "taskID_Click" Then
            ' DataKeys is indexed by the clicked row's position on the current page and yields
            ' that row's task ID.
            HighlightedTaskID = DataGrid1.DataKeys(e.Item.ItemIndex)
            Session.Remove("RecordLockTaskIDTryAndGetLock")
            Session.Add("RecordLockTaskIDTryAndGetLock", HighlightedTaskID)
            ' Removes the task fields left in session by any earlier task, so only the chosen ID
            ' carries over when Task.aspx is entered.
            ClearTaskDirtyData()
            Response.Redirect("Task.aspx")
        End If

        If e.CommandName = "Action_Click" Then
            HighlightedTaskID = DataGrid1.DataKeys(e.Item.ItemIndex)

            'Remember what page we were on
            Session.Remove("ChangeTaskDatagrid1PageIndex")
            ' This key is separate from ChangeTaskPageIndex, the one that Page_Load and
            ' DataGrid1_Paged use.
            Session.Add("ChangeTaskDatagrid1PageIndex", DataGrid1.CurrentPageIndex)

            'highlight your selected row
            Session.Remove("HighlightedChangeTask")
            ' Saved so Page_Load can highlight the row again after the next postback rebinds the
            ' grid.
            Session.Add("HighlightedChangeTask", e.Item.ItemIndex)
            DataGrid1.SelectedIndex = e.Item.ItemIndex
            DataGrid1.SelectedItem.BackColor = Color.Gray
            DataGrid1.SelectedItem.ForeColor = Color.White
            'Remember which task we clicked on in our datagrid1 so you can do some processing (select, remove, add)
            Session.Remove("HighlightedTaskID")
            Session.Add("HighlightedTaskID", HighlightedTaskID)

            'so, first of all if you clicked on add/remove task, turn on the correct button
            If e.Item.Cells(9).Text = "Remove" Then
                RemoveTask.Enabled = True
            End If
            If e.Item.Cells(9).Text = "Add" Then
                AddTask.Enabled = True
            End If
        End If
err_Renamed:
    End Sub

    ''' <summary>
    ''' Queries the task list chosen by Session("ShowInDatagrid"), fills a DataSet from the ADO
    ''' recordset and rebuilds every grid column. It then binds the grid and sets the page and count
    ''' labels. Sorting, paging, adding, removing and clearing all end by calling it.
    ''' </summary>
    Sub BindData()

        If Session("Tracing") = "False" Then
            On Error GoTo err_Renamed
        End If

        Dim actionColumn As ButtonColumn
        Dim actionValueColumn As BoundColumn
        Dim actionValueColumn2 As BoundColumn
        Dim changeRequestStatusColumn As BoundColumn
        Dim statusColumn As BoundColumn
        Dim requestorIDColumn As BoundColumn
        Dim requestCategoryColumn As BoundColumn
        Dim requestTimestampColumn As BoundColumn
        Dim DataAdapter1 As OleDbDataAdapter
        Dim DataSet1 As DataSet
        Dim BaseRecord As ADODB.Recordset
        Dim criteria As String
        Dim maxRows As Object
        Dim NumberOfRows As Object
        BaseRecord = New ADODB.Recordset

        'See if this is a new Sort
        If IsNothing(Session("ChangeTaskSortOrder")) Then
            Session.Add("ChangeTaskSortOrder", "Asc")
        End If
        If IsNothing(Session("ChangeTaskSortColumn")) Then
            Session.Add("ChangeTaskSortColumn", "Sequence")
        End If

        If IsNothing(Session("ChangeTaskSortColumnNumber")) Then
            Session.Add("ChangeTaskSortColumnNumber", 1)
        End If

        ' Session keys ignore case, so "ShowInDataGrid" and "ShowInDatagrid" name the same entry.
        ' Available tasks are those with an empty or NULL EAModuleID; otherwise the list is the
        ' tasks linked to this change. The toggle button's caption always names the other list.
        If Session("ShowInDataGrid") = "Available Tasks" Then
            Session.Remove("TaskSearchCriteria")
            Session.Add("TaskSearchCriteria", "EAModuleID = '' or EAModuleID is Null")
            ChangeTasksLabel.Text = Application.Item(Session("Language") & " AvailableTasks")
            AvailableTasks.Text = Application.Item(Session("Language") & " Change Tasks")
        Else
            Session.Remove("TaskSearchCriteria")
            ' Yes_Click blanks EAModuleID and AddTask_Click writes the change ID into it, which
            ' moves a task from one of these two criteria to the other.
            Session.Add("TaskSearchCriteria", "EAModule = 'Change' and EAModuleID = '" & Session("RecordLockChangeID") & "'")
            ChangeTasksLabel.Text = Application.Item(Session("Language") & " Tasks for Change") & " " & Session("RecordLockChangeID")
            AvailableTasks.Text = Application.Item(Session("Language") & " Available Tasks")
        End If


        'Now find out what the screen is going to display it you do not want to erase that screen and scroll up.

        criteria = CStr(Session("TaskSearchCriteria"))

        ' With no change in session the labels are set but the grid is left as it was, unbound.
        If IsNothing(Session("RecordLockChangeID")) Then
            Exit Sub
        End If

        'ok, now go get it.  First, see how many rows you are going to have:

        maxRows = Session("MaxRows")
        Dim bizObject As Object
        'create object
        bizObject = CreateObject("EasyAccess.biz")
        'put in values for object
        If Session("ShowInDatagrid") = "Available Tasks" Then
            ' The select adds literal columns. C4 is the action button's caption and C5 a hidden
            ' copy of it, both "Add" here and "Remove" in the other branch, while C6 is a hidden
            ' copy of TaskID. The order clause is the column name plus Asc or Desc from session,
            ' for example "Priority Desc".
            BaseRecord = bizObject.EAGet("Task", "TaskID, Status, ContactID, Phone, Priority, Sequence, Implementor, Summary, 'Add' as C4, 'Add' as C5, TaskID as C6", criteria, maxRows, Session("ChangeTaskSortColumn") & " " & Session("ChangeTaskSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)
        Else
            BaseRecord = bizObject.EAGet("Task", "TaskID, Status, ContactID, Phone, Priority, Sequence, Implementor, Summary, 'Remove' as C4, 'Remove' as C5, TaskID as C6", criteria, maxRows, Session("ChangeTaskSortColumn") & " " & Session("ChangeTaskSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If

        ' RecordCount is the total the biz call returned. It feeds the "Of" total and the count
        ' caption, while the grid itself shows only the current page.
        NumberOfRows = BaseRecord.RecordCount
        If Session("ShowInDataGrid") = "Available Tasks" Then
            ChangeTasksLabel.Text = Application.Item(Session("Language") & " Available Tasks")
        Else
            'Make sure the Change ID is set, could be timing (if Datagrid is re-built before the Session is complete setup
            If Not IsNothing(Session("RecordlockChangeID")) Then
                ' One row gives the singular caption, for example "1 Task for Change 15"; any
                ' other count, zero included, takes the plural.
                If NumberOfRows = 1 Then
                    ChangeTasksLabel.Text = NumberOfRows & " " & Application.Item(Session("Language") & " Task for Change") & " " & Session("RecordlockChangeID")
                Else
                    ChangeTasksLabel.Text = NumberOfRows & " " & Application.Item(Session("Language") & " Tasks for Change") & " " & Session("RecordlockChangeID")
                End If
            End If

        End If
        'Ok, now that you have the records in the recordset, go get the total number of rows and display


        'create object
        DataAdapter1 = New OleDbDataAdapter
        'create object
        DataSet1 = New DataSet
        'Fill the data set with the data from the data adapter
        DataAdapter1.Fill(DataSet1, BaseRecord, "Results")

        'Reset the columns if the sort order and/or the sort is different
        DataGrid1.Columns.Clear()

        ' Columns are rebuilt on every bind in a fixed order: ID button 0, Sequence 1, Status 2,
        ' ContactID 3, Phone 4, Priority 5, Implementor 6, Summary 7, Action button 8, hidden C5 9
        ' and hidden C6 10. The numbers in SortResults and the Cells(9) check in DataGrid1_Click
        ' rely on this order.
        actionColumn = New ButtonColumn
        actionColumn.HeaderText = Application.Item(Session("Language") & " ID")
        actionColumn.DataTextField = "TaskID"
        ' Clicking an ID raises the grid's item command with this name, which DataGrid1_Click uses
        ' to open the task.
        actionColumn.CommandName = "taskID_Click"
        ' Each SortExpression is a column name that SortResults stores and BindData places into
        ' the query's order clause.
        actionColumn.SortExpression = "TaskID"
        actionColumn.ItemStyle.ForeColor = Color.Blue
        DataGrid1.Columns.Add(actionColumn)

        changeRequestStatusColumn = New BoundColumn
        changeRequestStatusColumn.HeaderText = Application.Item(Session("Language") & " Sequence")
        changeRequestStatusColumn.DataField = "Sequence"
        changeRequestStatusColumn.SortExpression = "Sequence"
        changeRequestStatusColumn.ItemStyle.HorizontalAlign = HorizontalAlign.Center
        DataGrid1.Columns.Add(changeRequestStatusColumn)

        statusColumn = New BoundColumn
        statusColumn.HeaderText = Application.Item(Session("Language") & " Status")
        statusColumn.DataField = "Status"
        statusColumn.SortExpression = "Status"
        DataGrid1.Columns.Add(statusColumn)

        requestorIDColumn = New BoundColumn
        requestorIDColumn.HeaderText = Application.Item(Session("Language") & " ContactID")
        requestorIDColumn.DataField = "ContactID"
        requestorIDColumn.SortExpression = "ContactID"
        DataGrid1.Columns.Add(requestorIDColumn)

        requestTimestampColumn = New BoundColumn
        requestTimestampColumn.HeaderText = Application.Item(Session("Language") & " Phone")
        requestTimestampColumn.DataField = "Phone"
        requestTimestampColumn.SortExpression = "Phone"
        DataGrid1.Columns.Add(requestTimestampColumn)

        requestCategoryColumn = New BoundColumn
        requestCategoryColumn.HeaderText = Application.Item(Session("Language") & " Priority")
        requestCategoryColumn.DataField = "Priority"
        requestCategoryColumn.SortExpression = "Priority"
        requestCategoryColumn.ItemStyle.HorizontalAlign = HorizontalAlign.Center
        DataGrid1.Columns.Add(requestCategoryColumn)

        actionValueColumn = New BoundColumn
        actionValueColumn.HeaderText = Application.Item(Session("Language") & " Implementor")
        actionValueColumn.DataField = "Implementor"
        actionValueColumn.SortExpression = "Implementor"
        DataGrid1.Columns.Add(actionValueColumn)

        actionValueColumn2 = New BoundColumn
        actionValueColumn2.HeaderText = Application.Item(Session("Language") & " Summary")
        actionValueColumn2.DataField = "Summary"
        DataGrid1.Columns.Add(actionValueColumn2)

        actionColumn = New ButtonColumn
        actionColumn.HeaderText = Application.Item(Session("Language") & " Action")
        actionColumn.DataTextField = "C4"
        ' The action button raises Action_Click, which highlights the row and enables Add or
        ' Remove.
        actionColumn.CommandName = "Action_Click"
        DataGrid1.Columns.Add(actionColumn)

        actionValueColumn = New BoundColumn
        actionValueColumn.HeaderText = Application.Item(Session("Language") & " ActionValue")
        actionValueColumn.DataField = "C5"
        ' Hidden but still bound, so DataGrid1_Click can read the "Add" or "Remove" text from it.
        actionValueColumn.Visible = False
        DataGrid1.Columns.Add(actionValueColumn)

        actionValueColumn2 = New BoundColumn
        actionValueColumn2.HeaderText = Application.Item(Session("Language") & " ActionValue")
        actionValueColumn2.DataField = "C6"
        actionValueColumn2.Visible = False
        DataGrid1.Columns.Add(actionValueColumn2)

        DataGrid1.DataSource = DataSet1.Tables(0)
        DataGrid1.DataBind()
        If DataGrid1.Items.Count = 0 Then
            'Turn off the page number
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            'Tell them they did not find any records, see if they searched or asked for everything
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application.Item(Session("Language") & " No Task Requests found that meet this criteria")
                NumFoundLabel.ForeColor = Color.White
            End If
        Else
            PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = Color.White
            DataGrid1.Visible = True
            Dim CurrentPageStartsAt As Integer
            Dim CurrentPageEndsAt As Integer

            ' A page size of 20 rows is assumed. With CurrentPageIndex 2, the first row is 3*20-19
            ' = 41, and with 7 items on that page the last row is 47, giving "Displaying 41-47 Of
            ' 47".
            CurrentPageStartsAt = (DataGrid1.CurrentPageIndex + 1) * 20 - 19
            CurrentPageEndsAt = CurrentPageStartsAt + DataGrid1.Items.Count - 1

            NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & CurrentPageStartsAt & "-" & CurrentPageEndsAt & " " & Application.Item(Session("Language") & " Of") & " " & NumberOfRows
            NumFoundLabel.ForeColor = Color.White
        End If

        'Close the resources
        DataAdapter1.Dispose()
        bizObject = Nothing

        'Highlight the sort column
        DataGrid1.Columns(Session("ChangeTaskSortColumnNumber")).HeaderStyle.BackColor = Color.Gainsboro
        DataGrid1.Columns(Session("ChangeTaskSortColumnNumber")).ItemStyle.BackColor = Color.Gainsboro

        ' The normal path leaves here and never reaches err_Renamed.
        Exit Sub

err_Renamed:

    End Sub

    Private Sub ChangeConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeConsole.Click
        Response.Redirect("ChangeConsole.aspx")
    End Sub

    ''' <summary>
    ''' Returns the list to the change's own tasks and drops HighlightedChangeTaskID.
    ''' </summary>
    Private Sub ClearDirtyData()

        If Session("Tracing") = "False" Then
            On Error GoTo err_Renamed
        End If

        Session.Remove("HighlightedChangeTaskID")

        Session.Remove("ShowInDatagrid")
        Session.Add("ShowInDatagrid", "Change Tasks")

err_Renamed:

    End Sub

    ''' <summary>
    ''' Empties the grid and its labels, disables the add, remove and confirm buttons, and resets to
    ''' page 0 and the change-tasks view. It then rebinds, so the grid reappears with this change's
    ''' tasks if there are any.
    ''' </summary>
    Private Sub Clear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Clear.Click

        If Session("Tracing") = "False" Then
            On Error GoTo err_Renamed
        End If

        ClearDirtyData()
        ' Binding to Nothing clears the rows left over from the previous bind before the state is
        ' reset.
        DataGrid1.DataSource = Nothing
        DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataBind()
        PageLabel1.Text = ""
        PageLabel1.Visible = False
        DataGrid1.Visible = False
        NumFoundLabel.Text = ""

        RemoveTask.Text = Application.Item(Session("Language") & " Remove Task")
        RemoveTask.Enabled = False
        Yes.Enabled = False
        No.Enabled = False

        Session.Remove("HighlightedChangeTask")

        Session.Remove("ShowInDatagrid")
        Session.Add("ShowInDatagrid", "Change Tasks")
        AvailableTasks.Text = Application.Item(Session("Language") & " Available Tasks")
        AddTask.Enabled = False
        RemoveTask.Text = Application.Item(Session("Language") & " Remove Task")
        'Make sure the Change ID is set, could be timing (if Datagrid is re-built before the Session is complete setup
        If Not IsNothing(Session("RecordLockChangeID")) Then
            ChangeTasksLabel.Text = Application.Item(Session("Language") & " Tasks for Change") & " " & Session("RecordLockChangeID")
        End If

        ' BindData turns the grid and page label back on when it finds rows.
        BindData()

err_Renamed:


    End Sub

    Private Sub ImpactedAreas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImpactedAreas.Click

        If Session("Tracing") = "False" Then
            On Error GoTo err_Renamed
        End If

        Response.Redirect("ChangeImpactedAreas.aspx")

err_Renamed:

    End Sub

    Private Sub AuditButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AuditButton.Click
        If Session("Tracing") = "False" Then
            On Error GoTo err_Renamed
        End If

        Response.Redirect("ChangeAudit.aspx")
err_Renamed:

    End Sub

    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click

        If Session("Tracing") = "False" Then
            On Error GoTo err_Renamed
        End If

        Session.Remove("StartNewChange")
        ' Sets the StartNewChange flag to "True" before opening the change page.
        Session.Add("StartNewChange", "True")
        Response.Redirect("Change.aspx")

err_Renamed:

    End Sub

    Private Sub NewTask_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewTask.Click

        If Session("Tracing") = "False" Then
            On Error GoTo err_Renamed
        End If

        'First, clear out any variables
        Session.Remove("StartNewTask")
        ' Sets the StartNewTask flag to "True" before opening the task page, instead of passing a
        ' chosen task ID as DataGrid1_Click does.
        Session.Add("StartNewTask", "True")

        Response.Redirect("Task.aspx")

err_Renamed:

    End Sub

    ''' <summary>
    ''' First step of a two-step removal: the button's caption becomes a question and the button is
    ''' disabled, while Yes and No are enabled. The data does not change until Yes_Click runs.
    ''' </summary>
    Private Sub RemoveTask_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveTask.Click

        If Session("Tracing") = "False" Then
            On Error GoTo err_Renamed
        End If

        RemoveTask.Text = Application.Item(Session("Language") & " Remove Task?")
        RemoveTask.Enabled = False
        No.Enabled = True
        Yes.Enabled = True

err_Renamed:

    End Sub

    ''' <summary>
    ''' Cancels the confirmation and re-enables Remove, so the same highlighted task can be tried
    ''' again.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click

        If Session("Tracing") = "False" Then
            On Error GoTo err_Renamed
        End If

        RemoveTask.Text = Application.Item(Session("Language") & " Remove Task")
        RemoveTask.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
err_Renamed:

    End Sub

    ''' <summary>
    ''' Detaches the highlighted task from the change by blanking its EAModule and EAModuleID, which
    ''' places it under the available-tasks criteria in BindData.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click

        If Session("Tracing") = "False" Then
            On Error GoTo err_Renamed
        End If

        Dim NewChangeID As String

        Dim DeleteRecord As ADODB.Recordset
        DeleteRecord = New ADODB.Recordset
        Dim FieldNames(255) As Object
        NewChangeID = Session("HighlightedTaskID")
        Dim criteria As String
        Dim sLastModifiedBy As String
        Dim bizObject As Object

        ' HighlightedTaskID is set by DataGrid1_Click, and the ID goes into the criteria without
        ' quotes; for example, task 42 gives "TaskID = 42".
        criteria = "TaskID = " & NewChangeID

        ' Quotes are doubled so the login ID can be stored as a quoted last-modified value.
        sLastModifiedBy = Replace(Session("LoginID"), "'", "''")

        ' Only element 0 of FieldNames is filled, and it holds a ready-made assignment list rather
        ' than a single field name.
        FieldNames(0) = "EAModuleID = '' , EAModule = ''"

        bizObject = CreateObject("EasyAccess.biz")
        Dim retVal As Object
        retVal = bizObject.EAUpdate(NewChangeID, "Task", criteria, sLastModifiedBy, FieldNames, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        'Put the no available in case you do another one
        RemoveTask.Text = Application.Item(Session("Language") & " Remove Task")
        ' All three buttons are disabled until DataGrid1_Click enables Remove again for a newly
        ' chosen row.
        RemoveTask.Enabled = False
        Yes.Enabled = False
        No.Enabled = False

        'Null out the Page Index
        Session.Remove("ChangeTaskPageIndex")
        'null out the highlighted incident
        Session.Remove("HighlightedChangeTask")
        ' Removing a row shifts every row after it, so the page index and the highlighted row are
        ' reset before rebinding.
        DataGrid1.CurrentPageIndex = 0
        BindData()

err_Renamed:

    End Sub

    ''' <summary>
    ''' Toggles between the two lists by comparing the button's own caption with the translated
    ''' "Available Tasks" text. The caption must equal that Application value exactly for the first
    ''' branch to run.
    ''' </summary>
    Private Sub AvailableTasks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AvailableTasks.Click

        If Session("Tracing") = "False" Then
            On Error GoTo err_Renamed
        End If

        If AvailableTasks.Text = Application.Item(Session("Language") & " Available Tasks") Then
            Session.Remove("ShowInDatagrid")
            Session.Add("ShowInDatagrid", "Available Tasks")
            AvailableTasks.Text = Application.Item(Session("Language") & " Change Tasks")
            AddTask.Enabled = False
            ' This tool tip, like the one in the other branch, is English whatever the session
            ' language.
            AvailableTasks.ToolTip = "Click here to view the Tasks for this Change"
            RemoveTask.Enabled = False
            ChangeTasksLabel.Text = Application.Item(Session("Language") & " Available Tasks")
            RemoveTask.Text = Application.Item(Session("Language") & " Remove Task")
            Yes.Enabled = False
            No.Enabled = False
        Else
            Session.Remove("ShowInDatagrid")
            Session.Add("ShowInDatagrid", "Change Tasks")
            AvailableTasks.Text = Application.Item(Session("Language") & " Available Tasks")
            RemoveTask.Enabled = False
            RemoveTask.Text = Application.Item(Session("Language") & " Remove Task")
            AddTask.Enabled = False
            Yes.Enabled = False
            No.Enabled = False
            AvailableTasks.ToolTip = "Click here to view all Available Tasks"
            ChangeTasksLabel.Text = Application.Item(Session("Language") & " Tasks for Change") & " " & Session("RecordLockChangeID")
        End If
        ' The page index, highlight and selected task ID all refer to rows of the list being left,
        ' so they are cleared before rebinding.
        Session.Remove("ChangeTaskDatagrid1PageIndex")
        Session.Remove("ChangeTaskPageIndex")
        Session.Remove("HighlightedChangeTask")
        DataGrid1.CurrentPageIndex = 0
        Session.Remove("HighlightedTaskID")
        BindData()
err_Renamed:


    End Sub

    ''' <summary>
    ''' Links the highlighted task to the current change by setting EAModule to 'Change' and
    ''' EAModuleID to the change ID, the values that BindData's change-tasks criteria matches. The
    ''' view stays on available tasks, so the added task drops out of that list when the grid is
    ''' rebound.
    ''' </summary>
    Private Sub AddTask_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddTask.Click

        If Session("Tracing") = "False" Then
            On Error GoTo err_Renamed
        End If

        Dim NewChangeID As String
        Dim UpdateRecord As ADODB.Recordset
        UpdateRecord = New ADODB.Recordset
        Dim FieldNames(255) As Object
        Dim ChangeID As String
        Dim criteria As String
        Dim sLastModifiedBy As String
        Dim bizObject As Object

        'First, get the change id so you can assign the task to that change
        NewChangeID = Session("HighlightedTaskID")
        ChangeID = Session("RecordLockChangeID")
        criteria = "TaskID = " & NewChangeID

        sLastModifiedBy = Replace(Session("LoginID"), "'", "''")

        ' The change ID is wrapped in quotes, matching the quoted EAModuleID in BindData's
        ' criteria.
        FieldNames(0) = "EAModule='Change', EAModuleID = '" & ChangeID & "'"

        bizObject = CreateObject("EasyAccess.biz")
        Dim retVal As Object
        retVal = bizObject.EAUpdate(NewChangeID, "Task", criteria, sLastModifiedBy, FieldNames, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        ' The added task leaves the available list, so paging and the highlight are reset before
        ' rebinding.
        Session.Remove("ChangeTaskPageIndex")
        DataGrid1.CurrentPageIndex = 0
        'null out the highlighted incident
        Session.Remove("HighlightedChangeTask")
        BindData()


err_Renamed:

    End Sub

    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        If Session("Tracing") = "False" Then
            On Error GoTo err_Renamed
        End If

        ' Sets the OpenChangeRedirect flag to "True" and removes the saved search grid page before
        ' going to the search page.
        Session.Remove("OpenChangeRedirect")
        Session.Add("OpenChangeRedirect", "True")
        Session.Remove("ChangeSearchDatagridPage")
        Response.Redirect("ChangeSearch.aspx")

err_Renamed:
    End Sub

    ''' <summary>
    ''' Removes every Task-prefixed session entry listed here. DataGrid1_Click calls it before
    ''' opening a task, so values from a previously opened task are not left in session.
    ''' </summary>
    Private Sub ClearTaskDirtyData()

        If Session("Tracing") = "False" Then
            On Error GoTo err_Renamed
        End If

        'Next, clear out the user and task information (if there is any)
        Session.Remove("TaskContactID")
        Session.Remove("TaskFirstName")
        Session.Remove("TaskLastName")
        Session.Remove("TaskPhone")
        Session.Remove("TaskEmail")
        Session.Remove("TaskCompany")
        Session.Remove("TaskAddress")
        Session.Remove("TaskCity")
        Session.Remove("TaskState")
        Session.Remove("TaskZip")
        Session.Remove("TaskAssets")
        Session.Remove("TaskTaskID")
        Session.Remove("TaskChangeRequestID")
        Session.Remove("TaskStatus")
        Session.Remove("TaskSLA")
        Session.Remove("TaskSequence")
        Session.Remove("TaskSummary")
        Session.Remove("TaskTier1")
        Session.Remove("TaskTier2")
        Session.Remove("TaskTier3")
        Session.Remove("TaskTier4")
        Session.Remove("TaskPriority")
        Session.Remove("TaskRisk")
        Session.Remove("TaskImpact")
        Session.Remove("TaskImplementorGroup")
        Session.Remove("TaskImplementor")
        Session.Remove("TaskImplementorManager")
        Session.Remove("TaskCompletionDate")
        Session.Remove("TaskCompletionType")
        Session.Remove("TaskDuration")
        Session.Remove("TaskBusinessUnit")
        Session.Remove("TaskSite")
        Session.Remove("TaskOrganization")
        Session.Remove("TaskDepartment")
        Session.Remove("TaskStartDate")
        Session.Remove("TaskStatusReason")
        Session.Remove("TaskLastModifiedBy")
        Session.Remove("TaskLastModifiedDate")
        Session.Remove("TaskSubmitter")
        Session.Remove("TaskCreateDate")
        Session.Remove("TaskDBID")
err_Renamed:

    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    Protected Sub Attributes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Attributes.Click
        If Session("Tracing") = "False" Then
            On Error GoTo err_Renamed
        End If

        Response.Redirect("ChangeAttributes.aspx")

err_Renamed:

    End Sub

End Class
