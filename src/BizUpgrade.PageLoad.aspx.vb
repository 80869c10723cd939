Imports ADODB
Imports System.IO

Partial Public Class BizUpgrade
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Receives client-side VBScript MsgBox blocks that the handlers build as HTML; Page_Load
    ''' blanks it on every request, so a message shows only for the request that set it.
    ''' </summary>
    Protected WithEvents ErrorMessage As Global.System.Web.UI.WebControls.Literal

    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Protected WithEvents Panel6 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents Logout As Global.System.Web.UI.WebControls.Button
    Protected WithEvents AboutLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Panel1 As Global.System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' Shows the SQL statements of the pending upgrade so the user can read them before confirming.
    ''' </summary>
    Protected WithEvents AboutBox As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents MainConsole As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents HeaderLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents UpgradeDatabase As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Yes As Global.System.Web.UI.WebControls.Button
    Protected WithEvents No As Global.System.Web.UI.WebControls.Button

    Public Sub New()
    End Sub

    ''' <summary>
    ''' InitializeComponent is empty, so this handler only keeps the designer's expected call
    ''' sequence.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Contact logins never see this page; Response.Redirect with only a URL ends the response,
        ' so none of the code below runs for them.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ErrorMessage.Text = ""

        ' An UpgradeType of "Project" gets an inline script, the three requisition values read a
        ' file, and any other value, including no value at all, reads DBUpgrade.sql.
        If Session("UpgradeType") = "Project" Then
            ' Each statement is joined to the next by a line feed followed by a carriage return,
            ' giving one statement per line in the text box.
            AboutBox.Text = "Project Management database changes:" & vbLf & vbCr & "Alter table Project add SLAName nvarchar(255)" & vbLf & vbCr & "Alter table ProjectPhase add Status nvarchar(255)" & vbLf & vbCr & "Alter table ProjectPhase add Comments Text" & vbLf & vbCr & "Alter table ProjectItem add Comments Text" & vbLf & vbCr & "Alter table ProjectItem add ProjectPhaseID integer" & vbLf & vbCr & "Insert into Report values (95, 'ProjectOwner', 'ProjectOwner.rpt', 'Project Owner', 'Project', 'ReportProjectOwner')" & vbLf & vbCr & "Update ProjectItem set ProjectPhaseID = (select ProjectPhaseID from ProjectPhase where ProjectItem.ProjectPhase = ProjectPhase.PhaseName)"
        ElseIf Session("UpgradeType") = "Requisition" Or Session("UpgradeType") = "RequisitionV2" Or Session("UpgradeType") = "RequisitionV3" Then
            ' Which file opens depends on the exact UpgradeType string; each script is looked up
            ' in the folder that maps to the current request path.
            Dim upgrade As StreamReader

            If Session("UpgradeType") = "Requisition" Then
                upgrade = File.OpenText(Server.MapPath(".") & "\Requisition.sql")
            End If

            If Session("UpgradeType") = "RequisitionV2" Then
                upgrade = File.OpenText(Server.MapPath(".") & "\Requisitionv2.sql")
            End If

            If Session("UpgradeType") = "RequisitionV3" Then
                upgrade = File.OpenText(Server.MapPath(".") & "\Requisitionv3.sql")
            End If

            ' Reads the whole script into the text box and closes the reader at once. A missing
            ' file raises an exception here because Page_Load has no error trap.
            AboutBox.Text = upgrade.ReadToEnd
            upgrade.Close()
            ' A RequisitionV3 upgrade keeps this caption, because no later branch replaces it for
            ' that type.
            UpgradeDatabase.Text = "Add Requisition database changes"
        Else
            ' Default branch: the script for the general database upgrade.
            Dim upgrade As StreamReader = File.OpenText(Server.MapPath(".") & "\DBUpgrade.sql")
            AboutBox.Text = upgrade.ReadToEnd
            upgrade.Close()
        End If

        ' Translation runs only on the first request and only for a non-English session language;
        ' postbacks rely on the control state already translated.
        If Session("Language") <> "English" And Not Page.IsPostBack Then Translate()

        ' No UpgradeType in the session means the general v1.0 to v1.1 upgrade, so only this
        ' header applies and the button keeps its markup caption.
        If IsNothing(Session("UpgradeType")) Then
            HeaderLabel.Text = "It was detected that your current .Biz database version is v1.0. We recommend upgrading the database to v1.1. This can be done by clicking on 'Upgrade .Biz from v1.0 to v1.1' button below, or from the .Biz Database install Program. The SQL statements that will be performed are listed below. It is HIGHLY recommended that you do a database backup first."
        End If

        ' The Project, Requisition and RequisitionV2 types each replace both the header and the
        ' button caption.
        If Session("UpgradeType") = "Project" Then
            HeaderLabel.Text = "It was detected that your current .Biz database needs Project Management database changes . This can be done by clicking on 'Upgrade .Biz Project Management' button. It is HIGHLY recommended that you do a database backup first."
            UpgradeDatabase.Text = "Upgrade .Biz Project Management"
        End If

        If Session("UpgradeType") = "Requisition" Then
            HeaderLabel.Text = "It was detected that your current .Biz database needs Requisition Management database changes . This can be done by clicking on 'Upgrade .Biz Requisition Management' button. It is recommended that you do a database backup first."
            UpgradeDatabase.Text = "Upgrade .Biz Requisition Management"
        End If

        If Session("UpgradeType") = "RequisitionV2" Then
            HeaderLabel.Text = "It was detected that your current .Biz database needs Requisition Management database changes . This can be done by clicking on 'Upgrade .Biz Requisition Management' button. It is recommended that you do a database backup first."
            UpgradeDatabase.Text = "Upgrade .Biz Requisition Management"
        End If

    End Sub

    Sub Translate()

    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Any failure of the redirect jumps to the label, which also receives normal fall-through,
        ' so errors are silently ignored.
        On Error GoTo ErrorHandler
        Response.Redirect("ChangePassword.aspx")
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Returns the permission verdict of the COM component, passing the session's login type, login
    ''' ID and session ID with the request. LDAP logins replace the requested PermissionType with
    ''' their login type. Errors are trapped only when Tracing is exactly "False"; a trapped error
    ''' leaves the Boolean result at its default of False, so access is refused.
    ''' </summary>
    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        If Session("LoginType") = "LDAP-Agent" Then PermissionType = "LDAP-Agent"
        If Session("LoginType") = "LDAP-Contact" Then PermissionType = "LDAP-Contact"
        Dim Agent
        Agent = CreateObject("BeldaLia.biz")
        CheckPermissions = Agent.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
ErrorHandler:
        ' Reached both after a successful call and after a trapped error, so the COM reference is
        ' released on either path.
        Agent = Nothing
    End Function

    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Doubles single quotes in the login ID before it goes to the permission check. For
        ' example, O'Neil becomes O''Neil.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
            ' The message text is taken from Application state, keyed by the session language, a
            ' space, and the English sentence.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' Each flag is removed and added again, so the session always holds a fresh value before
        ' the search page reads it.
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "False")
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ContactSearch.aspx")
        Else
            Response.Redirect("Search.aspx")
        End If
    End Sub

    ''' <summary>
    ''' Same flow as the handler above, but here errors are swallowed when Tracing is "False".
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "False")
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ContactSearch.aspx")
        Else
            Response.Redirect("Search.aspx")
        End If
ErrorHandler:
    End Sub

    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
            ' The message here is a fixed English sentence, not looked up by language.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You do not have permission to view the Incident Management module."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' Flags the target page to open a new incident. Contacts go to the service request page
        ' and agents go to the incident page.
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ServiceRequest.aspx")
        Else
            Response.Redirect("Incident.aspx")
        End If
    End Sub

    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ChangeContactProfile.aspx")
        Else
            Response.Redirect("ChangeProfile.aspx")
        End If
    End Sub

    Private Sub GoBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Nothing happens when no LastPage has been stored, so the user stays on this page.
        If Not IsNothing(Session("LastPage")) Then Response.Redirect(Session("LastPage"))
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        On Error GoTo ErrorHandler
        ' The session is abandoned before the redirect, so the login page starts without the old
        ' login state.
        Session.Abandon()
        Response.Redirect("Login.aspx")
ErrorHandler:
    End Sub

    Private Sub SiteFeedback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Feedback.aspx")
    End Sub

    Private Sub FrequentlyAsked_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("FrequentlyAsked.aspx")
    End Sub

    Private Sub MainConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        Response.Redirect(Session("ConsolePage"))
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("HelpConsole.aspx")
    End Sub

    ''' <summary>
    ''' Does not run any SQL. It checks the COM component version and, for the general upgrade, the
    ''' database version, then switches the page into a confirmation state.
    ''' </summary>
    Private Sub UpgradeDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpgradeDatabase.Click
        Dim Results As New Recordset
        Dim Agent
        'first check version of COM+ object. It needs to be v1.1 or higher
        Dim CurrentCOMDLLVersion As String
        Agent = CreateObject("BeldaLia.biz")
        CurrentCOMDLLVersion = Agent.getCOMDLLVersion
        Agent = Nothing
        ' InStr returns 0 when the substring is absent, so the version must contain "v1.1" or
        ' "v2". For example, "v1.0.5" gives 0 for both and stops here, while "v2.3" passes.
        If InStr(CurrentCOMDLLVersion, "v1.1") < 1 And InStr(CurrentCOMDLLVersion, "v2") < 1 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The .Biz COM+ Server must be upgraded to v1.1 before upgrading the Database. To upgrade, just remove the BeldaLia.Biz COM+ Server from the servers Add/Remove Programs and re-install it from the latest .Biz Setup program available on our downloads page from our web site www.servicedesk-vendor.example."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'check for current .Biz version in order to perform the upgrade
        If Session("UpgradeType") <> "Project" And Session("UpgradeType") <> "Requisition" And Session("UpgradeType") <> "RequisitionV2" And Session("UpgradeType") <> "RequisitionV3" Then
            ' Only the general upgrade checks the database version; the Project and requisition
            ' types skip straight to confirmation.
            Agent = CreateObject("BeldaLia.biz")
            Results = Agent.getSettings(Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' A null Version skips the check and lets the upgrade proceed. A value without "1.0",
            ' such as "1.1", stops with a message.
            If Not IsDBNull(Results.Fields("Version").Value) Then
                If InStr(Results.Fields("Version").Value, "1.0") < 1 Then 'Not the correct version to run this script
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Your current .Biz database is not v1.0. No upgrade will be performed. Please contact your .Biz Administrator."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Results.Close()
                    Agent = Nothing
                    Exit Sub
                End If
            End If
            Results.Close()
            Agent = Nothing
        End If

        ' The button is disabled and relabelled while Yes and No become clickable, so the checks
        ' cannot be repeated from this button before the user answers.
        UpgradeDatabase.Text = "Are you sure?"
        UpgradeDatabase.Enabled = False
        Yes.Enabled = True
        No.Enabled = True
    End Sub

End Class
