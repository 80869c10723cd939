Imports ADODB
''' <summary>
''' A web page for viewing and editing the resolution text of the knowledgebase entry whose ID is
''' held in Session("RecordLockKBID"). Page_Load checks read permission, loads the resolution
''' through the EasyAccess.biz object on the first request, and then lets any unsaved text kept in
''' the session override it. Buttons that move to sibling knowledgebase pages call SaveDirtyData
''' first, so typed text survives the round trip and RestoreDirtyData brings it back.
''' SaveKnowledgebase_Click writes the text back with EAUpdate. Errors and permission refusals are
''' shown by writing a VBScript MsgBox block into the ErrorMessage literal.
''' </summary>
Public Class KnowledgebaseResolution
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Holds the resolution text that is loaded, edited, copied into the session and saved.
    ''' </summary>
    Protected WithEvents Resolution As System.Web.UI.WebControls.TextBox
    Protected WithEvents Form2 As System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents YesButton As System.Web.UI.WebControls.Button
    Protected WithEvents NoButton As System.Web.UI.WebControls.Button
    Protected WithEvents NewKnowledgebase As System.Web.UI.WebControls.Button
    Protected WithEvents SaveKnowledgebase As System.Web.UI.WebControls.Button
    Protected WithEvents Incident As System.Web.UI.WebControls.Button
    Protected WithEvents SearchButton As System.Web.UI.WebControls.Button
    Protected WithEvents About As System.Web.UI.WebControls.LinkButton
    Protected WithEvents SiteFeedback As System.Web.UI.WebControls.LinkButton
    Protected WithEvents StartNewIncident As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton2 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton1 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents FrequentlyAsked As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Attachments As System.Web.UI.WebControls.Button
    Protected WithEvents Audit As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Shows the heading with the locked knowledgebase ID on the first load.
    ''' </summary>
    Protected WithEvents KnowledgebaseResolutionlabel As System.Web.UI.WebControls.Label
    Protected WithEvents GoBack As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Associations As System.Web.UI.WebControls.Button
    Protected WithEvents IncidentConsole As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' Receives client-side VBScript MsgBox blocks, so its text is emitted as script rather than
    ''' shown as plain text; Page_Load clears it on every request.
    ''' </summary>
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton
    Protected WithEvents KnowledgebaseButton As System.Web.UI.WebControls.Button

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

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Errors jump to PageError only when the session value Tracing is "False"; otherwise the
        ' On Error statement is never run and errors surface as ordinary exceptions.
        If Session("Tracing") = "False" Then On Error GoTo PageError
        ErrorMessage.Text = ""
        ' A stored LCID of 0 is skipped, so the session culture is only changed when a real locale
        ' ID has been saved.
        If Not IsNothing(Session("LCID")) Then
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If
        ' Quotes in the login ID are doubled before the check; read access to the knowledgebase is
        ' tested against the "Incident" module.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
            ' Message text comes from Application state under a key prefixed by the language, e.g.
            ' "English You do not have permission to view the Knowledgebase.".
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Knowledgebase.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' Tooltips are set only on the first request; later postbacks keep them through view
        ' state.
        If Not Me.IsPostBack Then LoadTooltips()
        If Not IsNothing(Session("RecordLockIncidentID")) Then
            GoBack.Visible = True
            ' With a locked incident 42 this reads "Back to Incident 42"; for non-English users
            ' Translate later replaces it on the first load.
            GoBack.Text = "Back to Incident " & Session("RecordLockIncidentID")
        End If
        Dim rs As New ADODB.Recordset
        Dim EAObj
        Dim RecordLockKBID
        RecordLockKBID = Session("RecordLockKBID")
        ' The entry is read only on the first request, so on postbacks the text box keeps what the
        ' user typed instead of being reloaded.
        If Not RecordLockKBID Is Nothing And Not Page.IsPostBack Then
            KnowledgebaseResolutionlabel.Text = Application.Item(Session("Language") & " Resolution for Knowledgebase") & " " & RecordLockKBID
            EAObj = CreateObject("EasyAccess.biz")
            rs = EAObj.getKBEntry(RecordLockKBID, Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' A DBNull resolution leaves the text box empty.
            If Not IsDBNull(rs.Fields("KBResolution").Value) Then Resolution.Text = rs.Fields("KBResolution").Value
            rs.Close()
            EAObj = Nothing
        End If
        SetLoginView()
        ' Runs after the database load, so unsaved text held in the session wins over the stored
        ' value; swapping the two steps would discard the user's edits.
        If Not Page.IsPostBack Then RestoreDirtyData()
        If Session("Language") <> "English" And Not Me.Page.IsPostBack Then
            Translate()
        End If
        Exit Sub
' Reached only when the handler at the top was enabled.
PageError:
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Knowledgebase entry could not be loaded."", vbCritical, """ & Session("MsgBoxTitle") & """</script>"
        ' On the first load the Save button is disabled, so a resolution that failed to load
        ' cannot be written back over the stored one.
        If Not Page.IsPostBack Then SaveKnowledgebase.Enabled = False

    End Sub

    ''' <summary>
    ''' Tooltips exist only in English; other languages get none.
    ''' </summary>
    Private Sub LoadTooltips()
        If Session("Language") = "English" Then
            'Resolutions - Toolbar
            NewKnowledgebase.ToolTip = "Click here to clear the Resolution"
            SaveKnowledgebase.ToolTip = "Click here to Save the current Knowledgebase Resolution"
            SearchButton.ToolTip = "Click here to Search for Knowledgebase Entries"
        End If
    End Sub

    ''' <summary>
    ''' Each caption is looked up in Application state under "&lt;language&gt; &lt;English
    ''' caption&gt;".
    ''' </summary>
    Private Sub Translate()
        NewKnowledgebase.Text = Application.Item(Session("Language") & " New Knowledgebase")
        SaveKnowledgebase.Text = Application.Item(Session("Language") & " Save")
        Attachments.Text = Application.Item(Session("Language") & " Resolution")
        Associations.Text = Application.Item(Session("Language") & " Associations")
        Incident.Text = Application.Item(Session("Language") & " Knowledgebase")
        KnowledgebaseButton.Text = Application.Item(Session("Language") & " Keywords")
        SearchButton.Text = Application.Item(Session("Language") & " Search")
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        IncidentConsole.Text = Application.Item(Session("Language") & " Incident Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        LinkButton2.Text = Application.Item(Session("Language") & " My Open Incidents")
        LinkButton1.Text = Application.Item(Session("Language") & " Priority 1 Incidents")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change my Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change my Password")
        StartNewIncident.Text = Application.Item(Session("Language") & " Start New Incident")
        GoBack.Text = Application.Item(Session("Language") & " Go Back")
        NewKnowledgebase.Text = Application.Item(Session("Language") & " Clear")
        Audit.Text = Application.Item(Session("Language") & " Attachments")
    End Sub


    ''' <summary>
    ''' Stores the current text in the session before leaving, so Page_Load can restore it when the
    ''' user comes back.
    ''' </summary>
    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        SaveDirtyData()
        Response.Redirect("KnowledgebaseSearch.aspx")
    End Sub

    Private Sub Incident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Incident.Click
        SaveDirtyData()
        Response.Redirect("Knowledgebase.aspx")
    End Sub

    ''' <summary>
    ''' Saves the resolution of the locked entry only, after a "Create" permission check.
    ''' </summary>
    Private Sub SaveKnowledgebase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveKnowledgebase.Click
        If Session("Tracing") = "False" Then On Error GoTo PageError

        ' Response.Redirect aborts the thread; the ThreadAbortException test under PageError keeps
        ' that from being reported as a failed save.
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")
        Dim AgentID As String
        Dim EAObj
        Dim strColumnsToUpdate(255)
        Dim strFilter As String
        Dim lngItemID As Long
        Dim intCount
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Incident") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to create a Knowledgebase Entry.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' With no locked entry the click does nothing.
        If IsNothing(Session("RecordLockKBID")) Then Exit Sub
        ' Only the first two of the 256 slots are filled, e.g. for entry 42 and text it's done:
        ' "KBID = 42" and "KBResolution = 'it''s done'", with single quotes doubled.
        strColumnsToUpdate(0) = "KBID = " & Session("RecordLockKBID")
        strColumnsToUpdate(1) = "KBResolution = '" & Replace(Resolution.Text, "'", "''") & "'"
        strFilter = "KBID = " & Session("RecordLockKBID")
        AgentID = Replace(Trim(Session("LoginID")), "'", "''")
        lngItemID = Session("RecordLockKBID")
        EAObj = CreateObject("EasyAccess.biz")
        ' The returned count is read as the number of updated records; 0 is reported as an unsaved
        ' resolution.
        intCount = EAObj.EAUpdate(lngItemID, "Knowledgebase", strFilter, AgentID, strColumnsToUpdate, Session("LoginType"), Session("LoginID"), Session.SessionID)
        EAObj = Nothing
        If intCount = 0 Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Knowledgebase Resolution was not saved."", vbCritical, """ & Session("MsgBoxTitle") & """</script>"
        Exit Sub
PageError:
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Knowledgebase Resolution was not saved."", vbCritical, """ & Session("MsgBoxTitle") & """</script>"

    End Sub

    ''' <summary>
    ''' Clears the text box and the session copy, so RestoreDirtyData will not bring the old text
    ''' back; execution simply falls through the PageError label.
    ''' </summary>
    Private Sub NewKnowledgebase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewKnowledgebase.Click
        If Session("Tracing") = "False" Then On Error GoTo PageError
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")
        Resolution.Text = ""
        ' This fixed English caption replaces any translated Save text.
        SaveKnowledgebase.Text = "Save Knowledgebase"
        ClearDirtyData()
PageError:
    End Sub


    ''' <summary>
    ''' Returns the result of the business object's permission check; when an error jumps to
    ''' PageError the function returns its default value False, which callers treat as no
    ''' permission.
    ''' </summary>
    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then On Error GoTo PageError
        ' LDAP logins are checked under the shared names "LDAP-Agent" or "LDAP-Contact" rather
        ' than the individual login ID.
        If Session("LoginType") = "LDAP-Agent" Then AgentID = "LDAP-Agent"
        If Session("LoginType") = "LDAP-Contact" Then AgentID = "LDAP-Contact"
        Dim EAObj
        EAObj = CreateObject("EasyAccess.biz")
        CheckPermissions = EAObj.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        EAObj = Nothing
PageError:

    End Function

    Public Function SetLoginView()
        If Session("Tracing") = "False" Then On Error GoTo PageError
        If Session("LoginType") = "Contact" Then
        Else
        End If
PageError:

    End Function

    ''' <summary>
    ''' The session is abandoned before redirecting; the thread abort from the redirect lands on the
    ''' empty PageError label when that handler is enabled.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then On Error GoTo PageError
        Session.Abandon()
        Response.Redirect("Login.aspx")
PageError:
    End Sub

    ''' <summary>
    ''' Looks up the login's status first in Agents, then in LDAPLogin when no agent row matches; a
    ''' status of "Logged Out" gives False.
    ''' </summary>
    Public Function StillLoggedIn() As Boolean
        If Session("Tracing") = "False" Then On Error GoTo PageError
        Dim AgentID As String
        Dim rs As ADODB.Recordset
        AgentID = Replace(Session("LoginID"), "'", "''")
        Dim EAObj
        EAObj = CreateObject("EasyAccess.biz")
        rs = EAObj.EAGet("Agents", "Status", "AgentID ='" & AgentID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If rs.EOF Then
            StillLoggedIn = False
            ' The first recordset and business object are released before a fresh object is
            ' created for the LDAP lookup.
            rs.Close()
            EAObj = Nothing
            EAObj = CreateObject("EasyAccess.biz")
            rs = EAObj.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & AgentID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs.EOF Then
                StillLoggedIn = False
            ElseIf Not IsDBNull(rs.Fields("Status").Value) AndAlso rs.Fields("Status").Value = "Logged Out" Then
                StillLoggedIn = False
            Else
                StillLoggedIn = True
            End If
        Else
            rs.MoveFirst()
            ' In the Agents branch a null status counts as logged out.
            If IsDBNull(rs.Fields("Status").Value) Then
                StillLoggedIn = False
            ElseIf rs.Fields("Status").Value = "Logged Out" Then
                StillLoggedIn = False
            Else
                StillLoggedIn = True
            End If
        End If
        ' Closes whichever recordset was read last, the Agents or the LDAPLogin one.
        rs.Close()
        EAObj = Nothing
PageError:
    End Function

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        ' Only the plain "Contact" type goes to the contact profile page; "LDAP-Contact" goes to
        ' ChangeProfile.aspx.
        If Session("LoginType") = "Contact" Then
            Response.Redirect("ChangeContactProfile.aspx")
        Else
            Response.Redirect("ChangeProfile.aspx")
        End If
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then On Error GoTo PageError
        Response.Redirect("ChangePassword.aspx")
PageError:
    End Sub

    ''' <summary>
    ''' Sets the OpenIncidentRedirect flag and drops any stored SearchDatagridPage value before
    ''' opening the search page that suits the login type.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Session.Remove("SearchDatagridPage")
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ContactSearch.aspx")
        Else
            Response.Redirect("Search.aspx")
        End If
    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        If Session("Tracing") = "False" Then On Error GoTo PageError
        ' Remove then Add replaces the flag; Priority1Redirect is set to "True" and
        ' OpenIncidentRedirect to "False".
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "False")
        Session.Remove("SearchDatagridPage")
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ContactSearch.aspx")
        Else
            Response.Redirect("Search.aspx")
        End If
PageError:

    End Sub

    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        ' The StartNewIncident flag is set before redirecting to the contact or agent incident
        ' page.
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ServiceRequest.aspx")
        Else
            Response.Redirect("Incident.aspx")
        End If
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        ' The target page comes from the session value ConsolePage.
        Response.Redirect(Session("ConsolePage"))
    End Sub


    ''' <summary>
    ''' Unlike the Search, Knowledgebase, Attachments and Keywords buttons, this does not store the
    ''' unsaved text before leaving.
    ''' </summary>
    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        Response.Redirect("KnowledgebaseAssociations.aspx")
    End Sub

    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click
        SaveDirtyData()
        Response.Redirect("KnowledgebaseAttachments.aspx")
    End Sub

    Private Sub KnowledgebaseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KnowledgebaseButton.Click
        SaveDirtyData()
        Response.Redirect("KnowledgebaseKeywords.aspx")
    End Sub

    ''' <summary>
    ''' Removing before adding replaces any earlier copy under the KnowledgebaseResolution key;
    ''' errors are ignored.
    ''' </summary>
    Sub SaveDirtyData()
        On Error Resume Next
        If Not IsNothing(Resolution.Text) Then
            Session.Remove("KnowledgebaseResolution")
            Session.Add("KnowledgebaseResolution", Resolution.Text)
        End If
    End Sub

    ''' <summary>
    ''' Called only on the first request of Page_Load; does nothing when no copy is stored.
    ''' </summary>
    Sub RestoreDirtyData()
        On Error Resume Next
        If Not IsNothing(Session("KnowledgebaseResolution")) Then Resolution.Text = Session("KnowledgebaseResolution")
    End Sub

    ''' <summary>
    ''' Called after the Clear button empties the text, so the next load shows the stored resolution
    ''' again.
    ''' </summary>
    Sub ClearDirtyData()
        On Error Resume Next
        Session.Remove("KnowledgebaseResolution")
    End Sub

    ''' <summary>
    ''' Returns to the locked incident through the contact or agent incident page, depending on
    ''' login type.
    ''' </summary>
    Private Sub GoBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GoBack.Click
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ServiceRequest.aspx")
        Else
            Response.Redirect("Incident.aspx")
        End If
    End Sub

    Private Sub IncidentConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentConsole.Click
        ' Contacts go to their stored console page; other logins go to IncidentConsole.aspx.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        Else
            Response.Redirect("IncidentConsole.aspx")
        End If
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
