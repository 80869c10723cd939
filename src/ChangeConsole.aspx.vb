Imports Microsoft.Win32
Imports System.Diagnostics
Imports System.Web.UI
Imports System.Web.UI.WebControls
''' <summary>
''' Web form for the change console: it shows a scrolling banner of whiteboard messages and a grid
''' of change approvals that wait on the logged-in user, lets that user approve or reject them, and
''' sends the navigation buttons to the related pages. Sort column, sort order, page index and
''' search mode live in Session, so they carry across postbacks and later visits.
''' </summary>
Public Class ChangeConsole
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Holds the ASP.NET session cookie value that Page_Load reads. ASP.NET raises postback events
    ''' after Load, so DataGrid1_Click can compare it with Application("ChangeSubmitterSessionID")
    ''' within the same request.
    ''' </summary>
    Dim CurrentSession As String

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
    ''' Runs on every request. It checks the login type, applies culture and translation, writes the
    ''' banner, checks that the session is still valid, records the referrer, and rebinds the grid
    ''' when the console is in Approvals mode.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        If Session("Tracing") = "False" Then
            ' The error handler is armed only when tracing is off. With tracing on, errors
            ' propagate so they can be seen. With it off, control jumps to the ErrorHandler label
            ' at the end of the sub.
            On Error GoTo ErrorHandler
        End If

        ' Contact and LDAP-Contact logins never see this console. Response.Redirect ends the
        ' response by raising ThreadAbortException, which the handler below ignores.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If
        'Put user code to initialize the page here
        If Not IsNothing(Session("LCID")) Then
            ' An LCID of 0 leaves the session culture unchanged. Any other value sets the session
            ' locale used for date and number formatting.
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If
        ErrorMessage.Text = ""
        'Translate the page.
        If Session("Language") <> "English" And Not Page.IsPostBack Then
            Translate()
        End If
        ' Request() searches QueryString, Form, Cookies and then ServerVariables, so this normally
        ' returns the session cookie value.
        CurrentSession = Request("ASP.NET_SessionID")

        'All Catalog Items Option- Marquee
        Dim script As String
        Dim marqueeString As String
        Dim objService As Object
        Dim yRS As ADODB.Recordset
        Dim objEntries As Object
        ' Formats the last login as year-month-day hour:minute without zero padding. For example,
        ' 9 minutes past 7 becomes "7:9". The same unpadded style is used for the date strings
        ' built in DataGrid1_Click.
        Dim sLastLoginTime As String = CStr(Year(CDate(Session("LastLoginTime")))) & "-" & CStr(Month(CDate(Session("LastLoginTime")))) & "-" & CStr(Day(CDate(Session("LastLoginTime")))) & " " & CStr(Hour(CDate(Session("LastLoginTime")))) & ":" & CStr(Minute(CDate(Session("LastLoginTime"))))
        objService = CreateObject("EasyAccess.biz")
        ' Selects broadcast messages plus messages addressed to this login ID that were posted
        ' after the last login, newest first, at most 999 rows. Single quotes in the login ID are
        ' doubled so they stay inside the SQL literal.
        objEntries = objService.EAGet("WhiteBoard", "*", "Status = 'Broadcast Message' Or (Status = '" & Replace(CType(Session("LoginID"), String), "'", "''") & "' And PostingDate >'" & sLastLoginTime & "')", 999, "PostingDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        yRS = objEntries
        ' With no rows, the banner text becomes a single space and the loop below does not run.
        ' Otherwise the string starts empty, because Len of Nothing is 0.
        If Not yRS.EOF Then
            yRS.MoveFirst()
        Else
            marqueeString = " "
        End If
        Do While Not yRS.EOF
            ' The first message starts the string and later ones are joined with a run of dots.
            ' Messages "A" and "B" give "A...............B". Appending "" turns a DBNull message
            ' into an empty string before HTML encoding.
            If Len(marqueeString) < 1 Then
                marqueeString = Server.HtmlEncode(CStr(yRS.Fields("Message").Value & ""))
            Else
                marqueeString = marqueeString & "..............." & Server.HtmlEncode(CStr(yRS.Fields("Message").Value & ""))
            End If
            yRS.MoveNext()
        Loop
        yRS.Close()
        objService = Nothing
        ' Response.Write in Page_Load emits this markup ahead of the page's own rendered HTML.
        ' Absolute positioning places the banner at a fixed spot on the form.
        script = "<html>" & _
        "<MARQUEE onMouseover=""this.scrollAmount=0"" onMouseout=""this.scrollAmount=4"" style=""FONT-SIZE: 8pt; Z-INDEX: 165; TOP: 293px;  LEFT: 40px; WIDTH: 700px; COLOR: darkblue; FONT-FAMILY: Microsoft Sans Serif; POSITION: absolute; HEIGHT: 10px;"" scrollAmount=""1"" scrollDelay=""150"" direction=""left"" behavior=""scroll"" loop=""1"" height=""10""><b>" & marqueeString & "</b></MARQUEE>" & _
        "</html>"
        Response.Write(script)

        ' A missing LoggedIn flag means the session expired. The login page is told so through the
        ' SessionTimeout query value.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        ' GoToPage is a one-shot target. It is removed before redirecting, so it is followed only
        ' once.
        If Not IsNothing(Session("GoToPage")) Then
            Dim GoToPage As String
            GoToPage = Session("GoToPage")
            Session.Remove("GoToPage")
            Response.Redirect(GoToPage)
        Else
            Session.Remove("GoToPage")
        End If

        ' Checks the stored login status in the database, so a user marked "Logged Out" elsewhere
        ' is sent back to log in.
        If StillLoggedIn() = False Then
            Response.Redirect("Login.aspx")
        End If
        ' LastPage is refreshed only on the first load, so postbacks to this page do not overwrite
        ' it with the page's own URL.
        If Not Page.IsPostBack And Not IsNothing(Request.UrlReferrer) Then
            Session.Remove("LastPage")
            Session.Add("LastPage", Request.UrlReferrer.ToString)
        End If
        ' The page index is restored before binding, so the grid reopens on the page last chosen
        ' in DataGrid1_Paged. The bind happens here, before any click event of the same postback
        ' runs.
        If Session("ChangeConsoleSearchCriteria") = "Approvals" Then
            If Not IsNothing(Session("ChangeConsolePageIndex")) Then
                Datagrid1.CurrentPageIndex = CType(Session("ChangeConsolePageIndex"), Integer)
            End If
            BindData()
        End If
        ' Stamps when the shown results were produced. DataGrid1_Click compares this time with
        ' Application("ChangeDBTimestamp") to detect stale results.
        If Not Page.IsPostBack Then
            Session.Remove("ChangeSearchResultsTimestamp")
            Session.Add("ChangeSearchResultsTimestamp", Now)
        End If
' Normal execution also falls through to this label. Err.Number is then 0, so nothing happens.
ErrorHandler:
        ' ThreadAbortException is excluded because every Response.Redirect above raises it. Any
        ' other error leads to a recheck of the login state.
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            If IsNothing(Session("LoggedIn")) Then Response.Redirect("Login.aspx?SessionTimeout=True")
            If StillLoggedIn() = False Then Response.Redirect("Login.aspx")
        End If
    End Sub

    ''' <summary>
    ''' Each Application key is the language name, a space and the English text. With
    ''' Session("Language") = "French", the logout caption is read from "French Logout". A missing
    ''' key yields Nothing, which leaves the label blank.
    ''' </summary>
    Private Sub Translate()
        Label1.Text = Application(Session("Language") & " Change Management Console")
        Label9.Text = Application(Session("Language") & " Late Breaking News...")
        ManagementConsole.Text = Application(Session("Language") & " Main Console")
        HelpLink.Text = Application(Session("Language") & " Help")
        ChangeSettings.Text = Application(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application(Session("Language") & " Change My Password")
        Logout.Text = Application(Session("Language") & " Logout")
        Tasks.Text = Application(Session("Language") & " Manage Task Requests")
        Changes.Text = Application(Session("Language") & " Manage Change Requests")
        PendingApprovals.Text = Application(Session("Language") & " View Pending Approvals")
        ShowChangeScheduleButton.Text = Application(Session("Language") & " Show Change Schedule")
    End Sub

    ''' <summary>
    ''' Abandons the session and returns to the login page. With tracing off, the
    ''' ThreadAbortException from Redirect lands on the empty handler.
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
    ''' Returns True only when a Status row exists for the login ID and its value is not "Logged
    ''' Out". The Agents table is checked first, and LDAPLogin only when no agent row is found. Any
    ''' error caught by the handler leaves the Boolean default of False unless a value was already
    ''' assigned.
    ''' </summary>
    Public Function StillLoggedIn() As Boolean
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Dim readRS As ADODB.Recordset
        Dim readRSObject As Object
        Dim objService As Object
        Dim TempLoginID As String

        TempLoginID = Replace(CType(Session("LoginID"), String), "'", "''")

        objService = CreateObject("EasyAccess.biz")
        ' Takes at most one row, matched on the quote-escaped login ID.
        readRSObject = objService.EAGet("Agents", "Status", "AgentID ='" & TempLoginID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        readRS = readRSObject
        ' No agent row was found. The first recordset is closed before the same kind of object is
        ' created again for the LDAP lookup.
        If readRS.EOF Then
            StillLoggedIn = False
            readRS.Close()
            objService = Nothing
            objService = CreateObject("EasyAccess.biz")
            readRSObject = objService.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & TempLoginID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            readRS = readRSObject
            If readRS.EOF Then
                StillLoggedIn = False
            Else
                If readRS.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        Else
            readRS.MoveFirst()
            ' A null Status counts as not logged in.
            If IsDBNull(readRS.Fields("Status").Value) Then
                StillLoggedIn = False
            Else
                If readRS.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        End If
        readRS.Close()
        objService = Nothing
ErrorHandler:
        ' Reached on both the normal and the error path. The open-state check stops the already
        ' closed recordset from being closed twice.
        If Not readRS Is Nothing AndAlso readRS.State = ADODB.ObjectStateEnum.adStateOpen Then readRS.Close()
    End Function

    Private Sub Change_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ChangeSearch.aspx")
    End Sub

    Private Sub ChangeProfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ChangeProfile.aspx")

    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        Response.Redirect("ChangePassword.aspx")
    End Sub

    ''' <summary>
    ''' Clicking the current sort column flips Asc and Desc. Clicking a different column keeps the
    ''' current order and only changes the column. For example, sorting by C3 Asc then clicking C3
    ''' gives C3 Desc, and clicking C4 next gives C4 Desc.
    ''' </summary>
    Public Sub SortResults(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        If Session("ChangeConsoleSortColumn") = e.SortExpression Then
            If Session("ChangeConsoleSortOrder") = "Desc" Then
                Session.Remove("ChangeConsoleSortOrder")
                Session.Add("ChangeConsoleSortOrder", "Asc")
            Else
                Session.Remove("ChangeConsoleSortOrder")
                Session.Add("ChangeConsoleSortOrder", "Desc")
            End If
        End If
        Session.Remove("ChangeConsoleSortColumn")
        Session.Add("ChangeConsoleSortColumn", e.SortExpression)
        ' Maps the sort expression to the grid column index that BindData highlights. C2 maps to
        ' 2, the visible ID button column, not the hidden column at index 1. An unmatched
        ' expression leaves no number, and BindData then falls back to 6.
        Session.Remove("ChangeConsoleSortColumnNumber")
        If Session("ChangeConsoleSortColumn") = "C1" Then
            Session.Add("ChangeConsoleSortColumnNumber", 0)
        End If
        If Session("ChangeConsoleSortColumn") = "C2" Then
            Session.Add("ChangeConsoleSortColumnNumber", 2)
        End If
        If Session("ChangeConsoleSortColumn") = "C3" Then
            Session.Add("ChangeConsoleSortColumnNumber", 3)
        End If
        If Session("ChangeConsoleSortColumn") = "C4" Then
            Session.Add("ChangeConsoleSortColumnNumber", 4)
        End If
        If Session("ChangeConsoleSortColumn") = "C5" Then
            Session.Add("ChangeConsoleSortColumnNumber", 5)
        End If
        If Session("ChangeConsoleSortColumn") = "C6" Then
            Session.Add("ChangeConsoleSortColumnNumber", 6)
        End If
        If Session("ChangeConsoleSortColumn") = "C7" Then
            Session.Add("ChangeConsoleSortColumnNumber", 7)
        End If
        BindData()
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Saves the new page index in Session so that Page_Load restores it on later postbacks.
    ''' Page_Load has already bound with the old index, so this binds again with the new one.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles Datagrid1.PageIndexChanged
        Datagrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("ChangeConsolePageIndex")
        Session.Add("ChangeConsolePageIndex", Datagrid1.CurrentPageIndex)
        BindData()
    End Sub

    ''' <summary>
    ''' Handles the three grid commands: C1_Click opens the change, C7_Click approves and C8_Click
    ''' rejects. The cell indices used here depend on the column order built in BindData.
    ''' </summary>
    Public Sub DataGrid1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim LastDBTimeStamp As DateTime
        LastDBTimeStamp = CType(Application("ChangeDBTimestamp"), DateTime)

        If CType(e.CommandName, String) = "C1_Click" Then
            ' DateDiff is negative when the results were stamped before the application timestamp.
            ' For example, results stamped 30 seconds earlier give -30. Stale results are rebound
            ' and the user is asked to select again, unless this session is the one recorded as
            ' the change submitter.
            If DateDiff(DateInterval.Second, LastDBTimeStamp, CType(Session("ChangeSearchResultsTimestamp"), DateTime)) < 0 AndAlso Not CurrentSession.Equals(Application("ChangeSubmitterSessionID")) Then
                'LET's check that this is NOT the same window that submitted this change!!
                If Not CurrentSession.Equals(Application("ChangeSubmitterSessionID")) Then
                    BindData()
                    Session.Remove("ChangeSearchResultsTimestamp")
                    Session.Add("ChangeSearchResultsTimestamp", Now)
                    NumFoundLabel.Text = Application(Session("Language") & " Sorry, the Search Results were out of date and have been refreshed. Please re-select your entry.")
                    Exit Sub
                End If
            Else
                ' Releases any record lock and change dirty data left from earlier work before
                ' another change is opened.
                ClearDirtyData()
                Dim ChangeID As String
                ChangeID = Datagrid1.DataKeys(CType(e.Item.ItemIndex, Integer))
                Session.Remove("RecordLockChangeIDTryAndGetLock")
                ' Cell 1 belongs to the hidden C2 column, which holds EAModuleID. Its text is
                ' passed in Session as the change ID for which Change.aspx should try to get a
                ' lock.
                Session.Add("RecordLockChangeIDTryAndGetLock", e.Item.Cells(1).Text)
                ' The saved page index is dropped so the grid starts at the first page when the
                ' user comes back.
                Session.Remove("ChangeConsolePageIndex")
                Response.Redirect("Change.aspx")
            End If
        End If
        If CType(e.CommandName, String) = "C7_Click" Then
            ' Cell 6 is the hidden C6 column holding ApprovalID. The row is acted on only when
            ' that text is numeric.
            If IsNumeric(e.Item.Cells(6).Text) Then
                'Approved by Approver
                Dim objService As Object
                Dim objEntries As Object

                Dim tRS1 As ADODB.Recordset
                tRS1 = New ADODB.Recordset

                Dim UpdateStatus As String
                Dim UpdateRSObject As Object
                Dim ApprovalID As Integer
                Dim ChangeID As Integer
                Dim Approver As Object
                Dim CurrentDate As String
                ApprovalID = e.Item.Cells(6).Text
                ChangeID = e.Item.Cells(1).Text
                Dim dtNow As Date = Date.Now
                ' Builds year-month-day hour:minute:second, unpadded, for the decision and
                ' last-modified fields.
                CurrentDate = CStr(Year(dtNow)) & "-" & CStr(Month(dtNow)) & "-" & CStr(Day(dtNow)) & " " & CStr(Hour(dtNow)) & ":" & CStr(Minute(dtNow)) & ":" & CStr(Second(dtNow))
                Approver = CreateObject("BizClass.NET")
                ' The approval row is marked Approved before the approvals are read back, so the
                ' recount below already sees this decision.
                UpdateRSObject = Approver.EASQL("Update Approval set Status = 'Approved', DecisionDate = '" & CurrentDate & "', DecidedBy = '" & Replace(CType(Session("LoginID"), String), "'", "''") & "', LastModifiedBy = '" & Replace(CType(Session("LoginID"), String), "'", "''") & "', LastModifiedDate = '" & CurrentDate & "' where ApprovalID = " & ApprovalID, Session("LoginType"), Session("LoginID"), Session.SessionID)
                Approver = Nothing

                UpdateStatus = "Approved"
                'now let's handle the status for the associated change. If other approvals are still outstanding 
                'then the status for the change will be "Pending Approval" - regardless of how the current
                'approval was responded to
                'Get the approvals for this change
                objService = CreateObject("EasyAccess.biz")
                objEntries = objService.EAGet("Approval", "ApprovalID, Status", "EAModule = 'Change' and EAModuleID = " & ChangeID, 99999, "ApprovalID", Session("LoginType"), Session("LoginID"), Session.SessionID)
                tRS1 = objEntries

                If Not tRS1.EOF Then
                    tRS1.MoveFirst()
                End If
                Do While Not tRS1.EOF
                    If Not IsDBNull(tRS1.Fields("Status").Value) Then
                        If tRS1.Fields("Status").Value <> "Approved" Then
                            UpdateStatus = "Pending Approval"
                        End If
                    End If
                    'Search for other approvals with the same changeID
                    tRS1.MoveNext()
                Loop
                ' Rewinds to the first record so the whole set can be scanned again for
                ' rejections.
                If tRS1.RecordCount > 0 Then
                    tRS1.MoveFirst()
                End If
                'first see if the current approval was rejected
                Do While Not tRS1.EOF
                    If Not IsDBNull(tRS1.Fields("Status").Value) Then
                        If tRS1.Fields("Status").Value = "Rejected" Then
                            UpdateStatus = "Rejected"
                        End If
                    End If
                    tRS1.MoveNext()
                Loop
                tRS1.Close()
                objService = Nothing

                'Update, but don't override the existing status
                objService = CreateObject("EasyAccess.biz")
                ' Writes the derived status onto the change row that the approval belongs to.
                UpdateRSObject = objService.EASQL("Update Change Set ApprovalStatus = '" & UpdateStatus & "' Where ChangeID = " & ChangeID, Session("LoginType"), Session("LoginID"), Session.SessionID)
                objService = Nothing

                ' The cached ChangeApprovalStatus is removed from the session after the change's
                ' status is rewritten.
                Session.Remove("ChangeApprovalStatus")
                Dim LoginID As String
                Dim paramExists As Boolean
                Dim obj As Object
                LoginID = Replace(CType(Session("LoginID"), String), "'", "''")

                obj = CreateObject("EasyAccess.biz")
                ' Three notification checks run in turn: for the change with the quote-escaped
                ' login ID, then for the approval and for "Approval, Change" with the unescaped
                ' login ID. Their Boolean results are assigned but not tested.
                paramExists = obj.CheckNotificationCriteria(ChangeID, LoginID, "Change", Session("LoginType"), Session("LoginID"), Session.SessionID)
                obj = Nothing

                LoginID = CType(Session("LoginID"), String)
                obj = CreateObject("EasyAccess.biz")
                paramExists = obj.CheckNotificationCriteria(ApprovalID, LoginID, "Approval", Session("LoginType"), Session("LoginID"), Session.SessionID)
                obj = Nothing

                obj = CreateObject("EasyAccess.biz")
                paramExists = obj.CheckNotificationCriteria(ApprovalID, LoginID, "Approval, Change", Session("LoginType"), Session("LoginID"), Session.SessionID)
                obj = Nothing

                Session.Remove("ServiceRequestConsolePageIndex")

                ' Rebinding drops the decided row, because BindData excludes Approved and Rejected
                ' approvals.
                BindData()
            End If
        End If

        ' Same flow as C7_Click, except that the approval is marked Rejected. The second pass then
        ' always finds at least this rejection when the approval belongs to the change.
        If CType(e.CommandName, String) = "C8_Click" Then
            If IsNumeric(e.Item.Cells(6).Text) Then
                'Rejected by Approver
                Dim ApprovalID As Integer
                ApprovalID = e.Item.Cells(6).Text

                Dim dtNow As Date = Date.Now
                Dim CurrentDate As String = CStr(Year(dtNow)) & "-" & CStr(Month(dtNow)) & "-" & CStr(Day(dtNow)) & " " & CStr(Hour(dtNow)) & ":" & CStr(Minute(dtNow)) & ":" & CStr(Second(dtNow))
                Dim UpdateRSObject As Object
                Dim objService As Object
                Dim objEntries As Object
                Dim tRS1 As ADODB.Recordset
                Dim TempStatus1 As String
                Dim Approver As Object
                Dim ChangeID As Integer

                Approver = CreateObject("BizClass.NET")
                UpdateRSObject = Approver.EASQL("Update Approval set Status = 'Rejected', DecisionDate = '" & CurrentDate & "', DecidedBy = '" & Replace(CType(Session("LoginID"), String), "'", "''") & "', LastModifiedBy = '" & Replace(CType(Session("LoginID"), String), "'", "''") & "', LastModifiedDate = '" & CurrentDate & "' where ApprovalID = " & ApprovalID, Session("LoginType"), Session("LoginID"), Session.SessionID)
                Approver = Nothing

                'now let's handle the status for the associated change. If other approvals are still outstanding 
                'then the status for the change will be "Pending Approval" - regardless of how the current
                'approval was responded to
                'Get the approvals for this change
                tRS1 = New ADODB.Recordset
                ' Starts at Approved and is only lowered by the two passes below, using the same
                ' rule as in the approve branch.
                TempStatus1 = "Approved"
                ChangeID = e.Item.Cells(1).Text
                objService = CreateObject("EasyAccess.biz")
                objEntries = objService.EAGet("Approval", "ApprovalID, Status", "EAModule = 'Change' and EAModuleID = " & ChangeID, 99999, "ApprovalID", Session("LoginType"), Session("LoginID"), Session.SessionID)
                tRS1 = objEntries

                If Not tRS1.EOF Then
                    tRS1.MoveFirst()
                End If
                Do While Not tRS1.EOF
                    If Not IsDBNull(tRS1.Fields("Status").Value) Then
                        If tRS1.Fields("Status").Value <> "Approved" Then
                            TempStatus1 = "Pending Approval"
                        End If
                    End If
                    'Search for other approvals with the same requestID
                    tRS1.MoveNext()
                Loop
                If tRS1.RecordCount > 0 Then
                    tRS1.MoveFirst()
                End If
                'first see if the current approval was rejected
                Do While Not tRS1.EOF
                    If Not IsDBNull(tRS1.Fields("Status").Value) Then
                        If tRS1.Fields("Status").Value = "Rejected" Then
                            TempStatus1 = "Rejected"
                        End If
                    End If

                    tRS1.MoveNext()
                Loop
                tRS1.Close()
                objService = Nothing

                'Update
                objService = CreateObject("EasyAccess.biz")
                UpdateRSObject = objService.EASQL("Update Change Set ApprovalStatus = '" & TempStatus1 & "' Where ChangeID = " & ChangeID, Session("LoginType"), Session("LoginID"), Session.SessionID)
                objService = Nothing

                Session.Remove("ChangeApprovalStatus")

                Dim LoginID As String
                Dim paramExists As Boolean
                Dim obj As Object
                LoginID = Replace(CType(Session("LoginID"), String), "'", "''")
                obj = CreateObject("EasyAccess.biz")
                paramExists = obj.CheckNotificationCriteria(ChangeID, LoginID, "Change", Session("LoginType"), Session("LoginID"), Session.SessionID)
                obj = Nothing

                LoginID = CType(Session("LoginID"), String)
                obj = CreateObject("EasyAccess.biz")
                paramExists = obj.CheckNotificationCriteria(ApprovalID, LoginID, "Approval", Session("LoginType"), Session("LoginID"), Session.SessionID)
                obj = Nothing

                obj = CreateObject("EasyAccess.biz")
                paramExists = obj.CheckNotificationCriteria(ApprovalID, LoginID, "Approval, Change", Session("LoginType"), Session("LoginID"), Session.SessionID)
                obj = Nothing

                Session.Remove("ServiceRequestConsolePageIndex")

                BindData()
            End If
        End If
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Binds the grid to pending change approvals for the current login. The query runs only in
    ''' Approvals mode. Missing sort settings default to column C6, ascending, and highlight index
    ''' 6.
    ''' </summary>
    Public Sub BindData()
        Dim ds As DataSet

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ds = New DataSet
        If IsNothing(Session("ChangeConsoleSortOrder")) Then
            Session.Add("ChangeConsoleSortOrder", "Asc")
        End If
        If IsNothing(Session("ChangeConsoleSortColumn")) Then
            Session.Add("ChangeConsoleSortColumn", "C6")
        End If
        If IsNothing(Session("ChangeConsoleSortColumnNumber")) Then
            Session.Add("ChangeConsoleSortColumnNumber", 6)
        End If
        Dim objEntries As Object = CreateObject("BizClass.NET")

        'Select statements
        Dim ChangeConsoleSelStmt As String
        Dim strWhere As String
        Dim C1, C2, C3, C4, C5, C6, C7, C8 As String

        If Session("ChangeConsoleSearchCriteria") = "Approvals" Then
            ' Fixed aliases C1 to C8 let the grid columns and sort expressions stay the same
            ' whatever the source column names are. C7 and C8 are constant texts that become
            ' button captions. Comments is cast to nvarchar(1024).
            ChangeConsoleSelStmt = "EAModule + ' Request' as C1, EAModuleID as C2, Cast(Comments as nvarchar(1024)) as C3, ApprovalType as C4, ApprovalDeadline as C5, ApprovalID as C6, 'Approve?' as C7, 'Reject?' as C8 "
            C1 = CType(Application(Session("Language") & " EAModule"), String)
            C2 = CType(Application(Session("Language") & " ID"), String)
            C3 = CType(Application(Session("Language") & " Comments"), String)
            C4 = CType(Application(Session("Language") & " ApprovalType"), String)
            C5 = CType(Application(Session("Language") & " Approval Deadline"), String)
            C6 = CType(Application(Session("Language") & " Approval ID"), String)
            C7 = CType(Application(Session("Language") & " Approve?"), String)
            C8 = CType(Application(Session("Language") & " Reject?"), String)
            ' Keeps undecided change approvals that name this login directly (Individual) or name
            ' a group that has this login as a member (Group).
            strWhere = "EAModule = 'Change' And Status <> 'Approved' and Status <> 'Rejected' and ((ApprovalType = 'Individual' and ApproverName = '" & Replace(CType(Session("LoginID"), String), "'", "''") & "') or ((ApprovalType = 'Group' and ApprovalGroup in (Select GroupName from Groups where GroupID in (Select GroupID from GroupMembers where AgentID = '" & Replace(CType(Session("LoginID"), String), "'", "''") & "')))))"
            ' At most 9999 rows, ordered by the session sort state, for example "C6 Asc".
            ds = objEntries.EAGet("Approval", ChangeConsoleSelStmt, strWhere, 9999, Session("ChangeConsoleSortColumn") & " " & Session("ChangeConsoleSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)

            If ds.Tables(0).Rows.Count < 1 Then
                NumFoundLabel.Text = Application(Session("Language") & " No Pending Approvals.")
            Else
                NumFoundLabel.Text = Application(Session("Language") & " Displaying Pending Approvals.")
            End If
        End If
        Dim recCount As Object = ds.Tables(0).Rows.Count

        ' Columns are rebuilt on every bind. Their order fixes the cell and column indices used
        ' elsewhere: index 1 is hidden C2, index 2 is the C2 button, index 6 is hidden C6, and 7
        ' and 8 are the approve and reject buttons.
        Datagrid1.Columns.Clear()

        Dim boundColumn4 As New BoundColumn
        ' This header is a literal and is not looked up through Application like the others.
        boundColumn4.HeaderText = "Request Type"
        boundColumn4.DataField = "C1"
        boundColumn4.Visible = True
        boundColumn4.SortExpression = "C1"
        Datagrid1.Columns.Add(boundColumn4)

        ' Hidden so that the handlers can read the plain ID text from cell 1, while users see the
        ' button column.
        Dim boundColumn As New BoundColumn
        boundColumn.HeaderText = Application(Session("Language") & " ID")
        boundColumn.DataField = "C2"
        boundColumn.SortExpression = "C2"
        boundColumn.Visible = False
        Datagrid1.Columns.Add(boundColumn)

        ' Shows the ID as a link button that raises C1_Click to open the change.
        Dim buttonColumn3 As New ButtonColumn
        buttonColumn3.HeaderText = C2
        buttonColumn3.DataTextField = "C2"
        buttonColumn3.SortExpression = "C2"
        buttonColumn3.CommandName = "C1_Click"
        buttonColumn3.ItemStyle.ForeColor = System.Drawing.Color.Blue
        Datagrid1.Columns.Add(buttonColumn3)

        Dim boundColumn1 As New BoundColumn
        boundColumn1.HeaderText = C3
        boundColumn1.DataField = "C3"
        boundColumn1.SortExpression = "C3"
        Datagrid1.Columns.Add(boundColumn1)

        Dim boundColumn2 As New BoundColumn
        boundColumn2.HeaderText = C4
        boundColumn2.DataField = "C4"
        boundColumn2.SortExpression = "C4"
        Datagrid1.Columns.Add(boundColumn2)

        Dim boundColumn5 As New BoundColumn
        boundColumn5.HeaderText = C5
        boundColumn5.DataField = "C5"
        boundColumn5.SortExpression = "C5"
        Datagrid1.Columns.Add(boundColumn5)

        ' Hidden approval ID that C7_Click and C8_Click read from cell 6.
        Dim boundColumn6 As New BoundColumn
        boundColumn6.HeaderText = C6
        boundColumn6.DataField = "C6"
        boundColumn6.SortExpression = "C6"
        boundColumn6.Visible = False
        Datagrid1.Columns.Add(boundColumn6)

        Dim buttonColumn1 As New ButtonColumn
        buttonColumn1.HeaderText = C7
        buttonColumn1.DataTextField = "C7"
        buttonColumn1.CommandName = "C7_Click"
        buttonColumn1.ItemStyle.ForeColor = System.Drawing.Color.Blue
        Datagrid1.Columns.Add(buttonColumn1)

        Dim buttonColumn2 As New ButtonColumn
        buttonColumn2.HeaderText = C8
        buttonColumn2.DataTextField = "C8"
        buttonColumn2.CommandName = "C8_Click"
        buttonColumn2.ItemStyle.ForeColor = System.Drawing.Color.Blue
        Datagrid1.Columns.Add(buttonColumn2)

        Datagrid1.DataSource = ds.Tables(0)
        Datagrid1.DataBind()

        If Datagrid1.Items.Count = 0 Then
            Datagrid1.Visible = False
            ' When the global search criteria start with "1=2", the count label is cleared.
            If Left(CStr(Session("gbl_SearchCriteriaString")), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            End If
        Else
            Datagrid1.Visible = True

            Dim lngRecordNumberMin As Int32
            Dim lngRecordNumberMax As Int32
            ' Assumes 20 rows per page. Page index 2 gives a first record number of 41, and with
            ' 15 items on that page the last is 55.
            lngRecordNumberMin = (Datagrid1.CurrentPageIndex + 1) * 20 - 19
            lngRecordNumberMax = lngRecordNumberMin + Datagrid1.Items.Count - 1
        End If

        ds.Dispose()
        objEntries = Nothing
        ' Shades the sorted column by index. Sorting by C3 shades column 3.
        Datagrid1.Columns(CInt(Session("ChangeConsoleSortColumnNumber"))).HeaderStyle.BackColor = System.Drawing.Color.Gainsboro
        Datagrid1.Columns(CInt(Session("ChangeConsoleSortColumnNumber"))).ItemStyle.BackColor = System.Drawing.Color.Gainsboro
ErrorHandler:
    End Sub

    Private Sub Tasks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tasks.Click
        Response.Redirect("TaskSearch.aspx")
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub Changes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Changes.Click
        Response.Redirect("ChangeSearch.aspx")
    End Sub

    Private Sub ImageButton2_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton2.Click
        Response.Redirect("ChangeSearch.aspx")
    End Sub

    Private Sub ImageButton1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton1.Click
        Response.Redirect("TaskSearch.aspx")
    End Sub

    Private Sub PreDefinedTasks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreDefinedTasks.Click
        Response.Redirect("PreDefinedTasks.aspx")
    End Sub

    Private Sub PreDefinedTasksImageButton_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles PreDefinedTasksImageButton.Click
        Response.Redirect("PreDefinedTasks.aspx")
    End Sub

    Private Sub PreDefinedApprovals_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreDefinedApprovals.Click
        Response.Redirect("PredefinedApprovals.aspx")
    End Sub

    ''' <summary>
    ''' Switches to Approvals mode and binds. A click is always a postback, so the results timestamp
    ''' is renewed to mark these results current.
    ''' </summary>
    Private Sub PreDefinedApprovalsImageButton_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles PreDefinedApprovalsImageButton.Click
        Session.Remove("ChangeConsoleSearchCriteria")
        Session.Add("ChangeConsoleSearchCriteria", "Approvals")
        BindData()
        If Page.IsPostBack Then
            Session.Remove("ChangeSearchResultsTimestamp")
            Session.Add("ChangeSearchResultsTimestamp", Now)
        End If
    End Sub


    ''' <summary>
    ''' Same sequence as the other pending-approvals buttons: set Approvals mode, bind, then stamp
    ''' the results time.
    ''' </summary>
    Private Sub PendingApprovalsButton_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles PendingApprovalsButton.Click
        Session.Remove("ChangeConsoleSearchCriteria")
        Session.Add("ChangeConsoleSearchCriteria", "Approvals")
        BindData()
        If Page.IsPostBack Then
            Session.Remove("ChangeSearchResultsTimestamp")
            Session.Add("ChangeSearchResultsTimestamp", Now)
        End If
    End Sub

    Private Sub ManagementConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManagementConsole.Click
        Response.Redirect(CStr(Session("ConsolePage")))
    End Sub

    ''' <summary>
    ''' LDAP logins are checked under the shared IDs "LDAP-Agent" or "LDAP-Contact" rather than
    ''' their own ID. An error caught by the handler returns the Boolean default of False.
    ''' </summary>
    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        Dim obj As Object
        Dim permission As Boolean
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        obj = CreateObject("EasyAccess.biz")
        permission = obj.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        CheckPermissions = permission
        obj = Nothing
ErrorHandler:
    End Function

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    ''' <summary>
    ''' Link version of the pending-approvals button, with the same mode change, bind and timestamp.
    ''' </summary>
    Private Sub PendingApprovals_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PendingApprovals.Click
        Session.Remove("ChangeConsoleSearchCriteria")
        Session.Add("ChangeConsoleSearchCriteria", "Approvals")
        BindData()
        If Page.IsPostBack Then
            Session.Remove("ChangeSearchResultsTimestamp")
            Session.Add("ChangeSearchResultsTimestamp", Now)
        End If
    End Sub

    ''' <summary>
    ''' Tells TimeCalendar.aspx through Session which set of results to show, then redirects there.
    ''' </summary>
    Protected Sub ShowChangeScheduleImageButton_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ShowChangeScheduleImageButton.Click
        Session.Remove("TimeCalendarResults")
        Session.Add("TimeCalendarResults", "Planned Changes")
        Response.Redirect("TimeCalendar.aspx")
    End Sub

    Protected Sub ShowChangeScheduleButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowChangeScheduleButton.Click
        Session.Remove("TimeCalendarResults")
        Session.Add("TimeCalendarResults", "Planned Changes")
        Response.Redirect("TimeCalendar.aspx")
    End Sub

    ''' <summary>
    ''' Deletes any RecordLock rows that this login owns for the change ID held in
    ''' RecordLockChangeID, then calls bizClass.ClearChangeDirtyData. The lock delete is skipped
    ''' when no locked change ID is stored.
    ''' </summary>
    Public Sub ClearDirtyData()
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        'remove any Record Lock with this LoginID
        Dim RecID As VariantType
        If Not IsNothing(Session("RecordLockChangeID")) Then
            Dim strTemp As String
            Dim bizObject As Object
            strTemp = ""
            RecID = Session("RecordLockChangeID")
            ' The condition matches only locks owned by this login, with its quotes doubled, on
            ' the Change module with this record ID.
            strTemp = "LockOwner = '" & Replace(CType(Session("LoginID"), String), "'", "''") & "' and EAModule = 'Change' and EAModuleID = " & CStr(RecID)
            bizObject = CreateObject("BizClass.NET")
            bizObject.EADelete("RecordLock", strTemp, Session("LoginType"), Session("LoginID"), Session.SessionID)
            bizObject = Nothing
        End If
        'Delete any DirtyData for this UserID
        Dim delConnObject As bizClass
        delConnObject = New bizClass
        delConnObject.ClearChangeDirtyData()
        delConnObject = Nothing
ErrorHandler:
    End Sub
End Class
