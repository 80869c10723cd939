Imports System
Imports System.Drawing
Imports System.Web.UI.WebControls

Public Class LDAPSettings
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    ''' <summary>
    ''' Panel1 gets its background image from the session's PanelImage value on each load when that
    ''' value is present.
    ''' </summary>
    Protected WithEvents Panel1 As System.Web.UI.WebControls.Panel
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents About As System.Web.UI.WebControls.LinkButton
    Protected WithEvents StartNewIncident As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton2 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton1 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents Panel12 As System.Web.UI.WebControls.Panel
    Protected WithEvents FrequentlyAsked As System.Web.UI.WebControls.LinkButton
    Protected WithEvents SiteFeedback As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Panel3 As System.Web.UI.WebControls.Panel
    Protected WithEvents ReportsURLLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents SaveSettings As System.Web.UI.WebControls.Button
    Protected WithEvents ReportServerLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ReportServerHelpLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ReportLoginIDPasswordLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ReportLoginIDPasswordHelpLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' LDAPServer, LDAPUser and Description are filled from the selected LDAPSettings row.
    ''' LDAPUserPassword is never filled with the stored password; its value attribute is only ever
    ''' blanked.
    ''' </summary>
    Protected WithEvents LDAPServer As System.Web.UI.WebControls.TextBox
    Protected WithEvents LDAPUser As System.Web.UI.WebControls.TextBox
    Protected WithEvents LDAPUserPassword As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' DataGrid1 lists every LDAPSettings row. Its columns are rebuilt by BindData, and a click on
    ''' a description cell raises the LDAPSettingsID_Click command that selects a row for editing.
    ''' </summary>
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents NumFoundLabel As System.Web.UI.WebControls.Label
    Protected WithEvents PageLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents Clear As System.Web.UI.WebControls.Button
    Protected WithEvents ConfirmationPassword As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents Description As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' No and Yes are the second step of delete confirmation. They are enabled only after
    ''' DeleteLDAPSetting is pressed, and every reset path disables them again.
    ''' </summary>
    Protected WithEvents No As System.Web.UI.WebControls.Button
    Protected WithEvents Yes As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteLDAPSetting As System.Web.UI.WebControls.Button
    Protected WithEvents Label6 As System.Web.UI.WebControls.Label
    Protected WithEvents AdministratorConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton
    Protected WithEvents GlobalCatalogue As System.Web.UI.WebControls.CheckBox
    Protected WithEvents GlobalCatalogueLabel As System.Web.UI.WebControls.Label

    Private designerPlaceholderDeclaration As System.Object

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub


    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()

        Dim ReportsURLWithBackSlash As String

        ' Appends a backslash only when the session value lacks one. For example, "reports"
        ' becomes "reports\", while "reports\" is kept as it is.
        If Right(Session("ReportsURL"), 1) <> "\" Then
            ReportsURLWithBackSlash = Session("ReportsURL") & "\"
        Else
            ReportsURLWithBackSlash = CStr(Session("ReportsURL"))
        End If

    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Errors jump to the silent handler only when Tracing is exactly "False". With any other
        ' value, or none, errors are raised normally.
        If Session("Tracing") = "False" Then On Error GoTo Error_Handler

        'Starting with Release 10 - LDAP Authentication is allowed only for Agents only.
        'Contacts and LDAP-Contacts are not allowed to use the LDAP Authentication that is a part of the Settings - LDAP Settings.

        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ' Applies the user's stored locale to the session so that later formatting follows it.
        If Not IsNothing(Session("LCID")) And Session("LCID") <> 0 Then
            Session.LCID = CInt(Session("LCID"))
        End If

        ' A missing LoggedIn value means the session has expired, so the user is sent to log in
        ' again with the timeout flag.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim OpenIncident As LinkButton

        ' GoToPage is a one-shot redirect request. It is read, removed and then followed, so it
        ' fires only once.
        If Not IsNothing(Session("GoToPage")) Then
            Dim SendToPage As String
            SendToPage = Session("GoToPage")
            Session.Remove("GoToPage")
            Response.Redirect(SendToPage)
        Else
            Session.Remove("GoToPage")
        End If

        ' Both conditions must hold. An LDAP-Agent is never sent back to login here, whatever
        ' StillLoggedIn returns.
        If StillLoggedIn() = False And Session("LoginType") <> "LDAP-Agent" Then
            Response.Redirect("Login.aspx")
        End If

        ' The referrer is stored as LastPage only on a first GET, so postbacks from this page do
        ' not overwrite it.
        If Not (Me.Page.IsPostBack) And Not IsNothing(Request.UrlReferrer) Then
            Session.Remove("LastPage")
            Session.Add("LastPage", Request.UrlReferrer.ToString())
        End If

        If Not IsNothing(Session("PanelImage")) Then
            Me.Panel1.BackImageUrl = Session("PanelImage")
        End If

        Session.Remove("InitialLoad")
        Session.Add("InitialLoad", "False")

        OpenIncident = New LinkButton
        OpenIncident.Text = "Start New Incident"

        If (Not (Page.IsPostBack)) Then
            Session.Remove("ConsoleSearchCriteria")
            Session.Add("ConsoleSearchCriteria", "Incidents")
        End If

        ' GoToPage is checked again after InitialLoad and ConsoleSearchCriteria are set, so a
        ' request placed by then is still followed.
        If Not IsNothing(Session("GoToPage")) Then
            Dim SendToPage As String
            SendToPage = Session("GoToPage")
            Session.Remove("GoToPage")
            Response.Redirect(SendToPage)
        Else
            Session.Remove("GoToPage")
        End If

        ' RecordLockLDAPSettingsID is set by DataGrid1_Click, which then redirects. The resulting
        ' GET is not a postback, so this branch loads the selected row into the form. Edits posted
        ' later are not overwritten.
        If Not IsNothing(Session("RecordLockLDAPSettingsID")) And Not (Page.IsPostBack) Then
            Dim rs As New ADODB.Recordset
            Dim EA_Object

            EA_Object = CreateObject("EasyAccess.biz")
            ' The selection key is matched against LDAPTarget, with single quotes doubled so they
            ' stay inside the SQL literal.
            rs = EA_Object.EAGet("LDAPSettings", "*", "LDAPTarget = '" & Replace(CStr(Session("RecordLockLDAPSettingsID")), "'", "''") & "'", 1, "LDAPTarget Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs.EOF = False Then
                If Not IsDBNull(rs.Fields("LDAPServer").Value) Then
                    Me.LDAPServer.Text = rs.Fields("LDAPServer").Value
                    If Len(Me.LDAPServer.Text) > 5 Then
                        If UCase(Microsoft.VisualBasic.Left(Me.LDAPServer.Text, 5)) = "GC://" Then
                            Me.GlobalCatalogue.Checked = True
                        Else
                            Me.GlobalCatalogue.Checked = False
                        End If
                    End If
                End If
                If Not IsDBNull(rs.Fields("LDAPUser").Value) Then
                    Me.LDAPUser.Text = rs.Fields("LDAPUser").Value
                End If
                If Not IsDBNull(rs.Fields("LDAPTarget").Value) Then
                    Me.Description.Text = rs.Fields("LDAPTarget").Value
                End If
                ' The stored password is kept in the session rather than in the form. SaveSettings
                ' can then keep it when the password box is left blank.
                If Not IsDBNull(rs.Fields("LDAPPassword").Value) Then
                    Session.Remove("RecordLockLDAPPassword")
                    Session.Add("RecordLockLDAPPassword", rs.Fields("LDAPPassword").Value)
                Else
                    Session.Remove("RecordLockLDAPPassword")
                    Me.LDAPUserPassword.Attributes("value") = ""
                End If
            End If
            rs.Close()
            EA_Object = Nothing
            ' A loaded record switches the page into modify mode, and only in this mode is Delete
            ' enabled.
            Me.SaveSettings.Text = "Modify Settings"
            Me.DeleteLDAPSetting.Enabled = True
        Else
            ' With no record selected, or on a postback, the page is in new-entry mode with
            ' deletion disabled.
            Me.SaveSettings.Text = "Save Settings"
            Me.DeleteLDAPSetting.Text = "Delete LDAP Setting"
            Me.DeleteLDAPSetting.Enabled = False
            Me.Yes.Enabled = False
            Me.No.Enabled = False
        End If

        ' The saved page index is restored before BindData, so the grid reopens on the page the
        ' user last viewed.
        If Not IsNothing(Session("LDAPSettingsPageIndex")) Then
            DataGrid1.CurrentPageIndex = CInt(Session("LDAPSettingsPageIndex"))
        End If
        BindData()

        ' HighlightedLDAPSettingsID holds the row's position within the current page, not a key.
        ' It is cleared on paging so it cannot point at a row on a different page.
        If Not IsNothing(Session("HighlightedLDAPSettingsID")) Then
            DataGrid1.SelectedIndex = CInt(Session("HighlightedLDAPSettingsID"))
            DataGrid1.SelectedItem.BackColor = Color.Gray
            DataGrid1.SelectedItem.ForeColor = Color.White
        End If

' Both the normal path and the handler leave through this label. Errors are therefore swallowed
' without any message to the user.
Error_Handler_Exit:
        On Error Resume Next
        Exit Sub

Error_Handler:
        Resume Error_Handler_Exit

    End Sub

    ''' <summary>
    ''' Returns the component's admin check converted with CBool. If any step fails, the function
    ''' exits without assigning a value and returns False.
    ''' </summary>
    Function IsAdmin() As Boolean
        On Error GoTo Error_Handler

        ' This local Response holds the component result and hides the page's Response object
        ' inside this function.
        Dim EA_Object, Response As Object
        Dim ADMIN_Permission As String
        Dim AdminFromComponent As Boolean

        ADMIN_Permission = Session("LoginID")
        EA_Object = CreateObject("EasyAccess.biz")
        Response = EA_Object.CheckAdminPermission(ADMIN_Permission, Session("LoginType"), Session("LoginID"), Session.SessionID)
        AdminFromComponent = CBool(Response)
        IsAdmin = AdminFromComponent
        EA_Object = Nothing

Error_Handler_Exit:
        On Error Resume Next
        Exit Function

Error_Handler:
        Resume Error_Handler_Exit

    End Function

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then On Error GoTo Error_Handler

        Session.Abandon()
        Response.Redirect("Login.aspx")

Error_Handler_Exit:
        On Error Resume Next
        Exit Sub

Error_Handler:
        Resume Error_Handler_Exit

    End Sub

    ''' <summary>
    ''' Looks the login ID up first in Agents and then, if no row is found there, in LDAPLogin. A
    ''' Status of "Logged Out" means logged out. Any other non-null status counts as logged in.
    ''' </summary>
    Function StillLoggedIn() As Boolean
        If Session("Tracing") = "False" Then On Error GoTo Error_Handler

        Dim rs3 As ADODB.Recordset
        Dim EA_Object
        Dim AgentID As String

        ' Single quotes are doubled once here, and the escaped ID is reused in both queries.
        AgentID = Replace(Session("LoginID"), "'", "''")
        EA_Object = CreateObject("EasyAccess.biz")
        rs3 = EA_Object.EAGet("Agents", "Status", "AgentID ='" & AgentID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' No Agents row was found, so the login may belong to an LDAP agent. The first recordset
        ' is closed before the second query reuses the variable.
        If rs3.EOF = True Then
            StillLoggedIn = False
            rs3.Close()
            EA_Object = Nothing
            'Check to see if it is an LDAP-Agent
            EA_Object = CreateObject("EasyAccess.biz")
            rs3 = EA_Object.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & AgentID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs3.EOF = True Then
                StillLoggedIn = False
            Else
                ' In LDAPLogin a null Status counts as logged in, because only an explicit "Logged
                ' Out" returns False. In Agents, a null Status counts as logged out.
                If Not IsDBNull(rs3.Fields("Status").Value) AndAlso rs3.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        Else
            rs3.MoveFirst()
            If IsDBNull(rs3.Fields("Status").Value) Then
                StillLoggedIn = False
            Else
                If rs3.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        End If
        ' Whichever table answered, the recordset held in rs3 is closed here.
        rs3.Close()
        EA_Object = Nothing

Error_Handler_Exit:
        On Error Resume Next
        Exit Function

Error_Handler:
        Resume Error_Handler_Exit

    End Function

    Private Sub ChangeProfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        Response.Redirect("ChangePassword.aspx")
    End Sub

    Private Sub Whiteboard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Whiteboard.aspx")
    End Sub

    ''' <summary>
    ''' Sets a session flag before going to Search.aspx, so that page can tell how it was reached.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Response.Redirect("Search.aspx")
    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Response.Redirect("Search.aspx")
    End Sub

    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        Response.Redirect(Session("ConsolePage"))
    End Sub

    ''' <summary>
    ''' Validation runs before any database work, and each failure writes a client-side VBScript
    ''' message box and stops. After a successful save or update, the form and selection are reset
    ''' and the page reloads in new-entry mode.
    ''' </summary>
    Private Sub SaveSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveSettings.Click
        If Session("Tracing") = "False" Then On Error GoTo Error_Handler

        ' Only the first four slots are filled: server, user, password and target. The whole array
        ' is passed to EAUpdate.
        Dim EAUpdateInstruction(255) As Object

        If Trim(Me.LDAPServer.Text) = "" Then
            Response.Write("<script language=""vbscript"">MsgBox(""Please enter the LDAP Server."")</script>")
            Exit Sub
        End If
        If Trim(Me.LDAPUser.Text) = "" Then
            Response.Write("<script language=""vbscript"">MsgBox(""Please enter the LDAP User Name."")</script>")
            Exit Sub
        End If
        ' The passwords are compared exactly, with no trimming, so a trailing space counts as a
        ' difference.
        If Me.LDAPUserPassword.Text <> Me.ConfirmationPassword.Text Then
            Response.Write("<script language=""vbscript"">MsgBox(""The LDAP User Password is different than the Confirmation Password. Please re-type the Passwords."")</script>")
            Exit Sub
        End If

        Dim Status As String = Session("LoginID")

        Dim rs As ADODB.Recordset
        Dim EA_Object, EA_ObjectForLDAPSettings, RSetLDAPSettings, RecordLock As Object

        If Me.GlobalCatalogue.Checked = True Then
            If Len(Me.LDAPServer.Text) > 5 Then
                If Microsoft.VisualBasic.Left(Me.LDAPServer.Text, 5) = "GC://" Then
                    EAUpdateInstruction(0) = "LDAPServer = '" & Replace(Me.LDAPServer.Text, "'", "''") & "'"
                Else
                    EAUpdateInstruction(0) = "LDAPServer = 'GC://" & Replace(Me.LDAPServer.Text, "'", "''") & "'"
                End If
            Else
                EAUpdateInstruction(0) = "LDAPServer = 'GC://" & Replace(Me.LDAPServer.Text, "'", "''") & "'"
            End If
        Else
            EAUpdateInstruction(0) = "LDAPServer = '" & Replace(Replace(Me.LDAPServer.Text, "GC://", ""), "'", "''") & "'"
        End If
        EAUpdateInstruction(1) = "LDAPUser = '" & Replace(Me.LDAPUser.Text, "'", "''") & "'"
        'A blank password keeps the stored one when modifying a setting.
        Dim LDAPPasswordToSave As String = Me.LDAPUserPassword.Text
        ' When modifying a record, a blank password box falls back to the password cached at load
        ' time. It uses the fallback only when both the selection and the cached password exist.
        If Me.LDAPUserPassword.Text = "" And Not IsNothing(Session("RecordLockLDAPSettingsID")) And Not IsNothing(Session("RecordLockLDAPPassword")) Then
            LDAPPasswordToSave = CStr(Session("RecordLockLDAPPassword"))
        End If
        EAUpdateInstruction(2) = "LDAPPassword = '" & Replace(LDAPPasswordToSave, "'", "''") & "'"
        EAUpdateInstruction(3) = "LDAPTarget = '" & Replace(Me.Description.Text, "'", "''") & "'"

        ' With no row selected, a new row is inserted. Otherwise the selected row is updated
        ' through EAUpdate.
        If IsNothing(Session("RecordLockLDAPSettingsID")) Then
            EA_ObjectForLDAPSettings = CreateObject("EasyAccess.biz")
            RSetLDAPSettings = EA_ObjectForLDAPSettings.EASQL("Insert into LDAPSettings (LDAPTarget, LDAPServer, LDAPUser, LDAPPassword) values ('" & Replace(Me.Description.Text, "'", "''") & "', " & Mid(CStr(EAUpdateInstruction(0)), 14) & ", '" & Replace(Me.LDAPUser.Text, "'", "''") & "', '" & Replace(Me.LDAPUserPassword.Text, "'", "''") & "')", Session("LoginType"), Session("LoginID"), Session.SessionID)
            EA_ObjectForLDAPSettings = Nothing
        Else
            ' The update is keyed on the LDAPTarget that was selected. Instruction 3 can give the
            ' row a new LDAPTarget in the same call.
            RecordLock = Session("RecordLockLDAPSettingsID")
            Dim LDAPSettingsKey As String
            LDAPSettingsKey = "LDAPTarget ='" & Replace(CStr(Session("RecordLockLDAPSettingsID")), "'", "''") & "'"
            EA_ObjectForLDAPSettings = CreateObject("EasyAccess.biz")
            RSetLDAPSettings = EA_ObjectForLDAPSettings.EAUpdate(RecordLock, "LDAPSettings", LDAPSettingsKey, Status, EAUpdateInstruction, Session("LoginType"), Session("LoginID"), Session.SessionID)
            EA_ObjectForLDAPSettings = Nothing
        End If

        ' The form, the buttons and the session selection are cleared, so the next load does not
        ' reopen the edited row.
        Me.LDAPServer.Text = ""
        Me.LDAPUser.Text = ""
        Me.LDAPUserPassword.Attributes("value") = ""
        Me.ConfirmationPassword.Attributes("value") = ""
        Me.DeleteLDAPSetting.Text = "Delete LDAP Setting"
        Me.DeleteLDAPSetting.Enabled = False
        Me.Yes.Enabled = False
        Me.No.Enabled = False
        Me.SaveSettings.Text = "Save Settings"

        Session.Remove("LDAPSettingsPageIndex")
        Session.Remove("RecordLockLDAPSettingsID")
        Session.Remove("HighlightedLDAPSettingsID")
        DataGrid1.CurrentPageIndex = 0

        ' The first setting in ascending LDAPTarget order is copied into the session keys
        ' LDAPServer, LDAPUser, LDAPPassword and LDAPDescription. If the table is empty, those
        ' keys keep their previous values.
        EA_Object = CreateObject("EasyAccess.biz")
        rs = EA_Object.EAGet("LDAPSettings", "*", "1=1", 1, "LDAPTarget Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If rs.EOF = True Then
            rs.Close()
            EA_Object = Nothing
        Else
            rs.MoveFirst()
            Session.Remove("LDAPServer")
            Session.Add("LDAPServer", Trim(rs.Fields("LDAPServer").Value))
            Session.Remove("LDAPUser")
            Session.Add("LDAPUser", Trim(rs.Fields("LDAPUser").Value))
            Session.Remove("LDAPPassword")
            Session.Add("LDAPPassword", Trim(rs.Fields("LDAPPassword").Value))
            Session.Remove("LDAPDescription")
            Session.Add("LDAPDescription", Trim(rs.Fields("LDAPTarget").Value))
            rs.Close()
            EA_Object = Nothing
        End If

        BindData()
        ' Redirecting produces a fresh GET, so Page_Load runs again without a postback, and with
        ' the selection cleared the form stays empty.
        Response.Redirect("LDAPSettings.aspx")

Error_Handler_Exit:
        On Error Resume Next
        Exit Sub

Error_Handler:
        ' Response.Redirect ends the request by throwing ThreadAbortException. That exception is
        ' filtered out so a successful save does not show the failure message.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            Response.Write("<script language=""vbscript"">MsgBox(""The LDAP Settings could not be saved. Please try again."")</script>")
        End If
        Resume Error_Handler_Exit

    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    ''' <summary>
    ''' The new page index is saved in the session so that the next Page_Load restores it. The
    ''' highlight is dropped because row positions differ between pages.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("LDAPSettingsPageIndex")
        Session.Add("LDAPSettingsPageIndex", DataGrid1.CurrentPageIndex)
        Session.Remove("HighlightedLDAPSettingsID")
        BindData()
    End Sub

    ''' <summary>
    ''' Acts only on the command named by the ButtonColumn in BindData. It stores the row's data
    ''' key, which later queries treat as the LDAPTarget, and the row's position for highlighting.
    ''' </summary>
    Sub DataGrid1_Click(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)
        If e.CommandName = "LDAPSettingsID_Click" Then

            Dim ID As String

            ID = DataGrid1.DataKeys(e.Item.ItemIndex)
            Session.Remove("HighlightedLDAPSettingsID")
            Session.Add("HighlightedLDAPSettingsID", e.Item.ItemIndex)
            Session.Remove("RecordLockLDAPSettingsID")
            Session.Add("RecordLockLDAPSettingsID", ID)
            ' The redirect makes the next request a non-postback GET, which is the only case in
            ' which Page_Load fills the form from the selected row.
            Response.Redirect("LDAPSettings.aspx")

            Exit Sub

        End If

    End Sub

    ''' <summary>
    ''' Fetches every LDAPSettings row in ascending LDAPTarget order, copies the ADODB recordset
    ''' into a DataSet table named "Results", and binds it to DataGrid1. It is called on every load
    ''' and after each change.
    ''' </summary>
    Sub BindData()
        If Session("Tracing") = "False" Then On Error GoTo Error_Handler

        Dim Results As New ADODB.Recordset
        Dim myDataAdapter As OleDb.OleDbDataAdapter
        Dim RSetCount As Object
        Dim FirstRecord, LastRecord As Integer
        Dim myDataSet As DataSet
        Dim EA_Object As Object
        Dim O1 As BoundColumn
        Dim Q1 As BoundColumn
        Dim BC As ButtonColumn

        EA_Object = CreateObject("EasyAccess.biz")
        ' The same row filter "1=1" and ordering are used in SaveSettings. The grid therefore
        ' lists rows in the same order that decides which setting SaveSettings copies to the
        ' session.
        Results = EA_Object.EAGet("LDAPSettings", "*", "1=1", 999, "LDAPTarget Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        RSetCount = Results.RecordCount
        myDataAdapter = New OleDb.OleDbDataAdapter
        myDataSet = New DataSet

        myDataAdapter.Fill(myDataSet, Results, "Results")
        ' The columns are cleared first because BindData runs on every request, and without the
        ' clear each call would add another set of three columns.
        DataGrid1.Columns.Clear()
        BC = New ButtonColumn
        BC.HeaderText = "LDAP Source Description"
        BC.DataTextField = "LDAPTarget"
        ' This command name must match the check in DataGrid1_Click, or clicks on a description do
        ' nothing.
        BC.CommandName = "LDAPSettingsID_Click"
        BC.ItemStyle.ForeColor = Color.Blue
        DataGrid1.Columns.Add(BC)
        Q1 = New BoundColumn
        Q1.HeaderText = "LDAP Server"
        Q1.DataField = "LDAPServer"
        DataGrid1.Columns.Add(Q1)
        O1 = New BoundColumn
        O1.HeaderText = "LDAP User"
        O1.DataField = "LDAPUser"
        DataGrid1.Columns.Add(O1)
        DataGrid1.DataSource = myDataSet.Tables(0)
        DataGrid1.DataBind()

        ' An empty table hides the grid and shows "No Records Found" instead.
        If DataGrid1.Items.Count = 0 Then
            DataGrid1.Visible = False
            NumFoundLabel.Text = "No Records Found"
            PageLabel1.Text = ""

        Else
            DataGrid1.Visible = True

            ' Assumes 20 rows per page. For page index 2, FirstRecord is (3 × 20) − 20 + 1 = 41,
            ' and with 7 rows shown, LastRecord is 41 + 7 − 1 = 47.
            FirstRecord = ((DataGrid1.CurrentPageIndex + 1) * 20) - 20 + 1
            LastRecord = FirstRecord + DataGrid1.Items.Count - 1

        End If
        myDataAdapter.Dispose()
        EA_Object = Nothing

Error_Handler_Exit:
        On Error Resume Next
        Exit Sub

Error_Handler:
        Resume Error_Handler_Exit

    End Sub

    ''' <summary>
    ''' Resets the form, buttons and session selection, then redirects. The resulting GET reopens
    ''' the page in new-entry mode on the first grid page.
    ''' </summary>
    Private Sub Clear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Clear.Click

        Me.LDAPServer.Text = ""
        Me.LDAPUser.Text = ""
        Me.LDAPUserPassword.Attributes("value") = ""
        Me.ConfirmationPassword.Attributes("value") = ""
        Me.DeleteLDAPSetting.Text = "Delete LDAP Setting"
        Me.DeleteLDAPSetting.Enabled = False
        Me.Yes.Enabled = False
        Me.No.Enabled = False
        Me.SaveSettings.Text = "Save Settings"

        Session.Remove("LDAPSettingsPageIndex")
        Session.Remove("RecordLockLDAPSettingsID")
        Session.Remove("HighlightedLDAPSettingsID")
        Me.DeleteLDAPSetting.Enabled = False
        Me.DeleteLDAPSetting.Text = "Delete LDAP Setting"
        Me.No.Enabled = False
        Me.Yes.Enabled = False
        DataGrid1.CurrentPageIndex = 0
        BindData()
        Response.Redirect("LDAPSettings.aspx")

    End Sub

    ''' <summary>
    ''' This is the first step of a two-step delete. It disables Delete, changes its text to a
    ''' question, and enables Yes and No.
    ''' </summary>
    Private Sub DeleteLDAPSetting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteLDAPSetting.Click
        Me.DeleteLDAPSetting.Enabled = False
        Me.DeleteLDAPSetting.Text = "Are you sure?"
        Me.No.Enabled = True
        Me.Yes.Enabled = True

    End Sub

    ''' <summary>
    ''' Backs out of the confirmation and restores the Delete button, leaving the selection in
    ''' place.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        Me.DeleteLDAPSetting.Enabled = True
        Me.DeleteLDAPSetting.Text = "Delete LDAP Setting"
        Me.No.Enabled = False
        Me.Yes.Enabled = False
    End Sub

    ''' <summary>
    ''' Deletes the row whose LDAPTarget equals the current selection, then resets the page the same
    ''' way Clear_Click does. Without a selection, it shows a message and deletes nothing.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        If Session("Tracing") = "False" Then On Error GoTo Error_Handler

        If IsNothing(Session("RecordLockLDAPSettingsID")) Then
            Response.Write("<script language=""vbscript"">MsgBox(""Please select a LDAP Setting to Delete."")</script>")
            Exit Sub
        Else
            Dim EA_ObjectDelete, RSetDelete As Object
            EA_ObjectDelete = CreateObject("EasyAccess.biz")
            ' The selection is escaped by doubling single quotes before it is placed in the DELETE
            ' statement.
            RSetDelete = EA_ObjectDelete.EASQL("Delete from LDAPSettings where LDAPTarget = '" & Replace(Session("RecordLockLDAPSettingsID"), "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
            EA_ObjectDelete = Nothing

            Me.LDAPServer.Text = ""
            Me.LDAPUser.Text = ""
            Me.LDAPUserPassword.Attributes("value") = ""
            Me.ConfirmationPassword.Attributes("value") = ""
            Me.DeleteLDAPSetting.Text = "Delete LDAP Setting"
            Me.DeleteLDAPSetting.Enabled = False
            Me.Yes.Enabled = False
            Me.No.Enabled = False
            Me.SaveSettings.Text = "Save Settings"

            Session.Remove("LDAPSettingsPageIndex")
            Session.Remove("RecordLockLDAPSettingsID")
            Session.Remove("HighlightedLDAPSettingsID")
            Me.DeleteLDAPSetting.Enabled = False
            Me.DeleteLDAPSetting.Text = "Delete LDAP Setting"
            Me.No.Enabled = False
            Me.Yes.Enabled = False
            DataGrid1.CurrentPageIndex = 0
            BindData()
            ' The redirect reloads the page as a GET, so the deleted row no longer appears and the
            ' form is in new-entry mode.
            Response.Redirect("LDAPSettings.aspx")
        End If

Error_Handler_Exit:
        On Error Resume Next
        Exit Sub

Error_Handler:
        Resume Error_Handler_Exit

    End Sub

    Private Sub AdministratorConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdministratorConsole.Click
        Response.Redirect("AdministratorConsole.aspx")
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
