Public Partial Class ContactManagementConsole
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Runs before Page_Load on each request and only calls the designer initializer, which is
    ''' empty.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region
    ''' <summary>
    ''' Sends contact logins to their own console, applies the locale, and translates labels on
    ''' first load. It then builds the news ticker and checks the session and login status. It also
    ''' handles any pending redirect and records the referrer. Errors jump to ErrorHandler, which
    ''' also catches the ThreadAbortException raised by each Response.Redirect.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo ErrorHandler

        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            ' Both plain and LDAP contact logins go to the console page stored in session; the
            ' redirect ends the request, so the rest of this method does not run for them.
            Response.Redirect(Session("ConsolePage"))
        End If

        ' Only a stored, nonzero locale id is applied; a missing or zero value leaves the
        ' session's current LCID, which drives date and number formatting for this request.
        If IsNothing(Session("LCID")) = False AndAlso Session("LCID") <> 0 Then
            Session.LCID = Session("LCID")
        End If

        ErrorMessage.Text = ""
        'If the language is not English and this is not a postback
        If Session("Language") <> "English" And Not Page.IsPostBack Then
            ' Runs only on the first load; on postbacks the labels keep the text set here rather
            ' than being looked up again.
            Translate()
        End If
        If IsNothing(Session("CurrentGroupNumber")) Then
            ' Sets a default of 0 once per session; a value already stored by another page is left
            ' alone.
            Session.Add("CurrentGroupNumber", 0)
        End If
        ' Builds the cutoff as year-month-day hour:minute with no zero padding and no seconds; for
        ' example 14:05 on the 7th of month 3 gives "YYYY-3-7 14:5". It is placed in the filter as
        ' a quoted string literal.
        Dim lastlogin As String = Year(Session("LastLoginTime")) & "-" & Month(Session("LastLoginTime")) & "-" & DateAndTime.Day(Session("LastLoginTime")) & " " & Hour(Session("LastLoginTime")) & ":" & DateAndTime.Minute(Session("LastLoginTime"))
        Dim EasyAccessBiz As Object
        EasyAccessBiz = CreateObject("EasyAccess.biz")
        Dim rstIn As ADODB.Recordset
        ' Selects every broadcast message, plus messages whose Status equals this user's login id
        ' and that were posted after the last login. Results are newest first, capped at 999 rows.
        ' Single quotes in the login id are doubled so the SQL string literal stays intact.
        rstIn = EasyAccessBiz.EAGet("WhiteBoard", "*", "Status = 'Broadcast Message' Or (Status = '" & Replace(Session("LoginID"), "'", "''") & "' And PostingDate >'" & lastlogin & "')", 999, "PostingDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Dim BoardMessage As String
        ' An empty result sets the text to a single space so the ticker still has content;
        ' otherwise the cursor is moved to the first row before the loop.
        If rstIn.EOF = False Then
            rstIn.MoveFirst()
        Else
            BoardMessage = " "
        End If

        While rstIn.EOF = False
            ' The first message is taken as is; each later message is appended after a run of dots
            ' that separates items in the scrolling text.
            If Len(BoardMessage) < 1 Then
                BoardMessage = "" & rstIn.Fields("Message").Value
            Else
                BoardMessage = BoardMessage & "..............." & rstIn.Fields("Message").Value
            End If
            rstIn.MoveNext()
        End While
        ' The recordset is closed once all rows are read; ErrorHandler closes it too if an error
        ' leaves it open.
        rstIn.Close()
        EasyAccessBiz = Nothing



        Dim marqueehtml As String
        ' The marquee is written straight to the response, ahead of the page's own markup, and
        ' positioned absolutely. Mouse-over sets scrollAmount to 0 to pause it, and mouse-out
        ' resumes at 4, faster than the starting 1. HtmlEncode keeps message text from being read
        ' as markup.
        marqueehtml = "<html>" & _
          "<MARQUEE onMouseover=" & Chr(34) & "this.scrollAmount=0" & Chr(34) & " " & _
        "onMouseout=" & Chr(34) & "this.scrollAmount=4" & Chr(34) & " " & _
        "style=" & Chr(34) & "FONT-SIZE: 8pt; Z-INDEX: 165; TOP: 288px; " & _
        " LEFT: 40px; WIDTH: 720px; COLOR: darkblue; FONT-FAMILY: Microsoft Sans Serif; POSITION: absolute; HEIGHT: 10px;" & Chr(34) & " " & _
        "scrollAmount=" & Chr(34) & "1" & Chr(34) & " " & _
        "scrollDelay=" & Chr(34) & "150" & Chr(34) & " " & _
        "direction=" & Chr(34) & "left" & Chr(34) & " " & _
        "behavior=" & Chr(34) & "scroll" & Chr(34) & " " & _
        "loop=" & Chr(34) & "1" & Chr(34) & " " & _
        "height=" & Chr(34) & "10" & Chr(34) & ">" & _
        "<b>" & Server.HtmlEncode(BoardMessage) & _
        "</b></MARQUEE></html>"
        Response.Write(marqueehtml)

        ' A missing LoggedIn value means the session expired; the query flag lets the login page
        ' report a timeout.
        If IsNothing(Session("LoggedIn")) Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        'Navigate a user to a predetermined page
        If Not IsNothing(Session("GoToPage")) Then
            ' The pending target is removed from session before redirecting so it fires only once;
            ' if it stayed, every later console load would bounce to it again.
            Dim GoToPage As String
            GoToPage = Session("GoToPage")
            Session.Remove("GoToPage")
            Response.Redirect(GoToPage)
        Else
            Session.Remove("GoToPage")
        End If

        ' Catches users whose stored status became "Logged Out" elsewhere while their session is
        ' still alive.
        If StillLoggedIn() = False Then
            Response.Redirect("Login.aspx")
        End If

        ' The referrer is stored only on first load, so postbacks of this page don't overwrite it;
        ' Remove then Add replaces any earlier value.
        If Me.Page.IsPostBack = False And Not IsNothing(Request.UrlReferrer) Then
            Session.Remove("LastPage")
            Session.Add("LastPage", Request.UrlReferrer.ToString)
        End If


EndPoint:
        Exit Sub
ErrorHandler:
        ' Response.Redirect throws ThreadAbortException, which lands here through On Error; that
        ' case is skipped so the intended redirect stands, while other errors re-run the session
        ' and login checks.
        If Not rstIn Is Nothing AndAlso rstIn.State = ADODB.ObjectStateEnum.adStateOpen Then rstIn.Close()
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            If IsNothing(Session("LoggedIn")) Then Response.Redirect("Login.aspx?SessionTimeout=True")
            If StillLoggedIn() = False Then Response.Redirect("Login.aspx")
        End If

    End Sub
    Private Sub Translate()
        ' Each label reads an application-level string keyed "<language> <English text>"; for
        ' example, language "French" reads "French Company". A missing key yields Nothing, leaving
        ' that label without text.
        Company.Text = Application.Item(Session("Language") & " Company")
        BusinessUnit.Text = Application.Item(Session("Language") & " Business Unit")
        Sites.Text = Application.Item(Session("Language") & " Sites")
        Organizations.Text = Application.Item(Session("Language") & " Organization")
        Departments.Text = Application.Item(Session("Language") & " Departments")
        Contact.Text = Application.Item(Session("Language") & " Contact")
        Label1.Text = Application.Item(Session("Language") & " Contact Management Console")
        Label9.Text = Application.Item(Session("Language") & " Late Breaking News")
        ManagementConsole.Text = Application.Item(Session("Language") & " Main Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        Logout.Text = Application.Item(Session("Language") & " Logout")

    End Sub

    ''' <summary>
    ''' Releases this login's record locks, then marks the agent "Logged Out", the status
    ''' StillLoggedIn reads. It then abandons the session and returns to the login page. On any
    ''' error except the redirect's own thread abort, the session is still abandoned and the user
    ''' still sent to login.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Logout.Click
        On Error GoTo ErrorHandler

        Dim Result As Object
        Dim WhereClause As String
        ' Both calls need the login id from session, so they run before Session.Abandon clears it.
        WhereClause = "LockOwner = '" & Replace(Session("LoginID"), "'", "''") & "'"
        Dim EasyAccessBiz As Object
        EasyAccessBiz = CreateObject("EasyAccess.biz")
        Result = EasyAccessBiz.EADelete("RecordLock", WhereClause, Session("LoginType"), Session("LoginID"), Session.SessionID)
        EasyAccessBiz = Nothing


        Dim AgentID As String
        AgentID = Replace(Session("LoginID"), "'", "''")
        EasyAccessBiz = CreateObject("EasyAccess.biz")
        EasyAccessBiz.SaveAgentStatus(AgentID, "Logged Out", Session("LoginType"), Session("LoginID"), Session.SessionID)
        EasyAccessBiz = Nothing

        Session.Abandon()
        Response.Redirect("Login.aspx")

ErrorHandler:
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            Session.Abandon()
            Response.Redirect("Login.aspx")
        End If
EndPoint:

    End Sub
    ''' <summary>
    ''' Looks up the login id in Agents and, when no row is found, in LDAPLogin. It returns False
    ''' when neither table has a row or the status is "Logged Out". A null status gives False for
    ''' Agents but True for LDAPLogin. On an error the result keeps its default of False.
    ''' </summary>
    Function StillLoggedIn() As Boolean
        Dim rstIn As ADODB.Recordset
        Dim AgentID As String
        On Error GoTo ErrorHandler

        AgentID = Replace(Session("LoginID"), "'", "''")
        Dim EasyAccessBiz As Object
        EasyAccessBiz = CreateObject("EasyAccess.biz")
        ' Fetches at most one row; doubling single quotes keeps the id inside the SQL literal.
        rstIn = EasyAccessBiz.EAGet("Agents", "Status", "AgentID ='" & AgentID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If rstIn.EOF = True Then
            StillLoggedIn = False
            rstIn.Close()
            EasyAccessBiz = Nothing
            EasyAccessBiz = CreateObject("EasyAccess.biz")
            rstIn = EasyAccessBiz.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & AgentID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rstIn.EOF = True Then
                StillLoggedIn = False
            Else
                If Not IsDBNull(rstIn.Fields("Status").Value) AndAlso rstIn.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        Else
            rstIn.MoveFirst()
            If IsDBNull(rstIn.Fields("Status").Value) Then
                StillLoggedIn = False
            Else
                If rstIn.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        End If
        ' Execution continues into the ErrorHandler block; its open-state check stops a second
        ' Close on this already closed recordset.
        rstIn.Close()
        EasyAccessBiz = Nothing

ErrorHandler:
        If Not rstIn Is Nothing AndAlso rstIn.State = ADODB.ObjectStateEnum.adStateOpen Then rstIn.Close()
EndPoint:
    End Function

    Private Sub ChangeProfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Leads to the same page as ChangeSettings_Click.
        Response.Redirect("ChangeProfile.aspx") 'agent-company not in the scope
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        'agent-company not in the scope
        Response.Redirect("ChangePassword.aspx")
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub ManagementConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManagementConsole.Click
        ' Uses the same session value that Page_Load uses to redirect contact logins.
        Response.Redirect(Session("ConsolePage"))
    End Sub

    ''' <summary>
    ''' Each text link here has an image button below leading to the same page; for example, Company
    ''' and ImageButton2 both go to Company.aspx.
    ''' </summary>
    Private Sub Company_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Company.Click
        Response.Redirect("Company.aspx")
    End Sub

    Private Sub BusinessUnit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BusinessUnit.Click
        Response.Redirect("BusinessUnit.aspx")
    End Sub

    Private Sub Sites_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Sites.Click
        Response.Redirect("Site.aspx")
    End Sub

    Private Sub Organizations_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Organizations.Click
        Response.Redirect("Organization.aspx")
    End Sub

    Private Sub Departments_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Departments.Click
        Response.Redirect("Department.aspx")
    End Sub

    Private Sub Contact_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Contact.Click
        Response.Redirect("Contact.aspx")
    End Sub

    Private Sub ImageButton2_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton2.Click
        Response.Redirect("Company.aspx")
    End Sub

    Private Sub Imagebutton1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles Imagebutton1.Click
        Response.Redirect("BusinessUnit.aspx")
    End Sub

    Private Sub Imagebutton3_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles Imagebutton3.Click
        Response.Redirect("Site.aspx")
    End Sub

    Private Sub Imagebutton4_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles Imagebutton4.Click
        Response.Redirect("Organization.aspx")
    End Sub

    Private Sub Imagebutton5_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles Imagebutton5.Click
        Response.Redirect("Department.aspx")
    End Sub

    Private Sub Imagebutton6_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles Imagebutton6.Click
        Response.Redirect("Contact.aspx")
    End Sub
    ''' <summary>
    ''' LDAP logins are checked under a shared role name instead of their own id, so every LDAP
    ''' agent, or every LDAP contact, gets the same permissions. The business-layer result is
    ''' converted to Boolean on return, and an error leaves the default False.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        Dim Result As Object
        On Error GoTo ErrORhandler

        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If
        Dim EasyAccessBiz As Object
        EasyAccessBiz = CreateObject("EasyAccess.biz")
        Result = EasyAccessBiz.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        EasyAccessBiz = Nothing

        CheckPermissions = Result

ErrORhandler:
EndPoint:

    End Function
    Private Sub HelpLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        ' Redirects to the help page.
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
