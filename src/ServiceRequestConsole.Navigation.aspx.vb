' Event handlers for the service request console page. Most buttons and links only redirect to
' other pages. The radio lists store a criteria key in session, reset paging and call BindData to
' refill DataGrid1. Session is the shared state: the login type and ID choose profile pages and
' feed the permission, admin and management checks. Each check creates a late-bound business
' object with CreateObject, passes it the login type, login ID and session ID, and then releases
' it.
Imports System.Web.UI
Partial Public Class ServiceRequestConsole
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Paging is reset in both session and the grid before rebinding, so a new result set opens on
    ''' its first page and not on a page index left over from the old list. Index 0 stores
    ''' "Incidents" and index 1 stores "AllIncidents". Any other index, such as -1 with nothing
    ''' selected, keeps the old criteria and does not rebind.
    ''' </summary>
    Private Sub IncidentRadioButton_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentRadioButton.SelectedIndexChanged
        Session.Remove("ServiceRequestConsolePageIndex")
        DataGrid1.CurrentPageIndex = 0
        If IncidentRadioButton.SelectedIndex = 0 Then
            Session.Remove("ConsoleSearchCriteria")
            Session.Add("ConsoleSearchCriteria", "Incidents")
            BindData()
        End If
        If IncidentRadioButton.SelectedIndex = 1 Then
            Session.Remove("ConsoleSearchCriteria")
            Session.Add("ConsoleSearchCriteria", "AllIncidents")
            BindData()
        End If
    End Sub

    Private Sub Surveys_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("SurveySearch.aspx")
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("TimeSearch.aspx")
    End Sub

    Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button16.Click
        Response.Redirect("KnowledgebaseSearch.aspx")
    End Sub

    ''' <summary>
    ''' VB's Or evaluates both comparisons. Plain and LDAP contact logins go to the contact profile
    ''' page, and every other login type, including a missing one, goes to the general profile page.
    ''' </summary>
    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        'Open contact page if LoginType = Contact
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ChangeContactProfile.aspx")
        Else
            Response.Redirect("ChangeProfile.aspx")
        End If

    End Sub

    ''' <summary>
    ''' The record lock is deleted only when a lock ID is cached. The delete filter matches this
    ''' login as owner, the Incident or Change module and that ID. If any step raises an error, the
    ''' method exits at once, so the lock key and any session entries not yet removed stay in
    ''' session.
    ''' </summary>
    Public Sub ClearDirtyData()
        'Clear record locks and profile information
        On Error GoTo SecurityErr
        If Not IsNothing(Session("RecordLockServiceRequestID")) Then
            Dim RecordLockSQLWhere As String = ""
            Dim RecordLockID As VariantType
            RecordLockID = Session("RecordLockServiceRequestID")
            RecordLockSQLWhere = "LockOwner = '" & Replace(Session("LoginID"), "'", "''") & "' and (EAModule = 'Incident' or EAModule = 'Change') and EAModuleID = " & RecordLockID
            Dim EAGeneric As Object
            Dim EADelete
            EAGeneric = CreateObject("EasyAccess.biz")
            EADelete = EAGeneric.EADelete("RecordLock", RecordLockSQLWhere, Session("LoginType"), Session("LoginID"), Session.SessionID)
            EAGeneric = Nothing
            ' The lock key is removed only after the delete call returns, so a failed delete
            ' leaves it cached for a later attempt.
            Session.Remove("RecordLockServiceRequestID")
        End If
        Session.Remove("IncidentSummary")
        Session.Remove("IncidentContactID")
        Session.Remove("IncidentFirstName")
        Session.Remove("IncidentLastName")
        Session.Remove("IncidentPhone")
        Session.Remove("IncidentEMail")
        Session.Remove("IncidentCompany")
        Session.Remove("IncidentAddress")
        Session.Remove("IncidentCity")
        Session.Remove("IncidentState")
        Session.Remove("IncidentZip")
        Session.Remove("IncidentSummary")
        Session.Remove("IncidentPriority")
        Session.Remove("IncidentStatus")
        Session.Remove("IncidentStartdate")
        Session.Remove("IncidentSLA")
        Session.Remove("IncidentProduct")
        Session.Remove("IncidentVersion")
        Session.Remove("IncidentPlatform")
        Session.Remove("IncidentDatabase")
        Session.Remove("IncidentAssignedToGroup")
        Session.Remove("IncidentAssignedTo")
        Session.Remove("IncidentResolutiondate")
        Session.Remove("IncidentCauseType")
        Session.Remove("IncidentResolution")
        Session.Remove("IncidentWorklogEntry")
        Session.Remove("IncidentWorklogDuration")
        Session.Remove("IncidentWorklogDate")
        Session.Remove("RecordLockIncidentAttributeID")
        Session.Remove("HighlightedServiceRequestAttributeID")
        Session.Remove("ServiceRequestAttributesPageIndex")
        Session.Remove("PreDefinedServiceRequestID")
        Exit Sub
SecurityErr:
        Exit Sub
    End Sub
    ''' <summary>
    ''' Errors are trapped only when Tracing is exactly "False". In that case a failure jumps to the
    ''' empty label and the function returns its default, False. With any other Tracing value,
    ''' errors from the business object reach the caller.
    ''' </summary>
    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then
            On Error GoTo SecurityErr
        End If

        ' LDAP logins are checked by their login type instead of by the passed agent ID, so every
        ' LDAP agent shares one permission set and every LDAP contact shares another.
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If
        Dim EAGeneric As Object
        Dim EACheckPermissions
        EAGeneric = CreateObject("EasyAccess.biz")
        EACheckPermissions = EAGeneric.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        CheckPermissions = EACheckPermissions
        EAGeneric = Nothing
        Exit Function
SecurityErr:
    End Function

    Private Sub ImageButton4_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton4.Click
        ' Or is not short-circuit, so all three checks run, one for each module. A true result for
        ' any module sends the user to the common request picker. Otherwise the StartNewIncident
        ' flag is set before opening a blank service request.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Force Common Request", "Incident") Or CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Force Common Request", "Change") Or CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Force Common Request", "Requisition") Then
            Response.Redirect("SelectServiceRequest.aspx")
        Else
            Session.Remove("StartNewIncident")
            Session.Add("StartNewIncident", "True")
            Response.Redirect("ServiceRequest.aspx")
        End If

    End Sub

    Private Sub ImageButton1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton1.Click
        Response.Redirect("ServiceRequestSearch.aspx")
    End Sub
    Private Sub KnowledgeImage_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles KnowledgeImage.Click
        Response.Redirect("KnowledgebaseSearch.aspx")
    End Sub

    Private Sub CheckMessageBoard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckMessageBoard.Click
        Response.Redirect("Whiteboard.aspx")
    End Sub

    Private Sub ImageButton2_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton2.Click
        Response.Redirect("Whiteboard.aspx")
    End Sub

    ''' <summary>
    ''' The body is empty, so a click only causes a postback of the page.
    ''' </summary>
    Private Sub Refresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Refresh.Click
    End Sub
    Private Sub ServiceRequestButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ServiceRequestButton.Click
        Response.Redirect("ServiceRequest.aspx")
    End Sub
    Private Sub PreDefinedRequest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreDefinedRequest.Click
        Response.Redirect("PreDefinedRequest.aspx")
    End Sub
    ''' <summary>
    ''' The target page comes from session, so this link and MainConsoleLink both go to whichever
    ''' console page was stored in ConsolePage.
    ''' </summary>
    Private Sub Linkbutton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton3.Click
        Response.Redirect(Session("ConsolePage"))
    End Sub
    Private Sub MainConsoleLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsoleLink.Click
        Response.Redirect(Session("ConsolePage"))
    End Sub
    Private Sub PreDefinedServiceRequest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreDefinedServiceRequest.Click
        Response.Redirect("ServiceRequestPurchaseOrder.aspx")
    End Sub
    Private Sub Survey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Survey.Click
        Response.Redirect("Survey.aspx")
    End Sub
    Private Sub SurveyImageButton_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles SurveyImageButton.Click
        Response.Redirect("Survey.aspx")
    End Sub
    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    Protected Sub StartPreDefined_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles StartPreDefined.Click
        Response.Redirect("SelectServiceRequest.aspx")
    End Sub

    Protected Sub SubmitASurvey_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SubmitASurvey.Click
        Response.Redirect("Survey.aspx")
    End Sub

    Protected Sub CheckMyMessageBoard_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckMyMessageBoard.Click
        Response.Redirect("Whiteboard.aspx")
    End Sub
    ''' <summary>
    ''' Each supported display text is mapped to a session language value. ChrW(231) builds "ç", so
    ''' "Français" is stored with the same character that is compared above. An unmatched text keeps
    ''' the old language. The page is always reloaded through a redirect so it is drawn again with
    ''' the current setting.
    ''' </summary>
    Protected Sub Language_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Language.SelectedIndexChanged
        If Language.SelectedItem.Text = "English" Then
            Session.Remove("Language")
            Session.Add("Language", "English")
        End If
        If Language.SelectedItem.Text = "Français" Then
            Session.Remove("Language")
            Session.Add("Language", "Fran" & ChrW(231) & "ais")
        End If
        If Language.SelectedItem.Text = "Español" Then
            Session.Remove("Language")
            Session.Add("Language", "Español")
        End If
        Response.Redirect("ServiceRequestConsole.aspx")
    End Sub


    ''' <summary>
    ''' This works like the incident radio handler but has a third option: index 2 stores
    ''' "ShowMyApprovals" so that BindData can list items waiting for this user's approval.
    ''' </summary>
    Protected Sub ApproverRadiobuttonlist_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApproverRadioButtonList.SelectedIndexChanged
        Session.Remove("ServiceRequestConsolePageIndex")
        DataGrid1.CurrentPageIndex = 0
        If ApproverRadioButtonList.SelectedIndex = 0 Then
            Session.Remove("ConsoleSearchCriteria")
            Session.Add("ConsoleSearchCriteria", "Incidents")
            BindData()
        End If
        If ApproverRadioButtonList.SelectedIndex = 1 Then
            Session.Remove("ConsoleSearchCriteria")
            Session.Add("ConsoleSearchCriteria", "AllIncidents")
            BindData()
        End If


        If ApproverRadioButtonList.SelectedIndex = 2 Then
            Session.Remove("ConsoleSearchCriteria")
            Session.Add("ConsoleSearchCriteria", "ShowMyApprovals")
            BindData()
        End If


    End Sub
    ''' <summary>
    ''' The login ID is quoted before it is sent as the agent to check. There is no Exit Function
    ''' before the label, but the label ends the function, so success returns the object's answer.
    ''' An error returns False.
    ''' </summary>
    Public Function IsAdmin() As Boolean
        On Error GoTo SecurityErr
        Dim SessionID As String
        SessionID = Replace(Session("LoginID"), "'", "''")
        Dim EAGeneric As Object
        Dim EAEmailAdmins
        EAGeneric = CreateObject("EasyAccess.biz")
        EAEmailAdmins = EAGeneric.CheckAdminPermission(SessionID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        IsAdmin = EAEmailAdmins
        EAGeneric = Nothing
SecurityErr:
    End Function

    ''' <summary>
    ''' Management means that the business object returns at least one GroupMembers row with GroupID
    ''' 2 for this login. The result is also cached in Session("IsManagement"). If an error happens
    ''' before that point, the function returns False and the cached value is not changed.
    ''' </summary>
    Public Function IsManagement() As Boolean
        On Error GoTo SecurityErr
        Dim SessionID As String
        SessionID = Session("LoginID")
        Dim EAGeneric As Object
        Dim Managers As ADODB.Recordset
        EAGeneric = CreateObject("EasyAccess.biz")
        Managers = EAGeneric.EAGet("GroupMembers", "AgentID", "GroupID = 2 and AgentID = '" & Replace(SessionID, "'", "''") & "'", 2, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not Managers.EOF Then
            IsManagement = True
        Else
            IsManagement = False
        End If
        Session.Remove("IsManagement")
        Session.Add("IsManagement", IsManagement)
        ' The recordset is closed and detached from its connection before the business object is
        ' released.
        Managers.Close()
        Managers.ActiveConnection = Nothing
        EAGeneric = Nothing
SecurityErr:
    End Function


End Class
