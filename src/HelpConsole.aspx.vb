''' <summary>
''' Serves the help page, which shows a scrolling marquee of whiteboard messages, sends users who
''' are no longer logged in back to Login.aspx, and offers PDF guide downloads and navigation links.
''' Page_Load builds the marquee from whiteboard rows fetched through the late-bound EasyAccess.biz
''' object, then runs the session and login checks, using StillLoggedIn for the agent or LDAP status
''' lookup. Logout_Click releases the user's record locks, marks the agent "Logged Out" and ends the
''' session, which makes StillLoggedIn return False on later requests. State is shared through
''' Session keys such as LoginID, LoginType, LastLoginTime, GoToPage and Tracing; when Tracing is
''' "False", errors jump to each method's ErrorHandler label instead of propagating.
''' </summary>
Public Class HelpConsole
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents HelpDesk As System.Web.UI.WebControls.Button
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents Label6 As System.Web.UI.WebControls.Label
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Label9 As System.Web.UI.WebControls.Label
    Protected WithEvents ManagementConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Panel21 As System.Web.UI.WebControls.Panel
    Protected WithEvents ImageButton2 As System.Web.UI.WebControls.ImageButton
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    Protected WithEvents AdminGuideButton As System.Web.UI.WebControls.ImageButton
    Protected WithEvents AdminGuide As System.Web.UI.WebControls.Button
    Protected WithEvents LibraryImage As System.Web.UI.WebControls.ImageButton
    Protected WithEvents LibraryButton As System.Web.UI.WebControls.Button
    Protected WithEvents AgentGuideButton As System.Web.UI.WebControls.Button
    Protected WithEvents AgentGuideImageButton As System.Web.UI.WebControls.ImageButton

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
        'Put user code to initialize the page here
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim Redirect As String
        If IsNothing(Session("LCID")) = False Then
            ' A stored LCID of 0 leaves the session's current culture in place; any other value
            ' switches the culture used for formatting on this request.
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If

        ErrorMessage.Text = ""

        ' Pages that read CurrentGroupNumber expect it to exist, so it defaults to group 0 on
        ' first visit.
        If IsNothing(Session("CurrentGroupNumber")) Then
            Session.Add("CurrentGroupNumber", 0)
        End If

        Dim Output As String
        Dim objADODBRecordset As ADODB.Recordset
        Dim objBiz As Object
        Dim CreatedDateString As String
        Dim GoToPage As String

        'Get Last Login
        CreatedDateString = CStr(Year(Session("LastLoginTime"))) & "-" & CStr(Month(Session("LastLoginTime"))) & "-" & CStr(Day(Session("LastLoginTime"))) & " " & CStr(Hour(Session("LastLoginTime"))) & ":" & CStr(Minute(Session("LastLoginTime")))
        ' Builds the last-login timestamp as year-month-day hour:minute without zero padding
        ' (month 3 gives "3", not "03") for the PostingDate comparison below.
        objBiz = CreateObject("EasyAccess.biz")
        With objBiz

            ' Selects every broadcast message plus messages addressed to this login posted after
            ' the last login, newest first, capped at 999 rows; single quotes in LoginID are
            ' doubled so "ab'c" becomes "ab''c" inside the SQL literal.
            objADODBRecordset = .EAGet("WhiteBoard", "*", "Status = 'Broadcast Message' Or (Status = '" & Replace(Session("LoginID"), "'", "''") & "' And PostingDate >'" & CreatedDateString & "')", 999, "PostingDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If objADODBRecordset.EOF = False Then
                objADODBRecordset.MoveFirst()
            Else
                ' With no rows Output becomes a single space, so the marquee still renders, just
                ' empty.
                Output = " "
            End If

            While objADODBRecordset.EOF = False
                ' Output is still empty only before the first message, so the first one is taken
                ' as is and each later one is joined with fifteen dots, e.g. "A" and "B" give
                ' "A...............B".
                If Len(Output) < 1 Then
                    ' Messages are HTML-encoded before they go into the marquee markup, so tags
                    ' stored in a message show as text.
                    Output = Server.HtmlEncode(CStr("" & objADODBRecordset.Fields("Message").Value))
                Else
                    Output = Output & "..............." & Server.HtmlEncode(CStr("" & objADODBRecordset.Fields("Message").Value))
                End If
                objADODBRecordset.MoveNext()
            End While
            objADODBRecordset.Close()
            objBiz = Nothing
        End With

        ' The marquee pauses on mouseover (scrollAmount 0) and resumes at speed 4 on mouseout,
        ' though it starts at speed 1 and scrolls once (loop 1).
        Dim RandomString As String = "<html><MARQUEE onMouseover=""this.scrollAmount=0"" onMouseout=""this.scrollAmount=4"" style=""FONT-SIZE: 8pt; Z-INDEX: 165; TOP: 277px;  LEFT: 40px; WIDTH: 720px; COLOR: darkblue; FONT-FAMILY: Microsoft Sans Serif; POSITION: absolute; HEIGHT: 10px;"" scrollAmount=""1"" scrollDelay=""150"" direction=""left"" behavior=""scroll"" loop=""1"" height=""10""><b>" & Output & "</b></MARQUEE></html>"

        ' Written straight to the response before the control tree renders, so this markup comes
        ' ahead of the page's own HTML.
        Response.Write(RandomString)

        ' A missing LoggedIn key means the session expired or was never established, so the login
        ' page is told to show a timeout notice.
        If IsNothing(Session("LoggedIn")) Then
            Redirect = "Login.aspx?SessionTimeout=True"
            Response.Redirect(Redirect)
        End If

        If Not IsNothing(Session("GoToPage")) Then
            ' GoToPage is removed before the redirect so the next load does not follow the same
            ' pending destination again.
            GoToPage = Session("GoToPage")
            Session.Remove("GoToPage")
            Response.Redirect(GoToPage)
        Else
            Session.Remove("GoToPage")
        End If

        ' Catches agents whose stored status became "Logged Out" or who no longer exist, even
        ' though their session still holds LoggedIn.
        If StillLoggedIn() = False Then
            Redirect = "Login.aspx"
            Response.Redirect(Redirect)
        End If
        'OK, validity check passed, now safe to display page. Also show last viewing page.

        If Me.Page.IsPostBack = False And IsNothing(Request.UrlReferrer) = False Then
            ' Remembers the referring page only on a first GET, so postbacks to this page do not
            ' overwrite it with the help page itself.
            Session.Remove("LastPage")
            Session.Add("LastPage", Request.UrlReferrer.ToString)
        End If

        Session.Remove("InitialLoad")
        Session.Add("InitialLoad", "False")

        If Me.Page.IsPostBack = False Then
            ' Each fresh visit resets the console search mode to Incidents.
            Session.Remove("ConsoleSearchCriteria")
            Session.Add("ConsoleSearchCriteria", "Incidents")
        End If

        If IsNothing(Session("GoToPage")) = False Then
            GoToPage = Session("GoToPage")
            Session.Remove("GoToPage")
            Response.Redirect(GoToPage)
        Else
            Session.Remove("GoToPage")
        End If

        If Session("Language") <> "English" Then
        End If

ErrorHandler:
        ' Normal completion also reaches this label with Err.Number 0, and thread aborts raised by
        ' Response.Redirect are excluded, so only real errors re-run the login checks; any other
        ' error is swallowed and the page renders with what was built.
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            If IsNothing(Session("LoggedIn")) Then Response.Redirect("Login.aspx?SessionTimeout=True")
            If StillLoggedIn() = False Then Response.Redirect("Login.aspx")
        End If
        Exit Sub
    End Sub

    ''' <summary>
    ''' Asks the business object whether the current LoginID has admin permission; with Tracing
    ''' "False" any error leaves the result at its default of False.
    ''' </summary>
    Function IsAdmin() As Boolean
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim UserID As String
        UserID = Session("LoginID")
        Dim objBiz As Object
        objBiz = CreateObject("EasyAccess.biz")
        With objBiz
            IsAdmin = .CheckAdminPermission(UserID, Session("LoginType"), Session("LoginID"), Session.SessionID)
            objBiz = Nothing
        End With
ErrorHandler:
        Exit Function
    End Function

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim objBiz As Object
        Dim EscapedUserID As String
        Dim Ret As Object
        Dim Criteria As String

        'Remove locks first ...
        Criteria = "LockOwner = '" & Replace(Session("LoginID"), "'", "''") & "'"

        objBiz = CreateObject("EasyAccess.biz")
        With objBiz
            Ret = .EADelete("RecordLock", Criteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With

        objBiz = Nothing

        EscapedUserID = Replace(Session("LoginID"), "'", "''")

        objBiz = CreateObject("EasyAccess.biz")
        With objBiz

            ' Setting the status to "Logged Out" is what StillLoggedIn later reads to reject this
            ' user; the ID is passed already quote-doubled.
            Ret = .SaveAgentStatus(EscapedUserID, "Logged Out", Session("LoginType"), Session("LoginID"), Session.SessionID)

        End With

        objBiz = Nothing


        ' Redirect ends the request by throwing a thread abort, which the error handler below
        ' recognises and lets pass instead of abandoning and redirecting a second time.
        Session.Abandon()
        Response.Redirect("Login.aspx")
ErrorHandler:
        ' Any real failure during lock removal or the status update still ends the session and
        ' returns to the login page.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            Session.Abandon()
            Response.Redirect("Login.aspx")
        End If
        Exit Sub
    End Sub

    ''' <summary>
    ''' Returns True for Contact and LDAP-Contact logins without a lookup; otherwise checks the
    ''' Agents table, falls back to LDAPLogin when no agent row matches, and with Tracing "False"
    ''' returns False on any error.
    ''' </summary>
    Function StillLoggedIn() As Boolean
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim UserID As String
        Dim objADODBRecordset As ADODB.Recordset
        Dim objBiz As Object

        If Session("LoginType") <> "Contact" And Session("LoginType") <> "LDAP-Contact" Then
            UserID = Replace(Session("LoginID"), "'", "''")

            objBiz = CreateObject("EasyAccess.biz")
            With objBiz
                objADODBRecordset = .EAGet("Agents", "Status", "AgentID ='" & UserID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                ' No agent row means the ID may belong to an LDAP login, so the result is preset
                ' to False and the LDAP table is queried.
                If objADODBRecordset.EOF Then
                    StillLoggedIn = False
                    objADODBRecordset.Close()
                    objBiz = Nothing
                    'Check LDAP now
                    objBiz = CreateObject("EasyAccess.biz")
                    With objBiz
                        objADODBRecordset = .EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & UserID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        If objADODBRecordset.EOF Then
                            StillLoggedIn = False
                        Else
                            ' For LDAP logins a null status counts as logged in; only the exact
                            ' value "Logged Out" rejects.
                            If Not IsDBNull(objADODBRecordset.Fields("Status").Value) AndAlso objADODBRecordset.Fields("Status").Value = "Logged Out" Then
                                StillLoggedIn = False
                            Else
                                StillLoggedIn = True
                            End If
                        End If
                    End With
                Else
                    objADODBRecordset.MoveFirst()
                    ' For agents, unlike LDAP logins, a null status is treated as logged out.
                    If IsDBNull(objADODBRecordset.Fields("Status").Value) Then
                        StillLoggedIn = False
                    ElseIf objADODBRecordset.Fields("Status").Value = "Logged Out" Then
                        StillLoggedIn = False
                    Else
                        StillLoggedIn = True
                    End If
                End If
                objADODBRecordset.Close()
            End With

            objBiz = Nothing
        Else
            Return True
        End If
ErrorHandler:
        Exit Function
    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Session.Remove("StartNewIncident")
        ' The flag is cleared and re-added as "True" before moving to Incident.aspx.
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
    End Sub

    Private Sub ChangeProfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        Response.Redirect("ChangePassword.aspx")
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        ' Contacts, both local and LDAP, have a separate profile page from agents.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ChangeContactProfile.aspx")
        Else
            Response.Redirect("ChangeProfile.aspx")
        End If
    End Sub

    Private Sub Configuration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Agents.aspx")
    End Sub

    Private Sub ManagementConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManagementConsole.Click
        ' The destination comes from the ConsolePage session value, so the link follows whichever
        ' console page was stored for this user.
        Response.Redirect(Session("ConsolePage"))
    End Sub

    Private Sub HelpDesk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpDesk.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' Headers and buffered page output are cleared so the response carries only the PDF,
        ' offered as a download named UserGuide.pdf.
        Response.ClearHeaders()
        Response.ClearContent()
        Response.Clear()
        Response.ContentType = "application/octet-stream"
        Response.AddHeader("Content-Disposition", "attachment; filename=""UserGuide.pdf""")
        Response.Flush()
        Response.WriteFile("UserGuide.pdf")
        Response.Flush()
        ' SuppressContent keeps the page's own markup from being appended after the file, and
        ' Response.End stops the request through a thread abort that the handler absorbs.
        Response.SuppressContent = True
        Response.End()
ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Same download sequence as HelpDesk_Click, serving UserGuide.pdf from the image button.
    ''' </summary>
    Private Sub ImageButton2_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton2.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Response.ClearHeaders()
        Response.ClearContent()
        Response.Clear()
        Response.ContentType = "application/octet-stream"
        Response.AddHeader("Content-Disposition", "attachment; filename=""UserGuide.pdf""")
        Response.Flush()
        Response.WriteFile("UserGuide.pdf")
        Response.Flush()
        Response.SuppressContent = True
        Response.End()
ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Same download sequence as HelpDesk_Click but serving AdminGuide.pdf.
    ''' </summary>
    Private Sub AdminGuide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdminGuide.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Response.ClearHeaders()
        Response.ClearContent()
        Response.Clear()
        Response.ContentType = "application/octet-stream"
        Response.AddHeader("Content-Disposition", "attachment; filename=""AdminGuide.pdf""")
        Response.Flush()
        Response.WriteFile("AdminGuide.pdf")
        Response.Flush()
        Response.SuppressContent = True
        Response.End()
ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Image-button counterpart of AdminGuide_Click, serving AdminGuide.pdf the same way.
    ''' </summary>
    Private Sub AdminGuideButton_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles AdminGuideButton.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Response.ClearHeaders()
        Response.ClearContent()
        Response.Clear()
        Response.ContentType = "application/octet-stream"
        Response.AddHeader("Content-Disposition", "attachment; filename=""AdminGuide.pdf""")
        Response.Flush()
        Response.WriteFile("AdminGuide.pdf")
        Response.Flush()
        Response.SuppressContent = True
        Response.End()
ErrorHandler:
        Exit Sub
    End Sub

    Protected Sub LibraryImage_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles LibraryImage.Click
        ' Unlike the other image buttons, this one navigates to the documentation page instead of
        ' streaming a file.
        Response.Redirect("HelpDocumentation.aspx")
    End Sub

    ''' <summary>
    ''' Same download sequence as HelpDesk_Click but serving AgentGuide.pdf.
    ''' </summary>
    Protected Sub AgentGuideButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AgentGuideButton.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Response.ClearHeaders()
        Response.ClearContent()
        Response.Clear()
        Response.ContentType = "application/octet-stream"
        Response.AddHeader("Content-Disposition", "attachment; filename=""AgentGuide.pdf""")
        Response.Flush()
        Response.WriteFile("AgentGuide.pdf")
        Response.Flush()
        Response.SuppressContent = True
        Response.End()
ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Image-button counterpart of AgentGuideButton_Click, serving AgentGuide.pdf the same way.
    ''' </summary>
    Protected Sub AgentGuideImageButton_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles AgentGuideImageButton.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Response.ClearHeaders()
        Response.ClearContent()
        Response.Clear()
        Response.ContentType = "application/octet-stream"
        Response.AddHeader("Content-Disposition", "attachment; filename=""AgentGuide.pdf""")
        Response.Flush()
        Response.WriteFile("AgentGuide.pdf")
        Response.Flush()
        Response.SuppressContent = True
        Response.End()
ErrorHandler:
        Exit Sub
    End Sub
End Class
