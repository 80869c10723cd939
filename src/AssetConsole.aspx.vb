' Serves the asset management console page. On load it turns away contact logins and users without
' Read permission on the Asset module, applies the session's locale and translated captions, and
' writes a scrolling banner of whiteboard messages. All data access goes through a late-bound COM
' object that is created for each call, and every call is passed the session's LoginType, LoginID
' and SessionID. The session is state shared with other pages: it holds login identity, language,
' locale, redirect targets and flags. Most click handlers only redirect, while Logout releases
' record locks and marks the agent logged out before abandoning the session.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Imports ADODB



Public Class AssetConsole
    Inherits System.Web.UI.Page


    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here

        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' Contact logins are sent to their own console page, and Response.Redirect with one
        ' argument ends the response.
        If Session.Item("LoginType") = "Contact" Or Session.Item("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        If Not IsNothing(Session("LCID")) Then
            ' An LCID of 0 is skipped, which leaves the default locale in place. A nonzero value
            ' sets the culture used for date and number formatting in this session.
            If Session("LCID") <> 0 Then
                Session.LCID = CInt(Session("LCID"))
            End If
        End If


        ErrorMessage.Text = ""
        'Check Physical Permissions
        If CheckPermissions(Replace(Session.Item("LoginID"), "'", "''"), "Read", "Asset") = False Then
            Response.Redirect(Session.Item("ConsolePage"))
        End If

        ' Captions are translated only on the first request, because label text set here is kept
        ' in view state across postbacks.
        If Session.Item("Language") <> "English" And Me.Page.IsPostBack = False Then
            Translate()
        End If

        If IsNothing(Session.Item("CurrentGroupNumber")) Then
            Session.Add("CurrentGroupNumber", 0)
        End If


        ' Builds an unpadded "year-month-day hour:minute" string and drops the seconds. For
        ' example, a year Y, month 3, day 5 and time 9:07 gives "Y-3-5 9:7". The criteria below
        ' compare PostingDate against this string.
        Dim sDate As String = Year(Session("LastLoginTime")) & "-" & Month(Session("LastLoginTime")) & "-" & Day(Session("LastLoginTime")) & " " & Hour(Session("LastLoginTime")) & ":" & Minute(Session("LastLoginTime"))
        Dim MessageString As String

        Dim SQL As String
        Dim AccessObject As Object
        AccessObject = CreateObject("EasyAccess.biz")
        Dim r2 As ADODB.Recordset
        ' Fetches at most 999 whiteboard rows, newest first. It returns every broadcast message
        ' plus the messages addressed to this login that were posted after its last login.
        r2 = AccessObject.EAGet("WhiteBoard", "*", "Status = 'Broadcast Message' Or (Status = '" & Replace(Session.Item("LoginID"), "'", "''") & "' And PostingDate >'" & sDate & "')", 999, "PostingDate Desc", Session("LoginType"), Session.Item("LoginID"), Session.SessionID)

        If Not r2.EOF Then
            r2.MoveFirst()
        Else
            ' With no rows, the banner text becomes a single space and the loop below does not
            ' run.
            MessageString = " "
        End If

        Do While Not r2.EOF

            ' MessageString starts as Nothing, and Len of Nothing is 0, so the first message is
            ' taken as it is. Later messages are joined with a run of dots, so "A" then "B"
            ' becomes "A...............B".
            If Len(MessageString) < 1 Then
                MessageString = r2.Fields.Item("Message").Value
            Else
                MessageString = MessageString & "..............." & r2.Fields.Item("Message").Value
            End If
            r2.MoveNext()
        Loop
        r2.Close()
        AccessObject = Nothing

        Dim RunningTextString As String
        ' The message text is HTML-encoded before it is placed in the marquee. Mouse-over sets the
        ' scroll speed to 0 and mouse-out sets it to 4.
        RunningTextString = "<html><MARQUEE onMouseover=""this.scrollAmount=0"" onMouseout=""this.scrollAmount=4"" style=""FONT-SIZE: 8pt; Z-INDEX: 165; TOP: 288px;  LEFT: 40px; WIDTH: 720px; COLOR: darkblue; FONT-FAMILY: Microsoft Sans Serif; POSITION: absolute; HEIGHT: 10px;"" scrollAmount=""1"" scrollDelay=""150"" direction=""left"" behavior=""scroll"" loop=""1"" height=""10""><b>" & Server.HtmlEncode(MessageString) & "</b></MARQUEE></html>"

        Response.Write(RunningTextString)

        'Catch any redirecting page
        If Session("LoggedIn") Is Nothing Then
            ' A missing LoggedIn value means the session has expired, so the login page is told to
            ' report a timeout.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        ' GoToPage is a one-shot target. It is removed before redirecting so the next load does
        ' not redirect again.
        If Not IsNothing(Session("GoToPage")) Then
            Dim ReturnTo As String
            ReturnTo = Session("GoToPage")
            Session.Remove("GoToPage")
            Response.Redirect(ReturnTo)
        Else
            Session.Remove("GoToPage")
        End If

        'PRIVACY
        'Catch users who are not logged in and who are not sent here from the login screen
        If StillLoggedIn() = False Then
            ' This check compares the agent's stored status, not just the session, so a login
            ' marked "Logged Out" elsewhere is sent back to the login page.
            Response.Redirect("Login.aspx")
        End If
    
        ' The referrer is recorded only on the first GET, so postbacks to this page do not
        ' overwrite the page that linked here.
        If Not Page.IsPostBack And Not IsNothing(Request.UrlReferrer) Then
            Session.Remove("LastPage")
            Session.Add("LastPage", Request.UrlReferrer.ToString())
        End If

        Session.Remove("InitialLoad")
        Session.Add("InitialLoad", "False")

        If Not Page.IsPostBack Then
            'Clear out the console search session variable on load
            Session.Remove("ConsoleSearchCriteria")
            ' Each fresh load resets the console search criteria to "Incidents".
            Session.Add("ConsoleSearchCriteria", "Incidents")
        End If

        'Catch any redirecting page
        If Not IsNothing(Session("GoToPage")) Then
            Dim ReturnTo As String
            ReturnTo = Session("GoToPage")
            Session.Remove("GoToPage")
            Response.Redirect(ReturnTo)
        Else
            Session.Remove("GoToPage")
        End If

        Dim RS2 As ADODB.Recordset
        RS2 = New ADODB.Recordset
        Exit Sub
' After a trapped error, users who have timed out or logged out are still sent to the login page.
' Otherwise the error is ignored and the page renders.
ErrorHandler:
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        If StillLoggedIn() = False Then
            Response.Redirect("Login.aspx")
        End If

    End Sub

    ''' <summary>
    ''' Each caption is looked up in application state under the session language plus a space plus
    ''' the English phrase. For example, with Language "French", HelpLink gets the value stored
    ''' under "French Help". A missing key yields Nothing for that caption.
    ''' </summary>
    Private Sub Translate()

        ManagementConsole.Text = Application.Item(Session.Item("Language") & " Main Console")
        HelpLink.Text = Application.Item(Session.Item("Language") & " Help")
        ChangeSettings.Text = Application.Item(Session.Item("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session.Item("Language") & " Change My Password")
        Logout.Text = Application.Item(Session.Item("Language") & " Logout")
        Assets.Text = Application.Item(Session.Item("Language") & " Manage your Assets")
        Components.Text = Application.Item(Session.Item("Language") & " Manage your Components")
        ManageSoftware.Text = Application.Item(Session.Item("Language") & " Manage Software & Licenses")
        Label1.Text = Application.Item(Session.Item("Language") & " Asset Management Console")
        Label9.Text = Application.Item(Session.Item("Language") & " Late Breaking News...")

    End Sub

    Private Sub Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ComponentSearch.aspx")
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click


        ' Resume Next lets each logout step run even if an earlier one fails, so the session is
        ' still abandoned and the redirect still happens.
        If Session.Item("Tracing") = "False" Then On Error Resume Next

        'Unlock the Agent Record
        Dim Temp, AccessObject As Object, Criteria As String
        ' Deletes every record lock owned by this login, which releases records it left open for
        ' editing.
        Criteria = "LockOwner = '" & Replace(Session.Item("LoginID"), "'", "''") & "'"
        AccessObject = CreateObject("EasyAccess.biz")
        Temp = AccessObject.EADelete("RecordLock", Criteria, Session("LoginType"), Session.Item("LoginID"), Session.SessionID)
        AccessObject = Nothing

        Dim SaveTo As String
        SaveTo = Replace(Session.Item("LoginID"), "'", "''")
        Dim RequestedStatus As String


        'Set Agent To Logged Out Status
        Dim AccessObject2 As Object
        AccessObject2 = CreateObject("EasyAccess.biz")
        ' Writes "Logged Out", the same status value that StillLoggedIn treats as not logged in.
        Temp = AccessObject2.SaveAgentStatus(SaveTo, "Logged Out", Session("LoginType"), Session.Item("LoginID"), Session.SessionID)
        AccessObject2 = Nothing

        ' The session is abandoned before the redirect, so the login page starts with fresh
        ' session state.
        Session.Abandon()
        Response.Redirect("Login.aspx")


        Exit Sub
ErrorHandler:


    End Sub

    ''' <summary>
    ''' Returns True only when a status row exists for the login and its Status is not "Logged Out".
    ''' Agents is searched first and LDAPLogin is searched only if Agents has no row. A trapped
    ''' error leaves the default False.
    ''' </summary>
    Function StillLoggedIn() As Boolean

        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim SaveTo As String
        SaveTo = Replace(Session.Item("LoginID"), "'", "''")

        Dim AccessObject As Object
        AccessObject = CreateObject("EasyAccess.biz")

        Dim LoginRS As ADODB.Recordset
        LoginRS = AccessObject.EAGet("Agents", "Status", "AgentID ='" & SaveTo & "'", 1, "AgentID Asc", Session("LoginType"), Session.Item("LoginID"), Session.SessionID)

        ' No agent row means the login may be an LDAP user. The first recordset is closed and a
        ' new access object is created before the second query.
        If LoginRS.EOF Then
            StillLoggedIn = False
            LoginRS.Close()
            AccessObject = Nothing

            'Try the LDAP Table
            AccessObject = CreateObject("EasyAccess.biz")
            LoginRS = AccessObject.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & SaveTo & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session.Item("LoginID"), Session.SessionID)

            If LoginRS.EOF Then
                StillLoggedIn = False
            ElseIf LoginRS.Fields.Item("Status").Value = "Logged Out" Then
                StillLoggedIn = False
            Else
                StillLoggedIn = True
            End If

        Else
            LoginRS.MoveFirst()
            ' A null Status in the agent row counts as logged out.
            If IsDBNull(LoginRS.Fields.Item("Status").Value) Then
                StillLoggedIn = False
            ElseIf LoginRS.Fields.Item("Status").Value = "Logged Out" Then
                StillLoggedIn = False
            Else
                StillLoggedIn = True
            End If
        End If
        LoginRS.Close()
        AccessObject = Nothing

        Exit Function
ErrorHandler:
    End Function

    Private Sub Assets_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Assets.Click
        Response.Redirect("AssetSearch.aspx")
    End Sub
    Private Sub ChangeProfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        Response.Redirect("ChangePassword.aspx")
    End Sub


    ''' <summary>
    ''' Leaves a "True" flag in the session for the search page, then redirects there.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Response.Redirect("Search.aspx")
    End Sub

    ''' <summary>
    ''' Same pattern as above, but with the Priority1Redirect flag.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Response.Redirect("Search.aspx")
    End Sub
    ''' <summary>
    ''' Flags the incident page to start a new incident instead of opening an existing one.
    ''' </summary>
    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")

    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub Asset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Asset.aspx")
    End Sub

    Private Sub Components_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Components.Click
        Response.Redirect("ComponentSearch.aspx")
    End Sub
    Private Sub ImageButton2_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton2.Click
        Response.Redirect("AssetSearch.aspx")
    End Sub

    Private Sub ImageButton1_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton1.Click
        Response.Redirect("ComponentSearch.aspx")
    End Sub


    Private Sub ManageSoftware_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManageSoftware.Click
        Response.Redirect("SoftwareSearch.aspx")
    End Sub

    Private Sub ManageSoftwareImageButton_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ManageSoftwareImageButton.Click
        Response.Redirect("SoftwareSearch.aspx")
    End Sub

    Private Sub ManagementConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManagementConsole.Click

        ' Returns to whichever console page the session holds for this login.
        Response.Redirect(Session("ConsolePage"))
    End Sub

    Private Sub ManageComplianceImageButton_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        Response.Redirect("SoftwareCompliance.aspx")
    End Sub

    Private Sub Hardware_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("AssetSearch.aspx")
    End Sub

    Private Sub Software_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("SoftwareSearch.aspx")
    End Sub

    ''' <summary>
    ''' LDAP logins are checked under the shared role names "LDAP-Agent" or "LDAP-Contact" rather
    ''' than their own ID. If an error is trapped, the result stays False, and Page_Load then
    ''' redirects the user away from this page.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Session("LoginType") = "LDAP-Agent" Then AgentID = "LDAP-Agent"

        If Session("LoginType") = "LDAP-Contact" Then AgentID = "LDAP-Contact"


        Dim PermissionAllowed As Boolean

        Dim AccessObject As Object
        AccessObject = CreateObject("EasyAccess.biz")
        PermissionAllowed = AccessObject.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session.Item("LoginID"), Session.SessionID)
        AccessObject = Nothing
        CheckPermissions = PermissionAllowed

        Exit Function
ErrorHandler:

    End Function

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub
End Class
