' Event handlers and helpers for an agent console page: links and image buttons send the user to
' other module consoles, and most of those first require read permission on the target module via
' CheckPermissions. A radio list switches the grid's search criteria, which is stored in session
' before the grid is rebound. All of the code shares state through the ASP.NET session: LoginID,
' LoginType, Language, MsgBoxTitle and Tracing. Permission, role and clean-up helpers create a
' business object, either the late-bound COM object "EasyAccess.biz" or bizClass, per call and
' release it afterwards. When Tracing is "False", each helper jumps to its cont label on any error
' and returns its default result instead of raising.
#Region " Namespaces "
Imports Microsoft.VisualBasic
Imports ADODB
Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI.WebControls
Imports CrystalDecisions.Web
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
#End Region

Partial Public Class AgentConsole
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

#End Region

    ''' <summary>
    ''' Switches the grid between three views by index (0, 1 and 2) using separate If blocks. Any
    ''' other index, such as -1 with nothing selected, still resets paging but stores no criteria
    ''' and does not rebind.
    ''' </summary>
    Private Sub IncidentRadioButton_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentRadioButton.SelectedIndexChanged

        ' Drops the stored page and moves the grid to its first page before the criteria change,
        ' so a new result set is not opened on a page number left over from the old one.
        Session.Remove("AgentConsolePageIndex")

        DataGrid1.CurrentPageIndex = 0

        ' Remove-then-add replaces the criteria string, which is set before BindData runs.
        If IncidentRadioButton.SelectedIndex = 0 Then

            Session.Remove("ConsoleSearchCriteria")
            Session.Add("ConsoleSearchCriteria", "AllActivities")

            Call BindData()

        End If

        ' Only the incident view is gated. On denial the handler exits before touching the
        ' criteria, so the grid keeps its previous criteria but stays on page 0.
        If IncidentRadioButton.SelectedIndex = 1 Then

            'check permissions
            Dim Permission As Boolean
            ' Single quotes in the login ID are doubled for use inside a SQL string literal, so
            ' O'Neil becomes O''Neil.
            Permission = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident")

            If Permission = False Then
                ' Builds a client-side VBScript MsgBox block and places it in the ErrorMessage
                ' control. The text comes from Application state under a key made of the language
                ' plus the English sentence, for example "English You do not have permission to
                ' view the Incident Management module.". A missing key concatenates as an empty
                ' message.
                Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If


            Session.Remove("ConsoleSearchCriteria")
            Session.Add("ConsoleSearchCriteria", "Incidents")

            Call BindData()

        End If

        ' Selecting index 2 needs no permission check, unlike index 1.
        If IncidentRadioButton.SelectedIndex = 2 Then

            Session.Remove("ConsoleSearchCriteria")
            Session.Add("ConsoleSearchCriteria", "UnAssigned Activities")

            Call BindData()

        End If

    End Sub
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("TimeSearch.aspx")


    End Sub

    ''' <summary>
    ''' Follows the same pattern as the other gated buttons: check read permission on "Change", show
    ''' the MsgBox script and stay on the page if it is denied, otherwise redirect.
    ''' </summary>
    Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button16.Click
        'check permissions
        Dim Permission As Boolean
        Permission = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change")

        If Permission = False Then
            Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Change Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If


        Response.Redirect("ChangeConsole.aspx")


    End Sub

    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Response.Redirect("Search.aspx")

    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        Response.Redirect("ChangeProfile.aspx")

    End Sub

    ''' <summary>
    ''' Makes the same bizClass call as ClearIncidentDirtyData.
    ''' </summary>
    Public Sub ClearDirtyData()

        ' With Tracing "False", any failure in creating or calling bizClass is skipped silently.
        ' With any other value, the error propagates to the caller.
        If Session("Tracing") = "False" Then On Error GoTo cont

        Dim obj As bizClass

        obj = New bizClass()
        obj.ClearIncidentDirtyData()
        obj = Nothing


cont:

    End Sub

    Private Sub QuickTicket_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuickTicket.Click

        'check permissions
        Dim Permission As Boolean
        Permission = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident")

        If Permission = False Then
            Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If


        Response.Redirect("QuickTicket.aspx")


    End Sub

    ''' <summary>
    ''' Clears the stored search-grid page before opening the search page, but only after the
    ''' incident read check passes.
    ''' </summary>
    Private Sub Linkbutton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton4.Click
        'check permissions
        Dim Permission As Boolean
        Permission = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident")

        If Permission = False Then
            Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        Session.Remove("SearchDatagridPage")


        Response.Redirect("Search.aspx")

    End Sub

    Private Sub ImageButton4_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton4.Click

        'check permissions
        Dim Permission As Boolean
        Permission = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident")

        If Permission = False Then
            Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If


        Response.Redirect("IncidentConsole.aspx")

    End Sub

    Private Sub ImageButton5_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton5.Click

        'check permissions
        Dim Permission As Boolean
        Permission = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change")

        If Permission = False Then
            Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Change Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If


        Response.Redirect("ChangeConsole.aspx")

    End Sub

    Private Sub ImageButton2_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton2.Click

        'check permissions
        Dim Permission As Boolean
        Permission = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact")

        If Permission = False Then
            Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If


        Response.Redirect("ContactManagementConsole.aspx")

    End Sub

    ''' <summary>
    ''' Gates the asset console behind the "Asset" read permission, unlike the survey, time-tracking
    ''' and release links further down, which redirect without any check.
    ''' </summary>
    Private Sub ImageButton1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton1.Click

        Dim Permission As Boolean
        Permission = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset")

        If Permission = False Then
            Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Asset Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If


        Response.Redirect("AssetConsole.aspx")

    End Sub

    Private Sub ProjectButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProjectButton.Click

        'check permissions
        Dim Permission As Boolean
        Permission = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Project")

        If Permission = False Then
            Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Project Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If


        Response.Redirect("ProjectConsole.aspx")

    End Sub

    Private Sub ImageButton3_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton3.Click

        'check permissions
        Dim Permission As Boolean
        Permission = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Project")

        If Permission = False Then
            Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Project Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If


        Response.Redirect("ProjectConsole.aspx")

    End Sub

    ''' <summary>
    ''' Returns True only if the business object grants the given permission type on the module.
    ''' AgentID is expected to arrive already quote-doubled, while the raw LoginID is also passed
    ''' alongside LoginType and the session ID.
    ''' </summary>
    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean

        ' If an error is caught here, control reaches cont before anything is assigned to the
        ' result. The function then returns False, so the callers treat the failure as a denial.
        If Session("Tracing") = "False" Then On Error GoTo cont

        ' LDAP logins are checked under a fixed identity named after the login type, not the
        ' individual's ID. If neither LDAP type matches, the passed ID is used.
        If Session("LoginType") = "LDAP-Agent" Then AgentID = "LDAP-Agent"
        If Session("LoginType") = "LDAP-Contact" Then AgentID = "LDAP-Contact"

        Dim obj As Object

        ' Late binding through CreateObject means the method names and argument counts below are
        ' only resolved at run time.
        obj = CreateObject("EasyAccess.biz")

        CheckPermissions = obj.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)

        obj = Nothing

cont:

    End Function

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        Response.Redirect("Console.aspx")
    End Sub

    ''' <summary>
    ''' Only the three listed texts change the session language. Any other selected text leaves the
    ''' current language in place, but the page is still reloaded.
    ''' </summary>
    Private Sub Language_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Language.SelectedIndexChanged

        If Language.SelectedItem.Text = "English" Then
            Session.Remove("Language")
            Session.Add("Language", "English")
        End If
        If Language.SelectedItem.Text = "Français" Then
            Session.Remove("Language")
            Session.Add("Language", "Français")
        End If
        If Language.SelectedItem.Text = "Español" Then
            Session.Remove("Language")
            Session.Add("Language", "Español")
        End If

        ' The redirect reloads the page so that it renders with the newly stored language.
        Response.Redirect("AgentConsole.aspx")

    End Sub

    ''' <summary>
    ''' Sets the "StartNewIncident" flag as the string "True", not as a Boolean, before moving to
    ''' the service request page.
    ''' </summary>
    Private Sub StartNewServiceRequest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewServiceRequest.Click
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("ServiceRequest.aspx")
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click

        Response.Redirect("HelpConsole.aspx")

    End Sub

    ''' <summary>
    ''' Each Clear*DirtyData helper creates its own bizClass, makes one call and releases the
    ''' object, with the same Tracing-controlled error skipping.
    ''' </summary>
    Public Sub ClearDirtyChangeData()

        If Session("Tracing") = "False" Then On Error GoTo cont

        Dim obj As bizClass

        obj = New bizClass()
        obj.ClearChangeDirtyData()
        obj = Nothing


cont:

    End Sub

    Public Sub ClearDirtyTaskData()

        If Session("Tracing") = "False" Then On Error GoTo cont

        Dim obj As bizClass

        obj = New bizClass()
        obj.ClearTaskDirtyData()
        obj = Nothing


cont:

    End Sub

    Public Sub ClearIncidentDirtyData()

        If Session("Tracing") = "False" Then On Error GoTo cont

        Dim obj As bizClass

        obj = New bizClass()
        obj.ClearIncidentDirtyData()
        obj = Nothing


cont:

    End Sub

    Public Sub ClearProblemDirtyData()

        If Session("Tracing") = "False" Then On Error GoTo cont

        Dim obj As bizClass

        obj = New bizClass()
        obj.ClearProblemDirtyData()
        obj = Nothing


cont:

    End Sub

    Public Sub ClearKnownErrorDirtyData()

        If Session("Tracing") = "False" Then On Error GoTo cont

        Dim obj As bizClass

        obj = New bizClass()
        obj.ClearKnownErrorDirtyData()
        obj = Nothing


cont:

    End Sub

    Public Sub ClearRequisitionDirtyData()

        If Session("Tracing") = "False" Then On Error GoTo cont

        Dim obj As bizClass

        obj = New bizClass()
        obj.ClearRequisitionDirtyData()
        obj = Nothing


cont:

    End Sub

    Protected Sub Survey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Survey.Click

        Response.Redirect("SurveyConsole.aspx")

    End Sub

    Protected Sub SurveyImageButton_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles SurveyImageButton.Click

        Response.Redirect("SurveyConsole.aspx")

    End Sub

    Protected Sub TimeTracking_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimeTracking.Click

        Response.Redirect("TimeCalendar.aspx")

    End Sub

    Protected Sub TimeTrackingImageButton_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles TimeTrackingImageButton.Click

        Response.Redirect("TimeCalendar.aspx")

    End Sub

    ''' <summary>
    ''' The release management link and image button both open the requisition console.
    ''' </summary>
    Protected Sub ReleaseManagement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReleaseManagement.Click

        Response.Redirect("RequisitionConsole.aspx")

    End Sub

    Protected Sub ReleaseManagementImageButton_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ReleaseManagementImageButton.Click

        Response.Redirect("RequisitionConsole.aspx")

    End Sub

    Protected Sub StartPreDefined_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartPreDefined.Click

        Response.Redirect("SelectServiceRequest.aspx")


    End Sub

    ''' <summary>
    ''' Returns the admin check from the business object. Under Tracing "False", an error returns
    ''' False, so the user is not treated as an admin.
    ''' </summary>
    Public Function IsAdmin() As Boolean

        If Session("Tracing") = "False" Then On Error GoTo cont

        ' Passes the quote-doubled ID as the agent ID and the raw LoginID separately, matching the
        ' argument pattern of CheckPermissions.
        Dim strLoginID As String = Replace(Session("LoginID"), "'", "''")

        Dim obj As Object

        obj = CreateObject("EasyAccess.biz")

        IsAdmin = obj.CheckAdminPermission(strLoginID, Session("LoginType"), Session("LoginID"), Session.SessionID)

        obj = Nothing
cont:


    End Function

    ''' <summary>
    ''' Looks up the agent in GroupMembers with GroupID 2. It returns whether a row was found and
    ''' stores the same value in session as "IsManagement".
    ''' </summary>
    Public Function IsManagement() As Boolean

        '2.0.0.2 - security rollback
        'This function is used to determine if the agent is in the management group   '2.0.0.2 - security rollback

        If Session("Tracing") = "False" Then On Error GoTo cont

        Dim strLoginID As String = Session("LoginID")
        Dim objrs As ADODB.Recordset                                        '2.0.0.6 - archive                                                  '2.0.0.2 - security rollback
        Dim AgentExists As Boolean                                          '2.0.0.2 - security rollback

        Dim obj As Object

        obj = CreateObject("EasyAccess.biz")

        ' The agent ID is quote-doubled inside the filter string here, because strLoginID holds
        ' the raw session value.
        objrs = obj.EAGet("GroupMembers", "AgentID", "GroupID = 2 and AgentID = '" & Replace(strLoginID, "'", "''") & "'", 2, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID) '2.0.0.6 - archive                '2.0.0.2 - security rollback

        ' A recordset that is not at EOF right after opening has at least one matching row, so
        ' finding any row counts as membership.
        If objrs.EOF = False Then                                           '2.0.0.2 - security rollback
            AgentExists = True                                              '2.0.0.2 - security rollback 
        Else                                                                '2.0.0.2 - security rollback
            AgentExists = False                                             '2.0.0.2 - security rollback 
        End If                                                              '2.0.0.2 - security rollback 

        ' The session copy is only written on the success path. On an error, an earlier
        ' "IsManagement" value stays in session even though this call returns its own result.
        Session.Remove("IsManagement")
        Session.Add("IsManagement", AgentExists)

        ' Closes the recordset and detaches its connection before the business object is released.
        objrs.Close()
        objrs.ActiveConnection = Nothing

        obj = Nothing

cont:

        ' This assignment sits after cont so it runs on both paths. On an early error AgentExists
        ' is still False, but a failure after the lookup, for example while closing, still returns
        ' the True that was found.
        IsManagement = AgentExists                                          ' 2.0.0.2 - security rollback                   ' 2.0.0.2 - security rollback

    End Function

    ''' <summary>
    ''' Returns whether a row in Agents matches the logged-in ID, using the same lookup, close and
    ''' return pattern as IsManagement but without caching the result in session.
    ''' </summary>
    Public Function IsAgent() As Boolean

        'This function is used to determine if the logged in user is a valid agent

        If Session("Tracing") = "False" Then On Error GoTo cont

        Dim strLoginID As String = Session("LoginID")
        Dim objrs As ADODB.Recordset
        Dim AgentExists As Boolean

        Dim obj As Object

        obj = CreateObject("EasyAccess.biz")

        objrs = obj.EAGet("Agents", "AgentID", "AgentID = '" & Replace(strLoginID, "'", "''") & "'", 2, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)


        If objrs.EOF = False Then
            AgentExists = True
        Else
            AgentExists = False
        End If

        objrs.Close()
        objrs.ActiveConnection = Nothing

        obj = Nothing

cont:

        ' Placed after the error label so a caught failure returns AgentExists as it stands, which
        ' is False if the lookup never completed.
        IsAgent = AgentExists

    End Function

End Class
