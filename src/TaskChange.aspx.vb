' Shows the change requests linked to the task whose ID is held in Session("RecordLockTaskID"),
' and lets an agent unlink that task from its change. Each request first checks the session and
' the stored login status. BindData then fetches the changes through a late-bound business object,
' copies the ADO recordset into a DataSet and rebuilds the grid's columns. A grid click either
' opens a change in Change.aspx or selects a row and enables RemoveTask, which leads through a
' Yes/No confirmation to Yes_Click clearing the task's link and rebinding. Session("Tracing")
' decides whether each method traps its own errors.
Option Strict Off
Option Explicit On

Imports System
Imports System.Data
Imports System.Web
Imports System.Drawing
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.Security
Imports System.Runtime.Remoting.Contexts
Imports ADODB
Imports System.Data.SqlClient
Imports System.Data.oledb
Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices

''' <summary>
''' The page declares no fields of its own. Everything that must survive between requests lives in
''' Session keys, in Application-state caption text and in the state of its server controls, and its
''' handlers pass information to one another and to other pages only through those.
''' </summary>
Public Class TaskChange
    Inherits System.Web.UI.Page


#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' The Init handler only calls InitializeComponent, which is empty here, so nothing
    ''' page-specific happens before Load.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region


    ''' <summary>
    ''' Runs on every request, postbacks included, and gates the page in a fixed order: the trapping
    ''' switch, the contact redirect, the session check, the database login check, then
    ''' first-request setup and the grid bind. Each Response.Redirect ends the request, so the later
    ''' steps run only for a logged-in agent.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        Dim IDField, Language As String
        Dim dtrGrid As SQlDataReader


        ' Trapping is on only when the session value is exactly "False". With any other value, or
        ' with no value at all (Nothing compares as an empty string under Option Strict Off),
        ' runtime errors propagate to ASP.NET instead of reaching ErrorHandler.
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' Contact users, including LDAP contacts, are sent to the console page stored in their
        ' session before any other check, so this agent screen is never built for them.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then Response.Redirect(Session("ConsolePage"))


        ' The label keeps its text across postbacks, so without this reset the MsgBox script from
        ' an earlier failure would be sent again with every later response.
        ErrorMessage.Text = ""


        'Check for Session Variables, if do not exist, means not logged in, redirect to Login
        If Session.Item("LoggedIn") Is Nothing Then
            ' A missing LoggedIn key means the session expired or never held a login; the query
            ' flag lets the login page tell which case sent the user there.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' The session alone is not enough. StillLoggedIn also rejects a user whose status row
        ' cannot be found or reads "Logged Out", and a trapped error inside it yields False too,
        ' which also ends here at the login page.
        If StillLoggedIn() = False Then
            Response.Redirect("Login.aspx")
        End If


        'Remember path

        If Not Page.IsPostBack Then
            Session.Remove("LastPage")
            ' Recorded only on the first request, because a postback's referrer is this page
            ' itself. With no Referer header, UrlReferrer is Nothing and LastPage is left unset.
            If Not Request.UrlReferrer Is Nothing Then Session.Add("LastPage", Request.UrlReferrer.ToString)
        End If

        'Set Current User (done in User Login)

        'Check Permissions (done on a Page by Page basis)

        'Tooltips
        If Not Page.IsPostBack Then LoadToolTips()

        'Set up Language
        If Not Session.Item("Language") = "English" And Not Page.IsPostBack Then
            ' Translation runs only on the first request, and the translated captions carry over
            ' to later postbacks with the controls' state. If Language is unset, the comparison
            ' with "English" is false, so Translate still runs and looks up keys that begin with a
            ' bare space.
            Translate()
        End If

        ' The heading is set on every request, after Translate, so whenever a task is locked it
        ' replaces Translate's generic caption. For Language "English" and task 42 it reads the
        ' Application entry "English Change Request for Task" followed by " 42".
        Dim strTaskID As String
        If Not IsNothing(Session("RecordLockTaskID")) Then
            strTaskID = Session("RecordLockTaskID")
            ChangeTasksLabel.Text = Application.Item(Session.Item("Language") & " Change Request for Task") & " " & strTaskID
        Else
            strTaskID = ""
        End If

        ' Binding runs on every request, postbacks included, before any control event handler.
        ' Handlers that change data or the page index therefore call BindData again so the grid
        ' reflects the new state.
        BindData()

        Exit Sub


        '********************* Error Handling *******************************
ErrorHandler:
        ' When trapping is on, any runtime error above lands here. The method shows the error and
        ' ends without rethrowing, and the rest of the page lifecycle carries on.
        Dim message, vbcrlf
        vbcrlf = ControlChars.CrLf
        message = "An error has occured in the application. " & vbcrlf
        message = message & "The error is: " & Err.Description & vbcrlf
        message = message & "The error Number is: " & CStr(Err.Number) & vbcrlf
        message = message & "The error Souce is: " & Err.Source & vbcrlf
        message = message & "The error Help Context is: " & CStr(Err.HelpContext) & vbcrlf
        message = message & "The error Help File is: " & Err.HelpFile & vbcrlf
        ' Response.Redirect ends the request by raising ThreadAbortException, which the trap also
        ' catches; this test keeps a redirect from being reported as a failure. Any other error
        ' description is placed in a client-side VBScript MsgBox, with double quotes turned into
        ' apostrophes and CR/LF into spaces so the string literal stays on one valid line.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", "'"), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"


    End Sub

    ''' <summary>
    ''' Each caption comes from Application state under the key "&lt;Language&gt; &lt;English
    ''' text&gt;", for example "English Search". A key that is absent yields Nothing, which leaves
    ''' the control with empty text. The Yes and No confirmation buttons are translated here along
    ''' with the navigation links.
    ''' </summary>
    Private Sub Translate()
        'Translatable Items on this Page
        ChangeTasksLabel.Text = Application.Item(Session.Item("Language") & " Task Changes")
        SearchButton.Text = Application.Item(Session.Item("Language") & " Search")
        ChangeButton.Text = Application.Item(Session.Item("Language") & " Change")
        TasksButton.Text = Application.Item(Session.Item("Language") & " Task")
        AttachmentsButton.Text = Application.Item(Session.Item("Language") & " Attachments")
        Associations.Text = Application.Item(Session.Item("Language") & " Associations")
        AuditButton.Text = Application.Item(Session.Item("Language") & " Audit")
        Worklogs.Text = Application.Item(Session.Item("Language") & " Worklogs")
        RemoveTask.Text = Application.Item(Session.Item("Language") & " Remove Change")
        MainConsole.Text = Application.Item(Session.Item("Language") & " Main Console")
        ChangeConsole.Text = Application.Item(Session.Item("Language") & " Change Console")
        HelpLink.Text = Application.Item(Session.Item("Language") & " Help")
        ChangeSettings.Text = Application.Item(Session.Item("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session.Item("Language") & " Change My Password")
        Logout.Text = Application.Item(Session.Item("Language") & " Logout")
        MyTaskRequests.Text = Application.Item(Session.Item("Language") & " My Task Requests")
        LinkButton2.Text = Application.Item(Session.Item("Language") & " My Change Requests")
        Yes.Text = Application.Item(Session.Item("Language") & " Yes")
        No.Text = Application.Item(Session.Item("Language") & " No")
    End Sub

    ''' <summary>
    ''' Tooltips exist only for English; other languages get none. Because this runs only on the
    ''' first request, the tooltips rely on the controls keeping their state to survive postbacks.
    ''' </summary>
    Private Sub LoadToolTips()
        'Show Tooltips if English
        If Session.Item("Language") = "English" Then
            SearchButton.ToolTip = "Click here to Search for Tasks."
            ChangeButton.ToolTip = "Click here to Create/View/Modify/Delete Changes."
            TasksButton.ToolTip = "Click here to Create/View/Modify/Delete  Tasks for this Task."
            Worklogs.ToolTip = "Click here to Create/View/Modify/Delete Worklogs for this Task."
            Associations.ToolTip = "Click here to Create/View/Modify/Delete Associations for this Task."
            AttachmentsButton.ToolTip = "Click here to Create/View/Modify/Delete  Attachments for this Task."
            AuditButton.ToolTip = "Click here to View the Audit history for this Task."
        End If
    End Sub


    ''' <summary>
    ''' Hands TaskSearch.aspx a JustLoggedIn value of "True" through the session. Remove followed by
    ''' Add is the pattern this page uses to overwrite a Session key.
    ''' </summary>
    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        'Clear these because they will cause a SessionInfoLost error.
        Session.Remove("JustLoggedIn")

        Session.Add("JustLoggedIn", "True")

        Response.Redirect("TaskSearch.aspx")

        Exit Sub

        '********************* Error Handling *******************************
ErrorHandler:

        ' Under trapping, a failure above (including the redirect's ThreadAbortException) lands
        ' here. The handler assembles a description but returns without displaying it or
        ' rethrowing, so the click has no visible effect.
        Dim message, vbcrlf
        vbcrlf = ControlChars.CrLf
        message = "An error has occured in the application. " & vbcrlf
        message = message & "The error is: " & Err.Description & vbcrlf
        message = message & "The error Number is: " & CStr(Err.Number) & vbcrlf
        message = message & "The error Souce is: " & Err.Source & vbcrlf
        message = message & "The error Help Context is: " & CStr(Err.HelpContext) & vbcrlf
        message = message & "The error Help File is: " & Err.HelpFile & vbcrlf

    End Sub

    Public Function SetLoginView()

        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Session("LoginType") = "Contact" Then

        End If

        Exit Function


ErrorHandler:


    End Function

    ''' <summary>
    ''' Asks the business object whether the user may perform PermissionType on EAModule and returns
    ''' its answer. For LDAP logins the AgentID passed on becomes the login type string itself,
    ''' while the session's LoginID still travels in a later argument. A trapped failure leaves the
    ''' result at the Boolean default False, so errors deny access.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim strGrantDeny As String
        Dim blnPermission As Boolean
        Dim ModuleAccess As String


        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If

        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        'Verify this user has View permissions
        Dim objBiz
        ' The business object is created late-bound from its ProgID; its methods are called on a
        ' plain Object, which Option Strict Off permits.
        objBiz = Interaction.CreateObject("EasyAccess.biz")
        blnPermission = objBiz.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        CheckPermissions = blnPermission
        ' Assigning a string drops this variable's reference to the COM object so it can be
        ' released; the same idiom follows every use of objBiz on this page.
        objBiz = ""
        Exit Function


ErrorHandler:

        Dim message, vbcrlf
        vbcrlf = ControlChars.CrLf
        message = "An error has occured in the application. " & vbcrlf
        message = message & "The error is: " & Err.Description & vbcrlf
        message = message & "The error Number is: " & CStr(Err.Number) & vbcrlf
        message = message & "The error Souce is: " & Err.Source & vbcrlf
        message = message & "The error Help Context is: " & CStr(Err.HelpContext) & vbcrlf
        message = message & "The error Help File is: " & Err.HelpFile & vbcrlf


    End Function

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' Abandon discards the session once this request ends, so the redirected login page starts
        ' with a new, empty session.
        Session.Abandon()
        Response.Redirect("Login.aspx")


        Exit Sub

        '********************* Error Handling *******************************
ErrorHandler:

        Dim message, vbcrlf
        vbcrlf = ControlChars.CrLf
        message = "An error has occured in the application. " & vbcrlf
        message = message & "The error is: " & Err.Description & vbcrlf
        message = message & "The error Number is: " & CStr(Err.Number) & vbcrlf
        message = message & "The error Souce is: " & Err.Source & vbcrlf
        message = message & "The error Help Context is: " & CStr(Err.HelpContext) & vbcrlf
        message = message & "The error Help File is: " & Err.HelpFile & vbcrlf


    End Sub

    ''' <summary>
    ''' Decides from stored status rows whether the session's login is still live, trying the agent
    ''' table first and the LDAP login table second. For an agent row, a NULL or "Logged Out" status
    ''' gives False. For an LDAP row only "Logged Out" gives False, so a NULL status counts as
    ''' logged in. No row in either table gives False.
    ''' </summary>
    Function StillLoggedIn() As Boolean
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim objBizRecordset As Adodb.Recordset
        Dim strLoginID As String

        'Create a recordset using the ADO Data Code Component
        Dim objBiz, objBizRecordset2
        Dim ContactsReturnValue As Integer

        ' Doubling apostrophes keeps the login ID inside one SQL string literal: a login "ab'c"
        ' becomes the criteria AgentID ='ab''c'.
        strLoginID = Replace(Session("LoginID"), "'", "''")

        objBiz = Interaction.CreateObject("EasyAccess.biz")
        ' Arguments in order: table, column list, WHERE text, maximum rows (1), ORDER BY, then the
        ' caller's login type, login ID and session ID for the business object's own use.
        objBizRecordset = objBiz.EAGet("Agents", "Status", "AgentID ='" & strLoginID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' EOF straight after the query means no agent row matched, so the same login is looked up
        ' as an LDAP login. The first recordset is closed and a new business object created before
        ' the variable is reused.
        If objBizRecordset.EOF Then
            StillLoggedIn = False
            objBizRecordset.Close()
            objBiz = ""
            objBiz = Interaction.CreateObject("EasyAccess.biz")
            objBizRecordset = objBiz.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & strLoginID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If objBizRecordset.EOF Then
                StillLoggedIn = False
            Else
                ' AndAlso keeps the string comparison from running on a DBNull value, which is why
                ' a NULL LDAP status falls through to True.
                If Not IsDBNull(objBizRecordset.Fields("Status").Value) AndAlso objBizRecordset.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        Else
            ' With EOF false the recordset already sits on its single row; MoveFirst only makes
            ' that position explicit before Status is read.
            objBizRecordset.MoveFirst()
            If IsDBNull(objBizRecordset.Fields("Status").Value) Then
                StillLoggedIn = False
            ElseIf objBizRecordset.Fields("Status").Value = "Logged Out" Then
                StillLoggedIn = False
            Else
                StillLoggedIn = True
            End If
        End If

        ' Closes whichever recordset the variable holds at this point: the agent one, or the LDAP
        ' one after the fallback.
        objBizRecordset.Close()
        objBiz = ""

        Exit Function

        '********************* Error Handling *******************************
ErrorHandler:

        ' A trapped failure leaves the function's result at its default False, which Page_Load
        ' treats as logged out and answers with a redirect to the login page.
        Dim message, vbcrlf
        vbcrlf = ControlChars.CrLf
        message = "An error has occured in the application. " & vbcrlf
        message = message & "The error is: " & Err.Description & vbcrlf
        message = message & "The error Number is: " & CStr(Err.Number) & vbcrlf
        message = message & "The error Souce is: " & Err.Source & vbcrlf
        message = message & "The error Help Context is: " & CStr(Err.HelpContext) & vbcrlf
        message = message & "The error Help File is: " & Err.HelpFile & vbcrlf

    End Function
    ''' <summary>
    ''' Plain navigation to the profile editor; under trapping, the redirect's ThreadAbortException
    ''' lands in ErrorHandler, which returns without showing anything.
    ''' </summary>
    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        Response.Redirect("ChangeProfile.aspx")

        Exit Sub

        '********************* Error Handling *******************************
ErrorHandler:
        Dim message, vbcrlf
        vbcrlf = ControlChars.CrLf
        message = "An error has occured in the application. " & vbcrlf
        message = message & "The error is: " & Err.Description & vbcrlf
        message = message & "The error Number is: " & CStr(Err.Number) & vbcrlf
        message = message & "The error Souce is: " & Err.Source & vbcrlf
        message = message & "The error Help Context is: " & CStr(Err.HelpContext) & vbcrlf
        message = message & "The error Help File is: " & Err.HelpFile & vbcrlf

    End Sub

    ''' <summary>
    ''' Plain navigation to the password page, with the same quiet handler as the other redirect
    ''' buttons.
    ''' </summary>
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        Response.Redirect("ChangePassword.aspx")

        Exit Sub

        '********************* Error Handling *******************************
ErrorHandler:
        Dim message, vbcrlf
        vbcrlf = ControlChars.CrLf
        message = "An error has occured in the application. " & vbcrlf
        message = message & "The error is: " & Err.Description & vbcrlf
        message = message & "The error Number is: " & CStr(Err.Number) & vbcrlf
        message = message & "The error Souce is: " & Err.Source & vbcrlf
        message = message & "The error Help Context is: " & CStr(Err.HelpContext) & vbcrlf
        message = message & "The error Help File is: " & Err.HelpFile & vbcrlf

    End Sub

    ''' <summary>
    ''' The console target is read from the session, the same value Page_Load uses to send contact
    ''' users away.
    ''' </summary>
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        Response.Redirect(Session("ConsolePage"))

        Exit Sub

        '********************* Error Handling *******************************
ErrorHandler:
        Dim message, vbcrlf
        vbcrlf = ControlChars.CrLf
        message = "An error has occured in the application. " & vbcrlf
        message = message & "The error is: " & Err.Description & vbcrlf
        message = message & "The error Number is: " & CStr(Err.Number) & vbcrlf
        message = message & "The error Souce is: " & Err.Source & vbcrlf
        message = message & "The error Help Context is: " & CStr(Err.HelpContext) & vbcrlf
        message = message & "The error Help File is: " & Err.HelpFile & vbcrlf

    End Sub

    ''' <summary>
    ''' Opens the worklog page; the task it works on is left for that page to take from the session.
    ''' </summary>
    Private Sub Worklogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Worklogs.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler
        Response.Redirect("TaskWorklog.aspx")

        Exit Sub

        '********************* Error Handling *******************************
ErrorHandler:

        Dim message, vbcrlf
        vbcrlf = ControlChars.CrLf
        message = "An error has occured in the application. " & vbcrlf
        message = message & "The error is: " & Err.Description & vbcrlf
        message = message & "The error Number is: " & CStr(Err.Number) & vbcrlf
        message = message & "The error Souce is: " & Err.Source & vbcrlf
        message = message & "The error Help Context is: " & CStr(Err.HelpContext) & vbcrlf
        message = message & "The error Help File is: " & Err.HelpFile & vbcrlf


    End Sub

    ''' <summary>
    ''' Opens the attachments page for the current task, by the same redirect pattern.
    ''' </summary>
    Private Sub AttachmentsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AttachmentsButton.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        Response.Redirect("TaskAttachments.aspx")

        Exit Sub

        '********************* Error Handling *******************************
ErrorHandler:

        Dim message, vbcrlf
        vbcrlf = ControlChars.CrLf
        message = "An error has occured in the application. " & vbcrlf
        message = message & "The error is: " & Err.Description & vbcrlf
        message = message & "The error Number is: " & CStr(Err.Number) & vbcrlf
        message = message & "The error Souce is: " & Err.Source & vbcrlf
        message = message & "The error Help Context is: " & CStr(Err.HelpContext) & vbcrlf
        message = message & "The error Help File is: " & Err.HelpFile & vbcrlf


    End Sub

    ''' <summary>
    ''' Opens the associations page for the current task, by the same redirect pattern.
    ''' </summary>
    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        Response.Redirect("TaskAssociations.aspx")

        Exit Sub

        '********************* Error Handling *******************************
ErrorHandler:

        Dim message, vbcrlf
        vbcrlf = ControlChars.CrLf
        message = "An error has occured in the application. " & vbcrlf
        message = message & "The error is: " & Err.Description & vbcrlf
        message = message & "The error Number is: " & CStr(Err.Number) & vbcrlf
        message = message & "The error Souce is: " & Err.Source & vbcrlf
        message = message & "The error Help Context is: " & CStr(Err.HelpContext) & vbcrlf
        message = message & "The error Help File is: " & Err.HelpFile & vbcrlf

    End Sub

    ''' <summary>
    ''' Page_Load has already bound the grid with the old page index, so the new index is stored and
    ''' the grid bound a second time.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        BindData()
    End Sub
    ''' <summary>
    ''' Receives the grid's button commands and has no Handles clause. The command names match the
    ''' two ButtonColumns created in BindData, and each row's key is read from DataKeys at the
    ''' clicked item's index.
    ''' </summary>
    Public Sub DataGrid1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        Dim intTaskID As String
        Dim strChangeID, strRecordLockTaskID, strTaskChangeID, strShowInDatagrid As String
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler


        ' Opening a change clears the change-editor session state first, so values left by a
        ' previously opened change are gone. The ID is then left under
        ' RecordLockChangeIDTryAndGetLock for Change.aspx.
        If e.CommandName = "ChangeID_Click" Then
            strChangeID = DataGrid1.DataKeys(e.Item.ItemIndex)
            ClearChangeDirtyData()
            Session.Remove("RecordLockChangeIDTryAndGetLock")
            Session.Add("RecordLockChangeIDTryAndGetLock", strChangeID)
            Response.Redirect("Change.aspx")
        End If

        ' Selecting a row saves the current page index, highlights the row in white on gray and
        ' remembers its change ID as HighlightedChangeID.
        If e.CommandName = "Action_Click" Then
            strTaskChangeID = DataGrid1.DataKeys(e.Item.ItemIndex)
            Session.Remove("ChangeTaskDatagrid1PageIndex")
            Session.Add("ChangeTaskDatagrid1PageIndex", DataGrid1.CurrentPageIndex)
            DataGrid1.SelectedIndex = e.Item.ItemIndex
            DataGrid1.SelectedItem.BackColor = Color.Gray
            DataGrid1.SelectedItem.ForeColor = Color.White
            Session.Remove("HighlightedChangeID")
            ' Cell indexes follow BindData's build order: ID, Status, ContactID, Priority,
            ' AssignedTo, Summary, Action, C5, C6. Index 8 is the hidden C6 copy of ChangeID and
            ' index 7 the hidden C5, so any change to that order must update both indexes here.
            Session.Add("HighlightedChangeID", e.Item.Cells(8).Text)
            ' BindData's query fills C5 with the literal 'Remove', so clicking any row's Action
            ' button enables RemoveTask, the first step of the Yes/No confirmation.
            If e.Item.Cells(7).Text = "Remove" Then
                RemoveTask.Enabled = True
            End If
        End If
        Exit Sub

        '********************* Error Handling *******************************
ErrorHandler:
        Dim message, vbcrlf
        vbcrlf = ControlChars.CrLf
        message = "An error has occured in the application. " & vbcrlf
        message = message & "The error is: " & Err.Description & vbcrlf
        message = message & "The error Number is: " & CStr(Err.Number) & vbcrlf
        message = message & "The error Souce is: " & Err.Source & vbcrlf
        message = message & "The error Help Context is: " & CStr(Err.HelpContext) & vbcrlf
        message = message & "The error Help File is: " & Err.HelpFile & vbcrlf

    End Sub
    ''' <summary>
    ''' Builds the grid of changes linked to the locked task. With no locked task it does nothing
    ''' and leaves the grid as it was. Otherwise it writes a search clause to the session, fetches
    ''' up to MaxRows matching Change rows with the highest ID first, copies them into a DataSet,
    ''' rebuilds every grid column and sets the paging and count labels.
    ''' </summary>
    Public Sub BindData()
        Dim intChangeID As String
        Dim strDate, strFirstName, strLastName, strCompanyName, strAddress, strCity, strState, strZip, strPhone As String
        Dim strEMail, strDepartment, strSiteName, strOrganization, strGroupName, strRiskRating, strUserID, strStartDate As String
        Dim intImpactedAreaID As Single
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim strContactID, strStatus, strAssignedToGroup, strResolutionProduct, strResolutionServicePack As String
        Dim objBizRecordset As Adodb.Recordset
        Dim strDateEntered, strSummary, strEnteredBy, strLastUpdatedBy, strLastUpdatedDate As String
        Dim TaskEdit As LinkButton
        Dim TaskID As BoundColumn
        Dim Status As BoundColumn
        Dim Submitter As BoundColumn
        Dim Company As BoundColumn
        Dim BusinessUnit As BoundColumn
        Dim Site As BoundColumn
        Dim Organization As BoundColumn
        Dim Department As BoundColumn
        Dim Address As BoundColumn
        Dim City As BoundColumn
        Dim State As BoundColumn
        Dim Zip As BoundColumn
        Dim Phone As BoundColumn
        Dim EmailAddress As BoundColumn
        Dim ContactID As BoundColumn
        Dim ContactName As BoundColumn
        Dim Product As BoundColumn
        Dim Summary As BoundColumn
        Dim Priority As BoundColumn
        Dim Risk As BoundColumn
        Dim Impact As BoundColumn
        Dim Type As BoundColumn
        Dim Category As BoundColumn
        Dim Urgency As BoundColumn
        Dim AssignedToGroup As BoundColumn
        Dim AssignedTo As BoundColumn
        Dim DBID As BoundColumn
        Dim Button3 As ButtonColumn
        Dim EditButtonValue As BoundColumn
        Dim DBIDvalue As BoundColumn
        Dim strEAModuleID, strTaskChangeID As String


        Dim objDataSetTaskChange As OleDbDataAdapter = New OleDbDataAdapter()
        Dim objDataSetTaskChange2 As OleDbDataAdapter = New OleDbDataAdapter()
        Dim dsTaskChange As DataSet = New DataSet()
        Dim dsTaskChange2 As DataSet = New DataSet()
        Dim objBiz, objBizRecordset2, objBizRecordset2CC, objBizRecordset2BCC As Object
        Dim rstChanges As New ADODB.Recordset

        If IsNothing(Session("RecordLockTaskID")) Then
            Exit Sub
        End If
        Session.Remove("TaskSearchCriteria")
        ' The clause selects changes whose ChangeID equals the EAModuleID stored on the task's
        ' row. For task 42 it reads "ChangeID in (select EAModuleID as ChangeID from Task where
        ' TaskID=42)". The task ID goes in unquoted, so it has to be numeric text for the clause
        ' to parse, and any TaskSearchCriteria already in the session is overwritten.
        Session.Add("TaskSearchCriteria", "ChangeID in (select EAModuleID as ChangeID from Task where TaskID=" & Session("RecordLockTaskID") & ")")
        objDataSetTaskChange = New OleDbDataAdapter()
        dsTaskChange = New DataSet()
        rstChanges = New ADODB.Recordset



        Dim strSearchCriteria As String
        Dim intMaxRows As Integer
        Dim strSortOrder As String = ""

        strSearchCriteria = Session("TaskSearchCriteria")
        ' The session value is converted to Integer on assignment; an unset MaxRows becomes 0.
        intMaxRows = Session("MaxRows")


        'Create a recordset using the ADO Data Code Component
        objBiz = Interaction.CreateObject("EasyAccess.biz")
        ' Besides the visible fields, the query adds three computed columns. C4 and C5 both hold
        ' the literal 'Remove': C4 is the Action button's caption and C5 its hidden copy. C6
        ' repeats ChangeID for the hidden column that DataGrid1_Click reads back.
        objBizRecordset = objBiz.EAGet("Change", "ChangeID, Status, ContactID, Priority, AssignedTo, Summary, 'Remove' as C4, 'Remove' as C5, ChangeID as C6", strSearchCriteria, intMaxRows, "ChangeID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Dim intRecCount As Object
        ' The count is read from the ADO recordset before its rows are copied and later serves as
        ' the "Of N" total in the count label.
        intRecCount = objBizRecordset.RecordCount

        objDataSetTaskChange = New OleDbDataAdapter()
        dsTaskChange = New DataSet()
        ' This OleDbDataAdapter.Fill overload copies the rows of an ADO Recordset into a DataTable
        ' named "Results". That is the first and only table in the new DataSet, so the grid binds
        ' to it through Tables(0).
        objDataSetTaskChange.Fill(dsTaskChange, objBizRecordset, "Results")

        ' Columns are generated in code, so they are cleared and recreated on every call. Their
        ' build order fixes the cell indexes used by DataGrid1_Click.
        DataGrid1.Columns.Clear()
        Button3 = New ButtonColumn()
        ' This header key joins the language name and "ID" with no space, for example "EnglishID",
        ' unlike the other header keys.
        Button3.HeaderText = Application.Item(Session.Item("Language") & "ID")
        Button3.DataTextField = "ChangeID"
        Button3.CommandName = "ChangeID_Click"
        Button3.ItemStyle.ForeColor = Color.Blue
        Button3.ItemStyle.Width = Unit.Pixel(8)
        DataGrid1.Columns.Add(Button3)

        Status = New BoundColumn()
        Status.HeaderText = Application.Item(Session.Item("Language") & " Status")
        Status.DataField = "Status"
        Status.ItemStyle.Width = Unit.Pixel(60)
        DataGrid1.Columns.Add(Status)


        ContactID = New BoundColumn()
        ContactID.HeaderText = Application.Item(Session.Item("Language") & " ContactID")
        ContactID.DataField = "ContactID"
        ContactID.ItemStyle.Width = Unit.Pixel(50)

        DataGrid1.Columns.Add(ContactID)


        Priority = New BoundColumn()
        Priority.HeaderText = Application.Item(Session.Item("Language") & " Priority")
        Priority.DataField = "Priority"
        Priority.ItemStyle.Width = Unit.Pixel(20)

        DataGrid1.Columns.Add(Priority)

        AssignedTo = New BoundColumn()
        AssignedTo.HeaderText = Application.Item(Session.Item("Language") & " Assigned To")
        AssignedTo.DataField = "AssignedTo"
        AssignedTo.ItemStyle.Width = Unit.Pixel(50)

        DataGrid1.Columns.Add(AssignedTo)


        Summary = New BoundColumn()
        Summary.HeaderText = Application.Item(Session.Item("Language") & " Summary")
        Summary.DataField = "Summary"
        Summary.ItemStyle.Width = Unit.Pixel(300)

        DataGrid1.Columns.Add(Summary)


        ' The second ButtonColumn shows C4's text and raises "Action_Click", which selects the
        ' row.
        Button3 = New ButtonColumn()
        Button3.HeaderText = Application.Item(Session.Item("Language") & " Action")
        Button3.DataTextField = "C4"
        Button3.CommandName = "Action_Click"
        Button3.ItemStyle.Width = Unit.Pixel(50)

        DataGrid1.Columns.Add(Button3)


        ' Hidden columns are not rendered to the browser, but their cells still carry the bound
        ' text on the server, which is how DataGrid1_Click reads C5 and C6.
        EditButtonValue = New BoundColumn()
        EditButtonValue.HeaderText = Application.Item(Session.Item("Language") & " ActionValue")
        EditButtonValue.DataField = "C5"
        EditButtonValue.Visible = False
        DataGrid1.Columns.Add(EditButtonValue)
        DBIDvalue = New BoundColumn()
        DBIDvalue.HeaderText = Application.Item(Session.Item("Language") & " ActionValue")
        DBIDvalue.DataField = "C6"
        DBIDvalue.Visible = False
        DataGrid1.Columns.Add(DBIDvalue)

        DataGrid1.DataSource = dsTaskChange.Tables(0)
        DataGrid1.DataBind()

        ' An empty result hides the grid and the page label. When gbl_SearchCriteriaString starts
        ' with "1=2" the count label is left blank; in every other case it shows the translated
        ' "none found" text.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application.Item(Session.Item("Language") & " No Change Requests found that meet this criteria")
                NumFoundLabel.ForeColor = Color.White
            End If
        Else
            ' The page label is one-based: CurrentPageIndex 0 reads "Viewing Page 1 Of" followed
            ' by the grid's page count.
            PageLabel1.Text = Application.Item(Session.Item("Language") & " Viewing Page") & " " & (DataGrid1.CurrentPageIndex + 1) & " " & Application.Item(Session.Item("Language") & " Of") & " " & (DataGrid1.PageCount)
            PageLabel1.Visible = True
            PageLabel1.ForeColor = Color.White
            DataGrid1.Visible = True
            Dim intFrom, intTo As Integer
            Dim strMessage As String
            ' The range assumes 20 rows per page. For page index 2 with 7 rows shown, intFrom = 3
            ' × 20 − 19 = 41 and intTo = 41 + 7 − 1 = 47, giving "Displaying 41-47 Of" followed by
            ' the record count.
            intFrom = ((DataGrid1.CurrentPageIndex + 1) * 20) - 19
            intTo = intFrom + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application.Item(Session.Item("Language") & " Displaying") & " " & intFrom & "-" & intTo & " " & Application.Item(Session.Item("Language") & " Of") & " " & intRecCount
            NumFoundLabel.ForeColor = Color.White
        End If

        objDataSetTaskChange.Dispose()

        objBiz = ""
        Exit Sub

        '********************* Error Handling *******************************
ErrorHandler:

        Dim message, vbcrlf
        vbcrlf = ControlChars.CrLf
        message = "An error has occured in the application. " & vbcrlf
        message = message & "The error is: " & Err.Description & vbcrlf
        message = message & "The error Number is: " & CStr(Err.Number) & vbcrlf
        message = message & "The error Souce is: " & Err.Source & vbcrlf
        message = message & "The error Help Context is: " & CStr(Err.HelpContext) & vbcrlf
        message = message & "The error Help File is: " & Err.HelpFile & vbcrlf
        ' Unlike most handlers here, a trapped binding error is shown to the user as a VBScript
        ' MsgBox, with quotes turned into apostrophes and line breaks into spaces so the script
        ' string stays intact.
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", "'"), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"

    End Sub
    ''' <summary>
    ''' Opens the change console; errors under trapping are swallowed like those of the other
    ''' redirect buttons.
    ''' </summary>
    Private Sub ChangeConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeConsole.Click

        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        Response.Redirect("ChangeConsole.aspx")

        Exit Sub

        '********************* Error Handling *******************************
ErrorHandler:

        Dim message, vbcrlf
        vbcrlf = ControlChars.CrLf
        message = "An error has occured in the application. " & vbcrlf
        message = message & "The error is: " & Err.Description & vbcrlf
        message = message & "The error Number is: " & CStr(Err.Number) & vbcrlf
        message = message & "The error Souce is: " & Err.Source & vbcrlf
        message = message & "The error Help Context is: " & CStr(Err.HelpContext) & vbcrlf
        message = message & "The error Help File is: " & Err.HelpFile & vbcrlf

    End Sub
    ''' <summary>
    ''' Resets the task-change grid's session state: no highlighted change task, and the grid mode
    ''' key set back to "Change Tasks".
    ''' </summary>
    Private Sub ClearDirtyData()
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        Session.Remove("HighlightedChangeTaskID")
        Session.Remove("ShowInDatagrid")
        Session.Add("ShowInDatagrid", "Change Tasks")

        Exit Sub

        '********************* Error Handling *******************************
ErrorHandler:

        Dim message, vbcrlf
        vbcrlf = ControlChars.CrLf
        message = "An error has occured in the application. " & vbcrlf
        message = message & "The error is: " & Err.Description & vbcrlf
        message = message & "The error Number is: " & CStr(Err.Number) & vbcrlf
        message = message & "The error Souce is: " & Err.Source & vbcrlf
        message = message & "The error Help Context is: " & CStr(Err.HelpContext) & vbcrlf
        message = message & "The error Help File is: " & Err.HelpFile & vbcrlf

    End Sub
    ''' <summary>
    ''' Has no Handles clause. It resets the grid to its first page in an empty, hidden state, then
    ''' rebinds. Because BindData refills and shows the grid whenever a task is locked, the visible
    ''' effect is mostly a jump back to page one with refreshed labels.
    ''' </summary>
    Private Sub Clear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        ClearDirtyData()
        DataGrid1.DataSource() = Nothing
        DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataBind()
        PageLabel1.Text = ""
        PageLabel1.Visible = False
        DataGrid1.Visible = False
        NumFoundLabel.Text = ""
        Session.Remove("ShowInDatagrid")
        Session.Add("ShowInDatagrid", "Change Tasks")
        'Translatables ***********
        RemoveTask.Text = Application.Item(Session.Item("Language") & " Remove Change")
        ' The heading switches to the change-oriented caption only when a change is locked, while
        ' BindData itself still lists changes by the locked task.
        If Not IsNothing(Session("RecordLockChangeID")) Then
            ChangeTasksLabel.Text = Application.Item(Session.Item("Language") & " Tasks for Change") & " " & Session("RecordLockChangeID")
        End If
        BindData()


        Exit Sub

        '********************* Error Handling *******************************
ErrorHandler:
        Dim message, vbcrlf
        vbcrlf = ControlChars.CrLf
        message = "An error has occured in the application. " & vbcrlf
        message = message & "The error is: " & Err.Description & vbcrlf
        message = message & "The error Number is: " & CStr(Err.Number) & vbcrlf
        message = message & "The error Souce is: " & Err.Source & vbcrlf
        message = message & "The error Help Context is: " & CStr(Err.HelpContext) & vbcrlf
        message = message & "The error Help File is: " & Err.HelpFile & vbcrlf

    End Sub
    ''' <summary>
    ''' Opens the audit history page for the current task.
    ''' </summary>
    Private Sub AuditButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AuditButton.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        Response.Redirect("TaskAudit.aspx")

        Exit Sub

        '********************* Error Handling *******************************
ErrorHandler:

        Dim message, vbcrlf
        vbcrlf = ControlChars.CrLf
        message = "An error has occured in the application. " & vbcrlf
        message = message & "The error is: " & Err.Description & vbcrlf
        message = message & "The error Number is: " & CStr(Err.Number) & vbcrlf
        message = message & "The error Souce is: " & Err.Source & vbcrlf
        message = message & "The error Help Context is: " & CStr(Err.HelpContext) & vbcrlf
        message = message & "The error Help File is: " & Err.HelpFile & vbcrlf

    End Sub
    ''' <summary>
    ''' The StartNewChange flag is left in the session before Change.aspx opens, asking that page to
    ''' start a new change.
    ''' </summary>
    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        Session.Remove("StartNewChange")
        Session.Add("StartNewChange", "True")
        Response.Redirect("Change.aspx")


        Exit Sub

        '********************* Error Handling *******************************
ErrorHandler:

        Dim message, vbcrlf
        vbcrlf = ControlChars.CrLf
        message = "An error has occured in the application. " & vbcrlf
        message = message & "The error is: " & Err.Description & vbcrlf
        message = message & "The error Number is: " & CStr(Err.Number) & vbcrlf
        message = message & "The error Souce is: " & Err.Source & vbcrlf
        message = message & "The error Help Context is: " & CStr(Err.HelpContext) & vbcrlf
        message = message & "The error Help File is: " & Err.HelpFile & vbcrlf


    End Sub
    ''' <summary>
    ''' Likewise leaves StartNewTask set before opening Task.aspx, asking that page to start a new
    ''' task.
    ''' </summary>
    Private Sub NewTask_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewTask.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        Session.Remove("StartNewTask")
        Session.Add("StartNewTask", "True")
        Response.Redirect("Task.aspx")


        Exit Sub

        '********************* Error Handling *******************************
ErrorHandler:

        Dim message, vbcrlf
        vbcrlf = ControlChars.CrLf
        message = "An error has occured in the application. " & vbcrlf
        message = message & "The error is: " & Err.Description & vbcrlf
        message = message & "The error Number is: " & CStr(Err.Number) & vbcrlf
        message = message & "The error Souce is: " & Err.Source & vbcrlf
        message = message & "The error Help Context is: " & CStr(Err.HelpContext) & vbcrlf
        message = message & "The error Help File is: " & Err.HelpFile & vbcrlf
    End Sub
    ''' <summary>
    ''' First step of the two-click removal: the button's caption turns into a question and the
    ''' button disables itself, and Yes and No become clickable. Nothing changes in the database
    ''' until Yes is clicked.
    ''' </summary>
    Private Sub RemoveTask_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveTask.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler
        RemoveTask.Text = Application.Item(Session.Item("Language") & " Remove Change?")
        RemoveTask.Enabled = False
        No.Enabled = True
        Yes.Enabled = True

        Exit Sub

        '********************* Error Handling *******************************
ErrorHandler:
        Dim message, vbcrlf
        vbcrlf = ControlChars.CrLf
        message = "An error has occured in the application. " & vbcrlf
        message = message & "The error is: " & Err.Description & vbcrlf
        message = message & "The error Number is: " & CStr(Err.Number) & vbcrlf
        message = message & "The error Souce is: " & Err.Source & vbcrlf
        message = message & "The error Help Context is: " & CStr(Err.HelpContext) & vbcrlf
        message = message & "The error Help File is: " & Err.HelpFile & vbcrlf

    End Sub

    ''' <summary>
    ''' Cancelling restores the caption but leaves RemoveTask disabled, so the user must select a
    ''' row again through Action_Click to re-enable it.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler
        RemoveTask.Text = Application.Item(Session.Item("Language") & " Remove Change")
        RemoveTask.Enabled = False
        Yes.Enabled = False
        No.Enabled = False

        Exit Sub

        '********************* Error Handling *******************************
ErrorHandler:

        Dim message, vbcrlf
        vbcrlf = ControlChars.CrLf
        message = "An error has occured in the application. " & vbcrlf
        message = message & "The error is: " & Err.Description & vbcrlf
        message = message & "The error Number is: " & CStr(Err.Number) & vbcrlf
        message = message & "The error Souce is: " & Err.Source & vbcrlf
        message = message & "The error Help Context is: " & CStr(Err.HelpContext) & vbcrlf
        message = message & "The error Help File is: " & Err.HelpFile & vbcrlf

    End Sub

    ''' <summary>
    ''' Detaches the locked task from its change by updating the Task row, so that EAModuleID
    ''' becomes NULL and EAModule empty. BindData's query follows that link, so the next bind finds
    ''' no change. For example, task 42 linked to change 7 ends with an empty grid and the "none
    ''' found" message. The update targets the locked task, not the highlighted row.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim Filename, LoggedInID, Command, LoggedInLanguage As String
        Dim objBizRecordset As ADODB.Recordset
        Dim strSearchCriteria As String
        Dim objBiz, objBizRecordset2, objBizRecordset2CC, objBizRecordset2BCC As Object
        Dim rstChanges As New ADODB.Recordset
        Dim blnChanged As Boolean
        Dim strRecordLockTaskID, strTaskSearchCriteria As String
        Dim objTasks, objTaskschangeaccount, objUpdateReturnValue As Object
        Dim objAuditRecordset, objAuditTaskChangeAccount As Object
        Dim strTaskDetailIDName, strTaskChangeAccountIDName As String
        Dim strSQLRefID, strSQLProductID, strSQLVersionID As String
        Dim strTaskChangeAccount, strTaskDetailID As String
        Dim objOriginalTasksRecordset As ADODB.Recordset
        Dim objOriginalTaskschangeaccountRecordset As ADODB.Recordset
        Dim objOriginalTaskdetailRecordset As ADODB.Recordset
        Dim strNewNote As String
        Dim objDBIDRecordset As Adodb.Recordset
        Dim strOldContactID, strNewContactID, strContactFirstName, strContactLastName, strContactPhone, strContactEmail, strCompany, strBusinessUnit, strSite, strOrganization, strDepartment As String
        Dim objBizRecordset2ID As Adodb.Recordset
        Dim intRegardingID As Integer
        Dim SQL, strSortOrder, strFinalDBIDName, strFinalLastModifiedDateName, strFinalLastModifiedByName As String
        Dim objBizIDRecordset, objBizTimeRecordset As Adodb.Recordset
        Dim strFinalDBID, strFinalLastModifiedBy, strFinalLastModifiedDate As String
        ' EAKeyArray has indexes 0 to 255; only element 0 is filled, with the assignment text the
        ' update applies.
        Dim EAKeyArray(255)


        ' With no locked task there is nothing to update, and the buttons stay in their
        ' confirmation state.
        If IsNothing(Session("RecordLockTaskID")) Then Exit Sub
        strRecordLockTaskID = Session("RecordLockTaskID")

        strSearchCriteria = "TaskID = " & strRecordLockTaskID


        objTasks = New ADODB.Recordset()
        objTaskschangeaccount = New ADODB.Recordset()

        objOriginalTasksRecordset = New ADODB.Recordset()

        Dim objDataSetTask As New OleDbDataAdapter()
        Dim dsTask As New DataSet()

        ' The submitter passed to EAUpdate is the login ID with apostrophes doubled, as in
        ' StillLoggedIn.
        LoggedInID = Replace(Session("LoginID"), "'", "''")

        strNewNote = " changed to AVAILABLE " & " at " & Application.Item(Session.Item("Language") & "ByLine4") & " "

        'Tasks
        EAKeyArray(0) = "EAModuleID = NULL , EAModule = ''"
        'Update Tasks
        objBiz = Interaction.CreateObject("EasyAccess.biz")
        'Function EAUpdate(ByVal DBID As String, ByVal SourceTable As String, ByVal Criteria As String, ByVal Submitter As String,  ByVal EAKeyArray As Object, ByVal AgentDBC As String, ByVal LoginID As String, ByVal SessionID As String) As String
        objUpdateReturnValue = objBiz.EAUpdate(strRecordLockTaskID, "Task", strSearchCriteria, LoggedInID, EAKeyArray, Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' If EAUpdate raises under trapping, the lines below are skipped, Yes/No stay enabled and the error is shown.
        objBiz = ""

        '*** Refresh Lists
        RemoveTask.Text = Application.Item(Session.Item("Language") & " Remove Change")
        ' Returns to the idle state: all three confirmation buttons stay disabled until another
        ' row is selected.
        RemoveTask.Enabled = False
        Yes.Enabled = False
        No.Enabled = False
        BindData()
        Exit Sub

        '********************* Error Handling *******************************
ErrorHandler:
        Dim message, vbcrlf
        vbcrlf = ControlChars.CrLf
        message = "An error has occured in the application. " & vbcrlf
        message = message & "The error is: " & Err.Description & vbcrlf
        message = message & "The error Number is: " & CStr(Err.Number) & vbcrlf
        message = message & "The error Souce is: " & Err.Source & vbcrlf
        message = message & "The error Help Context is: " & CStr(Err.HelpContext) & vbcrlf
        message = message & "The error Help File is: " & Err.HelpFile & vbcrlf
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", "'"), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub
    ''' <summary>
    ''' Has no Handles clause and only rebinds the grid from the locked task.
    ''' </summary>
    Private Sub AvailableTasks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler


        BindData()

        '*** Refresh Lists


        Exit Sub

        '********************* Error Handling *******************************
ErrorHandler:
        Dim message, vbcrlf
        vbcrlf = ControlChars.CrLf
        message = "An error has occured in the application. " & vbcrlf
        message = message & "The error is: " & Err.Description & vbcrlf
        message = message & "The error Number is: " & CStr(Err.Number) & vbcrlf
        message = message & "The error Souce is: " & Err.Source & vbcrlf
        message = message & "The error Help Context is: " & CStr(Err.HelpContext) & vbcrlf
        message = message & "The error Help File is: " & Err.HelpFile & vbcrlf

    End Sub
    ''' <summary>
    ''' Links the task named by Session("HighlightedTaskID") to the change in
    ''' Session("RecordLockChangeID"), setting EAModule to 'Change' and EAModuleID to the quoted
    ''' change ID. Change 7 gives "EAModule='Change', EAModuleID = '7'". This page reads both keys
    ''' but never writes them, and the task ID goes into the criteria unquoted, so it must be
    ''' numeric text.
    ''' </summary>
    Private Sub AddTask_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim Filename, LoggedInID, Command, LoggedInLanguage As String
        Dim objBizRecordset As ADODB.Recordset
        Dim Activity As LinkButton
        Dim strtkbcc As String
        Dim strSearchCriteria As String
        Dim objBiz, objBizRecordset2, objBizRecordset2CC, objBizRecordset2BCC As Object
        Dim rstChanges As New ADODB.Recordset
        Dim blnChanged As Boolean
        Dim strHighlightedTaskID, strTaskSearchCriteria As String
        Dim objTasks, objTaskschangeaccount, objUpdateReturnValue As Object
        Dim objAuditRecordset, objAuditTaskChangeAccount As Object
        Dim strTaskDetailIDName, strTaskChangeAccountIDName As String
        Dim strRecordLockChangeID As String
        Dim strSQLRefID, strSQLProductID, strSQLVersionID As String
        Dim strTaskChangeAccount, strTaskDetailID As String
        Dim objOriginalTasksRecordset As ADODB.Recordset
        Dim objOriginalTaskschangeaccountRecordset As ADODB.Recordset
        Dim objOriginalTaskdetailRecordset As ADODB.Recordset
        Dim strNewNote As String
        Dim objDBIDRecordset As Adodb.Recordset
        Dim strOldContactID, strNewContactID, strContactFirstName, strContactLastName, strContactPhone, strContactEmail, strCompany, strBusinessUnit, strSite, strOrganization, strDepartment As String
        Dim objBizRecordset2ID As Adodb.Recordset
        Dim intRegardingID As Integer
        Dim SQL, strSortOrder, strFinalDBIDName, strFinalLastModifiedDateName, strFinalLastModifiedByName, strObjectLastModifiedDateName, strObjectLastModifiedByName As String
        Dim objBizIDRecordset, objBizTimeRecordset As Adodb.Recordset
        Dim strFinalDBID, strFinalLastModifiedBy, strFinalLastModifiedDate As String
        Dim EAKeyArray(255)
        Dim strDelim As String


        strHighlightedTaskID = Session("HighlightedTaskID")
        strRecordLockChangeID = Session("RecordLockChangeID")

        strSearchCriteria = "TaskID = " & strHighlightedTaskID


        objTasks = New ADODB.Recordset()
        objTaskschangeaccount = New ADODB.Recordset()

        objOriginalTasksRecordset = New ADODB.Recordset()

        Dim objDataSetTask As New OleDbDataAdapter()
        Dim dsTask As New DataSet()

        LoggedInID = Replace(Session("LoginID"), "'", "''")

        'Tasks
        EAKeyArray(0) = "EAModule='Change', EAModuleID = '" & Replace(strRecordLockChangeID, "'", "''") & "'"
        'Update Tasks
        objBiz = Interaction.CreateObject("EasyAccess.biz")
        'Function EAUpdate(ByVal DBID As String, ByVal SourceTable As String, ByVal Criteria As String, ByVal Submitter As String,  ByVal EAKeyArray As Object, ByVal AgentDBC As String, ByVal LoginID As String, ByVal SessionID As String) As String
        objUpdateReturnValue = objBiz.EAUpdate(strHighlightedTaskID, "Task", strSearchCriteria, LoggedInID, EAKeyArray, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objBiz = ""
        ' BindData lists changes by RecordLockTaskID, so the refreshed grid shows the new link
        ' only when the updated task is also the locked one.
        BindData()
        '*** Refresh Lists

        Exit Sub

        '********************* Error Handling *******************************
ErrorHandler:
        ' A trapped failure in the update is swallowed here without any message, unlike the same
        ' failure in Yes_Click.
        Dim message, vbcrlf
        vbcrlf = ControlChars.CrLf
        message = "An error has occured in the application. " & vbcrlf
        message = message & "The error is: " & Err.Description & vbcrlf
        message = message & "The error Number is: " & CStr(Err.Number) & vbcrlf
        message = message & "The error Souce is: " & Err.Source & vbcrlf
        message = message & "The error Help Context is: " & CStr(Err.HelpContext) & vbcrlf
        message = message & "The error Help File is: " & Err.HelpFile & vbcrlf

    End Sub
    ''' <summary>
    ''' Opens the task page without the StartNewTask flag that NewTask_Click sets.
    ''' </summary>
    Private Sub TasksButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TasksButton.Click

        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        Response.Redirect("Task.aspx")

        Exit Sub

        '********************* Error Handling *******************************
ErrorHandler:

        Dim message, vbcrlf
        vbcrlf = ControlChars.CrLf
        message = "An error has occured in the application. " & vbcrlf
        message = message & "The error is: " & Err.Description & vbcrlf
        message = message & "The error Number is: " & CStr(Err.Number) & vbcrlf
        message = message & "The error Souce is: " & Err.Source & vbcrlf
        message = message & "The error Help Context is: " & CStr(Err.HelpContext) & vbcrlf
        message = message & "The error Help File is: " & Err.HelpFile & vbcrlf

    End Sub

    ''' <summary>
    ''' The OpenChangeRedirect flag is set before the change search page opens, for that page to act
    ''' on.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler
        Session.Remove("OpenChangeRedirect")
        Session.Add("OpenChangeRedirect", "True")
        Response.Redirect("ChangeSearch.aspx")

        Exit Sub

        '********************* Error Handling *******************************
ErrorHandler:

        Dim message, vbcrlf
        vbcrlf = ControlChars.CrLf
        message = "An error has occured in the application. " & vbcrlf
        message = message & "The error is: " & Err.Description & vbcrlf
        message = message & "The error Number is: " & CStr(Err.Number) & vbcrlf
        message = message & "The error Souce is: " & Err.Source & vbcrlf
        message = message & "The error Help Context is: " & CStr(Err.HelpContext) & vbcrlf
        message = message & "The error Help File is: " & Err.HelpFile & vbcrlf

    End Sub
    ''' <summary>
    ''' Sets OpenTaskRedirect and removes any stored TaskSearchDatagridPage before opening the task
    ''' search page, so no saved grid page travels with it.
    ''' </summary>
    Private Sub MyTaskRequests_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyTaskRequests.Click

        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        'Clear these because they will cause a SessionInfoLost error.
        Session.Remove("OpenTaskRedirect")
        Session.Add("OpenTaskRedirect", "True")
        Session.Remove("TaskSearchDatagridPage")
        Response.Redirect("TaskSearch.aspx")


        Exit Sub

        '********************* Error Handling *******************************
ErrorHandler:

        Dim message, vbcrlf
        vbcrlf = ControlChars.CrLf
        message = "An error has occured in the application. " & vbcrlf
        message = message & "The error is: " & Err.Description & vbcrlf
        message = message & "The error Number is: " & CStr(Err.Number) & vbcrlf
        message = message & "The error Souce is: " & Err.Source & vbcrlf
        message = message & "The error Help Context is: " & CStr(Err.HelpContext) & vbcrlf
        message = message & "The error Help File is: " & Err.HelpFile & vbcrlf

    End Sub

    ''' <summary>
    ''' Removes the session values held for an open change (its fields, impacted areas, approvals,
    ''' worklogs, finance, associations and search criteria), so opening another change starts
    ''' without leftovers. Session.Remove on a key that is absent does nothing, so keys that were
    ''' never set cause no error.
    ''' </summary>
    Public Sub ClearChangeDirtyData()
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        'Remove all dirty Session variables****************************************************************
        Session.Remove("ChangeStatus")
        Session.Remove("ChangeStatusReason")
        Session.Remove("ChangeApprovalPhase")
        Session.Remove("ChangeApprovalStatus")
        Session.Remove("ChangeChangeID")
        Session.Remove("ChangeContactID")
        Session.Remove("ChangeFirstName")
        Session.Remove("ChangeLastName")
        Session.Remove("ChangePhone")
        Session.Remove("ChangeEMail")
        Session.Remove("ChangeCompanyDropDownList")
        Session.Remove("ChangeBusinessUnit")
        Session.Remove("ChangeSite")
        Session.Remove("ChangeOrganization")
        Session.Remove("ChangeDepartment")
        Session.Remove("ChangeAssestDropDownList")
        Session.Remove("ChangeAddress")
        Session.Remove("ChangeCity")
        Session.Remove("ChangeState")
        Session.Remove("ChangeZip")
        Session.Remove("ChangeSummary")
        Session.Remove("ChangeProduct")
        Session.Remove("ChangeVersion")
        Session.Remove("ChangePlatform")
        Session.Remove("ChangeDatabase")
        Session.Remove("ChangeSequence")
        Session.Remove("ChangePriority")
        Session.Remove("ChangeRisk")
        Session.Remove("ChangeImpact")
        Session.Remove("ChangeType")
        Session.Remove("ChangeSLA")
        Session.Remove("ChangeUrgency")
        Session.Remove("ChangeAssignedToGroup")
        Session.Remove("ChangeAssignedTo")
        Session.Remove("ChangeChangeManager")
        Session.Remove("ChangeImplementor")
        Session.Remove("ChangeImplementorGroup")
        Session.Remove("ChangePlannedStartDate")
        Session.Remove("ChangePlannedEndDate")
        Session.Remove("ChangeActualStartDate")
        Session.Remove("ChangeActualEndDate")
        Session.Remove("ChangeCompletionDate")
        Session.Remove("ChangeDuration")
        Session.Remove("ChangePlannedDuration")
        Session.Remove("ChangeActualDuration")
        Session.Remove("ChangeSubmitter")
        Session.Remove("ChangeCreateDate")
        Session.Remove("ChangeLastModifiedBy")
        Session.Remove("ChangeLastModifiedDate")
        Session.Remove("ChangeCompletionDate")
        Session.Remove("ChangeDuration")
        'Impacted Areas
        Session.Remove("ChangeImpactedAreaStatus")
        Session.Remove("ChangeImpactedAreaDescription")
        Session.Remove("ChangeImpactedAreaCompany")
        Session.Remove("ChangeImpactedAreaBusinessUnit")
        Session.Remove("ChangeImpactedAreaSite")
        Session.Remove("ChangeImpactedAreaOrganziation")
        Session.Remove("ChangeImpactedAreaDepartment")
        Session.Remove("ChangeImpactedAreaDBID")
        Session.Remove("ChangeImpactedAreaSubmitter")
        Session.Remove("ChangeImpactedAreaCreateDate")
        Session.Remove("ChangeImpactedAreaLastModifiedBy")
        Session.Remove("ChangeImpactedAreaLastModifiedDate")
        Session.Remove("ChangeImpactedAreasPageIndex")
        Session.Remove("HighlightedChangeImpactedAreasDatagridID")
        Session.Remove("RecordLockImpactedAreaID")
        '-------------------------------------------------
        'Tasks
        'TaskChange
        Session.Remove("HighlightedChangeTaskID")
        ' As in ClearDirtyData, the grid mode key is set back to "Change Tasks" rather than only
        ' removed.
        Session.Remove("ShowInDatagrid")
        Session.Add("ShowInDatagrid", "Change Tasks")

        'Approvals
        Session.Remove("ChangeApprovalsApprovalPhase")
        Session.Remove("ChangeApprovalsApprovalStatus")
        Session.Remove("ChangeApprovalsSequence")
        Session.Remove("ChangeApprovalsActualApprover")
        Session.Remove("ChangeApprovalsApprovalDeadline")
        Session.Remove("ChangeApprovalsDecisionDate")
        Session.Remove("ChangeApprovalsSLA")
        Session.Remove("ChangeApprovalsDBID")
        Session.Remove("ChangeApprovalsSubmitter")
        Session.Remove("ChangeApprovalsCreateDate")
        Session.Remove("ChangeApprovalsLastModifiedDate")
        Session.Remove("ChangeApprovalsLastModifiedBy")
        Session.Remove("ChangeApprovalsComments")
        Session.Remove("ChangeApprovalsRejectionReason")
        Session.Remove("ChangeApprovalsApprovalGroup")
        Session.Remove("ChangeApprovalsApproverName")
        Session.Remove("ChangeApprovals.IndividualAprroverRadioButton")
        Session.Remove("ChangeApprovalsGroupApprovalRadioButton")
        Session.Remove("RecordLockApprovalID")


        'Worklogs
        Session.Remove("ChangeWorklogEntry")
        Session.Remove("ChangeWorklogDuration")
        Session.Remove("ChangeWorklogDate")
        Session.Remove("ChangeWorklogSubmitter")
        Session.Remove("ChangeWorklogCreateDate")
        Session.Remove("ChangeWorklogLastModifiedDate")
        Session.Remove("ChangeWorklogLastModifiedBy")
        Session.Remove("ChangeWorklogWorkLogID")

        'Finance
        Session.Remove("ChangeID")
        ' This group also removes the bare "ChangeID" key, not only the Change-prefixed ones.
        Session.Remove("HighlightedChangeFinanceID")
        Session.Remove("ChangeFinance_PONumber")

        Session.Remove("ChangeFinancePurchaseDate")
        Session.Remove("ChangeFinance_PRNumber")
        Session.Remove("ChangeFinance_InvoiceNumber")
        Session.Remove("ChangeFinance_CostCategory_Text")
        Session.Remove("ChangeFinance_CostCategory_Value")
        Session.Remove("ChangeFinance_Description")
        Session.Remove("ChangeFinance_CostCenterCode_Text")
        Session.Remove("ChangeFinance_CostCenterCode_Value")
        Session.Remove("ChangeFinance_BudgetCode_Text")
        Session.Remove("ChangeFinance_BudgetCode_Value")
        Session.Remove("ChangeFinance_AccountingCode_Text")
        Session.Remove("ChangeFinance_AccountingCode_Value")
        Session.Remove("ChangeFinance_CostType_Text")
        Session.Remove("ChangeFinance_CostType_Value")
        Session.Remove("ChangeFinance_UnitPrice")
        Session.Remove("ChangeFinance_SalesTax")
        Session.Remove("ChangeFinance_CostAmount")
        Session.Remove("ChangeFinance_Currency")
        Session.Remove("ChangeFinance_CostDate")
        Session.Remove("ChangeFinance_CostCenterName_Text")
        Session.Remove("ChangeFinance_CostCenterName_Value")
        Session.Remove("ChangeFinance_CostTerm")

        Session.Remove("ChangeFinance_LastModifiedDate")
        Session.Remove("ChangeFinance_LastModifiedBy")
        Session.Remove("ChangeFinance_Submitter")
        Session.Remove("ChangeFinance_SubmitDate")

        Session.Remove("ChangeFinance_DBID")

        'Assocaitions
        Session.Remove("ChangeAssociatedEAModule")
        Session.Remove("ChangeAssociatedEAModuleID")
        Session.Remove("ChangeAssociatedItem")
        Session.Remove("ChangeAssociatedType")
        Session.Remove("ChangeAssociatedStatus")
        Session.Remove("ChangeAssociatedDescription")
        Session.Remove("ChangeEAModule")


        'Search Criteria
        Session.Remove("ChangeSearchCriteria")
        ' The change search state is dropped as well, so a later change search starts without the
        ' previous criteria.
        Session.Remove("ChangePreSavedCriteria")
        Session.Remove("ChangePrimaryDescription")
        Session.Remove("ChangeGlobalCriteria")
        Exit Sub

        '********************* Error Handling *******************************
ErrorHandler:

        Dim message, vbcrlf
        vbcrlf = ControlChars.CrLf
        message = "An error has occured in the application. " & vbcrlf
        message = message & "The error is: " & Err.Description & vbcrlf
        message = message & "The error Number is: " & CStr(Err.Number) & vbcrlf
        message = message & "The error Souce is: " & Err.Source & vbcrlf
        message = message & "The error Help Context is: " & CStr(Err.HelpContext) & vbcrlf
        message = message & "The error Help File is: " & Err.HelpFile & vbcrlf
    End Sub

    ''' <summary>
    ''' This handler alone has no trapping switch, so any error here goes straight to ASP.NET.
    ''' </summary>
    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub
End Class
