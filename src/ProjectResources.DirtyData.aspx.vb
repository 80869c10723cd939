' Saves the resource entry fields of the project resources page into session state before
' navigating to a sibling project page, and can put them back on a later load. Each tab handler
' calls SaveDirtyData and then redirects. The knowledgebase handler first checks read permission
' on the Incident module and copies incident values into knowledgebase search keys. SaveDirtyData,
' RestoreDirtyData and ClearDirtyData share one set of session keys, each "Project" plus a control
' name, so what one writes the others read or drop. Permission checks go to a late-bound COM
' object.
Imports System
Imports System.Drawing
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Public Class ProjectResources
    Inherits System.Web.UI.Page
#Region "Security Checking"
    ''' <summary>
    ''' Asks the COM component "EasyAccess.biz" whether the agent holds the given permission type on
    ''' a module, passing the session's login type, login ID and session ID with it. The late-bound
    ''' result is converted with CBool, so whatever the component returns must be convertible to
    ''' Boolean.
    ''' </summary>
    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        ' Only when the session's tracing flag is exactly "False" are runtime errors trapped and
        ' sent to TryAgain; with any other value, including no value, they propagate to the
        ' caller.
        If Session("Tracing") = "False" Then
            On Error GoTo TryAgain
        End If

        ' For LDAP logins the caller's agent ID is replaced by the login type itself, so
        ' permissions are looked up per login type rather than per person.
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        Return CBool(CreateObject("EasyAccess.biz").CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID))

' Reaching this label after a trapped error ends the function without a Return, so the result is
' the Boolean default, False, and the caller treats it as permission denied.
TryAgain:

    End Function
#End Region
#Region "Hyperlinks"
    Private Sub Knowledgebase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Knowledgebase.Click
        ' Each apostrophe in the login ID is doubled before the check. A False result, including
        ' one from a swallowed error, shows a message and stops the navigation.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") <> True Then
            ' The message is a client-side VBScript MsgBox. Its text is an Application value whose
            ' key is the session language followed by the English sentence, and its title comes
            ' from the session.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Each search tier is removed before it is copied, so an incident field with no session
        ' value leaves that tier empty instead of keeping a value from an earlier search.
        Session.Remove("KBSearchTier1")
        SaveDirtyData()
        If (Not (IsNothing(Session("IncidentProduct")))) Then
            Session.Add("KBSearchTier1", Session("IncidentProduct"))
        End If
        Session.Remove("KBSearchTier2")
        If (Not (IsNothing(Session("IncidentVersion")))) Then
            Session.Add("KBSearchTier2", Session("IncidentVersion"))
        End If
        Session.Remove("KBSearchTier3")
        If (Not (IsNothing(Session("IncidentPlatform")))) Then
            Session.Add("KBSearchTier3", Session("IncidentPlatform"))
        End If
        Session.Remove("KBSearchTier4")
        If (Not (IsNothing(Session("IncidentDatabase")))) Then
            Session.Add("KBSearchTier4", Session("IncidentDatabase"))
        End If
        ' This flag tells the knowledgebase search page that it was opened from an incident
        ' context.
        Session.Remove("KBIncidentSearch")
        Session.Add("KBIncidentSearch", "True")
        ' Response.Redirect ends the current response here, so any session writes must come before
        ' it, as they do.
        Response.Redirect("KnowledgebaseSearch.aspx")
    End Sub

    ''' <summary>
    ''' Each tab handler saves the unsubmitted field values first, since the redirect discards the
    ''' posted form and only session state carries them to a later visit.
    ''' </summary>
    Private Sub Project_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Project.Click
        SaveDirtyData()
        Response.Redirect("Project.aspx")
    End Sub

    Private Sub Phases_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Phases.Click
        SaveDirtyData()
        Response.Redirect("ProjectPhases.aspx")
    End Sub

    ''' <summary>
    ''' Unlike the other tab handlers this one has no Handles clause; being Protected, it can be
    ''' bound by name from the page markup.
    ''' </summary>
    Protected Sub Items_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SaveDirtyData()
        Response.Redirect("ProjectItems.aspx")
    End Sub

    Private Sub Attachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attachments.Click
        SaveDirtyData()
        Response.Redirect("ProjectAttachments.aspx")
    End Sub

    Private Sub Tracking_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tracking.Click
        SaveDirtyData()
        Response.Redirect("ProjectTracking.aspx")
    End Sub
#End Region
#Region "Save/Restore Dirty Data"
    ''' <summary>
    ''' Saves the displayed text of each list's selected item and the text of each text box under
    ''' its session key. Stored list values are item Text, not Value, so RestoreDirtyData can only
    ''' match or show text.
    ''' </summary>
    Private Sub SaveDirtyData()
        If Session("Tracing") = "False" Then
            On Error GoTo TryAgain
        End If

        ' A list with no selected item writes nothing, so a value saved on an earlier visit stays
        ' in session. An empty text box is saved as an empty string.
        If Not IsNothing(ppAgentList.SelectedItem) Then
            Session.Remove("ProjectppAgentList")
            Session.Add("ProjectppAgentList", ppAgentList.SelectedItem.Text)
        End If
        If Not IsNothing(ppStandardRate.Text) Then
            Session.Remove("ProjectppStandardRate")
            Session.Add("ProjectppStandardRate", ppStandardRate.Text)
        End If
        If Not IsNothing(ppOvertimeRate.Text) Then
            Session.Remove("ProjectppOvertimeRate")
            Session.Add("ProjectppOvertimeRate", ppOvertimeRate.Text)
        End If
        If Not IsNothing(ppStatus.SelectedItem) Then
            Session.Remove("ProjectppStatus")
            Session.Add("ProjectppStatus", ppStatus.SelectedItem.Text)
        End If
        If Not IsNothing(ppBookingType.SelectedItem) Then
            Session.Remove("ProjectppBookingType")
            Session.Add("ProjectppBookingType", ppBookingType.SelectedItem.Text)
        End If
        If Not IsNothing(ppRole.SelectedItem) Then
            Session.Remove("ProjectppRole")
            Session.Add("ProjectppRole", ppRole.SelectedItem.Text)
        End If
        If Not IsNothing(scAgentList.SelectedItem) Then
            Session.Remove("ProjectscAgentList")
            Session.Add("ProjectscAgentList", scAgentList.SelectedItem.Text)
        End If
        If Not IsNothing(scStandardRate.Text) Then
            Session.Remove("ProjectscStandardRate")
            Session.Add("ProjectscStandardRate", scStandardRate.Text)
        End If
        If Not IsNothing(scOvertimeRate.Text) Then
            Session.Remove("ProjectscOvertimeRate")
            Session.Add("ProjectscOvertimeRate", scOvertimeRate.Text)
        End If
        If Not IsNothing(scStatus.SelectedItem) Then
            Session.Remove("ProjectscStatus")
            Session.Add("ProjectscStatus", scStatus.SelectedItem.Text)
        End If
        If Not IsNothing(scBookingType.SelectedItem) Then
            Session.Remove("ProjectscBookingType")
            Session.Add("ProjectscBookingType", scBookingType.SelectedItem.Text)
        End If
        If Not IsNothing(scRole.SelectedItem) Then
            Session.Remove("ProjectscRole")
            Session.Add("ProjectscRole", scRole.SelectedItem.Text)
        End If
        If Not IsNothing(aAsset.SelectedItem) Then
            Session.Remove("ProjectaAsset")
            Session.Add("ProjectaAsset", aAsset.SelectedItem.Text)
        End If
        If Not IsNothing(aStandardRate.Text) Then
            Session.Remove("ProjectaStandardRate")
            Session.Add("ProjectaStandardRate", aStandardRate.Text)
        End If
        If Not IsNothing(aOvertimeRate.Text) Then
            Session.Remove("ProjectaOvertimeRate")
            Session.Add("ProjectaOvertimeRate", aOvertimeRate.Text)
        End If
        If Not IsNothing(AssetStatus.SelectedItem) Then
            Session.Remove("ProjectAssetStatus")
            Session.Add("ProjectAssetStatus", AssetStatus.SelectedItem.Text)
        End If
        If Not IsNothing(aProjectedCost.Text) Then
            Session.Remove("ProjectaProjectedCost")
            Session.Add("ProjectaProjectedCost", aProjectedCost.Text)
        End If
        If Not IsNothing(aActualCost.Text) Then
            Session.Remove("ProjectaActualCost")
            Session.Add("ProjectaActualCost", aActualCost.Text)
        End If

    ' Any trapped error ends the save at this point. Keys already written keep their new values,
    ' and later keys keep their old ones.
    TryAgain:

    End Sub

    ''' <summary>
    ''' Puts saved values back into the controls. A list with no items first gets a single blank
    ''' item so index 0 can be selected. Only keys present in session are applied; others leave the
    ''' control as it is.
    ''' </summary>
    Private Sub RestoreDirtyData()
        If Session("Tracing") = "False" Then
            On Error GoTo TryAgain
        End If


        If Not IsNothing(Session("ProjectppAgentList")) Then
            If ppAgentList.Items.Count < 1 Then
                ppAgentList.Items.Add(" ")
            End If
            ' An item whose text matches the saved text is selected. If none matches, the saved
            ' text is written over the first item and that item is selected. The item's Value is
            ' not touched then, so only the displayed text comes back.
            Dim agentItem As ListItem = ppAgentList.Items.FindByText(CStr(Session("ProjectppAgentList")))
            If IsNothing(agentItem) Then
                ppAgentList.SelectedIndex = 0
                ppAgentList.SelectedItem.Text = CStr(Session("ProjectppAgentList"))
            Else
                ppAgentList.SelectedIndex = ppAgentList.Items.IndexOf(agentItem)
            End If
        End If
        ' Text boxes take the saved string directly, so an empty string saved earlier clears the
        ' box.
        If Not IsNothing(Session("ProjectppStandardRate")) Then
            ppStandardRate.Text = CStr(Session("ProjectppStandardRate"))
        End If
        If Not IsNothing(Session("ProjectppOvertimeRate")) Then
            ppOvertimeRate.Text = CStr(Session("ProjectppOvertimeRate"))
        End If
        ' Every list except the agent list overwrites the text of its first item with the saved
        ' text instead of searching for a match. For example, with items "Open" and "Closed" and
        ' "Closed" saved, item 0 is selected and displays "Closed" while its Value stays "Open".
        If Not IsNothing(Session("ProjectppStatus")) Then
            If ppStatus.Items.Count < 1 Then
                ppStatus.Items.Add(" ")
            End If
            ppStatus.SelectedIndex = 0
            ppStatus.SelectedItem.Text = CStr(Session("ProjectppStatus"))
        End If
        If Not IsNothing(Session("ProjectppBookingType")) Then
            If ppBookingType.Items.Count < 1 Then
                ppBookingType.Items.Add(" ")
            End If
            ppBookingType.SelectedIndex = 0
            ppBookingType.SelectedItem.Text = CStr(Session("ProjectppBookingType"))
        End If
        If Not IsNothing(Session("ProjectppRole")) Then
            If ppRole.Items.Count < 1 Then
                ppRole.Items.Add(" ")
            End If
            ppRole.SelectedIndex = 0
            ppRole.SelectedItem.Text = CStr(Session("ProjectppRole"))
        End If
        If Not IsNothing(Session("ProjectscAgentList")) Then
            If scAgentList.Items.Count < 1 Then
                scAgentList.Items.Add(" ")
            End If
            scAgentList.SelectedIndex = 0
            scAgentList.SelectedItem.Text = CStr(Session("ProjectscAgentList"))
        End If
        If Not IsNothing(Session("ProjectscStandardRate")) Then
            scStandardRate.Text = CStr(Session("ProjectscStandardRate"))
        End If
        If Not IsNothing(Session("ProjectscOvertimeRate")) Then
            scOvertimeRate.Text = CStr(Session("ProjectscOvertimeRate"))
        End If
        If Not IsNothing(Session("ProjectscStatus")) Then
            If scStatus.Items.Count < 1 Then
                scStatus.Items.Add(" ")
            End If
            scStatus.SelectedIndex = 0
            scStatus.SelectedItem.Text = CStr(Session("ProjectscStatus"))
        End If
        If Not IsNothing(Session("ProjectscBookingType")) Then
            If scBookingType.Items.Count < 1 Then
                scBookingType.Items.Add(" ")
            End If
            scBookingType.SelectedIndex = 0
            scBookingType.SelectedItem.Text = CStr(Session("ProjectscBookingType"))
        End If
        If Not IsNothing(Session("ProjectscRole")) Then
            If scRole.Items.Count < 1 Then
                scRole.Items.Add(" ")
            End If
            scRole.SelectedIndex = 0
            scRole.SelectedItem.Text = CStr(Session("ProjectscRole"))
        End If
        If Not IsNothing(Session("ProjectaAsset")) Then
            If aAsset.Items.Count < 1 Then
                aAsset.Items.Add(" ")
            End If
            aAsset.SelectedIndex = 0
            aAsset.SelectedItem.Text = CStr(Session("ProjectaAsset"))
        End If
        If Not IsNothing(Session("ProjectaStandardRate")) Then
            aStandardRate.Text = CStr(Session("ProjectaStandardRate"))
        End If
        If Not IsNothing(Session("ProjectaOvertimeRate")) Then
            aOvertimeRate.Text = CStr(Session("ProjectaOvertimeRate"))
        End If
        If Not IsNothing(Session("ProjectAssetStatus")) Then
            If AssetStatus.Items.Count < 1 Then
                AssetStatus.Items.Add(" ")
            End If
            AssetStatus.SelectedIndex = 0
            AssetStatus.SelectedItem.Text = CStr(Session("ProjectAssetStatus"))
        End If
        If Not IsNothing(Session("ProjectaProjectedCost")) Then
            aProjectedCost.Text = CStr(Session("ProjectaProjectedCost"))
        End If
        If Not IsNothing(Session("ProjectaActualCost")) Then
            aActualCost.Text = CStr(Session("ProjectaActualCost"))
        End If

' With error trapping on, a failure while restoring one control skips every control after it.
TryAgain:

    End Sub

    ''' <summary>
    ''' Drops the 18 session keys written by SaveDirtyData so that a later RestoreDirtyData finds
    ''' nothing to apply. Removing a key that is not present does nothing, so no error trapping is
    ''' set up here.
    ''' </summary>
    Private Sub ClearDirtyData()
        Session.Remove("ProjectppAgentList")
        Session.Remove("ProjectppStandardRate")
        Session.Remove("ProjectppOvertimeRate")
        Session.Remove("ProjectppStatus")
        Session.Remove("ProjectppBookingType")
        Session.Remove("ProjectppRole")
        Session.Remove("ProjectscAgentList")
        Session.Remove("ProjectscStandardRate")
        Session.Remove("ProjectscStatus")
        Session.Remove("ProjectscOvertimeRate")
        Session.Remove("ProjectscBookingType")
        Session.Remove("ProjectscRole")
        Session.Remove("ProjectaAsset")
        Session.Remove("ProjectaStandardRate")
        Session.Remove("ProjectaOvertimeRate")
        Session.Remove("ProjectassetStatus")
        Session.Remove("ProjectaProjectedCost")
        Session.Remove("ProjectaActualCost")

    End Sub
#End Region
End Class
