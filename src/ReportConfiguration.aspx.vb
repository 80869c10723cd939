Imports System.Web.UI.WebControls
Partial Class ReportConfiguration
    Inherits System.Web.UI.Page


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

        Dim ReportsURL As String

        ' Right takes the last character of the session value, and a backslash is appended only
        ' when it is missing, so "C:\Reports" becomes "C:\Reports\" while "C:\Reports\" stays as
        ' it is.
        If Microsoft.VisualBasic.Right(Session.Item("ReportsURL"), 1) <> "\" Then
            ReportsURL = Session.Item("ReportsURL") & "\"
        Else
            ReportsURL = Session.Item("ReportsURL")
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Runs on every request. It turns away contact logins, missing sessions and agents marked
    ''' logged out. On the first request it fills the form from row 1 of ReportSettings. When
    ''' Session("Tracing") is "False", any runtime error jumps to ErrorHandler; otherwise errors are
    ''' raised normally.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Put user code to initialize the page here


        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        'if user logged in with contact type login then do not allow access to this page
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            ' Contact and LDAP-Contact logins are sent to their console page before any settings
            ' are read.
            Response.Redirect(Session("ConsolePage"))
        End If

        ' A stored LCID of 0 is skipped, so the session keeps its current culture; any other value
        ' sets the culture used for formatting in this request.
        If Not IsNothing(Session("LCID")) Then
            If Session("LCID") <> 0 Then
                Session.LCID = CInt(Session("LCID"))
            End If
        End If
        'initialize error label to null
        ErrorMessage.Text = ""

        'if not logged in then do not allow access to this page
        If Session("LoggedIn") Is Nothing Then
            ' A missing LoggedIn entry means the session expired or was never started, and
            ' Response.Redirect ends the request here.
            Response.Redirect("Login.aspx?SessionTimeout=True")

        End If
        ' GoToPage is a one-shot redirect target. It is removed before redirecting so the next
        ' request does not bounce again.
        If Not IsNothing(Session("GoToPage")) Then
            Dim GoToPage As String
            GoToPage = CStr(Session.Item("GoToPage"))
            Session.Remove("GoToPage")
            Response.Redirect(GoToPage)
        Else : Session.Remove("GoToPage")
        End If

        ' StillLoggedIn checks the Status stored in the database. LDAP-Agent logins are let
        ' through even when that check returns False.
        If StillLoggedIn() = False And Session("LoginType") <> "LDAP-Agent" Then
            Response.Redirect("Login.aspx")
        End If
        ' Only a first GET records the referring URL, so postbacks from this page do not overwrite
        ' LastPage with the page itself.
        If Page.IsPostBack = False And Not IsNothing(Request.UrlReferrer) Then
            Session.Remove("LastPage")
            Session.Add("LastPage", (Request.UrlReferrer.ToString))
        End If
        ' Session.Add fails if the key already exists, so each value here is removed first and
        ' then added.
        Session.Remove("InitialLoad")
        Session.Add("InitialLoad", "False")
        Dim StartNewIncident As LinkButton
        StartNewIncident = New LinkButton
        StartNewIncident.Text = "Start New Incident"
        ' The console search mode is reset to "Incidents" only when the page is first requested.
        If Page.IsPostBack = False Then
            Session.Remove("ConsoleSearchCriteria")
            Session.Add("ConsoleSearchCriteria", "Incidents")
        Else
        End If
        If Not IsNothing(Session("GoToPage")) Then
            Dim GoToPage As String
            GoToPage = CStr(Session.Item("GoToPage"))
            Session.Remove("GoToPage")
            Response.Redirect(GoToPage)
        Else : Session.Remove("GoToPage")
        End If
        ' Settings are read only on the first request so that values typed by the user survive
        ' postbacks such as SaveSettings.
        If Page.IsPostBack = False Then
            Dim Rec As New ADODB.Recordset
            Dim EasyAccess As Object
            EasyAccess = CreateObject("EasyAccess.biz")
            ' Asks the business object for all columns of the row with ReportSettingsID 1, passing
            ' the login context with the call. An empty recordset leaves the text boxes blank.
            Rec = EasyAccess.EAGet("ReportSettings", "*", "ReportSettingsID = 1", 1, "ReportSettingsID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Rec.EOF = False Then

                If Not IsDBNull(Rec.Fields("ReportServerName").Value) Then
                    ReportServerName.Text = CStr(Rec.Fields("ReportServerName").Value)
                End If
                If Not IsDBNull(Rec.Fields("ReportDBLoginID").Value) Then
                    ReportDBLoginID.Text = CStr(Rec.Fields("ReportDBLoginID").Value)
                End If

                ' The stored password is never put into a text box. It is kept in session so
                ' SaveSettings can reuse it when the password box is left empty. A null password
                ' is stored as "".
                If Not IsDBNull(Rec.Fields("ReportDBLoginIDPassword").Value) Then
                    Session.Remove("ReportDBLoginIDPassword")
                    Session.Add("ReportDBLoginIDPassword", Rec.Fields("ReportDBLoginIDPassword").Value)
                Else
                    Session.Remove("ReportDBLoginIDPassword")
                    Session.Add("ReportDBLoginIDPassword", "")
                End If
                If Not IsDBNull(Rec.Fields("ReportPath").Value) Then
                    ReportsURL.Text = CStr(Rec.Fields("ReportPath").Value)
                End If
            End If
            ' Closing and releasing happen only when no error occurred, because an error jumps
            ' straight past them to ErrorHandler.
            Rec.Close()
            EasyAccess = Nothing
        End If
' Reached by falling through with Err.Number 0 or through On Error. Response.Redirect raises
' ThreadAbortException, which is excluded so that redirects are not reported as load failures.
ErrorHandler:
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            ' Saving is disabled when loading fails. The message is a client-side VBScript MsgBox
            ' rendered through the ErrorMessage label, titled from Session("MsgBoxTitle").
            SaveSettings.Enabled = False
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  ""The report settings could not be loaded."", vbExclamation, """ & Session("MsgBoxTitle") & """</script>"
        End If

        Exit Sub
    End Sub

    ''' <summary>
    ''' Non-administrators get an inline script message and stay on the page; administrators are
    ''' sent to agent login maintenance.
    ''' </summary>
    Private Sub Administrator_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not IsAdmin() Then
            Response.Write("<script language=""vbscript"">MsgBox(""You must be an Administrator to view this page."")</script>")
            Exit Sub
        Else
            Response.Redirect("AgentLogins.aspx") ' redirect to agent logins for maintenance

        End If

    End Sub
    ''' <summary>
    ''' Returns whatever CheckAdminPermission reports for the current LoginID. If an error occurs
    ''' while Tracing is "False", the result was never assigned and the function returns False.
    ''' </summary>
    Function IsAdmin() As Boolean
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim CurrentUser As String
        CurrentUser = Session("LoginID")
        Dim UserPermission As Boolean

        Dim objBiz As Object = CreateObject("EasyAccess.biz")
        UserPermission = objBiz.CheckAdminPermission(CurrentUser, Session("LoginType"), Session("LoginID"), Session.SessionID)
        IsAdmin = UserPermission
        objBiz = Nothing
ErrorHandler:
    End Function

    Private Sub Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ComponentSearch.aspx")

    End Sub
    ''' <summary>
    ''' Opens the session's ReportsURL in a new browser window by writing a script block into the
    ''' response, instead of navigating away from this page.
    ''' </summary>
    Private Sub Reports_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")

        End If
        Dim URL As String = Session("ReportsURL")

        Response.Write("<script language='JavaScript'>" & vbLf)
        Response.Write("window.open('" & URL & "')" & vbLf)
        Response.Write("</script>" & vbLf)


ErrorHandler:
        Exit Sub
    End Sub
    ''' <summary>
    ''' The session is abandoned before the redirect, so Login.aspx starts without any of this
    ''' session's values.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Session.Abandon()
        Response.Redirect("Login.aspx")

        Exit Sub
ErrorHandler:
    End Sub
    ''' <summary>
    ''' Returns True only when a Status row is found and it is not "Logged Out". The Agents table is
    ''' checked first, then the LDAPLogin table when no agent matches. If an error occurs while
    ''' Tracing is "False", the function returns False.
    ''' </summary>
    Function StillLoggedIn() As Boolean

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim CurrentUser As String
        ' Single quotes are doubled so the ID stays inside the quoted filter literal; for example,
        ' ab'c becomes ab''c.
        CurrentUser = Replace(Session("LoginID"), "'", "''")
        Dim Rec As ADODB.Recordset
        Dim objBiz As Object = CreateObject("EasyAccess.biz")
        Rec = objBiz.EAGet("Agents", "Status", "AgentID ='" & CurrentUser & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Rec.EOF = True Then
            StillLoggedIn = False
            Rec.Close()
            objBiz = Nothing
            ' A fresh business object is created for the second lookup after the first recordset
            ' is closed.
            objBiz = CreateObject("EasyAccess.biz")
            Rec = objBiz.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & CurrentUser & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Rec.EOF = True Then
                StillLoggedIn = False
            Else
                ' In the LDAP branch a null Status counts as logged in, whereas in the agent
                ' branch below a null Status counts as logged out.
                If Not IsDBNull(Rec.Fields("Status").Value) AndAlso Rec.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If

            End If
        Else
            ' The cursor is moved to the first matching row before Status is read.
            Rec.MoveFirst()
            If IsDBNull(Rec.Fields("Status").Value) Then 'not in database meaning agent logged out
                StillLoggedIn = False
            Else
                If Rec.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If

            End If
        End If
        ' Both branches reach these lines with Rec holding an open recordset: the agent one, or
        ' the LDAP one after the first was closed.
        Rec.Close()
        objBiz = Nothing

ErrorHandler:
        Exit Function
    End Function

    Private Sub Assets_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("AssetSearch.aspx")

    End Sub

    Private Sub Contacts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ContactSearch.aspx")

    End Sub



    Private Sub Change_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Response.Redirect("ChangeSearch.aspx")

    End Sub

    Private Sub IncidentConfiguration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Agents.aspx")

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("PredefinedApprovals.aspx")

    End Sub

    Private Sub ChangeProfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ChangeProfile.aspx")

    End Sub

    Private Sub ImageButton1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        Response.Redirect("Search.aspx")
    End Sub

    Private Sub Configuration_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        Response.Redirect("Whiteboard.aspx")
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        Response.Redirect("ChangePassword.aspx")
    End Sub

    Private Sub Whiteboard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Whiteboard.aspx")
    End Sub
    ''' <summary>
    ''' Sets the OpenIncidentRedirect flag in session before going to Search.aspx.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Response.Redirect("Search.aspx")

    End Sub
    ''' <summary>
    ''' Sets the Priority1Redirect flag in session before going to Search.aspx.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Response.Redirect("Search.aspx")

    End Sub

    ''' <summary>
    ''' Sets the StartNewIncident flag in session before opening Incident.aspx.
    ''' </summary>
    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
    End Sub

    Private Sub Tasks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("TaskSearch.aspx")

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("PurchaseOrderSearch.aspx")

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("TopologySearch.aspx")

    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ContractSearch.aspx")

    End Sub

    Private Sub Surveys_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("SurveySearch.aspx")

    End Sub
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("TimeSearch.aspx")

    End Sub


    Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("KnowledgebaseSearch.aspx")

    End Sub
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Company.aspx")

    End Sub
    Private Sub Linkbutton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ChangeSearch.aspx")

    End Sub
    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Change.aspx")

    End Sub

    Private Sub LinkButton6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Reminder.aspx")

    End Sub

    Private Sub LinkButton7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Notepad.aspx")

    End Sub


    ''' <summary>
    ''' The console target comes from the session, so it depends on the login type that set
    ''' ConsolePage.
    ''' </summary>
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        Response.Redirect(Session("ConsolePage"))

    End Sub

    Private Sub ReportPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReportPreview.Click
        Response.Redirect("ReportPreview.aspx")

    End Sub

    Private Sub ReportAdministration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReportAdministration.Click
        Response.Redirect("ReportAdministration.aspx")

    End Sub

    ''' <summary>
    ''' Checks that the two password boxes match, builds the column assignments and sends them
    ''' through EAUpdate for row 1. It then refreshes the session copies that other handlers read.
    ''' An error while Tracing is "False" shows a save-failure message.
    ''' </summary>
    Private Sub SaveSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveSettings.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' The untrimmed texts are compared, but the value saved below is trimmed. For example, "
        ' abc " typed in both boxes passes this check and is stored as "abc".
        If ReportDBLoginIDPassword.Text <> PasswordConfirmation.Text Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  ""The Report Password and Confirmation password are not the same. Please retype."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' The array has 256 slots, but only indexes 0 to 4 are filled; the rest stay Nothing.
        Dim Criteria(255) As Object
        Dim ReturnCode As Object
        'Assign Ref parameter
        Dim ReturnVal As Object = 1
        Dim ReportSettingsID As String
        Dim CurrentUser As String
        CurrentUser = Session("LoginID")
        ReportSettingsID = "ReportSettingsID = 1"


        Criteria(0) = "ReportSettingsID = 1"
        ' Each text value has its single quotes doubled and is wrapped in quotes, giving a "Column
        ' = 'value'" string.
        Criteria(1) = "ReportServerName = '" & Replace(ReportServerName.Text, "'", "''") & "'"
        Criteria(2) = "ReportDBLoginID = '" & Replace(ReportDBLoginID.Text, "'", "''") & "'"
        ' There are three cases. A blank box with a stored password reuses the stored one. A typed
        ' password replaces it in both the update and the session. A blank box with nothing stored
        ' writes an empty password.
        If ReportDBLoginIDPassword.Text = "" And Session("ReportDBLoginIDPassword") <> "" Then
            Criteria(3) = "ReportDBLoginIDPassword = '" & Replace(CStr(Session.Item("ReportDBLoginIDPassword")), "'", "''") & "'"
        Else
            If ReportDBLoginIDPassword.Text <> "" Then
                Criteria(3) = "ReportDBLoginIDPassword = '" & Replace(Trim(ReportDBLoginIDPassword.Text), "'", "''") & "'"
                Session.Remove("ReportDBLoginIDPassword")
                Session.Add("ReportDBLoginIDPassword", Trim(ReportDBLoginIDPassword.Text))
            Else
                Criteria(3) = "ReportDBLoginIDPassword = ''"
                Session.Remove("ReportDBLoginIDPassword")
                Session.Add("ReportDBLoginIDPassword", "")
            End If
        End If
        Criteria(4) = "ReportPath = '" & Replace(ReportsURL.Text, "'", "''") & "'"

        'Call object and update the field
        Dim objBiz As Object
        objBiz = CreateObject("EasyAccess.biz")
        ' Call Update function
        ReturnCode = objBiz.EAUpdate(ReturnVal, "ReportSettings", ReportSettingsID, CurrentUser, Criteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objBiz = Nothing
        ' The session copies are refreshed right after EAUpdate without checking ReturnCode; only
        ' a raised error skips them.
        Session.Remove("ReportServerName")
        Session.Add("ReportServerName", ReportServerName.Text)
        Session.Remove("ReportDBLoginID")
        Session.Add("ReportDBLoginID", ReportDBLoginID.Text)
        ' Re-adds the password value already set above, so the session entry is unchanged.
        Dim SavedPassword As Object = Session.Item("ReportDBLoginIDPassword")
        Session.Remove("ReportDBLoginIDPassword")
        Session.Add("ReportDBLoginIDPassword", SavedPassword)
        Session.Remove("ReporsURL")
        ' The new ReportsURL value is what Reports_Click opens on later clicks.
        Session.Add("ReportsURL", ReportsURL.Text)


ErrorHandler:
        ' Reached after a successful save as well, so the message is shown only when an error
        ' number is set.
        If Err.Number <> 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  ""The report settings could not be saved."", vbExclamation, """ & Session("MsgBoxTitle") & """</script>"
        End If

    End Sub

    Private Sub ReportSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReportSelect.Click
        Response.Redirect("ReportSelection.aspx")

    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        Response.Redirect("ChangeProfile.aspx")

    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")

    End Sub

    ''' <summary>
    ''' Button3's Click event is wired here through the Handles clause and opens ReportViewer.aspx.
    ''' </summary>
    Protected Sub Button3_Click1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Response.Redirect("ReportViewer.aspx")

    End Sub
End Class
